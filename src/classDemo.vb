''' <summary>
''' Runs a demo time limit in two phases using System.Timers.Timer callbacks, which run on
''' thread-pool threads. Conectar starts aTimer, which ticks once a minute: each tick counts up and
''' raises PararEn with the minutes left. After TiempoLimite ticks, Espera stops aTimer and starts
''' bTimer. bTimer then counts down the shared nVariables.lkDemoPausa once a second and raises
''' ReconectarEn with the seconds remaining, ending with 0.
''' </summary>
Public Class classDemo
    Private aTimer As System.Timers.Timer
    Private bTimer As System.Timers.Timer
    Private aMax As Byte = 0
    Event ReconectarEn(ByVal Segundos As Integer)

    Private TiempoLimite As Integer = 15
    Event PararEn(ByVal Minutos As Integer)
    Public Sub Conectar()
        nVariables.cDebug.NumeroDeMando = 0
        nVariables.cDebug.Capa = "Negocio"
        nVariables.cDebug.ClaseForm = "Demo"
        Try
            ' The 10000 ms given to the constructor is replaced by the 60000 ms interval set
            ' below, so the first tick comes after one minute.
            aTimer = New System.Timers.Timer(10000)
            AddHandler aTimer.Elapsed, AddressOf OnTimedEvent
            aMax = 0
            aTimer.Interval = 60000
            aTimer.Enabled = True
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("Conectar", ex.Message)
        End Try
    End Sub
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            aMax += 1
            ' With TiempoLimite 15, the first tick raises PararEn(14), and the fifteenth raises
            ' PararEn(0) and then calls Espera.
            RaiseEvent PararEn(TiempoLimite - aMax)
            If aMax >= TiempoLimite Then Espera()
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("OnTimedEvent", ex.Message)
        End Try
    End Sub
    Public Sub Espera()
        Try
            'Evento de que la DEMO ha expirado

            aTimer.Enabled = False

            bTimer = New System.Timers.Timer(10000)
            AddHandler bTimer.Elapsed, AddressOf EsperaTimedEvent
            ' 300 ticks at 1000 ms give a pause of five minutes.
            nVariables.lkDemoPausa = 300
            bTimer.Interval = 1000
            bTimer.Enabled = True
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("Espera", ex.Message)
        End Try
    End Sub
    Private Sub EsperaTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            nVariables.lkDemoPausa -= 1
            If nVariables.lkDemoPausa <= 0 Then
                bTimer.Enabled = False
                RaiseEvent ReconectarEn(0)
            Else
                RaiseEvent ReconectarEn(nVariables.lkDemoPausa)
            End If
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("EsperaTimedEvent", ex.Message)
        End Try
    End Sub
End Class

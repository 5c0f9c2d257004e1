Public Class frmPrincipal


#Region "Declaracon de comunicaciones"

  ' Mandos
  WithEvents mCom1 As classComunicaciones
  WithEvents mCom2 As classComunicaciones
  WithEvents mCom3 As classComunicaciones
  WithEvents mCom4 As classComunicaciones
  WithEvents mCom5 As classComunicaciones
  WithEvents mCom6 As classComunicaciones

  ' Demo
  WithEvents mDemo As classDemo

#End Region

  Private miControlVisor As New ControlVisorMando

#Region "Botón Conectar"

  ''' <summary>
  ''' Inicializa las 6 conexiones.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>

  Private Sub butConectar_Click(sender As Object, e As EventArgs) Handles butConectar.Click

    ' The Tag holds 0 while stopped and 1 while running. Code outside this handler sets the Tag
    ' and then calls PerformClick, or at load the handler itself, to force a start or a stop.
    If butConectar.Tag = 0 Then
      If nVariables.lkEsDemo Then
        ' Each start in demo mode builds a new classDemo and calls Conectar on it. Its PararEn and
        ' ReconectarEn events drive the button from then on.
        mDemo = New classDemo()
        mDemo.Conectar()
        Me.Text = "Comandas 5.0 [Programa de demostración - Prohibida su venta]"
      End If
      If Not MandosConectarTodos() Then Exit Sub
      butConectar.Tag = 1
      butConectar.BackColor = Color.Green
      butConectar.ForeColor = Color.White
      butConectar.Text = "Conectado"
    ElseIf butConectar.Tag = 1 Then
      butConectar.Tag = 0
      MandosPararTodos()
      butConectar.BackColor = Color.Red
      butConectar.ForeColor = Color.WhiteSmoke
      butConectar.Text = "Parado"
    End If

  End Sub

  Private Function MandosConectarTodos() As Boolean

    Try

      ' Each terminal listens on its own port, made by appending "01" to "06" to the text in
      ' txtPort. Channel 0 ("85") gives ports 8501 to 8506, and channel 2 ("60") gives 6001 to
      ' 6006.
      Dim s1() As String = {"http://*:" & txtPort.Text & "01/"}
      Dim s2() As String = {"http://*:" & txtPort.Text & "02/"}
      Dim s3() As String = {"http://*:" & txtPort.Text & "03/"}
      Dim s4() As String = {"http://*:" & txtPort.Text & "04/"}
      Dim s5() As String = {"http://*:" & txtPort.Text & "05/"}
      Dim s6() As String = {"http://*:" & txtPort.Text & "06/"}

      mCom1 = New classComunicaciones()
      mCom1.NumeroDeMando = 1
      mCom1.StartRequests(s1)

      mCom2 = New classComunicaciones()
      mCom2.NumeroDeMando = 2
      mCom2.StartRequests(s2)

      mCom3 = New classComunicaciones()
      mCom3.NumeroDeMando = 3
      mCom3.StartRequests(s3)

      ' Terminals 4 to 6 get listeners only when NumMaxMandos is above 3. Otherwise mCom4 to mCom6
      ' stay Nothing and their viewers are disabled.
      If NumMaxMandos > 3 Then
        mCom4 = New classComunicaciones()
        mCom4.NumeroDeMando = 4
        mCom4.StartRequests(s4)

        mCom5 = New classComunicaciones()
        mCom5.NumeroDeMando = 5
        mCom5.StartRequests(s5)

        mCom6 = New classComunicaciones()
        mCom6.NumeroDeMando = 6
        mCom6.StartRequests(s6)
      Else
        ControlVisorMando4.Enabled = False
        ControlVisorMando5.Enabled = False
        ControlVisorMando6.Enabled = False
      End If
      Return True

    Catch ex As Exception
      ' A listener that can't start (its port in use): those started are stopped again.
      cDebug.Graba_ControlDeErrores("MandosConectarTodos", ex.Message)
      MandosPararTodos()
      MsgBox("Error al iniciar las comunicaciones: " & ex.Message)
      Return False
    End Try

  End Function

  Private Sub MandosPararTodos()

    Try
      ' A listener not made yet, as when an earlier one could not start, is Nothing.
      mCom1?.StopRequests()
      mCom2?.StopRequests()
      mCom3?.StopRequests()
      ' This must use the same condition as MandosConectarTodos, because mCom4 to mCom6 exist only
      ' when NumMaxMandos is above 3.
      If NumMaxMandos > 3 Then
        mCom4?.StopRequests()
        mCom5?.StopRequests()
        mCom6?.StopRequests()
      End If
    Catch ex As Exception
      MsgBox("Error al parar las comunicaciones: " & ex.Message)
      cDebug.Graba_ControlDeErrores("MandosPararTodos", ex.Message)
    End Try

  End Sub

#End Region

#Region "Cargar pantalla"

  ''' <summary>
  ''' No permite cerrar el programa cuando está en DEMO.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>

  Private Sub frmPrincipal_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If lkEsperaDemo Then
      MsgBox("Espere que termine el contador de Demo." & vbCrLf & vbCrLf & _
             "Para comprar la licencia original acceda a http://www.tienda-licencias.example", MsgBoxStyle.OkOnly, "Demostración")
      e.Cancel = True
    End If
  End Sub


  ''' <summary>
  ''' Pinta los datos iniciales
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>

  Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    cDebug.NumeroDeMando = 0
    cDebug.Capa = "Presentación"
    cDebug.ClaseForm = "frmPrincipal"

    Try

      ' The handlers of the listeners' and the demo's events hand them to the window's thread
      ' themselves; this switch only keeps Windows Forms from checking calls made off it.
      Control.CheckForIllegalCrossThreadCalls = False

      ' Pinto los datos de cabecera
      MiVersion()
      ' MiIp has to run before PoswinIP is read, because it fills lkPosWinIPAuto, which is the
      ' fallback when the INI has no IP.
      MiIp()
      If Not lkEsDemo Then
        Status.Items("Licencia").Text = "REGISTRADO"
      Else
        Status.Items("Licencia").Text = "DEMO"
      End If
      Status.Items("Caja").Text = "Caja: " & nVariables.pwNUMERO_CAJA

      ' Lee puerto e IP del archivo de configuración
      lkPoswinIP = mINI.Raldavo_INI_Lee("Configuracion", "PoswinIP")
      If lkPoswinIP = "" Then
        lkPoswinIP = lkPosWinIPAuto
      End If
      If mINI.Raldavo_INI_Lee("Configuracion", "PoswinPort") <> "" Then
        lkPoswinPort = mINI.Raldavo_INI_Lee("Configuracion", "PoswinPort")
      End If
      ' The port is copied into the PosWin INI so both programs agree. If Raldavo's INI has no
      ' PoswinPort, the existing lkPoswinPort value is written.
      mINI.PosWin_INI_Graba("ACCESO", "RaldavoPort", lkPoswinPort.ToString)

      ' Pinta el combo de canal
      For i As Integer = 0 To 5
        cboChannelPort.Items.Add("Canal " & i.ToString)
      Next
      ' The combo must already hold its six entries before this line. Setting SelectedIndex raises
      ' SelectedIndexChanged, which writes "Channel" back to the INI and sets txtPort before the
      ' listeners start. A stored value outside 0 to 5 throws here, so the rest of the load is
      ' skipped.
      cboChannelPort.SelectedIndex = lkChannelPort

      ' Los números de mando los pinto
      ControlVisorMando1.NumeroDeMando = 1
      ControlVisorMando2.NumeroDeMando = 2
      ControlVisorMando3.NumeroDeMando = 3
      ControlVisorMando4.NumeroDeMando = 4
      ControlVisorMando5.NumeroDeMando = 5
      ControlVisorMando6.NumeroDeMando = 6

      ' Actualizo los datos de los ficheros
      If LecturaTablas.ActualizaDatosFicheros Then

        ' Actualizo el contenido y los parametros
        lkMesasLista = mINI.Raldavo_INI_Lee("Mesas", "Lista")
        lkMesasListaCheckAuto = mINI.miBool(mINI.Raldavo_INI_Lee("Mesas", "Lista Automatica"))
        ' The automatic list is used when the INI list is empty or when "Lista Automatica" is on.
        If lkMesasLista = "" Or lkMesasListaCheckAuto Then
          lkMesasLista = lkMesasListaAuto
        End If
        lkMesasListaDiferentePorMando = mINI.miBool(mINI.Raldavo_INI_Lee("Mesas", "Diferentes por Mando"))

        ' All six terminals get parameters, even when only three listeners are started.
        ActualizaDatosParametrosMando(1, ControlVisorMando1)
        ActualizaDatosParametrosMando(2, ControlVisorMando2)
        ActualizaDatosParametrosMando(3, ControlVisorMando3)
        ActualizaDatosParametrosMando(4, ControlVisorMando4)
        ActualizaDatosParametrosMando(5, ControlVisorMando5)
        ActualizaDatosParametrosMando(6, ControlVisorMando6)

        ' Damos por hecho que el programa conecta con el SocketPos
        butSocket.BackColor = Color.Green
        butSocket.ForeColor = Color.White

        ' Conecto los datos y ARRANCA TODOS LOS MANDOS. Called, not clicked: during Load the
        ' button can't be selected yet, and PerformClick would do nothing.
        butConectar.Tag = 0
        butConectar_Click(butConectar, EventArgs.Empty)


      End If


    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("frmPrincipal_Load", ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Pinta la IPs del Servidor
  ''' </summary>
  ''' <remarks></remarks>

  Private Sub MiIp()

    Dim lkDNS As System.Net.IPHostEntry
    Dim Ips() As System.Net.IPAddress
    Dim Ip As Integer

    Try

      ' Obtenemos los DNS con la IP incluida
      lkDNS = System.Net.Dns.GetHostEntry(My.Computer.Name)

      ' Devolvemos la IP
      Ips = lkDNS.AddressList
      lblMiIp.Text = ""
      ' Only IPv4 addresses are listed. The first one found becomes lkPosWinIPAuto, and only if
      ' that is still empty.
      For Ip = 0 To Ips.Length - 1
        If Ips(Ip).AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
          lblMiIp.Text &= Ips(Ip).ToString & vbCrLf
          If lkPosWinIPAuto = "" Then
            lkPosWinIPAuto = Ips(Ip).ToString
          End If
        End If
      Next

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("MiIp", ex.Message)
    End Try

  End Sub

  Private Sub MiVersion()

    Try

      If My.Application.IsNetworkDeployed Then

        Dim ver As System.Deployment.Application.ApplicationDeployment
        ver = System.Deployment.Application.ApplicationDeployment.CurrentDeployment

        lkVersion = ver.CurrentVersion.Major.ToString & "." & ver.CurrentVersion.Minor.ToString & "." & ver.CurrentVersion.Revision.ToString

        Status.Items("Version").Text = "Versión: " & ver.CurrentVersion.ToString


      Else

        lkVersion = My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Revision.ToString
        Status.Items("Version").Text = "Desarrollo: " & My.Application.Info.Version.ToString
      End If

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("MiVersion", ex.Message)
    End Try

  End Sub


  Private Sub butBD_Click(sender As Object, e As EventArgs) Handles butBD.Click

    Try
      Me.Cursor = Cursors.WaitCursor
      LecturaTablas.ActualizaDatosFicheros()
      ActualizaDatosParametrosMando(1, ControlVisorMando1)
      ActualizaDatosParametrosMando(2, ControlVisorMando2)
      ActualizaDatosParametrosMando(3, ControlVisorMando3)
      ActualizaDatosParametrosMando(4, ControlVisorMando4)
      ActualizaDatosParametrosMando(5, ControlVisorMando5)
      ActualizaDatosParametrosMando(6, ControlVisorMando6)
      Me.Cursor = Cursors.Default

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("butBD_Click", ex.Message)
    End Try
  End Sub


  Private Sub ActualizaDatosParametrosMando(nMando As Byte, miControl As ControlVisorMando)
    Try

      ' parMando is indexed by terminal number, 1 to 6.
      With parMando(nMando)

        .FamiliaVerPorLista = miControl.chkFAMLista.Checked
        .FamiliaMantenerEnPantalla = miControl.chkFAMMantener.Checked
        .PLUVerPorLista = miControl.chkPLULista.Checked
        .PLUMantenerEnPantalla = miControl.chkPLUMantener.Checked
        .AgruparArticulos = miControl.chkAgruparPlus.Checked

        ' Los parámetros así estarán correctamente asignados a la configuración del ComandasIni
        If lkMesasListaDiferentePorMando Then
          ' The key is per terminal, for example "Lista mesas mando 3".
          .MesasLista = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando " & nMando)
        Else
          .MesasLista = lkMesasLista
        End If

        .Anulacion_Lineas = miControl.chkSEGAnularLineas.Checked
        .Invitacion_Total = miControl.chkSEGInvitacionTotal.Checked
        .Cambio_Importes = miControl.chkSEGCambiarImportes.Checked


      End With


    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("ActualizaDatosParametrosMando", ex.Message)

    End Try

  End Sub

  Private Sub Button1_Click(sender As Object, e As EventArgs)

    dVariables.cnn.Execute("UPDATE [Hos Mesas] Set Estado=0 WHERE [Número Mesa]='012'")
    dVariables.cnn.Execute("DELETE FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__012'")

  End Sub



#End Region

#Region "Comunicaciones"

  ''' <summary>
  ''' One handler serves all six terminals. bNumPeticion, an mMandoPeticion, picks the label; any
  ''' other code only updates lblNumTicket. A bNumMando outside 1 to 6 leaves the previously selected
  ''' viewer in place.
  ''' </summary>
  Private Sub mCom1_EstadoMandos(bNumMando As Byte, bNumPeticion As Byte, bEstado As Boolean, sText As String, sNumTicket As String) Handles mCom1.EstadoMandos, mCom2.EstadoMandos, mCom3.EstadoMandos, mCom4.EstadoMandos, mCom5.EstadoMandos, mCom6.EstadoMandos

    Dim miColor As Color

    Try

      ' The listeners raise this on their own threads: the panel is changed on the window's thread.
      If Me.InvokeRequired Then
        Me.Invoke(New Action(Of Byte, Byte, Boolean, String, String)(AddressOf mCom1_EstadoMandos), bNumMando, bNumPeticion, bEstado, sText, sNumTicket)
        ' After a successful step this pauses for 50 ms on the thread that raised the event, unless
        ' lkSpeed is "1".
        If bEstado And nVariables.lkSpeed <> "1" Then
          Threading.Thread.Sleep(50)
        End If
        Exit Sub
      End If

      ' Color según el estado
      If Not bEstado Then
        ' Grey is used when bEstado is False, and near-black when it is True.
        miColor = ColorTranslator.FromOle(RGB(150, 150, 150))
      Else
        miColor = ColorTranslator.FromOle(RGB(17, 22, 18))
      End If

      ' Seleccionamos el Control
      Select Case bNumMando
        Case 1
          miControlVisor = ControlVisorMando1
        Case 2
          miControlVisor = ControlVisorMando2
        Case 3
          miControlVisor = ControlVisorMando3
        Case 4
          miControlVisor = ControlVisorMando4
        Case 5
          miControlVisor = ControlVisorMando5
        Case 6
          miControlVisor = ControlVisorMando6
      End Select


      ' Utilizamos el color
      Select Case bNumPeticion
        Case mMandoPeticion.Status
          With miControlVisor.lblStatus
            .ForeColor = miColor
            .Text = sText
          End With

        Case mMandoPeticion.LecturaParametros

          With miControlVisor.lblParam
            .ForeColor = miColor
            .Text = sText
          End With


        Case mMandoPeticion.ActualizacionFicheros
          With miControlVisor.lblActualizaFiles
            .ForeColor = miColor
            .Text = sText
          End With

        Case mMandoPeticion.MesasAbiertas
          With miControlVisor.lblMesasAbiertas
            .ForeColor = miColor
            .Text = sText
          End With


        Case mMandoPeticion.LeeMesa
          With miControlVisor.lblLeeMesa
            .ForeColor = miColor
            .Text = sText
          End With

        Case mMandoPeticion.GrabaMesa
          With miControlVisor.lblGrabaMesa
            .ForeColor = miColor
            .Text = sText
          End With

        Case mMandoPeticion.Impresion
          With miControlVisor.lblImpresion
            .ForeColor = miColor
            .Text = sText
          End With

          ' En las peticiones de impresión cambioamos el estado del SocketPos
          If nVariables.lkSocketConectado Then
            butSocket.BackColor = Color.Green
            butSocket.ForeColor = Color.White
          Else
            butSocket.BackColor = Color.Red
            butSocket.ForeColor = Color.White
          End If


      End Select

      miControlVisor.lblNumTicket.Text = sNumTicket

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("mCom1_EstadoMandos", ex.Message)
    End Try

  End Sub


  ''' <summary>
  ''' Grabamos el log de envios
  ''' </summary>
  ''' <param name="sData"></param>
  ''' <remarks></remarks>

  Private Sub mCom1_MensajeEnvios(sData As String) Handles mCom1.MensajeEnvios, mCom2.MensajeEnvios, mCom3.MensajeEnvios, mCom4.MensajeEnvios, mCom5.MensajeEnvios, mCom6.MensajeEnvios
    cDebug.Graba_EnviosAlMando(sData)
  End Sub

  ''' <summary>
  ''' Grabamos el log de peticiones
  ''' </summary>
  ''' <param name="sData"></param>
  ''' <remarks></remarks>

  Private Sub mCom1_MensajeTickets(sData As String) Handles mCom1.MensajeTickets, mCom2.MensajeTickets, mCom3.MensajeTickets, mCom4.MensajeTickets, mCom5.MensajeTickets, mCom6.MensajeTickets
    cDebug.Graba_PeticionesDelMando(sData)

  End Sub


#End Region

  ''' <summary>
  ''' Configuración
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>

  Private Sub butLeeINI_Click(sender As Object, e As EventArgs) Handles butLeeINI.Click
    frmConfig.ShowDialog()
  End Sub

#Region "Gestion puerto canal"

  Private Sub cboChannelPort_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChannelPort.SelectedIndexChanged

    Try
      ' The index is stored as "Channel". The new port base only reaches the listeners on the next
      ' connect.
      lkChannelPort = cboChannelPort.SelectedIndex
      mINI.Raldavo_INI_Graba("Configuracion", "Channel", lkChannelPort.ToString)

      Select Case lkChannelPort
        Case 0
          txtPort.Text = "85"
        Case 1
          txtPort.Text = "83"
        Case 2
          txtPort.Text = "60"
        Case 3
          txtPort.Text = "61"
        Case 4
          txtPort.Text = "62"
        Case 5
          txtPort.Text = "63"
      End Select

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("cboChannelPort_SelectedIndexChanged", ex.Message)
    End Try

  End Sub

#End Region

#Region "Gestión DEMO"

  ''' <summary>
  ''' Para la información al pasar un tiempo de espera  la iniciar
  ''' </summary>
  ''' <param name="Minutos"></param>
  ''' <remarks></remarks>

  Private Sub mDemo_PararEn(Minutos As Integer) Handles mDemo.PararEn
    Try

      ' The demo's timer raises this on its own thread: the button is changed on the window's thread.
      If Me.InvokeRequired Then
        Me.Invoke(New Action(Of Integer)(AddressOf mDemo_PararEn), Minutos)
        Exit Sub
      End If

      ' At zero minutes, setting the Tag to 1 sends the click down the stop branch.
      If Minutos = 0 Then
        butConectar.Tag = 1
        butConectar.PerformClick()
      Else
        butConectar.BackColor = Color.Orange
        butConectar.Text = "Stop demo en " & Minutos.ToString & " min."
      End If

    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("mDemo_PararEn", ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Para la información del tiempo de espera de la licencia
  ''' </summary>
  ''' <param name="Segundos"></param>
  ''' <remarks></remarks>

  Private Sub mDemo_ReconectarEn(Segundos As Integer) Handles mDemo.ReconectarEn
    Try

      ' The demo's timer raises this on its own thread: the button is changed on the window's thread.
      If Me.InvokeRequired Then
        Me.Invoke(New Action(Of Integer)(AddressOf mDemo_ReconectarEn), Segundos)
        Exit Sub
      End If

      ' At zero seconds, the wait ends and closing is allowed again. Setting the Tag to 0 sends
      ' the click down the start branch. For example, 125 seconds shows as "00:02:05".
      If Segundos = 0 Then
        lkEsperaDemo = False
        butConectar.Enabled = True
        butConectar.Tag = 0
        butConectar.PerformClick()
      Else
        butConectar.Enabled = False
        ' While this flag is set, FormClosing cancels every attempt to close.
        lkEsperaDemo = True
        Dim miTimeSpan As New TimeSpan(0, 0, Segundos)
        butConectar.BackColor = Color.Red
        butConectar.ForeColor = Color.Yellow
        butConectar.Text = "Demo en " & miTimeSpan.ToString
      End If


    Catch ex As Exception
      cDebug.Graba_ControlDeErrores("mDemo_ReconectarEn", ex.Message)
    End Try
  End Sub

#End Region


  ''' <summary>
  ''' Cambia el estado del botón del socket
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>

  Private Sub butSocket_Click(sender As Object, e As EventArgs) Handles butSocket.Click
    ' This only repaints the button from lkSocketConectado. It opens no connection.
    If lkSocketConectado Then
      butSocket.BackColor = Color.Green
      butSocket.ForeColor = Color.White
    Else
      butSocket.BackColor = Color.Red
      butSocket.ForeColor = Color.White
    End If
  End Sub
End Class

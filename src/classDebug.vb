''' <summary>
''' Appends diagnostic text lines to files in the folder held by nVariables.lkPathPrograma. Two
''' methods log raw traffic to and from a device, and the third writes an error line whose prefix
''' comes from the three properties. Callers therefore set NumeroDeMando, Capa and ClaseForm before
''' they log.
''' </summary>
Public Class classDEBUG
    Private _NumeroDeMando As Byte
    Private _Capa As String
    Private _ClaseForm As String
    Public Property NumeroDeMando() As Byte
        Get
            Return _NumeroDeMando
        End Get
        Set(value As Byte)
            _NumeroDeMando = value
        End Set
    End Property
    Public Property Capa() As String
        Get
            Return _Capa
        End Get
        Set(value As String)
            _Capa = value
        End Set
    End Property
    Public Property ClaseForm() As String
        Get
            Return _ClaseForm
        End Get
        Set(value As String)
            _ClaseForm = value
        End Set
    End Property
    Public Sub Graba_PeticionesDelMando(ByVal sMensaje As String)
        ' On Error Resume Next silently drops a failed write, such as a missing folder or a locked
        ' file. The final True appends to the file rather than replacing it.
        On Error Resume Next
        My.Computer.FileSystem.WriteAllText(nVariables.lkPathPrograma & "\DebugPeticionesMando.txt", sMensaje & vbNewLine, True)
    End Sub

    Public Sub Graba_EnviosAlMando(ByVal sMensaje As String)
        On Error Resume Next
        My.Computer.FileSystem.WriteAllText(nVariables.lkPathPrograma & "\DebugEnviosAlMando.txt", sMensaje & vbNewLine, True)
    End Sub
    Public Sub Graba_ControlDeErrores(ByVal sFunction As String, ByVal sMensaje As String)
        On Error Resume Next
        ' With NumeroDeMando 0, Capa "Negocio" and ClaseForm "Demo", a call for "Conectar" writes
        ' "[0]", then the version, " - ", the current time and " : Negocio.Demo.Conectar = "
        ' followed by the message.
        My.Computer.FileSystem.WriteAllText(nVariables.lkPathPrograma & "\RaldavoMensajes.txt", "[" & _NumeroDeMando & "]" & nVariables.lkVersion & " - " & Date.Now.ToString & " : " & _Capa & "." & _ClaseForm & "." & sFunction & " = " & sMensaje & vbNewLine, True)
    End Sub
End Class

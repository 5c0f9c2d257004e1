''' <summary>
''' Startup checks. PrevInstance is True when two or more processes share this one's name, since
''' UBound of a one-element array is 0. CrearDirectorioSiNoExiste returns True only when it creates
''' the program folder.
''' </summary>
Module mControl

    Public Function PrevInstance() As Boolean
        'Si hay alguna aplicacion iniciada del mismo tipo, devuelve verdad
        Return UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0
    End Function

    Public Function CrearDirectorioSiNoExiste() As Boolean
        If Not My.Computer.FileSystem.DirectoryExists(nVariables.lkPathPrograma) Then
            My.Computer.FileSystem.CreateDirectory(nVariables.lkPathPrograma)
            Return True
        Else
            Return False
        End If
    End Function
End Module

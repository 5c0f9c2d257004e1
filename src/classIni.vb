Imports System.IO

''' <summary>
''' Reads and writes INI files. Sections and keys are found without regard to case; a missing
''' file, section or key gives the default.
''' </summary>
Public Class classIni

    Public Function IniGet(ByVal sFichero As String, ByVal sSeccion As String, ByVal sKey As String, ByVal sDefecto As String) As String
        Dim lineas() As String = Lee(sFichero)
        Dim i As Integer = BuscaClave(lineas, sSeccion, sKey)
        If i < 0 OrElse i >= lineas.Length OrElse EsSeccion(lineas(i)) Then Return sDefecto
        Return lineas(i).Substring(lineas(i).IndexOf("="c) + 1).Trim
    End Function

    Public Sub IniWrite(ByVal sFichero As String, ByVal sSeccion As String, ByVal sKey As String, ByVal sValor As String)
        Dim lineas As New List(Of String)(Lee(sFichero))
        Dim i As Integer = BuscaClave(lineas.ToArray, sSeccion, sKey)
        If i = -1 Then
            lineas.Add("[" & sSeccion & "]")
            lineas.Add(sKey & "=" & sValor)
        ElseIf i < lineas.Count AndAlso Not EsSeccion(lineas(i)) Then
            lineas(i) = sKey & "=" & sValor
        Else
            ' The section has no such key: it goes after the section's last line with text.
            Do While i > 0 AndAlso lineas(i - 1).Trim = ""
                i -= 1
            Loop
            lineas.Insert(i, sKey & "=" & sValor)
        End If
        File.WriteAllLines(sFichero, lineas)
    End Sub

    ''' <summary>
    ''' The file's lines; none when it can't be found. File.Exists is not used, as under Mono it misses
    ''' a C:\ path that MONO_IOMAP maps for reading.
    ''' </summary>
    Private Function Lee(ByVal sFichero As String) As String()
        Try
            Return File.ReadAllLines(sFichero)
        Catch ex As IOException
            Return New String() {}
        End Try
    End Function

    ''' <summary>
    ''' Index of the key's line; with no such key, the index where the section ends; -1 when the
    ''' section is missing.
    ''' </summary>
    Private Function BuscaClave(ByVal lineas() As String, ByVal sSeccion As String, ByVal sKey As String) As Integer
        Dim enSeccion As Boolean = False
        For i As Integer = 0 To lineas.Length - 1
            Dim sLinea As String = lineas(i).Trim
            If EsSeccion(sLinea) Then
                If enSeccion Then Return i
                enSeccion = String.Equals(sLinea.Substring(1, sLinea.Length - 2).Trim, sSeccion, StringComparison.OrdinalIgnoreCase)
            ElseIf enSeccion AndAlso sLinea.Contains("=") AndAlso
                   String.Equals(sLinea.Substring(0, sLinea.IndexOf("="c)).Trim, sKey, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return If(enSeccion, lineas.Length, -1)
    End Function

    Private Function EsSeccion(ByVal sLinea As String) As Boolean
        sLinea = sLinea.Trim
        Return sLinea.StartsWith("[") AndAlso sLinea.EndsWith("]")
    End Function

End Class

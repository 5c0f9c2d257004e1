' Stand-in for Windows Notepad: shows the text file it is given in a window. Run with MONO_IOMAP=all
' (inherited from the program), a path with backslashes is mapped as in the program itself.
Imports System.IO
Imports System.Windows.Forms

Module Notepad

    Sub Main(ByVal args() As String)
        Dim fichero As String = String.Join(" ", args)
        Dim ventana As New Form With {.Text = Path.GetFileName(fichero.Replace("\", "/")) & " - Bloc de notas", .Width = 640, .Height = 480}
        ventana.Controls.Add(New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both,
                                               .Lines = File.ReadAllLines(fichero)})
        Application.Run(ventana)
    End Sub

End Module

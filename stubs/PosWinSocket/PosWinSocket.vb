' Stand-in for the point-of-sale program's notification socket: listens on 127.0.0.1 (port 3334,
' or the one given), prints what each client sends and answers "OK" and CrLf to each "LP".
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module PosWinSocket

    Sub Main(ByVal args() As String)
        Dim puerto As Integer = If(args.Length > 0, CInt(args(0)), 3334)
        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("PosWin stand-in listening on 127.0.0.1:" & puerto)
        Do
            Using cliente As TcpClient = escucha.AcceptTcpClient(), flujo As NetworkStream = cliente.GetStream()
                Dim buffer(1023) As Byte
                Dim leidos As Integer = flujo.Read(buffer, 0, buffer.Length)
                Dim mensaje As String = Encoding.Default.GetString(buffer, 0, leidos).TrimEnd(ControlChars.Cr, ControlChars.Lf)
                Console.WriteLine(Date.Now.ToString("HH:mm:ss") & " " & mensaje)
                If mensaje = "LP" Then
                    Dim respuesta() As Byte = Encoding.Default.GetBytes("OK" & vbCrLf)
                    flujo.Write(respuesta, 0, respuesta.Length)
                End If
            End Using
        Loop
    End Sub

End Module

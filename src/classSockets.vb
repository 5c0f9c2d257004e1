' Tells a PosWin host over TCP that an order has changed. EnviarAvisoPosWin connects with a
' three-second limit and sends "LP" through EscribirSocket, which appends CR LF. It then reads the
' reply with LeerSocket and requires it to begin with "OK". The outcome is stored in the shared
' flag nVariables.lkSocketConectado, and errors during the exchange are logged through cDebug.
Imports System.Net.Sockets

Public Class classSockets

    Sub EnviarAvisoPosWin(ByVal pwIp, ByVal pwPort)
        nVariables.cDebug.NumeroDeMando = 0
        nVariables.cDebug.Capa = "Negocio"
        nVariables.cDebug.ClaseForm = "Sockets"
        '--- Enviar PosWin que la comanda ha cambiado algún dato

        Using clientSocket = New System.Net.Sockets.TcpClient()
            Dim myResult As IAsyncResult
            Dim Estado As String = ""
            myResult = clientSocket.BeginConnect(pwIp, pwPort, Nothing, Nothing)
            With myResult.AsyncWaitHandle
                Try
                    ' WaitOne returns False when no connection is made within 3000 ms. The socket
                    ' is then closed and the timeout goes to the Catch, which sets the flag to
                    ' False.
                    If Not myResult.AsyncWaitHandle.WaitOne(3000, False) Then
                        clientSocket.Close()
                        Throw New TimeoutException
                    End If
                    If clientSocket.Connected Then
                        EscribirSocket("LP", clientSocket) 'L=Aviso (Listo)
                        ' The reply is also awaited three seconds at most.
                        clientSocket.ReceiveTimeout = 3000
                        Estado = LeerSocket(clientSocket)
                        ' LeerSocket returns "" on a read error, and Substring(0, 2) throws on any
                        ' string shorter than two characters. That also ends in the Catch, so the
                        ' flag ends up False.
                        If Estado.Substring(0, 2) <> "OK" Then
                            Estado = "Error de Conexión"
                            Throw New Exception(Estado)
                        End If
                    End If
                    nVariables.lkSocketConectado = True
                    clientSocket.EndConnect(myResult)
                Catch ex As Exception
                    nVariables.lkSocketConectado = False
                    nVariables.cDebug.Graba_ControlDeErrores("EnviarAvisoPosWin", ex.Message)
                Finally
                    .Close()    'Siempre Cerrar Abierto
                End Try
            End With
        End Using 'End Using hace End finally de clientSocket
    End Sub

    Private Function LeerSocket(ByVal clientSocket) As String
        Try
            Dim networkStream As NetworkStream = clientSocket.GetStream()
            Dim bytesFrom(10024) As [Byte] 'Maquinas lentas, aumenta el array
            ' Reads once, taking at most the smaller of the socket's receive buffer size and the
            ' 10025-byte array.
            Dim BufferSize As Integer = Math.Min(CInt(clientSocket.ReceiveBufferSize), bytesFrom.Length)
            Dim streamSize As Integer = networkStream.Read(bytesFrom, 0, BufferSize)
            ' Drops the last two bytes received, the trailing CR LF. For a four-byte reply of "OK"
            ' plus CR LF, the result is "OK".
            Dim dataFromClient As String = System.Text.Encoding.Default.GetString(bytesFrom, 0, streamSize - 2)
            Return dataFromClient
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeerSocket", ex.Message)
            Return ""
        End Try
    End Function


    Private Sub EscribirSocket(ByVal datos, ByVal clientSocket)    'CrLf(Vbcrlf) es un caracter final de sendstream para waitingDataTCP
        Try
            datos = datos + vbCrLf
            Dim networkStream As NetworkStream = clientSocket.GetStream()
            Dim sendBytes As [Byte]() = System.Text.Encoding.Default.GetBytes(datos)
            networkStream.Write(sendBytes, 0, sendBytes.Length)
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("EscribirSocket", ex.Message)
        End Try
    End Sub


End Class

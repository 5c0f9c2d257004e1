Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

' The tests need one program: they run one at a time, in one collection that shares it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

<CollectionDefinition("Programa")>
Public Class ColeccionPrograma
    Implements ICollectionFixture(Of Programa)
End Class

''' <summary>
''' Starts the program as mMain.Main does, in a folder of its own, against the sample database
''' (stubs/db/start-db.sh), with the main window shown and its listeners on 8501..8506. A listener
''' of the tests' own takes the notifications to the point-of-sale program.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public Shared ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "raldavocomandas-tests")
    Public ReadOnly Ventana As frmPrincipal
    Public ReadOnly PuertoPosWin As Integer
    Public ReadOnly Avisos As New List(Of String)
    Private ReadOnly escucha As TcpListener

    Public Sub New()
        If Directory.Exists(Carpeta) Then Directory.Delete(Carpeta, True)
        Directory.CreateDirectory(Path.Combine(Carpeta, "poswin"))
        Directory.CreateDirectory(Path.Combine(Carpeta, "imagenes", "Familias"))
        File.Copy(Path.Combine(Raiz(), "stubs", "poswin", "POSWIN.INI"), Path.Combine(Carpeta, "poswin", "POSWIN.INI"))
        Using imagen As New Bitmap(20, 10)
            imagen.Save(Path.Combine(Carpeta, "imagenes", "Familias", "001.png"), Imaging.ImageFormat.Png)
        End Using

        escucha = New TcpListener(IPAddress.Loopback, 0)
        escucha.Start()
        PuertoPosWin = CType(escucha.LocalEndpoint, IPEndPoint).Port
        Dim hilo As New Thread(AddressOf AtiendePosWin) With {.IsBackground = True}
        hilo.Start()

        nVariables.lkPathPrograma = Path.Combine(Carpeta, "comandas")
        mControl.CrearDirectorioSiNoExiste()
        File.WriteAllText(Path.Combine(nVariables.lkPathPrograma, nVariables.lkNombreFicheroINI),
                          "[Configuracion]" & vbLf & "Path=" & Path.Combine(Carpeta, "poswin") & vbLf &
                          "PathImagenes=" & Path.Combine(Carpeta, "imagenes") & "\" & vbLf &
                          "PoswinIP=127.0.0.1" & vbLf & "PoswinPort=" & PuertoPosWin & vbLf)

        ' As mMain.Main reads them.
        pwPROGRAMA_PATH = mINI.Raldavo_INI_Lee("Configuracion", "Path")
        lkPathImagenes = mINI.Raldavo_INI_Lee("Configuracion", "PathImagenes")
        pwEjercicioDefecto = mINI.PosWin_INI_Lee("ACCESO", "Ejercicio")
        pwBD_SQL_SERVER = mINI.PosWin_INI_Lee("SQL Server", "Servidor")
        pwBD_MAESTRO = "PW8_EMP000_HOS" & pwEjercicioDefecto
        pwNUMERO_CAJA = mINI.PosWin_INI_Lee("ACCESO", "Caja")

        ' The window runs its message loop on a thread of its own, as mMain.Main shows it, and the
        ' listeners hand their events to it.
        Dim creada As frmPrincipal = Nothing
        Dim cargada As New ManualResetEvent(False)
        Dim hiloVentana As New Thread(Sub()
                                          creada = New frmPrincipal()
                                          AddHandler creada.Load, Sub() cargada.Set()
                                          creada.ShowDialog()
                                      End Sub) With {.IsBackground = True}
        hiloVentana.SetApartmentState(ApartmentState.STA)
        hiloVentana.Start()
        cargada.WaitOne()
        Ventana = creada
    End Sub

    Private Sub AtiendePosWin()
        Do
            Using cliente As TcpClient = escucha.AcceptTcpClient(), flujo As NetworkStream = cliente.GetStream()
                Dim buffer(99) As Byte
                Dim leidos As Integer = flujo.Read(buffer, 0, buffer.Length)
                SyncLock Avisos
                    Avisos.Add(Encoding.ASCII.GetString(buffer, 0, leidos))
                End SyncLock
                flujo.Write(Encoding.ASCII.GetBytes("OK" & vbCrLf), 0, 4)
            End Using
        Loop
    End Sub

    Public Shared Function Raiz() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(d, "start.sh"))
            d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return d
    End Function

    ''' <summary>
    ''' POSTs a terminal's request, as the terminals do, and gives the reply.
    ''' </summary>
    Public Shared Function Envia(ByVal sPeticion As String, Optional ByVal sPuerto As String = "8501") As String
        Using cliente As New WebClient With {.Encoding = Encoding.UTF8}
            cliente.Headers(HttpRequestHeader.ContentType) = "text/plain; charset=utf-8"
            Return cliente.UploadString("http://127.0.0.1:" & sPuerto & "/", sPeticion)
        End Using
    End Function

    ''' <summary>
    ''' The first value of a query on the program's own connection.
    ''' </summary>
    Public Shared Function Valor(ByVal sql As String) As Object
        Dim rs As New ADODB.Recordset
        rs.Open(sql, dVariables.cnn)
        Valor = If(rs.EOF, Nothing, rs.Fields(0).Value)
        rs.Close()
    End Function

    ''' <summary>
    ''' Runs an action that shows a message box, closes the box and gives its text.
    ''' </summary>
    Public Shared Function CierraMensaje(ByVal accion As Action) As String
        Dim texto As String = Nothing
        Dim vigia As New Thread(
            Sub()
                For intento As Integer = 1 To 100
                    Thread.Sleep(100)
                    Dim caja As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name.Contains("MessageBox"))
                    If caja IsNot Nothing Then
                        caja.Invoke(Sub()
                                        texto = CStr(caja.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caja))
                                        caja.Close()
                                    End Sub)
                        Return
                    End If
                Next
            End Sub) With {.IsBackground = True}
        vigia.Start()
        accion()
        vigia.Join()
        Return texto
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        nVariables.lkEsperaDemo = False
        Ventana.Invoke(New Action(AddressOf Ventana.Close))
        escucha.Stop()
    End Sub
End Class

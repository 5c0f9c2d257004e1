Imports System.IO
Imports System.Net

Public Class classComunicaciones
    ''' <summary>
    ''' Created on the first StartRequests call and reused by later calls, so each call adds its
    ''' prefixes to the same listener. StopRequests and GetContextCallBack read it without checking
    ''' for Nothing.
    ''' </summary>
    Public m_listener As HttpListener
    Private serialData As System.Web.Script.Serialization.JavaScriptSerializer = New System.Web.Script.Serialization.JavaScriptSerializer
    ''' <summary>
    ''' Holds the text that is written back to the client. SendData sets it from miRESP while the
    ''' lock is held, so it is only meaningful inside the SyncLock block.
    ''' </summary>
    Private theData As String
    ''' <summary>
    ''' Fields of the current request body, split on "|". Fields 0 to 3 are read without a length
    ''' check; fields 4 to 12 are optional.
    ''' </summary>
    Dim miPET() As String
    ''' <summary>
    ''' Concatenation of the first three raw fields, used only in the MensajeTickets debug text.
    ''' </summary>
    Dim miTK as string
    ''' <summary>
    ''' Field 1 converted implicitly from text. It selects which miMandoN instance handles the
    ''' request and indexes parMando, so a non-numeric value throws here.
    ''' </summary>
    Dim miTKmando as integer
    ''' <summary>
    ''' Field 2 as received, passed through unchanged as the last argument of every EstadoMandos
    ''' event.
    ''' </summary>
    Dim miTKnum as string
    Dim miPETCtrl As String
    ''' <summary>
    ''' miPETValue to miPETValue9 hold fields 4 to 12 in order. Each is reset to "" on every TK
    ''' request, so values from an earlier request never carry over.
    ''' </summary>
    Dim miPETValue As String
    Dim miPETValue2 As String
    Dim miPETValue3 As String
    Dim miPETValue4 As String
    Dim miPETValue5 As String
    Dim miPETValue6 As String
    Dim miPETValue7 As String
    Dim miPETValue8 As String
    Dim miPETValue9 As String
    ''' <summary>
    ''' Response text built by the command dispatch. It is reset to "" per request, so a body whose
    ''' first field is not TK yields an empty reply.
    ''' </summary>
    Dim miRESP As String
    ''' <summary>
    ''' One MesasMando per mando number 1 to 6, owned by this instance. Only the instance whose
    ''' number matches field 1 is used for a request.
    ''' </summary>
    Dim miMando1 As New MesasMando
    Dim miMando2 As New MesasMando
    Dim miMando3 As New MesasMando
    Dim miMando4 As New MesasMando
    Dim miMando5 As New MesasMando
    Dim miMando6 As New MesasMando
    ' The fields above and the program's shared data serve one request at a time, from any listener.
    Private Shared miPeticion As New Object

    ''' <summary>
    ''' Raised only when mDebugPeticionesDelMando is set, with miTK, the command and the first two
    ''' values joined by spaces.
    ''' </summary>
    Public Event MensajeTickets(ByVal sData As String)
    ''' <summary>
    ''' Raised only when mDebugEnviosAlMando is set, carrying the exact response text sent back.
    ''' </summary>
    Public Event MensajeEnvios(ByVal sData As String)
    ''' <summary>
    ''' Raised in pairs by each command: True before the work starts and False after miRESP is
    ''' built. It runs on the listener callback thread while the shared lock is still held, so
    ''' handlers delay every queued request.
    ''' </summary>
    Public Event EstadoMandos(ByVal bNumMando As Byte, ByVal bNumPeticion As Byte, ByVal bEstado As Boolean, ByVal sText As String, ByVal sNumTicket As String)
    Private _NumeroDeMando As Byte
    ''' <summary>
    ''' Copied into cDebug only when StartRequests runs, so it must be set before that call to take
    ''' effect.
    ''' </summary>
    Property NumeroDeMando() As Byte
        Get
            Return _NumeroDeMando
        End Get
        Set(value As Byte)
            _NumeroDeMando = value
        End Set
    End Property
    ''' <summary>
    ''' Configures the debug context, registers every prefix and starts listening, then arms the
    ''' first asynchronous accept. On a platform without HttpListener support it shows a message box
    ''' and returns without throwing; a null or empty prefix array throws ArgumentException.
    ''' </summary>
    Sub StartRequests(ByVal prefixes() As String)
        Try
            ' cDebug receives the mando number and the context names used by its later
            ' Graba_ControlDeErrores calls.
            cDebug.NumeroDeMando = _NumeroDeMando
            cDebug.Capa = "Negocio"
            cDebug.ClaseForm = "Comunicaciones"
            If Not HttpListener.IsSupported Then
                MsgBox("Windows XP SP2, Server 2003, o superior se necesita parausar la clase HttpListener.")
                Return
            End If

            ' URI "prefixes" deben acabar con una barra
            If prefixes Is Nothing OrElse prefixes.Length = 0 Then
                ' This ArgumentException is caught by the outer Catch below, which logs it with
                ' tag "1-StartRequests" and rethrows it to the caller.
                Throw New ArgumentException("prefixes")
            End If

            ' Crear un Listener 
            If m_listener Is Nothing Then
                ' A listener that already exists is reused, so prefixes from an earlier call
                ' remain registered.
                m_listener = New HttpListener()
            End If

            ' Adiciona las direcciones URI para escuchar
            Dim pre As String
            For Each pre In prefixes
                m_listener.Prefixes.Add(pre)
            Next


            Try
                ' With this set, failures while writing a response, such as a client that
                ' disconnected, do not raise exceptions in GetContextCallBack.
                m_listener.IgnoreWriteExceptions = True
                ' Inicia el listener
                m_listener.Start()

                ' call the context callback method to retrieve any incoming requests
                ' its done asynchronously so as not to block this thread
                m_listener.BeginGetContext(AddressOf GetContextCallBack, Nothing)


            Catch he As HttpListenerException
                ' The rethrow is caught again by the outer handler, so a listener failure is
                ' logged twice, first as "2-StartRequests" and then as "1-StartRequests", before
                ' reaching the caller.
                cDebug.Graba_ControlDeErrores("2-StartRequests", he.Message)
                Throw
            End Try

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("1-StartRequests", ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Stops the listener if it is running. Any exception, including one from calling this before
    ''' StartRequests when m_listener is Nothing, is only logged and not propagated.
    ''' </summary>
    Sub StopRequests()
        ' apaga el listener 
        Try
            If m_listener.IsListening Then
                ' Stopping completes the pending BeginGetContext. GetContextCallBack then sees
                ' IsListening as False and returns without calling EndGetContext.
                m_listener.Stop()
            End If

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("StopRequests", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Handles one HTTP request per call. It re-arms the accept first, then parses the body as
    ''' "TK|mando|num|command|value…" and dispatches the command to the matching MesasMando. It
    ''' replies with "COMMAND$payload" as UTF-8 plain text.
    ''' </summary>
    Private Sub GetContextCallBack(ByVal result As IAsyncResult)

        Try


            ' True only for mando numbers 1 to 6. Only the STATUS command checks it; the other
            ' commands use the Select Case Else branches to handle numbers outside that range.
            Dim mandoOK As Boolean = False
            ' Guards the callback that fires when StopRequests stops the listener, so
            ' EndGetContext is not called on a stopped listener.
            If Not m_listener.IsListening Then
                Return
            End If

            ' Get back the context
            Dim context As HttpListenerContext = m_listener.EndGetContext(result)

            ' start the next request
            m_listener.BeginGetContext(AddressOf GetContextCallBack, Nothing)

            ' do not write to the Output method here as its not on the correct thread
            Dim Request As HttpListenerRequest = context.Request

            ' Captured before the inner Try, so the Finally block can always close it, including
            ' on the early exit for an empty body.
            Dim Response As HttpListenerResponse = context.Response

            Try

                ' read the POST data
                Dim inStream As Stream = Request.InputStream
                ' The body is decoded with the encoding the client declared, while the reply is
                ' always written as UTF-8.
                Dim Encoding As System.Text.Encoding = Request.ContentEncoding
                Dim reader As New StreamReader(inStream, Encoding)
                Dim sRequest As String = reader.ReadToEnd()
                inStream.Close()
                reader.Close()
                ' end reading POST data

                If sRequest = "" Then
                    ' An empty body leaves before the lock is taken. The Finally block still
                    ' closes the response, so the client receives an empty reply.
                    Exit Sub
                End If

                ' The next accept was already armed, so callbacks for several requests can run at
                ' once. miPeticion is Shared, so this lock serializes them across all instances,
                ' and every field above is used only while it is held.
                SyncLock miPeticion
                miRESP = ""
                ' For example, "TK|2|15|LEE_LINEAS_MESA|7" gives miTKmando 2, miTK "TK215",
                ' miTKnum "15", miPETCtrl "LEE_LINEAS_MESA", miPETValue "7", and "" for
                ' miPETValue2 to miPETValue9.
                miPET = sRequest.Split("|")


                ' The prefix check ignores case, but miTK keeps the field as sent, so "tk|2|15"
                ' gives "tk215". A body with any other first field skips the dispatch and is
                ' answered with an empty string.
                If (miPET(0).ToUpper = "TK") Then
                    ' A non-numeric field throws a cast exception. The inner Catch only handles
                    ' HttpListenerException, so the Finally closes the response and the outer
                    ' Catch logs "1-GetContextCallBack".
                    miTKmando = miPET(1)
                    miTK=miPET(0)+miPET(1)+miPET(2)
                    miTKnum = miPET(2)
                    miPETCtrl = miPET(3)
                    ' Each optional field becomes "" whether it is missing from the body or
                    ' present but empty, for example between two consecutive pipes.
                    If miPET.Count > 4 AndAlso miPET(4).Length > 0 Then
                        miPETValue = miPET(4)
                    Else
                        miPETValue = ""
                    End If
                    If miPET.Count > 5 AndAlso miPET(5).Length > 0 Then
                        miPETValue2 = miPET(5)
                    Else
                        miPETValue2 = ""
                    End If

                    If miPET.Count > 6 AndAlso miPET(6).Length > 0 Then
                        miPETValue3 = miPET(6)
                    Else
                        miPETValue3 = ""
                    End If
                    If miPET.Count > 7 AndAlso miPET(7).Length > 0 Then
                        miPETValue4 = miPET(7)
                    Else
                        miPETValue4 = ""
                    End If

                    If miPET.Count > 8 AndAlso miPET(8).Length > 0 Then
                        miPETValue5 = miPET(8)
                    Else
                        miPETValue5 = ""
                    End If
                    If miPET.Count > 9 AndAlso miPET(9).Length > 0 Then
                        miPETValue6 = miPET(9)
                    Else
                        miPETValue6 = ""
                    End If

                    If miPET.Count > 10 AndAlso miPET(10).Length > 0 Then
                        miPETValue7 = miPET(10)
                    Else
                        miPETValue7 = ""
                    End If
                    If miPET.Count > 11 AndAlso miPET(11).Length > 0 Then
                        miPETValue8 = miPET(11)
                    Else
                        miPETValue8 = ""
                    End If
                    If miPET.Count > 12 AndAlso miPET(12).Length > 0 Then
                        miPETValue9 = miPET(12)
                    Else
                        miPETValue9 = ""
                    End If

                    If mDebugPeticionesDelMando Then
                        RaiseEvent MensajeTickets(miTK + " " + miPETCtrl + " " + miPETValue + " " + miPETValue2)
                    End If

                    ' Only mando numbers 1 to 6 are authorized. For example, 7 or 0 sets mandoOK
                    ' to False.
                    Select Case miTKmando
                        Case 1
                            mandoOK = True
                        Case 2
                            mandoOK = True
                        Case 3
                            mandoOK = True
                        Case 4
                            mandoOK = True
                        Case 5
                            mandoOK = True
                        Case 6
                            mandoOK = True
                        Case Else
                            mandoOK = False
                    End Select

                    ' Matching ignores case, but the reply echoes miPETCtrl exactly as received.
                    ' Every reply except the unknown-command text starts with the command followed
                    ' by "$".
                    Select Case miPETCtrl.ToUpper
                        Case "IPSTAT"
                            ' IPSTAT answers for any mando number, with or without authorization,
                            ' and reports lkVersion.
                            miRESP = miPETCtrl + "$" + "OK" + "$" + lkVersion
                        Case "STATUS"
                            If mandoOK Then
                                ' The True/False event pair brackets the response build, even
                                ' though STATUS does no other work.
                                RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Status, True, "COMPROBAR CONEXIÓN", miTKnum)
                                miRESP = miPETCtrl + "$" + "OK" + "$" + lkVersion
                                RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Status, False, "COMPROBAR CONEXIÓN", miTKnum)
                            Else
                                ' For example, "TK|9|1|STATUS" gets the reply "STATUS$Mando NO
                                ' Autorizado!".
                                miRESP = miPETCtrl + "$Mando NO Autorizado!"
                            End If

                        Case "ALL_TABLES"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.ActualizacionFicheros, True, "ACTUALIZANDO FICHEROS", miTKnum)
                            ' The payload joins, with "|", each table object's Drop text, then
                            ' each Create text, then each Insert text. There are 16 Drop, 16
                            ' Create and 15 Insert entries, because MiTicketLinea contributes Drop
                            ' and Create but no Insert, so clients splitting on "|" must expect
                            ' that layout.
                            miRESP = miPETCtrl + "$" + MiFamilia.Drop + "|" + MiArticulo.Drop + "|" + MiArticuloProp.Drop + _
                            "|" + MiArticuloPVP.Drop + "|" + MiArticuloMDconcep.Drop + "|" + MiArticuloMD.Drop + "|" + MiArticuloFF.Drop + "|" + MiEmpleado.Drop + _
                            "|" + MiCombinable.Drop + "|" + MiOrdenPlato.Drop + "|" + MiConcepto.Drop + "|" + MiTarifa.Drop + "|" + MiImpuesto.Drop + "|" + MiFormaPago.Drop + _
                            "|" + MiTicketLinea.Drop + "|" + MiPlatoAutomatico.Drop + "|" + MiFamilia.Create + "|" + MiArticulo.Create + "|" + MiArticuloProp.Create + _
                            "|" + MiArticuloPVP.Create + "|" + MiArticuloMDconcep.Create + "|" + MiArticuloMD.Create + "|" + MiArticuloFF.Create + "|" + MiEmpleado.Create + _
                            "|" + MiCombinable.Create + "|" + MiOrdenPlato.Create + "|" + MiConcepto.Create + "|" + MiTarifa.Create + "|" + MiImpuesto.Create + "|" + MiFormaPago.Create + _
                            "|" + MiTicketLinea.Create + "|" + MiPlatoAutomatico.Create + "|" + MiFamilia.Insert + "|" + MiArticulo.Insert + "|" + MiArticuloProp.Insert + _
                            "|" + MiArticuloPVP.Insert + "|" + MiArticuloMDconcep.Insert + "|" + MiArticuloMD.Insert + "|" + MiArticuloFF.Insert + "|" + MiEmpleado.Insert + _
                            "|" + MiCombinable.Insert + "|" + MiOrdenPlato.Insert + "|" + MiConcepto.Insert + "|" + MiTarifa.Insert + "|" + MiImpuesto.Insert + "|" + MiFormaPago.Insert + _
                            "|" + MiPlatoAutomatico.Insert
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.ActualizacionFicheros, False, "ACTUALIZANDO FICHEROS", miTKnum)

                        Case "PARAM_SEG"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.LecturaParametros, True, "LECTURA PARÁMETROS", miTKnum)

                            ' The payload lists the parMando settings for this mando, then the ten
                            ' TarifaSalon entries 0 to 9, then MesasLista, all separated by "|".
                            ' parMando is indexed directly with miTKmando, without the mandoOK
                            ' check.
                            miRESP = miPETCtrl + "$" + parMando(miTKmando).Anulacion_Lineas.ToString + "|" + parMando(miTKmando).Invitacion_Total.ToString + "|" + _
                            parMando(miTKmando).Cambio_Importes.ToString + "|" + parMando(miTKmando).ComensalesObligatorios.ToString + "|" + parMando(miTKmando).FamiliaVerPorLista.ToString + "|" + _
                            parMando(miTKmando).FamiliaMantenerEnPantalla.ToString + "|" + parMando(miTKmando).PLUVerPorLista.ToString + "|" + parMando(miTKmando).PLUMantenerEnPantalla.ToString + "|" + _
                            parMando(miTKmando).AgruparArticulos.ToString() + "|" + parMando(miTKmando).numCaja.ToString() + "|" + parMando(miTKmando).numArqueo.ToString() + "|" + _
                            parMando(miTKmando).numTurno.ToString() + "|" + parMando(miTKmando).CodAlmacen.ToString() + "|" + parMando(miTKmando).ClasificacionPorUbicacion.ToString() + "|" + _
                            TarifaSalon(0) + "|" + TarifaSalon(1) + "|" + TarifaSalon(2) + "|" + TarifaSalon(3) + "|" + TarifaSalon(4) + "|" + TarifaSalon(5) + "|" + _
                            TarifaSalon(6) + "|" + TarifaSalon(7) + "|" + TarifaSalon(8) + "|" + TarifaSalon(9) + "|" + parMando(miTKmando).MesasLista

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.LecturaParametros, False, "LECTURA PARÁMETROS", miTKnum)
                        Case "MESAS_ABIERTAS"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.MesasAbiertas, True, "VER MESAS ABIERTAS", miTKnum)
                            ' This mando-to-instance switch repeats in every table command below.
                            ' Numbers outside 1 to 6 get a reply containing only the command and
                            ' "$".
                            Select Case miTKmando
                                Case 1
                                    miRESP = miPETCtrl + "$" + miMando1.Leer_Mesas_Abiertas()
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Leer_Mesas_Abiertas()
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Leer_Mesas_Abiertas()
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Leer_Mesas_Abiertas()
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Leer_Mesas_Abiertas()
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Leer_Mesas_Abiertas()
                                Case Else
                                    miRESP = miPETCtrl + "$"
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.MesasAbiertas, False, "VER MESAS ABIERTAS", miTKnum)
                        Case "MESAS_ABIERTAS_TOTALES"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.MesasAbiertas, True, "VER MESAS ABIERTAS", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    miRESP = miPETCtrl + "$" + miMando1.Leer_Mesas_Abiertas_Totales()
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Leer_Mesas_Abiertas_Totales()
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Leer_Mesas_Abiertas_Totales()
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Leer_Mesas_Abiertas_Totales()
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Leer_Mesas_Abiertas_Totales()
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Leer_Mesas_Abiertas_Totales()
                                Case Else
                                    miRESP = miPETCtrl + "$"
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.MesasAbiertas, False, "VER MESAS ABIERTAS", miTKnum)
                        Case "TRASPASO_MESA"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.GrabaMesa, True, "TRASPASO_MESA", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    ' miPETValue and miPETValue2 are passed to Traspasa_Mesa in
                                    ' order, and its returned text becomes the payload.
                                    miRESP = miPETCtrl + "$" + miMando1.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Traspasa_Mesa(miPETValue, miPETValue2)
                                Case Else
                                    miRESP = miPETCtrl + "$"

                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.GrabaMesa, False, "TRASPASO_MESA", miTKnum)
                        Case "LEE_ESTADO_MESA"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.EstadoMesa, True, "LEE ESTADO MESA", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    miRESP = miPETCtrl + "$" + miMando1.Lee_Estado_Mesa(miPETValue)
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Lee_Estado_Mesa(miPETValue)
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Lee_Estado_Mesa(miPETValue)
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Lee_Estado_Mesa(miPETValue)
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Lee_Estado_Mesa(miPETValue)
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Lee_Estado_Mesa(miPETValue)
                                Case Else
                                    miRESP = miPETCtrl + "$"
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.EstadoMesa, False, "LEE ESTADO MESA", miTKnum)
                        Case "GRABA_ESTADO_MESA"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.EstadoMesa, True, "GRABA ESTADO MESA", miTKnum)
                            ' The reply is fixed at "OK" before the update runs and whatever it
                            ' does. This Select has no Case Else, so a mando number outside 1 to 6
                            ' still gets "OK" without any update.
                            miRESP = miPETCtrl + "$" + "OK"
                            Select Case miTKmando
                                Case 1
                                    ' Fields 4, 5 and 6 of the request are passed in order.
                                    miMando1.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                                Case 2
                                    miMando2.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                                Case 3
                                    miMando3.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                                Case 4
                                    miMando4.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                                Case 5
                                    miMando5.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                                Case 6
                                    miMando6.Actualiza_Estado_Mesa(miPETValue, miPETValue2, miPETValue3)
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.EstadoMesa, False, "GRABA ESTADO MESA", miTKnum)
                        Case "LEE_LINEAS_MESA"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.LeeMesa, True, "LEE MESA: " + miPETValue, miTKnum)
                            Select Case miTKmando
                                Case 1
                                    ' The table identifier in miPETValue also appears in the
                                    ' status text of the surrounding events.
                                    miRESP = miPETCtrl + "$" + miMando1.Lee_Lineas_Mesa(miPETValue)
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Lee_Lineas_Mesa(miPETValue)
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Lee_Lineas_Mesa(miPETValue)
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Lee_Lineas_Mesa(miPETValue)
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Lee_Lineas_Mesa(miPETValue)
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Lee_Lineas_Mesa(miPETValue)
                                Case Else
                                    miRESP = miPETCtrl + "$"
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.LeeMesa, False, "LEE MESA: " + miPETValue, miTKnum)
                        Case "GRABA_LINEAS_MESA_ALL"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.GrabaMesa, True, "GRABA MESA: " + miPETValue, miTKnum)

                            Select Case miTKmando
                                Case 1
                                    ' The save result becomes the payload, and the separate
                                    ' AccionesParaPosWin call below runs afterwards regardless of
                                    ' that result.
                                    miRESP = miPETCtrl + "$" + miMando1.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.Graba_Lineas_Mesa_All(miPETValue, miPETValue2)
                                Case Else
                                    miRESP = miPETCtrl + "$"
                            End Select

                            Select Case miTKmando
                                Case 1
                                    ' Action code 3 follows every save, using the table identifier
                                    ' from miPETValue. Its return value is discarded, so it never
                                    ' changes the reply.
                                    miMando1.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                                Case 2
                                    miMando2.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                                Case 3
                                    miMando3.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                                Case 4
                                    miMando4.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                                Case 5
                                    miMando5.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                                Case 6
                                    miMando6.AccionesParaPosWin(miTKmando, 3, miPETValue, "")
                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.GrabaMesa, False, "GRABA MESA: " + miPETValue, miTKnum)
                        Case "COBRA_MESA_ALL"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.CobraMesa, True, "COBRA MESA: " + miPETValue, miTKnum)
                            ' This default survives when the save does not return exactly "OK",
                            ' giving "COBRA_MESA_ALL$" with no payload and no call to Cobra_Mesa.
                            miRESP = miPETCtrl + "$"
                            Select Case miTKmando
                                Case 1
                                    ' Payment requires the lines to be saved first. miPETValue2
                                    ' feeds only the save, while Cobra_Mesa receives miPETValue,
                                    ' miPETValue3 to miPETValue9 and the mando number, so fields 4
                                    ' and 6 to 12 reach it.
                                    If miMando1.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando1.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If

                                Case 2
                                    If miMando2.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando2.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If
                                Case 3
                                    If miMando3.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando3.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If
                                Case 4
                                    If miMando4.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando4.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If
                                Case 5
                                    If miMando5.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando5.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If
                                Case 6
                                    If miMando6.Graba_Lineas_Mesa_All(miPETValue, miPETValue2) = "OK" Then
                                        miRESP = miPETCtrl + "$" + miMando6.Cobra_Mesa(miPETValue, miPETValue3, miPETValue4, miPETValue5, miPETValue6, miPETValue7, miPETValue8, miPETValue9, miTKmando)
                                    End If
                                Case Else
                                    miRESP = miPETCtrl + "$"

                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.CobraMesa, False, "COBRA MESA: " + miPETValue, miTKnum)
                        Case "COMPROBANTE"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, True, "IMPRIME COMPROBANTE", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    ' COMPROBANTE uses action code 1, RECLAMALINEACP code 4 and
                                    ' ANULALINEACP code 5. The returned text becomes the payload
                                    ' in all three cases.
                                    miRESP = miPETCtrl + "$" + miMando1.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.AccionesParaPosWin(miTKmando, 1, miPETValue, "")
                                Case Else
                                    miRESP = miPETCtrl + "$"

                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, False, "IMPRIME COMPROBANTE", miTKnum)
                        Case "RECLAMALINEACP"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, True, "RECLAMAR CP", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    ' Only miPETValue is forwarded here; the fourth argument is
                                    ' always "".
                                    miRESP = miPETCtrl + "$" + miMando1.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.AccionesParaPosWin(miTKmando, 4, miPETValue, "")
                                Case Else
                                    miRESP = miPETCtrl + "$"

                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, False, "RECLAMAR CP", miTKnum)
                        Case "ANULALINEACP"
                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, True, "ANULAR CP", miTKnum)
                            Select Case miTKmando
                                Case 1
                                    ' This is the only action call that forwards miPETValue2 as
                                    ' the fourth argument.
                                    miRESP = miPETCtrl + "$" + miMando1.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case 2
                                    miRESP = miPETCtrl + "$" + miMando2.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case 3
                                    miRESP = miPETCtrl + "$" + miMando3.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case 4
                                    miRESP = miPETCtrl + "$" + miMando4.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case 5
                                    miRESP = miPETCtrl + "$" + miMando5.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case 6
                                    miRESP = miPETCtrl + "$" + miMando6.AccionesParaPosWin(miTKmando, 5, miPETValue, miPETValue2)
                                Case Else
                                    miRESP = miPETCtrl + "$"

                            End Select

                            RaiseEvent EstadoMandos(miTKmando, mMandoPeticion.Impresion, False, "ANULAR CP", miTKnum)
                        Case Else
                            ' Unknown commands get this fixed text with no command echo or "$"
                            ' separator, so a client cannot parse it like the other replies.
                            miRESP = "No entiendo la pregunta"
                    End Select

                End If


                ' SendData returns its argument unchanged, so theData equals miRESP.
                theData = SendData(miRESP)
                If mDebugEnviosAlMando Then
                    RaiseEvent MensajeEnvios(miRESP)
                End If
                ' Construct a response. 
                Dim buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(theData)
                ' Get a response stream and write the response to it.
                Response.ContentType = "text/plain"
                ' ContentLength64 below counts UTF-8 bytes, not characters, so "É" counts as 2 and
                ' the header matches what is written.
                Response.ContentEncoding = System.Text.Encoding.UTF8
                Response.ContentLength64 = buffer.Length
                ' These headers let browser pages served from any origin read the reply.
                Response.Headers.Add("Access-Control-Allow-Credentials", "true")
                Response.Headers.Add("Access-Control-Allow-Origin", "*")
                Response.Headers.Add("Access-Control-Origin", "*")

                Dim output As System.IO.Stream = Response.OutputStream
                ' The write happens inside the lock, so the next queued request cannot overwrite
                ' miRESP or theData before this reply is sent.
                output.Write(buffer, 0, buffer.Length)
                ' You must close the output streams.
                output.Close()
                End SyncLock
            Catch he As HttpListenerException
                ' Logged only; the client still gets whatever was written, and the Finally closes
                ' the response.
                cDebug.Graba_ControlDeErrores("2-GetContextCallBack", he.Message)
            Finally
                ' Always non-Nothing here, since it is assigned before the inner Try. Closing it
                ' sends or ends the reply on every path, including errors and the empty-body exit.
                If Response IsNot Nothing Then
                    Response.Close()
                End If
            End Try

        Catch ex As Exception
            ' Catches failures from EndGetContext and exceptions raised while parsing or
            ' dispatching, such as missing fields 1 to 3 or a non-numeric mando number. Nothing is
            ' rethrown on the callback thread.
            cDebug.Graba_ControlDeErrores("1-GetContextCallBack", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns its input unchanged; the caller uses the result as the exact text encoded into the
    ''' reply.
    ''' </summary>
    Public Function SendData(ByVal dataToSend As String) As String
        Return dataToSend
    End Function

End Class

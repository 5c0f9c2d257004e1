Imports System.Net

''' <summary>
''' Each terminal command as a terminal sends it, to the listeners that the main window started,
''' with its reply and what it changed in the sample database.
''' </summary>
<Collection("Programa")>
Public Class TerminalesTests
    Private ReadOnly p As Programa

    Public Sub New(ByVal programa As Programa)
        p = programa
    End Sub

    ''' <summary>
    ''' Builds the JSON array of table lines that GRABA_LINEAS_MESA_ALL and COBRA_MESA_ALL take.
    ''' Each entry in campos becomes one line object, with the fixed fields for till 0001, document
    ''' MESA__ plus mesa and that table number. Each entry is appended after a comma, so it must
    ''' hold bare "key":value pairs with no leading comma. For example, Lineas("4", """A"":1") gives
    ''' [{..."Código Tarifa":"01","A":1}].
    ''' </summary>
    Private Shared Function Lineas(ByVal mesa As String, ByVal ParamArray campos() As String) As String
        Return "[" & String.Join(",", campos.Select(Function(l) "{""Número Caja"":""0001"",""Número Documento"":""MESA__" & mesa &
            """,""Número Mesa"":""" & mesa & """,""Comensales"":2,""Código Vendedor"":""01"",""Código Almacen"":""001"",""Código Tarifa"":""01""," & l & "}")) & "]"
    End Function

    ''' <summary>
    ''' Avisos is filled by Programa's listener on its own thread, so it is read under the same
    ''' lock.
    ''' </summary>
    Private Function UltimoAviso() As String
        SyncLock p.Avisos
            Return p.Avisos.LastOrDefault()
        End SyncLock
    End Function

    <Fact>
    Public Sub IpstatAnswersWithTheVersion()
        ' A request is TK, the terminal, a number the terminal sends, the command and its
        ' arguments, joined by "|". The reply is the command, "$" and its result.
        Assert.Equal("IPSTAT$OK$5.0.0", Programa.Envia("TK|1|1|IPSTAT"))
    End Sub

    <Fact>
    Public Sub StatusAnswersTerminalsOneToSixAndLightsTheirPanel()
        ' The panel is changed on the window's thread, not on the listener's.
        Dim hiloVentana As Integer = p.Ventana.Invoke(New Func(Of Integer)(Function() Threading.Thread.CurrentThread.ManagedThreadId))
        Dim hilos As New List(Of Integer)
        Dim anota As EventHandler = Sub() hilos.Add(Threading.Thread.CurrentThread.ManagedThreadId)
        AddHandler p.Ventana.ControlVisorMando2.lblStatus.ForeColorChanged, anota
        Assert.Equal("STATUS$OK$5.0.0", Programa.Envia("TK|2|42|STATUS", "8502"))
        RemoveHandler p.Ventana.ControlVisorMando2.lblStatus.ForeColorChanged, anota
        Assert.Equal({hiloVentana, hiloVentana}, hilos)
        Assert.Equal("COMPROBAR CONEXIÓN", p.Ventana.ControlVisorMando2.lblStatus.Text)
        Assert.Equal("42", p.Ventana.ControlVisorMando2.lblNumTicket.Text)
        ' Only terminals one to six are served. Terminal 7 is refused even on the default port.
        Assert.Equal("STATUS$Mando NO Autorizado!", Programa.Envia("TK|7|1|STATUS"))
    End Sub

    <Fact>
    Public Sub RequestsAtTheSameTimeGetEachTheirOwnAnswer()
        ' Twenty requests alternate between table 1 and table 99. The expected replies are taken
        ' one at a time first, and each concurrent reply must equal its own table's reply. A reply
        ' crossing between threads would break the match.
        Dim mesas() As String = Enumerable.Range(0, 20).Select(Function(i) If(i Mod 2 = 0, "1", "99")).ToArray()
        Dim esperadas As New Dictionary(Of String, String) From {
            {"1", Programa.Envia("TK|1|1|LEE_ESTADO_MESA|1")}, {"99", Programa.Envia("TK|1|1|LEE_ESTADO_MESA|99")}}
        Dim respuestas(mesas.Length - 1) As String
        Dim hilos As List(Of Threading.Thread) = Enumerable.Range(0, mesas.Length).Select(
            Function(i) New Threading.Thread(Sub() respuestas(i) = Programa.Envia("TK|1|1|LEE_ESTADO_MESA|" & mesas(i)))).ToList()
        hilos.ForEach(Sub(h) h.Start())
        hilos.ForEach(Sub(h) h.Join())
        Assert.Equal(mesas.Select(Function(m) esperadas(m)), respuestas)
    End Sub

    <Fact>
    Public Sub UnknownCommandIsNotUnderstood()
        Assert.Equal("No entiendo la pregunta", Programa.Envia("TK|1|1|HOLA"))
    End Sub

    <Fact>
    Public Sub AllTablesSendsTheScriptsWithThePictures()
        ' The scripts are separated by "|". Family 001 carries the picture that Programa saved as
        ' imagenes/Familias/001.png, sent as a data URI.
        Dim r As String = Programa.Envia("TK|1|1|ALL_TABLES")
        Assert.StartsWith("ALL_TABLES$DROP TABLE IF EXISTS Familias;|DROP TABLE IF EXISTS Articulos_Gen;", r)
        Assert.Contains("INSERT INTO Familias VALUES('001','Bebidas','0','False','001','BEBIDAS','data:Image/jpg;base64,", r)
        ' Family 004 is left out by the till's filter and 009 is hidden in sale; article 0007 is cancelled.
        Assert.DoesNotContain("INSERT INTO Familias VALUES('004'", r)
        Assert.DoesNotContain("INSERT INTO Familias VALUES('009'", r)
        Assert.Contains("INSERT INTO Articulos_Gen VALUES('0001','Agua',", r)
        Assert.DoesNotContain("VALUES('0007'", r)
        Assert.Contains("INSERT INTO Articulos_MD VALUES('0005','2','2','0004','Entrecot a la brasa'", r)
        Assert.EndsWith("INSERT INTO [Articulos_PlatoAuto] VALUES('1','0001',1,1)", r)
    End Sub

    <Fact>
    Public Sub ParamSegGivesTillCashUpShiftStoreRatesAndTables()
        ' The reply is split on "|". The values at positions 9 to 13 and the table list at the end
        ' match those that DatosTests reads from parMando(1) and lkMesasListaAuto.
        Dim r() As String = Programa.Envia("TK|3|1|PARAM_SEG", "8503").Split("|"c)
        Assert.Equal({"0001", "0001000005", "1", "001", "True"}, r.Skip(9).Take(5))
        Assert.Equal({"01", "01", "02", "01"}, r.Skip(14).Take(4))
        Assert.Equal("1,2,3,4,5,6", r.Last())
    End Sub

    <Fact>
    Public Sub OpenTablesAreListedWithAndWithoutTotals()
        ' The plain list gives '0' as the total. The list with totals gives table 1's total with a
        ' decimal comma and four decimals.
        Dim r As String = Programa.Envia("TK|1|1|MESAS_ABIERTAS")
        Assert.Contains("INSERT OR REPLACE INTO Mesas_Abiertas VALUES('1','01','Juan','0','2','1')", r)
        r = Programa.Envia("TK|1|1|MESAS_ABIERTAS_TOTALES")
        Assert.Contains("INSERT OR REPLACE INTO Mesas_Abiertas VALUES('1','01','Juan','21,5000','2','1')", r)
    End Sub

    <Fact>
    Public Sub TraspasoMovesTheLinesToTheOtherTable()
        ' The lines of table 2 move to table 5 with both the document and the table number
        ' changed, and table 2 is left with state 0. Valor returns the value as the server gives
        ' it (Long for COUNT, Byte for Estado), and Assert.Equal on Object compares the types too.
        Assert.Equal("TRASPASO_MESA$True", Programa.Envia("TK|1|1|TRASPASO_MESA|2|5"))
        Assert.Equal(1L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__5' AND [Número Mesa]='5'"))
        Assert.Equal(0L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__2'"))
        Assert.Equal(CByte(0), Programa.Valor("SELECT Estado FROM [HOS Mesas] WHERE [Número Mesa]='2'"))
    End Sub

    <Fact>
    Public Sub TableStateAndWaiterAreSavedAndRead()
        ' The arguments are the table, its state and the waiter. Reading gives the state, a second
        ' number, the waiter and an empty last field. A table that is unknown gives -1 and no
        ' waiter.
        Assert.Equal("GRABA_ESTADO_MESA$OK", Programa.Envia("TK|1|1|GRABA_ESTADO_MESA|6|1|02"))
        Assert.Equal("LEE_ESTADO_MESA$1|0|02|", Programa.Envia("TK|1|1|LEE_ESTADO_MESA|6"))
        Assert.Equal("LEE_ESTADO_MESA$-1|0||", Programa.Envia("TK|1|1|LEE_ESTADO_MESA|99"))
    End Sub

    <Fact>
    Public Sub LeeLineasGivesTheTablesLinesAsAScript()
        ' The first piece drops the table and the second creates it. After these comes one INSERT
        ' per line, and the sample data gives table 1 two lines.
        Dim r() As String = Programa.Envia("TK|1|1|LEE_LINEAS_MESA|1").Split("|"c)
        Assert.Equal("LEE_LINEAS_MESA$DROP TABLE IF EXISTS Tickets_Lineas;", r(0))
        Assert.EndsWith("'LineaOculta','ID tmp' INTEGER PRIMARY KEY);", r(1))
        Assert.Equal(2, r.Count(Function(s) s.StartsWith("INSERT INTO Tickets_Lineas VALUES('F','0001','MESA__1'")))
    End Sub

    <Fact>
    Public Sub GrabaLineasReplacesTheLinesRecordsAndNotifies()
        Dim avisos As Integer = p.Avisos.Count
        ' The first call saves two lines and the second sends one, so a count of 1 shows that the
        ' lines are replaced, not added to. The commission of 0.15 is 5 percent of the total of 3.
        ' The Fecha text is read day first. The two calls leave one Raldavo row each with Accion 3
        ' and one notification each, the last one being "LP" and CrLf.
        Programa.Envia("TK|1|1|GRABA_LINEAS_MESA_ALL|4|" & Lineas("4", """Código Artículo"":""0002"",""Importe TOTAL"":2.2,""Comisión"":0", """Código Artículo"":""0003"",""Importe TOTAL"":7,""Comisión"":0"))
        Dim r As String = Programa.Envia("TK|1|1|GRABA_LINEAS_MESA_ALL|4|" & Lineas("4",
            """Tipo Venta"":""F"",""Código Artículo"":""0001"",""Descripción"":""Agua mineral 50 cl"",""Fecha"":""16/12/2026 13:05:00"",""Unidades Venta"":2," &
            """Precio Venta Neto"":1.5,""Importe TOTAL"":3,""Comisión"":5,""IVA Venta"":2,""Porcentaje impuesto"":10,""Impuestos Incluidos"":true,""Número Línea"":1,""ID tmp"":77"))
        Assert.Equal("GRABA_LINEAS_MESA_ALL$OK", r)
        Assert.Equal(1L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__4'"))
        Assert.Equal(0.15D, CDec(Programa.Valor("SELECT [Importe Comisión] FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__4'")))
        Assert.Equal(New DateTime(2026, 12, 16, 13, 5, 0), Programa.Valor("SELECT Fecha FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__4'"))
        Assert.Equal(2L, Programa.Valor("SELECT COUNT(*) FROM Raldavo WHERE Accion=3 AND Documento='4'"))
        Assert.Equal(avisos + 2, p.Avisos.Count)
        Assert.Equal("LP" & vbCrLf, UltimoAviso())
    End Sub

    <Fact>
    Public Sub GrabaLineasWithAKeyThatIsNoColumnGivesTheErrorAndKeepsTheLines()
        ' Sabor is no column of the lines, so the error names the key and its value. Table 1 keeps
        ' its two lines, which shows that a failed save leaves the old lines in place.
        Dim r As String = Programa.Envia("TK|1|1|GRABA_LINEAS_MESA_ALL|1|" & Lineas("1", """Sabor"":""Fresa"""))
        Assert.StartsWith("GRABA_LINEAS_MESA_ALL$ERROR AL GRABAR LINEAS. REVISE LA MESA EN EL TPV. Sabor: Fresa", r)
        Assert.Equal(2L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__1'"))
        ' A charge whose lines can't be saved answers no OK and charges nothing.
        Programa.Envia("TK|1|1|IPSTAT")
        ' The fields after the lines are the charge's values. The amount 12.5 and the 20 handed
        ' over are also used by CobraMesaChargesTheTable. The failed save leaves the reply's
        ' result empty and the lines untouched.
        r = Programa.Envia("TK|1|1|COBRA_MESA_ALL|1|" & Lineas("1", """Sabor"":""Fresa""") & "|12.5|20|1|0|01|1|Efectivo")
        Assert.Equal("COBRA_MESA_ALL$", r)
        Assert.Equal(2L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__1'"))
    End Sub

    <Fact>
    Public Sub CobraMesaChargesTheTable()
        ' The till's "print by default" parameter, written as text.
        dVariables.cnn.Execute("UPDATE [Parametros Generales] SET Valor='True' WHERE ID='040045'")
        ' The parameters are reloaded so that the program sees the changed value, which shows up
        ' below as Documento Impreso.
        LecturaTablas.ActualizaDatosFicheros()
        ' The total is 3 + 9.5 = 12.5, and with 20 handed over the change is 7.5. The line at 10%
        ' (IVA Venta 2) has a base of 3 / 1.1 = 2.727, rounded to 2.73, and a tax of 0.27. The
        ' line at 21% (IVA Venta 3) has a base of 9.5 / 1.21 = 7.851, so its tax is 9.5 - 7.85 =
        ' 1.65.
        Dim r As String = Programa.Envia("TK|1|1|COBRA_MESA_ALL|3|" & Lineas("3",
            """Código Artículo"":""0001"",""Unidades Venta"":2,""Unidades Stock"":2,""Precio Venta Neto"":1.5,""Importe TOTAL"":3,""Comisión"":0,""IVA Venta"":2,""Porcentaje impuesto"":10",
            """Código Artículo"":""0006"",""Unidades Venta"":1,""Unidades Stock"":1,""Precio Venta Neto"":9.5,""Importe TOTAL"":9.5,""Comisión"":0,""IVA Venta"":3,""Porcentaje impuesto"":21,""Escandallos"":1") &
            "|12.5|20|1|0|01|1|Efectivo")
        Assert.Equal("COBRA_MESA_ALL$OK", r)
        Assert.Equal(2L, Programa.Valor("SELECT COUNT(*) FROM [Tickets - Lineas] WHERE [Número Documento]='100000008' AND [Aparcado Mesa]=0"))
        Const cabecera As String = "FROM [Tickets - Cabecera] WHERE [Número Documento]='100000008' AND [Número Mesa]='3'"
        Assert.Equal(12.5D, CDec(Programa.Valor("SELECT [Importe TOTAL] " & cabecera)))
        Assert.Equal(2.73D, CDec(Programa.Valor("SELECT [Base Imponible 2] " & cabecera)))
        Assert.Equal(0.27D, CDec(Programa.Valor("SELECT [Importe Impuesto 2] " & cabecera)))
        Assert.Equal(1.65D, CDec(Programa.Valor("SELECT [Importe Impuesto 3] " & cabecera)))
        Assert.Equal(DateTime.Today, Programa.Valor("SELECT Fecha " & cabecera))
        Assert.Equal(True, Programa.Valor("SELECT [Documento Impreso] " & cabecera))
        Const pie As String = "FROM [Tickets - Pie] WHERE [Número Documento]='100000008'"
        Assert.Equal(7.5D, CDec(Programa.Valor("SELECT Cambio " & pie)))
        Assert.Equal("0001000042", Programa.Valor("SELECT [Número Justificante] " & pie))
        ' Article 0006 is a recipe: its ingredients are lowered, and a row is added for one that had none.
        Assert.Equal(98D, CDec(Programa.Valor("SELECT Existencias FROM STOCK WHERE [Código Artículo]='0001'")))
        Assert.Equal(19.75D, CDec(Programa.Valor("SELECT Existencias FROM STOCK WHERE [Código Artículo]='0004'")))
        ' Article 0002 had no stock row, so the new row starts from nothing and ends at -1.
        Assert.Equal(-1D, CDec(Programa.Valor("SELECT Existencias FROM STOCK WHERE [Código Artículo]='0002'")))
        Assert.Equal(1L, Programa.Valor("SELECT COUNT(*) FROM Raldavo WHERE Accion=2 AND Documento='100000008'"))
    End Sub

    <Fact>
    Public Sub ReceiptClaimAndCancelAreRecordedAndNotified()
        Dim avisos As Integer = p.Avisos.Count
        ' All three commands go to terminal 2's listener. Each adds one Raldavo row and one
        ' notification. Terminal 2's panel shows the last command's text.
        Assert.Equal("COMPROBANTE$True", Programa.Envia("TK|2|1|COMPROBANTE|1", "8502"))
        Assert.Equal("RECLAMALINEACP$True", Programa.Envia("TK|2|1|RECLAMALINEACP|1", "8502"))
        Assert.Equal("ANULALINEACP$True", Programa.Envia("TK|2|1|ANULALINEACP|1|Sin hielo", "8502"))
        Assert.Equal(1L, Programa.Valor("SELECT COUNT(*) FROM Raldavo WHERE Mando=2 AND Accion=1 AND Documento='1'"))
        Assert.Equal(1L, Programa.Valor("SELECT COUNT(*) FROM Raldavo WHERE Mando=2 AND Accion=4 AND Documento='1'"))
        Assert.Equal("Sin hielo", Programa.Valor("SELECT Observaciones FROM Raldavo WHERE Mando=2 AND Accion=5"))
        Assert.Equal(avisos + 3, p.Avisos.Count)
        Assert.Equal("ANULAR CP", p.Ventana.ControlVisorMando2.lblImpresion.Text)
    End Sub

    <Fact>
    Public Sub NotificationThatFindsNobodyOrNoAnswerMarksThePosWinButtonRed()
        ' Starting a listener on port 0 and stopping it at once leaves a port where nobody
        ' listens. The notification then fails, and the program marks itself disconnected with the
        ' button red.
        Dim libre As New Sockets.TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        nVariables.lkPoswinPort = CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        Try
            Programa.Envia("TK|1|1|COMPROBANTE|2")
            Assert.False(nVariables.lkSocketConectado)
            Assert.Equal(Color.Red, p.Ventana.butSocket.BackColor)
            ' A peer that takes the connection and never answers.
            nVariables.lkSocketConectado = True
            ' The listener is started again but never accepts or answers, so the notification has
            ' a connection but no reply.
            libre.Start()
            nVariables.lkPoswinPort = CType(libre.LocalEndpoint, IPEndPoint).Port
            Programa.Envia("TK|1|1|COMPROBANTE|2")
            Assert.False(nVariables.lkSocketConectado)
        Finally
            libre.Stop()
            ' The port goes back to Programa's listener even if an assertion fails, because later
            ' tests depend on the notifications arriving.
            nVariables.lkPoswinPort = p.PuertoPosWin
        End Try
        ' A notification that is answered turns the flag and the button back to connected and
        ' green.
        Programa.Envia("TK|1|1|COMPROBANTE|2")
        Assert.True(nVariables.lkSocketConectado)
        Assert.Equal(Color.Green, p.Ventana.butSocket.BackColor)
    End Sub
End Class

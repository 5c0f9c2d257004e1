Imports System.Net
Imports System.Reflection
Imports System.Threading

''' <summary>
''' The main window, its panels and the two dialogs, as the program builds them.
''' </summary>
<Collection("Programa")>
Public Class VentanaTests
    ''' <summary>
    ''' The Programa instance the "Programa" test collection passes in; every test here drives the
    ''' same running window and listeners through it, so each test leaves the connection on the
    ''' default channel and connected for the next one.
    ''' </summary>
    Private ReadOnly p As Programa

    Public Sub New(ByVal programa As Programa)
        p = programa
    End Sub

    Private Shared Sub Pulsa(ByVal control As Control)
        ' OnClick is looked up on Control and invoked by reflection, so the call dispatches to the
        ' control's own override. That lets check boxes toggle, which have no PerformClick, and it
        ' works on panels and dialogs that are never shown.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs an action on the window's thread, as the user's clicks run.
    ''' </summary>
    Private Sub EnVentana(ByVal accion As Action)
        ' Control.Invoke blocks until the action has run on the window's thread, so the next
        ' assertion already sees its effect.
        p.Ventana.Invoke(accion)
    End Sub

    Private Shared Function Espera(ByVal condicion As Func(Of Boolean)) As Boolean
        ' Polls every 50 ms for up to 200 tries, about ten seconds; a False return makes the
        ' calling Assert.True fail instead of hanging the run.
        For intento As Integer = 1 To 200
            If condicion() Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    <Fact>
    Public Sub HeaderShowsVersionTillDemoAndNumberedPanels()
        Assert.Equal("Desarrollo: 5.0.0.0", p.Ventana.Status.Items("Version").Text)
        Assert.Equal("Caja: 0001", p.Ventana.Status.Items("Caja").Text)
        Assert.Equal("DEMO", p.Ventana.Status.Items("Licencia").Text)
        Assert.Equal("Comandas 5.0 [Programa de demostración - Prohibida su venta]", p.Ventana.Text)
        ' The port the program listens on for PosWin is read back from the PosWin INI, not from
        ' the program's own INI.
        Assert.Equal(CStr(p.PuertoPosWin), mINI.PosWin_INI_Lee("ACCESO", "RaldavoPort"))
        ' Each of the six panels shows its number in its tab, from 1 to 6.
        Assert.Equal({"Num.: 1", "Num.: 2", "Num.: 3", "Num.: 4", "Num.: 5", "Num.: 6"},
                     {p.Ventana.ControlVisorMando1, p.Ventana.ControlVisorMando2, p.Ventana.ControlVisorMando3,
                      p.Ventana.ControlVisorMando4, p.Ventana.ControlVisorMando5, p.Ventana.ControlVisorMando6}.Select(Function(c) c.TabMando.Text))
    End Sub

    <Fact>
    Public Sub ConectarStopsAndStartsTheListeners()
        ' The window starts connected, so this first click stops the listeners; with nothing
        ' listening, Envia fails with a WebException.
        EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
        Assert.Equal("Parado", p.Ventana.butConectar.Text)
        Assert.Throws(Of WebException)(Function() Programa.Envia("TK|1|1|IPSTAT"))
        ' A port in use: the message tells it, and the listeners started are stopped again.
        Dim ocupado As New Sockets.TcpListener(IPAddress.Any, 8503)
        ' Holding 8503, a port in the default base-85 range, makes the next start fail part way
        ' through.
        ocupado.Start()
        Try
            ' CierraMensaje runs the click and returns the text of the message it raises.
            Assert.StartsWith("Error al iniciar las comunicaciones", Programa.CierraMensaje(Sub() EnVentana(AddressOf p.Ventana.butConectar.PerformClick)))
            Assert.Equal("Parado", p.Ventana.butConectar.Text)
            Assert.Throws(Of WebException)(Function() Programa.Envia("TK|1|1|IPSTAT"))
        Finally
            ocupado.Stop()
        End Try
        EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
        Assert.Equal("Conectado", p.Ventana.butConectar.Text)
        ' Panel 4 answers on 8504, its base 85 followed by the panel number.
        Assert.Equal("IPSTAT$OK$5.0.0", Programa.Envia("TK|4|1|IPSTAT", "8504"))
    End Sub

    <Fact>
    Public Sub ChannelPicksThePortBaseOfTheNextConnection()
        Dim bases As New List(Of String)
        For Each canal As Integer In Enumerable.Range(0, 6)
            ' Each channel index selects a port base: 0 gives 85, 1 gives 83, and 2 to 5 give 60
            ' to 63.
            EnVentana(Sub() p.Ventana.cboChannelPort.SelectedIndex = canal)
            bases.Add(p.Ventana.txtPort.Text)
        Next
        Assert.Equal({"85", "83", "60", "61", "62", "63"}, bases)
        EnVentana(Sub() p.Ventana.cboChannelPort.SelectedIndex = 2)
        ' Picking a channel is saved at once as its index.
        Assert.Equal("2", mINI.Raldavo_INI_Lee("Configuracion", "Channel"))
        Try
            ' Two clicks stop and restart the listeners, so they reopen on base 60 and panel 1
            ' answers on 6001.
            EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
            EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
            Assert.Equal("IPSTAT$OK$5.0.0", Programa.Envia("TK|1|1|IPSTAT", "6001"))
        Finally
            ' The default channel is restored and the listeners restarted even if an assertion
            ' failed, so later tests find the 85xx ports again.
            EnVentana(Sub() p.Ventana.cboChannelPort.SelectedIndex = 0)
            EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
            EnVentana(AddressOf p.Ventana.butConectar.PerformClick)
        End Try
        Assert.Equal("IPSTAT$OK$5.0.0", Programa.Envia("TK|1|1|IPSTAT"))
    End Sub

    <Fact>
    Public Sub RefrescarDatosReadsTheDatabaseAndThePanelsAgain()
        ' The database is changed behind the program's back; the panels keep serving the tables
        ' they loaded until Refrescar Datos.
        dVariables.cnn.Execute("UPDATE Familias SET Nombre='Entrantes fríos' WHERE [Código Familia]='002'")
        EnVentana(Sub() Pulsa(p.Ventana.ControlVisorMando4.chkFAMLista))
        ' The panel check box saves its setting under that panel's own section, here Mando4.
        Assert.Equal("1", mINI.Raldavo_INI_Lee("Mando4", "FamiliaVerPorLista"))
        Assert.DoesNotContain("Entrantes fríos", Programa.Envia("TK|4|1|ALL_TABLES", "8504"))
        ' Refrescar Datos rereads the database, and panel 4's ALL_TABLES reply now carries the new
        ' family name.
        EnVentana(AddressOf p.Ventana.butBD.PerformClick)
        Assert.Contains("INSERT INTO Familias VALUES('002','Entrantes fríos'", Programa.Envia("TK|4|1|ALL_TABLES", "8504"))
        ' Only the fifth "|"-separated field, index 4, of the PARAM_SEG reply is checked.
        Assert.Equal("True", Programa.Envia("TK|4|1|PARAM_SEG", "8504").Split("|"c)(4))
    End Sub

    <Fact>
    Public Sub PanelWithNoSettingsWritesTheDefaultsAndSavesEachBox()
        ' Panel 8 has no section in the INI, so setting its number writes the defaults:
        ' PLUVerPorLista 0 and CambioImportes 1.
        Dim panel As New ControlVisorMando With {.NumeroDeMando = 8}
        Assert.Equal("0", mINI.Raldavo_INI_Lee("Mando8", "PLUVerPorLista"))
        Assert.Equal("1", mINI.Raldavo_INI_Lee("Mando8", "CambioImportes"))
        Assert.True(panel.chkSEGAnularLineas.Checked)
        Assert.False(panel.chkPLULista.Checked)
        ' Each click saves at once, flipping the stored value: PLUVerPorLista goes from 0 to 1 and
        ' CambioImportes from 1 to 0.
        Pulsa(panel.chkPLULista)
        Pulsa(panel.chkSEGCambiarImportes)
        Assert.Equal("1", mINI.Raldavo_INI_Lee("Mando8", "PLUVerPorLista"))
        Assert.Equal("0", mINI.Raldavo_INI_Lee("Mando8", "CambioImportes"))
    End Sub

    <Fact>
    Public Sub DemoLimitStopsCountsDownRefusesClosingAndStartsAgain()
        ' The window's private demo object is reached by reflection so that its timers can be sped
        ' up.
        Dim demo As Object = GetType(frmPrincipal).GetProperty("mDemo", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p.Ventana)
        ' The demo's minutes and seconds are made to pass faster.
        Dim acelera = Sub(nombre As String, ms As Integer)
                          Dim t As Timers.Timer = GetType(classDemo).GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(demo)
                          ' The timer is stopped and started again so that the new interval counts
                          ' from now.
                          t.Stop()
                          t.Interval = ms
                          t.Start()
                      End Sub
        ' At 100 ms aTimer reaches the demo limit quickly; the button then reads "Stop demo en …"
        ' and then a countdown starting near "Demo en 00:04:5…".
        acelera("aTimer", 100)
        Assert.True(Espera(Function() p.Ventana.butConectar.Text.StartsWith("Stop demo en ")))
        Assert.True(Espera(Function() p.Ventana.butConectar.Text.StartsWith("Demo en 00:04:5")))
        Assert.False(p.Ventana.butConectar.Enabled)
        Assert.Throws(Of WebException)(Function() Programa.Envia("TK|1|1|IPSTAT"))
        ' Closing is refused while the countdown runs; only the message text before its first
        ' carriage return is compared.
        Assert.Equal("Espere que termine el contador de Demo.", Programa.CierraMensaje(Sub() EnVentana(AddressOf p.Ventana.Close)).Split(ControlChars.Cr)(0))
        Assert.True(p.Ventana.Visible)
        ' At 5 ms the countdown ends within the wait, after which the window reconnects by itself
        ' and clears lkEsperaDemo.
        acelera("bTimer", 5)
        Assert.True(Espera(Function() p.Ventana.butConectar.Text = "Conectado"))
        Assert.True(p.Ventana.butConectar.Enabled)
        Assert.False(nVariables.lkEsperaDemo)
        Assert.Equal("IPSTAT$OK$5.0.0", Programa.Envia("TK|1|1|IPSTAT"))
    End Sub

    <Fact>
    Public Sub DebugLogsWriteRequestsAndReplies()
        ' Both logs are turned on for one request only; the Finally turns them off so that other
        ' tests write nothing.
        mMain.mDebugPeticionesDelMando = True
        mMain.mDebugEnviosAlMando = True
        Try
            Programa.Envia("TK|1|77|IPSTAT")
        Finally
            mMain.mDebugPeticionesDelMando = False
            mMain.mDebugEnviosAlMando = False
        End Try
        ' The request is logged with its first three fields joined: "TK|1|77|IPSTAT" becomes
        ' "TK177 IPSTAT".
        Assert.Contains("TK177 IPSTAT", File.ReadAllText(Path.Combine(nVariables.lkPathPrograma, "DebugPeticionesMando.txt")))
        Assert.Contains("IPSTAT$OK$5.0.0", File.ReadAllText(Path.Combine(nVariables.lkPathPrograma, "DebugEnviosAlMando.txt")))
    End Sub

    <Fact>
    Public Sub ConfiguracionShowsAndSavesEachValue()
        Dim config As New frmConfig()
        config.Show()
        Assert.Equal("127.0.0.1", config.txtPoswinIP.Text)
        Assert.Equal(CStr(p.PuertoPosWin), config.txtPoswinPort.Text)
        Assert.Equal(nVariables.lkPathImagenes, config.txtCarpetaImagenes.Text)
        config.txtMesasTodas.Text = ""
        ' With the table list emptied, reading from PosWin fills it with the six tables,
        ' "1,2,3,4,5,6".
        config.butLeerMesasPoswin.PerformClick()
        Assert.Equal("1,2,3,4,5,6", config.txtMesasTodas.Text)
        config.chkSpeed.Checked = True
        config.rdoListaMesasAutomatica.Checked = False
        config.rdoMesasDiferentesPorMando.Checked = False
        ' The picture folder typed without its final separator serves at the next Refrescar Datos.
        config.txtCarpetaImagenes.Text = Path.Combine(Programa.Carpeta, "imagenes")
        ' Salir is the button that writes the form's values to the INI; the assertions after it
        ' read them back.
        config.butSalir.PerformClick()
        EnVentana(AddressOf p.Ventana.butBD.PerformClick)
        ' After Refrescar Datos the family row carries its picture as a data URI, which shows that
        ' the folder without a final separator was still read.
        Assert.Contains("VALUES('001','Bebidas','0','False','001','BEBIDAS','data:Image/", Programa.Envia("TK|1|1|ALL_TABLES"))
        Assert.Equal("1", mINI.Raldavo_INI_Lee("Configuracion", "Speed"))
        ' The viewer skips its pause only when the setting reads "1".
        Assert.Equal("1", nVariables.lkSpeed)
        Assert.Equal("1,2,3,4,5,6", mINI.Raldavo_INI_Lee("Mesas", "Lista"))
        Assert.False(mINI.miBool(mINI.Raldavo_INI_Lee("Mesas", "Lista Automatica")))
        Assert.Equal(CStr(p.PuertoPosWin), mINI.Raldavo_INI_Lee("Configuracion", "PoswinPort"))
        ' With tables no longer set per panel, the list for panel 3 reads empty.
        Assert.Equal("", mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 3"))
    End Sub

    <Fact>
    Public Sub LicenciaRefusesAWrongSerialAndAWrongKey()
        ' A key is stored first so the dialog can be seen loading it.
        mINI.Raldavo_INI_Graba("Licencia", "Clave", "999")
        Dim licencia As New frmLicencia()
        licencia.Show()
        Assert.Equal("0123456789", licencia.txtAsociadoA.Text)
        Assert.Equal("999", licencia.txtClaveSeguridad.Text)
        licencia.txtNumeroSerie.Text = "12345678-1234"
        Dim validado As MethodInfo = GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Validation rejects a serial of the wrong shape, and nothing is saved.
        Assert.Equal("Número de serie incorrecto", Programa.CierraMensaje(Sub() validado.Invoke(licencia.txtNumeroSerie, {EventArgs.Empty})))
        Assert.Equal("", mINI.Raldavo_INI_Lee("Licencia", "Serie"))
        ' The serial now has the expected shape, but the key does not match it.
        licencia.txtNumeroSerie.Text = "12345678-12345678"
        licencia.txtClaveSeguridad.Text = "123456789012345"
        Pulsa(licencia.butComprobar)
        ' A failed Comprobar clears the typed key, stores an empty key and leaves the program in
        ' demo.
        Assert.Equal("", licencia.txtClaveSeguridad.Text)
        Assert.Equal("", mINI.Raldavo_INI_Lee("Licencia", "Clave"))
        Assert.True(nVariables.lkEsDemo)
        ' The dialog is disposed here because the test never closes it.
        licencia.Dispose()
    End Sub
End Class

''' <summary>
''' A settings form that copies configuration held in nVariables fields and in the program's INI
''' file into its controls on load, and writes the controls back when the exit button is clicked.
''' butSalir_Click both updates the nVariables fields and persists each value through mINI, so the
''' rest of the program sees the changes at once and they survive a restart. Nothing is saved until
''' that button is clicked. Other buttons open the INI file in Notepad, show the licence dialog,
''' refill the table list through LecturaTablas, or pick the image folder.
''' </summary>
Public Class frmConfig

    Private Sub butSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSalir.Click

        nVariables.lkPathImagenes = txtCarpetaImagenes.Text
        ' A non-empty path gets a trailing backslash, so "C:\Img" is saved as "C:\Img\". An empty
        ' path stays empty rather than becoming a lone backslash.
        If lkPathImagenes > "" And Strings.Right(lkPathImagenes, 1) <> "\" Then lkPathImagenes = lkPathImagenes & "\"
        mINI.Raldavo_INI_Graba("Configuracion", "PathImagenes", nVariables.lkPathImagenes)

        nVariables.lkPoswinIP = txtPoswinIP.Text
        mINI.Raldavo_INI_Graba("Configuracion", "PoswinIP", nVariables.lkPoswinIP)

        nVariables.lkPoswinPort = txtPoswinPort.Text
        mINI.Raldavo_INI_Graba("Configuracion", "PoswinPort", txtPoswinPort.Text)

        ' The checkbox state is converted by mINI.Bool_01 before it is stored and saved.
        nVariables.lkSpeed = mINI.Bool_01(chkSpeed.Checked)
        mINI.Raldavo_INI_Graba("Configuracion", "Speed", nVariables.lkSpeed)

        If chkArranqueDesdeTpv.Checked = True Then
            mINI.Raldavo_INI_Graba("Configuracion", "PoswinArranque", "1")
            ' The PosWin startup entry points at a ClickOnce shortcut (.appref-ms) on the desktop.
            ' It is written only when that entry is empty, so an existing path is kept.
            If mINI.PosWin_INI_Lee("ACCESO", "RaldavoArranque") = "" Then
                mINI.PosWin_INI_Graba("ACCESO", "RaldavoArranque", My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & My.Application.Info.ProductName & ".appref-ms")
            End If
        Else
            ' Turning the option off clears both this program's flag and the PosWin entry.
            mINI.Raldavo_INI_Graba("Configuracion", "PoswinArranque", "")
            mINI.PosWin_INI_Graba("ACCESO", "RaldavoArranque", "")
        End If

        nVariables.lkMesasListaCheckAuto = rdoListaMesasAutomatica.Checked
        mINI.Raldavo_INI_Graba("Mesas", "Lista Automatica", nVariables.lkMesasListaCheckAuto)
        ' Automatic mode blanks the saved manual list, so a stale list cannot be read back later.
        If nVariables.lkMesasListaCheckAuto Then
            mINI.Raldavo_INI_Graba("Mesas", "Lista", "")
        Else
            nVariables.lkMesasLista = txtMesasTodas.Text
            mINI.Raldavo_INI_Graba("Mesas", "Lista", nVariables.lkMesasLista)
        End If

        nVariables.lkMesasListaDiferentePorMando = rdoMesasDiferentesPorMando.Checked
        mINI.Raldavo_INI_Graba("Mesas", "Diferentes por Mando", nVariables.lkMesasListaDiferentePorMando)
        ' Unless each remote has its own list, all six per-remote keys are blanked for the same
        ' reason.
        If Not nVariables.lkMesasListaDiferentePorMando Then
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 1", "")
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 2", "")
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 3", "")
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 4", "")
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 5", "")
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 6", "")
        Else
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 1", txtMesasMando1.Text)
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 2", txtMesasMando2.Text)
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 3", txtMesasMando3.Text)
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 4", txtMesasMando4.Text)
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 5", txtMesasMando5.Text)
            mINI.Raldavo_INI_Graba("Mesas", "Lista mesas mando 6", txtMesasMando6.Text)
        End If

        ' The form closes only after every write above has returned.
        Me.Close()

    End Sub
    Private Sub butLecturaINI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLecturaINI.Click
        Try
            ' The INI is opened from the program folder. If Notepad cannot be started, Shell
            ' throws and a message is shown instead.
            Shell("notepad.exe " & nVariables.lkPathPrograma & "\" & nVariables.lkNombreFicheroINI, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox("NO ENCUENTRO EL BLOCK DE NOTAS")
        End Try
    End Sub
    Private Sub butAccesoLicencia_Click(sender As System.Object, e As System.EventArgs) Handles butAccesoLicencia.Click
        frmLicencia.ShowDialog()
    End Sub
    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Any failed assignment is skipped and loading carries on. A stored PoswinArranque "1"
        ' converts to True, but an empty value fails to convert, so the checkbox stays unchecked.
        On Error Resume Next

        txtCarpetaImagenes.Text = nVariables.lkPathImagenes

        txtPoswinIP.Text = nVariables.lkPoswinIP

        txtPoswinPort.Text = nVariables.lkPoswinPort

        chkSpeed.Checked = nVariables.lkSpeed

        chkArranqueDesdeTpv.Checked = mINI.Raldavo_INI_Lee("Configuracion", "PoswinArranque")

        ' The per-remote lists are read straight from the INI because no nVariables fields hold
        ' them.
        txtMesasMando1.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 1")
        txtMesasMando2.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 2")
        txtMesasMando3.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 3")
        txtMesasMando4.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 4")
        txtMesasMando5.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 5")
        txtMesasMando6.Text = mINI.Raldavo_INI_Lee("Mesas", "Lista mesas mando 6")

        txtMesasTodas.Text = nVariables.lkMesasLista

        rdoListaMesasAutomatica.Checked = nVariables.lkMesasListaCheckAuto
        rdoMesasDiferentesPorMando.Checked = nVariables.lkMesasListaDiferentePorMando

    End Sub
    Private Sub butLeerMesasPoswin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLeerMesasPoswin.Click
        ' This replaces the textbox contents, but the list is saved only when the exit button is
        ' clicked.
        txtMesasTodas.Text = LecturaTablas.Lee_Mesas_Asignadas()

    End Sub
    Private Sub butCarpetaImagenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCarpetaImagenes.Click

        Dim mCambio As New System.Windows.Forms.FolderBrowserDialog
        mCambio.Description = "Debe de seleccionar la carpeta donde se encuentren las imagenes"
        ' The dialog result is ignored. Because SelectedPath is preset to the current text,
        ' cancelling leaves the textbox unchanged.
        mCambio.SelectedPath = txtCarpetaImagenes.Text
        mCambio.ShowDialog()
        txtCarpetaImagenes.Text = mCambio.SelectedPath

    End Sub


End Class

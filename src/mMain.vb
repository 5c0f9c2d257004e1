''' <summary>
''' Starts the program: exits if another instance is running, loads paths, port and debug flags from
''' its own INI file, and reads the POSWIN.INI values that give the SQL Server, the database name
''' and the till number. If POSWIN.INI yields no financial year, the user picks its folder once
''' before the program gives up. The licence is then checked to set the remote-control limit and
''' demo mode, and only after that is the main form shown modally.
''' </summary>
Module mMain

    Public mConfig As New classIni
    Public mDebugPeticionesDelMando As Boolean = False
    Public mDebugEnviosAlMando As Boolean = False

    <STAThread>
    Sub Main()
        ' Errors are skipped, not raised: for example, a non-numeric Channel value makes CByte
        ' fail, and lkChannelPort keeps its earlier value.
        On Error Resume Next

        If mControl.PrevInstance Then
            End
        End If

        mControl.CrearDirectorioSiNoExiste()


        pwPROGRAMA_PATH = mINI.Raldavo_INI_Lee("Configuracion", "Path")
        lkPathImagenes = mINI.Raldavo_INI_Lee("Configuracion", "PathImagenes")
        lkSpeed = mINI.Raldavo_INI_Lee("Configuracion", "Speed")
        lkChannelPort = CByte(mINI.Raldavo_INI_Lee("Configuracion", "Channel"))
        ' A non-empty image path always ends in a backslash, so file names can be appended to it
        ' directly.
        If lkPathImagenes > "" And Right(lkPathImagenes, 1) <> "\" Then lkPathImagenes = lkPathImagenes & "\"
        pwEjercicioDefecto = mINI.PosWin_INI_Lee("ACCESO", "Ejercicio")
        If pwEjercicioDefecto = "" Then
            Dim f As New FolderBrowserDialog
            f.Description = "Debe de seleccionar la carpeta donde se encuentra el fichero POSWIN.INI"
            f.SelectedPath = "C:\PosWin\V8.5\Bin\Enlaces\SectorHOS\ProgramaTCEN"
            f.ShowDialog()
            pwPROGRAMA_PATH = f.SelectedPath
            mINI.Raldavo_INI_Graba("Configuracion", "Path", pwPROGRAMA_PATH)

            ' The year is read again after the chosen folder is saved; if it is still empty, the
            ' program ends.
            pwEjercicioDefecto = mINI.PosWin_INI_Lee("ACCESO", "Ejercicio")
            If pwEjercicioDefecto = "" Then
                MsgBox("Debe de seleccionar la carpeta donde se encuentra el fichero POSWIN.INI", MsgBoxStyle.Critical, "Servidor de Comandas")
                End
            End If
        End If
        pwBD_SQL_SERVER = mINI.PosWin_INI_Lee("SQL Server", "Servidor")
        ' The year is appended to a fixed prefix, so a year of "25" gives "PW8_EMP000_HOS25".
        pwBD_MAESTRO = "PW8_EMP000_HOS" & pwEjercicioDefecto
        pwNUMERO_CAJA = mINI.PosWin_INI_Lee("ACCESO", "Caja")
        mDebugPeticionesDelMando = mINI.miBool(mINI.Raldavo_INI_Lee("Configuracion", "Debug"))
        mDebugEnviosAlMando = mINI.miBool(mINI.Raldavo_INI_Lee("Configuracion", "DebugE"))

        ControlLicencia()


        frmPrincipal.ShowDialog()
    End Sub

    Private Sub ControlLicencia()
        Dim SerieTerminal As String = mINI.PosWin_INI_Lee("ACCESO", "SERIE")

        Dim SerieLicencia As String = mINI.Raldavo_INI_Lee("Licencia", "Serie")
        Dim ClaveLicencia As String = mINI.Raldavo_INI_Lee("Licencia", "Clave")

        If SerieTerminal > "" And SerieLicencia > "" And ClaveLicencia > "" Then
            ' Characters 11 and 12 of the licence serial choose the limit: "31" gives 3 remote
            ' controls and "32" gives 6. Any other code sets demo mode and returns without
            ' checking the key.
            Dim codigoLicencia As String = Mid(SerieLicencia, 11, 2)
            If codigoLicencia = "31" Then
                NumMaxMandos = 3
            ElseIf codigoLicencia = "32" Then
                NumMaxMandos = 6
            Else
                NumMaxMandos = 6
                lkEsDemo = True
                Exit Sub
            End If
            Dim claveCalculada As String = obtenerClaveSeguridad_V8(SerieLicencia, SerieTerminal, "00000-00000")
            ' Only a matching key clears lkEsDemo; a mismatch leaves it as it was.
            If claveCalculada = ClaveLicencia Then lkEsDemo = False
        Else
            NumMaxMandos = 6
            lkEsDemo = True
        End If
    End Sub

End Module

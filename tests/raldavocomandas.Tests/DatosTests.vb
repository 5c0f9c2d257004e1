''' <summary>
''' The load of the database at start (LecturaTablas.ActualizaDatosFicheros) and the INI files.
''' </summary>
<Collection("Programa")>
Public Class DatosTests

    <Fact>
    Public Sub ActualizaDatosFicherosBuildsTheScriptsAndTheTerminalsParameters()
        ' The counts and values come from the sample database that Programa's program is loaded
        ' against. Terminals 1 and 6 get the same open cash-up, so each terminal's parameters are
        ' filled from one shared load.
        Assert.True(LecturaTablas.ActualizaDatosFicheros())
        Assert.Equal(3, dVariables.MiFamilia.Tot_Registros)
        Assert.Equal(6, dVariables.MiArticulo.Tot_Registros)
        Assert.StartsWith("CREATE TABLE IF NOT EXISTS Articulos_Gen('Código Artículo','Descripción Breve',", dVariables.MiArticulo.Create)
        Assert.Equal("01", dVariables.pTPV.FormaPagoDefecto)
        Assert.Equal(1, dVariables.pTPV.GrupoPagoDefecto)
        Assert.Equal("02", dVariables.TarifaSalon(2))
        Assert.Equal("1,2,3,4,5,6", nVariables.lkMesasListaAuto)
        With nVariables.parMando(1)
            Assert.Equal({"0001", "0001000005", "1", "001"}, {.numCaja, .numArqueo, CStr(.numTurno), .CodAlmacen})
            Assert.True(.ClasificacionPorUbicacion)
            Assert.False(.ComensalesObligatorios)
        End With
        Assert.Equal("0001000005", nVariables.parMando(6).numArqueo)
    End Sub

    <Fact>
    Public Sub WithNoOpenCashUpTheLoadStopsWithItsMessageAndNoListener()
        ' Closing every cash-up makes the load find none open. The program is shared by the whole
        ' collection, so the Finally must put this back for the other tests.
        dVariables.cnn.Execute("UPDATE Arqueos SET Abierto=0")
        Dim ventana As New frmPrincipal()
        Try
            ' CierraMensaje closes the box that Show raises and gives its text. The connect
            ' button's text shows that the listeners were not started.
            Assert.Equal("ANTES DE COMENZAR CON LOS MANDOS, DEBE ABRIR UN ARQUEO EN EL T.P.V.", Programa.CierraMensaje(AddressOf ventana.Show))
            Assert.NotEqual("Conectado", ventana.butConectar.Text)
        Finally
            ventana.Dispose()
            ' The program's connection is opened again, then the one cash-up is reopened and the
            ' data reloaded, leaving the shared program as the other tests expect.
            SQLServer.BD_Abrir()
            dVariables.cnn.Execute("UPDATE Arqueos SET Abierto=1 WHERE [Número Serie Arqueo]='0001000005'")
            LecturaTablas.ActualizaDatosFicheros()
        End Try
    End Sub

    <Fact>
    Public Sub IniIsReadWithoutRegardToCaseWithDefaults()
        Dim fichero As String = nVariables.lkNombreFicheroINI
        ' The INI name points to a scratch file. The Finally restores it because the program is
        ' shared.
        nVariables.lkNombreFicheroINI = "Prueba.ini"
        Try
            ' With no file written yet, the read gives the empty default.
            Assert.Equal("", mINI.Raldavo_INI_Lee("Mesas", "Lista"))
            ' The key has a different case and spaces around it and its value, and the section is
            ' asked for in lower case. The read still finds it and gives the value trimmed.
            File.WriteAllText(Path.Combine(nVariables.lkPathPrograma, "Prueba.ini"), "[Mesas]" & vbCrLf & " LISTA = 1,2 " & vbCrLf & "[Otra]" & vbCrLf & "Clave=x" & vbCrLf)
            Assert.Equal("1,2", mINI.Raldavo_INI_Lee("mesas", "Lista"))
            ' Clave exists only under [Otra], so it is not found in Mesas.
            Assert.Equal("", mINI.Raldavo_INI_Lee("Mesas", "Clave"))
            Assert.Equal("", mINI.Raldavo_INI_Lee("Nada", "Lista"))
        Finally
            nVariables.lkNombreFicheroINI = fichero
        End Try
    End Sub

    <Fact>
    Public Sub IniWriteReplacesOrAddsOneValueAndKeepsTheRest()
        Dim fichero As String = nVariables.lkNombreFicheroINI
        nVariables.lkNombreFicheroINI = "Escritura.ini"
        Dim ruta As String = Path.Combine(nVariables.lkPathPrograma, "Escritura.ini")
        Try
            ' The lines end in LF alone, and there is a comment line and a blank line before
            ' [Otra]. All of these must come back unchanged.
            File.WriteAllText(ruta, "; notas" & vbLf & "[Mesas]" & vbLf & "Lista=1" & vbLf & vbLf & "[Otra]" & vbLf & "Clave=x" & vbLf)
            ' The existing Lista line is replaced, and it takes the key's spelling from this call,
            ' giving "lista=7".
            mINI.Raldavo_INI_Graba("MESAS", "lista", "7")
            ' A new key in an existing section goes after that section's last line with text, so
            ' it comes before the blank line.
            mINI.Raldavo_INI_Graba("Mesas", "Nueva", "8")
            ' A section that is missing is appended at the end of the file, with its key.
            mINI.Raldavo_INI_Graba("Tercera", "Clave", "9")
            Assert.Equal({"; notas", "[Mesas]", "lista=7", "Nueva=8", "", "[Otra]", "Clave=x", "[Tercera]", "Clave=9"}, File.ReadAllLines(ruta))
        Finally
            nVariables.lkNombreFicheroINI = fichero
        End Try
    End Sub
End Class

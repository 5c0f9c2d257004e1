''' <summary>
''' Opens and closes the shared ADODB connection kept in dVariables.cnn, pointed at the master
''' database on the configured SQL Server. Each routine first tags the debug context with the data
''' layer and this module, so a failure is logged through Graba_ControlDeErrores and reported as
''' False instead of thrown. BD_Abrir has to run before BD_Cerrar.
''' </summary>
Module SQLServer
    Public Function BD_Abrir() As Boolean
        nVariables.cDebug.NumeroDeMando = 0
        nVariables.cDebug.Capa = "Datos"
        nVariables.cDebug.ClaseForm = "SQLServer"
        Try
            dVariables.cnn = New ADODB.Connection

            dVariables.cnn.ConnectionString = "Provider=MSDataShape.1;Data Provider=SQLOLEDB.1;Server=" & nVariables.pwBD_SQL_SERVER & ";Database=" & nVariables.pwBD_MAESTRO & ";Uid=sa;Pwd=<password>;"
            If dVariables.cnn.State = ADODB.ObjectStateEnum.adStateClosed Then
                dVariables.cnn.Open()
            End If
            Return True
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("BD_Abrir", ex.Message)
            Return False
        End Try
    End Function

    ' Cerrar conexión con el servidor SQL
    Public Function BD_Cerrar() As Boolean
        nVariables.cDebug.NumeroDeMando = 0
        nVariables.cDebug.Capa = "Datos"
        nVariables.cDebug.ClaseForm = "SQLServer"
        Try
            ' If BD_Abrir never ran, cnn is Nothing and Close throws, which is caught, logged and
            ' returned as False.
            dVariables.cnn.Close()
            Return True
        Catch ex As Exception
            nVariables.cDebug.Graba_ControlDeErrores("BD_Cerrar", ex.Message)
            Return False
        End Try
    End Function

End Module

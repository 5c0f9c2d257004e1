''' <summary>
''' Loads the till's reference tables from the main database and turns each one into three text
''' scripts for a local table: a DROP, a CREATE built from the source columns, and a run of INSERT
''' statements joined by '|'. The scripts and a row count are stored on holder objects in
''' dVariables. ActualizaDatosFicheros opens the connection and calls the loaders in a fixed order.
''' It then reads the till's general parameters through LeePG, finds the open cash-up and shift, and
''' picks the salon tariffs for that shift before copying the settings into every parMando slot.
''' Every query goes through the shared dVariables.strSQL and dVariables.cnn, so each call
''' overwrites the query text left by the previous one. The remaining functions read and write
''' single parameters, work out the next receipt number and list the tables.
''' </summary>
Module LecturaTablas

    ''' <summary>
    ''' Returns True only when an open cash-up exists for the till. Otherwise, or when an exception
    ''' is logged here, it returns False, the Boolean default. The loaders' own return values are
    ''' never checked: a loader that fails only logs its error, and loading moves on to the next
    ''' table.
    ''' </summary>
    Public Function ActualizaDatosFicheros() As Boolean
        cDebug.NumeroDeMando = 0 ' PINCHA EN esta instruccion al entrar en modo Debug
        cDebug.Capa = "Datos"
        cDebug.ClaseForm = "ActualizaDatosFicheros"
        Try
            ' The connection opened here is the dVariables.cnn that every loader below queries.
            ' This method closes it only when no cash-up is open.
            SQLServer.BD_Abrir()
            ' Families are loaded first, and this loader applies the per-till family filter. Only
            ' families that are not hidden in sale and that pass the till's filter rows reach the
            ' local Familias scripts.
            Lee_rs_Familias()                   '.- Familias

            '#####################    ESTAS TRES B.D. SE REFEREN A LOS ARTICULOS   #####################
            Lee_rs_Articulos_Gen()              '.- Articulos (General)
            ' Proportions and prices are copied with SELECT *, so their local columns follow
            ' whatever columns the server tables have at load time.
            Lee_rs_Articulos_Prop()             '.- Articulos (Proporciones)
            Lee_rs_Articulos_PVP()              '.- Articulos (Precios de Venta)

            '#####################    SON PARA LOS MENUS DEL DIA   #####################
            Lee_rs_Articulos_MD_concep()        '.- Menu del Dia (Conceptos)
            ' Runs after the menu concepts. Each menu line is joined to its article to bring in
            ' descriptions, family and preparation centres.
            Lee_rs_Articulos_MD()               '.- Menu del Dia

            '#####################    SON PARA LOS PLATOS DEL FAST FOOD   #####################
            Lee_rs_Articulos_FF()               '.- Fast Food

            '#####################    AHORA COMIENZAN LOS DEMAS D.B.   #####################
            Lee_rs_Empleados()                  '.- Empleados
            Lee_rs_Combinables()                '.- Combinables
            Lee_rs_OrdenPlatos()                '.- Centros de Preparacion (Orden de Platos)
            Lee_rs_Conceptos()                  '.- Centros de Preparacion (Conceptos)
            ' Only the list of tariffs is copied here. Which tariff each salon uses is chosen
            ' later from the shift, once the parameters are known.
            Lee_rs_Tarifas()                    '.- Tarifas
            Lee_rs_Impuestos()                  '.- Impuestos
            Lee_rs_FormasPago()                 '.- Formas de Pago
            Lee_rs_PlatosAutomaticos()          '.- Platos Automaticos

            '###########   OJO QUE ESTE SE QUEDA ABIERTO PARA CAPTURAR TODAS LAS LINEAS DE LOS TICKETS   ###########
            Lee_rs_TicketsLineas()              '.- Tickets-Lineas ( Es necesario para los TICKETS EN UN SOlO DOCUMENTO)

            ' Filled before the parameters are checked, so lkMesasListaAuto holds the table list
            ' even when no cash-up is open and loading stops.
            nVariables.lkMesasListaAuto = Lee_Mesas_Asignadas()   ' Se genera la Lista SOLO POR SEGURIDAD de todas las mesas

            ' Tariffs are chosen by the shift read inside Inicializa_PARAMETROS, so they can only be
            ' assigned after it succeeds.
            If Inicializa_PARAMETROS() = True Then
                ' The True/False result is not checked. When the shift has no row in HOS Turnos,
                ' every TarifaSalon entry keeps whatever it held before.
                Asignar_Tarifas_Segun_Turno_Actual()

                ' Slot 1 is filled from the till state just read by Inicializa_PARAMETROS and then
                ' serves as the template for the other slots.
                With nVariables.parMando(1)
                    .numCaja = dVariables.pTPV.numeroCaja
                    .numArqueo = dVariables.pTPV.Arqueo_Actual
                    .numTurno = dVariables.pTPV.Turno_Actual
                    ' Only the first three characters of the warehouse code are kept, e.g. "ALM01"
                    ' becomes "ALM". A code of three characters or fewer is kept whole.
                    .CodAlmacen = Left(dVariables.pTPV.Codigo_Almacen, 3)

                    ' ******************************  LECTURA DE PARAMETROS DE LA BASE DE DATOS  ********************************************************************************************************************************************
                    .ClasificacionPorUbicacion = LeePG("040803")
                    .ComensalesObligatorios = LeePG("040510")
                    ' *********************************************************************************************************************************************************************************************************************
                End With

                ' Slots 2 to NumMaxMandos are each assigned from slot 1. When NumMaxMandos is 1 or
                ' less, the loop body never runs and only slot 1 is set.
                For Mi_mando As Integer = 2 To NumMaxMandos
                    parMando(Mi_mando) = parMando(1)
                Next Mi_mando
                ' True is set only on this branch. Every other exit, including the catch, leaves
                ' the Boolean default False.
                ActualizaDatosFicheros = True
            Else
                ' ***************************************************************
                '.-  Si no encuentra los parámetros necesarios en la tabla,
                ' finaliza la carga del programa
                MsgBox("ANTES DE COMENZAR CON LOS MANDOS, DEBE ABRIR UN ARQUEO EN EL T.P.V.", MsgBoxStyle.Information, "Atención")
                ' The connection is closed only on this path; on success it is left open.
                SQLServer.BD_Cerrar()
                ActualizaDatosFicheros = False
            End If

        Catch ex As Exception
            ' An exception from opening the database or from filling parMando is logged under
            ' "LecturaTablas", and the method returns False.
            cDebug.Graba_ControlDeErrores("LecturaTablas", ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Fills dVariables.pTPV and dVariables.pg from the till's general parameters, looks up the
    ''' group and description of the default payment method, then searches for the open cash-up.
    ''' Returns True only when Ultimo_Arqueo_Abierto leaves a cash-up number other than "NULO". Any
    ''' exception, such as a failed conversion of a parameter value, is logged and the method
    ''' returns False.
    ''' </summary>
    Private Function Inicializa_PARAMETROS() As Boolean
        Try
            ' Learning mode starts off on every load, whatever it held before.
            dVariables.pTPV.MODO_Aprendizaje = False
            dVariables.pTPV.numeroCaja = CStr(LeePG("040010"))                    '.- DATOS 4: Número Caja
            dVariables.pTPV.numeroCaja = pwNUMERO_CAJA
            dVariables.pTPV.Codigo_Almacen = CStr(LeePG("040020"))                '.- DATOS 4: Codigo Almacen
            ' LeePG returns "" for a missing parameter, and CByte("") throws. So a missing 010060
            ' sends the method straight to the catch, which returns False.
            dVariables.pTPV.NumDecimalesVenta = CByte(LeePG("010060"))            '.- DATOS 1: parámetro número separador decimal
            'LE PASAMOS LOS DECIMALES PREDETERMINADOS AL ENTORNO COMPARTIDO
            dVariables.pg.Moneda_NumDecimalesVenta = CByte(dVariables.pTPV.NumDecimalesVenta)
            dVariables.pg.Moneda_NumDecimalesCompra = CByte(dVariables.pTPV.NumDecimalesVenta)

            dVariables.pTPV.ImpresionPorDefecto = mi_Bool(LeePG("040045"))        '.- Imprime el ticket del parámetro
            dVariables.pTPV.FormaPagoDefecto = CStr(LeePG("040030"))              '.- DATOS 4: Forma de Pago Por defecto

            ' The ORIG_ fields hold the values as read at load time, kept apart from the working
            ' fields they are copied from.
            dVariables.pTPV.ORIG_FormaPagoDefecto = dVariables.pTPV.FormaPagoDefecto
            dVariables.pTPV.NO_Rebajar_Stock = mi_Bool(LeePG("040092"))           '.- DATOS 4: NO_Rebajar_Stock)
            dVariables.pTPV.ComensalesObligatorios = mi_Bool(LeePG("040510"))

            dVariables.pTPV.Impresion_CocinaBarraExcluida = mi_Bool(LeePG("040523"))
            dVariables.pTPV.Agrupar_Articulos = mi_Bool(LeePG("040235"))

            ' Recuperamos de la B.D. la FORMA de PAGO por defecto y el GRUPO al que pertenece
            Dim rs1 As New ADODB.Recordset
            ' Apostrophes in the payment code are doubled so the value stays inside one SQL string
            ' literal.
            dVariables.strSQL = "SELECT [Código Grupo de Pago],[Descripción] FROM [Formas de Pago] WHERE [Código Forma Pago]='" & Replace(dVariables.pTPV.FormaPagoDefecto, "'", "''") & "'"
            rs1.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            ' If the default payment code has no row, the group and description fields, both
            ' working and ORIG_, keep their previous values and loading continues.
            If Not rs1.EOF Then
                dVariables.pTPV.GrupoPagoDefecto = rs1.Fields("Código Grupo de Pago").Value
                dVariables.pTPV.ORIG_GrupoPagoDefecto = dVariables.pTPV.GrupoPagoDefecto
                dVariables.pTPV.DescripcionPagoDefecto = rs1.Fields("Descripción").Value
                dVariables.pTPV.ORIG_DescripcionPagoDefecto = dVariables.pTPV.DescripcionPagoDefecto

            End If
            rs1.Close()
            rs1 = Nothing

            ' Arqueo_Actual and Turno_Actual are passed ByRef and filled directly. The Boolean
            ' result is not used; the "NULO" sentinel is tested instead.
            Ultimo_Arqueo_Abierto(dVariables.pTPV.Arqueo_Actual, dVariables.pTPV.Turno_Actual)
            If dVariables.pTPV.Arqueo_Actual <> "NULO" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("Inicializa_Parametros", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the Drop, Create and Insert scripts for the local Familias table from the families
    ''' visible to this till. Each row becomes one INSERT, joined to the next by '|', and the last
    ''' '|' is removed. For example, two families give "INSERT INTO Familias VALUES(...)|INSERT INTO
    ''' Familias VALUES(...)". Returns True on success; on an exception it logs and returns False.
    ''' </summary>
    Public Function Lee_rs_Familias() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            ' Extraer_Filtro_Familia overwrites dVariables.strSQL while this expression is being
            ' evaluated. The assignment happens afterwards, so strSQL ends up holding the full
            ' Familias query with its WHERE clause.
            dVariables.strSQL = "SELECT [Código Familia],[Nombre], [Factor Comisión], [Permitir Precio CERO],[Ubicacion],[Path Imagen],[Texto Tecla] FROM [Familias] " & Extraer_Filtro_Familia()
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiFamilia.Tot_Registros = rs.RecordCount

            dVariables.MiFamilia.Drop = "DROP TABLE IF EXISTS Familias;"
            ' Column names are quoted and have no types. Imagen is a local-only column that holds
            ' the picture as Base64 text. The column order here must match the order of the VALUES
            ' list built below, which is why Path Imagen from the SELECT has no column of its own.
            dVariables.MiFamilia.Create = "CREATE TABLE IF NOT EXISTS Familias('Código Familia', 'Nombre','Factor Comisión','Permitir Precio CERO','Ubicacion','Texto Tecla','Imagen', PRIMARY KEY('Código Familia'));"
            dVariables.MiFamilia.Insert = ""

            Dim sValues, Mi_imagenB64 As String

            Do While Not rs.EOF
                Mi_imagenB64 = ""
                ' The picture is first looked up by family code under the Familias subfolder of
                ' lkPathImagenes, e.g. "img\" and family "05" give "img\Familias\05". The row's
                ' own Path Imagen is tried only when that lookup returns an empty string.
                If lkPathImagenes > "" Then
                    Mi_imagenB64 = Base64.ImgToBase64(lkPathImagenes + "Familias\" + rs.Fields("Código Familia").Value.ToString)
                End If
                If Mi_imagenB64 = "" AndAlso rs.Fields("Path Imagen").Value.ToString.Trim > "" Then
                    Mi_imagenB64 = Base64.ImgToBase64(rs.Fields("Path Imagen").Value.ToString)
                End If
                ' Only Nombre has its apostrophes doubled. Ubicacion is padded to three digits,
                ' e.g. 7 becomes "007" and 12 becomes "012".
                sValues = "VALUES('" & rs.Fields("Código Familia").Value.ToString & "','" & rs.Fields("Nombre").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Factor Comisión").Value.ToString & "','" & rs.Fields("Permitir Precio CERO").Value & "','" & Format(rs.Fields("Ubicacion").Value, "000") & "','" & rs.Fields("Texto Tecla").Value & "','" & Mi_imagenB64 & "')"
                dVariables.MiFamilia.Insert = dVariables.MiFamilia.Insert & "INSERT INTO Familias " & sValues & "|"
                rs.MoveNext()
            Loop
            ' Drops the final separator. With no rows, Insert stays "" and only the Drop and
            ' Create scripts carry content.
            If dVariables.MiFamilia.Insert.Length > 0 Then
                dVariables.MiFamilia.Insert = dVariables.MiFamilia.Insert.Remove(dVariables.MiFamilia.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsFamilias", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies saleable, non-voided articles (Artículo Venta = 1, Anulado = 0) into the
    ''' Articulos_Gen scripts. Unlike the loaders with fixed columns, this one takes its local
    ''' column names from the recordset's own fields. Adding a column to the SELECT therefore adds
    ''' it to Create and to every VALUES list with no other change.
    ''' </summary>
    Public Function Lee_rs_Articulos_Gen() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena, ValueCadena As String

            ValueCadena = String.Empty

            '*****************************<Modificado 22/04/2021 para compatibilidad con PLUs sin familia>*************************************************************************************************

            dVariables.strSQL = "SELECT     [Código Artículo], [Descripción Breve], Descripción, Marca, Proporciones, Combinado, Escandallos, [Grupo Combinables], [Pedir siempre Concepto],            [Código Grupo Concepto], [Código Orden Plato], [cp Centro Extra 1], [cp Centro Extra 2], [cp Centro Extra 3], [cp Centro Extra 4], [cp Centro Extra 5],            [Código Familia], [Código Centro Preparación], [IVA Venta], Menu, FastFood, FF_NumeroElementos, FF_LimitarElementos, Ubicacion, [Path Imagen],[Texto Tecla], '' AS CPNotas FROM dbo.Articulos WHERE     ([Artículo Venta] = 1) AND (Anulado = 0)"
            ' The literal '' AS CPNotas adds a column whose value is empty for every article, so
            ' the local table has a CPNotas slot.
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticulo.Tot_Registros = rs.RecordCount

            dVariables.MiArticulo.Drop = "DROP TABLE IF EXISTS Articulos_Gen;"
            Cadena = ""
            ' Each field name is quoted and followed by a comma, e.g. "'Código
            ' Artículo','Descripción Breve',". That trailing comma lets 'Imagen' be appended
            ' directly after the loop.
            For i As Integer = 0 To rs.Fields.Count - 1
                Cadena &= "'" & rs.Fields(i).Name & "',"
            Next
            dVariables.MiArticulo.Create = "CREATE TABLE IF NOT EXISTS Articulos_Gen(" & Cadena & "'Imagen', PRIMARY KEY('Código Artículo') );"
            dVariables.MiArticulo.Insert = ""

            Do While Not rs.EOF


                Dim Mi_imagenB64 As String


                Mi_imagenB64 = ""

                If lkPathImagenes > "" Then
                    ' Article pictures are looked up by article code under the PLUS subfolder,
                    ' with the same fallback to the row's Path Imagen as for families.
                    Mi_imagenB64 = Base64.ImgToBase64(lkPathImagenes + "PLUS\" + rs.Fields("Código Artículo").Value.ToString)
                End If
                If Mi_imagenB64 = "" AndAlso rs.Fields("Path Imagen").Value.ToString.Trim > "" Then
                    Mi_imagenB64 = Base64.ImgToBase64(rs.Fields("Path Imagen").Value.ToString)
                End If


                Cadena = "VALUES("

                For i As Integer = 0 To rs.Fields.Count - 1
                    ' ToString on a NULL field gives an empty string, so every column still
                    ' receives a quoted value such as ''.
                    ValueCadena = rs.Fields(i).Value.ToString

                    ' Only the two description fields have their apostrophes doubled, e.g. Cafe
                    ' d'Or becomes Cafe d''Or.
                    If rs.Fields(i).Name = "Descripción" Or rs.Fields(i).Name = "Descripción Breve" Then
                        'Descripcion presenta algun caracter como ' en su descripciòn  .....            
                        If rs.Fields(i).Value.ToString.Contains("'") Then
                            ValueCadena = rs.Fields(i).Value.ToString.Replace("'", "''")
                        End If
                    End If

                    ' Ubicacion is formatted again from the raw value and replaces the ToString
                    ' result, e.g. 12 becomes "012".
                    If rs.Fields(i).Name = "Ubicacion" Then
                        ValueCadena = Format(rs.Fields(i).Value, "000")
                    End If

                    Cadena = Cadena + "'" + ValueCadena + "'"
                    ' After the last field, the Base64 picture is added as one more value before
                    ' the closing parenthesis. This matches the extra 'Imagen' column that Create
                    ' appends.
                    If i >= rs.Fields.Count - 1 Then

                        Cadena = Cadena + ",'" + Mi_imagenB64 + "')"

                    Else
                        Cadena = Cadena + ","

                    End If

                Next
                dVariables.MiArticulo.Insert = dVariables.MiArticulo.Insert & "INSERT INTO Articulos_Gen " & Cadena & "|"
                '*****************************</Modificado 22/04/2021 para compatibilidad con PLUs sin familia>*************************************************************************************************

                rs.MoveNext()
            Loop
            If dVariables.MiArticulo.Insert.Length > 0 Then
                dVariables.MiArticulo.Insert = dVariables.MiArticulo.Insert.Remove(dVariables.MiArticulo.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing

        Catch ex As Exception

            cDebug.Graba_ControlDeErrores("Lee_rs_Articulos_Gen", ex.Message)

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies the whole Articulos (Proporciones) table with SELECT *, taking the local column names
    ''' from the recordset. Create names Código Artículo as the key, so the source table must
    ''' contain that column. Values are quoted as text and are not escaped.
    ''' </summary>
    Public Function Lee_rs_Articulos_Prop() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT * FROM dbo.[Articulos (Proporciones)]"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticuloProp.Tot_Registros = rs.RecordCount

            dVariables.MiArticuloProp.Drop = "DROP TABLE IF EXISTS Articulos_Prop;"
            Cadena = ""
            For i As Integer = 0 To rs.Fields.Count - 1
                Cadena &= "'" & rs.Fields(i).Name & "',"
            Next
            ' The field list already ends with a comma, and the PRIMARY KEY clause follows it
            ' directly.
            dVariables.MiArticuloProp.Create = "CREATE TABLE IF NOT EXISTS Articulos_Prop(" & Cadena & " PRIMARY KEY('Código Artículo') );"
            dVariables.MiArticuloProp.Insert = ""
            Do While Not rs.EOF
                Cadena = "VALUES("
                For i As Integer = 0 To rs.Fields.Count - 1
                    ' Every value is quoted as text, whatever its server type, and a NULL becomes
                    ' ''.
                    Cadena = Cadena + "'" + rs.Fields(i).Value.ToString + "'"
                    If i >= rs.Fields.Count - 1 Then
                        Cadena = Cadena + ")"
                    Else
                        Cadena = Cadena + ","
                    End If
                Next
                dVariables.MiArticuloProp.Insert = dVariables.MiArticuloProp.Insert & "INSERT INTO Articulos_Prop " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiArticuloProp.Insert.Length > 0 Then
                dVariables.MiArticuloProp.Insert = dVariables.MiArticuloProp.Insert.Remove(dVariables.MiArticuloProp.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsArticulosProp", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same pattern as the proportions loader, for Articulos (Precios de Venta). The
    ''' local key is the pair of article and tariff codes, so one article can have one price row per
    ''' tariff.
    ''' </summary>
    Public Function Lee_rs_Articulos_PVP() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT * FROM dbo.[Articulos (Precios de Venta)]"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticuloPVP.Tot_Registros = rs.RecordCount

            dVariables.MiArticuloPVP.Drop = "DROP TABLE IF EXISTS Articulos_PVP;"
            Cadena = ""
            For i As Integer = 0 To rs.Fields.Count - 1
                Cadena &= "'" & rs.Fields(i).Name & "',"
            Next
            ' Both key columns must exist in the source table under exactly these names, since the
            ' column list itself comes from the recordset.
            dVariables.MiArticuloPVP.Create = "CREATE TABLE IF NOT EXISTS Articulos_PVP(" & Cadena & " PRIMARY KEY('Código Artículo','Código Tarifa') );"
            dVariables.MiArticuloPVP.Insert = ""
            Do While Not rs.EOF
                Cadena = "VALUES("
                For i As Integer = 0 To rs.Fields.Count - 1
                    Cadena = Cadena + "'" + rs.Fields(i).Value.ToString + "'"
                    If i >= rs.Fields.Count - 1 Then
                        Cadena = Cadena + ")"
                    Else
                        Cadena = Cadena + ","
                    End If
                Next
                dVariables.MiArticuloPVP.Insert = dVariables.MiArticuloPVP.Insert & "INSERT INTO Articulos_PVP " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiArticuloPVP.Insert.Length > 0 Then
                dVariables.MiArticuloPVP.Insert = dVariables.MiArticuloPVP.Insert.Remove(dVariables.MiArticuloPVP.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsArticulosPvp", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies the HOS Menus headers: each menu article with its description, its Platos value and
    ''' its nine Concepto Plato columns, which are renamed CP1 to CP9 locally. The query text is
    ''' passed straight to Open, so dVariables.strSQL still holds the previous loader's query
    ''' afterwards.
    ''' </summary>
    Public Function Lee_rs_Articulos_MD_concep() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            rs.Open("SELECT * FROM [HOS Menus]", dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticuloMDconcep.Tot_Registros = rs.RecordCount

            dVariables.MiArticuloMDconcep.Drop = "DROP TABLE IF EXISTS Articulos_MDconcep;"
            dVariables.MiArticuloMDconcep.Create = "CREATE TABLE IF NOT EXISTS Articulos_MDconcep('Código Artículo', 'Descripción', 'Platos','CP1','CP2','CP3','CP4','CP5','CP6','CP7','CP8','CP9', PRIMARY KEY('Código Artículo'));"
            dVariables.MiArticuloMDconcep.Insert = ""

            Do While Not rs.EOF
                ' The VALUES order must match the Create list: code, description with apostrophes
                ' doubled, Platos, then Concepto Plato 1 to 9.
                Cadena = "VALUES('" & rs.Fields("Código Artículo").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Platos").Value.ToString &
                                "','" & rs.Fields("Concepto Plato 1").Value.ToString & "','" & rs.Fields("Concepto Plato 2").Value.ToString & "','" & rs.Fields("Concepto Plato 3").Value.ToString &
                                "','" & rs.Fields("Concepto Plato 4").Value.ToString & "','" & rs.Fields("Concepto Plato 5").Value.ToString & "','" & rs.Fields("Concepto Plato 6").Value.ToString &
                                "','" & rs.Fields("Concepto Plato 7").Value.ToString & "','" & rs.Fields("Concepto Plato 8").Value.ToString & "','" & rs.Fields("Concepto Plato 9").Value.ToString & "')"

                dVariables.MiArticuloMDconcep.Insert = dVariables.MiArticuloMDconcep.Insert & "INSERT INTO Articulos_MDconcep " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiArticuloMDconcep.Insert.Length > 0 Then
                dVariables.MiArticuloMDconcep.Insert = dVariables.MiArticuloMDconcep.Insert.Remove(dVariables.MiArticuloMDconcep.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsArticulosMDconcep", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds Articulos_MD from HOS Menus Desgloses, one row per menu line. A LEFT OUTER JOIN adds
    ''' each line's article descriptions, family, main and extra preparation centres, and concept
    ''' group.
    ''' </summary>
    Public Function Lee_rs_Articulos_MD() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            ' The LEFT JOIN keeps menu lines whose article code has no match in Articulos. Their
            ' article columns come back NULL and are written as empty strings. Rows arrive ordered
            ' by menu, Plato and Orden.
            dVariables.strSQL = "SELECT dbo.[HOS Menus Desgloses].[Código Menu], dbo.[HOS Menus Desgloses].Plato, dbo.[HOS Menus Desgloses].Orden,        dbo.[HOS Menus Desgloses].[Código Artículo], dbo.Articulos.Descripción, dbo.Articulos.[Descripción Breve], dbo.Articulos.[Código Familia],        dbo.Articulos.[Código Centro Preparación] AS CCP, dbo.Articulos.[cp Centro Extra 1] AS CCP1, dbo.Articulos.[cp Centro Extra 2] AS CCP2,        dbo.Articulos.[cp Centro Extra 3] AS CCP3, dbo.Articulos.[cp Centro Extra 4] AS CCP4, dbo.Articulos.[cp Centro Extra 5] AS CCP5,        dbo.Articulos.[Código Grupo Concepto] AS CGC, '' AS CPNotas, '' AS CPuniPed        FROM         dbo.[HOS Menus Desgloses] LEFT OUTER JOIN        dbo.Articulos ON dbo.[HOS Menus Desgloses].[Código Artículo] = dbo.Articulos.[Código Artículo]        ORDER BY dbo.[HOS Menus Desgloses].[Código Menu], dbo.[HOS Menus Desgloses].Plato, dbo.[HOS Menus Desgloses].Orden"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticuloMD.Tot_Registros = rs.RecordCount

            dVariables.MiArticuloMD.Drop = "DROP TABLE IF EXISTS Articulos_MD;"
            ' 'Orden' is the only typed column (INT). The key is menu plus Orden, so within one
            ' menu each Orden value may appear once, whatever its Plato.
            dVariables.MiArticuloMD.Create = "CREATE TABLE IF NOT EXISTS Articulos_MD('Código Menu', 'Plato', 'Orden' INT,'Código Artículo','Descripción','Descripción Breve','Código Familia','CCP','CCP1','CCP2','CCP3','CCP4','CCP5','CGC','CPNotas','CPuniPed', PRIMARY KEY('Código Menu','Orden'));"
            dVariables.MiArticuloMD.Insert = ""

            Do While Not rs.EOF
                ' CPNotas and CPuniPed are not read from the recordset; the two trailing ''
                ' literals fill them.
                Cadena = "VALUES('" & rs.Fields("Código Menu").Value.ToString & "','" & rs.Fields("Plato").Value.ToString & "','" & rs.Fields("Orden").Value.ToString & "','" &
                                 rs.Fields("Código Artículo").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Descripción Breve").Value.ToString.Replace("'", "''") &
                                 "','" & rs.Fields("Código Familia").Value.ToString & "','" & rs.Fields("CCP").Value.ToString & "','" & rs.Fields("CCP1").Value.ToString & "','" & rs.Fields("CCP2").Value.ToString &
                                 "','" & rs.Fields("CCP3").Value.ToString & "','" & rs.Fields("CCP4").Value.ToString & "','" & rs.Fields("CCP5").Value.ToString & "','" & rs.Fields("CGC").Value.ToString & "','','')"

                dVariables.MiArticuloMD.Insert = dVariables.MiArticuloMD.Insert & "INSERT INTO Articulos_MD " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiArticuloMD.Insert.Length > 0 Then
                dVariables.MiArticuloMD.Insert = dVariables.MiArticuloMD.Insert.Remove(dVariables.MiArticuloMD.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsArticulosMD", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds Articulos_FF from HOS Fast Food lines joined to their articles, ordered by FF code,
    ''' then Tipo descending, then Orden. Create declares no primary key, so every returned row
    ''' becomes its own local row.
    ''' </summary>
    Public Function Lee_rs_Articulos_FF() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT  dbo.[HOS Fast Food].[Código FF], dbo.[HOS Fast Food].Tipo, dbo.[HOS Fast Food].Orden, dbo.[HOS Fast Food].[Código Artículo],          dbo.[HOS Fast Food].[Factor Unidad], dbo.[HOS Fast Food].[Suplemento Base], dbo.[HOS Fast Food].[Suplemento Extra],          dbo.[HOS Fast Food].[Unidades Stock], dbo.Articulos.Descripción , dbo.Articulos.[Descripción Breve], dbo.Articulos.[Código Familia],          dbo.Articulos.[Código Centro Preparación] AS CCP, dbo.Articulos.[cp Centro Extra 1] AS CCP1, dbo.Articulos.[cp Centro Extra 2] AS CCP2,          dbo.Articulos.[cp Centro Extra 3] AS CCP3, dbo.Articulos.[cp Centro Extra 4] AS CCP4, dbo.Articulos.[cp Centro Extra 5] AS CCP5,          dbo.Articulos.[Código Grupo Concepto] AS CGC, '' AS CPNotas          FROM dbo.[HOS Fast Food] LEFT OUTER JOIN         dbo.Articulos ON dbo.[HOS Fast Food].[Código Artículo] = dbo.Articulos.[Código Artículo]         ORDER BY dbo.[HOS Fast Food].[Código FF], dbo.[HOS Fast Food].Tipo DESC, dbo.[HOS Fast Food].Orden"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiArticuloFF.Tot_Registros = rs.RecordCount

            dVariables.MiArticuloFF.Drop = "DROP TABLE IF EXISTS Articulos_FF;"
            dVariables.MiArticuloFF.Create = "CREATE TABLE IF NOT EXISTS Articulos_FF('Código FF', 'Tipo', 'Orden','Código Artículo','Factor Unidad','Suplemento Base','Suplemento Extra','Unidades Stock','Descripción','Descripción Breve','Código Familia','CCP','CCP1','CCP2','CCP3','CCP4','CCP5','CGC','CPNotas');"
            dVariables.MiArticuloFF.Insert = ""

            Do While Not rs.EOF
                ' Factor Unidad, the two supplements and Unidades Stock are quoted as text like
                ' every other value. Only the two descriptions have their apostrophes doubled, and
                ' CPNotas is filled with ''.
                Cadena = "VALUES('" & rs.Fields("Código FF").Value.ToString & "','" & rs.Fields("Tipo").Value.ToString & "','" & rs.Fields("Orden").Value.ToString & "','" &
                                rs.Fields("Código Artículo").Value.ToString & "','" & rs.Fields("Factor Unidad").Value.ToString & "','" & rs.Fields("Suplemento Base").Value.ToString & "','" &
                                rs.Fields("Suplemento Extra").Value.ToString & "','" & rs.Fields("Unidades Stock").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Descripción Breve").Value.ToString.Replace("'", "''") &
                                 "','" & rs.Fields("Código Familia").Value.ToString & "','" & rs.Fields("CCP").Value.ToString & "','" & rs.Fields("CCP1").Value.ToString & "','" & rs.Fields("CCP2").Value.ToString &
                                 "','" & rs.Fields("CCP3").Value.ToString & "','" & rs.Fields("CCP4").Value.ToString & "','" & rs.Fields("CCP5").Value.ToString & "','" & rs.Fields("CGC").Value.ToString & "','')"


                dVariables.MiArticuloFF.Insert = dVariables.MiArticuloFF.Insert & "INSERT INTO Articulos_FF " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiArticuloFF.Insert.Length > 0 Then
                dVariables.MiArticuloFF.Insert = dVariables.MiArticuloFF.Insert.Remove(dVariables.MiArticuloFF.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsArticulosFF", ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Copies each employee's code, name, short name and commission, keyed by employee code. Only
    ''' Nombre has its apostrophes doubled.
    ''' </summary>
    Public Function Lee_rs_Empleados() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            rs.Open("SELECT     [Código Empleado], Nombre, [Nombre Coloquial], Comisión FROM Empleados", dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiEmpleado.Tot_Registros = rs.RecordCount

            dVariables.MiEmpleado.Drop = "DROP TABLE IF EXISTS Empleados;"
            dVariables.MiEmpleado.Create = "CREATE TABLE IF NOT EXISTS Empleados('Código Empleado', 'Nombre', 'Nombre Coloquial','Comisión', PRIMARY KEY('Código Empleado'));"
            dVariables.MiEmpleado.Insert = ""
            Do While Not rs.EOF
                Cadena = "VALUES('" & rs.Fields("Código Empleado").Value.ToString & "','" & rs.Fields("Nombre").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Nombre Coloquial").Value.ToString & "','" & rs.Fields("Comisión").Value.ToString & "')"
                dVariables.MiEmpleado.Insert = dVariables.MiEmpleado.Insert & "INSERT INTO Empleados " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiEmpleado.Insert.Length > 0 Then
                dVariables.MiEmpleado.Insert = dVariables.MiEmpleado.Insert.Remove(dVariables.MiEmpleado.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsEmpleados", ex.Message)
        End Try

    End Function

    '###################################################################################################
    '.- Prepar sentencia WHERE para el filtro de la CONSULTA RECORDSET de FAMILIAS
    '###################################################################################################
    Private Function Extraer_Filtro_Familia() As String
        ' Returns the WHERE clause added to the Familias query. In both branches it starts with
        ' [Ocultar en Venta]=0 and then adds one AND condition for each filter row of this till,
        ' using the row's Condicionante as the comparison operator. For example, rows with "<>"
        ' for families "05" and "07" exclude both. On an exception it logs and returns Nothing,
        ' which adds no text to the query.
        Try
            Dim Filtro_Completo As String
            Filtro_Completo = ""

            Dim rs As New ADODB.Recordset
            dVariables.strSQL = "SELECT * FROM [Parametros Filtro Familias] WHERE [Número Caja]='" & Replace(pwNUMERO_CAJA, "'", "''") & "'"
            With rs
                ' A static cursor gives a usable RecordCount and allows the MoveFirst below.
                .Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                If .RecordCount > 0 Then
                    ' Si a partir de la Caja hay parámetros comenzamos a crear la SENTENCIA SQL
                    Filtro_Completo = " WHERE [Ocultar en Venta]=0 "
                    .MoveFirst()
                    Do While Not .EOF
                        ' Vamos AÑADIENDO todas las condiciones que encuentre....
                        If Filtro_Completo <> " WHERE " Then
                            '.- Completar los campos con 0
                            Filtro_Completo = Filtro_Completo & " AND "
                        End If
                        ' Extramos la SUBCONSULTA...
                        Filtro_Completo = Filtro_Completo & "[Código Familia]" & .Fields("Condicionante").Value & "'" & .Fields("Código Familia").Value & "' "
                        ' Each pass appends " AND [Código Familia]" plus the operator and the
                        ' quoted code, e.g. "<>" and "05" give " AND [Código Familia]<>'05' ".
                        .MoveNext()
                    Loop

                End If
                .Close()
            End With
            rs = Nothing

            ' Rellenamos la matriz de filtros de FAMILIAS SI la hubiera. Y si no se sale... 0
            ' No filter rows for this till, so only the hidden-in-sale exclusion applies.
            If Filtro_Completo = "" Then
                Filtro_Completo = " WHERE [Ocultar en Venta]=0 "
            End If

            Return Filtro_Completo

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("ExtraerFiltroFamilia", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Lists each combinable group code with its member articles, the amount added to the price and
    ''' the article's short description. The WHERE on Articulos columns drops rows whose article is
    ''' missing, voided or not for sale, since a missing article has NULL in both columns and fails
    ''' both tests. Create declares no key, so a group can hold many rows.
    ''' </summary>
    Public Function Lee_rs_Combinables() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT     dbo.[Combinables Articulos].Código, dbo.[Combinables Articulos].[Código Artículo], dbo.[Combinables Articulos].[Suma a PVP], dbo.Articulos.[Descripción Breve] FROM         dbo.[Combinables Articulos] LEFT OUTER JOIN dbo.Articulos ON dbo.[Combinables Articulos].[Código Artículo] = dbo.Articulos.[Código Artículo] WHERE     (dbo.Articulos.Anulado = 0) AND (dbo.Articulos.[Artículo Venta] = 1)"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiCombinable.Tot_Registros = rs.RecordCount

            dVariables.MiCombinable.Drop = "DROP TABLE IF EXISTS [Articulos_COMBI];"
            dVariables.MiCombinable.Create = "CREATE TABLE IF NOT EXISTS [Articulos_COMBI]('Código', 'Código Artículo', 'Suma a PVP','Descripción Breve');"
            dVariables.MiCombinable.Insert = ""

            Do While Not rs.EOF
                Cadena = "VALUES('" & rs.Fields("Código").Value.ToString & "','" & rs.Fields("Código Artículo").Value.ToString & "','" & rs.Fields("Suma a PVP").Value.ToString & "','" & rs.Fields("Descripción Breve").Value.ToString.Replace("'", "''") & "')"
                dVariables.MiCombinable.Insert = dVariables.MiCombinable.Insert & "INSERT INTO [Articulos_COMBI] " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiCombinable.Insert.Length > 0 Then
                dVariables.MiCombinable.Insert = dVariables.MiCombinable.Insert.Remove(dVariables.MiCombinable.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsCombinables", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies the CP Orden Platos codes and descriptions into a local table of the same name.
    ''' rs("Código") reads the field through the recordset's default Fields collection.
    ''' </summary>
    Public Function Lee_rs_OrdenPlatos() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT [Código],[Descripción] FROM [CP Orden Platos]"

            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiOrdenPlato.Tot_Registros = rs.RecordCount

            dVariables.MiOrdenPlato.Drop = "DROP TABLE IF EXISTS [CP Orden Platos];"
            dVariables.MiOrdenPlato.Create = "CREATE TABLE IF NOT EXISTS [CP Orden Platos]('Código', 'Descripción', PRIMARY KEY('Código'));"
            dVariables.MiOrdenPlato.Insert = ""

            Do While Not rs.EOF
                Cadena = "VALUES('" & rs("Código").Value.ToString & "','" & rs("Descripción").Value.ToString.Replace("'", "''") & "')"
                dVariables.MiOrdenPlato.Insert = dVariables.MiOrdenPlato.Insert & "INSERT INTO [CP Orden Platos] " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiOrdenPlato.Insert.Length > 0 Then
                dVariables.MiOrdenPlato.Insert = dVariables.MiOrdenPlato.Insert.Remove(dVariables.MiOrdenPlato.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsOrdenPlatos", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Has the same shape as the dish-order loader, for CP Conceptos, with Concepto's apostrophes
    ''' doubled.
    ''' </summary>
    Public Function Lee_rs_Conceptos() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT [Código],[Concepto] FROM [CP Conceptos]"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiConcepto.Tot_Registros = rs.RecordCount

            dVariables.MiConcepto.Drop = "DROP TABLE IF EXISTS [CP Conceptos];"
            dVariables.MiConcepto.Create = "CREATE TABLE IF NOT EXISTS [CP Conceptos]('Código', 'Concepto', PRIMARY KEY('Código'));"
            dVariables.MiConcepto.Insert = ""

            Do While Not rs.EOF
                Cadena = "VALUES('" & rs("Código").Value.ToString & "','" & rs("Concepto").Value.ToString.Replace("'", "''") & "')"
                dVariables.MiConcepto.Insert = dVariables.MiConcepto.Insert & "INSERT INTO [CP Conceptos] " & Cadena & "|"
                rs.MoveNext()
            Loop

            If dVariables.MiConcepto.Insert.Length > 0 Then
                dVariables.MiConcepto.Insert = dVariables.MiConcepto.Insert.Remove(dVariables.MiConcepto.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing
            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsConceptos", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies each tariff's code, description, commission factor and taxes-included flag, keyed by
    ''' tariff code. The choice of tariff for each salon is made separately, in
    ''' Asignar_Tarifas_Segun_Turno_Actual.
    ''' </summary>
    Public Function Lee_rs_Tarifas() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT [Código Tarifa], Descripción, [Factor Comisión], [Impuestos Incluidos] FROM Tarifas"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiTarifa.Tot_Registros = rs.RecordCount

            dVariables.MiTarifa.Drop = "DROP TABLE IF EXISTS [Tarifas];"
            dVariables.MiTarifa.Create = "CREATE TABLE IF NOT EXISTS [Tarifas]('Código Tarifa', Descripción, 'Factor Comisión', 'Impuestos Incluidos', PRIMARY KEY('Código Tarifa'));"
            dVariables.MiTarifa.Insert = ""
            Do While Not rs.EOF
                Cadena = "VALUES('" & rs.Fields("Código Tarifa").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Factor Comisión").Value.ToString & "','" & rs.Fields("Impuestos Incluidos").Value.ToString & "')"
                dVariables.MiTarifa.Insert = dVariables.MiTarifa.Insert & "INSERT INTO [Tarifas] " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiTarifa.Insert.Length > 0 Then
                dVariables.MiTarifa.Insert = dVariables.MiTarifa.Insert.Remove(dVariables.MiTarifa.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing

            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsTarifas", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies tax codes with their percentage and equivalence surcharge, all as quoted text, keyed
    ''' by tax code.
    ''' </summary>
    Public Function Lee_rs_Impuestos() As Boolean

        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT     [Código Impuesto], Descripción, [Porcentaje impuesto], [Recargo Equivalencia] FROM Impuestos"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiImpuesto.Tot_Registros = rs.RecordCount

            dVariables.MiImpuesto.Drop = "DROP TABLE IF EXISTS [Impuestos];"
            dVariables.MiImpuesto.Create = "CREATE TABLE IF NOT EXISTS [Impuestos]('Código Impuesto', Descripción, 'Porcentaje impuesto', 'Recargo Equivalencia', PRIMARY KEY('Código Impuesto'));"
            dVariables.MiImpuesto.Insert = ""

            Do While Not rs.EOF
                Cadena = "VALUES('" & rs.Fields("Código Impuesto").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Porcentaje impuesto").Value.ToString & "','" & rs.Fields("Recargo Equivalencia").Value.ToString & "')"
                dVariables.MiImpuesto.Insert = dVariables.MiImpuesto.Insert & "INSERT INTO [Impuestos] " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiImpuesto.Insert.Length > 0 Then
                dVariables.MiImpuesto.Insert = dVariables.MiImpuesto.Insert.Remove(dVariables.MiImpuesto.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing

            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsImpuestos", ex.Message)
        End Try
    End Function

    Public Function Lee_rs_FormasPago() As Boolean

        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            ' Only payment methods whose Código Grupo de Pago is below 3 are copied, ordered by
            ' code and then description.
            dVariables.strSQL = "SELECT     [Código Forma Pago], Descripción, [Código Grupo de Pago], Comisión FROM         dbo.[Formas de Pago] WHERE     ([Código Grupo de Pago] < 3) ORDER BY [Código Forma Pago], Descripción"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiFormaPago.Tot_Registros = rs.RecordCount

            dVariables.MiFormaPago.Drop = "DROP TABLE IF EXISTS [Formas de Pago];"
            dVariables.MiFormaPago.Create = "CREATE TABLE IF NOT EXISTS [Formas de Pago]('Código Forma Pago', Descripción, 'Código Grupo de Pago', 'Comisión', PRIMARY KEY('Código Forma Pago'));"
            dVariables.MiFormaPago.Insert = ""

            Do While Not rs.EOF
                Cadena = "VALUES('" & rs.Fields("Código Forma Pago").Value.ToString & "','" & rs.Fields("Descripción").Value.ToString.Replace("'", "''") & "','" & rs.Fields("Código Grupo de Pago").Value.ToString & "','" & rs.Fields("Comisión").Value.ToString & "')"
                dVariables.MiFormaPago.Insert = dVariables.MiFormaPago.Insert & "INSERT INTO [Formas de Pago] " & Cadena & "|"
                rs.MoveNext()
            Loop
            If dVariables.MiFormaPago.Insert.Length > 0 Then
                dVariables.MiFormaPago.Insert = dVariables.MiFormaPago.Insert.Remove(dVariables.MiFormaPago.Insert.Length - 1)
            End If

            rs.Close()
            rs = Nothing

            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsFormasPago", ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Copies the automatic-dish rows (code, article, assignment type, units), keyed by Código and
    ''' ordered by it on the server.
    ''' </summary>
    Public Function Lee_rs_PlatosAutomaticos() As Boolean
        Try
            Dim rs As New ADODB.Recordset
            Dim Cadena As String


            dVariables.strSQL = "SELECT Código, [Código Artículo], [Tipo Asignación], Unidades FROM [HOS Platos automaticos] ORDER BY Código"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiPlatoAutomatico.Tot_Registros = rs.RecordCount

            dVariables.MiPlatoAutomatico.Drop = "DROP TABLE IF EXISTS [Articulos_PlatoAuto];"
            dVariables.MiPlatoAutomatico.Create = "CREATE TABLE IF NOT EXISTS [Articulos_PlatoAuto]('Código', 'Código Artículo', 'Tipo Asignación', 'Unidades', PRIMARY KEY('Código'));"
            dVariables.MiPlatoAutomatico.Insert = ""

            Do While Not rs.EOF
                ' Tipo Asignación and Unidades are written without quotes, so the local values
                ' keep their numeric form, e.g. VALUES('01','0042',1,2).
                Cadena = "VALUES('" & rs.Fields("Código").Value.ToString & "','" & rs.Fields("Código Artículo").Value.ToString & "'," & rs.Fields("Tipo Asignación").Value & "," & rs.Fields("Unidades").Value & ")"
                dVariables.MiPlatoAutomatico.Insert = dVariables.MiPlatoAutomatico.Insert & "INSERT INTO [Articulos_PlatoAuto] " & Cadena & "|"
                rs.MoveNext()
            Loop

            If dVariables.MiPlatoAutomatico.Insert.Length > 0 Then
                dVariables.MiPlatoAutomatico.Insert = dVariables.MiPlatoAutomatico.Insert.Remove(dVariables.MiPlatoAutomatico.Insert.Length - 1)
            Else
                ' With no rows, Insert holds a single SELECT on the new table instead of an empty
                ' string. This differs from the other loaders.
                dVariables.MiPlatoAutomatico.Insert = "SELECT Código FROM  [Articulos_PlatoAuto];"
            End If

            rs.Close()
            rs = Nothing

            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsPlatosAutomaticos", ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Reads the column layout of Tickets - Lineas, filtered to Tipo Venta 'k', to build the Create
    ''' script for the local Tickets_Lineas table. No rows are converted, and Insert stays empty.
    ''' </summary>
    Public Function Lee_rs_TicketsLineas() As Boolean
        Try

            Dim rs As New ADODB.Recordset
            Dim Cadena As String

            dVariables.strSQL = "SELECT * FROM [Tickets - Lineas] WHERE [Tipo Venta]='k'"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            dVariables.MiTicketLinea.Tot_Registros = rs.RecordCount

            dVariables.MiTicketLinea.Drop = "DROP TABLE IF EXISTS Tickets_Lineas;"
            Cadena = ""
            For i As Integer = 0 To rs.Fields.Count - 1
                ' 'ID tmp' becomes the INTEGER PRIMARY KEY column and is written with no comma
                ' after it. Every other field name gets a trailing comma.
                If rs.Fields(i).Name = "ID tmp" Then
                    Cadena &= "'" & rs.Fields(i).Name & "' INTEGER PRIMARY KEY"
                Else
                    Cadena &= "'" & rs.Fields(i).Name & "',"
                End If
            Next
            dVariables.MiTicketLinea.Create = "CREATE TABLE IF NOT EXISTS Tickets_Lineas(" & Cadena & ");"
            dVariables.MiTicketLinea.Insert = ""
            rs.Close()
            rs = Nothing

            Return True

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeRsTicketsLineas", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reads one Valor from Parametros Generales by parameter ID and till. The default EspecialCaja
    ''' "NULO" means the current till, pwNUMERO_CAJA. No return type is declared, so the result is
    ''' an Object: the raw Valor, or "" when the row is missing, Valor is NULL or the query fails.
    ''' The missing-row and failure cases also show a message box naming the parameter.
    ''' </summary>
    Public Function LeePG(IDparametro As String, Optional EspecialCaja As String = "NULO")

        Try

            Dim Mi_Caja As String

            If EspecialCaja = "NULO" Then
                Mi_Caja = pwNUMERO_CAJA
            Else
                Mi_Caja = EspecialCaja
            End If
            ' sUltID is set before the query, so it holds the ID being read even when the read
            ' then fails.
            dVariables.sUltID = IDparametro

            Dim rs As New ADODB.Recordset


            ' Both the ID and the till are apostrophe-doubled, so each stays a single string
            ' literal.
            dVariables.strSQL = "SELECT [Valor] From [Parametros Generales] WHERE [Parametros Generales].[ID]='" & Replace(IDparametro, "'", "''") & "' AND [Número Caja]='" & Replace(Mi_Caja, "'", "''") & "'"
            rs.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If rs.EOF Then
                rs.Close()
                MsgBox("NO EXISTE PARÁMETRO: " & IDparametro & " de la Caja: " & Mi_Caja, MsgBoxStyle.Information, "Atención")
                Return ""
            End If
            Dim Valor As Object = rs.Fields("Valor").Value
            rs.Close()

            If IsDBNull(Valor) = True Then
                Return ""
            Else
                Return Valor
            End If

        Catch ex As Exception
            MsgBox("ERROR AL LEER PARÁMETRO DE LA BASE DE DATOS: " & IDparametro, MsgBoxStyle.Information, "Atención")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes Valor for one parameter ID and till with a single UPDATE, always as quoted text. ""
    ''' &amp; Valor turns Nothing into "" before apostrophes are doubled. No row is inserted when
    ''' none matches: Execute then affects zero rows, and True is still returned.
    ''' </summary>
    Public Function GrabaPG(IDparametro As String, Valor As Object, Optional EspecialCaja As String = "NULO") As Boolean

        Try

            Dim Mi_Caja As String

            If EspecialCaja = "NULO" Then
                Mi_Caja = pwNUMERO_CAJA
            Else
                Mi_Caja = EspecialCaja
            End If

            dVariables.strSQL = "UPDATE [Parametros Generales] SET Valor = '" & Replace("" & Valor, "'", "''") & "' WHERE ID ='" & Replace(IDparametro, "'", "''") & "' AND [Número Caja]='" & Replace(Mi_Caja, "'", "''") & "'"
            dVariables.cnn.Execute(dVariables.strSQL)
            Return True


        Catch ex As Exception
            MsgBox("ERROR AL GRABAR PARÁMETRO A LA BASE DE DATOS: " & IDparametro, MsgBoxStyle.Information, "Atención")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks for an open cash-up (Abierto=1) for the till and returns its series number and current
    ''' shift through the ByRef parameters. Returns True when one is found. Otherwise it sets "NULO"
    ''' and shift 0 and returns False. An exception is logged, returns False and leaves both ByRef
    ''' values unchanged.
    ''' </summary>
    Private Function Ultimo_Arqueo_Abierto(ByRef Numero_Arqueo As String, ByRef Numero_Turno As Integer) As Boolean
        Try

            Dim rs1 As New ADODB.Recordset
            ' Reads pTPV.numeroCaja, so Inicializa_PARAMETROS must set it before this call. If
            ' several cash-ups are open for the till, the first row returned is used.
            dVariables.strSQL = "SELECT [Número Serie Arqueo],[Abierto],[Número Caja],[Turno Actual] FROM Arqueos WHERE [Número Caja]='" & Replace(dVariables.pTPV.numeroCaja, "'", "''") & "' AND [Abierto]=1"
            rs1.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If rs1.RecordCount > 0 Then
                Numero_Arqueo = rs1.Fields("Número Serie Arqueo").Value.ToString
                ' The shift is read as text and converted on assignment to the Integer parameter,
                ' e.g. a stored 2 ends up as 2.
                Numero_Turno = rs1.Fields("Turno Actual").Value.ToString
                rs1.Close()
                Return True
            Else
                ' 'NULO' is the sentinel Inicializa_PARAMETROS tests for to mean "no open cash-up".
                Numero_Arqueo = "NULO"
                Numero_Turno = 0
                rs1.Close()
                Return False
            End If
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("UltimoArqueoAbierto", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the HOS Turnos row for the current shift and copies its ten Tarifa Salon columns into
    ''' TarifaSalon(0) to TarifaSalon(9). Prefixing "" turns a NULL tariff into "". When the shift
    ''' has no row, it returns False and leaves TarifaSalon untouched.
    ''' </summary>
    Private Function Asignar_Tarifas_Segun_Turno_Actual() As Boolean
        Try
            Dim rs1 As New ADODB.Recordset

            ' Turno_Actual is concatenated without quotes, e.g. shift 2 gives WHERE [Turno]=2.
            dVariables.strSQL = "SELECT * FROM [HOS Turnos] WHERE [Turno]=" & dVariables.pTPV.Turno_Actual
            rs1.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If rs1.RecordCount > 0 Then
                dVariables.TarifaSalon(0) = "" & rs1.Fields("Tarifa Salon 0").Value
                dVariables.TarifaSalon(1) = "" & rs1.Fields("Tarifa Salon 1").Value
                dVariables.TarifaSalon(2) = "" & rs1.Fields("Tarifa Salon 2").Value
                dVariables.TarifaSalon(3) = "" & rs1.Fields("Tarifa Salon 3").Value
                dVariables.TarifaSalon(4) = "" & rs1.Fields("Tarifa Salon 4").Value
                dVariables.TarifaSalon(5) = "" & rs1.Fields("Tarifa Salon 5").Value
                dVariables.TarifaSalon(6) = "" & rs1.Fields("Tarifa Salon 6").Value
                dVariables.TarifaSalon(7) = "" & rs1.Fields("Tarifa Salon 7").Value
                dVariables.TarifaSalon(8) = "" & rs1.Fields("Tarifa Salon 8").Value
                dVariables.TarifaSalon(9) = "" & rs1.Fields("Tarifa Salon 9").Value
                rs1.Close()
                Return True
            Else
                rs1.Close()
                Return False
            End If
        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("AsignarTarifasSegunTurno", ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Works out the next receipt number for a till: the till code followed by a six-digit counter
    ''' one above the highest number already used in Tickets - Pie or Ticket - Ingresos. For
    ''' example, till "0001" with highest numbers "0001000041" and "0001000039" returns
    ''' "0001000042". On an exception it logs and returns Nothing.
    ''' </summary>
    Public Function obtener_Justificante_Ingreso(numeroCaja As String) As String
        Try
            Dim Cad1, Cad2 As String

            Cad1 = ""
            Cad2 = ""

            Dim rs2 As New ADODB.Recordset
            ' The UNION ALL returns up to two rows: the highest receipt number in Tickets - Pie
            ' and then the highest in Ticket - Ingresos for this till. A table with no rows for
            ' the till adds no row. When only one row comes back, the first and last reads below
            ' take the same value.
            dVariables.strSQL = "SELECT Max([Tickets - Pie].[Número Justificante]) AS [MáxDeNúmero Justificante] From [Tickets - Pie] GROUP BY [Tickets - Pie].[Número Caja] HAVING ((([Tickets - Pie].[Número Caja])='" & Replace(numeroCaja, "'", "''") & "'))" &
                "Union ALL SELECT Max([Ticket - Ingresos].[Número Justificante]) AS [MáxDeNúmero Justificante] From [Ticket - Ingresos] GROUP BY [Ticket - Ingresos].[Número Caja] HAVING ((([Ticket - Ingresos].[Número Caja])='" & Replace(numeroCaja, "'", "''") & "'));"

            '----> TickePie UNION TicketIngresos

            rs2.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

            With rs2

                If .RecordCount > 0 Then

                    .MoveFirst()
                    If .Fields(0).Value Is Nothing = False Then
                        Cad1 = .Fields(0).Value
                    End If
                    .MoveLast()
                    If .Fields(0).Value Is Nothing = False Then
                        Cad2 = .Fields(0).Value
                    End If

                End If
            End With
            rs2.Close()

            ' With no number in either table, the counter starts from the till code plus "000000".
            ' For till "0001" this gives "0001000000", which leads to "0001000001".
            If Cad1 = "" And Cad2 = "" Then
                Cad1 = numeroCaja & "000000"
            End If

            ' A ten-character number is cut to its last six digits, e.g. "0001000041" becomes
            ' "000041". Both sides are then six-digit strings and compare in numeric order.
            If Len(Cad1) = 10 Then Cad1 = Right(Cad1, 6)
            If Len(Cad2) = 10 Then Cad2 = Right(Cad2, 6)

            ' A string comparison picks the larger counter. An empty Cad2 is lower than any
            ' digits, so Cad1 wins. The chosen counter is incremented and padded back to six
            ' digits, e.g. "000041" gives "000042".
            If Cad1 > Cad2 Then
                Return numeroCaja & Format(CLng(Right(Cad1, 6)) + 1, "000000")
            Else
                Return numeroCaja & Format(CLng(Right(Cad2, 6)) + 1, "000000")
            End If

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("ObtenerJustificanteIngreso", ex.Message)
        End Try
    End Function


    '###################################################################################################################################################################################
    '.- Función que lee todas las mesas y las va pasando a una cadena de TEXTO separada por comas (,)
    '###################################################################################################################################################################################
    Public Function Lee_Mesas_Asignadas() As String
        ' Returns every table number from HOS Mesas as one comma-separated string, e.g. tables 1,
        ' 2 and 15 give "1,2,15". With no tables it returns "". On an exception it logs and
        ' returns Nothing.
        Try

            Dim rs3 As New ADODB.Recordset
            Dim Valor_Mesas As String = ""

            dVariables.strSQL = "SELECT [Número Mesa] FROM [HOS Mesas]"
            rs3.Open(dVariables.strSQL, dVariables.cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            Do While Not rs3.EOF
                Valor_Mesas += rs3.Fields("Número Mesa").Value & ","
                rs3.MoveNext()
            Loop
            ' The last comma is removed only when at least one table was read, so an empty list
            ' stays "".
            If Valor_Mesas.Length > 0 Then
                Valor_Mesas = Valor_Mesas.Remove(Valor_Mesas.Length - 1)
            End If
            rs3.Close()
            rs3 = Nothing
            Return Valor_Mesas

        Catch ex As Exception
            cDebug.Graba_ControlDeErrores("LeeMesasAsignadas", ex.Message)
        End Try
    End Function


End Module

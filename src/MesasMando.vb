Imports System.Web.Script.Serialization

''' <summary>
''' Each method builds its SQL in strSQL and runs it on cnn. Every method reassigns strSQL before it
''' uses it, so its value carries nothing from one call to the next. The methods return either
''' pipe-joined SQL text for another database, a pipe-joined status string, or "OK"/"True".
''' </summary>
Public Class MesasMando
    ''' <summary>
    ''' Running totals for one invoice, filled by Factura_Grabar. The three arrays are sized 0..6
    ''' there and are indexed by each line's "IVA Venta" value, so a line in tax slot 3 adds to
    ''' element 3 of each array.
    ''' </summary>
    Public Structure tTicket
        '-----------
        ' TOTALES 
        '-----------
        Public Suma_Bruto_Lineas As Decimal
        Public Suma_Importe_TOTAL As Decimal
        Public Suma_Descuento_Linea As Decimal
        Public Suma_Unidades As Decimal
        Public Suma_Oferta As Decimal
        ''' <summary>
        ''' Per tax slot, the sum of the lines' Importe TOTAL. Factura_Grabar later splits this
        ''' gross amount into base and tax.
        ''' </summary>
        Public Suma_Total_Por_Base_Imponible() As Decimal
        ''' <summary>
        ''' Holds the percentage of the last line read for each slot. Lines in the same slot
        ''' overwrite one another, so every line in a slot is expected to carry the same rate.
        ''' </summary>
        Public Porcentaje_Impuesto() As Decimal
        Public Porcentaje_Recargo() As Decimal
    End Structure

    ''' <summary>
    ''' Used only by Graba_Lineas_Mesa_All, which replaces it with a new recordset on each call.
    ''' </summary>
    Dim rsLineas As New ADODB.Recordset
    ''' <summary>
    ''' Reset at the start of every Factura_Grabar call, so no totals carry over from a previous
    ''' charge.
    ''' </summary>
    Dim rTicket As tTicket

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sTexto As String) As String
        If sTexto Is Nothing Then Return ""
        Return sTexto.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds a script that rebuilds a local Mesas_Abiertas table from the tables whose Estado is
    ''' above zero. The script is a DROP, a CREATE and one INSERT OR REPLACE per table, all joined
    ''' with "|".
    ''' </summary>
    Public Function Leer_Mesas_Abiertas() As String

        Dim rs As New ADODB.Recordset

        ' The right outer join keeps tables whose employee code matches no employee; their
        ' Camarero comes back Null. Total is the constant 0 here, and Leer_Mesas_Abiertas_Totales
        ' fills it.
        strSQL = "SELECT     dbo.[HOS Mesas].[Número Mesa] AS Mesa, dbo.[HOS Mesas].[Código Empleado] AS CodCamarero, dbo.Empleados.[Nombre Coloquial] AS Camarero, "
        strSQL = strSQL & "        dbo.[HOS Mesas].Comensales, dbo.[HOS Mesas].Estado, 0 AS Total "
        strSQL = strSQL & "        FROM      dbo.Empleados RIGHT OUTER JOIN "
        strSQL = strSQL & "                   dbo.[HOS Mesas] ON dbo.Empleados.[Código Empleado] = dbo.[HOS Mesas].[Código Empleado] "
        ' Estado 0 is what Actualiza_Estado_Mesa writes when Traspasa_Mesa frees a table, so those
        ' tables are left out.
        strSQL = strSQL & "         WHERE     (dbo.[HOS Mesas].Estado > 0)"

        rs.Open(strSQL, cnn)
        ' The DROP comes first so the CREATE always runs on a fresh table and no rows from an
        ' earlier script survive.
        Dim sDrop = "DROP TABLE IF EXISTS Mesas_Abiertas;"
        Dim sCrea = sDrop & "|CREATE TABLE IF NOT EXISTS Mesas_Abiertas('Mesa', 'CodCamarero', 'Camarero','Total','Comensales','Estado', PRIMARY KEY('Mesa'));"
        Dim sGraba As String = ""
        Dim sLinea As String

        ' Mesa is the primary key and the statements use INSERT OR REPLACE, so if a table number
        ' appears twice, the row written last is kept.
        Do While rs.EOF = False
            ' Every value is written as quoted text. Of these columns, only Camarero passes
            ' through SqlTexto.
            sLinea = "VALUES('" &
            rs.Fields("Mesa").Value.ToString & "','" &
            rs.Fields("CodCamarero").Value.ToString & "','" &
            SqlTexto(rs.Fields("Camarero").Value.ToString) & "','" &
            rs.Fields("Total").Value.ToString & "','" &
            rs.Fields("Comensales").Value.ToString & "','" &
            rs.Fields("Estado").Value.ToString & "')"
            'Graba en la tabla rota
            sGraba = sGraba & "INSERT OR REPLACE INTO Mesas_Abiertas " & sLinea & "|"
            rs.MoveNext()
        Loop
        ' The trailing "|" is dropped before the inserts are appended. With no open tables, the
        ' result is just "DROP ...|CREATE ...".
        If sGraba.Length > 0 Then
            sGraba = sGraba.Remove(sGraba.Length - 1)
            sCrea = sCrea & "|" & sGraba
        End If

        rs.Close()
        rs = Nothing

        ' For two open tables the result is DROP|CREATE|INSERT ... VALUES('4',...)|INSERT ...
        ' VALUES('7',...).
        Return sCrea

    End Function

    ''' <summary>
    ''' Produces the same script shape as Leer_Mesas_Abiertas, but Total is the live sum of the
    ''' table's lines.
    ''' </summary>
    Public Function Leer_Mesas_Abiertas_Totales() As String

        Dim rs As New ADODB.Recordset

        strSQL = "SELECT     dbo.[HOS Mesas].[Número Mesa] AS Mesa, dbo.[HOS Mesas].[Código Empleado] AS CodCamarero, dbo.Empleados.[Nombre Coloquial] AS Camarero, "
        strSQL = strSQL & "        dbo.[HOS Mesas].Comensales, dbo.[HOS Mesas].Estado, "
        ' A correlated subquery sums Importe TOTAL over lines whose document number is 'MESA__'
        ' followed by the table number. A table with no lines gets Null, which ToString turns into
        ' an empty text value.
        strSQL = strSQL & "        (SELECT     SUM([Importe TOTAL]) AS PreTot "
        strSQL = strSQL & "                          FROM          dbo.[Tickets - Lineas]  "
        strSQL = strSQL & "                          WHERE      ([Número Documento] = 'MESA__' + dbo.[HOS Mesas].[Número Mesa])) AS Total "
        strSQL = strSQL & "         FROM      dbo.Empleados RIGHT OUTER JOIN "
        strSQL = strSQL & "                   dbo.[HOS Mesas] ON dbo.Empleados.[Código Empleado] = dbo.[HOS Mesas].[Código Empleado] "
        strSQL = strSQL & "         WHERE     (dbo.[HOS Mesas].Estado > 0)"


        rs.Open(strSQL, cnn)
        Dim sDrop = "DROP TABLE IF EXISTS Mesas_Abiertas;"
        Dim sCrea = sDrop & "|CREATE TABLE IF NOT EXISTS Mesas_Abiertas('Mesa', 'CodCamarero', 'Camarero','Total','Comensales','Estado', PRIMARY KEY('Mesa'));"
        Dim sGraba As String = ""
        Dim sLinea As String

        Do While rs.EOF = False
            sLinea = "VALUES('" &
            rs.Fields("Mesa").Value.ToString & "','" &
            rs.Fields("CodCamarero").Value.ToString & "','" &
            SqlTexto(rs.Fields("Camarero").Value.ToString) & "','" &
            rs.Fields("Total").Value.ToString & "','" &
            rs.Fields("Comensales").Value.ToString & "','" &
            rs.Fields("Estado").Value.ToString & "')"
            'Graba en la tabla rota
            sGraba = sGraba & "INSERT OR REPLACE INTO Mesas_Abiertas " & sLinea & "|"
            rs.MoveNext()
        Loop
        If sGraba.Length > 0 Then
            sGraba = sGraba.Remove(sGraba.Length - 1)
            sCrea = sCrea & "|" & sGraba
        End If

        rs.Close()
        rs = Nothing

        Return sCrea

    End Function

    ''' <summary>
    ''' Returns "Estado|Comensales|employee code|preassigned document" for one table, e.g.
    ''' "2|3|005|".
    ''' </summary>
    Public Function Lee_Estado_Mesa(ByVal NumMesa As String) As String

        Dim rs As New ADODB.Recordset
        Dim rSP As New ADODB.Recordset

        strSQL = "SELECT [Estado],[Código Empleado],[Número Documento PreAsignado],[Comensales] FROM [HOS Mesas] WHERE [Número Mesa]='" & SqlTexto(NumMesa) & "'"
        rs.Open(strSQL, cnn)

        ' Reads the diner count from the first visible line (LineaOculta = 0) of the table's open
        ' document. When such a line exists, its value is preferred over the one stored on the
        ' table row.
        strSQL = "SELECT TOP 1 [Comensales] FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__" & SqlTexto(NumMesa) & "' AND [LineaOculta]=0 "
        rSP.Open(strSQL, cnn)

        Dim sReturn As String = ""
        Dim sComensales As String = ""

        ' The first branch runs only when the table row is found.
        If rs.RecordCount > 0 Then

            If rSP.RecordCount > 0 Then
                sComensales = rSP.Fields("Comensales").Value.ToString
            Else
                sComensales = rs.Fields("Comensales").Value.ToString
            End If

            sReturn = rs.Fields("Estado").Value.ToString & "|" & sComensales & "|" & rs.Fields("Código Empleado").Value.ToString & "|" & rs.Fields("Número Documento PreAsignado").Value.ToString
        Else
            ' Sentinel for an unknown table. It still has four fields, so a caller that splits on
            ' "|" gets the same number of parts.
            sReturn = "-1|0||"
        End If
        ' Both recordsets are closed whichever branch ran.
        rs.Close()
        rs = Nothing
        rSP.Close()
        rSP = Nothing

        Return sReturn

    End Function

    ''' <summary>
    ''' The state is concatenated as a bare number and the texts are escaped. The function returns
    ''' True whatever the UPDATE affected.
    ''' </summary>
    Public Function Actualiza_Estado_Mesa(ByVal NumMesa As String, ByVal nEstado As Integer, ByVal CodCamarero As String) As Boolean

        strSQL = "UPDATE [HOS Mesas] SET [Estado] = " & nEstado & ", [Código Empleado]='" & SqlTexto(CodCamarero) & "' WHERE [Número Mesa]='" & SqlTexto(NumMesa) & "'"
        cnn.Execute(strSQL)

        Return True

    End Function

    ''' <summary>
    ''' Moves every open line of one table to another table by rewriting both the document number
    ''' and the table number. The destination table's own state is not touched here.
    ''' </summary>
    Public Function Traspasa_Mesa(ByVal DeNumMesa As String, ByVal ANumMesa As String) As String

        ' The origin table is set to state 0 with no employee, which drops it from the open-table
        ' queries.
        Actualiza_Estado_Mesa(DeNumMesa, 0, "")

        ' Lines already on the destination document stay where they are, so after this call both
        ' sets of lines share the 'MESA__' + destination document.
        strSQL = "UPDATE [Tickets - Lineas] SET [Número Documento] = 'MESA__" & SqlTexto(ANumMesa) & "',[Número Mesa] = '" & SqlTexto(ANumMesa) & "' WHERE [Número Documento]='MESA__" & SqlTexto(DeNumMesa) & "'"
        cnn.Execute(strSQL)

        ' The Boolean True is converted to the string "True" because the function returns String.
        Return True

    End Function

    ''' <summary>
    ''' Builds a script that recreates a local Tickets_Lineas table holding the table's sale lines
    ''' (Tipo Venta 'F'). The pieces are also stored in the global MiTicketLinea.
    ''' </summary>
    Public Function Lee_Lineas_Mesa(ByVal NumMesa As String) As String

        Dim rs As New ADODB.Recordset
        strSQL = "SELECT * FROM [Tickets - Lineas] WHERE [Tipo Venta]='F' AND [Número Documento]='MESA__" & SqlTexto(NumMesa) & "'"
        rs.Open(strSQL, cnn)

        ' Tot_Registros takes the recordset's RecordCount as reported for the default cursor.
        MiTicketLinea.Tot_Registros = rs.RecordCount
        MiTicketLinea.Drop = "DROP TABLE IF EXISTS Tickets_Lineas;"

        Dim sCrea As String = ""
        Dim a As Integer
        Dim sValor As String = ""
        ' The column list mirrors the source recordset by name. Only the column named "ID tmp"
        ' gets a type (INTEGER PRIMARY KEY); the others are untyped.
        For a = 0 To rs.Fields.Count - 1
            If rs.Fields(a).Name = "ID tmp" Then
                sCrea = sCrea & "'" & rs.Fields(a).Name & "' INTEGER PRIMARY KEY"
            Else
                sCrea = sCrea & "'" & rs.Fields(a).Name & "',"
            End If
        Next
        MiTicketLinea.Create = "CREATE TABLE IF NOT EXISTS Tickets_Lineas(" & sCrea & ");"
        MiTicketLinea.Insert = ""

        ' Each row becomes one INSERT INTO with all values quoted and escaped in field order. Null
        ' values become '' through ToString.
        Do While rs.EOF = False
            sCrea = "VALUES("
            For a = 0 To rs.Fields.Count - 1
                sValor = SqlTexto(rs.Fields(a).Value.ToString)
                sCrea = sCrea & "'" & sValor & "'"
                If a < (rs.Fields.Count - 1) Then
                    sCrea = sCrea & ","
                Else
                    sCrea = sCrea & ")"
                End If
            Next
            MiTicketLinea.Insert = MiTicketLinea.Insert & "INSERT INTO Tickets_Lineas " & sCrea & "|"
            rs.MoveNext()
        Loop
        rs.Close()

        ' The trailing "|" is removed only when at least one INSERT was built.
        If MiTicketLinea.Insert.Length > 0 Then

            'Graba en la tabla rota
            MiTicketLinea.Insert = MiTicketLinea.Insert.Remove(MiTicketLinea.Insert.Length - 1)
            Return MiTicketLinea.Drop & "|" & MiTicketLinea.Create & "|" & MiTicketLinea.Insert

        End If

        ' With no lines, the caller gets only the DROP and the CREATE, which leaves an empty local
        ' table.
        Return MiTicketLinea.Drop & "|" & MiTicketLinea.Create

    End Function

    ''' <summary>
    ''' Replaces all lines of a table with those sent as a JSON array of objects. Each object's keys
    ''' name columns of [Tickets - Lineas]. Returns "OK" or an error text that names the last step
    ''' reached.
    ''' </summary>
    Function Graba_Lineas_Mesa_All(ByVal numMesa As String, ByVal extJSON As String) As String

        Dim jsObjeto As Object
        Dim c As Integer

        '---------------------------------------------------------
        'si hay un error estos valores nos permitiran localizarlo
        '---------------------------------------------------------
        Dim step1 As String = ""

        ' The old lines are deleted and the new ones written in one transaction: on an error the
        ' table keeps its lines.
        cnn.BeginTrans()
        ' From here on, any runtime error jumps to L1. That handler rolls back the transaction
        ' opened on the line above.
        On Error GoTo L1

        step1 = "BORRADO MESA"

        '---------------------------------------------------------
        'para comprobar si existe en la comandas actuales
        '---------------------------------------------------------
        strSQL = "DELETE FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__" & SqlTexto(numMesa) & "'"
        cnn.Execute(strSQL)

        '----------------------------------------------------------------------
        'una vez controlado, procedemos a insertar los datos
        '------------------------------------------------------------------------

        step1 = "ABRIR MESA"

        rsLineas = New ADODB.Recordset
        ' The static cursor with optimistic locking lets AddNew and Update write through this
        ' recordset. The WHERE matches the rows just deleted, so the recordset starts empty.
        rsLineas.Open("SELECT * FROM [Tickets - Lineas] WHERE [Número Documento]='MESA__" & SqlTexto(numMesa) & "'", cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        step1 = "LEER JSON"

        Dim oJson = New JavaScriptSerializer()
        ' Deserialize(Of Object) turns a JSON array into an object array whose items are
        ' Dictionary(Of String, Object). A JSON null item comes through as Nothing and is skipped
        ' below.
        jsObjeto = oJson.Deserialize(Of Object)(extJSON)

        c = 0
        ' An array item that is not a JSON object fails this cast and goes to the error handler.
        For Each Dict As Dictionary(Of String, Object) In jsObjeto
            c = c + 1
            If Dict IsNot Nothing Then
                rsLineas.AddNew()

                ' Each key must match an existing column name. An unknown key makes the Fields
                ' lookup fail, and the whole batch rolls back.
                For i As Integer = 0 To Dict.Count - 1
                    ' step1 records the key and value being written, so the error message names
                    ' the field that failed.
                    step1 = Dict.Keys(i).ToString & ": " & Dict.Values(i)
                    'rellenamos el registro
                    Select Case rsLineas.Fields(Dict.Keys(i).ToString).Type

                        Case ADODB.DataTypeEnum.adVarWChar

                            ' Null or missing text becomes an empty string instead of Null.
                            If IsDBNull(Dict.Values(i)) Or IsNothing(Dict.Values(i)) Then
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = ""
                            Else
                                If Dict.Values(i).ToString.Length > 0 Then
                                    ' "%2B" in the incoming text is turned back into "+"; no other
                                    ' escape sequence is decoded.
                                    rsLineas.Fields(Dict.Keys(i).ToString).Value = Dict.Values(i).ToString.Replace("%2B", "+")
                                Else
                                    rsLineas.Fields(Dict.Keys(i).ToString).Value = ""
                                End If
                            End If

                        Case ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adSmallInt
                            ' The client can send "NaN" for numbers, and it is stored as 0. Any
                            ' other value is converted with CByte.
                            If Dict.Values(i) = "NaN" Then
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = 0
                            Else
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = CByte(Dict.Values(i))
                            End If

                        Case ADODB.DataTypeEnum.adDBTimeStamp
                            ' Date/time values are assigned as received, and ADO converts the
                            ' string.
                            rsLineas.Fields(Dict.Keys(i).ToString).Value = Dict.Values(i)

                        Case ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSingle
                            ' "NaN" becomes 0; other values pass through CSng.
                            If Dict.Values(i) = "NaN" Then
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = 0
                            Else
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = CSng(Dict.Values(i))
                            End If

                        Case ADODB.DataTypeEnum.adCurrency

                            ' "NaN" becomes 0; other values pass through CDbl before they are
                            ' stored in the currency column.
                            If Dict.Values(i) = "NaN" Then
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = 0
                            Else
                                rsLineas.Fields(Dict.Keys(i).ToString).Value = CDbl(Dict.Values(i))
                            End If

                        Case ADODB.DataTypeEnum.adInteger


                            ' The value is written only when the field's ActualSize is not -1.
                            ' Otherwise the integer column is left unset.
                            If rsLineas.Fields(Dict.Keys(i).ToString).ActualSize <> -1 Then
                                If Dict.Values(i) = "NaN" Then
                                    rsLineas.Fields(Dict.Keys(i).ToString).Value = 0
                                Else
                                    rsLineas.Fields(Dict.Keys(i).ToString).Value = CInt(Dict.Values(i))
                                End If
                            End If

                        Case ADODB.DataTypeEnum.adBoolean
                            ' CBool accepts "True"/"False" text as well as numbers, where 0 gives
                            ' False.
                            rsLineas.Fields(Dict.Keys(i).ToString).Value = CBool(Dict.Values(i))

                    End Select

                Next

                ' The commission amount is computed after the loop, so it uses the final Importe
                ' TOTAL and Comisión of this line whatever order the JSON keys came in. A zero
                ' commission leaves Importe Comisión unchanged.
                If rsLineas.Fields("Comisión").Value <> 0 Then
                    rsLineas.Fields("Importe Comisión").Value = PORCIENTO(rsLineas.Fields("Importe TOTAL").Value, rsLineas.Fields("Comisión").Value, "=", 2)
                End If

                step1 = "ACTUALIZAR LINEA"
                ' Each row is written inside the transaction, so nothing is visible to other
                ' sessions until CommitTrans.
                rsLineas.Update()

            End If

        Next

        rsLineas.Close()
        rsLineas = Nothing
        ' The commit comes only after every array item has been written. A failure on any item
        ' undoes the DELETE as well.
        cnn.CommitTrans()

        Graba_Lineas_Mesa_All = "OK"

        Exit Function
L0:
        ' Reached only through Resume L0, after the rollback. The text has the form "...step1=
        ' number: description".
        Graba_Lineas_Mesa_All = "ERROR AL GRABAR LINEAS. REVISE LA MESA EN EL TPV. " & step1 & "= " & Err.Number.ToString & ": " & Err.Description
        Exit Function
L1:
        ' The handler logs to the console, rolls back, then uses Resume L0, which clears the error
        ' and continues at L0 to build the return text.
        Console.Write(step1 & ": " & Err.Description)
        cnn.RollbackTrans()
        Resume L0
        Exit Function

    End Function

    ''' <summary>
    ''' Charges a table. It allocates the invoice number, turns the table's lines into an invoice
    ''' with header and payment rows, updates stock and queues a notice. It returns "OK" once these
    ''' steps have run.
    ''' </summary>
    Public Function Cobra_Mesa(ByVal numMesa As String,
                               ByVal cTOTAL As String, ByVal cENTREGADO As String, ByVal cPROPINA As String, ByVal cINVITACION As String, ByVal cFORMPAGO As String, ByVal cGRUPOPAGO As String, ByVal cDESCRIPPAGO As String,
                               ByVal cMiMando As Integer) As String

        ' The number must be set first: Factura_Grabar writes pTPV.NumeroFactura into the lines,
        ' header and foot rows, and the stock update reads the lines by it.
        pTPV.NumeroFactura = getNumeroFactura(cMiMando)

        Factura_Grabar(numMesa, cTOTAL, cENTREGADO, cPROPINA, cINVITACION, cFORMPAGO, cGRUPOPAGO, cDESCRIPPAGO)

        If Not pTPV.NO_Rebajar_Stock Then
            ' This runs after Factura_Grabar because only then do the lines carry the invoice
            ' number. The empty last argument selects the single-document mode of
            ' Actualiza_Ticket, and "-" subtracts the units from stock.
            Actualiza_Ticket("-", "F", pTPV.numeroCaja, pTPV.NumeroFactura, "")
        End If

        ' Action 2 is the contado action described in AccionesParaPosWin's header.
        AccionesParaPosWin(cMiMando, 2, pTPV.NumeroFactura)

        Return "OK"

    End Function

    ''' <summary>
    ''' Returns the next invoice number for this cash register and device.
    ''' </summary>
    Private Function getNumeroFactura(ByVal cMiMando As Integer) As String

        strSQL = "SELECT     MAX([Número Documento]) AS NumMax "
        strSQL = strSQL & "FROM         dbo.[Tickets - Cabecera]"

        ' The device number is the document number's first character. Numbers are kept nine digits
        ' wide, so MAX on the text also gives the numeric maximum.
        strSQL = strSQL & "WHERE     ([Tipo Venta] = N'F') AND ([Número Caja] = N'" & pTPV.numeroCaja & "') AND (LEFT([Número Documento], 1) = N'" & cMiMando.ToString & "')"

        Dim rs = New ADODB.Recordset
        rs.Open(strSQL, cnn)
        Dim NumMax As Object = rs("NumMax").Value
        rs.Close()

        If IsDBNull(NumMax) Then
            ' First invoice for a device: device 3 with no invoices yet gives "300000001".
            Return cMiMando.ToString & "00000001"
        Else
            ' Otherwise the highest number plus one, padded to nine digits: "300000041" gives
            ' "300000042".
            Return Format(Val(NumMax) + 1, "000000000")
        End If

    End Function

    ''' <summary>
    ''' Moves the table's sale lines to the invoice number and accumulates totals in rTicket. It
    ''' then writes the matching [Tickets - Cabecera] header and one [Tickets - Pie] payment row.
    ''' </summary>
    Private Sub Factura_Grabar(ByVal numMesa As String,
        ByVal cTOTAL As String, ByVal cENTREGADO As String, ByVal cPROPINA As String, ByVal cINVITACION As String, ByVal cFORMPAGO As String, ByVal cGRUPOPAGO As String, ByVal cDESCRIPPAGO As String)

        '------------------------------------------------
        'para crear los registros de la factura
        '------------------------------------------------

        Dim SI_Impuestos_Incluidos As Boolean

        Dim i As Integer
        Dim sTAXES As String = ""
        Dim Imp_Impuesto As Decimal = 0

        SI_Impuestos_Incluidos = False

        Dim rsLineasFacturas As New ADODB.Recordset
        Dim rsCabeceraFacturas As New ADODB.Recordset
        Dim rsPieFacturas As New ADODB.Recordset

        '----------------------------------------------------------------
        'iniciamos las variables de calculos 
        'para mayor información sobre el funcionamiento véase el manual
        '-----------------------------------------------------------------
        ReDim rTicket.Suma_Total_Por_Base_Imponible(6)
        ' ReDim (6) gives indices 0..6. Only slots 1 to 6 are copied into the header, and a line
        ' whose IVA Venta is above 6 raises an index error.
        ReDim rTicket.Porcentaje_Impuesto(6)
        ReDim rTicket.Porcentaje_Recargo(6)

        ' The scalar totals start at zero because rTicket is class state that an earlier call may
        ' have filled.
        rTicket.Suma_Bruto_Lineas = 0
        rTicket.Suma_Importe_TOTAL = 0
        rTicket.Suma_Unidades = 0
        rTicket.Suma_Descuento_Linea = 0
        rTicket.Suma_Oferta = 0

        'lo hacemos así por legibilidad, el manual será más extenso
        rTicket.Suma_Total_Por_Base_Imponible(1) = 0
        ' ReDim already zeroes the arrays; these assignments state the starting values explicitly.
        rTicket.Suma_Total_Por_Base_Imponible(2) = 0
        rTicket.Suma_Total_Por_Base_Imponible(3) = 0
        rTicket.Suma_Total_Por_Base_Imponible(4) = 0
        rTicket.Suma_Total_Por_Base_Imponible(5) = 0
        rTicket.Suma_Total_Por_Base_Imponible(6) = 0

        rTicket.Porcentaje_Impuesto(1) = 0
        rTicket.Porcentaje_Impuesto(2) = 0
        rTicket.Porcentaje_Impuesto(3) = 0
        rTicket.Porcentaje_Impuesto(4) = 0
        rTicket.Porcentaje_Impuesto(5) = 0
        rTicket.Porcentaje_Impuesto(6) = 0

        rTicket.Porcentaje_Recargo(1) = 0
        rTicket.Porcentaje_Recargo(2) = 0
        rTicket.Porcentaje_Recargo(3) = 0
        rTicket.Porcentaje_Recargo(4) = 0
        rTicket.Porcentaje_Recargo(5) = 0
        rTicket.Porcentaje_Recargo(6) = 0

        '------------------------------------------------------------------------------
        'abrimos las lineas de la mesa y las rrecorremos actualizando el numero de 
        'documento y pasandolos a la tabla definitiva de lineas
        '.-----------------------------------------------------------------------------

        strSQL = "SELECT * FROM [Tickets - Lineas] WHERE [Tipo Venta]='F' AND [Número Documento]='MESA__" & SqlTexto(numMesa) & "'"
        ' The static cursor with optimistic locking lets each line be edited and saved in place
        ' below.
        rsLineasFacturas.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

        ' With no lines, no header or foot is written. Cobra_Mesa still goes on to the stock
        ' update and the notice.
        If rsLineasFacturas.RecordCount > 0 Then

            rsLineasFacturas.MoveFirst()
            Do While rsLineasFacturas.EOF = False

                ' Moving the line from the 'MESA__' document to the invoice number is what empties
                ' the table. Aparcado Mesa is cleared at the same time.
                rsLineasFacturas.Fields("Número Documento").Value = pTPV.NumeroFactura
                rsLineasFacturas.Fields("Aparcado Mesa").Value = False

                '-----------------------------------------------------------------------
                ' iremos calculando los totales necesarios para componer la factura
                '-----------------------------------------------------------------------

                rTicket.Suma_Bruto_Lineas = rTicket.Suma_Bruto_Lineas + (rsLineasFacturas.Fields("Unidades Venta").Value * rsLineasFacturas.Fields("Precio Venta Neto").Value)
                rTicket.Suma_Importe_TOTAL = rTicket.Suma_Importe_TOTAL + rsLineasFacturas.Fields("Importe TOTAL").Value
                ' Each line's Importe TOTAL goes into the slot named by its IVA Venta. Two lines
                ' of 10.00 and 5.50 in slot 1 leave 15.50 there.
                rTicket.Suma_Total_Por_Base_Imponible(rsLineasFacturas.Fields("IVA Venta").Value) = rTicket.Suma_Total_Por_Base_Imponible(rsLineasFacturas.Fields("IVA Venta").Value) + rsLineasFacturas.Fields("Importe TOTAL").Value
                rTicket.Porcentaje_Impuesto(rsLineasFacturas.Fields("IVA Venta").Value) = rsLineasFacturas.Fields("Porcentaje impuesto").Value
                rTicket.Porcentaje_Recargo(rsLineasFacturas.Fields("IVA Venta").Value) = rsLineasFacturas.Fields("Recargo Equivalencia").Value
                rTicket.Suma_Unidades = rTicket.Suma_Unidades + rsLineasFacturas.Fields("Unidades Venta").Value
                rTicket.Suma_Oferta = rTicket.Suma_Oferta + rsLineasFacturas.Fields("Importe Oferta").Value
                rTicket.Suma_Descuento_Linea = rTicket.Suma_Descuento_Linea + rsLineasFacturas.Fields("Importe descuento Línea").Value

                '-------------------------------
                ' actualizamos la linea
                '-------------------------------

                rsLineasFacturas.Update()

                ' Update has already saved this line's new document number, so the row is written
                ' before the cursor moves on.
                rsLineasFacturas.MoveNext()

            Loop

            ' The header copies seller, warehouse, tariff, tax mode, salon and diners from the
            ' first line.
            rsLineasFacturas.MoveFirst()

            '------------------------------------------------------------------------------
            ' ahora que ya hemos preparado los valores, vamos a crear las cabeceras 
            '
            '.-----------------------------------------------------------------------------

            strSQL = "SELECT * FROM [Tickets - Cabecera] WHERE [Tipo Venta]='F' AND [Número Caja]='" & pTPV.numeroCaja & "' AND [Número Documento]='" & pTPV.NumeroFactura & "'"
            ' If a header with this number already exists it is overwritten, otherwise a new one
            ' is added. Every field is then set explicitly.
            rsCabeceraFacturas.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsCabeceraFacturas.RecordCount < 1 Then
                rsCabeceraFacturas.AddNew()
            End If

            rsCabeceraFacturas.Fields("Tipo Venta").Value = "F"
            rsCabeceraFacturas.Fields("Número Caja").Value = pTPV.numeroCaja
            rsCabeceraFacturas.Fields("Número Documento").Value = pTPV.NumeroFactura
            rsCabeceraFacturas.Fields("Número Serie Arqueo").Value = pTPV.Arqueo_Actual
            rsCabeceraFacturas.Fields("Turno").Value = pTPV.Turno_Actual
            ' Fecha is stored as dd/MM/yyyy text. Hora Comienzo and Hora Finalización both take
            ' the current time.
            rsCabeceraFacturas.Fields("Fecha").Value = Format(Date.Now, "dd/MM/yyyy")
            rsCabeceraFacturas.Fields("Hora Comienzo").Value = Date.Now
            rsCabeceraFacturas.Fields("Código Vendedor").Value = rsLineasFacturas.Fields("Código Vendedor").Value
            rsCabeceraFacturas.Fields("Código Cliente").Value = "000000000"
            rsCabeceraFacturas.Fields("Código Almacen").Value = rsLineasFacturas.Fields("Código Almacen").Value
            rsCabeceraFacturas.Fields("Código Tarifa").Value = rsLineasFacturas.Fields("Código Tarifa").Value

            rsCabeceraFacturas.Fields("Documento Impreso").Value = pTPV.ImpresionPorDefecto

            rsCabeceraFacturas.Fields("Impuestos Incluidos").Value = rsLineasFacturas.Fields("Impuestos Incluidos").Value
            ' The tax mode of the first line decides how every slot is split below.
            SI_Impuestos_Incluidos = rsCabeceraFacturas.Fields("Impuestos Incluidos").Value

            ' These fields are reset to defaults and then overwritten with the computed values
            ' further down.
            rsCabeceraFacturas.Fields("Base Imponible 1").Value = 0
            rsCabeceraFacturas.Fields("Base Imponible 2").Value = 0
            rsCabeceraFacturas.Fields("Base Imponible 3").Value = 0
            rsCabeceraFacturas.Fields("Base Imponible 4").Value = 0
            rsCabeceraFacturas.Fields("Base Imponible 5").Value = 0
            rsCabeceraFacturas.Fields("Base Imponible 6").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 1").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 2").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 3").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 4").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 5").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje impuesto 6").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 1").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 2").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 3").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 4").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 5").Value = 0
            rsCabeceraFacturas.Fields("Porcentaje recargo 6").Value = 0
            rsCabeceraFacturas.Fields("Cliente con recargo").Value = False
            rsCabeceraFacturas.Fields("Cliente Exento").Value = False
            rsCabeceraFacturas.Fields("Terminado").Value = False

            rsCabeceraFacturas.Fields("Importe Bruto").Value = 0
            rsCabeceraFacturas.Fields("Total Descuento Lineas").Value = 0
            rsCabeceraFacturas.Fields("Importe Neto").Value = 0

            rsCabeceraFacturas.Fields("Número de Lineas").Value = 0
            rsCabeceraFacturas.Fields("Número de Artículos").Value = 0

            rsCabeceraFacturas.Fields("Suma Ofertas").Value = 0
            rsCabeceraFacturas.Fields("Importe TOTAL").Value = 0

            rsCabeceraFacturas.Fields("Linea Cortesia").Value = False
            rsCabeceraFacturas.Fields("Descripción Cortesia").Value = ""

            rsCabeceraFacturas.Fields("Cliente de Varios").Value = 0
            rsCabeceraFacturas.Fields("Nombre").Value = ""
            rsCabeceraFacturas.Fields("Dirección").Value = ""
            rsCabeceraFacturas.Fields("Población").Value = ""
            rsCabeceraFacturas.Fields("Código Postal").Value = ""
            rsCabeceraFacturas.Fields("Provincia").Value = ""
            rsCabeceraFacturas.Fields("Num Ident Fiscal").Value = ""
            rsCabeceraFacturas.Fields("Cliente Teléfono").Value = ""
            rsCabeceraFacturas.Fields("Cliente Recargo Equivalencia").Value = 0
            rsCabeceraFacturas.Fields("Cliente Código Tarifa").Value = ""
            rsCabeceraFacturas.Fields("Cliente Descuento").Value = 0
            rsCabeceraFacturas.Fields("Consumo Personal").Value = False
            rsCabeceraFacturas.Fields("Invitación").Value = False

            ' Val reads digits up to the first non-numeric character and expects a period as the
            ' decimal separator: "2.50" gives 2.5 and "2,50" gives 2.
            rsCabeceraFacturas.Fields("Propina").Value = Val(cPROPINA)
            rsCabeceraFacturas.Fields("Número Mesa").Value = numMesa
            rsCabeceraFacturas.Fields("Salon").Value = rsLineasFacturas.Fields("Salon").Value

            rsCabeceraFacturas.Fields("Comensales").Value = rsLineasFacturas.Fields("Comensales").Value

            ' With prices that exclude tax, the invoice total is rebuilt from bases plus tax in
            ' the loop below, so the sum of line totals is discarded.
            If Not SI_Impuestos_Incluidos Then
                rTicket.Suma_Importe_TOTAL = 0
            End If

            For i = 1 To 6

                If SI_Impuestos_Incluidos Then

                    sTAXES = "Base Imponible " & i
                    ' Prices include tax: PORCIENTO with "<" gives the base, and the tax is what
                    ' remains. For example, a slot total of 121 whose base comes back as 100
                    ' leaves 21 as Importe Impuesto.
                    rsCabeceraFacturas.Fields(sTAXES).Value = PORCIENTO(rTicket.Suma_Total_Por_Base_Imponible(i), rTicket.Porcentaje_Impuesto(i), "<", pTPV.NumDecimalesVenta)

                    Imp_Impuesto = rsCabeceraFacturas.Fields(sTAXES).Value

                    sTAXES = "Importe Impuesto " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Suma_Total_Por_Base_Imponible(i) - Imp_Impuesto

                    sTAXES = "Porcentaje impuesto " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Porcentaje_Impuesto(i)

                    sTAXES = "Porcentaje recargo " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Porcentaje_Recargo(i)

                Else

                    sTAXES = "Base Imponible " & i
                    ' Prices exclude tax: the slot total is the base itself, and the tax from
                    ' PORCIENTO with "=" is added on top.
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Suma_Total_Por_Base_Imponible(i)

                    ' The base and the tax of every slot are both added, so Suma_Importe_TOTAL
                    ' ends as the total including tax.
                    rTicket.Suma_Importe_TOTAL = rTicket.Suma_Importe_TOTAL + rsCabeceraFacturas.Fields(sTAXES).Value

                    sTAXES = "Importe Impuesto " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = PORCIENTO(rTicket.Suma_Total_Por_Base_Imponible(i), rTicket.Porcentaje_Impuesto(i), "=", pTPV.NumDecimalesVenta)

                    rTicket.Suma_Importe_TOTAL = rTicket.Suma_Importe_TOTAL + rsCabeceraFacturas.Fields(sTAXES).Value

                    sTAXES = "Porcentaje impuesto " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Porcentaje_Impuesto(i)

                    sTAXES = "Porcentaje recargo " & i
                    rsCabeceraFacturas.Fields(sTAXES).Value = rTicket.Porcentaje_Recargo(i)

                End If
            Next

            '------------------------------------------------
            ' CONTROL DE LAS INVITACIONES 0
            '------------------------------------------------
            If CDec(cINVITACION) <> 0 Then
                ' Any non-zero invitation discounts the whole total, so Importe TOTAL becomes 0
                ' while Importe Neto keeps the amount. CDec fails on non-numeric text.
                rsCabeceraFacturas.Fields("Invitación al total").Value = 1

                rsCabeceraFacturas.Fields("Descuento Ticket").Value = 0
                rsCabeceraFacturas.Fields("Importe descuento Ticket").Value = rTicket.Suma_Importe_TOTAL

            Else
                rsCabeceraFacturas.Fields("Invitación al total").Value = 0
                rsCabeceraFacturas.Fields("Descuento Ticket").Value = 0
                rsCabeceraFacturas.Fields("Importe descuento Ticket").Value = 0
            End If

            ' The line count comes from the recordset, and the article count is the sum of
            ' Unidades Venta.
            rsCabeceraFacturas.Fields("Número de Lineas").Value = rsLineasFacturas.RecordCount
            rsCabeceraFacturas.Fields("Número de Artículos").Value = rTicket.Suma_Unidades
            rsCabeceraFacturas.Fields("Total Descuento Lineas").Value = rTicket.Suma_Descuento_Linea

            rsCabeceraFacturas.Fields("Suma Ofertas").Value = rTicket.Suma_Oferta

            ' With a total of 45.50 and an invitation, 45.50 - 45.50 = 0. Without one, the
            ' discount is 0 and the total stays 45.50.
            rsCabeceraFacturas.Fields("Importe TOTAL").Value = rTicket.Suma_Importe_TOTAL - rsCabeceraFacturas.Fields("Importe descuento Ticket").Value
            rsCabeceraFacturas.Fields("Importe Bruto").Value = rTicket.Suma_Bruto_Lineas
            rsCabeceraFacturas.Fields("Importe Neto").Value = rTicket.Suma_Importe_TOTAL

            rsCabeceraFacturas.Fields("Hora Finalización").Value = Date.Now

            rsCabeceraFacturas.Fields("Terminado").Value = 1
            ' The header is saved as finished before the foot is written.
            rsCabeceraFacturas.Update()

            '----------------------------------------------------------------------------------
            'ya hemos acabado la creación de las cabeceras y pasamos a crear los pie's
            '-----------------------------------------------------------------------------------

            strSQL = "SELECT * FROM [Tickets - Pie] WHERE [Tipo Venta]='F' AND [Número Caja]='" & pTPV.numeroCaja & "' AND [Número Documento]='" & pTPV.NumeroFactura & "'"
            ' The query is used only to get an updatable recordset on the table. A new payment row
            ' is always added.
            rsPieFacturas.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            rsPieFacturas.AddNew()

            rsPieFacturas.Fields("Tipo Venta").Value = "F"
            rsPieFacturas.Fields("Número Caja").Value = pTPV.numeroCaja
            rsPieFacturas.Fields("Número Documento").Value = pTPV.NumeroFactura
            rsPieFacturas.Fields("Número Serie Arqueo").Value = pTPV.Arqueo_Actual
            rsPieFacturas.Fields("Turno").Value = pTPV.Turno_Actual
            rsPieFacturas.Fields("Fecha").Value = Format(Date.Now, "dd/MM/yyyy")
            rsPieFacturas.Fields("Código Vendedor").Value = rsCabeceraFacturas.Fields("Código Vendedor").Value
            rsPieFacturas.Fields("Código Cliente").Value = "000000000"
            rsPieFacturas.Fields("Código Almacen").Value = rsCabeceraFacturas.Fields("Código Almacen").Value
            ' The receipt number is obtained from obtener_Justificante_Ingreso for the current
            ' cash register.
            rsPieFacturas.Fields("Número Justificante").Value = obtener_Justificante_Ingreso(pTPV.numeroCaja)
            rsPieFacturas.Fields("Código Forma de Pago").Value = cFORMPAGO
            ' The payment group must be numeric text, because CInt fails on anything else.
            rsPieFacturas.Fields("Código Grupo de Pago").Value = CInt(cGRUPOPAGO)
            rsPieFacturas.Fields("Descripción Pago").Value = cDESCRIPPAGO
            rsPieFacturas.Fields("Entregado").Value = Val(cENTREGADO)
            ' Change is the absolute difference: total 18.40 and 20 handed over give 1.60. Handing
            ' over less gives a positive figure as well.
            rsPieFacturas.Fields("Cambio").Value = Math.Abs(Val(cTOTAL) - Val(cENTREGADO))
            rsPieFacturas.Fields("Devolución Vales").Value = 0
            rsPieFacturas.Fields("Abono").Value = 0
            rsPieFacturas.Fields("Propina").Value = Val(cPROPINA)
            rsPieFacturas.Fields("VisaCheck").Value = ""
            rsPieFacturas.Update()
            '-----------------------------------------------------
            'cerramos los recordset 
            '------------------------------------------------------
            rsLineasFacturas.Close()
            rsCabeceraFacturas.Close()
            rsPieFacturas.Close()

            rsLineasFacturas = Nothing
            rsCabeceraFacturas = Nothing
            rsPieFacturas = Nothing

        Else
            ' Only the lines recordset was opened on this path, so only it is closed.
            rsLineasFacturas.Close()
        End If

    End Sub
    ''' <summary>
    ''' Adjusts stock for grouped ticket lines. An empty sNumeroArqueo selects one document, "ALL"
    ''' selects every line, and any other value selects one cash-count series. Signo is passed
    ''' through unchanged to Actualiza_STOCK.
    ''' </summary>
    Public Sub Actualiza_Ticket(ByVal Signo As String, ByVal sTipoVenta As String, ByVal sNumeroCaja As String, ByVal sNumeroDocumento As String, ByVal sNumeroArqueo As String)

        '-------------------------------------------------------------------
        ' ACTUALIZAR EL STOCK DE TODAS LAS LINEAS DE UN TICKET
        '-------------------------------------------------------------------

        Dim rs As New ADODB.Recordset
        Dim rsEsc As New ADODB.Recordset

        Dim sSigno As String = IIf(Signo = "-", "+", "-")

        If sNumeroArqueo = "" Then ' NORMAL

            ' One document: the lines are grouped per article, size, colour and warehouse, and
            ' HAVING keeps the given sale type, register and document.
            strSQL = " SELECT     [Código Almacen], [Código Artículo], SUM([Unidades Stock]) AS Unidades, SUM([Unidades Venta]) AS UnidadesVenta, Escandallos, TyC, cTalla, cColor, [Código Artículo Combinable]"
            strSQL = strSQL & " FROM       [Tickets - Lineas]"
            strSQL = strSQL & " GROUP BY   [Código Almacen], [Código Artículo], [Número Caja], [Tipo Venta], [Número Documento], Escandallos, cTalla, cColor, TyC,[Código Artículo Combinable]"
            strSQL = strSQL & " HAVING     ([Tipo Venta] = '" & SqlTexto(sTipoVenta) & "') AND ([Número Caja] = '" & SqlTexto(sNumeroCaja) & "') AND ([Número Documento] = '" & SqlTexto(sNumeroDocumento) & "')"

        ElseIf sNumeroArqueo = "ALL" Then

            ' "ALL" has no filter, so every line in the table is grouped per cash-count series.
            strSQL = " SELECT     [Código Almacen], [Código Artículo], SUM([Unidades Stock]) AS Unidades, SUM([Unidades Venta]) AS UnidadesVenta, Escandallos, TyC, cTalla, cColor, [Código Artículo Combinable]"
            strSQL = strSQL & " FROM       [Tickets - Lineas]"
            strSQL = strSQL & " GROUP BY   [Código Almacen], [Código Artículo], [Número Serie Arqueo], Escandallos, cTalla, cColor, TyC,[Código Artículo Combinable]"

        Else

            strSQL = " SELECT     [Código Almacen], [Código Artículo], SUM([Unidades Stock]) AS Unidades, SUM([Unidades Venta]) AS UnidadesVenta, Escandallos, TyC, cTalla, cColor, [Código Artículo Combinable]"
            strSQL = strSQL & " FROM       [Tickets - Lineas]"
            strSQL = strSQL & " GROUP BY   [Código Almacen], [Código Artículo], [Número Serie Arqueo], Escandallos, cTalla, cColor, TyC,[Código Artículo Combinable]"
            ' One cash-count series: the same grouping, restricted by HAVING to that series.
            strSQL = strSQL & " HAVING     ([Número Serie Arqueo] = '" & SqlTexto(sNumeroArqueo) & "')"

        End If

        ' A static read-only cursor is enough, since this recordset is only read while the stock
        ' updates go through their own recordsets.
        rs.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If rs.RecordCount > 0 Then

            rs.MoveFirst()

            Do While rs.EOF = False

                ' Escandallos 0 moves the article itself. Escandallos 1 moves its components. Any
                ' other value changes no stock.
                If rs.Fields("Escandallos").Value = 0 Then

                    Actualiza_STOCK(Signo, rs.Fields("Código Almacen").Value, rs.Fields("Código Artículo").Value, rs.Fields("Unidades").Value, rs.Fields("TyC").Value, rs.Fields("cTalla").Value, rs.Fields("cColor").Value)

                    ' The combinable article is moved by the summed Unidades Venta, not by the
                    ' Unidades Stock used for the main article.
                    If Trim(rs.Fields("Código Artículo Combinable").Value) > "" Then

                        Actualiza_STOCK(Signo, rs.Fields("Código Almacen").Value, rs.Fields("Código Artículo Combinable").Value, rs.Fields("UnidadesVenta").Value, rs.Fields("TyC").Value, rs.Fields("cTalla").Value, rs.Fields("cColor").Value)

                    End If

                ElseIf rs.Fields("Escandallos").Value = 1 Then

                    ' rsEsc is reused for each article, so an earlier component list is closed
                    ' before reopening.
                    If rsEsc.State = ADODB.ObjectStateEnum.adStateOpen Then rsEsc.Close()

                    strSQL = " SELECT * FROM [Articulos (Escandallos)]"
                    strSQL = strSQL & " WHERE [Código Artículo]='" & SqlTexto(rs.Fields("Código Artículo").Value.ToString) & "'"

                    rsEsc.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

                    If rsEsc.RecordCount > 0 Then

                        rsEsc.MoveFirst()

                        ' Each component (Materia Prima) moves by the grouped units times its
                        ' units per article: 3 sold with 0.2 per unit moves 0.6.
                        Do While rsEsc.EOF = False

                            '---------------------------------------------------------------------------------------------------------
                            ' POR CADA ARTICULO ESCANDALLO
                            ' EN EL TH BUSCAMOS SI ES O~PERACION DE BARRA PARA GENERAR LOS ESCANDALLOS QUE NOS HAYAN SOLICITADO
                            '----------------------------------------------------------------------------------------------------------

                            Actualiza_STOCK(Signo, rs.Fields("Código Almacen").Value, rsEsc.Fields("Materia Prima").Value, CSng(rs.Fields("Unidades").Value * rsEsc.Fields("Unidades").Value), rs.Fields("TyC").Value, rs.Fields("cTalla").Value, rs.Fields("cColor").Value)

                            rsEsc.MoveNext()
                        Loop

                    End If

                End If

                rs.MoveNext()
            Loop

        End If

        ' Both recordsets are closed only if open, because rsEsc is never opened when no line has
        ' components.
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        rs = Nothing
        If rsEsc.State = ADODB.ObjectStateEnum.adStateOpen Then rsEsc.Close()
        rsEsc = Nothing

    End Sub


    ''' <summary>
    ''' Adds (Signo "+") or subtracts (any other value) units on a STOCK row for one warehouse and
    ''' article, creating the row if it is missing. When the textile flag is set, it also updates
    ''' one size/colour bucket.
    ''' </summary>
    Public Sub Actualiza_STOCK(ByVal Signo As String, ByVal sCodigoAlmacen As String, ByVal sCodigoArticulo As String, ByVal lUnidades As Single, ByVal bTyC As Object, ByVal iTalla As Integer, ByVal iColor As Integer)

        Dim i As Integer

        Dim rs As New ADODB.Recordset

        strSQL = " SELECT * FROM STOCK"
        strSQL = strSQL & " WHERE ([Código Almacen]='" & SqlTexto(sCodigoAlmacen) & "') AND ([Código Artículo]='" & SqlTexto(sCodigoArticulo) & "')"

        rs.Open(strSQL, cnn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The missing row is created with zero stock and all 150 size/colour buckets at zero. It
        ' is then saved so the adjustment below has a row to work on.
        If rs.RecordCount < 1 Then

            rs.AddNew()

            rs.Fields("Código Almacen").Value = sCodigoAlmacen
            rs.Fields("Código Artículo").Value = sCodigoArticulo
            rs.Fields("Existencias").Value = 0
            rs.Fields("TyC").Value = 0

            ' The buckets are named uTC1 to uTC150.
            For i = 1 To 150
                rs.Fields("uTC" & i).Value = 0
            Next

            rs.Update()

        End If

        ' The row's TyC flag follows the value passed in on every call, so the last movement
        ' decides it.
        If bTyC = 0 Then
            rs.Fields("TyC").Value = 0
        Else
            rs.Fields("TyC").Value = 1
        End If

        If Signo = "+" Then ' SUMA AL STOCK

            ' Existencias is changed on every call, whatever the value of TyC.
            rs.Fields("Existencias").Value = rs.Fields("Existencias").Value + lUnidades
            'si entramos por el modulo de textiles
            If bTyC = 1 Or bTyC = True Then
                'buscamos el numero de campo textil/color usando la formula
                'CAMPO = alto_color+talla
                i = (iColor - 1) * 15 + iTalla
                ' Each colour takes 15 consecutive buckets: colour 2 and size 3 give (2-1)*15+3 =
                ' 18, so uTC18 changes.
                rs.Fields("uTC" & i).Value = rs.Fields("uTC" & i).Value + lUnidades
            End If

        Else ' RESTA AL STOCK

            rs.Fields("Existencias").Value = rs.Fields("Existencias").Value - lUnidades
            'si entramos por el modulo de textiles
            If bTyC = 1 Or bTyC = True Then
                'buscamos el numero de campo textil/color usando la formula
                'CAMPO = alto_color+talla
                i = (iColor - 1) * 15 + iTalla
                ' The same bucket formula applies when subtracting.
                rs.Fields("uTC" & i).Value = rs.Fields("uTC" & i).Value - lUnidades
            End If
        End If

        ' A single Update saves the flag, the stock and the bucket together.
        rs.Update()

        rs.Close()
        rs = Nothing

    End Sub
    ''' <summary>
    ''' Queues a request row in the Raldavo table and then sends a notice with
    ''' classSockets.EnviarAvisoPosWin. The function returns the string "True" even when that fails.
    ''' </summary>
    Public Function AccionesParaPosWin(ByVal NumMando As Integer, ByVal NumAccion As Integer, ByVal NumDocumento As String, Optional ByVal Observaciones As String = "") As String
        '-----------------------------------------------------------------------------------------------
        ' AÑADIMOS UNA LINEA AL ARCHIVO RALDAVO
        ' LO UTILIZAMOS PARA COMUNICAR EL TPV CON EL SERVIDOR
        '
        ' NUMMANDO = 1   (  1 SERVIDOR ---- 2...255 MANDO
        'NUMACCION = 1   ( 1 CANAL de Cliente ---- 2 CONTADO ; NumDocumento   00000001-NUMCAJA 00 - NUMERO 00000001
        ' NUMDOCUMENTO (SE TRATA DE UN FILTRO INICIAL POR SI OTROS MANDOS REQUIEREN SU USO
        '------------------------------------------------------------------------------------------------
        Try

            ' Fecha, Hora Peticion and Hora Terminado are filled with text from the current
            ' culture's short date and long time formats. Terminado is set to 0.
            strSQL = " INSERT INTO [Raldavo] " &
            " ([Mando],[Accion],[Documento],[Fecha],[Hora Peticion],[Hora Terminado],[Observaciones],[Terminado]) VALUES (" &
                    NumMando & "," &
                    NumAccion & ",'" &
                    SqlTexto(NumDocumento) & "','" &
                    DateTime.Now.ToShortDateString & "','" &
                    DateTime.Now.ToLongTimeString & "','" &
                    DateTime.Now.ToLongTimeString & "','" &
                    SqlTexto(Observaciones) & "',0)"

            cnn.Execute(strSQL)

            Dim s As New classSockets
            ' The notice goes to the address and port held in lkPoswinIP and lkPoswinPort.
            s.EnviarAvisoPosWin(lkPoswinIP, lkPoswinPort)
            s = Nothing

        Catch ex As Exception
            ' Any exception from the insert or from the notice shows this message box and is then
            ' swallowed.
            MessageBox.Show("NO TIENE LA TABLA NECESARIA EN POSWIN PARA PODER COMUNICAR CON RALDAVO")
        End Try
        Return True

    End Function

End Class

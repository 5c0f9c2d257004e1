' Stand-in for ADO (ADODB over COM), which cannot be had here, and for the point-of-sale program's
' SQL Server behind it: the program's SQL goes to MariaDB through MySqlConnector. Only the members
' that the program calls are here. As the data-shaping provider of the program's connection string
' does, a recordset holds all its rows, so RecordCount is their number whatever the cursor.
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    ''' <summary>
    ''' The ADO types of the program's columns; adEmpty stands for any type that it never asks for.
    ''' </summary>
    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adCurrency = 6
        adBoolean = 11
        adUnsignedTinyInt = 17
        adNumeric = 131
        adDBTimeStamp = 135
        adVarWChar = 202
    End Enum

    ''' <summary>
    ''' One connection may be shared by several threads: each command takes it in turn.
    ''' </summary>
    Public Class Connection
        Private cn As MySqlConnection
        Private transaccion As MySqlTransaction

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        ''' <summary>
        ''' Takes Server, Database, Uid and Pwd from the ADO connection string.
        ''' </summary>
        Public Sub Open()
            Dim ado As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim destino As New MySqlConnectionStringBuilder With {
                .Server = ado("Server"), .Database = ado("Database"), .UserID = ado("Uid"), .Password = ado("Pwd")}
            cn = New MySqlConnection(destino.ConnectionString)
            cn.Open()
            ' MSSQL mode takes [bracketed] names and joins strings with ||.
            Execute("SET SESSION sql_mode='MSSQL'")
        End Sub

        Public Sub Close()
            cn.Close()
        End Sub

        ''' <summary>
        ''' ADO's Connection.Execute gives back a Recordset, but this one gives nothing, so only
        ''' statements whose rows are not needed go through it; each is passed through Traduce first
        ''' and runs inside any open transaction.
        ''' </summary>
        Public Sub Execute(ByVal CommandText As String)
            SyncLock Me
                Using cmd As MySqlCommand = Comando(Traduce(CommandText))
                    cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Sub

        ''' <summary>
        ''' From BeginTrans to CommitTrans or RollbackTrans, every command runs in one transaction.
        ''' </summary>
        Public Sub BeginTrans()
            ' ADO's BeginTrans gives the new transaction's nesting level, but this one gives
            ' nothing and holds only one transaction at a time.
            SyncLock Me
                transaccion = cn.BeginTransaction()
            End SyncLock
        End Sub

        Public Sub CommitTrans()
            SyncLock Me
                Dim t As MySqlTransaction = transaccion
                transaccion = Nothing
                t.Commit()
            End SyncLock
        End Sub

        Public Sub RollbackTrans()
            SyncLock Me
                Dim t As MySqlTransaction = transaccion
                transaccion = Nothing
                t.Rollback()
            End SyncLock
        End Sub

        Friend Function Comando(ByVal sql As String) As MySqlCommand
            Return New MySqlCommand(sql, cn, transaccion)
        End Function

        ''' <summary>
        ''' The SQL Server syntax of the program's SQL that MariaDB lacks: the dbo. schema, TOP n, and
        ''' + joining a string literal to a value.
        ''' </summary>
        Friend Shared Function Traduce(ByVal sql As String) As String
            sql = Regex.Replace(sql, "\bdbo\.", "", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "('(?:[^']|'')*')\s*\+", "$1 ||")
            Dim top As Match = Regex.Match(sql, "^\s*SELECT\s+TOP\s+(\d+)\s", RegexOptions.IgnoreCase)
            If top.Success Then sql = "SELECT " & sql.Substring(top.Length).TrimEnd(" "c, ";"c) & " LIMIT " & top.Groups(1).Value
            Return sql
        End Function
    End Class

    Public Class Recordset
        Private cnn As Connection
        Private tabla As String = ""
        Friend nombres As New List(Of String)
        Friend tipos As New List(Of Type)
        Friend tiposADO As New List(Of DataTypeEnum)
        Friend autonumericos As New List(Of Boolean)
        Private claves As New List(Of Integer)
        Private filas As New List(Of Object())
        ' Rows added or changed since the last Update, each with its values before the change
        ' (Nothing for an added row).
        Private pendientes As New Dictionary(Of Object(), Object())
        Private posicion As Integer

        Public ReadOnly Property State As ObjectStateEnum = ObjectStateEnum.adStateClosed
        Public ReadOnly Property Fields As New Fields(Me)

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        ''' <summary>
        ''' CursorType and LockType are ignored. ADO with its default read-only lock refuses AddNew
        ''' and Update, but here any recordset can be changed and written back.
        ''' </summary>
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection,
                        Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly,
                        Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly)
            cnn = ActiveConnection
            SyncLock cnn
                Using cmd As MySqlCommand = cnn.Comando(Connection.Traduce(Source)), lector As MySqlDataReader = cmd.ExecuteReader()
                    For Each col As DataRow In lector.GetSchemaTable().Rows
                        nombres.Add(col("ColumnName"))
                        tipos.Add(col("DataType"))
                        autonumericos.Add(col("IsAutoIncrement") IsNot DBNull.Value AndAlso col("IsAutoIncrement"))
                        tiposADO.Add(TipoADO(col("DataType"), col("NumericScale")))
                        If col("IsKey") IsNot DBNull.Value AndAlso col("IsKey") Then claves.Add(nombres.Count - 1)
                        If tabla = "" AndAlso col("BaseTableName") IsNot DBNull.Value Then tabla = col("BaseTableName")
                    Next
                    Do While lector.Read()
                        Dim valores(lector.FieldCount - 1) As Object
                        lector.GetValues(valores)
                        filas.Add(valores)
                    Loop
                End Using
            End SyncLock
            posicion = 0
            _State = ObjectStateEnum.adStateOpen
        End Sub

        Private Shared Function TipoADO(ByVal tipo As Type, ByVal escala As Object) As DataTypeEnum
            Select Case Type.GetTypeCode(tipo)
                Case TypeCode.String : Return DataTypeEnum.adVarWChar
                Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
                Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                Case TypeCode.Single : Return DataTypeEnum.adSingle
                Case TypeCode.DateTime : Return DataTypeEnum.adDBTimeStamp
                Case TypeCode.Decimal
                    ' SQL Server's money has four decimals.
                    If escala IsNot DBNull.Value AndAlso escala = 4 Then Return DataTypeEnum.adCurrency
                    Return DataTypeEnum.adNumeric
            End Select
            Return DataTypeEnum.adEmpty
        End Function

        Public ReadOnly Property EOF As Boolean
            Get
                Return posicion >= filas.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return filas.Count
            End Get
        End Property

        Public Sub MoveFirst()
            posicion = 0
        End Sub

        ''' <summary>
        ''' ADO's MoveNext raises an error when EOF is already True, but here the position just
        ''' grows past the end and EOF stays True.
        ''' </summary>
        Public Sub MoveNext()
            posicion += 1
        End Sub

        Public Sub MoveLast()
            posicion = filas.Count - 1
        End Sub

        Public Sub AddNew()
            Dim fila(nombres.Count - 1) As Object
            For i As Integer = 0 To fila.Length - 1
                fila(i) = DBNull.Value
            Next
            filas.Add(fila)
            pendientes(fila) = Nothing
            posicion = filas.Count - 1
        End Sub

        Friend Function Valor(ByVal i As Integer) As Object
            Return filas(posicion)(i)
        End Function

        Friend Sub CambiaValor(ByVal i As Integer, ByVal nuevo As Object)
            Dim fila As Object() = filas(posicion)
            If Not pendientes.ContainsKey(fila) Then pendientes(fila) = fila.Clone()
            If nuevo Is Nothing OrElse nuevo Is DBNull.Value Then
                fila(i) = DBNull.Value
            Else
                fila(i) = Convert.ChangeType(nuevo, tipos(i), CultureInfo.CurrentCulture)
            End If
        End Sub

        ''' <summary>
        ''' Writes the added and changed rows back to the SELECT's table, by its key. An added row
        ''' sends only the values that were set, so the table's defaults fill the rest.
        ''' </summary>
        Public Sub Update()
            SyncLock cnn
                For Each pendiente As KeyValuePair(Of Object(), Object()) In pendientes
                    Dim fila As Object() = pendiente.Key
                    Using cmd As MySqlCommand = cnn.Comando("")
                        Dim columnas As New List(Of String)
                        For i As Integer = 0 To nombres.Count - 1
                            If Not autonumericos(i) AndAlso (pendiente.Value IsNot Nothing OrElse fila(i) IsNot DBNull.Value) Then
                                columnas.Add(Nombre(i) & "=@v" & i)
                                cmd.Parameters.AddWithValue("@v" & i, fila(i))
                            End If
                        Next
                        If pendiente.Value Is Nothing Then
                            cmd.CommandText = "INSERT INTO " & Nombre(tabla) & " SET " & String.Join(", ", columnas)
                        Else
                            Dim condiciones As New List(Of String)
                            For Each k As Integer In claves
                                condiciones.Add(Nombre(k) & "=@k" & k)
                                cmd.Parameters.AddWithValue("@k" & k, pendiente.Value(k))
                            Next
                            cmd.CommandText = "UPDATE " & Nombre(tabla) & " SET " & String.Join(", ", columnas) & " WHERE " & String.Join(" AND ", condiciones)
                        End If
                        cmd.ExecuteNonQuery()
                        Dim auto As Integer = autonumericos.IndexOf(True)
                        If pendiente.Value Is Nothing AndAlso auto >= 0 Then fila(auto) = Convert.ChangeType(cmd.LastInsertedId, tipos(auto))
                    End Using
                Next
                pendientes.Clear()
            End SyncLock
        End Sub

        Private Function Nombre(ByVal i As Integer) As String
            Return Nombre(nombres(i))
        End Function

        Private Shared Function Nombre(ByVal s As String) As String
            Return "`" & s.Replace("`", "``") & "`"
        End Function

        ''' <summary>
        ''' ADO's Close raises an error while an edit awaits Update or CancelUpdate, but here added
        ''' and changed rows are dropped without a word.
        ''' </summary>
        Public Sub Close()
            filas.Clear()
            pendientes.Clear()
            _State = ObjectStateEnum.adStateClosed
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly rs As Recordset

        Friend Sub New(ByVal recordset As Recordset)
            rs = recordset
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return rs.nombres.Count
            End Get
        End Property

        ''' <summary>
        ''' By ordinal, or by name without regard to case.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    Dim sNombre As String = Index
                    i = rs.nombres.FindIndex(Function(n) String.Equals(n, sNombre, StringComparison.OrdinalIgnoreCase))
                Else
                    i = Convert.ToInt32(Index)
                End If
                If i < 0 OrElse i >= Count Then
                    Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & Index.ToString)
                End If
                Return New Field(rs, i)
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly i As Integer

        Friend Sub New(ByVal recordset As Recordset, ByVal ordinal As Integer)
            rs = recordset
            i = ordinal
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return rs.nombres(i)
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return rs.tiposADO(i)
            End Get
        End Property

        ''' <summary>
        ''' -1 for the key that the server numbers itself; else the length of the value as text.
        ''' </summary>
        Public ReadOnly Property ActualSize As Integer
            Get
                If rs.autonumericos(i) Then Return -1
                Return Convert.ToString(Value).Length
            End Get
        End Property

        Public Property Value As Object
            Get
                Return rs.Valor(i)
            End Get
            Set(ByVal nuevo As Object)
                rs.CambiaValor(i, nuevo)
            End Set
        End Property
    End Class

End Namespace

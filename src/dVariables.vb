''' <summary>
''' Holds program-wide state as public module members. This is a shared ADODB connection, two SQL
''' text strings, a ten-entry string array and structure instances. There is one structure instance
''' per table-like entry, one for the cash register settings and one for general settings. Every
''' member is public and module-level, so all code in the project reads and writes the same single
''' copy.
''' </summary>
Module dVariables

    ''' <summary>
    ''' Both strings start as empty strings rather than Nothing, so they can be concatenated or
    ''' compared before any value is assigned.
    ''' </summary>
    Public strSQL As String = ""
    Public sUltID As String = ""
    ''' <summary>
    ''' Declared with upper bound 9, so the array has ten elements, indexed 0 to 9.
    ''' </summary>
    Public TarifaSalon(9) As String

    ''' <summary>
    ''' Each instance pairs a Long record count with three strings. Each MiX field below holds its
    ''' own independent copy.
    ''' </summary>
    Structure MisTablas
        Dim Tot_Registros As Long
        Dim Drop As String
        Dim Create As String
        Dim Insert As String
    End Structure
    Structure ParametrosCaja
        Dim numeroCaja As String
        Dim Arqueo_Actual As String
        Dim Turno_Actual As Integer
        Dim Codigo_Almacen As String
        Dim NumDecimalesVenta As Integer
        Dim ImpresionPorDefecto As Boolean    'TRUE=Imprimir por Defecto    FALSE=No imprimir por Defecto
        Dim FormaPagoDefecto As String
        Dim GrupoPagoDefecto As Integer
        Dim DescripcionPagoDefecto As String
        Dim NO_Rebajar_Stock As Boolean
        Dim ORIG_FormaPagoDefecto As String
        Dim ORIG_GrupoPagoDefecto As Integer
        Dim ORIG_DescripcionPagoDefecto As String
        Dim ComensalesObligatorios As Boolean
        Dim Impresion_CocinaBarraExcluida As Boolean
        Dim Agrupar_Articulos As Boolean
        Dim MODO_Aprendizaje As Boolean
        Dim MODO_Aprendizaje_NumeroCaja As String
        Dim NumeroFactura As String
    End Structure
    Structure ParametrosGenerales
        Dim Moneda_NumDecimalesVenta As Byte
        Dim Moneda_NumDecimalesCompra As Byte
        Dim Programa_Numero_Serie As String
        Dim Moneda_Venta_FormatoConSimbolo As String
        Dim Moneda_SeparadorDecimal As String
        Dim Titular_de_la_Licencia As String
        Dim Nombre_Comercial As String
        Dim NIF As String
        Dim Direccion As String
        Dim CodigoPostal As String
        Dim Poblacion As String
        Dim Provincia As String
        Dim Logo_Path As String
        Dim Empresa_con_recargo As Boolean
    End Structure
    ''' <summary>
    ''' Declared without New, so the connection is Nothing until something assigns and opens it.
    ''' </summary>
    Public cnn As ADODB.Connection
    Public MiFamilia As MisTablas
    Public MiArticulo As MisTablas
    Public MiArticuloProp As MisTablas
    Public MiArticuloPVP As MisTablas
    Public MiArticuloMDconcep As MisTablas 'MultiDescripciones Conceptos
    Public MiArticuloMD As MisTablas
    Public MiArticuloFF As MisTablas 'formato Fecha
    Public MiEmpleado As MisTablas
    Public MiCombinable As MisTablas
    Public MiOrdenPlato As MisTablas
    Public MiConcepto As MisTablas
    Public MiTarifa As MisTablas
    Public MiImpuesto As MisTablas
    Public MiFormaPago As MisTablas
    Public MiPlatoAutomatico As MisTablas
    Public MiTicketLinea As MisTablas

    ''' <summary>
    ''' These are structures, which are value types. Copying pTPV or pg into a local variable and
    ''' changing that copy leaves these shared values unchanged.
    ''' </summary>
    Public pTPV As ParametrosCaja
    Public pg As ParametrosGenerales

End Module

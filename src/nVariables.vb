''' <summary>
''' Holds state shared across the whole program: file and folder paths, PosWin connection details,
''' the demo countdown values, the single classDEBUG instance that the classes log through, and
''' settings for each device in parMando.
''' </summary>
Module nVariables
    Public lkNombreFicheroINI As String = "ServerComandas.ini"
    Public lkPathPrograma As String = "C:\PosWin\raldavo\comandas"
    Public lkPathImagenes As String = ""
    Public lkChannelPort As Byte = 0
    Public lkVersion As String = ""

    Public lkSpeed As String = "0"
    Public lkMesasLista As String = ""
    Public lkMesasListaCheckAuto As Boolean = True              'Estado Activo del CheckBox
    Public lkMesasListaAuto As String = ""                      'Lista de todas las mesas del programa
    Public lkMesasListaDiferentePorMando As Boolean = False
    Public lkPoswinIP As String = ""
    Public lkPoswinPort As Integer = 3334                       'Por defecto el Puerto PosWin es el 3334


    Public lkPosWinIPAuto As String = ""
    ''' <summary>
    ''' Starts as True and is set by classSockets.EnviarAvisoPosWin after each notice attempt.
    ''' </summary>
    Public lkSocketConectado As Boolean = True

    ''' <summary>
    ''' Reset to 300 by classDemo.Espera, then counted down once a second by its timer.
    ''' </summary>
    Public lkDemoPausa As Integer = 300
    Public lkEsperaDemo As Boolean = False
    Public lkEsDemo As Boolean = True

    ''' <summary>
    ''' Shared logger. Each caller overwrites its NumeroDeMando, Capa and ClaseForm before logging.
    ''' </summary>
    Public cDebug As New classDEBUG

    '--- Variables de PosWin (Heredadas)

    Public pwFICHEROINI As String = "POSWIN.INI"
    Public pwPROGRAMA_PATH As String = ""
    Public pwEjercicioDefecto As String
    Public pwBD_SQL_SERVER As String
    Public pwBD_MAESTRO As String

    Public pwNUMERO_CAJA As String

    ''' <summary>
    ''' The values are not in declaration order: LecturaParametros is 10, while the rest run from 1
    ''' to 9. Code must therefore use the names, not the position.
    ''' </summary>
    Public Enum mMandoPeticion
        Status = 1
        LecturaParametros = 10
        ActualizacionFicheros = 2
        MesasAbiertas = 3
        LeeMesa = 4
        GrabaMesa = 5
        EstadoMesa = 6
        CobraMesa = 7
        Impresion = 8
        NumTicket = 9
    End Enum

    Public Structure MisMandos
        Dim FamiliaVerPorLista As Boolean
        Dim FamiliaMantenerEnPantalla As Boolean
        Dim PLUVerPorLista As Boolean
        Dim PLUMantenerEnPantalla As Boolean
        Dim AgruparArticulos As Boolean
        Dim MesasLista As String
        Dim numCaja As String
        Dim numArqueo As String
        Dim numTurno As Integer
        Dim CodAlmacen As String
        Dim ClasificacionPorUbicacion As Boolean
        Dim Anulacion_Lineas As Boolean
        Dim Invitacion_Total As Boolean
        Dim Cambio_Importes As Boolean
        Dim ComensalesObligatorios As Boolean
    End Structure
    ''' <summary>
    ''' An upper bound of 9 gives ten entries, indices 0 to 9.
    ''' </summary>
    Public parMando(9) As MisMandos

End Module

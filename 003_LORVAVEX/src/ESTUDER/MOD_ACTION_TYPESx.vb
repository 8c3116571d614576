' Defines the fixed string codes that name each kind of action, as public constants so every
' comparison uses the same spelling.
Namespace ESTUDER
Module MOD_ACTION_TYPESx

    Public Const WORD As String = "WORD"
    Public Const EXCEL As String = "EXCEL"
    Public Const EXE As String = "EXE"
    Public Const BOOK As String = "BOOK"
    ''' <summary>
    ''' The stored code does not always match the constant name: OLD_REPORT holds "ERPT" while
    ''' REPORT holds "REPORTE", so persisted values must be matched against the value.
    ''' </summary>
    Public Const OLD_REPORT As String = "ERPT"
    Public Const REPORT As String = "REPORTE"
    Public Const VIEW As String = "VISTA"
    Public Const PANEL As String = "TABLERO"
    Public Const WEB As String = "WEB"
    Public Const FILE As String = "ARCHIVO"
    Public Const IMPORT As String = "IMPORTAR"
    Public Const TABLE As String = "TABLA"
    Public Const TASK_LIST As String = "LISTA"
    ''' <summary>
    ''' REFRESH_WS and WS_MOD use reversed word order in their values ("REF_WS" and "MOD_WS"), so
    ''' they are easy to swap by mistake.
    ''' </summary>
    Public Const REFRESH_WS As String = "REF_WS"
    Public Const GEN_EXCEL As String = "TAB_EX"
    Public Const CALCS As String = "CALCS"
    Public Const WS_MOD As String = "MOD_WS"
    Public Const DELREC As String = "DELREC"
    Public Const ACT_BV As String = "ACT_BV" ' Batch Validation Actions [ Required by Resource Validation ]
    Public Const SUBSET As String = "SUBSET"

End Module
End Namespace

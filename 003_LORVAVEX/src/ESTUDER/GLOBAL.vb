' Holds module-wide settings: a check flag, the system key "eBOOK" and two license strings that
' start empty.
Namespace ESTUDER
Module [GLOBAL]
    Public gCHECA As Boolean = False
    Public gSISTEMA As String = "eBOOK"
    Public gIsLicenseLibrary As String = ""
    Public gLicenseSerial As String = ""
End Module
End Namespace

''' <summary>
''' Shared settings held as module-level values: two candidate system directories and a menu file
''' name, scale, elevation and timing numbers, bracketed section tags, entity type names, a field
''' delimiter and a length tolerance.
''' </summary>
Module MConfiguracion

    ''' <summary>
    ''' Unlike the constants below, this is a plain array field, so any code can change its entries
    ''' at run time.
    ''' </summary>
    Public DIRECTORIOS_POSIBLES_MENU As String() = {"c:\windows\system32\", "c:\windows\syswow64\"}
    Public Const NOMBRE_MENU As String = "evravel.cuix"

    Public Const CONST_ESCALAX As Double = 1000
    Public Const CONST_ESCALAY As Double = 250
    Public Const CONST_COTAINICIAL As Double = 0
    Public Const CONST_TIME_PARPADEO As Double = 400
    Public Const FILE_AIPP As String = "[AIPP]"
    Public Const FILE_PERFIL As String = "[PERFIL]"
    Public Const FILE_CAPAS As String = "[CAPAS]"
    Public Const FILE_USUARIO As String = "[USUARIO]"
    Public Const FILE_PLANTA As String = "[PLANTA_V2]"
    Public Const FILE_BLOQUES As String = "[BLOQUES]"
    Public Const FILE_FIN_BLOQUES As String = "[FIN BLOQUES]"
    Public Const FILE_APOYOS As String = "[APOYOS]"

    ''' <summary>
    ''' These match AutoCAD entity type names, where a block reference is called INSERT, so
    ''' FILE_BLOCK holds that word rather than BLOCK.
    ''' </summary>
    Public Const FILE_POLYLINE As String = "POLYLINE"
    Public Const FILE_LWPOLYLINE As String = "LWPOLYLINE"
    Public Const FILE_LINE As String = "LINE"
    Public Const FILE_ARC As String = "ARC"
    Public Const FILE_CIRCLE As String = "CIRCLE"
    Public Const FILE_TEXT As String = "TEXT"
    Public Const FILE_MTEXT As String = "MTEXT"
    Public Const FILE_BLOCK As String = "INSERT"

    Public Const CONST_DELIMITADOR As Char = "|"c
    Public Const CONST_MARGEN_ERROR_LONGITUD As Double = 0.1

End Module

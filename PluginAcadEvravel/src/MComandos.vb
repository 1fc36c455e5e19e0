''' <summary>
''' Holds eight string constants, CONST_CMD_1 to CONST_CMD_8, whose values are short identifiers
''' without spaces; the last two form a load and unload pair.
''' </summary>
Friend Module MComandos

    Public Const CONST_CMD_1 As String = "cargar_perfil"
    Public Const CONST_CMD_2 As String = "cargar_planta"
    Public Const CONST_CMD_3 As String = "exportar_fich"
    Public Const CONST_CMD_4 As String = "des_planos"
    Public Const CONST_CMD_5 As String = "sel_origen"
    Public Const CONST_CMD_6 As String = "sel_apoyos"

    Public Const CONST_CMD_7 As String = "loadEvravel"
    Public Const CONST_CMD_8 As String = "unloadEvravel"

End Module

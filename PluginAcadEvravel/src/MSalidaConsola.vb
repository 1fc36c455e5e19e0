''' <summary>
''' Holds twenty-two Spanish message strings, CONST_MSG_1 to CONST_MSG_22, several of them composite
''' format templates. In messages 2, 3 and 20 the {0} comes before the text, so whatever is passed
''' to it appears ahead of the prompt. Messages 9, 11 and 14 insert one value, such as a location or
''' layer name. Message 21 takes three: String.Format(CONST_MSG_21, 1, 2, 3) gives "Punto de origen
''' seleccionado: (1 , 2 , 3)". Message 8 uses the description|pattern filter form, pairing a label
''' with *.aipp. Message 6 starts with a space, so a count placed before it stays separated.
''' </summary>
Friend Module MSalidaConsola

    Public Const CONST_MSG_1 As String = "Active un documento."
    Public Const CONST_MSG_2 As String = "{0}Seleccione una polilínea"
    Public Const CONST_MSG_3 As String = "{0}La entidad seleccionada no es una polilínea."
    Public Const CONST_MSG_4 As String = "No se ha seleccionado ninguna polilínea. ¿ Deseas intentarlo de nuevo ?"
    Public Const CONST_MSG_5 As String = "Polilínea seleccionada!"
    Public Const CONST_MSG_6 As String = " objetos seleccionados!"
    Public Const CONST_MSG_7 As String = "No se han seleccionado objetos. ¿ Deseas intentarlo de nuevo ?"
    Public Const CONST_MSG_8 As String = "Archivo exportación planos postewin(*.aipp)|*.aipp"
    Public Const CONST_MSG_9 As String = "NO puede crearse el fichero de exportación de planos en la ubicación {0}."
    Public Const CONST_MSG_10 As String = "La longitud de ambos trazados no coinciden."
    Public Const CONST_MSG_11 As String = "No todas las entidades de la capa '{0}' son polilíneas."
    Public Const CONST_MSG_12 As String = "No se ha seleccionado ninguna planta."
    Public Const CONST_MSG_13 As String = "No se ha seleccionado ningún perfil."
    Public Const CONST_MSG_14 As String = "Exportando AIPP en {0} "
    Public Const CONST_MSG_15 As String = "Al cerrar el documento, no se habrá seleccionado ningún perfil."
    Public Const CONST_MSG_16 As String = "Al cerrar el documento, no se habrá seleccionado ninguna planta."
    Public Const CONST_MSG_17 As String = "Al cerrar el documento, no se habrá seleccionado ningún perfil y planta"
    Public Const CONST_MSG_18 As String = "Se ha producido un error a la hora de exportar el perfil, seleccione una polilínea de nuevo."
    Public Const CONST_MSG_19 As String = "Se ha producido un error a la hora de exportar la planta, selecciónela de nuevo."
    Public Const CONST_MSG_20 As String = "{0}Precise el punto origen: "
    Public Const CONST_MSG_21 As String = "Punto de origen seleccionado: ({0} , {1} , {2})"
    Public Const CONST_MSG_22 As String = "No se ha seleccionado ningún punto origen."

End Module

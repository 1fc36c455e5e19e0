Imports System.IO

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' AutoCAD creates an instance of a command class per document for instance command methods. These
''' fields keep selections between commands run in the same document.
''' </summary>
Public Class Plugin_Acad_Evravel

#Region "Propiedades de la Clase"
    ''' <summary>
    ''' Declared without a type, so every member access on it is late-bound.
    ''' </summary>
    Dim PolilineaPerfil = Nothing 'Objeto de tipo entidad donde se recogerá el trazado del perfil
    Dim idPolilineaPerfil As ObjectId 'Identificador de la polilínea del perfil, para abrirla de nuevo en cada transacción
    Dim AcadBDPerfil As Database = Nothing 'Objeto Base de datos que hace referencia a la base de datos de AutoCad que contiene el perfil
    Dim AcadEditPerfil As Editor = Nothing 'Objeto Editor que hace referencia al Editor de la línea de comandos de AutoCAD
    Dim AcadDocPerfil As Document = Nothing 'Objeto Document que hace referencia al documento cuya base de datos y editor se quieren usar
    Dim AcadSelectionSet As SelectionSet = Nothing 'Variable que almacenará el conjunto de elementos del trazado en planta
    Dim AcadBDPlanta As Database = Nothing 'Objeto Base de datos que hace referencia a la base de datos de AutoCad que contiene la planta
    Dim AcadDocPlanta As Document = Nothing 'Objeto Document que hace referencia al documento cuya base de datos y editor se quieren usar

    Dim cargandoPlanta As Boolean = False 'Para comprobar si estamos cargando la planta

    Dim visibilidadActualPolilinea As Boolean = True 'Indica el estado actual de visibilidad de la polilínea del perfil
    Dim finParpadeo As Boolean = False 'Se activa cuando se ha eliminado la instancia de la polilínea
    Dim fozarFinParpadeo As Boolean = False 'Se activa cuando el usuario cierra el perfil
    Dim polilineaBorrada As Boolean = False 'Se activa cuando el usuario borra la polilínea para llamar a la función sin que se lance ninguna excepción

    Dim guardandoDocumento As Boolean = False 'Se activa cuando el usuario guarda el documento
    ''' <summary>
    ''' Holds (0,0,0) until a point is picked. It is only used when puntoOrigenSeleccionado is True.
    ''' </summary>
    Dim puntoOrigen As New Point3d 'Nos guarda el punto origen que selecciona el usuario
    Dim puntoOrigenSeleccionado As Boolean = False 'Me dice si el usuario ha seleccionado puntoOrigen
    Public apoyos As New List(Of cApoyo) 'Estructura con todos los apoyos que se van a meter

#End Region 'Propiedades de la Clase

#Region "SUBRUTINAS/FUNCIONES PRIVADAS"
    ''' <summary>
    ''' Shows or hides the profile polyline in its own document, locking it first because the change
    ''' may come from outside a command.
    ''' </summary>
    Private Sub VisibilidadPolilinea(ByVal visible As Boolean)
        Dim pl As Entity = Nothing
        Try
            'Bloqueo del documento para hacer cambios de visibilidad
            Using AcadDocPerfil.LockDocument()
                'Objeto Transacción para realizar cambios en la BD
                Using t As Transaction = AcadBDPerfil.TransactionManager.StartTransaction()
                    Try
                        pl = t.GetObject(idPolilineaPerfil, OpenMode.ForWrite)

                        'Visibilidad
                        pl.Visible = visible
                        ' The flag changes only once Visible has been set. SupervisarInicioComando
                        ' waits on this flag before a close or save continues.
                        visibilidadActualPolilinea = visible
                        'Confirmamos cambios y actualizamos pantalla
                        t.Commit()
                        Application.UpdateScreen()

                    Catch ex As System.Exception
                        'Si no se ha obtenido la polilínea es que se ha borrado
                        If IsNothing(pl) Then polilineaBorrada = True
                        t.Dispose()
                    End Try
                End Using
            End Using
        Catch ex As System.Exception
            'Entrará aquí cuando se ha destruido la instancia con una transacción abierta
            If fozarFinParpadeo Then
                AsignaNothingPerfil()
                finParpadeo = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when the plan polylines on trazado_Planta match the profile length, -1 when the
    ''' lengths differ, and -2 when that layer holds something other than a polyline.
    ''' </summary>
    Private Function LongitudCoincide(ByRef trazado_Planta As String) As Integer
        Dim longitudPerfil As Double = 0
        Dim longitudPlanta As Double = 0
        Dim coincide As Boolean = True

        'Abrimos la transacción para leer en BBDD
        Using acadTran = AcadBDPlanta.TransactionManager.StartTransaction()
            Dim obj 'As Object
            ' The profile length is the horizontal span between its end points, not the polyline's
            ' length along its vertices.
            Using acadTranPerfil = AcadBDPerfil.TransactionManager.StartTransaction()
                PolilineaPerfil = acadTranPerfil.GetObject(idPolilineaPerfil, OpenMode.ForRead)
                longitudPerfil = Math.Abs(PolilineaPerfil.EndPoint.X - PolilineaPerfil.StartPoint.X)
            End Using
            For Each pos As ObjectId In AcadSelectionSet.GetObjectIds()
                obj = acadTran.GetObject(pos, OpenMode.ForRead)
                ' Only entities on the chosen layer count. Entities on other layers are ignored
                ' whatever their type.
                If obj.layer = trazado_Planta Then
                    If obj.GetRXClass().DxfName = "POLYLINE" Or obj.GetRXClass().DxfName = "LWPOLYLINE" Then
                        longitudPlanta += obj.Length
                    Else : coincide = False
                        Exit For
                    End If
                End If
            Next
        End Using

        'Comprobación de las longitudes => con un margen de error de 10 cm
        If coincide = False Then Return -2
        ' Example: a profile from X=0 to X=1250.05 against plan polylines totalling 1250.00
        ' differs by 0.05 and returns 0. A total of 1249.80 differs by 0.25 and returns -1.
        If longitudPerfil > longitudPlanta + CONST_MARGEN_ERROR_LONGITUD Or longitudPerfil < longitudPlanta - CONST_MARGEN_ERROR_LONGITUD Then
            Return -1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Obtiene cada una de las capas de un bloque directamente (FASE 1 ó 2 del procedimiento)
    ''' Este proceso es recursivo
    ''' </summary>
    ''' <param name="acadTran">Transacción activa de AutoCAD que almacena el bloque</param>
    ''' <param name="combobox">Combobox a rellenar con las capas del bloque</param>
    ''' <param name="contenidoCapasBloque">Contenido que se acumula tras cada iteración de forma recurrente y que se aporta a la llamada inicial</param>
    ''' <param name="bloque">Bloque inicial o actual</param>
    Private Sub ObtenerCapasDelBloqueYGuardarEnEstructuras(ByRef acadTran As Transaction, ByRef combobox As ComboBox, ByRef contenidoCapasBloque As String, _
                                                           ByRef bloque As BlockReference)
        Dim masterObject = Nothing 'FASE 0 => Master Object (Almacenará el recurso a estudiar como entidad)
        Dim masterLayerObject As LayerTableRecord = Nothing 'Objeto complejo que enmascara a master object y profundiza en él
        Dim masterLinetype As LinetypeTableRecord = Nothing 'Objeto complejo que enmascara a master object y profundiza en él

        'Abrimos el BTR sólo en modo lectura e iteramos sobre los elementos que contiene.
        Dim acadSymbolTable As BlockTableRecord = acadTran.GetObject(bloque.BlockTableRecord, OpenMode.ForRead)
        For Each idSpace As ObjectId In acadSymbolTable
            masterObject = acadTran.GetObject(idSpace, OpenMode.ForRead)
            If Not combobox.Items.Contains(masterObject.layer) Then
                combobox.Items.Add(masterObject.layer)
                masterLayerObject = acadTran.GetObject(masterObject.LayerId, OpenMode.ForRead)
                masterLinetype = acadTran.GetObject(masterLayerObject.LinetypeObjectId, OpenMode.ForRead)
                ' Same line layout as in DatosConfiguracionUsuario: layer|color index|linetype
                ' name|lineweight. The combobox is shared across the recursion, so a layer appears
                ' once for the whole block tree.
                contenidoCapasBloque += masterObject.layer & "|" & masterLayerObject.Color.ColorIndex & "|" & masterLinetype.Name & "|" & masterLayerObject.LineWeight & vbCrLf
            End If
            'Si el objeto resulta ser un bloque, invocamos a la función recursivamente
            If TypeOf masterObject Is BlockReference Then Me.ObtenerCapasDelBloqueYGuardarEnEstructuras(acadTran, combobox, contenidoCapasBloque, masterObject)
        Next
    End Sub

    ''' <summary>
    ''' Almacena en memoria el contenido de las capas de CAD (así nos aseguramos trabajar con las capas vigentes en cada momento)
    ''' </summary>
    Private Function DatosConfiguracionUsuario(ByRef escalaX As Double, ByRef escalaY As Double, ByRef cotaInicial As Double, ByRef contenidoCapas As String, _
                                               ByRef capaseleccionada As String) As Boolean
        Dim masterLayer As String = "" 'Nombre de las capas del dibujo sin repetir
        Dim objConf As New DatosConfiguracion

        'TOMA DE DATOS A PARTIR DEL DIBUJO
        'Estáticos
        objConf.TBEscalaX.Text = CONST_ESCALAX
        objConf.TBEscalaY.Text = escalaY
        objConf.TBCotaInicial.Text = cotaInicial
        objConf.setApoyos(apoyos)

        'Dinámico
        Using trans As Transaction = AcadBDPlanta.TransactionManager.StartTransaction()
            '1) Rellenamos la configuración con los datos del usuario del DWG activo
            objConf.ListadoCapas.Items.Clear()
            Dim masterObject = Nothing 'FASE 0 => Master Object (Almacenará el recurso a estudiar como entidad)
            Dim masterLayerObject As LayerTableRecord = Nothing 'Objeto complejo que enmascara a master object y profundiza en él
            Dim masterLinetype As LinetypeTableRecord = Nothing 'Objeto complejo que enmascara a master object y profundiza en él
            For Each pos As ObjectId In AcadSelectionSet.GetObjectIds()
                masterObject = trans.GetObject(pos, OpenMode.ForRead)
                If Not objConf.ListadoCapas.Items.Contains(masterObject.layer) Then
                    objConf.ListadoCapas.Items.Add(masterObject.layer)
                    masterLayerObject = trans.GetObject(masterObject.LayerId, OpenMode.ForRead) 'FASE 1 => MasterLayerObject (objeto layer complejo que almacena datos a inspeccionar)
                    masterLinetype = trans.GetObject(masterLayerObject.LinetypeObjectId, OpenMode.ForRead) 'El nombre del LineType se obtiene del objeto Linetype de la capa
                    masterLayer += masterObject.layer & "|" & masterLayerObject.Color.ColorIndex & "|" & masterLinetype.Name & "|" & masterLayerObject.LineWeight & vbCrLf
                End If
                'Si el objeto resulta ser un bloque, invocamos a la función recursivamente
                If TypeOf masterObject Is BlockReference Then Me.ObtenerCapasDelBloqueYGuardarEnEstructuras(trans, objConf.ListadoCapas, masterLayer, masterObject)
            Next
        End Using

        'Preseleccionamos una capa (la primera del listado)
        objConf.ListadoCapas.SelectedIndex = 0
        'Mostramos Msg y procedemos
        If Application.ShowModalDialog(objConf) = DialogResult.OK Then
            'Obtenemos los datos del usuario
            escalaX = CDbl(objConf.TBEscalaX.Text)
            ' CDbl uses the current culture and throws on non-numeric text. At this point
            ' ExportarAIPP's handler clears the profile selection, because existeArchivo is still
            ' False.
            escalaY = CDbl(objConf.TBEscalaY.Text)
            cotaInicial = CDbl(objConf.TBCotaInicial.Text)
            'Actualizamos el contenido de capas del Documento de salida
            contenidoCapas &= objConf.ListadoCapas.Items.Count & vbCrLf & masterLayer 'Introducimos inicialmente el número de elementos totales
            capaseleccionada = objConf.ListadoCapas.Text
            Return True
        Else
            contenidoCapas &= "0" & vbCrLf 'Introducimos inicialmente el número de elementos totales (0 capas)
            capaseleccionada = "" 'No hay capa seleccionada
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes a "[DXFNAME] " header and, for supported types, the fields shown per case. Members
    ''' are late-bound on entidad, so a missing property fails only at run time. Numbers are
    ''' concatenated with the current culture's decimal separator.
    ''' </summary>
    Private Function PasarEntidadAString(ByRef entidad As Object, ByRef acadTran As Transaction) As String
        Dim strEntidad As String 'Donde se guardará el contenido completo a devolver
        'Propiedades generales de la entidad
        strEntidad = "[" & entidad.GetRXClass().DxfName & "] " & vbCrLf
        Dim strCapa As String = entidad.layer

        'Tipos
        Select Case entidad.GetRXClass().DxfName

            Case "INSERT"
                ' Rotation is in radians, as AutoCAD stores it.
                strEntidad &= entidad.Name & "|" & entidad.Layer & "|" & entidad.Position.X & "|" & entidad.Position.Y & "|" & entidad.Position.Z & _
                    "|" & entidad.ScaleFactors.X & "|" & entidad.ScaleFactors.Y & "|" & entidad.ScaleFactors.Z & "|" & entidad.Rotation & "|" & entidad.Linetype & _
                    "|" & entidad.ColorIndex & vbCrLf


            Case "POLYLINE"
                ' A POLYLINE that is neither Polyline2d nor Polyline3d gets only its header line.
                If TypeOf entidad Is Polyline2d Then
                    Dim contenidoStrVertices As String = ""
                    Dim nVertices As Integer = 0
                    'En las polilíneas 2D los vértices se tratan como Vertex2d
                    For Each idVertice As ObjectId In entidad 'Hacemos uso del enumerator => direct
                        Dim vertices As Vertex2d = acadTran.GetObject(idVertice, OpenMode.ForRead)

                        contenidoStrVertices &= vertices.Position.X & "|" & vertices.Position.Y & vbCrLf
                        nVertices += 1
                    Next
                    ' Layout: vertex count|layer|linetype|Closed|color index, then one X|Y line
                    ' per vertex. Z is not written, even for 3D polylines.
                    strEntidad &= nVertices & "|" & strCapa & "|" & entidad.Linetype & "|" & entidad.Closed & "|" & entidad.ColorIndex & vbCrLf & contenidoStrVertices

                    'Polilínea 3D
                ElseIf TypeOf entidad Is Polyline3d Then
                    Dim contenidoStrVertices As String = ""
                    Dim nVertices As Integer = 0
                    For Each idVertice As ObjectId In entidad 'Hacemos uso del enumerator => direct
                        Dim vertices As PolylineVertex3d = acadTran.GetObject(idVertice, OpenMode.ForRead)
                        contenidoStrVertices &= vertices.Position.X & "|" & vertices.Position.Y & vbCrLf
                        nVertices += 1
                    Next

                    strEntidad &= nVertices & "|" & strCapa & "|" & entidad.Linetype & "|" & entidad.Closed & "|" & entidad.ColorIndex & vbCrLf & contenidoStrVertices
                End If

            Case "LWPOLYLINE"
                strEntidad &= entidad.NumberOfVertices & "|" & strCapa & "|" & entidad.Linetype & "|" & entidad.Closed & "|" & entidad.ColorIndex & vbCrLf
                For i As Integer = 0 To entidad.NumberOfVertices - 1 'Hacemos uso del indice
                    Dim pt2d As Point2d = entidad.GetPoint2dAt(i)
                    strEntidad &= pt2d.X & "|" & pt2d.Y & vbCrLf
                Next

            Case "LINE"
                strEntidad &= strCapa & "|" & entidad.Linetype & "|" & entidad.ColorIndex & vbCrLf
                strEntidad &= entidad.StartPoint.X & "|" & entidad.StartPoint.Y & "|" & entidad.EndPoint.X & "|" & entidad.EndPoint.Y & vbCrLf

            Case "ARC"
                strEntidad &= strCapa & "|" & entidad.Linetype & "|" & entidad.ColorIndex & vbCrLf
                strEntidad &= entidad.Center.X & "|" & entidad.Center.Y & "|" & entidad.Radius & vbCrLf
                strEntidad &= entidad.StartPoint.X & "|" & entidad.StartPoint.Y & "|" & entidad.EndPoint.X & "|" & entidad.EndPoint.Y & vbCrLf

            Case "CIRCLE"
                strEntidad &= strCapa & "|" & entidad.Linetype & "|" & entidad.ColorIndex & vbCrLf
                strEntidad &= entidad.Center.X & "|" & entidad.Center.Y & "|" & entidad.Radius & vbCrLf

            Case "TEXT"
                'Obtenemos la posición
                Dim pos As Point3d
                ' Left, Aligned and Fit on the baseline are placed by Position. For every other
                ' justification AutoCAD places text by AlignmentPoint.
                If (entidad.HorizontalMode = TextHorizontalMode.TextLeft OrElse entidad.HorizontalMode = TextHorizontalMode.TextAlign OrElse _
                    entidad.HorizontalMode = TextHorizontalMode.TextFit) AndAlso entidad.VerticalMode = TextVerticalMode.TextBase Then
                    pos = entidad.Position
                Else
                    pos = entidad.AlignmentPoint
                End If
                strEntidad &= strCapa & "|" & entidad.Linetype & "|" & entidad.ColorIndex & vbCrLf
                strEntidad &= entidad.TextString & vbCrLf
                strEntidad &= pos.X & "|" & pos.Y & "|" & entidad.Height & "|" & entidad.WidthFactor & "|" & entidad.Rotation & "|" & entidad.Oblique & "|" & _
                                entidad.HorizontalMode & "|" & entidad.VerticalMode & vbCrLf

            Case "MTEXT"
                strEntidad &= strCapa & "|" & entidad.Linetype & "|" & entidad.ColorIndex & vbCrLf
                ' MText.Text gives the contents without formatting codes.
                strEntidad &= entidad.Text & vbCrLf
                strEntidad &= entidad.Width & "|" & entidad.Location.X & "|" & entidad.Location.Y & "|" & entidad.Rotation & "|" & entidad.Attachment & vbCrLf

        End Select

        Return strEntidad
    End Function

    ''' <summary>
    ''' Genera una estructura en String donde se almacenan todos los bloques contenidos en el que se le facilite, junto con su contenido cartográfico
    ''' (Esta función devuelve un bloque y es llamada recursivamente para acumular el contenido obtenido de todos los objetos encontrados hasta el momento)
    ''' </summary>
    ''' <param name="bloquesReferenciados">Lista de bloques referenciados del que queremos extraer los bloques y los elementos que contiene CADA bloque</param>
    ''' <param name="pos">Posición de donde se extraerán los bloques y elementos que contiene</param>
    ''' <param name="acadTran">Transacción activa de donde se extraen los elementos de CAD</param>
    Private Function ObtenerBloques(ByRef bloquesReferenciados As List(Of BlockReference), ByVal pos As Integer, ByRef acadTran As Transaction) As String
        Dim bloqueActual As BlockReference = bloquesReferenciados.Item(pos) 'Entidad principal que vamos a tratar
        Dim estructuraBloque As String = "" 'Estructura que almacena los elementos que tendrá el bloque
        Dim contadorElementosEnBloque As Integer = 0 'Contabilizaremos los elementos que tiene el bloque

        'Seleccionamos algunas propiedades del bloque
        Dim acadSymbolTable As BlockTableRecord = acadTran.GetObject(bloqueActual.BlockTableRecord, OpenMode.ForRead)
        Dim masterObject = Nothing 'FASE 0 => Master Object (Almacenará el recurso a estudiar como entidad)
        Dim cadenaElementosBloque As String = "" 'Estructura que almacena los elementos de los bloques anidados

        'Abrimos el BTR sólo en modo lectura e iteramos sobre los elementos que contiene.
        Dim idSpace As ObjectId 'id de los elementos
        For Each idSpace In acadSymbolTable
            masterObject = acadTran.GetObject(idSpace, OpenMode.ForRead)

            'Tratamiento según propiedades => este proceso es recursivo
            If masterObject.GetRXClass().DxfName.Equals("INSERT") Then
                'Si el bloque no ha sido aún incluido, lo incluimos para tomar todos sus datos y procesarlos en la llamada recursiva
                If Not ExisteBloqueReferenciado(bloquesReferenciados, masterObject.Name) Then
                    bloquesReferenciados.Add(masterObject)
                    ' The nested block is added to the list before recursing, so
                    ' ExisteBloqueReferenciado skips it on later encounters. Its definition text
                    ' is placed in front of the containing block's definition.
                    cadenaElementosBloque = ObtenerBloques(bloquesReferenciados, bloquesReferenciados.Count - 1, acadTran) & cadenaElementosBloque
                End If

                'Concatenamos la referencia al bloque anidado a la cadena de elementos del bloque
                estructuraBloque &= "[" & bloqueActual.GetRXClass().DxfName & "] " & vbCrLf & masterObject.Name & _
                                     "|" & masterObject.Layer & "|" & masterObject.Position.X & "|" & masterObject.Position.Y & "|" & masterObject.Position.Z & "|" & masterObject.ScaleFactors.X & "|" & _
                                              masterObject.ScaleFactors.Y & "|" & masterObject.ScaleFactors.Z & "|" & masterObject.Rotation & "|" & masterObject.Linetype & "|" & masterObject.ColorIndex & vbCrLf
            Else
                'No es un bloque, tratamos directamente el elemento del bloque.
                estructuraBloque &= PasarEntidadAString(masterObject, acadTran)
            End If

            ' Every element is counted, including types PasarEntidadAString has no case for. Those
            ' produce only their "[DXFNAME] " header line, so the count still equals the number of
            ' header lines that follow.
            contadorElementosEnBloque += 1
        Next

        'Devolvemos el valor acumulado de forma recursiva
        Return cadenaElementosBloque & "[" & bloqueActual.GetRXClass().DxfName & "] " & vbCrLf & bloqueActual.Name & vbCrLf & acadSymbolTable.Origin.X & "|" & acadSymbolTable.Origin.Y & "|" & _
                acadSymbolTable.Origin.Z & "|" & vbCrLf & contadorElementosEnBloque & vbCrLf & estructuraBloque
    End Function

    Private Function ExisteBloqueReferenciado(ByRef listaBloquesReferenciados As List(Of BlockReference), ByVal nombreBloqueABuscar As String) As Boolean
        For Each bloque As BlockReference In listaBloquesReferenciados
            If bloque.Name.Equals(nombreBloqueABuscar) Then Return True
        Next
        Return False
    End Function

#End Region 'SUBRUTINAS PRIVADAS

#Region "SUBRUTINAS/FUNCIONES PÚBLICAS"

    <CommandMethod("cargar_perfil")>
    Public Sub CargarPerfil()
        ' The previous profile is cleared first, so a failed pick leaves no profile loaded.
        DesSelecionaPerfil()

        'Documento
        If Not Application.DocumentManager.DocumentActivationEnabled Then
            Application.ShowModalDialog(New Msg_Info("Active un documento."))
        Else
            AcadDocPerfil = Application.DocumentManager.MdiActiveDocument
            AcadEditPerfil = AcadDocPerfil.Editor

            'Sólo se admiten polilíneas
            Dim opcionesEntidad As New PromptEntityOptions(String.Format("{0}Seleccione una polilínea", vbCrLf))
            opcionesEntidad.SetRejectMessage(String.Format("{0}La entidad seleccionada no es una polilínea.", vbLf))
            ' False means subclasses of these types are also allowed. Polyline is the LWPOLYLINE
            ' type.
            opcionesEntidad.AddAllowedClass(GetType(Polyline), False)
            opcionesEntidad.AddAllowedClass(GetType(Polyline2d), False)
            opcionesEntidad.AddAllowedClass(GetType(Polyline3d), False)
            ' Lets a profile on a locked layer still be picked.
            opcionesEntidad.AllowObjectOnLockedLayer = True
            Dim resultadoEntidad As PromptEntityResult = AcadEditPerfil.GetEntity(opcionesEntidad)

            If resultadoEntidad.Status <> PromptStatus.OK Then
                If Application.ShowModalDialog(New Msg_Reintento("No se ha seleccionado ninguna polilínea. ¿ Deseas intentarlo de nuevo ?")) = DialogResult.OK Then
                    ' Each retry is a nested call, and cancelling the prompt ends the chain.
                    CargarPerfil()
                End If
            Else
                AcadBDPerfil = AcadDocPerfil.Database
                Using acadTran As Transaction = AcadBDPerfil.TransactionManager.StartTransaction()
                    Dim entidad As Entity = acadTran.GetObject(resultadoEntidad.ObjectId, OpenMode.ForRead)
                    Dim tipoEntidad As String = entidad.GetRXClass().DxfName
                    If tipoEntidad = "POLYLINE" OrElse tipoEntidad = "LWPOLYLINE" Then
                        PolilineaPerfil = entidad
                        idPolilineaPerfil = entidad.ObjectId
                    ElseIf Application.ShowModalDialog(New Msg_Reintento("No se ha seleccionado ninguna polilínea. ¿ Deseas intentarlo de nuevo ?")) = DialogResult.OK Then
                        CargarPerfil()
                    End If
                    ' Skipped when the entity was rejected, because PolilineaPerfil was cleared at
                    ' the start.
                    If Not IsNothing(PolilineaPerfil) Then
                        AcadEditPerfil.WriteMessage(vbCrLf & "Polilínea seleccionada!")
                    End If
                End Using
            End If
        End If
    End Sub

    <CommandMethod("cargar_planta")>
    Public Sub CargarPlanta()
        'Si hay perfil cargado, lo dejamos visible mientras se carga la planta
        If Not IsNothing(PolilineaPerfil) Then
            ' The profile stays visible while the plan is picked.
            cargandoPlanta = True
            VisibilidadPolilinea(True)
        End If
        ' This also clears puntoOrigenSeleccionado, so the origin point must be picked again after
        ' every plan load before exporting.
        DesSelecionaPlanta()

        'Documento
        If Not Application.DocumentManager.DocumentActivationEnabled Then
            Application.ShowModalDialog(New Msg_Info("Active un documento."))
        Else
            AcadDocPlanta = Application.DocumentManager.MdiActiveDocument
            Dim acadEdit As Editor = AcadDocPlanta.Editor
            AcadBDPlanta = AcadDocPlanta.Database
            Using AcadBDPlanta.TransactionManager.StartTransaction()
                Dim acadPrompt As PromptSelectionResult
                Dim filterVal(0) As TypedValue
                ' One DxfCode.Start value with a comma-separated list matches any of the listed
                ' entity types.
                filterVal.SetValue(New TypedValue(DxfCode.Start, "POLYLINE,LWPOLYLINE,LINE,ARC,CIRCLE,TEXT,MTEXT,INSERT"), 0)
                acadPrompt = acadEdit.GetSelection(New SelectionFilter(filterVal))

                If acadPrompt.Status = PromptStatus.OK Then
                    ' Only ObjectIds are kept from the selection. Entities are reopened in new
                    ' transactions at export time.
                    AcadSelectionSet = acadPrompt.Value
                    If Not IsNothing(AcadSelectionSet) Then
                        acadEdit.WriteMessage(vbCrLf & AcadSelectionSet.Count & " objetos seleccionados!")
                        'Se quitan antes por si ya vigilaban este documento, para no añadirlos dos veces
                        RemoveHandler AcadDocPlanta.CommandWillStart, AddressOf SupervisarInicioComando
                        RemoveHandler AcadDocPlanta.CommandEnded, AddressOf SupervisarFinComando
                        AddHandler AcadDocPlanta.CommandWillStart, AddressOf SupervisarInicioComando
                        AddHandler AcadDocPlanta.CommandEnded, AddressOf SupervisarFinComando
                    End If
                Else
                    If Application.ShowModalDialog(New Msg_Reintento("No se han seleccionado objetos. ¿ Deseas intentarlo de nuevo ?")) = DialogResult.OK Then
                        CargarPlanta()
                    End If
                End If
            End Using
        End If
        ' Reset also runs after a retry, when the recursive call has already returned.
        cargandoPlanta = False
    End Sub

    <CommandMethod("exportar_fich")>
    Public Sub ExportarAIPP()

        'ESTRUCTURAS PRINCIPALES DONDE SE ALMACENARÁ LOS DATOS A EXPORTAR
        Dim estructuraCabecera As String = "" 'Identificador [AIPP] => Es un fichero AIPP 1.0
        Dim estructuraPerfil As String = "" 'Identificador [PERFIL] => Estructura de almacén de datos del perfil
        Dim estructuraPlanta As String = "" 'Identificador [PLANTA_V2] => Estructura de almacén de datos de la planta
        Dim strBlo As String = "" 'Identificador [BLOQUES] => Estructura de almacén de datos de los bloques (número y detalles)

        'IDENTIFICADOR PARA CADA APARTADO DE LA ESTRUCTURA PRINCIPAL
        'Los valores indicados provienen de la def. del "DataParser" en Postewin
        Dim strCap As String = "" 'CAPAS
        Dim strUsu As String = "" 'USUARIO
        Dim strParAccesorio As String = "" 'Parámetros Accesorios
        Dim estructuraConfiguracionCapas As String = ""
        Dim capaseleccionada As String = ""
        Dim cadenaEstrActivo As String = "" 'APOYOS

        'VARIABLES NECESARIAS PARA LA SECCIÓN USUARIO
        Dim escalaX As Double = CONST_ESCALAX 'Escala X (Será el valor con el que se debe dividir los ancho de las X para que queden normalizados en cuanto a metros)
        Dim escalaY As Double = CONST_ESCALAY 'Escala Y (Será el valor con el que se debe dividir los ancho de las Y para que queden normalizados en cuanto a metros)
        Dim cotaInicial As Double = CONST_COTAINICIAL 'Cota de la altura de la línea más alta al que descontaremos la cota de la línea inferior de cada tramo
        Dim archivoExportacion As StreamWriter = Nothing  'Archivo de exportación

        'Variables locales para la entidad a manipular en esta función
        Dim existeArchivo As Boolean = False

        Dim numeroBloquesReferenciados As Integer 'Nos dice el número de bloques que hay en la colección de bloques
        Dim cadenaParametrosBloques As String 'String donde se guardarán los bloques a analizar
        Dim masterObject = Nothing 'Objeto genérico que almacenará el objeto a estudiar

        'Almacen de Bloques => Lista de Bloques a referenciar
        Dim bloquesReferenciadosArray As New List(Of BlockReference) 'Lista de bloques que se van a añadir cuando se detecten
        Try
            'Antes de hacer nada, habrá que comprobar si se ha cargado el perfil y la planta
            If Not IsNothing(PolilineaPerfil) Then
                If Not IsNothing(AcadSelectionSet) Then

                    'Hay punto origen
                    If puntoOrigenSeleccionado Then
                        estructuraCabecera = "[AIPP]" & vbCrLf
                        estructuraPerfil = "[PERFIL]" & vbCrLf
                        strCap = "[CAPAS]" & vbCrLf
                        'Estructura de la configuración por el usuario
                        strUsu = "[USUARIO]" & vbCrLf
                        strParAccesorio = "[USUARIO]" & vbCrLf
                        cadenaEstrActivo = "[APOYOS]" & vbCrLf & "[APOYOS]" & vbCrLf
                        'Almacenamos los datos en las estructuras declaradas con el contenido a añadir
                        If DatosConfiguracionUsuario(escalaX, escalaY, cotaInicial, strCap, capaseleccionada) Then

                            'Comprobamos si las longitudes coinciden
                            Select Case LongitudCoincide(capaseleccionada)
                                Case 0
                                    'Solicitamos la ubicación del archivo para la exportación y comprobamos que podemos crearlo
                                    Dim dialogoGuardar = New SaveFileDialog()
                                    dialogoGuardar.Filter = "Archivo exportación planos postewin(*.aipp)|*.aipp"
                                    Try
                                        If dialogoGuardar.ShowDialog = DialogResult.OK Then
                                            ' Cancelling the dialog leaves archivoExportacion as
                                            ' Nothing, so nothing is written and no message is
                                            ' shown.
                                            archivoExportacion = New StreamWriter(dialogoGuardar.FileName)
                                        End If
                                    Catch
                                        Application.ShowModalDialog(New Msg_Error(String.Format("NO puede crearse el fichero de exportación de planos en la ubicación {0}.", dialogoGuardar.FileName)))
                                    End Try
                                    'Seguimos si se ha creado el archivo unicamente
                                    If Not archivoExportacion Is Nothing Then
                                        'Progress Meter
                                        Using pm As ProgressMeter = New ProgressMeter()
                                            ' One step for the profile plus one per plan entity,
                                            ' matching the MeterProgress calls below.
                                            pm.SetLimit(1 + AcadSelectionSet.Count)
                                            pm.Start(String.Format("Exportando AIPP en {0} ", dialogoGuardar.FileName))

                                            'PASAMOS LOS DATOS A ESTRUCTURAS DE CADENA
                                            strUsu &= escalaX & "|" & escalaY & "|" & cotaInicial & vbCrLf

                                            'BBDD Perfil
                                            Using acadTran = AcadBDPerfil.TransactionManager.StartTransaction()
                                                'La polilínea leída al cargar el perfil se cerró con su transacción: la abrimos de nuevo
                                                PolilineaPerfil = acadTran.GetObject(idPolilineaPerfil, OpenMode.ForRead)
                                                'Hay que distinguir si la polilínea es 3D o 2D ya que los métodos varían.
                                                If PolilineaPerfil.GetRXClass().DxfName = "POLYLINE" Then

                                                    If TypeOf PolilineaPerfil Is Polyline2d Then
                                                        Dim contenidoStrVertices As String = ""
                                                        Dim nVertices As Integer = 0
                                                        'En las polilíneas 2D los vértices se tratan como Vertex2d
                                                        For Each idVertice As ObjectId In PolilineaPerfil 'Hacemos uso del enumerator => direct
                                                            Dim vertices As Vertex2d = acadTran.GetObject(idVertice, OpenMode.ForRead)

                                                            contenidoStrVertices &= vertices.Position.X & "|" & vertices.Position.Y & vbCrLf
                                                            nVertices += 1
                                                        Next
                                                        estructuraPerfil &= nVertices & vbCrLf & contenidoStrVertices

                                                        'Polilínea 3D
                                                    ElseIf TypeOf PolilineaPerfil Is Polyline3d Then
                                                        Dim contenidoStrVertices As String = ""
                                                        Dim nVertices As Integer = 0
                                                        For Each idVertice As ObjectId In PolilineaPerfil 'Hacemos uso del enumerator => direct
                                                            Dim vertices As PolylineVertex3d = acadTran.GetObject(idVertice, OpenMode.ForRead)
                                                            contenidoStrVertices &= vertices.Position.X & "|" & vertices.Position.Y & vbCrLf
                                                            nVertices += 1
                                                        Next
                                                        estructuraPerfil &= nVertices & vbCrLf & contenidoStrVertices
                                                    Else
                                                        estructuraPerfil &= "0" & vbCrLf
                                                    End If
                                                ElseIf PolilineaPerfil.GetRXClass().DxfName = "LWPOLYLINE" Then
                                                    estructuraPerfil &= PolilineaPerfil.NumberOfVertices & vbCrLf
                                                    For i As Integer = 0 To PolilineaPerfil.NumberOfVertices - 1 'Hacemos uso del indice
                                                        Dim pt2d As Point2d = PolilineaPerfil.GetPoint2dAt(i)
                                                        estructuraPerfil &= pt2d.X & "|" & pt2d.Y & vbCrLf
                                                    Next
                                                Else
                                                    estructuraPerfil &= "0" & vbCrLf
                                                End If

                                                pm.MeterProgress()
                                                ' Lets Windows messages run so the progress meter
                                                ' repaints during long exports.
                                                System.Windows.Forms.Application.DoEvents()
                                            End Using


                                            'PLANTA
                                            strParAccesorio &= capaseleccionada & "|" & puntoOrigen.X & "|" & puntoOrigen.Y & "|" & puntoOrigen.Z & vbCrLf

                                            'Activamos booleana de control de error por si hay que restaurar visibilidad
                                            existeArchivo = True

                                            'Obtenemos información contenida en el modelo (NO EN BLOQUES)
                                            Using acadTran = AcadBDPlanta.TransactionManager.StartTransaction()
                                                bloquesReferenciadosArray.Clear()
                                                For Each pos As ObjectId In AcadSelectionSet.GetObjectIds()
                                                    masterObject = acadTran.GetObject(pos, OpenMode.ForRead)
                                                    'Si es un bloque, lo guardamos para tratar su contenido después
                                                    If masterObject.GetType() Is GetType(BlockReference) Then
                                                        ' A block inserted many times gets one definition,
                                                        ' keyed by name.
                                                        If Not ExisteBloqueReferenciado(bloquesReferenciadosArray, masterObject.Name) Then bloquesReferenciadosArray.Add(masterObject)
                                                        estructuraPlanta &= Me.PasarEntidadAString(masterObject, acadTran)
                                                    Else
                                                        estructuraPlanta &= Me.PasarEntidadAString(masterObject, acadTran)
                                                    End If
                                                    pm.MeterProgress()
                                                    System.Windows.Forms.Application.DoEvents()
                                                Next

                                                'Obtenemos la información contenida en los BLOQUES
                                                'La hacemos fuera por si hay un bloque anidado
                                                cadenaParametrosBloques = ""
                                                If bloquesReferenciadosArray.Count > 0 Then
                                                    numeroBloquesReferenciados = bloquesReferenciadosArray.Count
                                                    ' The bound is taken before the loop because
                                                    ' ObtenerBloques appends nested blocks to this list
                                                    ' while it runs. Those nested definitions are
                                                    ' written by the recursion itself, so each block
                                                    ' name is emitted only once.
                                                    For contadorBloque = 0 To numeroBloquesReferenciados - 1
                                                        cadenaParametrosBloques &= Me.ObtenerBloques(bloquesReferenciadosArray, contadorBloque, acadTran)
                                                    Next
                                                End If
                                                ' The count is read after the loop, so it includes
                                                ' nested blocks added during recursion. It therefore
                                                ' matches the number of block definitions in
                                                ' cadenaParametrosBloques.
                                                strBlo = "[BLOQUES]" & vbCrLf & bloquesReferenciadosArray.Count & vbCrLf & cadenaParametrosBloques & "[FIN BLOQUES]" & vbCrLf

                                                'Añadimos a la planta el contenido de los bloques procesado anteriormente
                                                estructuraPlanta = "[PLANTA_V2]" & vbCrLf & strBlo & estructuraPlanta
                                            End Using

                                            'APOYOS 
                                            cadenaEstrActivo &= apoyos.Count & vbCrLf
                                            'Introducimos los apoyos en estructura aplicando la escala
                                            For i As Integer = 0 To (apoyos.Count - 1)
                                                ' The support height is scaled by escalaY/1000.
                                                ' Example: with escalaY 250, a height of 8 is
                                                ' written as 2. Supports are written in the
                                                ' ascending-X1 order set by Ordena_Apoyos.
                                                cadenaEstrActivo &= apoyos(i).GetX1() & "|" & apoyos(i).GetAltura() * escalaY / 1000 & vbCrLf
                                            Next

                                            'Progress Meter
                                            pm.Stop()
                                        End Using

                                        'Exportamos al dispositivo de salida
                                        archivoExportacion.WriteLine(estructuraCabecera & strUsu & estructuraPerfil & strCap & strParAccesorio & estructuraConfiguracionCapas & estructuraPlanta & cadenaEstrActivo)
                                        archivoExportacion.Flush()
                                        archivoExportacion.Close()
                                    End If
                                Case -1
                                    Application.ShowModalDialog(New Msg_Error("La longitud de ambos trazados no coinciden."))
                                Case -2
                                    Application.ShowModalDialog(New Msg_Error(String.Format("No todas las entidades de la capa '{0}' son polilíneas.", capaseleccionada)))
                            End Select

                        End If

                        'No hay punto origen
                    Else
                        Application.ShowModalDialog(New Msg_Error("No se ha seleccionado ningún punto origen."))
                    End If

                    'No hay planta cargada
                Else
                    Application.ShowModalDialog(New Msg_Error("No se ha seleccionado ninguna planta."))
                End If

                'No hay perfil cargado
            Else
                Application.ShowModalDialog(New Msg_Error("No se ha seleccionado ningún perfil."))
            End If

        Catch excepcion As System.Exception
            'Cerramos el archivo de exportación si llegó a abrirse
            If Not archivoExportacion Is Nothing Then archivoExportacion.Close()
            'Esta opción sólo entrará si ya se han seleccionado con anterioridad los archivos y se produce un error a la hora de exportarlos
            If existeArchivo Then
                DesSelecionaPlanta()
                Application.ShowModalDialog(New Msg_Info("Se ha producido un error a la hora de exportar la planta, selecciónela de nuevo."))
            Else
                DesSelecionaPerfil()
                Application.ShowModalDialog(New Msg_Info("Se ha producido un error a la hora de exportar el perfil, seleccione una polilínea de nuevo."))
            End If
        End Try

        'Eliminamos elementos de construcción de bloques
        bloquesReferenciadosArray.Clear()
    End Sub

    <CommandMethod("des_planos")> _
    Public Sub DesSeleccionarTodo()
        DesSelecionaPerfil()
        DesSelecionaPlanta()
        ' Supports are cleared together with profile and plan.
        apoyos.Clear()
    End Sub

    Private Sub AsignaNothingPerfil()
        PolilineaPerfil = Nothing
        AcadDocPerfil = Nothing
        AcadBDPerfil = Nothing
        AcadEditPerfil = Nothing
        polilineaBorrada = False
        ' Both state flags are reset with the profile, so no pending erase or save state survives
        ' to the next profile.
        guardandoDocumento = False
    End Sub

    Private Sub DesSelecionaPerfil()
        AsignaNothingPerfil()
    End Sub

    Private Sub AsignaNothingPlanta()
        AcadSelectionSet = Nothing
        AcadBDPlanta = Nothing
        AcadDocPlanta = Nothing
    End Sub

    ''' <summary>
    ''' Unloading the plan also invalidates the origin point.
    ''' </summary>
    Private Sub DesSelecionaPlanta()
        AsignaNothingPlanta()
        puntoOrigenSeleccionado = False
    End Sub

    ''' <summary>
    ''' Attached to the plan document by CargarPlanta. It reacts only to CLOSE, QSAVE and SAVEAS.
    ''' </summary>
    Public Sub SupervisarInicioComando(ByVal senderObj As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        If e.GlobalCommandName = "CLOSE" Then 'El comando usado por AutoCAD es independiente del idioma en que se maneje AutoCAD
            'Cuando el usuario cierra el perfil (antes de cargar la planta)
            If Not IsNothing(PolilineaPerfil) Then
                Me.DesSelecionaPerfil()
                Do
                    'Esperamos a que visibilidadActualPolilinea pase a ser True para continuar con el cierre del perfil
                Loop While visibilidadActualPolilinea = False
            End If

            'Cerramos la planta si es que ha sido cargada
            If Not IsNothing(AcadSelectionSet) Then
                Me.DesSelecionaPlanta()
            End If
        ElseIf e.GlobalCommandName = "QSAVE" Or e.GlobalCommandName = "SAVEAS" Then
            guardandoDocumento = True
            'Esperamos a que visibilidadActualPolilinea pase a ser True para continuar con el guardado del documento
            Do
            Loop While visibilidadActualPolilinea = False
        End If
    End Sub

    Public Sub SupervisarFinComando(ByVal senderObj As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        ' Ends the save state set in SupervisarInicioComando.
        If e.GlobalCommandName = "QSAVE" Or e.GlobalCommandName = "SAVEAS" Then guardandoDocumento = False
    End Sub

    <CommandMethod("sel_origen")> _
   Public Sub SeleccionarPuntoOrigen()
        Dim acadDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acadEdit As Editor = acadDoc.Editor

        Dim opcionesPuntoOrigen As New PromptPointOptions("")
        opcionesPuntoOrigen.Message = String.Format("{0}Precise el punto origen: ", vbLf)
        Dim punto As PromptPointResult = acadDoc.Editor.GetPoint(opcionesPuntoOrigen)

        ' Only Cancel counts as no point; every other status stores punto.Value.
        If punto.Status <> PromptStatus.Cancel Then
            puntoOrigen = punto.Value
            ' Rounding applies to the message only. The stored point keeps full precision.
            acadEdit.WriteMessage(vbCrLf & String.Format("Punto de origen seleccionado: ({0} , {1} , {2})", Math.Round(puntoOrigen.X, 2), Math.Round(puntoOrigen.Y, 2), Math.Round(puntoOrigen.Z, 2)))
            puntoOrigenSeleccionado = True
        Else
            puntoOrigenSeleccionado = False
            acadEdit.WriteMessage(vbCrLf & "No se ha seleccionado ningún punto origen.")
        End If
    End Sub

    <CommandMethod("loadEvravel")> _
    Public Sub Insertar_Menu()
        Dim m_doc As Document = Application.DocumentManager.MdiActiveDocument
        ' Both variables are read before they are changed, so the previous values can be put back
        ' afterwards.
        Dim comand As Object = Application.GetSystemVariable("CMDECHO") 'Capturo el estado de la variable para restaurarlo después
        Dim filedia As Object = Application.GetSystemVariable("FILEDIA") 'Capturo el estado de la variable para restaurarlo después
        Application.SetSystemVariable("CMDECHO", 0) 'Para desactivar la representación por consola de los comandos lanzados con SendStringToExecute
        Application.SetSystemVariable("FILEDIA", 0) 'Para desactivar el diálogo de cargado del menú

        'Si el archivo existe en el primer directorio lo cargamos de ahí, si no del segundo
        If IO.File.Exists(MConfiguracion.DIRECTORIOS_POSIBLES_MENU(0) & "evravel.cuix") Then
            ' Chr(10) acts as Enter: it ends the command name and then the file path. With FILEDIA
            ' at 0, _CUILOAD reads the path from the command line instead of opening a dialog.
            m_doc.SendStringToExecute("_CUILOAD" & Chr(10) & MConfiguracion.DIRECTORIOS_POSIBLES_MENU(0) & "evravel.cuix" & Chr(10), False, False, False)
        Else
            ' The second directory is used without checking that the file exists there.
            m_doc.SendStringToExecute("_CUILOAD" & Chr(10) & MConfiguracion.DIRECTORIOS_POSIBLES_MENU(1) & "evravel.cuix" & Chr(10), False, False, False)
        End If

        'Restaurar variables de sistema
        If filedia = 1 Then m_doc.SendStringToExecute("(setvar " & Chr(34) & "FILEDIA" & Chr(34) & " " & filedia.ToString & ")(princ) ", False, False, False)
        If comand = 1 Then m_doc.SendStringToExecute("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " " & comand.ToString & ")(princ) ", False, False, False)
    End Sub

    <CommandMethod("unloadEvravel")> _
    Public Sub Quitar_Menu()
        Dim m_doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim comand As Object = Application.GetSystemVariable("CMDECHO") 'Capturo el estado de la variable para restaurarlo después
        Dim filedia As Object = Application.GetSystemVariable("FILEDIA") 'Capturo el estado de la variable para restaurarlo después
        Application.SetSystemVariable("CMDECHO", 0) 'Para desactivar la representación por consola de los comandos lanzados con SendStringToExecute
        Application.SetSystemVariable("FILEDIA", 0) 'Para desactivar el diálogo de cargado del menú

        m_doc.SendStringToExecute("_CUIUNLOAD evravel" & Chr(10), False, False, False)

        'Restaurar variables de sistema
        If filedia = 1 Then m_doc.SendStringToExecute("(setvar " & Chr(34) & "FILEDIA" & Chr(34) & " " & filedia.ToString & ")(princ) ", False, False, False)
        If comand = 1 Then m_doc.SendStringToExecute("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " " & comand.ToString & ")(princ) ", False, False, False)
    End Sub

    'Sistema para capturar apoyos
    'Captura las líneas (apoyos) de la capa "Apoyos"
    <CommandMethod("sel_apoyos")> _
   Public Sub SeleccionarApoyos()
        'Borro la estructura previendo una nueva selección de apoyos
        apoyos.Clear()

        'Documento
        If Not Application.DocumentManager.DocumentActivationEnabled Then
            Application.ShowModalDialog(New Msg_Info("Active un documento."))
        Else
            ' This reassigns the profile document and editor fields to the active document.
            AcadDocPerfil = Application.DocumentManager.MdiActiveDocument()
            Dim acadDatabase As Database = AcadDocPerfil.Database()
            Using acadTran As Transaction = acadDatabase.TransactionManager.StartTransaction()
                AcadEditPerfil = AcadDocPerfil.Editor()

                'Seleccionamos los apoyos y los guardamos en la estructura apoyos
                Dim filterVal(1) As TypedValue
                filterVal.SetValue(New TypedValue(DxfCode.LayerName, "Apoyos"), 0)
                filterVal.SetValue(New TypedValue(DxfCode.Start, "LINE"), 1)
                Dim filter As New SelectionFilter(filterVal)
                Dim acadPrompt As PromptSelectionResult = AcadEditPerfil.GetSelection(filter)

                If acadPrompt.Status = PromptStatus.OK Then
                    Dim selSet As SelectionSet = acadPrompt.Value
                    Dim selObj As SelectedObject
                    For Each selObj In selSet
                        If Not IsDBNull(selObj) Then
                            Dim objLine As Line = acadTran.GetObject(selObj.ObjectId, OpenMode.ForRead)
                            If Not IsDBNull(objLine) Then
                                Dim apoyoenCoord = New cApoyo(objLine.StartPoint.X, objLine.StartPoint.Y, objLine.EndPoint.X, objLine.EndPoint.Y)
                                apoyos.Add(apoyoenCoord)
                            End If
                        End If
                    Next
                End If
            End Using
        End If
        Ordena_Apoyos()
    End Sub

    ''' <summary>
    ''' Exchange sort by ascending X1. Cost is O(n²) in the number of supports.
    ''' </summary>
    Public Sub Ordena_Apoyos()
        If apoyos.Count = 0 Then Exit Sub
        Dim aux As cApoyo

        For i As Integer = 0 To apoyos.Count - 1
            For j As Integer = (i + 1) To apoyos.Count - 1
                If apoyos(i).GetX1 > apoyos(j).GetX1 Then
                    aux = apoyos(i)
                    apoyos(i) = apoyos(j)
                    apoyos(j) = aux
                End If
            Next
        Next
    End Sub

#End Region 'SUBRUTINAS PÚBLICAS

End Class

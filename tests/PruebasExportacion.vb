Imports System.IO
Imports System.Threading
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class PruebasExportacion
    Inherits PruebaConDibujo

    ''' <summary>
    ''' Handles of the profile polyline and, space-separated, of the five plan entities; the entity
    ''' prompt and the selection prompt read them as typed input.
    ''' </summary>
    Private ReadOnly perfil As String
    Private ReadOnly planta As String

    'Perfil de 100 en X; la capa Eje mide 60 + 40, Largo 100.2, Casi 99.95 y Mixta tiene una línea
    Public Sub New()
        ' Each layer's lineweight shows up in the exported [CAPAS] section: LineWeight030 as 30,
        ' ByLayer as -1, ByBlock as -2 and LineWeight000 as 0.
        base.AñadirCapa("Perfil", 1, "Continuous", LineWeight.ByLayer)
        base.AñadirCapa("Eje", 3, "Continuous", LineWeight.LineWeight030)
        base.AñadirCapa("Notas", 2, "DASHED", LineWeight.ByLayer)
        base.AñadirCapa("Detalle", 8, "Continuous", LineWeight.ByBlock)
        base.AñadirCapa("Interior", 5, "Continuous", LineWeight.LineWeight000)
        base.AñadirCapa("Apoyos", 6, "Continuous", LineWeight.ByLayer)
        For Each capa In {"Largo", "Casi", "Mixta"}
            base.AñadirCapa(capa, 4, "Continuous", LineWeight.ByLayer)
        Next
        ' The 100 of the comment above is the X span: the polyline's own length is about 100.50
        ' (two segments of sqrt(50²+5²) ≈ 50.25), which would put Casi 0.55 off and fail it, yet
        ' the expected outcome lets Casi through.
        perfil = Añadir(New Polyline(New Point2d(0, 0), New Point2d(50, 5), New Point2d(100, 10)), "Perfil")

        ' Block B holds one circle; block A, based at (1,0,0), holds a line and two insertions of
        ' B, so the export writes nested block definitions, B before A in the expected file.
        Dim b As New BlockTableRecord With {.Name = "B"}
        base.Add(b)
        b.AppendEntity(New Circle(New Point3d(0, 0, 0), 2) With {.Layer = "Interior"})
        Dim a As New BlockTableRecord With {.Name = "A", .Origin = New Point3d(1, 0, 0)}
        base.Add(a)
        a.AppendEntity(New Line(New Point3d(-1, 0, 0), New Point3d(1, 0, 0)) With {.Layer = "Detalle"})
        a.AppendEntity(New BlockReference(New Point3d(3, 0, 0), b.ObjectId) With {.Layer = "Detalle"})
        a.AppendEntity(New BlockReference(New Point3d(5, 0, 0), b.ObjectId) With {.Layer = "Detalle"})
        ' Only these five entities form the plan, so [CAPAS] lists 4 layers: those of the plan
        ' entities and of the entities inside the blocks they insert, not Perfil, Apoyos or the
        ' length-test layers.
        planta = String.Join(" ", {
            Añadir(New Polyline(New Point2d(0, 0), New Point2d(60, 0)), "Eje"),
            Añadir(New Polyline2d(New Point3d(60, 0, 0), New Point3d(60, 40, 0)), "Eje"),
            Añadir(New DBText With {.TextString = "Centro", .Position = New Point3d(48, -5, 0), .AlignmentPoint = New Point3d(50, -5, 0),
                                    .HorizontalMode = TextHorizontalMode.TextCenter, .Height = 2}, "Notas"),
            Añadir(New BlockReference(New Point3d(20, 30, 0), a.ObjectId), "Notas"),
            Añadir(New BlockReference(New Point3d(70, 30, 0), a.ObjectId), "Notas")})

        ' Layers for the length check against the profile's 100: Largo is 0.2 longer, Casi 0.05
        ' shorter, and Mixta reaches 100 only with a polyline plus a line.
        Añadir(New Polyline(New Point2d(0, -10), New Point2d(100.2, -10)), "Largo")
        Añadir(New Polyline(New Point2d(0, -20), New Point2d(99.95, -20)), "Casi")
        Añadir(New Polyline(New Point2d(0, -30), New Point2d(50, -30)), "Mixta")
        Añadir(New Line(New Point3d(50, -30, 0), New Point3d(100, -30, 0)), "Mixta")
        ' The only support line, so [APOYOS] in the export has a count of 1.
        Añadir(New Line(New Point3d(10, 0, 0), New Point3d(10, 8, 0)), "Apoyos")
    End Sub

    'Perfil, planta, punto origen (5,6) y apoyos, como los elegiría el usuario
    Private Sub Preparar(seleccionPlanta As String)
        ' One input stream serves four prompts in call order, one line each: the profile handle,
        ' the plan selection, the origin 5,6 and ALL for the supports; reordering the calls would
        ' feed each prompt the wrong line.
        Ejecutar(perfil & vbLf & seleccionPlanta & vbLf & "5,6" & vbLf & "ALL" & vbLf,
                 Sub()
                     plugin.CargarPerfil()
                     plugin.CargarPlanta()
                     plugin.SeleccionarPuntoOrigen()
                     plugin.SeleccionarApoyos()
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExportarFich_EscribeElArchivoAIPP()
        Preparar(planta)
        ' A GUID name gives a fresh file in the temp folder for each run.
        Dim ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".aipp")

        ' Responses are used in the order the dialogs open: Aceptar on the configuration dialog,
        ' then the save dialog gets the path.
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bAceptar"), Guardar(ruta))
        ' The centred text is expected at its alignment point 50,-5, not its position 48,-5; the
        ' origin 5,6 with layer Eje appears under the second [USUARIO].
        Dim lineas = {"[AIPP]", "[USUARIO]", "1000|250|0",
            "[PERFIL]", "3", "0|0", "50|5", "100|10",
            "[CAPAS]", "4", "Eje|3|Continuous|30", "Notas|2|DASHED|-1", "Detalle|8|Continuous|-2", "Interior|5|Continuous|0",
            "[USUARIO]", "Eje|5|6|0",
            "[PLANTA_V2]", "[BLOQUES]", "2",
            "[INSERT] ", "B", "0|0|0|", "1", "[CIRCLE] ", "Interior|ByLayer|256", "0|0|2",
            "[INSERT] ", "A", "1|0|0|", "3", "[LINE] ", "Detalle|ByLayer|256", "-1|0|1|0",
            "[INSERT] ", "B|Detalle|3|0|0|1|1|1|0|ByLayer|256", "[INSERT] ", "B|Detalle|5|0|0|1|1|1|0|ByLayer|256",
            "[FIN BLOQUES]",
            "[LWPOLYLINE] ", "2|Eje|ByLayer|False|256", "0|0", "60|0",
            "[POLYLINE] ", "2|Eje|ByLayer|False|256", "60|0", "60|40",
            "[TEXT] ", "Notas|ByLayer|256", "Centro", "50|-5|2|1|0|0|1|0",
            "[INSERT] ", "A|Notas|20|30|0|1|1|1|0|ByLayer|256",
            "[INSERT] ", "A|Notas|70|30|0|1|1|1|0|ByLayer|256",
            "[APOYOS]", "[APOYOS]", "1", "10|2"}
        ' The whole file is compared: lines end in CRLF, one more newline follows the last one,
        ' and the INSERT, CIRCLE, LINE and similar headers carry a trailing space.
        Assert.Equal(String.Join(vbCrLf, lineas) & vbCrLf & Environment.NewLine, File.ReadAllText(ruta))
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub DesPlanos_OlvidaPerfilPlantaYApoyos()
        Preparar(planta)
        ' Deselecting everything must empty the supports and also make export report the profile
        ' and the plan as missing.
        Ejecutar("", AddressOf plugin.DesSeleccionarTodo)
        Assert.Empty(plugin.apoyos)
        ComprobarQueOlvidoPerfilYPlanta()
    End Sub

    <Fact>
    Public Sub GuardarYCerrarElDocumentoDeLaPlanta_TerminanYCerrarOlvidaPerfilYPlanta()
        Ejecutar(planta & vbLf, AddressOf plugin.CargarPlanta)
        ' QSAVE and CLOSE must each return within five seconds; after CLOSE both the plan loaded
        ' before QSAVE and the profile loaded after it must be forgotten.
        Assert.True(Termina("QSAVE"))
        Ejecutar(perfil & vbLf, AddressOf plugin.CargarPerfil)
        Assert.True(Termina("CLOSE"))
        ComprobarQueOlvidoPerfilYPlanta()
    End Sub

    'Exportar pide primero el perfil y, cargado éste, la planta: los dos se han olvidado
    Private Sub ComprobarQueOlvidoPerfilYPlanta()
        ' Export stops at the first missing input, so it runs twice, with the profile loaded in
        ' between, to show both messages; bContinuar dismisses each.
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bContinuar"))
        Ejecutar(perfil & vbLf, AddressOf plugin.CargarPerfil)
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bContinuar"))
        Assert.Equal({"No se ha seleccionado ningún perfil.", "No se ha seleccionado ninguna planta."}, dialogos)
    End Sub

    'El comando del anfitrión corre en otro hilo para que una espera sin fin no cuelgue las pruebas
    Private Shared Function Termina(comando As String) As Boolean
        ' A background thread cannot keep the test process alive if the command never returns.
        Dim hilo As New Thread(Sub() Anfitrion.EjecutarComando(comando)) With {.IsBackground = True}
        hilo.Start()
        ' Join gives False after 5000 ms, which fails the caller's Assert.True.
        Return hilo.Join(5000)
    End Function

    <Fact>
    Public Sub Exportar_SinPerfilPlantaOPuntoOrigen_DiceLoQueFalta()
        ' Each run shows only the first missing item, so the three messages come in the order
        ' profile, plan, origin as each is supplied in turn.
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bContinuar"))
        Ejecutar(perfil & vbLf, AddressOf plugin.CargarPerfil)
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bContinuar"))
        Ejecutar(planta & vbLf, AddressOf plugin.CargarPlanta)
        Ejecutar("", AddressOf plugin.ExportarAIPP, Pulsar("bContinuar"))
        Assert.Equal({"No se ha seleccionado ningún perfil.", "No se ha seleccionado ninguna planta.", "No se ha seleccionado ningún punto origen."}, dialogos)
    End Sub

    <Fact>
    Public Sub Exportar_LaCapaElegidaHaDeSerDePolilineasYMedirLoQueElPerfilConMargenDe01()
        ' ALL puts every model-space entity in the plan, so the Largo, Casi and Mixta entities are
        ' part of it when their layer is chosen.
        Preparar("ALL")
        ' Largo is 100.2 against the profile's 100, a gap of 0.2 over the 0.1 margin, so the
        ' length error appears; Mixta fails because one of its entities is a line.
        Ejecutar("", AddressOf plugin.ExportarAIPP, AceptarConCapa("Largo"), Pulsar("bContinuar"))
        Ejecutar("", AddressOf plugin.ExportarAIPP, AceptarConCapa("Mixta"), Pulsar("bContinuar"))
        'Casi difiere en 0.05: se pide el archivo (y el diálogo de guardar se cierra sin nombre)
        Ejecutar("", AddressOf plugin.ExportarAIPP, AceptarConCapa("Casi"))
        ' The configuration dialog has none of the looked-for labels, so its form title is what
        ' gets recorded.
        Assert.Equal({"Configuración", "La longitud de ambos trazados no coinciden.",
                      "Configuración", "No todas las entidades de la capa 'Mixta' son polilíneas.",
                      "Configuración", "Save As"}, dialogos)
    End Sub

    <Fact>
    Public Sub Configuracion_NoAceptaValoresNoNumericosONegativos_YCancelarNoEscribeNada()
        Preparar(planta)
        Dim aceptarActivo As New List(Of Boolean)
        Ejecutar("", AddressOf plugin.ExportarAIPP,
                 Sub(formulario)
                     ' Each pair is a box name and a text; the enabled state of Aceptar is read
                     ' after each keystroke.
                     For Each valor In {"TBEscalaY|abc", "TBEscalaY|500", "TBCotaInicial|-5", "TBEscalaX|1000"}
                         Teclear(formulario, valor.Split("|"c)(0), valor.Split("|"c)(1))
                         aceptarActivo.Add(Control(Of Button)(formulario, "bAceptar").Enabled)
                     Next
                     Pulsar("bCancelar")(formulario)
                 End Sub)
        'La cota sigue mal, así que Aceptar no vuelve a activarse; al cancelar no se pide archivo
        Assert.Equal({False, True, False, False}, aceptarActivo)
        Assert.Equal({"Configuración"}, dialogos)
    End Sub

    'El mismo diálogo mostrado otra vez sigue con una fila por apoyo
    <Fact>
    Public Sub Configuracion_MostradaDosVeces_TieneUnaFilaPorApoyo()
        Dim configuracion As New Plugin_Acad_Evravel.DatosConfiguracion()
        configuracion.setApoyos(New List(Of Plugin_Acad_Evravel.cApoyo) From {New Plugin_Acad_Evravel.cApoyo(10, 0, 10, 8), New Plugin_Acad_Evravel.cApoyo(20, 0, 20, 4),
                                                                          New Plugin_Acad_Evravel.cApoyo(30, 0, 30, 12)})
        For vez = 1 To 2
            Ejecutar("", Sub() ApplicationServices.Application.ShowModalDialog(configuracion), Pulsar("bCancelar"))
        Next
        Dim filas = Control(Of DataGridView)(configuracion, "DGVApoyos").Rows.Cast(Of DataGridViewRow)()
        ' Three support rows plus a last row with both cells empty (Nothing concatenates as an
        ' empty string, giving "|"); the second column 2, 1, 3 matches each support's rank by its
        ' last constructor argument 8, 4, 12.
        Assert.Equal({"1|2", "2|1", "3|3", "|"}, filas.Select(Function(f) f.Cells(0).Value & "|" & f.Cells(1).Value))
    End Sub
End Class

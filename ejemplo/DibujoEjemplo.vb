Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Construye un dibujo de ejemplo en el sustituto de AutoCAD, carga el plug-in como NETLOAD y abre la
''' línea de comandos en la consola.
''' </summary>
Module DibujoEjemplo

    Sub Main()
        Dim base As New Database()

        'Capas con su color, tipo de línea y grosor
        base.AñadirCapa("Trazado", 3, "Continuous", LineWeight.LineWeight030)
        base.AñadirCapa("Trazado_B", 4, "DASHED", LineWeight.LineWeight025)
        base.AñadirCapa("Mixta", 5, "Continuous", LineWeight.ByLayer)
        base.AñadirCapa("Perfil", 1, "Continuous", LineWeight.LineWeight050)
        base.AñadirCapa("Anotaciones", 2, "CENTER", LineWeight.LineWeight000)
        base.AñadirCapa("Bloques", 6, "Continuous", LineWeight.ByLayer)
        base.AñadirCapa("Detalle", 8, "DASHED", LineWeight.ByBlock)
        base.AñadirCapa("Apoyos", 140, "Continuous", LineWeight.LineWeight025)

        'Planta: dos polilíneas de 180 + 120 = 300, lo que abarca en X el perfil
        base.Add(New Polyline(New Point2d(0, 0), New Point2d(180, 0)) With {.Layer = "Trazado"})
        base.Add(New Polyline2d(New Point3d(180, 0, 0), New Point3d(180, -120, 0)) With {.Layer = "Trazado"})
        'Una capa cuya polilínea mide otra cosa y otra que mezcla una polilínea con una línea
        base.Add(New Polyline(New Point2d(0, -200), New Point2d(250, -200)) With {.Layer = "Trazado_B"})
        base.Add(New Polyline(New Point2d(0, -300), New Point2d(100, -300)) With {.Layer = "Mixta"})
        base.Add(New Line(New Point3d(100, -300, 0), New Point3d(300, -300, 0)) With {.Layer = "Mixta"})

        'Perfiles que abarcan 300 en X: polilínea optimizada, 2D y 3D
        base.Add(New Polyline(New Point2d(0, 100), New Point2d(100, 112), New Point2d(200, 108), New Point2d(300, 115)) With {.Layer = "Perfil"})
        base.Add(New Polyline2d(New Point3d(0, 140, 0), New Point3d(150, 150, 0), New Point3d(300, 145, 0)) With {.Layer = "Perfil"})
        base.Add(New Polyline3d(New Point3d(0, 170, 5), New Point3d(120, 175, 8), New Point3d(300, 172, 6)) With {.Layer = "Perfil"})

        'Anotaciones
        base.Add(New Line(New Point3d(0, -50, 0), New Point3d(50, -50, 0)) With {.Layer = "Anotaciones", .ColorIndex = 1})
        base.Add(New Arc(New Point3d(60, -60, 0), 10, 0, Math.PI / 2) With {.Layer = "Anotaciones", .Linetype = "CENTER"})
        base.Add(New Circle(New Point3d(90, -60, 0), 5) With {.Layer = "Anotaciones"})
        base.Add(New DBText With {.Layer = "Anotaciones", .TextString = "PK 0+000", .Position = New Point3d(0, -70, 0), .Height = 2.5})
        base.Add(New DBText With {.Layer = "Anotaciones", .TextString = "Eje", .Position = New Point3d(148, -70, 0),
                                  .AlignmentPoint = New Point3d(150, -70, 0), .HorizontalMode = TextHorizontalMode.TextCenter, .Height = 2.5, .Rotation = 0.25})
        base.Add(New MText With {.Layer = "Anotaciones", .Text = "Línea de ejemplo", .Width = 40, .Location = New Point3d(200, -60, 0),
                                 .Attachment = AttachmentPoint.MiddleCenter})

        'Bloque Torre, que contiene una referencia al bloque Poste
        Dim poste As New BlockTableRecord With {.Name = "Poste"}
        Dim idPoste = base.Add(poste)
        poste.AppendEntity(New Circle(New Point3d(0, 0, 0), 1) With {.Layer = "Detalle"})
        poste.AppendEntity(New Line(New Point3d(0, 0, 0), New Point3d(0, 5, 0)) With {.Layer = "Detalle"})
        Dim torre As New BlockTableRecord With {.Name = "Torre", .Origin = New Point3d(1, 0, 0)}
        base.Add(torre)
        torre.AppendEntity(New Line(New Point3d(-2, 0, 0), New Point3d(2, 0, 0)) With {.Layer = "Bloques"})
        torre.AppendEntity(New BlockReference(New Point3d(2, 0, 0), idPoste) With {.Layer = "Bloques"})
        base.Add(New BlockReference(New Point3d(150, -20, 0), torre.ObjectId) With {.Layer = "Bloques", .ScaleFactors = New Scale3d(2, 2, 1), .Rotation = 0.5})

        'Apoyos, desordenados en X
        base.Add(New Line(New Point3d(200, 0, 0), New Point3d(200, 12, 0)) With {.Layer = "Apoyos"})
        base.Add(New Line(New Point3d(50, 8, 0), New Point3d(50, 0, 0)) With {.Layer = "Apoyos"})
        base.Add(New Line(New Point3d(120, 0, 0), New Point3d(120, 10, 0)) With {.Layer = "Apoyos"})

        Application.DocumentManager.MdiActiveDocument = New Document(base)
        Anfitrion.CargarEnsamblado(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PluginAcadEvravel.dll"))
        Anfitrion.LineaDeComandos()
    End Sub

End Module

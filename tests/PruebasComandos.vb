Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class PruebasComandos
    Inherits PruebaConDibujo

    <Fact>
    Public Sub CargarPerfil_TomaUnaPolilinea_YReintentaSiSeCancela()
        base.AñadirCapa("Perfil", 1, "Continuous", LineWeight.ByLayer)
        Dim linea = Añadir(New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)), "Perfil")
        Dim polilinea = Añadir(New Polyline(New Point2d(0, 0), New Point2d(10, 1)), "Perfil")

        ' Both handles go in one input: the line is rejected with the polyline-only message and,
        ' since the entity prompt keeps asking after a rejection, the next input line picks the
        ' polyline in the same run.
        Dim salida = Ejecutar(linea & vbLf & polilinea & vbLf, AddressOf plugin.CargarPerfil)
        Assert.Contains("La entidad seleccionada no es una polilínea.", salida)
        Assert.Contains("Polilínea seleccionada!", salida)

        ' A blank line cancels the prompt and brings up the retry dialog; answering it with Cancel
        ' ends the command, and that dialog's text is the only one recorded.
        Ejecutar(vbLf, AddressOf plugin.CargarPerfil, Pulsar("bCancelar"))
        Assert.Equal({"No se ha seleccionado ninguna polilínea. ¿ Deseas intentarlo de nuevo ?"}, dialogos)
    End Sub

    <Fact>
    Public Sub CargarPlanta_FiltraPorTipo_YReintentaSiNoHayNada()
        base.AñadirCapa("Planta", 3, "Continuous", LineWeight.ByLayer)
        Añadir(New Polyline(New Point2d(0, 0), New Point2d(10, 0)), "Planta")
        Añadir(New Line(New Point3d(0, 0, 0), New Point3d(0, 5, 0)), "Planta")
        Dim punto = Añadir(New Punto(), "Planta")

        ' The point's handle alone leaves the filtered selection empty, so the retry dialog
        ' appears; Aceptar asks again and ALL then yields the polyline and the line but not the
        ' point, hence 2 objects.
        Dim salida = Ejecutar(punto & vbLf & "ALL" & vbLf, AddressOf plugin.CargarPlanta, Pulsar("bAceptar"))
        Assert.Equal({"No se han seleccionado objetos. ¿ Deseas intentarlo de nuevo ?"}, dialogos)
        Assert.Contains("2 objetos seleccionados!", salida)
    End Sub

    'Con un mensaje corto el diálogo de reintento no se estrecha tanto que sus botones se salgan por la izquierda
    <Fact>
    Public Sub Reintento_ConMensajeCorto_MuestraLosBotonesEnteros()
        Dim izquierdas As New List(Of Integer)
        ' An empty console input is enough because the dialog is answered by the timer; the
        ' response reads both buttons' Left before closing the form.
        Ejecutar("", Sub() Application.ShowModalDialog(New Plugin_Acad_Evravel.Msg_Reintento("¿Sí?")),
                 Sub(formulario)
                     izquierdas.AddRange({"bAceptar", "bCancelar"}.Select(Function(boton) Control(Of Button)(formulario, boton).Left))
                     formulario.Close()
                 End Sub)
        Assert.All(izquierdas, Sub(izquierda) Assert.InRange(izquierda, 0, Integer.MaxValue))
    End Sub

    'Entidad de un tipo que cargar_planta no admite
    Private Class Punto
        Inherits Entity

        Public Sub New()
            MyBase.New("POINT")
        End Sub
    End Class

    <Fact>
    Public Sub SelOrigen_GuardaElPunto_YAvisaSiSeCancela()
        ' The expected text shows 12.346 rounded to 12.35 and -3 printed without decimals; in the
        ' second call the blank line cancels the point prompt and gives the warning instead.
        Assert.Contains("Punto de origen seleccionado: (12.35 , -3 , 1.5)", Ejecutar("12.346,-3,1.5" & vbLf, AddressOf plugin.SeleccionarPuntoOrigen))
        Assert.Contains("No se ha seleccionado ningún punto origen.", Ejecutar(vbLf, AddressOf plugin.SeleccionarPuntoOrigen))
    End Sub

    <Fact>
    Public Sub SelApoyos_SoloLineasDeApoyos_OrdenadasPorX1()
        base.AñadirCapa("Apoyos", 6, "Continuous", LineWeight.ByLayer)
        base.AñadirCapa("Otra", 1, "Continuous", LineWeight.ByLayer)
        Añadir(New Line(New Point3d(30, 0, 0), New Point3d(30, 12, 0)), "Apoyos")
        Añadir(New Line(New Point3d(40, 10, 0), New Point3d(5, 0, 0)), "Apoyos")
        Añadir(New Line(New Point3d(20, 0, 0), New Point3d(20, 8, 0)), "Apoyos")
        Añadir(New Line(New Point3d(1, 0, 0), New Point3d(1, 9, 0)), "Otra")
        Añadir(New Polyline(New Point2d(2, 0), New Point2d(2, 7)), "Apoyos")

        ' Of the five entities only the three lines on Apoyos are expected: the line on Otra at x
        ' 1 and the polyline on Apoyos at x 2 are left out, and the order 5, 20, 30 differs from
        ' the drawing order 30, 5, 20.
        Ejecutar("ALL" & vbLf, AddressOf plugin.SeleccionarApoyos)
        Assert.Equal({5.0, 20.0, 30.0}, plugin.apoyos.Select(Function(a) a.GetX1()))
        ' The line drawn from (40,10) to (5,0) is expected to give X1 5 and height 10, so neither
        ' value comes only from its start point.
        Assert.Equal({10.0, 8.0, 12.0}, plugin.apoyos.Select(Function(a) a.GetAltura()))
    End Sub

    <Fact>
    Public Sub LoadYUnloadEvravel_EnvianElMenuALaLineaDeComandosYRestauranLasVariables()
        Anfitrion.CargarEnsamblado(GetType(Plugin_Acad_Evravel.Plugin_Acad_Evravel).Assembly.Location)

        ' The console input feeds the host's command line with three commands, one per line.
        Dim salida = Ejecutar("loadEvravel" & vbLf & "unloadEvravel" & vbLf & "quit" & vbLf, AddressOf Anfitrion.LineaDeComandos)
        Assert.Contains("Archivo de menú: c:\windows\syswow64\evravel.cuix", salida)
        Assert.Contains("Grupo de menús: evravel", salida)
        Assert.Contains("(setvar ""FILEDIA"" 1)(princ)", salida)
        ' The variables are compared as Short values (1S); Assert.Equal then compares as Object,
        ' so an Integer 1 would not be equal.
        Assert.Equal(1S, Application.GetSystemVariable("CMDECHO"))
        Assert.Equal(1S, Application.GetSystemVariable("FILEDIA"))
    End Sub
End Class

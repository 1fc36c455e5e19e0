Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

'Las pruebas comparten la consola, el documento activo y las variables de sistema
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Ejecuta los comandos del plug-in como lo hace el anfitrión: el dibujo es el documento activo, las
''' preguntas se contestan por la consola y los diálogos con un temporizador que corre dentro de su bucle
''' modal.
''' </summary>
Public MustInherit Class PruebaConDibujo
    Protected ReadOnly base As New Database()
    Protected ReadOnly plugin As New Plugin_Acad_Evravel.Plugin_Acad_Evravel()
    'Texto de cada diálogo que se ha mostrado: el mensaje, o el título del formulario
    Protected ReadOnly dialogos As New List(Of String)

    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Application.DocumentManager.MdiActiveDocument = New Document(base)
    End Sub

    ''' <summary>
    ''' Ejecuta la acción con la entrada dada en la consola; cada diálogo que se abre se contesta con la
    ''' siguiente respuesta. Devuelve lo escrito en la consola.
    ''' </summary>
    Protected Function Ejecutar(entrada As String, accion As Action, ParamArray respuestas As Action(Of Form)()) As String
        Dim pendientes As New Queue(Of Action(Of Form))(respuestas)
        Dim atendidos As New HashSet(Of Form)
        Dim salida As New StringWriter()
        Dim consola = Console.Out
        Dim temporizador As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler temporizador.Tick,
            Sub()
                For Each formulario In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                    If formulario.Visible AndAlso atendidos.Add(formulario) Then
                        Dim etiqueta = formulario.Controls.Find("lError", True).Concat(formulario.Controls.Find("lInfo", True)).
                            Concat(formulario.Controls.Find("lReintento", True)).FirstOrDefault()
                        dialogos.Add(If(etiqueta Is Nothing, formulario.Text, etiqueta.Text))
                        Try
                            pendientes.Dequeue()(formulario)
                        Catch
                            'Sin respuesta, o una que no es para este diálogo: se cierra y la prueba falla al comparar
                            formulario.Close()
                        End Try
                    End If
                Next
            End Sub
        Console.SetIn(New StringReader(entrada))
        Console.SetOut(salida)
        temporizador.Start()
        Try
            accion()
        Finally
            temporizador.Dispose()
            Console.SetOut(consola)
        End Try
        Return salida.ToString()
    End Function

    Protected Shared Function Control(Of T As Control)(formulario As Form, nombre As String) As T
        Return CType(formulario.Controls.Find(nombre, True).Single(), T)
    End Function

    Protected Shared Function Pulsar(boton As String) As Action(Of Form)
        Return Sub(formulario) Control(Of Button)(formulario, boton).PerformClick()
    End Function

    'Acepta el diálogo de configuración con la capa dada
    Protected Shared Function AceptarConCapa(capa As String) As Action(Of Form)
        Return Sub(formulario)
                   Control(Of ComboBox)(formulario, "ListadoCapas").SelectedItem = capa
                   Pulsar("bAceptar")(formulario)
               End Sub
    End Function

    'Escribe la ruta en el diálogo de guardar de Mono y pulsa Save
    Protected Shared Function Guardar(ruta As String) As Action(Of Form)
        Return Sub(formulario)
                   Dim controles = Descendientes(formulario)
                   controles.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = ruta
                   controles.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
               End Sub
    End Function

    Private Shared Function Descendientes(padre As Control) As IEnumerable(Of Control)
        Return padre.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendientes(c)))
    End Function

    'Escribe en la caja de texto como lo haría el usuario: el texto y la tecla soltada
    Protected Shared Sub Teclear(formulario As Form, caja As String, texto As String)
        Dim cajaTexto = Control(Of TextBox)(formulario, caja)
        cajaTexto.Text = texto
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cajaTexto, {New KeyEventArgs(Keys.Enter)})
    End Sub

    Protected Function Añadir(entidad As Entity, capa As String) As String
        entidad.Layer = capa
        Return base.Add(entidad).ToString()
    End Function
End Class

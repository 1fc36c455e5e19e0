' Sustituto de la API gestionada de AutoCAD (Autodesk.AutoCAD.Runtime): no es AutoCAD, sólo los
' miembros que llama el plug-in.
Namespace Runtime

    ''' <summary>
    ''' Marca un método como comando; el anfitrión (Anfitrion) lo busca al cargar el ensamblado.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>
    ''' Clase de un objeto de la base de datos; DxfName es su nombre de tipo DXF.
    ''' </summary>
    Public Class RXClass
        Public ReadOnly Property DxfName As String

        Friend Sub New(dxfName As String)
            Me.DxfName = dxfName
        End Sub
    End Class

    ''' <summary>
    ''' Barra de progreso de la línea de comandos: aquí sólo escribe en la consola.
    ''' </summary>
    Public Class ProgressMeter
        Implements IDisposable

        Private limite As Integer
        Private pasos As Integer

        Public Sub SetLimit(max As Integer)
            limite = max
        End Sub

        Public Sub Start(displayString As String)
            pasos = 0
            Console.WriteLine(displayString)
        End Sub

        Public Sub MeterProgress()
            pasos += 1
        End Sub

        Public Sub [Stop]()
            Console.WriteLine(String.Format("{0} de {1} pasos.", pasos, limite))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

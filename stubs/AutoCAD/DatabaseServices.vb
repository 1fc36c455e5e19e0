' Sustituto de la API gestionada de AutoCAD (Autodesk.AutoCAD.DatabaseServices): no es AutoCAD, sólo
' los miembros que llama el plug-in y los que hacen falta para construir un dibujo en memoria. Los
' valores de las enumeraciones son los códigos DXF.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Colors

    Public Class Color
        Public ReadOnly Property ColorIndex As Short

        Public Sub New(colorIndex As Short)
            Me.ColorIndex = colorIndex
        End Sub
    End Class

End Namespace

Namespace DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum DxfCode
        Start = 0
        LayerName = 8
    End Enum

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    ''' <summary>
    ''' Grosor de línea en centésimas de milímetro (código DXF 370).
    ''' </summary>
    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight050 = 50
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Integer
        Public ReadOnly Property Value As Object

        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = typeCode
            Me.Value = value
        End Sub
    End Structure

    ''' <summary>
    ''' Identifica un objeto en su base de datos por su handle (el número que teclea el usuario).
    ''' </summary>
    Public Structure ObjectId
        Friend ReadOnly Base As Database
        Friend ReadOnly Handle As Long

        Friend Sub New(base As Database, handle As Long)
            Me.Base = base
            Me.Handle = handle
        End Sub

        ''' <summary>
        ''' Gives the handle in hexadecimal, unlike AutoCAD, whose ObjectId text is its internal id
        ''' in parentheses.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Hex(Handle)
        End Function
    End Structure

    Public MustInherit Class DBObject
        Private ReadOnly nombreDxf As String
        Friend id As ObjectId
        'Se cierra al terminar la transacción que lo abrió; abierto de nuevo, vuelve a poder leerse
        Friend cerrado As Boolean

        Protected Sub New(nombreDxf As String)
            Me.nombreDxf = nombreDxf
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return id
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return id.Base
            End Get
        End Property

        Public Function GetRXClass() As RXClass
            Return New RXClass(nombreDxf)
        End Function

        'Como en AutoCAD, la geometría de un objeto cerrado no se puede leer
        Friend Sub ComprobarAbierto()
            ' Only curve end points, length, vertex count, vertex reads and vertex enumeration
            ' call this check, so the members of Line, Arc, Circle, text, block references and
            ' layers stay readable after their transaction ends, unlike AutoCAD, where a closed
            ' object cannot be read.
            If cerrado Then Throw New InvalidOperationException("El objeto no está abierto: su transacción ha terminado.")
        End Sub

        'Los objetos que contienen otros (vértices) los registran en la base de datos a la vez
        Friend Overridable Sub RegistrarContenido()
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject

        Public Property Layer As String = "0"
        Public Property Linetype As String = "ByLayer"
        Public Property ColorIndex As Integer = 256
        Public Property Visible As Boolean = True

        Protected Sub New(nombreDxf As String)
            MyBase.New(nombreDxf)
        End Sub

        ''' <summary>
        ''' Layer takes any name in this stub, and a name with no layer fails only here, on the
        ''' dictionary lookup, whereas AutoCAD rejects an unknown layer name as soon as Layer is
        ''' set.
        ''' </summary>
        Public ReadOnly Property LayerId As ObjectId
            Get
                Return Database.capas(Layer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Parte común de las polilíneas: vértices rectos, extremos y longitud.
    ''' </summary>
    Public MustInherit Class Curve
        Inherits Entity

        Public Property Closed As Boolean

        Protected Sub New(nombreDxf As String)
            MyBase.New(nombreDxf)
        End Sub

        Friend MustOverride Function Puntos() As List(Of Point3d)

        Public ReadOnly Property StartPoint As Point3d
            Get
                ComprobarAbierto()
                Return Puntos()(0)
            End Get
        End Property

        Public ReadOnly Property EndPoint As Point3d
            Get
                ComprobarAbierto()
                Dim lista = Puntos()
                Return lista(lista.Count - 1)
            End Get
        End Property

        'Suma de los tramos rectos, más el de cierre si la polilínea está cerrada
        Public ReadOnly Property Length As Double
            Get
                ComprobarAbierto()
                Dim lista = Puntos()
                Dim longitud As Double = 0
                For i As Integer = 1 To lista.Count - 1
                    longitud += lista(i - 1).DistanceTo(lista(i))
                Next
                If Closed Then longitud += lista(lista.Count - 1).DistanceTo(lista(0))
                Return longitud
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Polilínea optimizada (LWPOLYLINE).
    ''' </summary>
    Public Class Polyline
        Inherits Curve

        Private ReadOnly vertices As New List(Of Point2d)

        Public Sub New(ParamArray vertices As Point2d())
            MyBase.New("LWPOLYLINE")
            Me.vertices.AddRange(vertices)
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                ComprobarAbierto()
                Return vertices.Count
            End Get
        End Property

        Public Function GetPoint2dAt(index As Integer) As Point2d
            ComprobarAbierto()
            Return vertices(index)
        End Function

        Friend Overrides Function Puntos() As List(Of Point3d)
            Return vertices.ConvertAll(Function(p) New Point3d(p.X, p.Y, 0))
        End Function
    End Class

    Public MustInherit Class Vertex
        Inherits Entity

        Public ReadOnly Property Position As Point3d

        Protected Sub New(position As Point3d)
            MyBase.New("VERTEX")
            Me.Position = position
        End Sub
    End Class

    Public Class Vertex2d
        Inherits Vertex

        Public Sub New(position As Point3d)
            MyBase.New(position)
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Vertex

        Public Sub New(position As Point3d)
            MyBase.New(position)
        End Sub
    End Class

    ''' <summary>
    ''' Polilínea (POLYLINE) cuyos vértices son objetos de la base de datos; se recorre por sus ObjectId.
    ''' </summary>
    Public MustInherit Class PolilineaConVertices
        Inherits Curve
        Implements IEnumerable

        Protected ReadOnly vertices As New List(Of Vertex)

        Protected Sub New()
            MyBase.New("POLYLINE")
        End Sub

        Friend Overrides Sub RegistrarContenido()
            For Each vertice In vertices
                Database.Registrar(vertice)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ComprobarAbierto()
            Return vertices.ConvertAll(Function(v) v.ObjectId).GetEnumerator()
        End Function

        Friend Overrides Function Puntos() As List(Of Point3d)
            Return vertices.ConvertAll(Function(v) v.Position)
        End Function
    End Class

    Public Class Polyline2d
        Inherits PolilineaConVertices

        Public Sub New(ParamArray posiciones As Point3d())
            For Each posicion In posiciones
                vertices.Add(New Vertex2d(posicion))
            Next
        End Sub
    End Class

    Public Class Polyline3d
        Inherits PolilineaConVertices

        Public Sub New(ParamArray posiciones As Point3d())
            For Each posicion In posiciones
                vertices.Add(New PolylineVertex3d(posicion))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Line, Arc and Circle derive from Entity here, not from Curve as in AutoCAD, so a TypeOf test
    ''' for Curve is false for them and they have no Length.
    ''' </summary>
    Public Class Line
        Inherits Entity

        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d

        Public Sub New(puntoInicial As Point3d, puntoFinal As Point3d)
            MyBase.New("LINE")
            StartPoint = puntoInicial
            EndPoint = puntoFinal
        End Sub
    End Class

    Public Class Arc
        Inherits Entity

        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double

        'Ángulos en radianes, en sentido antihorario desde el eje X
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            MyBase.New("ARC")
            Me.Center = center
            Me.Radius = radius
            Me.StartAngle = startAngle
            Me.EndAngle = endAngle
        End Sub

        Public ReadOnly Property StartPoint As Point3d
            Get
                Return PuntoEnAngulo(StartAngle)
            End Get
        End Property

        Public ReadOnly Property EndPoint As Point3d
            Get
                Return PuntoEnAngulo(EndAngle)
            End Get
        End Property

        Private Function PuntoEnAngulo(angulo As Double) As Point3d
            Return New Point3d(Center.X + Radius * Math.Cos(angulo), Center.Y + Radius * Math.Sin(angulo), Center.Z)
        End Function
    End Class

    Public Class Circle
        Inherits Entity

        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double

        Public Sub New(center As Point3d, radius As Double)
            MyBase.New("CIRCLE")
            Me.Center = center
            Me.Radius = radius
        End Sub
    End Class

    Public Class DBText
        Inherits Entity

        Public Property TextString As String = ""
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double = 1
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double
        Public Property Oblique As Double
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase

        Public Sub New()
            MyBase.New("TEXT")
        End Sub
    End Class

    Public Class MText
        Inherits Entity

        Public Property Text As String = ""
        Public Property Width As Double
        Public Property Location As Point3d
        Public Property Rotation As Double
        Public Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft

        Public Sub New()
            MyBase.New("MTEXT")
        End Sub
    End Class

    Public Class BlockReference
        Inherits Entity

        Public ReadOnly Property Position As Point3d
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public Property ScaleFactors As New Scale3d(1, 1, 1)
        Public Property Rotation As Double

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            MyBase.New("INSERT")
            Me.Position = position
            Me.BlockTableRecord = blockTableRecord
        End Sub

        'Nombre del bloque al que hace referencia
        Public ReadOnly Property Name As String
            Get
                Return CType(BlockTableRecord.Base.objetos(BlockTableRecord.Handle), BlockTableRecord).Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Definición de bloque: se recorre por los ObjectId de sus entidades.
    ''' </summary>
    Public Class BlockTableRecord
        Inherits DBObject
        Implements IEnumerable

        Private ReadOnly entidades As New List(Of ObjectId)
        Public Property Name As String = ""
        Public Property Origin As Point3d

        Public Sub New()
            MyBase.New("BLOCK_RECORD")
        End Sub

        'El bloque ha de estar ya en la base de datos
        Public Function AppendEntity(entidad As Entity) As ObjectId
            ' Registers the entity in the database at once and does not check that the block is
            ' open for write; in AutoCAD the new entity must also be added to the transaction with
            ' AddNewlyCreatedDBObject.
            entidades.Add(Database.Registrar(entidad))
            Return entidad.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return entidades.GetEnumerator()
        End Function
    End Class

    Public Class LayerTableRecord
        Inherits DBObject

        Public Property Name As String = ""
        Public Property Color As New Colors.Color(7)
        Public Property LinetypeObjectId As ObjectId
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault

        Public Sub New()
            MyBase.New("LAYER")
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits DBObject

        Public Property Name As String = ""

        Public Sub New()
            MyBase.New("LTYPE")
        End Sub
    End Class

    ''' <summary>
    ''' Base de datos de un dibujo, en memoria. Nace con el tipo de línea Continuous y la capa 0.
    ''' </summary>
    Public Class Database
        Friend ReadOnly objetos As New Dictionary(Of Long, DBObject)
        Friend ReadOnly capas As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly tiposLinea As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly espacioModelo As New List(Of ObjectId)
        Private siguienteHandle As Long = &H20
        Public ReadOnly Property TransactionManager As New TransactionManager(Me)

        Public Sub New()
            ' Only layer 0 and linetype Continuous are created; a default AutoCAD database also
            ' holds the ByLayer and ByBlock linetypes and the model-space and paper-space block
            ' records, none of which exist here, so model-space entities are kept in a plain list.
            AñadirCapa("0", 7, "Continuous", LineWeight.ByLineWeightDefault)
        End Sub

        ''' <summary>
        ''' Añade una capa; su tipo de línea se crea la primera vez que se nombra.
        ''' </summary>
        Public Function AñadirCapa(nombre As String, indiceColor As Short, tipoLinea As String, grosor As LineWeight) As ObjectId
            If Not tiposLinea.ContainsKey(tipoLinea) Then tiposLinea(tipoLinea) = Add(New LinetypeTableRecord With {.Name = tipoLinea})
            Return Add(New LayerTableRecord With {.Name = nombre, .Color = New Colors.Color(indiceColor), .LinetypeObjectId = tiposLinea(tipoLinea), .LineWeight = grosor})
        End Function

        ''' <summary>
        ''' Añade un objeto al dibujo: las entidades van al espacio modelo y las capas a la tabla de capas.
        ''' </summary>
        Public Function Add(objeto As DBObject) As ObjectId
            Registrar(objeto)
            If TypeOf objeto Is Entity Then espacioModelo.Add(objeto.ObjectId)
            If TypeOf objeto Is LayerTableRecord Then capas(CType(objeto, LayerTableRecord).Name) = objeto.ObjectId
            Return objeto.ObjectId
        End Function

        'Las entidades del espacio modelo, en el orden en que se añadieron
        Friend Function EntidadesEspacioModelo() As IEnumerable(Of Entity)
            Return espacioModelo.Select(Function(id) CType(objetos(id.Handle), Entity))
        End Function

        Friend Function Registrar(objeto As DBObject) As ObjectId
            objeto.id = New ObjectId(Me, siguienteHandle)
            objetos(siguienteHandle) = objeto
            siguienteHandle += 1
            objeto.RegistrarContenido()
            Return objeto.ObjectId
        End Function
    End Class

    Public Class TransactionManager
        Private ReadOnly base As Database

        Friend Sub New(base As Database)
            Me.base = base
        End Sub

        Public Function StartTransaction() As Transaction
            Return New Transaction(base)
        End Function
    End Class

    ''' <summary>
    ''' Los objetos se modifican en memoria al momento; Commit no tiene nada más que hacer. Al terminar,
    ''' cierra los objetos que abrió.
    ''' </summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly base As Database
        Private ReadOnly abiertos As New List(Of DBObject)

        Friend Sub New(base As Database)
            Me.base = base
        End Sub

        ''' <summary>
        ''' The mode is ignored, so an object opened ForRead can still be changed, unlike AutoCAD,
        ''' which throws on a change to an object that is not open for write.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            If id.Base IsNot base OrElse Not base.objetos.ContainsKey(id.Handle) Then
                Throw New ArgumentException("El objeto no pertenece a esta base de datos.")
            End If
            Dim objeto = base.objetos(id.Handle)
            objeto.cerrado = False
            abiertos.Add(objeto)
            Return objeto
        End Function

        Public Sub Commit()
        End Sub

        ''' <summary>
        ''' Changes stay even when Commit was never called, unlike AutoCAD, where disposing an
        ''' uncommitted transaction aborts it and undoes its changes.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each objeto In abiertos
                objeto.cerrado = True
            Next
        End Sub
    End Class

End Namespace

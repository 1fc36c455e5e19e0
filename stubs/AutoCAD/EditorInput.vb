' Sustituto de la API gestionada de AutoCAD (Autodesk.AutoCAD.EditorInput): no es AutoCAD, sólo los
' miembros que llama el plug-in. El usuario contesta en la consola, como en la línea de comandos de
' AutoCAD: el handle de una entidad, ALL o varios handles, o un punto x,y[,z]; una línea vacía cancela.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace EditorInput

    Public Enum PromptStatus
        None
        OK
        Cancel
        [Error]
    End Enum

    Public Class PromptOptions
        Public Property Message As String

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions

        Friend mensajeRechazo As String = ""
        Friend ReadOnly clasesPermitidas As New Dictionary(Of Type, Boolean)
        ''' <summary>
        ''' Stored but never read: AutoCAD rejects entities on locked layers when this is False,
        ''' while this stub accepts any entity whatever the value.
        ''' </summary>
        Public Property AllowObjectOnLockedLayer As Boolean

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub SetRejectMessage(message As String)
            mensajeRechazo = message
        End Sub

        'exactMatch False admite también las clases derivadas
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            ' Accepted in any order here, whereas AutoCAD throws if AddAllowedClass is called
            ' before SetRejectMessage.
            clasesPermitidas(type) = exactMatch
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus

        Friend Sub New(status As PromptStatus)
            Me.Status = status
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult

        Public ReadOnly Property ObjectId As ObjectId

        Friend Sub New(status As PromptStatus, Optional objectId As ObjectId = Nothing)
            MyBase.New(status)
            Me.ObjectId = objectId
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult

        Public ReadOnly Property Value As Point3d

        Friend Sub New(status As PromptStatus, Optional value As Point3d = Nothing)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult

        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, Optional value As SelectionSet = Nothing)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' Condiciones que ha de cumplir cada entidad: DxfCode.Start admite una lista de tipos DXF separados
    ''' por comas y DxfCode.LayerName un nombre de capa.
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly valores As TypedValue()

        Public Sub New(value As TypedValue())
            valores = value
        End Sub

        Friend Function Cumple(entidad As Entity) As Boolean
            For Each valor In valores
                ' The type list is split on commas and matched exactly, without the wildcard
                ' patterns AutoCAD accepts in filter values, and any DXF code other than these two
                ' is ignored, so it lets every entity through.
                Select Case valor.TypeCode
                    Case DxfCode.Start
                        Dim tipos = CStr(valor.Value).ToUpperInvariant().Split(","c)
                        If Not tipos.Contains(entidad.GetRXClass().DxfName) Then Return False
                    Case DxfCode.LayerName
                        If Not String.Equals(CStr(valor.Value), entidad.Layer, StringComparison.OrdinalIgnoreCase) Then Return False
                End Select
            Next
            Return True
        End Function
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId

        Friend Sub New(objectId As ObjectId)
            Me.ObjectId = objectId
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable

        Private ReadOnly ids As ObjectId()

        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return ids.Length
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return CType(ids.Clone(), ObjectId())
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return ids.Select(Function(id) New SelectedObject(id)).GetEnumerator()
        End Function
    End Class

    Public Class Editor
        Private ReadOnly documento As Document

        Friend Sub New(documento As Document)
            Me.documento = documento
        End Sub

        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub

        'Entidad del espacio modelo cuyo handle (hexadecimal) se ha tecleado, o Nothing
        Private Function BuscarEntidad(handle As String) As Entity
            Dim numero As Long
            If Not Long.TryParse(handle, NumberStyles.HexNumber, CultureInfo.InvariantCulture, numero) Then Return Nothing
            Return documento.Database.EntidadesEspacioModelo().FirstOrDefault(Function(e) e.ObjectId.Handle = numero)
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Console.Write(options.Message & ": ")
                Dim texto = documento.LeerEntrada()
                If String.IsNullOrWhiteSpace(texto) Then Return New PromptEntityResult(PromptStatus.Cancel)
                Dim entidad = BuscarEntidad(texto.Trim())
                If entidad Is Nothing Then
                    Console.WriteLine("*Designación no válida*")
                ElseIf options.clasesPermitidas.Count > 0 AndAlso Not options.clasesPermitidas.Any(
                        Function(c) If(c.Value, entidad.GetType() Is c.Key, c.Key.IsInstanceOfType(entidad))) Then
                    Console.WriteLine(options.mensajeRechazo)
                Else
                    Return New PromptEntityResult(PromptStatus.OK, entidad.ObjectId)
                End If
            Loop
        End Function

        'ALL designa todo el espacio modelo; si no, los handles separados por espacios o comas
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Console.Write(vbLf & "Designe objetos (ALL o handles): ")
            Dim texto = If(documento.LeerEntrada(), "").Trim()
            Dim entidades As IEnumerable(Of Entity)
            If texto.Equals("ALL", StringComparison.OrdinalIgnoreCase) Then
                entidades = documento.Database.EntidadesEspacioModelo()
            Else
                entidades = texto.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(AddressOf BuscarEntidad).Where(Function(e) e IsNot Nothing)
            End If
            Dim ids = entidades.Where(AddressOf filter.Cumple).Select(Function(e) e.ObjectId).Distinct().ToArray()
            If ids.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Console.Write(options.Message)
                Dim texto = documento.LeerEntrada()
                If String.IsNullOrWhiteSpace(texto) Then Return New PromptPointResult(PromptStatus.Cancel)
                Dim coordenadas = texto.Split(","c)
                Dim valores(2) As Double
                Dim correcto = coordenadas.Length = 2 OrElse coordenadas.Length = 3
                For i As Integer = 0 To coordenadas.Length - 1
                    correcto = correcto AndAlso Double.TryParse(coordenadas(i), NumberStyles.Float, CultureInfo.InvariantCulture, valores(i))
                Next
                If correcto Then Return New PromptPointResult(PromptStatus.OK, New Point3d(valores(0), valores(1), valores(2)))
                Console.WriteLine("Se requiere un punto x,y o x,y,z.")
            Loop
        End Function
    End Class

End Namespace

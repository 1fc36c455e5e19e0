' Sustituto de la API gestionada de AutoCAD (Autodesk.AutoCAD.Geometry): no es AutoCAD, sólo los
' miembros que llama el plug-in.
Namespace Geometry

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Function DistanceTo(punto As Point3d) As Double
            Return Math.Sqrt((punto.X - X) ^ 2 + (punto.Y - Y) ^ 2 + (punto.Z - Z) ^ 2)
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    ''' <summary>
    ''' This stub exposes the factors as X, Y and Z, while AutoCAD's Scale3d names them XFactor,
    ''' YFactor and ZFactor.
    ''' </summary>
    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

End Namespace

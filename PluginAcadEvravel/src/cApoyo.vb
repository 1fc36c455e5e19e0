''' <summary>
''' Holds two points ordered so that point 1 has the smaller y, plus their vertical distance as the
''' height. The constructor sets all five fields, while each setter changes one value without
''' reordering the points or recomputing the height.
''' </summary>
Public Class cApoyo

    Private dx1 As Double
    Private dx2 As Double
    Private dy1 As Double
    Private dy2 As Double
    Private daltura As Double


    Function GetX1() As Double
        Return dx1
    End Function

    Sub SetX1(ByVal x As Double)
        dx1 = x
    End Sub
    Function GetX2() As Double
        Return dx2
    End Function

    Sub Setx2(ByVal x As Double)
        dx2 = x
    End Sub
    Function Gety1() As Double
        Return dy1
    End Function

    Sub Sety1(ByVal x As Double)
        dy1 = x
    End Sub
    Function Gety2() As Double
        Return dy2
    End Function

    Sub Sety2(ByVal x As Double)
        dy2 = x
    End Sub

    Function GetAltura() As Double
        Return daltura
    End Function

    Sub SetAltura(ByVal h As Double)
        daltura = h
    End Sub

    Public Sub New(ByVal x1 As Double, _
                   ByVal y1 As Double, _
                   ByVal x2 As Double, _
                   ByVal y2 As Double)

        ' Equal y values take the swap branch, so (0,5) and (3,5) store x1=3, x2=0.
        If y1 < y2 Then
            SetX1(x1)
            Setx2(x2)
            Sety1(y1)
            Sety2(y2)
        Else
            SetX1(x2)
            Setx2(x1)
            Sety1(y2)
            Sety2(y1)
        End If

        ' Both branches give the same height, e.g. y1=7, y2=2 gives 5.
        SetAltura(Math.Abs(y2 - y1))
    End Sub

End Class

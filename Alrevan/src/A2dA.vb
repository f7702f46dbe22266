Option Strict Off
Option Explicit On

''' <summary>
''' Intersection - 2 Angles + Distance: the point right of the base A-B seen from A at the angle
''' at A (clockwise from B) and from the base's end at the angle at B.
''' </summary>
Partial Friend Class A2dA
    Protected Overrides Sub Compute()
        Dim az As Double = Azimuth(A.X, A.Y, B.X, B.Y), a1 As Double = Ang(Alfa), b1 As Double = Ang(Beta)
        Dim baseLength As Double = If(Trim(Dis.Text) = "", geom.dist(A.X, A.Y, B.X, B.Y), Num(Dis))
        If Math.Abs(Math.Sin(a1 + b1)) < 0.000000001 Then Exit Sub
        Dim x, y As Double
        Polar(A.X, A.Y, az + a1, baseLength * Math.Sin(b1) / Math.Sin(a1 + b1), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Arc - Center + 1 Point: the point an arc length from the given point on the circle round the centre.</summary>
Partial Friend Class LoccirA
    Protected Overrides Sub Compute()
        Dim r As Double = geom.dist(C.X, C.Y, A.X, A.Y), x, y As Double
        If r = 0 Then Exit Sub
        Dim angle As Double = Num(Arc) / r
        Polar(C.X, C.Y, Azimuth(C.X, C.Y, A.X, A.Y) + angle, r, x, y)
        Out("Radius", makeC(r))
        Out("Central angle", AngleOut(Math.Abs(angle)))
        Out("Chord", makeC(geom.dist(A.X, A.Y, x, y)))
        OutPoint("Point", x, y)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Locate Point by Angle: the point a distance from the station at the angle clockwise from the backsight.</summary>
Partial Friend Class LocangA
    Protected Overrides Sub Compute()
        Dim x, y As Double
        Polar(S.X, S.Y, Azimuth(S.X, S.Y, B.X, B.Y) + Ang(Alfa), Num(Dis), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

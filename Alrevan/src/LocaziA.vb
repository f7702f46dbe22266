Option Strict Off
Option Explicit On

''' <summary>Locate Point by Azimuth: the point a distance from the given point along the azimuth.</summary>
Partial Friend Class LocaziA
    Protected Overrides Sub Compute()
        Dim x, y As Double
        Polar(A.X, A.Y, Ang(Az), Num(Dis), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

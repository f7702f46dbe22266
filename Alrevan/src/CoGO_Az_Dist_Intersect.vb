Option Strict Off
Option Explicit On

''' <summary>Azimuth Distance Intersection: the points on the azimuth from A at the given distance from B.</summary>
Partial Friend Class CoGO_Az_Dist_Intersect
    Protected Overrides Sub Compute()
        Dim xa, ya, xb, yb As Double
        Dim n As Integer = LineCircle(A.X, A.Y, Ang(Az), B.X, B.Y, Num(Dis), xa, ya, xb, yb)
        If n > 0 Then OutPoint("Point 1", xa, ya)
        If n > 1 Then OutPoint("Point 2", xb, yb)
    End Sub
End Class

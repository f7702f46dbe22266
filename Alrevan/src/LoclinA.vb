Option Strict Off
Option Explicit On

''' <summary>Locate Point On Line: the point a distance from the start toward the end.</summary>
Partial Friend Class LoclinA
    Protected Overrides Sub Compute()
        Dim x, y As Double
        If geom.dist(A.X, A.Y, B.X, B.Y) = 0 Then Exit Sub
        geom.PointOnLine(Nothing, A.X, A.Y, B.X, B.Y, Num(Dis), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

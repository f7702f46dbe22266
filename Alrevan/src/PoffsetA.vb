Option Strict Off
Option Explicit On

''' <summary>Offset On Line: station (from the line's start) and offset (+ right) of the point, and its foot on the line.</summary>
Partial Friend Class PoffsetA
    Protected Overrides Sub Compute()
        Dim d As Double = geom.dist(A.X, A.Y, B.X, B.Y), x, y As Double
        If d = 0 Then Exit Sub
        geom.PointOffset(A.X, A.Y, B.X, B.Y, P.X, P.Y, x, y)
        Out("Station", makeC(((B.X - A.X) * (P.X - A.X) + (B.Y - A.Y) * (P.Y - A.Y)) / d))
        Out("Offset", makeC(((B.Y - A.Y) * (P.X - A.X) - (B.X - A.X) * (P.Y - A.Y)) / d))
        OutPoint("Foot on line", x, y)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Intersection - 2 Distances: the points at the given distances from A and from B.</summary>
Partial Friend Class ArcarcA
    Protected Overrides Sub Compute()
        Dim xa, ya, xb, yb As Double
        Dim n As Integer = CircleCircle(A.X, A.Y, Num(DA), B.X, B.Y, Num(DB), xa, ya, xb, yb)
        If n > 0 Then OutPoint("Right of A-B", xa, ya)
        If n > 1 Then OutPoint("Left of A-B", xb, yb)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Tangents: where the tangents from the point touch the circle round the centre.</summary>
Partial Friend Class TangentsA
    Protected Overrides Sub Compute()
        Dim d As Double = geom.dist(P.X, P.Y, C.X, C.Y), xa, ya, xb, yb As Double
        ' The touching points see the point and the centre at a right angle: they lie on the circle
        ' over P-C as diameter too.
        Dim n As Integer = CircleCircle(C.X, C.Y, Num(R), (P.X + C.X) / 2, (P.Y + C.Y) / 2, d / 2, xa, ya, xb, yb)
        If n = 0 Then Exit Sub
        Out("Tangent length", makeC(geom.dist(P.X, P.Y, xa, ya)))
        OutPoint("Tangent point 1", xa, ya)
        If n > 1 Then OutPoint("Tangent point 2", xb, yb)
    End Sub
End Class

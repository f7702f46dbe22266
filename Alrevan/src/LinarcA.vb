Option Strict Off
Option Explicit On

''' <summary>Intersection - Line-Arc: where the line from-to crosses the circle round the centre.</summary>
Partial Friend Class LinarcA
    Protected Overrides Sub Compute()
        Dim xa, ya, xb, yb As Double
        Dim n As Integer = LineCircle(A.X, A.Y, Azimuth(A.X, A.Y, B.X, B.Y), C.X, C.Y, Num(R), xa, ya, xb, yb)
        If n > 0 Then OutPoint("Point 1", xa, ya)
        If n > 1 Then OutPoint("Point 2", xb, yb)
    End Sub
End Class

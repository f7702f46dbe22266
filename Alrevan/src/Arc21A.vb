Option Strict Off
Option Explicit On

''' <summary>Arc - 2 Points: the centre of the arc of the given radius from start to end (centre right of the chord for a positive radius).</summary>
Partial Friend Class Arc21A
    Protected Overrides Sub Compute()
        Dim r As Double = Num(Me.R), xa, ya, xb, yb As Double
        If CircleCircle(A.X, A.Y, Math.Abs(r), B.X, B.Y, Math.Abs(r), xa, ya, xb, yb) = 0 Then Exit Sub
        Dim angle As Double = 2 * Math.Asin(Math.Min(geom.dist(A.X, A.Y, B.X, B.Y) / (2 * Math.Abs(r)), 1))
        Out("Central angle", AngleOut(angle))
        Out("Arc length", makeC(Math.Abs(r) * angle))
        If r > 0 Then OutPoint("Center", xa, ya) Else OutPoint("Center", xb, yb)
    End Sub
End Class

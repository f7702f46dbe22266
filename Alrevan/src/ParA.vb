Option Strict Off
Option Explicit On

''' <summary>Parallel Lines: the line moved sideways by the offset (+ right); its ends and the line in the drawing.</summary>
Partial Friend Class ParA
    Protected Overrides Sub Compute()
        Dim dir, x1, y1, x2, y2 As Object
        If geom.dist(A.X, A.Y, B.X, B.Y) = 0 Then Exit Sub
        geom.parallels(dir, A.X, A.Y, B.X, B.Y, -Num(Offs), x1, y1, x2, y2)
        OutPoint("From", x1, y1)
        OutPoint("To", x2, y2)
        DrawLine(x1, y1, x2, y2)
    End Sub
End Class

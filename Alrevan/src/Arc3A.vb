Option Strict Off
Option Explicit On

''' <summary>Arc - 3 Points: centre, radius and length of the arc from start through middle to end.</summary>
Partial Friend Class Arc3A
    Protected Overrides Sub Compute()
        Dim cx, cy, r As Double
        Circle3Points(A.X, A.Y, B.X, B.Y, C.X, C.Y, cx, cy, r)
        If r = 0 Then Exit Sub
        Dim a1 As Double = Azimuth(cx, cy, A.X, A.Y)
        Dim sweep As Double = Norm(Azimuth(cx, cy, C.X, C.Y) - a1)
        ' The arc runs from start to end by the side the middle point is on.
        If Norm(Azimuth(cx, cy, B.X, B.Y) - a1) > sweep Then sweep = 2 * Math.PI - sweep
        Out("Radius", makeC(r))
        Out("Central angle", AngleOut(sweep))
        Out("Arc length", makeC(r * sweep))
        OutPoint("Center", cx, cy)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Area: area and perimeter of the polygon of the listed points, in their order.</summary>
Partial Friend Class comareaA
    Protected Overrides Sub Compute()
        Dim pts As Ebordertype = ListedPoints(Plist)
        If pts.num < 3 Then Exit Sub
        Dim x(pts.num) As Double, y(pts.num) As Double, perimeter As Double
        For i As Integer = 1 To pts.num
            x(i) = pts.points(i).X : y(i) = pts.points(i).Y
            perimeter += geom.dist(x(i), y(i), pts.points(If(i = pts.num, 1, i + 1)).X, pts.points(If(i = pts.num, 1, i + 1)).Y)
        Next
        Out("Points", CStr(pts.num))
        Out("Area", makestring(geom.polygonarea(Nothing, x, y, pts.num)))
        Out("Perimeter", makeC(perimeter))
    End Sub
End Class

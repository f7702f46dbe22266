Option Strict Off
Option Explicit On

''' <summary>Continuous Distance: each leg's distance and azimuth along the listed points, and the running total.</summary>
Partial Friend Class CondisA
    Protected Overrides Sub Compute()
        Dim pts As Ebordertype = ListedPoints(Plist), total As Double
        For i As Integer = 2 To pts.num
            With pts.points(i - 1)
                Dim d As Double = geom.dist(.X, .Y, pts.points(i).X, pts.points(i).Y)
                total += d
                Out(.Name & "-" & pts.points(i).Name, makeC(d) & "  " & AngleOut(Azimuth(.X, .Y, pts.points(i).X, pts.points(i).Y)) & "  " & makeC(total))
            End With
        Next
        If pts.num > 1 Then Out("Total", makeC(total))
    End Sub
End Class

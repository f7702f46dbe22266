Option Strict Off
Option Explicit On

''' <summary>Ladder Table: for each listed point, the angle from the backsight and the distance from the station, for staking out.</summary>
Partial Friend Class CoGO_Ladder_Table
    Protected Overrides Sub Compute()
        Dim pts As Ebordertype = ListedPoints(Plist)
        Dim az0 As Double = Azimuth(S.X, S.Y, B.X, B.Y)
        For i As Integer = 1 To pts.num
            With pts.points(i)
                Out(.Name, AngleOut(Norm(Azimuth(S.X, S.Y, .X, .Y) - az0)) & "  " & makeC(geom.dist(S.X, S.Y, .X, .Y)))
            End With
        Next
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Distance And Angle: the distances from the station and the angle from backsight to foresight.</summary>
Partial Friend Class DisanA
    Protected Overrides Sub Compute()
        Out("Distance to backsight", makeC(geom.dist(S.X, S.Y, B.X, B.Y)))
        Out("Distance to foresight", makeC(geom.dist(S.X, S.Y, F.X, F.Y)))
        Out("Angle", AngleOut(Norm(Azimuth(S.X, S.Y, F.X, F.Y) - Azimuth(S.X, S.Y, B.X, B.Y))))
    End Sub
End Class

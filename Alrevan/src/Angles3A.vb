Option Strict Off
Option Explicit On

''' <summary>Intersection - 3 Angles: the station (resection) from the circle readings to three known points.</summary>
Partial Friend Class Angles3A
    Protected Overrides Sub Compute()
        Dim x, y As Double
        If Resection(A.X, A.Y, B.X, B.Y, C.X, C.Y, Norm(Ang(RB) - Ang(RA)), Norm(Ang(RC) - Ang(RB)), x, y) Then OutPoint("Station", x, y)
    End Sub
End Class

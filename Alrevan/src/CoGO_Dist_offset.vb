Option Strict Off
Option Explicit On

''' <summary>Distance and Offset: the point a distance along an azimuth from the start and an offset square to it.</summary>
Partial Friend Class CoGO_Dist_offset
    Protected Overrides Sub Compute()
        Dim x, y As Double
        DistOffset(A.X, A.Y, Ang(Az), Num(Dis), Num(Offs), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

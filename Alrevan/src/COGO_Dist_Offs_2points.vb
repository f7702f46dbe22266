Option Strict Off
Option Explicit On

''' <summary>Distance - 2 points and offset: the point a distance along the line start-toward and an offset square to it.</summary>
Partial Friend Class COGO_Dist_Offs_2points
    Protected Overrides Sub Compute()
        Dim x, y As Double
        DistOffset(A.X, A.Y, Azimuth(A.X, A.Y, B.X, B.Y), Num(Dis), Num(Offs), x, y)
        OutPoint("Point", x, y)
    End Sub
End Class

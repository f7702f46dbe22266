Option Strict Off
Option Explicit On

''' <summary>Coordinate Difference: the point at dX, dY from the given point.</summary>
Partial Friend Class CoGO_Off_from_point
    Protected Overrides Sub Compute()
        OutPoint("Point", A.X + Num(DX), A.Y + Num(DY))
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Intersection - Line-Line: where line 1 crosses line 2 (nothing for parallel lines).</summary>
Partial Friend Class LinlinA
    Protected Overrides Sub Compute()
        Dim parallel As Object = False, x As Object = 0, y As Object = 0
        geom.LineLine(parallel, A.X, A.Y, B.X, B.Y, C.X, C.Y, D.X, D.Y, x, y)
        If Not parallel Then OutPoint("Point", x, y)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Offset Intersection: where the two lines cross after each is moved sideways by its offset.</summary>
Partial Friend Class CoGO_Off_Inter
    Protected Overrides Sub Compute()
        Dim az1 As Double = Azimuth(A.X, A.Y, B.X, B.Y), az2 As Double = Azimuth(C.X, C.Y, D.X, D.Y)
        Dim o1 As Double = Num(Me.O1), o2 As Double = Num(Me.O2), ax, ay, bx, by, cx, cy, dx, dy As Double
        DistOffset(A.X, A.Y, az1, 0, o1, ax, ay) : DistOffset(B.X, B.Y, az1, 0, o1, bx, by)
        DistOffset(C.X, C.Y, az2, 0, o2, cx, cy) : DistOffset(D.X, D.Y, az2, 0, o2, dx, dy)
        Dim parallel As Object = False, x As Object = 0, y As Object = 0
        geom.LineLine(parallel, ax, ay, bx, by, cx, cy, dx, dy, x, y)
        If Not parallel Then OutPoint("Point", x, y)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Arc - 3 Outside Points: the arc of the given radius fitted between the line back-PI and the line
''' PI-ahead: tangent points, centre, tangent length, arc length and external distance.
''' </summary>
Partial Friend Class ArcA
    Protected Overrides Sub Compute()
        Dim rad As Double = Math.Abs(Num(R))
        Dim az1 As Double = Azimuth(A.X, A.Y, V.X, V.Y), az2 As Double = Azimuth(V.X, V.Y, B.X, B.Y)
        Dim turn As Double = Norm(az2 - az1)
        If turn > Math.PI Then turn -= 2 * Math.PI
        If Math.Abs(turn) < 0.000001 Or Math.PI - Math.Abs(turn) < 0.000001 Or rad = 0 Then Exit Sub
        Dim t As Double = rad * Math.Tan(Math.Abs(turn) / 2), x1, y1, x2, y2, cx, cy As Double
        Polar(V.X, V.Y, az1 + Math.PI, t, x1, y1)
        Polar(V.X, V.Y, az2, t, x2, y2)
        Polar(x1, y1, az1 + Math.Sign(turn) * Math.PI / 2, rad, cx, cy)
        Out("Deflection", AngleOut(Math.Abs(turn)) & If(turn > 0, " R", " L"))
        Out("Tangent", makeC(t))
        Out("Arc length", makeC(rad * Math.Abs(turn)))
        Out("External", makeC(rad / Math.Cos(turn / 2) - rad))
        OutPoint("Tangent point 1", x1, y1)
        OutPoint("Tangent point 2", x2, y2)
        OutPoint("Center", cx, cy)
    End Sub
End Class

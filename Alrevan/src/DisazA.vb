Option Strict Off
Option Explicit On

''' <summary>Distance And Azimuth: distance, azimuth and coordinate differences from one point to another.</summary>
Partial Friend Class DisazA
    Protected Overrides Sub Compute()
        Dim d, az As Object
        DistanceAz(Nothing, angleunits, A.X, A.Y, B.X, B.Y, d, az, True)
        Out("Distance", makeC(d))
        Out("Azimuth", az)
        Out("dX", makeC(B.X - A.X))
        Out("dY", makeC(B.Y - A.Y))
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Arc Segment: length, height and central angle of the arc of the given radius on the chord, and its middle point.</summary>
Partial Friend Class ArcsegA
    Protected Overrides Sub Compute()
        Dim rad As Double = Num(R), length, height, angle, x, y, chord, ca As Object
        If rad = 0 Then Exit Sub
        geom.arcsegment(Nothing, A.X, A.Y, B.X, B.Y, rad, length, height, angle, Nothing, Nothing)
        geom.onarc(A.X, A.Y, B.X, B.Y, rad, length / 2, x, y, chord, ca)
        Out("Arc length", makeC(length))
        Out("Height", makeC(height))
        Out("Central angle", AngleOut(angle))
        OutPoint("Middle of arc", x, y)
    End Sub
End Class

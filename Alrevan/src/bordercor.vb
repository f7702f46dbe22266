Option Strict Off
Option Explicit On

''' <summary>Coordinate transforms of the drawn outlines.</summary>
Module bordercor
    ''' <summary>
    ''' The point reached from (x0, y0) by going Along in the direction Angle (radians from +X) and
    ''' Across to its left.
    ''' </summary>
    Public Sub trans2(ByVal x0 As Double, ByVal y0 As Double, ByVal Along As Double, ByVal Across As Double, ByVal Angle As Double, ByRef X As Object, ByRef Y As Object)
        X = x0 + Along * Math.Cos(Angle) - Across * Math.Sin(Angle)
        Y = y0 + Along * Math.Sin(Angle) + Across * Math.Cos(Angle)
    End Sub
End Module

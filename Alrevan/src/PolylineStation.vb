Option Strict Off
Option Explicit On

''' <summary>The station of a point on a line of points (pipes' cable lines, the walls' and roads' IP lines).</summary>
Public Module PolylineStation

    ''' <summary>
    ''' The station (length along the line X(1..n), Y(1..n) from its first point) of the foot of the
    ''' perpendicular from (px, py) on the nearest segment; found is 1 when the foot lies on a
    ''' segment, else 0. The third array (stations or radii as the callers have them) is not needed:
    ''' the lengths are measured on the points.
    ''' </summary>
    Public Sub FindStation2(ByRef X() As Double, ByRef Y() As Double, ByRef st() As Single, ByVal n As Short, ByVal px As Double, ByVal py As Double, ByRef station As Single, ByRef found As Short)
        Dim best As Double = Double.MaxValue, run As Double = 0
        found = 0
        For i As Integer = 1 To n - 1
            Dim dx As Double = X(i + 1) - X(i), dy As Double = Y(i + 1) - Y(i), l As Double = Math.Sqrt(dx * dx + dy * dy)
            If l > 0 Then
                Dim t As Double = ((px - X(i)) * dx + (py - Y(i)) * dy) / l
                If t >= -0.0001 And t <= l + 0.0001 Then
                    Dim d As Double = Math.Abs((px - X(i)) * dy - (py - Y(i)) * dx) / l
                    If d < best Then best = d : station = run + Math.Max(0, Math.Min(t, l)) : found = 1
                End If
            End If
            run += l
        Next
    End Sub

End Module

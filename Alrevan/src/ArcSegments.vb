Option Strict Off
Option Explicit On

''' <summary>Arcs of drawn polylines (given by their bulge) turned into points.</summary>
Module ArcSegments

    ''' <summary>
    ''' Adds to entity, from slot k on, the points inside the arc from (x1, y1) to (x2, y2) with
    ''' the given bulge (tangent of a quarter of its angle, positive counter-clockwise), every
    ''' PlaneSegmentArcDelta along the arc (eight pieces when that is not set), at height z; k is
    ''' left on the slot after them. The end points are not added.
    ''' </summary>
    Public Sub CalcArcInFence(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal bulge As Double, ByVal z As Single, ByRef entity As Simulate.FilterLineType, ByRef k As Short)
        Dim c As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        If c = 0 Or bulge = 0 Then Exit Sub
        Dim theta As Double = 4 * Math.Atan(bulge)
        Dim r As Double = c / (2 * Math.Sin(Math.Abs(theta) / 2))
        ' The centre lies on the chord's normal, on the left for a counter-clockwise arc.
        Dim d As Double = r * Math.Cos(theta / 2) * Math.Sign(bulge)
        Dim cx As Double = (x1 + x2) / 2 - d * (y2 - y1) / c, cy As Double = (y1 + y2) / 2 + d * (x2 - x1) / c
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim pieces As Integer = If(p.PlaneSegmentArcDelta > 0, Math.Max(1, CInt(Math.Ceiling(Math.Abs(theta) * r / p.PlaneSegmentArcDelta))), 8)
        Dim a1 As Double = Math.Atan2(y1 - cy, x1 - cx)
        For i As Integer = 1 To pieces - 1
            If entity.Coor Is Nothing OrElse k > UBound(entity.Coor) Then ReDim Preserve entity.Coor(k + 10)
            Dim a As Double = a1 + theta * i / pieces
            entity.Coor(k).X = cx + r * Math.Cos(a) : entity.Coor(k).Y = cy + r * Math.Sin(a) : entity.Coor(k).z = z
            k += 1S
        Next
    End Sub

End Module

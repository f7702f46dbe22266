Option Strict Off
Option Explicit On

''' <summary>
''' Plan geometry shared by the road code: the picked line and section structures, and the
''' intersections of segments, lines and polylines. Angles are radians, counter-clockwise from +X.
''' </summary>
Partial Public Module RoadEXTRAC

    Public Structure Rpoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Single
    End Structure

    ''' <summary>A polyline read from the drawing; points and Bulges are used from index 1 to num.</summary>
    Public Structure Rline
        Dim num As Short
        Dim points() As Rpoint
        ''' <summary>Bulges(k) is the bulge of the segment that starts at points(k).</summary>
        Dim Bulges() As Double
        Dim closed As Boolean
    End Structure

    ''' <summary>
    ''' One cross section: point slots 0 to 80 (40 is the centre line) and the four side slopes
    ''' 1 to 4, of which -5000 means "not given".
    ''' </summary>
    Public Structure Rsection
        Dim Name As String
        Dim Station As Single
        Dim offset() As Single
        Dim dH() As Single
        Dim Slope() As Single
        Dim Cover() As Short
        Dim WALL() As String
        Dim SideSlope() As Single
        Sub Initialize()
            ReDim offset(80) : ReDim dH(80) : ReDim Slope(80) : ReDim Cover(80) : ReDim WALL(80)
            ReDim SideSlope(4)
            For i As Integer = 0 To 80
                WALL(i) = ""
            Next
            For i As Integer = 1 To 4
                SideSlope(i) = -5000
            Next
        End Sub
    End Structure

    ''' <summary>The sub layer of each point slot 0 to 80 of a section.</summary>
    Public Structure Rsectlayer
        Dim Station As Single
        Dim Layer() As String
        Sub Initialize()
            ReDim Layer(80)
        End Sub
    End Structure

    ''' <summary>
    ''' The angle at point 2 from the way to point 1 to the way to point 3, in (-pi, pi], positive
    ''' counter-clockwise. For an arc's start, centre and end it is the arc's angle (positive when
    ''' the arc runs counter-clockwise).
    ''' </summary>
    Public Function dalfa(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double) As Double
        Return NormAngle(Math.Atan2(y3 - y2, x3 - x2) - Math.Atan2(y1 - y2, x1 - x2))
    End Function

    Friend Function NormAngle(ByVal a As Double) As Double
        Do While a > Math.PI : a -= 2 * Math.PI : Loop
        Do While a <= -Math.PI : a += 2 * Math.PI : Loop
        Return a
    End Function

    ''' <summary>
    ''' The arc from 1 to 2 with the given bulge (tan of a quarter of its angle, positive
    ''' counter-clockwise): its radius, its middle point (mx, my) and the tangent intersections of
    ''' its first half (ipx, ipy) and its second half (ip2x, ip2y). A zero bulge gives radius 0 and
    ''' the chord's middle for all three points.
    ''' </summary>
    Public Sub bulge_IP(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal bulge As Double,
                        ByRef ipx As Object, ByRef ipy As Object, ByRef radius As Object, ByRef mx As Object, ByRef my As Object,
                        Optional ByRef ip2x As Object = Nothing, Optional ByRef ip2y As Object = Nothing)
        Dim hx As Double = (x1 + x2) / 2, hy As Double = (y1 + y2) / 2
        Dim c As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        If bulge = 0 Or c = 0 Then
            radius = 0 : mx = hx : my = hy : ipx = hx : ipy = hy : ip2x = hx : ip2y = hy
            Exit Sub
        End If
        Dim h As Double = c / 2
        Dim th As Double = 4 * Math.Atan(bulge)
        ' nx, ny: left normal of the chord; the centre lies on the left for a positive bulge.
        Dim nx As Double = -(y2 - y1) / c, ny As Double = (x2 - x1) / c
        Dim r As Double = h / Math.Sin(Math.Abs(th) / 2)
        Dim cx As Double = hx + nx * h / Math.Tan(th / 2), cy As Double = hy + ny * h / Math.Tan(th / 2)
        radius = r
        mx = hx - nx * bulge * h : my = hy - ny * bulge * h
        Dim d As Double = r / Math.Cos(th / 4)
        Dim ax As Double = (x1 + mx) / 2 - cx, ay As Double = (y1 + my) / 2 - cy, la As Double = Math.Sqrt(ax * ax + ay * ay)
        Dim bx As Double = (x2 + mx) / 2 - cx, by As Double = (y2 + my) / 2 - cy, lb As Double = Math.Sqrt(bx * bx + by * by)
        If la > 0 Then ipx = cx + ax / la * d : ipy = cy + ay / la * d
        If lb > 0 Then ip2x = cx + bx / lb * d : ip2y = cy + by / lb * d
    End Sub

    ''' <summary>
    ''' Where the line through 1-2 meets the line through 3-4, as fractions t of 1-2 and u of 3-4.
    ''' False for parallel lines.
    ''' </summary>
    Friend Function SegCross(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef t As Double, ByRef u As Double) As Boolean
        Dim dx1 As Double = x2 - x1, dy1 As Double = y2 - y1, dx2 As Double = x4 - x3, dy2 As Double = y4 - y3
        Dim det As Double = dx1 * dy2 - dy1 * dx2
        Dim scale As Double = Math.Sqrt((dx1 * dx1 + dy1 * dy1) * (dx2 * dx2 + dy2 * dy2))
        If scale = 0 OrElse Math.Abs(det) <= 0.000000001 * scale Then Return False
        t = ((x3 - x1) * dy2 - (y3 - y1) * dx2) / det
        u = ((x3 - x1) * dy1 - (y3 - y1) * dx1) / det
        Return True
    End Function

    ''' <summary>
    ''' Segments 1-2 and 3-4: d1 is the distance from 1 to their crossing along 1-2, d2 the distance
    ''' from 3 along 3-4, and found is 1 when the crossing lies on both segments, else 0.
    ''' </summary>
    Public Sub LineLine2(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef d1 As Object, ByRef d2 As Object, ByRef found As Object)
        Dim t, u As Double
        found = 0
        If Not SegCross(x1, y1, x2, y2, x3, y3, x4, y4, t, u) Then Exit Sub
        d1 = t * Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        d2 = u * Math.Sqrt((x4 - x3) ^ 2 + (y4 - y3) ^ 2)
        If t >= 0 And t <= 1 And u >= 0 And u <= 1 Then found = 1
    End Sub

    ''' <summary>
    ''' The crossing (X, Y) of the endless lines through 1-2 and 3-4. status is 0 when found and 1
    ''' for parallel lines, which leave X and Y as they were.
    ''' </summary>
    Public Sub LineLine3(ByRef status As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef X As Object, ByRef Y As Object, Optional ByRef unused As Object = Nothing)
        Dim t, u As Double
        If Not SegCross(x1, y1, x2, y2, x3, y3, x4, y4, t, u) Then status = 1 : Exit Sub
        X = x1 + t * (x2 - x1) : Y = y1 + t * (y2 - y1)
        status = 0
    End Sub

    ''' <summary>
    ''' The crossing of segment 1-2 (or of the endless line, when endless is set) with the polyline
    ''' nearest to 1: its distance d from 1 along 1-2, its point (X, Y) and its Z interpolated along
    ''' the polyline segment. False when there is none.
    ''' </summary>
    Friend Function LineOnRline(ByRef l As Rline, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal endless As Boolean, ByRef d As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Boolean
        Dim t, u, best As Double, k, k2, last As Integer
        Dim found As Boolean
        If l.num < 2 Then Return False
        last = IIf(l.closed, l.num, l.num - 1)
        best = Double.MaxValue
        For k = 1 To last
            k2 = IIf(k = l.num, 1, k + 1)
            If SegCross(x1, y1, x2, y2, l.points(k).X, l.points(k).Y, l.points(k2).X, l.points(k2).Y, t, u) Then
                If u >= 0 And u <= 1 And (endless Or (t >= 0 And t <= 1)) And Math.Abs(t) < best Then
                    best = Math.Abs(t) : found = True
                    d = t * Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
                    X = x1 + t * (x2 - x1) : Y = y1 + t * (y2 - y1)
                    Z = l.points(k).Z + u * (l.points(k2).Z - l.points(k).Z)
                End If
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Segment 1-2 against the polyline: found is 1 and d the distance from 1 to the nearest
    ''' crossing, else found is 0.
    ''' </summary>
    Public Sub LineRline(ByRef l As Rline, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef d As Object, ByRef found As Object, Optional ByVal a As Object = 0, Optional ByVal b As Object = 0)
        Dim dd, X, Y, Z As Double
        found = 0
        If LineOnRline(l, x1, y1, x2, y2, False, dd, X, Y, Z) Then d = dd : found = 1
    End Sub

    ''' <summary>As LineRline, and z is the polyline's Z at the crossing.</summary>
    Public Sub LineRline2(ByRef l As Rline, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef d As Object, ByRef z As Object, ByRef found As Object, Optional ByVal a As Object = 0, Optional ByVal b As Object = 0)
        Dim dd, X, Y, zz As Double
        found = 0
        If LineOnRline(l, x1, y1, x2, y2, False, dd, X, Y, zz) Then d = dd : z = zz : found = 1
    End Sub

    ''' <summary>
    ''' The endless line through 1-2 against the polyline: the crossing nearest to 1 in (X, Y) and
    ''' the polyline's Z there in z. Nothing changes when they do not meet.
    ''' </summary>
    Public Sub LineRline5(ByRef l As Rline, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef z As Object, ByRef X As Object, ByRef Y As Object)
        Dim dd, xx, yy, zz As Double
        If LineOnRline(l, x1, y1, x2, y2, True, dd, xx, yy, zz) Then X = xx : Y = yy : z = zz
    End Sub

    ''' <summary>True when (px, py) lies within the bounds of segment 1-2 (a point found on its line).</summary>
    Public Function InsideLine(ByVal px As Double, ByVal py As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Boolean
        Const e As Double = 0.000001
        Return px >= Math.Min(x1, x2) - e And px <= Math.Max(x1, x2) + e And py >= Math.Min(y1, y2) - e And py <= Math.Max(y1, y2) + e
    End Function

    ''' <summary>True when segments 1-2 and 3-4 cross; d1 and d2 are the crossing's distances from 1 and from 3.</summary>
    Public Function InsideLines(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef d1 As Object, ByRef d2 As Object, Optional ByVal a As Object = 0) As Boolean
        Dim found As Object = 0
        LineLine2(x1, y1, x2, y2, x3, y3, x4, y4, d1, d2, found)
        Return found = 1
    End Function

End Module

Option Strict Off
Option Explicit On

''' <summary>
''' Plane geometry shared by every area: directions, distances, points on lines and arcs, offsets,
''' intersections, areas and the convex hull. Angles are radians measured from the +X axis
''' counterclockwise, as the callers use them with Cos/Sin (ROADS.74, PipelinesLayout).
''' </summary>
Module geom
    Private Const PI2 As Double = 2 * Math.PI

    ''' <summary>Direction of the line from (x1, y1) to (x2, y2), 0 to 2π.</summary>
    Public Function alfa(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim a As Double = Math.Atan2(y2 - y1, x2 - x1)
        If a < 0 Then a += PI2
        Return a
    End Function

    Public Function dist(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    ''' <summary>
    ''' The point at distance d from (x1, y1) toward (x2, y2). The first argument is the caller's
    ''' flag and is left as it is.
    ''' </summary>
    Public Sub PointOnLine(ByRef flag As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal d As Double, ByRef X As Double, ByRef Y As Double)
        Dim a As Double = alfa(x1, y1, x2, y2)
        X = x1 + d * Math.Cos(a)
        Y = y1 + d * Math.Sin(a)
    End Sub

    ''' <summary>The foot of the perpendicular from (px, py) on the line through 1 and 2.</summary>
    Public Sub PointOffset(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double, ByRef X As Double, ByRef Y As Double)
        Dim dx As Double = x2 - x1, dy As Double = y2 - y1
        Dim l2 As Double = dx * dx + dy * dy
        If l2 = 0 Then X = x1 : Y = y1 : Exit Sub
        Dim t As Double = ((px - x1) * dx + (py - y1) * dy) / l2
        X = x1 + t * dx
        Y = y1 + t * dy
    End Sub

    ''' <summary>
    ''' Intersection of the line through 1 and 2 with the line through 3 and 4. Parallel sets True
    ''' when the lines do not cross; then X and Y keep their values.
    ''' </summary>
    Public Sub LineLine(ByRef Parallel As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef X As Object, ByRef Y As Object)
        Dim d As Double = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3)
        If Math.Abs(d) < 0.000000001 Then Parallel = True : Exit Sub
        Dim t As Double = ((x3 - x1) * (y4 - y3) - (y3 - y1) * (x4 - x3)) / d
        Parallel = False
        X = x1 + t * (x2 - x1)
        Y = y1 + t * (y2 - y1)
    End Sub

    ''' <summary>
    ''' The segment 1-2 moved sideways by Offset (positive to the left of the direction 1 to 2).
    ''' The first argument receives the direction of the segment.
    ''' </summary>
    Public Sub parallels(ByRef a As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Offset As Double, ByRef ox1 As Object, ByRef oy1 As Object, ByRef ox2 As Object, ByRef oy2 As Object)
        Dim al As Double = alfa(x1, y1, x2, y2)
        Dim sx As Double = -Math.Sin(al) * Offset, sy As Double = Math.Cos(al) * Offset
        ox1 = x1 + sx : oy1 = y1 + sy
        ox2 = x2 + sx : oy2 = y2 + sy
    End Sub

    ''' <summary>
    ''' The centre of the arc of radius r that runs anticlockwise from 1 to 2 (the shorter arc).
    ''' </summary>
    Private Sub ArcCentre(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal r As Double, ByRef cx As Double, ByRef cy As Double)
        Dim c As Double = dist(x1, y1, x2, y2)
        r = Math.Abs(r)
        If r < c / 2 Then r = c / 2
        Dim h As Double = Math.Sqrt(r * r - c * c / 4)
        Dim al As Double = alfa(x1, y1, x2, y2)
        cx = (x1 + x2) / 2 - Math.Sin(al) * h
        cy = (y1 + y2) / 2 + Math.Cos(al) * h
    End Sub

    ''' <summary>
    ''' Length, height (sagitta) and central angle of the arc of radius r between 1 and 2.
    ''' </summary>
    Public Sub arcsegment(ByVal Index As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal r As Double, ByRef ArcLength As Object, ByRef ArcHeight As Object, ByRef ArcAngle As Object, ByVal Reserved1 As Object, ByVal Reserved2 As Object)
        r = Math.Abs(r)
        Dim c As Double = dist(x1, y1, x2, y2)
        If r = 0 Then ArcLength = c : ArcHeight = 0 : ArcAngle = 0 : Exit Sub
        If r < c / 2 Then r = c / 2
        Dim ang As Double = 2 * Math.Asin(c / (2 * r))
        ArcAngle = ang
        ArcLength = r * ang
        ArcHeight = r - Math.Sqrt(r * r - c * c / 4)
    End Sub

    ''' <summary>
    ''' The point at arc length s from 1 on the arc of radius r that runs anticlockwise from 1 to 2.
    ''' SegLen receives the chord from 1 to that point, CentralAngle its angle at the centre.
    ''' </summary>
    Public Sub onarc(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal r As Double, ByVal s As Double, ByRef X As Object, ByRef Y As Object, ByRef SegLen As Object, ByRef CentralAngle As Object)
        Dim cx, cy As Double
        r = Math.Abs(r)
        If r = 0 Then Exit Sub
        ArcCentre(x1, y1, x2, y2, r, cx, cy)
        Dim a0 As Double = Math.Atan2(y1 - cy, x1 - cx)
        Dim ca As Double = s / r
        X = cx + r * Math.Cos(a0 + ca)
        Y = cy + r * Math.Sin(a0 + ca)
        CentralAngle = ca
        SegLen = 2 * r * Math.Sin(ca / 2)
    End Sub

    ''' <summary>Area of the polygon of points 1 to n (shoelace), always positive.</summary>
    Public Function polygonarea(ByVal Reserved As Object, ByVal X As Object, ByVal Y As Object, ByVal n As Integer) As Double
        Dim i, j As Integer
        Dim s As Double = 0
        If n < 3 Then Return 0
        For i = 1 To n
            j = If(i = n, 1, i + 1)
            s += CDbl(X(i)) * CDbl(Y(j)) - CDbl(X(j)) * CDbl(Y(i))
        Next
        Return Math.Abs(s) / 2
    End Function

    ''' <summary>
    ''' Convex hull of the points 1 to Count (monotone chain). HullCount receives the number of hull
    ''' vertices and Hull their coordinates as x, y, 0 triplets, the polygon form SelectPoint reads.
    ''' </summary>
    Public Sub MakeConvexHull(ByRef Points() As LandXml.PointsTD, ByVal Count As Integer, ByRef HullCount As Object, ByRef Hull() As Double)
        Dim pts As New List(Of LandXml.PointsTD)
        Dim i As Integer
        For i = 1 To Math.Min(Count, UBound(Points))
            pts.Add(Points(i))
        Next
        pts.Sort(Function(a, b) If(a.X <> b.X, a.X.CompareTo(b.X), a.Y.CompareTo(b.Y)))
        Dim h As New List(Of LandXml.PointsTD)
        For pass As Integer = 0 To 1
            Dim start As Integer = h.Count
            For Each p As LandXml.PointsTD In pts
                While h.Count >= start + 2 AndAlso Cross(h(h.Count - 2), h(h.Count - 1), p) <= 0
                    h.RemoveAt(h.Count - 1)
                End While
                h.Add(p)
            Next
            h.RemoveAt(h.Count - 1)
            pts.Reverse()
        Next
        HullCount = h.Count
        ReDim Hull(Math.Max(h.Count * 3 - 1, 0))
        For i = 0 To h.Count - 1
            Hull(i * 3) = h(i).X
            Hull(i * 3 + 1) = h(i).Y
        Next
    End Sub

    Private Function Cross(ByVal o As LandXml.PointsTD, ByVal a As LandXml.PointsTD, ByVal b As LandXml.PointsTD) As Double
        Return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X)
    End Function

    ''' <summary>Appends one line to the project's report file (.rptn); False when it cannot.</summary>
    Public Function greportaddnew(ByVal Line As String) As Boolean
        Try
            System.IO.File.AppendAllText(MODULE11.project & ".rptn", RTrim(Line) & vbCrLf)
            Return True
        Catch ex As Exception
            Logger.LogError("greportaddnew: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>A number as short text for drawings: up to three decimals, no trailing zeros.</summary>
    Public Function ns(ByVal Value As Object) As String
        Return CDbl(Value).ToString("0.###", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>"d,m,s" (degrees, minutes, seconds) as decimal degrees.</summary>
    Public Function Beta(ByVal Mode As Short, ByVal Text As String) As String
        Dim parts() As String = Split(Text, ",")
        Dim v As Double = 0, f As Double = 1
        For Each p As String In parts
            If Trim(p) <> "" Then v += Val(p) / f
            f *= 60
        Next
        Return v.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Decimal degrees as grads when Option is 0; other options keep degrees.</summary>
    Public Function angle(ByVal Mode As Short, ByVal Degrees As Double, ByVal [Option] As Short) As Double
        If [Option] = 0 Then Return Degrees * 400 / 360
        Return Degrees
    End Function

    ''' <summary>An angle in radians as degree text for a drawing label ("%%d" is the degree sign).</summary>
    Public Function angle1(ByVal Mode As Short, ByVal Radians As Double, ByVal Grads As Boolean) As String
        If Grads Then Return Format(Radians * 200 / Math.PI, "0.00") & "g"
        Return Format(Radians * 180 / Math.PI, "0.00") & "%%d"
    End Function
End Module

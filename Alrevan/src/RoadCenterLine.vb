Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Globalization

''' <summary>
''' The road centre line: intersection points (IPs) joined by straights, and at each inner IP a
''' circular curve of radius r with an entry clothoid clo and an exit clothoid clo2. Stations run
''' from the first IP. OnCenterLine offsets are positive to the left; the offsets that
''' Oncenterline2A returns are negative to the left, as in the cross sections.
''' The horizontal alignment tools (Line_Line_Curve and the rest) fit straights, arcs and clothoids
''' on the picked entities and write the result to PART_CL.DXF in the program folder; their Ret is
''' 0 when written, 1 "can't create", 2 "line not selected", 3 "no radius or no arc", 4 "cloto. in -
''' cloto. out overlap" and 5 "tangent not on line".
''' </summary>
Partial Public Module RoadCenterLine

    Public Structure arcs
        Dim xc As Double
        Dim yc As Double
        Dim r As Double
        ''' <summary>Start and end angles in radians; the arc runs counter-clockwise from ain to aout.</summary>
        Dim ain As Double
        Dim aout As Double
    End Structure

    ''' <summary>A piece of centre line built by the tools.</summary>
    Public Structure PartCL
        Dim num As Short
        Dim points() As RoadEXTRAC.Rpoint
        Sub Initialize()
            num = 0
            ReDim points(0)
        End Sub
    End Structure

    ''' <summary>A section station before and after the centre line changed (IndexOld 0: a new one).</summary>
    Public Structure CorrectSect
        Dim StationOld As Single
        Dim StationNew As Single
        Dim IndexOld As Short
    End Structure

#Region "Geometry kernel"

    ''' <summary>
    ''' Walks the distance l along a curve that starts at (x0, y0) with heading h0 and whose
    ''' curvature changes evenly from k0 to k1 over its length L: a straight, an arc or a clothoid.
    ''' </summary>
    Friend Sub Walk(ByVal x0 As Double, ByVal y0 As Double, ByVal h0 As Double, ByVal k0 As Double, ByVal k1 As Double, ByVal L As Double, ByVal l1 As Double, ByRef x As Double, ByRef y As Double, ByRef h As Double)
        Dim c As Double = IIf(L > 0, (k1 - k0) / IIf(L > 0, L, 1), 0)
        h = h0 + k0 * l1 + c * l1 * l1 / 2
        If c = 0 Then
            If Math.Abs(k0) < 0.000000000001 Then
                x = x0 + l1 * Math.Cos(h0) : y = y0 + l1 * Math.Sin(h0)
            Else
                x = x0 + (Math.Sin(h) - Math.Sin(h0)) / k0 : y = y0 - (Math.Cos(h) - Math.Cos(h0)) / k0
            End If
            Exit Sub
        End If
        ' Simpson's rule over 64 steps.
        Dim n As Integer = 64, sx As Double = 0, sy As Double = 0, t, a, w As Double
        For i As Integer = 0 To n
            t = l1 * i / n
            a = h0 + k0 * t + c * t * t / 2
            w = IIf(i = 0 Or i = n, 1, IIf(i Mod 2 = 1, 4, 2))
            sx += w * Math.Cos(a) : sy += w * Math.Sin(a)
        Next
        x = x0 + sx * l1 / (3 * n) : y = y0 + sy * l1 / (3 * n)
    End Sub

    ''' <summary>
    ''' A clothoid of length L from a straight into radius R: its end (x, y) along and across the
    ''' straight, the shift p of the circle from the straight and the offset k of the curve's start
    ''' from the foot of the circle's centre.
    ''' </summary>
    Friend Sub Shift(ByVal L As Double, ByVal R As Double, ByRef x As Double, ByRef y As Double, ByRef p As Double, ByRef k As Double)
        Dim h As Double
        x = 0 : y = 0 : p = 0 : k = 0
        If L <= 0 Or R <= 0 Then Exit Sub
        Walk(0, 0, 0, 0, 1 / R, L, L, x, y, h)
        p = y - R * (1 - Math.Cos(L / (2 * R)))
        k = x - R * Math.Sin(L / (2 * R))
    End Sub

    ''' <summary>The clothoid length that shifts a circle of radius R by p from a straight; -1 if none.</summary>
    Friend Function LengthForShift(ByVal p As Double, ByVal R As Double) As Double
        Dim lo As Double = 0, hi As Double = Math.PI * R, m, x, y, pp, k As Double
        If p <= 0 Then Return 0
        Shift(hi, R, x, y, pp, k)
        If pp < p Then Return -1
        For i As Integer = 1 To 60
            m = (lo + hi) / 2
            Shift(m, R, x, y, pp, k)
            If pp < p Then lo = m Else hi = m
        Next
        Return (lo + hi) / 2
    End Function

    Private Function Ang(ByVal dx As Double, ByVal dy As Double) As Double
        Return Math.Atan2(dy, dx)
    End Function

    ''' <summary>The turn from angle a0 to a1 going the way s (+1 counter-clockwise), 0 to 2 pi.</summary>
    Private Function Sweep(ByVal a0 As Double, ByVal a1 As Double, ByVal s As Integer) As Double
        Dim d As Double = s * (a1 - a0)
        d = d - 2 * Math.PI * Math.Floor(d / (2 * Math.PI))
        Return d
    End Function

#End Region

#Region "Centre line"

    ''' <summary>A centre line as a chain of elements (straights, clothoids, arcs) and its points per IP.</summary>
    Friend Class Align
        Public n As Integer
        Public X0(), Y0(), H0(), K0(), K1(), Len(), S0() As Double
        Public Seg() As Integer
        Public Total As Double
        Public TSx(), TSy(), SCx(), SCy(), CSx(), CSy(), STx(), STy(), Cx(), Cy(), Rad(), StTS(), StSC(), StCS(), StST() As Double
        Public Side() As Short
        Public Overlap() As Double

        Sub Add(ByVal x As Double, ByVal y As Double, ByVal h As Double, ByVal ka As Double, ByVal kb As Double, ByVal L As Double, ByVal sg As Integer)
            If L <= 0.0000001 And n > 0 Then Exit Sub
            n += 1
            ReDim Preserve X0(n), Y0(n), H0(n), K0(n), K1(n), Len(n), S0(n), Seg(n)
            X0(n) = x : Y0(n) = y : H0(n) = h : K0(n) = ka : K1(n) = kb : Len(n) = Math.Max(L, 0) : S0(n) = Total : Seg(n) = sg
            Total += Len(n)
        End Sub

        ''' <summary>Point and heading at station st; before the start and past the end it goes on straight.</summary>
        Sub At(ByVal st As Double, ByRef x As Double, ByRef y As Double, ByRef h As Double)
            Dim e As Integer = 1
            Do While e < n AndAlso st > S0(e) + Len(e)
                e += 1
            Loop
            Dim l As Double = st - S0(e)
            If l <= Len(e) Or K0(e) = 0 And K1(e) = 0 Then
                Walk(X0(e), Y0(e), H0(e), K0(e), K1(e), Len(e), l, x, y, h)
            Else
                Walk(X0(e), Y0(e), H0(e), K0(e), K1(e), Len(e), Len(e), x, y, h)
                x += (l - Len(e)) * Math.Cos(h) : y += (l - Len(e)) * Math.Sin(h)
            End If
        End Sub

        ''' <summary>The station, offset (negative to the left) and leg of the point nearest to (px, py).</summary>
        Sub Project(ByVal px As Double, ByVal py As Double, ByRef st As Double, ByRef off As Double, ByRef sg As Integer)
            Dim best As Double = Double.MaxValue, t, d, qx, qy, qh As Double
            For e As Integer = 1 To n
                If K0(e) = 0 And K1(e) = 0 Then
                    t = (px - X0(e)) * Math.Cos(H0(e)) + (py - Y0(e)) * Math.Sin(H0(e))
                    If e > 1 And t < 0 Then t = 0
                    If e < n And t > Len(e) Then t = Len(e)
                ElseIf K0(e) = K1(e) Then
                    Dim cx As Double = X0(e) - Math.Sin(H0(e)) / K0(e), cy As Double = Y0(e) + Math.Cos(H0(e)) / K0(e)
                    Dim s As Integer = Math.Sign(K0(e)), r As Double = 1 / Math.Abs(K0(e))
                    Dim a As Double = Sweep(Ang(X0(e) - cx, Y0(e) - cy), Ang(px - cx, py - cy), s)
                    t = a * r
                    If t > Len(e) Then t = IIf(a - Len(e) / r > 2 * Math.PI - a, 0, Len(e))
                Else
                    ' A clothoid: the nearest of 100 chords, projected on it.
                    Dim m As Integer = 100, ax, ay, bx, by, hh, f, dd As Double, bestc As Double = Double.MaxValue
                    Walk(X0(e), Y0(e), H0(e), K0(e), K1(e), Len(e), 0, ax, ay, hh)
                    For i As Integer = 1 To m
                        Walk(X0(e), Y0(e), H0(e), K0(e), K1(e), Len(e), Len(e) * i / m, bx, by, hh)
                        f = ((px - ax) * (bx - ax) + (py - ay) * (by - ay)) / Math.Max((bx - ax) ^ 2 + (by - ay) ^ 2, 1.0E-20)
                        f = Math.Max(0, Math.Min(1, f))
                        dd = (ax + f * (bx - ax) - px) ^ 2 + (ay + f * (by - ay) - py) ^ 2
                        If dd < bestc Then bestc = dd : t = Len(e) * (i - 1 + f) / m
                        ax = bx : ay = by
                    Next
                End If
                At(S0(e) + t, qx, qy, qh)
                d = (px - qx) ^ 2 + (py - qy) ^ 2
                If d < best - 0.000000001 Then
                    best = d : st = S0(e) + t : sg = Seg(e)
                    off = -(-(px - qx) * Math.Sin(qh) + (py - qy) * Math.Cos(qh))
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Builds the centre line of the IPs 1 to nIP (arrays from index 1). A curve whose clothoids
    ''' turn more than its deflection gets no arc and its overlap in Overlap (radians).
    ''' </summary>
    Friend Function Build(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Integer) As Align
        Dim a As New Align
        If nIP < 1 Then Return a
        With a
            ReDim .TSx(nIP), .TSy(nIP), .SCx(nIP), .SCy(nIP), .CSx(nIP), .CSy(nIP), .STx(nIP), .STy(nIP)
            ReDim .Cx(nIP), .Cy(nIP), .Rad(nIP), .Side(nIP), .Overlap(nIP), .StTS(nIP), .StSC(nIP), .StCS(nIP), .StST(nIP)
            For i As Integer = 1 To nIP
                .TSx(i) = X(i) : .SCx(i) = X(i) : .CSx(i) = X(i) : .STx(i) = X(i) : .Cx(i) = X(i)
                .TSy(i) = Y(i) : .SCy(i) = Y(i) : .CSy(i) = Y(i) : .STy(i) = Y(i) : .Cy(i) = Y(i)
            Next
            For i As Integer = 2 To nIP - 1
                Dim rad As Double = Math.Abs(CDbl(r(i)))
                Dim h1 As Double = Ang(X(i) - X(i - 1), Y(i) - Y(i - 1)), h2 As Double = Ang(X(i + 1) - X(i), Y(i + 1) - Y(i))
                Dim dl As Double = RoadEXTRAC.NormAngle(h2 - h1)
                If rad <= 0 Or Math.Abs(dl) < 0.000000001 Then Continue For
                Dim s As Integer = Math.Sign(dl), L1 As Double = Math.Abs(CDbl(clo(i))), L2 As Double = Math.Abs(CDbl(clo2(i)))
                Dim t1 As Double = L1 / (2 * rad), t2 As Double = L2 / (2 * rad)
                If t1 + t2 > Math.Abs(dl) Then
                    ' Clothoids longer than the deflection allows are shortened to meet without an arc.
                    .Overlap(i) = t1 + t2 - Math.Abs(dl)
                    L1 = L1 * Math.Abs(dl) / (t1 + t2) : L2 = L2 * Math.Abs(dl) / (t1 + t2)
                End If
                Dim x1, y1, p1, k1, x2, y2, p2, k2, cx, cy, hh As Double
                Shift(L1, rad, x1, y1, p1, k1) : Shift(L2, rad, x2, y2, p2, k2)
                Dim u1x As Double = Math.Cos(h1), u1y As Double = Math.Sin(h1), u2x As Double = Math.Cos(h2), u2y As Double = Math.Sin(h2)
                ' The centre lies rad + p1 from the first straight and rad + p2 from the second, inside the turn.
                Dim det As Double = (-u1y) * u2x - u1x * (-u2y)
                Dim b1 As Double = s * (rad + p1), b2 As Double = s * (rad + p2)
                cx = X(i) + (b1 * u2x - b2 * u1x) / det
                cy = Y(i) + ((-u1y) * b2 - (-u2y) * b1) / det
                .Cx(i) = cx : .Cy(i) = cy : .Rad(i) = rad : .Side(i) = s
                .TSx(i) = cx + b1 * u1y - k1 * u1x : .TSy(i) = cy - b1 * u1x - k1 * u1y
                .STx(i) = cx + b2 * u2y + k2 * u2x : .STy(i) = cy - b2 * u2x + k2 * u2y
                Walk(.TSx(i), .TSy(i), h1, 0, s / rad, L1, L1, .SCx(i), .SCy(i), hh)
                .CSx(i) = .STx(i) - x2 * u2x - s * y2 * u2y : .CSy(i) = .STy(i) - x2 * u2y + s * y2 * u2x
            Next
            ' The chain: straight from ST(i-1) to TS(i), then the clothoid, arc and clothoid of IP i.
            For i As Integer = 2 To nIP
                Dim hs As Double = Ang(X(i) - X(i - 1), Y(i) - Y(i - 1))
                .Add(.STx(i - 1), .STy(i - 1), hs, 0, 0, Math.Sqrt((.TSx(i) - .STx(i - 1)) ^ 2 + (.TSy(i) - .STy(i - 1)) ^ 2), i - 1)
                .StTS(i) = .Total : .StSC(i) = .Total : .StCS(i) = .Total : .StST(i) = .Total
                If .Rad(i) > 0 Then
                    Dim s As Integer = .Side(i), rad As Double = .Rad(i)
                    Dim h2 As Double = Ang(X(i + 1) - X(i), Y(i + 1) - Y(i))
                    Dim L1 As Double = Math.Abs(CDbl(clo(i))), L2 As Double = Math.Abs(CDbl(clo2(i)))
                    Dim over As Double = .Overlap(i)
                    If over > 0 Then
                        Dim f As Double = (L1 + L2) / (2 * rad) : f = (f - over) / f : L1 *= f : L2 *= f
                    End If
                    .Add(.TSx(i), .TSy(i), hs, 0, s / rad, L1, i) : .StSC(i) = .Total
                    Dim hsc As Double = hs + s * L1 / (2 * rad), hcs As Double = h2 - s * L2 / (2 * rad)
                    .Add(.SCx(i), .SCy(i), hsc, s / rad, s / rad, rad * Math.Max(0, s * RoadEXTRAC.NormAngle(hcs - hsc)), i) : .StCS(i) = .Total
                    .Add(.CSx(i), .CSy(i), hcs, s / rad, 0, L2, i) : .StST(i) = .Total
                End If
            Next
        End With
        Return a
    End Function

    ''' <summary>
    ''' The point (ox, oy) at station st and offset off (positive to the left), and the length of
    ''' the centre line in total.
    ''' </summary>
    Public Sub OnCenterLine(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short, ByVal st As Double, ByVal off As Double, ByRef ox As Object, ByRef oy As Object, ByRef total As Object)
        Dim a As Align = Build(X, Y, clo, r, clo2, nIP)
        Dim x1, y1, h As Double
        total = a.Total
        If a.n = 0 Then Exit Sub
        a.At(st, x1, y1, h)
        ox = x1 - off * Math.Sin(h) : oy = y1 + off * Math.Cos(h)
    End Sub

    ''' <summary>As OnCenterLine (the wall and section code call it by this name).</summary>
    Public Sub OnCenterLine3(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short, ByVal st As Double, ByVal off As Double, ByRef ox As Object, ByRef oy As Object, ByRef total As Object)
        OnCenterLine(X, Y, clo, r, clo2, nIP, st, off, ox, oy, total)
    End Sub

    ''' <summary>
    ''' The station and offset (negative to the left) of the point (px, py) on the centre line;
    ''' inside is 1 when the point lies abreast of the centre line (station 0 to its length), else 0.
    ''' </summary>
    Public Sub Oncenterline2A(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short, ByVal px As Double, ByVal py As Double, ByRef st As Object, ByRef off As Object, ByRef inside As Object, Optional ByVal a1 As Object = 0, Optional ByVal a2 As Object = 0)
        Dim a As Align = Build(X, Y, clo, r, clo2, nIP)
        Dim s, o As Double, g As Integer
        If a.n = 0 Then Exit Sub
        a.Project(px, py, s, o, g)
        st = s : off = o : inside = IIf(s >= -0.0001 And s <= a.Total + 0.0001, 1, 0)
    End Sub

    ''' <summary>The station of (px, py); inside as in Oncenterline2A.</summary>
    Public Sub RoadStation(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short, ByVal px As Double, ByVal py As Double, ByRef st As Object, ByRef inside As Object)
        Dim o As Object = 0
        Oncenterline2A(X, Y, clo, r, clo2, nIP, px, py, st, o, inside)
    End Sub

    ''' <summary>As Oncenterline2A on a centre line without clothoids.</summary>
    Public Sub Oncenterline2(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByVal nIP As Short, ByVal px As Double, ByVal py As Double, ByRef st As Object, ByRef off As Object, ByRef inside As Object)
        Dim none(nIP) As Single
        Oncenterline2A(X, Y, none, r, none, nIP, px, py, st, off, inside)
    End Sub

    ''' <summary>The point (x, y) and heading ang at station st; the other arrays are CenterLine2's.</summary>
    Public Sub OnCenter2(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByRef FSTAN2() As Double, ByRef TStan2() As Double, ByRef CurvType() As Short, ByVal nIP As Short, ByRef cx() As Double, ByRef cy() As Double, ByRef lTot2() As Single, ByVal st As Double, ByRef ang As Object, ByRef px As Object, ByRef py As Object)
        Dim a As Align = Build(X, Y, clo, r, clo2, nIP)
        Dim x1, y1, h As Double
        If a.n = 0 Then Exit Sub
        a.At(st, x1, y1, h)
        px = x1 : py = y1 : ang = h
    End Sub

    ''' <summary>True when a segment of one line crosses a segment of the other.</summary>
    Public Function Intersect(ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline) As Boolean
        Dim t, u As Double
        For i As Integer = 1 To l1.num - 1
            For j As Integer = 1 To l2.num - 1
                If RoadEXTRAC.SegCross(l1.points(i).X, l1.points(i).Y, l1.points(i + 1).X, l1.points(i + 1).Y, l2.points(j).X, l2.points(j).Y, l2.points(j + 1).X, l2.points(j + 1).Y, t, u) Then
                    If t >= 0 And t <= 1 And u >= 0 And u <= 1 Then Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>True when segments 1-2 and 3-4 cross; (X, Y) is the crossing.</summary>
    Public Function LineSegment(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef X As Object, ByRef Y As Object) As Boolean
        Dim t, u As Double
        If Not RoadEXTRAC.SegCross(x1, y1, x2, y2, x3, y3, x4, y4, t, u) Then Return False
        If t < 0 Or t > 1 Or u < 0 Or u > 1 Then Return False
        X = x1 + t * (x2 - x1) : Y = y1 + t * (y2 - y1)
        Return True
    End Function

#End Region

#Region "DXF output (file number 3 and PART_CL.DXF)"

    Friend Function Fmt(ByVal v As Double) As String
        Return v.ToString("0.########", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes an ARC on layer l to file number 3, from angle a1 to a2 (radians) counter-clockwise.</summary>
    Public Sub arcSe(ByRef l As String, ByVal xc As Double, ByVal yc As Double, ByVal r As Double, ByVal a1 As Double, ByVal a2 As Double, Optional ByVal z As Double = 0)
        For Each s As String In New String() {"0", "ARC", "8", l, "10", Fmt(xc), "20", Fmt(yc), "30", Fmt(z), "40", Fmt(r), "50", Fmt(a1 * 180 / Math.PI), "51", Fmt(a2 * 180 / Math.PI)}
            PrintLine(3, s)
        Next
    End Sub

    ''' <summary>
    ''' Writes to file number 3 the inner vertices of the entry clothoid that starts at (x0, y0)
    ''' toward the IP, of length L into radius r, turning left for a positive typ.
    ''' </summary>
    Public Sub cloto(ByRef lay As String, ByVal x0 As Double, ByVal y0 As Double, ByVal xIP As Double, ByVal yIP As Double, ByVal L As Double, ByVal r As Double, ByVal typ As Double, Optional ByVal z As Double = 0)
        Dim p As List(Of Double()) = ClotoPts(x0, y0, xIP, yIP, L, r, typ)
        For i As Integer = 1 To p.Count - 2
            RoadLayout.vertex(lay, p(i)(0), p(i)(1), z, 0)
        Next
    End Sub

    ''' <summary>As cloto for the exit clothoid, built back from its end (x0, y0) toward the IP.</summary>
    Public Sub cloto2(ByRef lay As String, ByVal x0 As Double, ByVal y0 As Double, ByVal xIP As Double, ByVal yIP As Double, ByVal L As Double, ByVal r As Double, ByVal typ As Double, Optional ByVal z As Double = 0)
        Dim p As List(Of Double()) = ClotoPts(x0, y0, xIP, yIP, L, r, typ)
        For i As Integer = p.Count - 2 To 1 Step -1
            RoadLayout.vertex(lay, p(i)(0), p(i)(1), z, 0)
        Next
    End Sub

    Private Function ClotoPts(ByVal x0 As Double, ByVal y0 As Double, ByVal xIP As Double, ByVal yIP As Double, ByVal L As Double, ByVal r As Double, ByVal typ As Double) As List(Of Double())
        Dim p As New List(Of Double())
        If L <= 0 Or r = 0 Then Return p
        Dim h0 As Double = Ang(xIP - x0, yIP - y0), x, y, h As Double
        For i As Integer = 0 To 20
            Walk(x0, y0, h0, 0, Math.Sign(typ) / Math.Abs(r), L, L * i / 20, x, y, h)
            p.Add(New Double() {x, y})
        Next
        Return p
    End Function

    Private Out As List(Of String)
    Private OutStep As Double

    Private Sub OutBegin(ByVal Dline As Double)
        Out = New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        OutStep = IIf(Dline > 0, Dline / 250, 1)
        Try
            Kill(AppPath & "\PART_CL.DXF")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>A LINE for two points, else a polyline.</summary>
    Private Sub OutPts(ByVal p As List(Of Double()))
        If p.Count < 2 Then Exit Sub
        If p.Count = 2 Then
            Out.AddRange(New String() {"0", "LINE", "8", "HorzEdit", "10", Fmt(p(0)(0)), "20", Fmt(p(0)(1)), "30", "0", "11", Fmt(p(1)(0)), "21", Fmt(p(1)(1)), "31", "0"})
        Else
            Out.AddRange(New String() {"0", "LWPOLYLINE", "8", "HorzEdit", "90", CStr(p.Count), "70", "0"})
            For Each q As Double() In p
                Out.AddRange(New String() {"10", Fmt(q(0)), "20", Fmt(q(1))})
            Next
        End If
    End Sub

    ''' <summary>An ARC round (cx, cy) from point a to point b, going the way s (+1 counter-clockwise).</summary>
    Private Sub OutArc(ByVal cx As Double, ByVal cy As Double, ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal s As Integer)
        Dim a0 As Double = Ang(ax - cx, ay - cy), a1 As Double = Ang(bx - cx, by - cy), r As Double = Math.Sqrt((ax - cx) ^ 2 + (ay - cy) ^ 2)
        If Sweep(a0, a1, s) < 0.0000001 Then Exit Sub
        If s < 0 Then Dim t As Double = a0 : a0 = a1 : a1 = t
        Out.AddRange(New String() {"0", "ARC", "8", "HorzEdit", "10", Fmt(cx), "20", Fmt(cy), "30", "0", "40", Fmt(r), "50", Fmt(a0 * 180 / Math.PI), "51", Fmt(a1 * 180 / Math.PI)})
    End Sub

    ''' <summary>A clothoid (or any piece of constant change of curvature) as a polyline; returns its end.</summary>
    Private Sub OutCurve(ByVal x0 As Double, ByVal y0 As Double, ByVal h0 As Double, ByVal k0 As Double, ByVal k1 As Double, ByVal L As Double, ByRef x As Double, ByRef y As Double, ByRef h As Double)
        x = x0 : y = y0 : h = h0
        If L <= 0 Then Exit Sub
        Dim m As Integer = Math.Max(8, Math.Min(200, CInt(L / OutStep))), p As New List(Of Double())
        For i As Integer = 0 To m
            Walk(x0, y0, h0, k0, k1, L, L * i / m, x, y, h)
            p.Add(New Double() {x, y})
        Next
        OutPts(p)
    End Sub

    Private Function OutSave() As Short
        Out.AddRange(New String() {"0", "ENDSEC", "0", "EOF"})
        IO.File.WriteAllLines(AppPath & "\PART_CL.DXF", Out.ToArray())
        Return 0
    End Function

#End Region

#Region "Horizontal alignment tools"

    ''' <summary>A picked line seen from a junction: its points from the far end, and the direction (rx, ry) from the junction along it.</summary>
    Private Structure Leg
        Dim Pts As List(Of Double())
        Dim rx As Double
        Dim ry As Double
        ReadOnly Property Ex As Double
            Get
                Return Pts(Pts.Count - 1)(0)
            End Get
        End Property
        ReadOnly Property Ey As Double
            Get
                Return Pts(Pts.Count - 1)(1)
            End Get
        End Property
    End Structure

    ''' <summary>The line from its end farther from (jx, jy) to the nearer end; keepNear keeps only the nearer end's side.</summary>
    Private Function MakeLeg(ByRef l As RoadEXTRAC.Rline, ByVal jx As Double, ByVal jy As Double, Optional ByVal keepNear As Boolean = False) As Leg
        Dim g As Leg, n As Integer = l.num
        g.Pts = New List(Of Double())
        Dim atEnd As Boolean = (l.points(n).X - jx) ^ 2 + (l.points(n).Y - jy) ^ 2 <= (l.points(1).X - jx) ^ 2 + (l.points(1).Y - jy) ^ 2
        For i As Integer = 1 To n
            Dim k As Integer = IIf(atEnd, i, n + 1 - i)
            g.Pts.Add(New Double() {l.points(k).X, l.points(k).Y})
        Next
        Dim b As Double() = g.Pts(n - 1), a As Double() = g.Pts(n - 2)
        Dim d As Double = Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2)
        If d = 0 Then d = 1
        g.rx = (a(0) - b(0)) / d : g.ry = (a(1) - b(1)) / d
        If keepNear Then
            g.Pts = New List(Of Double()) From {b}
            g.rx = -g.rx : g.ry = -g.ry
        End If
        Return g
    End Function

    ''' <summary>The leg's points from its far end up to (x0, y0), which is added last; Nothing when (x0, y0) lies past them all.</summary>
    Private Function Kept(ByRef g As Leg, ByVal x0 As Double, ByVal y0 As Double) As List(Of Double())
        Dim p As New List(Of Double())
        For Each q As Double() In g.Pts
            If (q(0) - x0) * g.rx + (q(1) - y0) * g.ry > 0.000001 Then p.Add(q)
        Next
        If p.Count = 0 Then Return Nothing
        p.Add(New Double() {x0, y0})
        Return p
    End Function

    Private Function Rev(ByVal p As List(Of Double())) As List(Of Double())
        p.Reverse()
        Return p
    End Function

    ''' <summary>
    ''' Orients two picked lines on the crossing (jx, jy) of their nearest end segments. When the
    ''' lines themselves cross, the side point (sx, sy) picks the parts kept.
    ''' </summary>
    Private Function TwoLegs(ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal sx As Double, ByVal sy As Double, ByRef a As Leg, ByRef b As Leg, ByRef jx As Double, ByRef jy As Double, ByRef Ret As Object) As Boolean
        Ret = 2
        If l1.num < 2 Or l2.num < 2 Then Return False
        Dim e1, e2 As Integer
        NearEnds(l1, l2, e1, e2)
        a = MakeLeg(l1, l2.points(e2).X, l2.points(e2).Y)
        b = MakeLeg(l2, l1.points(e1).X, l1.points(e1).Y)
        Dim t, u As Double
        Ret = 1
        If Not RoadEXTRAC.SegCross(a.Ex, a.Ey, a.Ex + a.rx, a.Ey + a.ry, b.Ex, b.Ey, b.Ex + b.rx, b.Ey + b.ry, t, u) Then Return False
        jx = a.Ex + t * a.rx : jy = a.Ey + t * a.ry
        If (sx <> 0 Or sy <> 0) And Intersect(l1, l2) Then
            ' (sx - jx, sy - jy) = p * ray1 + q * ray2: the signs of p and q give the parts kept.
            Dim det As Double = a.rx * b.ry - a.ry * b.rx
            Dim p As Double = ((sx - jx) * b.ry - (sy - jy) * b.rx) / det, q As Double = (a.rx * (sy - jy) - a.ry * (sx - jx)) / det
            If p < 0 Then a = MakeLeg(l1, l2.points(e2).X, l2.points(e2).Y, True)
            If q < 0 Then b = MakeLeg(l2, l1.points(e1).X, l1.points(e1).Y, True)
        End If
        Ret = 0
        Return True
    End Function

    ''' <summary>The ends (1 or num) of the two lines that are nearest each other.</summary>
    Private Sub NearEnds(ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByRef e1 As Integer, ByRef e2 As Integer)
        Dim best As Double = Double.MaxValue, d As Double
        For Each i As Integer In New Integer() {1, l1.num}
            For Each j As Integer In New Integer() {1, l2.num}
                d = (l1.points(i).X - l2.points(j).X) ^ 2 + (l1.points(i).Y - l2.points(j).Y) ^ 2
                If d < best Then best = d : e1 = i : e2 = j
            Next
        Next
    End Sub

    ''' <summary>
    ''' Straight - clothoid L1 - arc R - clothoid L2 - straight on the legs a and b that meet at (jx, jy).
    ''' </summary>
    Private Sub FitLL(ByRef Ret As Object, ByRef a As Leg, ByRef b As Leg, ByVal jx As Double, ByVal jy As Double, ByVal L1 As Double, ByVal R As Double, ByVal L2 As Double)
        Dim u1x As Double = -a.rx, u1y As Double = -a.ry, u2x As Double = b.rx, u2y As Double = b.ry
        Dim dl As Double = RoadEXTRAC.NormAngle(Ang(u2x, u2y) - Ang(u1x, u1y))
        Ret = 3
        If R <= 0 Then Exit Sub
        Ret = 1
        If Math.Abs(dl) < 0.000001 Then Exit Sub
        Ret = 4
        If (L1 + L2) / (2 * R) > Math.Abs(dl) + 0.000001 Then Exit Sub
        Dim s As Integer = Math.Sign(dl), x1, y1, p1, k1, x2, y2, p2, k2, h As Double
        Shift(L1, R, x1, y1, p1, k1) : Shift(L2, R, x2, y2, p2, k2)
        Dim b1 As Double = s * (R + p1), b2 As Double = s * (R + p2), det As Double = (-u1y) * u2x - u1x * (-u2y)
        Dim cx As Double = jx + (b1 * u2x - b2 * u1x) / det, cy As Double = jy + ((-u1y) * b2 - (-u2y) * b1) / det
        Dim tsx As Double = cx + b1 * u1y - k1 * u1x, tsy As Double = cy - b1 * u1x - k1 * u1y
        Dim stx As Double = cx + b2 * u2y + k2 * u2x, sty As Double = cy - b2 * u2x + k2 * u2y
        Dim p As List(Of Double()) = Kept(a, tsx, tsy), q As List(Of Double()) = Kept(b, stx, sty)
        Ret = 5
        If p Is Nothing Or q Is Nothing Then Exit Sub
        Dim scx, scy, csx, csy As Double
        OutPts(p)
        OutCurve(tsx, tsy, Ang(u1x, u1y), 0, s / R, L1, scx, scy, h)
        csx = stx - x2 * u2x - s * y2 * u2y : csy = sty - x2 * u2y + s * y2 * u2x
        OutArc(cx, cy, scx, scy, csx, csy, s)
        OutCurve(csx, csy, Ang(u2x, u2y) - s * L2 / (2 * R), s / R, 0, L2, x1, y1, h)
        OutPts(Rev(q))
        Ret = OutSave()
    End Sub

    ''' <summary>Two lines joined by a curve of radius R with clothoids cloto1 in and cloto_out out.</summary>
    Public Sub Line_Line_Curve(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal cloto1 As Single, ByVal R As Single, ByVal cloto_out As Single, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double, Optional ByVal flag As Object = 0)
        Dim a, b As Leg, jx, jy As Double
        OutBegin(Dline)
        If TwoLegs(l1, l2, sx, sy, a, b, jx, jy, Ret) Then FitLL(Ret, a, b, jx, jy, Math.Abs(cloto1), R, Math.Abs(cloto_out))
    End Sub

    ''' <summary>Two lines joined by clothoids only, meeting at radius R (each clothoid is R times half the deflection long).</summary>
    Public Sub Line_Line_Fit_Cloto_Rad(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal R As Single, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double)
        Dim a, b As Leg, jx, jy As Double
        OutBegin(Dline)
        If Not TwoLegs(l1, l2, sx, sy, a, b, jx, jy, Ret) Then Exit Sub
        Dim L As Double = R * Math.Abs(RoadEXTRAC.NormAngle(Ang(b.rx, b.ry) - Ang(-a.rx, -a.ry)))
        FitLL(Ret, a, b, jx, jy, L, R, L)
    End Sub

    ''' <summary>Two lines joined by clothoids only of lengths cloIn and cloOut; the radius where they meet follows.</summary>
    Public Sub Line_Line_Fit_Cloto_Len(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal cloIn As Single, ByVal cloOut As Single, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double)
        Dim a, b As Leg, jx, jy As Double
        OutBegin(Dline)
        If Not TwoLegs(l1, l2, sx, sy, a, b, jx, jy, Ret) Then Exit Sub
        Dim dl As Double = Math.Abs(RoadEXTRAC.NormAngle(Ang(b.rx, b.ry) - Ang(-a.rx, -a.ry)))
        Ret = 3
        If Math.Abs(cloIn) + Math.Abs(cloOut) = 0 Then Exit Sub
        Ret = 1
        If dl < 0.000001 Then Exit Sub
        FitLL(Ret, a, b, jx, jy, Math.Abs(cloIn), (Math.Abs(cloIn) + Math.Abs(cloOut)) / (2 * dl), Math.Abs(cloOut))
    End Sub

    ''' <summary>
    ''' The S from (x0, y0, h0): half one turns s * d1, half two turns back d2. ends is the length
    ''' of the clothoids at the straights (the reverse point has none); a negative ends makes each
    ''' half two clothoids only, R times its turn long. Returns the end.
    ''' </summary>
    Private Sub SChain(ByVal x0 As Double, ByVal y0 As Double, ByVal h0 As Double, ByVal s As Integer, ByVal R As Double, ByVal ends As Double, ByVal d1 As Double, ByVal d2 As Double, ByVal draw As Boolean, ByRef x As Double, ByRef y As Double, ByRef h As Double)
        Dim k As Double = s / R, e1, m1, e2, m2 As Double
        If ends < 0 Then
            e1 = R * d1 : m1 = e1 : e2 = R * d2 : m2 = e2
        Else
            e1 = ends : e2 = ends
        End If
        Dim pcs As Double()() = {New Double() {0, k, e1}, New Double() {k, k, R * d1 - (e1 + m1) / 2}, New Double() {k, 0, m1},
                                 New Double() {0, -k, m2}, New Double() {-k, -k, R * d2 - (e2 + m2) / 2}, New Double() {-k, 0, e2}}
        x = x0 : y = y0 : h = h0
        For Each c As Double() In pcs
            If c(2) <= 0.000001 Then Continue For
            If draw And c(0) = c(1) Then
                Dim xe, ye, he As Double
                Walk(x, y, h, c(0), c(1), c(2), c(2), xe, ye, he)
                OutArc(x - Math.Sin(h) / c(0), y + Math.Cos(h) / c(0), x, y, xe, ye, Math.Sign(c(0)))
                x = xe : y = ye : h = he
            ElseIf draw Then
                OutCurve(x, y, h, c(0), c(1), c(2), x, y, h)
            Else
                Walk(x, y, h, c(0), c(1), c(2), c(2), x, y, h)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A reverse curve (an S) from the end of the first line onto the second line, turning first
    ''' toward it: arcs of radius R with clothoids ends long at the straights, or clothoids only
    ''' (ends negative). The turns of the two halves are found so that the S ends on the second line.
    ''' </summary>
    Private Sub FitS(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal R As Double, ByVal ends As Double)
        Ret = 2
        If l1.num < 2 Or l2.num < 2 Then Exit Sub
        Ret = 3
        If R <= 0 Then Exit Sub
        Dim e1, e2 As Integer
        NearEnds(l1, l2, e1, e2)
        Dim a As Leg = MakeLeg(l1, l2.points(e2).X, l2.points(e2).Y), b As Leg = MakeLeg(l2, l1.points(e1).X, l1.points(e1).Y)
        Dim h1 As Double = Ang(-a.rx, -a.ry), dl As Double = RoadEXTRAC.NormAngle(Ang(b.rx, b.ry) - h1)
        Dim s As Integer = Math.Sign(-(b.Ex - a.Ex) * Math.Sin(h1) + (b.Ey - a.Ey) * Math.Cos(h1))
        Ret = 1
        If s = 0 Then Exit Sub
        ' Half two turns back d2 = d1 - s * dl; both turns must hold their clothoids.
        Dim lo As Double = Math.Max(0, s * dl) + Math.Max(ends, 0) / (2 * R) + 0.000001, hi As Double = Math.PI
        Dim f0, f1, x, y, h, d As Double, found As Boolean
        For i As Integer = 0 To 400
            d = lo + (hi - lo) * i / 400
            SChain(a.Ex, a.Ey, h1, s, R, ends, d, d - s * dl, False, x, y, h)
            f1 = -(x - b.Ex) * b.ry + (y - b.Ey) * b.rx
            If i > 0 AndAlso Math.Sign(f1) <> Math.Sign(f0) Then
                Dim dlo As Double = d - (hi - lo) / 400, dhi As Double = d
                For k As Integer = 1 To 60
                    d = (dlo + dhi) / 2
                    SChain(a.Ex, a.Ey, h1, s, R, ends, d, d - s * dl, False, x, y, h)
                    If Math.Sign(-(x - b.Ex) * b.ry + (y - b.Ey) * b.rx) = Math.Sign(f0) Then dlo = d Else dhi = d
                Next
                found = True
                Exit For
            End If
            f0 = f1
        Next
        If Not found Then Exit Sub
        Dim q As List(Of Double()) = Kept(b, x, y)
        Ret = 5
        If q Is Nothing Then Exit Sub
        OutPts(a.Pts)
        SChain(a.Ex, a.Ey, h1, s, R, ends, d, d - s * dl, True, x, y, h)
        OutPts(Rev(q))
        Ret = OutSave()
    End Sub

    ''' <summary>A reverse curve of radius R from the end of the first line to the second, with clothoids cloto1 at the straights.</summary>
    Public Sub Line_Line_ReCurve(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal cloto1 As Single, ByVal R As Single, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double, Optional ByVal flag As Object = 0)
        OutBegin(Dline)
        FitS(Ret, l1, l2, R, Math.Abs(cloto1))
    End Sub

    ''' <summary>A reverse clothoid from the end of the first line to the second: clothoids only, meeting at radius R.</summary>
    Public Sub Line_Line_Fit_ReCloto(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal R As Single, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double)
        OutBegin(Dline)
        FitS(Ret, l1, l2, R, -1)
    End Sub

    ''' <summary>
    ''' Clothoids from each line into the picked arc's circle (centre and radius kept), their lengths
    ''' from the circle's distance to the line. With outside set the circle lies outside the angle
    ''' of the lines and the road turns the reverse way round it (a loop).
    ''' </summary>
    Private Sub FitLAL(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByRef c As arcs, ByVal outside As Boolean)
        Dim a, b As Leg, jx, jy As Double
        If Not TwoLegs(l1, l2, 0, 0, a, b, jx, jy, Ret) Then Exit Sub
        Ret = 3
        If c.r <= 0 Then Exit Sub
        Dim u1x As Double = -a.rx, u1y As Double = -a.ry, u2x As Double = b.rx, u2y As Double = b.ry, R As Double = c.r
        Dim dl As Double = RoadEXTRAC.NormAngle(Ang(u2x, u2y) - Ang(u1x, u1y))
        Dim sd1 As Double = -(c.xc - jx) * u1y + (c.yc - jy) * u1x, sd2 As Double = -(c.xc - jx) * u2y + (c.yc - jy) * u2x
        Dim s As Integer = Math.Sign(sd1)
        Ret = 1
        If s = 0 Or Math.Sign(sd2) <> s Or (s = Math.Sign(dl)) = outside Then Exit Sub
        Dim La As Double = LengthForShift(Math.Abs(sd1) - R, R), Lb As Double = LengthForShift(Math.Abs(sd2) - R, R)
        If Math.Abs(sd1) < R Or Math.Abs(sd2) < R Or La < 0 Or Lb < 0 Then Exit Sub
        Ret = 4
        If (La + Lb) / (2 * R) > IIf(outside, 2 * Math.PI - Math.Abs(dl), Math.Abs(dl)) Then Exit Sub
        Dim x1, y1, p1, k1, x2, y2, p2, k2, h, scx, scy As Double
        Shift(La, R, x1, y1, p1, k1) : Shift(Lb, R, x2, y2, p2, k2)
        Dim tsx As Double = c.xc + sd1 * u1y - k1 * u1x, tsy As Double = c.yc - sd1 * u1x - k1 * u1y
        Dim stx As Double = c.xc + sd2 * u2y + k2 * u2x, sty As Double = c.yc - sd2 * u2x + k2 * u2y
        Dim p As List(Of Double()) = Kept(a, tsx, tsy), q As List(Of Double()) = Kept(b, stx, sty)
        Ret = 5
        If p Is Nothing Or q Is Nothing Then Exit Sub
        OutPts(p)
        OutCurve(tsx, tsy, Ang(u1x, u1y), 0, s / R, La, scx, scy, h)
        Dim csx As Double = stx - x2 * u2x - s * y2 * u2y, csy As Double = sty - x2 * u2y + s * y2 * u2x
        OutArc(c.xc, c.yc, scx, scy, csx, csy, s)
        OutCurve(csx, csy, Ang(u2x, u2y) - s * Lb / (2 * R), s / R, 0, Lb, x1, y1, h)
        OutPts(Rev(q))
        Ret = OutSave()
    End Sub

    Public Sub Line_Arc_Line_Fit_Cloto(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByRef arc1 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        FitLAL(Ret, l1, l2, arc1, False)
    End Sub

    Public Sub Line_Arc_Line_Fit_ReCloto(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByRef arc1 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        FitLAL(Ret, l1, l2, arc1, True)
    End Sub

    Private Function ArcPt(ByRef c As arcs, ByVal a As Double, ByRef x As Double, ByRef y As Double) As Boolean
        x = c.xc + c.r * Math.Cos(a) : y = c.yc + c.r * Math.Sin(a)
        Return True
    End Function

    ''' <summary>
    ''' Which end of the arc is nearer (px, py): s is +1 when that is its end angle (the road runs
    ''' counter-clockwise to it), else -1; a0 is the angle of the other end.
    ''' </summary>
    Private Function ArcEnd(ByRef c As arcs, ByVal px As Double, ByVal py As Double, ByRef a0 As Double) As Integer
        Dim xa, ya, xb, yb As Double
        ArcPt(c, c.ain, xa, ya) : ArcPt(c, c.aout, xb, yb)
        If (xb - px) ^ 2 + (yb - py) ^ 2 <= (xa - px) ^ 2 + (ya - py) ^ 2 Then a0 = c.ain : Return 1
        a0 = c.aout : Return -1
    End Function

    ''' <summary>
    ''' The straight tangent from the first arc to the second, with a clothoid L1 out of the first
    ''' and L2 into the second. The road runs from the first arc's end nearer the second arc.
    ''' </summary>
    Private Sub FitAA(ByRef Ret As Object, ByRef c1 As arcs, ByRef c2 As arcs, ByVal L1 As Double, ByVal L2 As Double)
        Ret = 3
        If c1.r <= 0 Or c2.r <= 0 Then Exit Sub
        Dim a10, a20, xa, ya, xb, yb, d0 As Double, best As Double = Double.MaxValue, s1, s2 As Integer
        ' The pair of ends, one of each arc, nearest each other.
        For Each e1 As Double In New Double() {c1.ain, c1.aout}
            For Each e2 As Double In New Double() {c2.ain, c2.aout}
                ArcPt(c1, e1, xa, ya) : ArcPt(c2, e2, xb, yb)
                d0 = (xa - xb) ^ 2 + (ya - yb) ^ 2
                If d0 < best Then
                    best = d0 : s1 = IIf(e1 = c1.aout, 1, -1) : s2 = IIf(e2 = c2.ain, 1, -1)
                    a10 = IIf(s1 = 1, c1.ain, c1.aout) : a20 = IIf(s2 = 1, c2.aout, c2.ain)
                End If
            Next
        Next
        Dim x1, y1, p1, k1, x2, y2, p2, k2, h As Double
        Shift(L1, c1.r, x1, y1, p1, k1) : Shift(L2, c2.r, x2, y2, p2, k2)
        Dim r1 As Double = c1.r + p1, r2 As Double = c2.r + p2
        Dim dx As Double = c2.xc - c1.xc, dy As Double = c2.yc - c1.yc, d As Double = Math.Sqrt(dx * dx + dy * dy)
        Ret = 1
        If d = 0 OrElse Math.Abs(s2 * r2 - s1 * r1) >= d Then Exit Sub
        Dim al As Double = Ang(dx, dy) - Math.Asin((s2 * r2 - s1 * r1) / d)
        Dim ux As Double = Math.Cos(al), uy As Double = Math.Sin(al)
        Dim t1x As Double = c1.xc + s1 * r1 * uy, t1y As Double = c1.yc - s1 * r1 * ux
        Dim t2x As Double = c2.xc + s2 * r2 * uy, t2y As Double = c2.yc - s2 * r2 * ux
        Ret = 4
        If (t2x - t1x) * ux + (t2y - t1y) * uy < k1 + k2 Then Exit Sub
        Dim stx As Double = t1x + k1 * ux, sty As Double = t1y + k1 * uy, tsx As Double = t2x - k2 * ux, tsy As Double = t2y - k2 * uy
        Dim csx As Double = stx - x1 * ux - s1 * y1 * uy, csy As Double = sty - x1 * uy + s1 * y1 * ux
        ArcPt(c1, a10, xa, ya)
        OutArc(c1.xc, c1.yc, xa, ya, csx, csy, s1)
        OutCurve(csx, csy, al - s1 * L1 / (2 * c1.r), s1 / c1.r, 0, L1, x1, y1, h)
        OutPts(New List(Of Double()) From {New Double() {stx, sty}, New Double() {tsx, tsy}})
        OutCurve(tsx, tsy, al, 0, s2 / c2.r, L2, x2, y2, h)
        ArcPt(c2, a20, xb, yb)
        OutArc(c2.xc, c2.yc, x2, y2, xb, yb, s2)
        Ret = OutSave()
    End Sub

    ''' <summary>The tangent between two arcs with the clothoid cloto_out out of the first and cloto_in into the second.</summary>
    Public Sub Arc_Arc_Fit_Tangent(ByRef Ret As Object, ByRef arc1 As arcs, ByVal cloto_out As Single, ByVal cloto_in As Single, ByRef arc2 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        FitAA(Ret, arc1, arc2, Math.Abs(cloto_out), Math.Abs(cloto_in))
    End Sub

    ''' <summary>The tangent between two arcs with clothoids of the same length L at both ends.</summary>
    Public Sub Arc_Arc_Fit_Tangent_Len(ByRef Ret As Object, ByRef arc1 As arcs, ByRef arc2 As arcs, ByVal L As Single, ByVal Dline As Single)
        OutBegin(Dline)
        FitAA(Ret, arc1, arc2, Math.Abs(L), Math.Abs(L))
    End Sub

    ''' <summary>The tangent from the arc, through a clothoid of length cloto_out, to the point (px, py).</summary>
    Public Sub Arc_Point_Fit_Tangent(ByRef Ret As Object, ByVal px As Double, ByVal py As Double, ByVal cloto_out As Single, ByRef arc1 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        Ret = 3
        If arc1.r <= 0 Then Exit Sub
        Dim a0 As Double, s As Integer = ArcEnd(arc1, px, py, a0), L As Double = Math.Abs(cloto_out)
        Dim x1, y1, p1, k1, h, xa, ya As Double
        Shift(L, arc1.r, x1, y1, p1, k1)
        Dim rr As Double = arc1.r + p1, vx As Double = arc1.xc - px, vy As Double = arc1.yc - py, d As Double = Math.Sqrt(vx * vx + vy * vy)
        Ret = 1
        If d <= rr Then Exit Sub
        Dim al As Double = Ang(vx, vy) - Math.PI + Math.Asin(s * rr / d), ux As Double = Math.Cos(al), uy As Double = Math.Sin(al)
        Dim tx As Double = arc1.xc + s * rr * uy, ty As Double = arc1.yc - s * rr * ux
        Dim stx As Double = tx + k1 * ux, sty As Double = ty + k1 * uy
        Ret = 5
        If (px - stx) * ux + (py - sty) * uy < 0 Then Exit Sub
        Dim csx As Double = stx - x1 * ux - s * y1 * uy, csy As Double = sty - x1 * uy + s * y1 * ux
        ArcPt(arc1, a0, xa, ya)
        OutArc(arc1.xc, arc1.yc, xa, ya, csx, csy, s)
        OutCurve(csx, csy, al - s * L / (2 * arc1.r), s / arc1.r, 0, L, x1, y1, h)
        OutPts(New List(Of Double()) From {New Double() {stx, sty}, New Double() {px, py}})
        Ret = OutSave()
    End Sub

    ''' <summary>An arc leaving the end of the line nearer (px, py) along it and passing through (px, py).</summary>
    Public Sub LineEdge_Point_FitArc(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByVal Dline As Single, ByVal px As Double, ByVal py As Double)
        OutBegin(Dline)
        Ret = 2
        If l1.num < 2 Then Exit Sub
        Dim g As Leg = MakeLeg(l1, px, py)
        Dim vx As Double = px - g.Ex, vy As Double = py - g.Ey, nv As Double = g.ry * vx - g.rx * vy
        Ret = 1
        If Math.Abs(nv) < 0.000001 Then Exit Sub
        ' The left normal of the way in is (ry, -rx); the centre lies on the point's side.
        Dim R As Double = (vx * vx + vy * vy) / (2 * Math.Abs(nv)), s As Integer = Math.Sign(nv)
        OutArc(g.Ex + s * R * g.ry, g.Ey - s * R * g.rx, g.Ex, g.Ey, px, py, s)
        Ret = OutSave()
    End Sub

    ''' <summary>An arc of radius R leaving the end of the line nearer the side point, turning toward it and ending abreast of it.</summary>
    Public Sub LineEdge_Radius_FitArc(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByVal R As Double, ByVal Dline As Single, ByVal sx As Double, ByVal sy As Double)
        OutBegin(Dline)
        Ret = 2
        If l1.num < 2 Then Exit Sub
        Ret = 3
        If R <= 0 Then Exit Sub
        Dim g As Leg = MakeLeg(l1, sx, sy)
        Dim s As Integer = Math.Sign(g.ry * (sx - g.Ex) - g.rx * (sy - g.Ey))
        Ret = 1
        If s = 0 Then Exit Sub
        Dim cx As Double = g.Ex + s * R * g.ry, cy As Double = g.Ey - s * R * g.rx, a As Double = Ang(sx - cx, sy - cy)
        OutArc(cx, cy, g.Ex, g.Ey, cx + R * Math.Cos(a), cy + R * Math.Sin(a), s)
        Ret = OutSave()
    End Sub

    ''' <summary>An arc leaving the end of the first line along it and tangent to the second line, which it meets.</summary>
    Public Sub LineEdge_Line_FitArc(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef l2 As RoadEXTRAC.Rline, ByVal Dline As Single)
        Dim a, b As Leg, jx, jy As Double
        OutBegin(Dline)
        If Not TwoLegs(l1, l2, 0, 0, a, b, jx, jy, Ret) Then Exit Sub
        Dim dl As Double = RoadEXTRAC.NormAngle(Ang(b.rx, b.ry) - Ang(-a.rx, -a.ry)), T As Double = (a.Ex - jx) * a.rx + (a.Ey - jy) * a.ry
        Ret = 1
        If Math.Abs(dl) < 0.000001 Then Exit Sub
        Ret = 5
        If T <= 0 Then Exit Sub
        Dim s As Integer = Math.Sign(dl), R As Double = T / Math.Tan(Math.Abs(dl) / 2)
        Dim stx As Double = jx + T * b.rx, sty As Double = jy + T * b.ry, q As List(Of Double()) = Kept(b, stx, sty)
        If q Is Nothing Then Exit Sub
        OutArc(a.Ex + s * R * a.ry, a.Ey - s * R * a.rx, a.Ex, a.Ey, stx, sty, s)
        OutPts(Rev(q))
        Ret = OutSave()
    End Sub

    ''' <summary>
    ''' A clothoid from one arc into another that lies inside it, both turning the same way: dir and
    ''' the radii give the way (the caller's rule: for a smaller first arc dir is the way, else its
    ''' opposite; +1 counter-clockwise).
    ''' </summary>
    Public Sub Arc_Arc_Fit_Cloto(ByRef Ret As Object, ByRef arc1 As arcs, ByRef arc2 As arcs, ByVal Dline As Single, ByVal dir As Short)
        OutBegin(Dline)
        Ret = 3
        If arc1.r <= 0 Or arc2.r <= 0 Or arc1.r = arc2.r Then Exit Sub
        Dim s As Integer = IIf(arc1.r < arc2.r, dir, -dir)
        Dim k1 As Double = s / arc1.r, k2 As Double = s / arc2.r
        Dim D As Double = Math.Sqrt((arc2.xc - arc1.xc) ^ 2 + (arc2.yc - arc1.yc) ^ 2)
        Ret = 1
        If s = 0 Or D >= Math.Abs(arc1.r - arc2.r) Then Exit Sub
        ' From the point at angle 0 of the first circle: the distance of the end circle's centre
        ' from the first centre falls from |r1 - r2| as the clothoid grows; find the length for D.
        Dim x0 As Double = arc1.xc + arc1.r, y0 As Double = arc1.yc, h0 As Double = s * Math.PI / 2
        Dim lo As Double = 0, hi As Double = 2 * Math.PI * Math.Max(arc1.r, arc2.r), L, x, y, h, ex, ey As Double
        Dim ok As Boolean
        For i As Integer = 1 To 200
            L = hi * i / 200
            Walk(x0, y0, h0, k1, k2, L, L, x, y, h)
            ex = x - Math.Sin(h) / k2 : ey = y + Math.Cos(h) / k2
            If Math.Sqrt((ex - arc1.xc) ^ 2 + (ey - arc1.yc) ^ 2) <= D Then
                lo = hi * (i - 1) / 200 : hi = L : ok = True : Exit For
            End If
        Next
        If Not ok Then Exit Sub
        For i As Integer = 1 To 60
            L = (lo + hi) / 2
            Walk(x0, y0, h0, k1, k2, L, L, x, y, h)
            ex = x - Math.Sin(h) / k2 : ey = y + Math.Cos(h) / k2
            If Math.Sqrt((ex - arc1.xc) ^ 2 + (ey - arc1.yc) ^ 2) > D Then lo = L Else hi = L
        Next
        ' Turn the start round the first centre so that the end circle's centre falls on the second's.
        Dim b As Double = Ang(arc2.xc - arc1.xc, arc2.yc - arc1.yc) - Ang(ex - arc1.xc, ey - arc1.yc)
        Dim sa As Double = b, xa, ya, xe, ye As Double
        x0 = arc1.xc + arc1.r * Math.Cos(sa) : y0 = arc1.yc + arc1.r * Math.Sin(sa)
        ArcPt(arc1, IIf(s > 0, arc1.ain, arc1.aout), xa, ya)
        OutArc(arc1.xc, arc1.yc, xa, ya, x0, y0, s)
        OutCurve(x0, y0, h0 + b, k1, k2, L, xe, ye, h)
        ArcPt(arc2, IIf(s > 0, arc2.aout, arc2.ain), xa, ya)
        OutArc(arc2.xc, arc2.yc, xe, ye, xa, ya, s)
        Ret = OutSave()
    End Sub

    ''' <summary>A clothoid from the line into the arc's circle; its length from the circle's distance to the line.</summary>
    Public Sub Line_Arc_Fit_Cloto(ByRef Ret As Object, ByRef l1 As RoadEXTRAC.Rline, ByRef arc1 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        Ret = 2
        If l1.num < 2 Then Exit Sub
        Ret = 3
        If arc1.r <= 0 Then Exit Sub
        Dim g As Leg = MakeLeg(l1, arc1.xc, arc1.yc), ux As Double = -g.rx, uy As Double = -g.ry, R As Double = arc1.r
        Dim sd As Double = -(arc1.xc - g.Ex) * uy + (arc1.yc - g.Ey) * ux, s As Integer = Math.Sign(sd)
        Dim L As Double = LengthForShift(Math.Abs(sd) - R, R)
        Ret = 1
        If s = 0 Or Math.Abs(sd) < R Or L < 0 Then Exit Sub
        Dim x1, y1, p1, k1, h, scx, scy, xa, ya As Double
        Shift(L, R, x1, y1, p1, k1)
        Dim tsx As Double = arc1.xc + sd * uy - k1 * ux, tsy As Double = arc1.yc - sd * ux - k1 * uy
        Dim p As List(Of Double()) = Kept(g, tsx, tsy)
        Ret = 5
        If p Is Nothing Then Exit Sub
        OutPts(p)
        OutCurve(tsx, tsy, Ang(ux, uy), 0, s / R, L, scx, scy, h)
        ArcPt(arc1, IIf(s > 0, arc1.aout, arc1.ain), xa, ya)
        OutArc(arc1.xc, arc1.yc, scx, scy, xa, ya, s)
        Ret = OutSave()
    End Sub

    ''' <summary>
    ''' An arc leaving the first arc's end nearer the second arc along it and tangent to the second
    ''' arc's circle; of the arcs that do, the one of smallest radius.
    ''' </summary>
    Public Sub Connect_Arcs(ByRef Ret As Object, ByRef arc1 As arcs, ByRef arc2 As arcs, ByVal Dline As Single)
        OutBegin(Dline)
        Ret = 3
        If arc1.r <= 0 Or arc2.r <= 0 Then Exit Sub
        Dim xa, ya, xb, yb, a0 As Double
        ArcPt(arc2, (arc2.ain + arc2.aout) / 2, xb, yb)
        Dim s1 As Integer = ArcEnd(arc1, xb, yb, a0)
        ArcPt(arc1, IIf(s1 = 1, arc1.aout, arc1.ain), xa, ya)
        ' The way along the first arc at its end, and the left normal of that way.
        Dim ea As Double = Ang(xa - arc1.xc, ya - arc1.yc), ux As Double = -s1 * Math.Sin(ea), uy As Double = s1 * Math.Cos(ea)
        Dim nx As Double = -uy, ny As Double = ux, wx As Double = xa - arc2.xc, wy As Double = ya - arc2.yc
        Dim best As Double = Double.MaxValue, rr, ox, oy, bs As Double, bside As Integer
        For Each sg As Integer In New Integer() {1, -1}
            For Each tg As Integer In New Integer() {1, -1}
                Dim den As Double = 2 * sg * (nx * wx + ny * wy) - 2 * tg * arc2.r
                If den = 0 Then Continue For
                rr = (arc2.r ^ 2 - (wx * wx + wy * wy)) / den
                If rr > 0.001 And rr < best Then best = rr : bside = sg
            Next
        Next
        Ret = 1
        If best = Double.MaxValue Then Exit Sub
        ox = xa + bside * best * nx : oy = ya + bside * best * ny
        ' The touching point lies on the line of the two centres.
        Dim dd As Double = Math.Sqrt((ox - arc2.xc) ^ 2 + (oy - arc2.yc) ^ 2)
        If dd = 0 Then Exit Sub
        Dim tx As Double = arc2.xc + arc2.r * (ox - arc2.xc) / dd, ty As Double = arc2.yc + arc2.r * (oy - arc2.yc) / dd
        If Math.Abs(Math.Sqrt((tx - ox) ^ 2 + (ty - oy) ^ 2) - best) > 0.001 Then tx = arc2.xc - arc2.r * (ox - arc2.xc) / dd : ty = arc2.yc - arc2.r * (oy - arc2.yc) / dd
        bs = 0
        OutArc(ox, oy, xa, ya, tx, ty, bside)
        Ret = OutSave()
    End Sub

#End Region

End Module

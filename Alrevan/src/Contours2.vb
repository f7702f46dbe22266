Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization

''' <summary>
''' The surface build of the contours panels: the points and break lines of topography or
''' design are triangulated inside the border, the triangles go to the surface files
''' (.cor/.tri, design .dor/.dri: "x y z" a point, z in hundredths above the base level lh,
''' and the 0-based line numbers of its points a triangle, as part 004 reads them; lh is the
''' lowest point height, rounded, plus 250), topography also fills the earthworks grid
''' (.par, .g, .brd) and design its second numbers, and the contours and triangles are written
''' to the layer files.
''' </summary>
Module Contours2

    Private ReadOnly inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>Straight distance between (x1, y1) and (x2, y2).</summary>
    Public Function distanceA(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1))
    End Function

    ''' <summary>
    ''' The point (xa, ya) and heading ang (radians from the x axis) at station st of a road
    ''' centre line: the IPs, their clothoids and radii (x, y, clo, r, clo2, nIP) and the other
    ''' arrays as RoadCenterLine2.CenterLine2 gives them.
    ''' </summary>
    Public Sub OnCenter3(ByRef x() As Double, ByRef y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByRef rx() As Double, ByRef ry() As Double, ByRef curvType() As Short, ByVal nIP As Short, ByRef cx() As Double, ByRef cy() As Double, ByRef bearings() As Double, ByRef stations() As Single, ByVal st As Double, ByRef ang As Single, ByRef xa As Double, ByRef ya As Double)
        Dim a As Object = 0, px As Object = xa, py As Object = ya
        RoadCenterLine.OnCenter2(x, y, clo, r, clo2, rx, ry, curvType, nIP, cx, cy, stations, st, a, px, py)
        ang = CSng(a) : xa = CDbl(px) : ya = CDbl(py)
    End Sub

    Friend Function DxfNum(ByVal v As Double) As String
        Return v.ToString("0.0###", inv)
    End Function

    ''' <summary>True when (x, y) lies inside the polygon px(1..count), py(1..count).</summary>
    Public Function InsidePolygon(ByVal x As Double, ByVal y As Double, ByVal px() As Double, ByVal py() As Double, ByVal count As Integer) As Boolean
        Dim inside As Boolean = False
        Dim j As Integer = count
        For i As Integer = 1 To count
            If (py(i) > y) <> (py(j) > y) AndAlso x < (px(j) - px(i)) * (y - py(i)) / (py(j) - py(i)) + px(i) Then inside = Not inside
            j = i
        Next
        Return inside
    End Function

    ''' <summary>Height of (x, y) on triangle t of the surface, or Nothing when outside it.</summary>
    Private Function PlaneHeight(ByVal x As Double, ByVal y As Double, ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal t As Integer) As Double?
        Dim a = tri(3 * t), b = tri(3 * t + 1), c = tri(3 * t + 2)
        Dim d As Double = (py(b) - py(c)) * (px(a) - px(c)) + (px(c) - px(b)) * (py(a) - py(c))
        If d = 0 Then Return Nothing
        Dim l1 As Double = ((py(b) - py(c)) * (x - px(c)) + (px(c) - px(b)) * (y - py(c))) / d
        Dim l2 As Double = ((py(c) - py(a)) * (x - px(c)) + (px(a) - px(c)) * (y - py(c))) / d
        Dim l3 As Double = 1 - l1 - l2
        If l1 < -0.000000001 Or l2 < -0.000000001 Or l3 < -0.000000001 Then Return Nothing
        Return l1 * pz(a) + l2 * pz(b) + l3 * pz(c)
    End Function

    Private Function SurfaceHeight(ByVal x As Double, ByVal y As Double, ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer)) As Double?
        For t As Integer = 0 To tri.Count \ 3 - 1
            Dim h As Double? = PlaneHeight(x, y, px, py, pz, tri, t)
            If h.HasValue Then Return h
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the topography surface (FirstLayer = Topocontours0) or the design surface
    ''' (Designcontours0) from the points list, the break lines (lines marked as break lines
    ''' are kept as triangle edges) and, for design, the design planes, inside Border(1) (a
    ''' count of 0 takes everything). FixBorders adds the border itself to the surface, with
    ''' heights from the surface, so the surface ends on it; MaxLength drops triangles with a
    ''' longer side. Unless TrianglesOnly is set, contours every Interval (0: the smallest
    ''' interval of the used layers) go to the five contour layers, each contour to the first
    ''' used layer, by falling interval, whose interval divides its height (interval 0 takes
    ''' all); waschanged marks the layers written. Smooth draws each contour through more
    ''' points (Smoothlevel 0 ten a side, 9 none). ShowTriangles writes the triangles layer,
    ''' ShowBorder the outline of the surface. Reserved and Silent are not read. False when
    ''' there are fewer than three points with heights or the files cannot be written.
    ''' </summary>
    Public Function bw(ByRef Border() As Cbordertype, ByVal FirstLayer As Short, ByVal Interval As Single, ByRef LayersSet() As GeneralParameters.contourslayertype, ByVal ScaleIndex As Short, ByVal ShowTriangles As Short, ByVal FixBorders As Short, ByVal Reserved As Short, ByVal MaxLength As Single, ByVal Silent As Boolean, ByVal Smooth As Short, ByVal ShowBorder As Short, ByVal TrianglesOnly As Short) As Boolean
        Try
            Dim params As GeneralParameters.Parameters
            generalParam.readparameters(params)
            Dim design As Boolean = (FirstLayer <> LayersName("Topocontours0"))
            Dim px As New List(Of Double), py As New List(Of Double), pz As New List(Of Double)
            Dim seg As New List(Of Integer)

            For Each p As MyTopo.TDpoints In If(design, Dpontslist, Tpontslist)
                CoorFindFromList(p)
                If findx <> -5000.555 And findY <> -5000.555 And findh <> -5000 Then px.Add(findx) : py.Add(findY) : pz.Add(findh)
            Next
            ' Break line vertices with a height (0 and -5000 mean none) are surface points; the
            ' lines marked as break lines keep their pieces as edges.
            update.LoadLines(If(design, 1, 0))
            For i As Integer = 1 To tbreaknum
                Dim prev As Integer = -1, first As Integer = -1
                For j As Integer = 1 To tbreak(i).numberofcoor
                    If tbreak(i).CoorH(j) = 0 Or tbreak(i).CoorH(j) = -5000 Then prev = -1 : Continue For
                    px.Add(tbreak(i).Coorx(j)) : py.Add(tbreak(i).Coory(j)) : pz.Add(tbreak(i).CoorH(j))
                    If tbreak(i).BreakLine = 1 And prev >= 0 Then seg.Add(prev) : seg.Add(px.Count - 1)
                    prev = px.Count - 1
                    If j = 1 Then first = prev
                Next
                If tbreak(i).BreakLine = 1 And tbreak(i).closed <> 0 And first >= 0 And prev > first Then seg.Add(prev) : seg.Add(first)
            Next
            If design AndAlso deplanes IsNot Nothing Then
                For Each pl As dplanes_type In deplanes
                    If pl.Coorx Is Nothing Then Continue For
                    Dim first As Integer = px.Count
                    For j As Integer = 1 To pl.numberofcoor
                        px.Add(pl.Coorx(j)) : py.Add(pl.Coory(j)) : pz.Add(pl.CoorH(j))
                        If j > 1 Then seg.Add(px.Count - 2) : seg.Add(px.Count - 1)
                    Next
                    If pl.numberofcoor > 2 Then seg.Add(px.Count - 1) : seg.Add(first)
                Next
            End If
            If px.Count < 3 Then Return False

            Dim hasBorder As Boolean = Border IsNot Nothing AndAlso Border.Length > 1 AndAlso Border(1).num >= 3
            Dim bx(), by() As Double, bn As Integer
            If hasBorder Then bx = Border(1).X : by = Border(1).Y : bn = Border(1).num
            Dim tri As List(Of Integer) = Triangulate(px, py, pz, seg)
            If hasBorder And FixBorders <> 0 Then
                ' The border corners get heights from the surface; the points outside go, and the
                ' border pieces are kept as edges.
                Dim qx As New List(Of Double), qy As New List(Of Double), qz As New List(Of Double), qseg As New List(Of Integer)
                Dim map As New Dictionary(Of Integer, Integer)
                For i As Integer = 0 To px.Count - 1
                    If InsidePolygon(px(i), py(i), bx, by, bn) Then map(i) = qx.Count : qx.Add(px(i)) : qy.Add(py(i)) : qz.Add(pz(i))
                Next
                For i As Integer = 0 To seg.Count - 1 Step 2
                    If map.ContainsKey(seg(i)) And map.ContainsKey(seg(i + 1)) Then qseg.Add(map(seg(i))) : qseg.Add(map(seg(i + 1)))
                Next
                Dim prev As Integer = -1
                For i As Integer = 1 To bn
                    Dim h As Double? = SurfaceHeight(bx(i), by(i), px, py, pz, tri)
                    If Not h.HasValue Then prev = -1 : Continue For
                    If prev >= 0 AndAlso (qx(prev) <> bx(i) Or qy(prev) <> by(i)) Then qseg.Add(prev) : qseg.Add(qx.Count)
                    prev = qx.Count
                    qx.Add(bx(i)) : qy.Add(by(i)) : qz.Add(h.Value)
                Next
                px = qx : py = qy : pz = qz : seg = qseg
                tri = Triangulate(px, py, pz, seg)
            End If
            ' Triangles outside the border, or with a side longer than MaxLength, are dropped.
            Dim kept As New List(Of Integer)
            For t As Integer = 0 To tri.Count \ 3 - 1
                Dim a = tri(3 * t), b = tri(3 * t + 1), c = tri(3 * t + 2)
                If hasBorder AndAlso Not InsidePolygon((px(a) + px(b) + px(c)) / 3, (py(a) + py(b) + py(c)) / 3, bx, by, bn) Then Continue For
                If MaxLength > 0 AndAlso (distanceA(px(a), py(a), px(b), py(b)) > MaxLength Or distanceA(px(b), py(b), px(c), py(c)) > MaxLength Or distanceA(px(c), py(c), px(a), py(a)) > MaxLength) Then Continue For
                kept.Add(a) : kept.Add(b) : kept.Add(c)
            Next
            If kept.Count = 0 Then Return False
            tri = kept

            If Not design Then
                Dim low As Short = Short.MaxValue
                For Each p As MyTopo.TDpoints In Tpontslist
                    CoorFindFromList(p)
                    If findh <> -5000 Then low = Math.Min(low, CShort(findh))
                Next
                lh = If(low = Short.MaxValue, CShort(Math.Round(tri.Min(Function(i) pz(i)))), low) + 250S
            End If
            WriteSurface(px, py, pz, tri, project & If(design, ".dor", ".cor"), project & If(design, ".dri", ".tri"))
            WriteGrid(px, py, pz, tri, design)

            If ShowTriangles <> 0 Then WriteTriangles(px, py, pz, tri, LayersName(If(design, "Designtriangles", "Topotriangles")))
            For k As Integer = 0 To 4
                waschanged(k) = False
            Next
            If TrianglesOnly = 0 Then
                Dim stp As Single = Interval
                If stp <= 0 Then
                    stp = 0
                    For k As Integer = 0 To 4
                        If LayersSet(k).Unused = 0 And LayersSet(k).intervals > 0 And (stp = 0 Or LayersSet(k).intervals < stp) Then stp = LayersSet(k).intervals
                    Next
                    If stp = 0 Then stp = 1
                End If
                Dim pieces As Integer = If(Smooth <> 0, 10 - Math.Max(0, Math.Min(9, CInt(params.Smoothlevel))), 1)
                WriteContours(px, py, pz, tri, stp, FirstLayer, LayersSet, pieces, If(ShowBorder <> 0, Outline(tri), Nothing))
            End If
            Return True
        Catch ex As Exception
            Logger.LogError("bw: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function Triangulate(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal seg As List(Of Integer)) As List(Of Integer)
        Triangulation.SplitBreakLines(px, py, pz, seg)
        Return Triangulation.Delaunay(px.ToArray(), py.ToArray(), px.Count)
    End Function

    ''' <summary>The sides that belong to one triangle only, as pairs of point numbers.</summary>
    Private Function Outline(ByVal tri As List(Of Integer)) As List(Of Integer)
        Dim count As New Dictionary(Of Long, Integer)
        For i As Integer = 0 To tri.Count - 1
            Dim a As Long = tri(i), b As Long = tri(If(i Mod 3 = 2, i - 2, i + 1))
            Dim key As Long = Math.Min(a, b) * 100000000L + Math.Max(a, b)
            count(key) = If(count.ContainsKey(key), count(key), 0) + 1
        Next
        Dim result As New List(Of Integer)
        For Each kv In count
            If kv.Value = 1 Then result.Add(CInt(kv.Key \ 100000000L)) : result.Add(CInt(kv.Key Mod 100000000L))
        Next
        Return result
    End Function

    ''' <summary>The points the triangles use and the triangles, by the 0-based line numbers of their points.</summary>
    Private Sub WriteSurface(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal pointsFile As String, ByVal trianglesFile As String)
        Dim num As New Dictionary(Of Integer, Integer)
        Dim pts As New List(Of String), tris As New List(Of String)
        For i As Integer = 0 To tri.Count - 1
            If Not num.ContainsKey(tri(i)) Then
                num(tri(i)) = num.Count
                pts.Add(DxfNum(px(tri(i))) & " " & DxfNum(py(tri(i))) & " " & ((pz(tri(i)) - lh) * 100).ToString("0.##", inv))
            End If
        Next
        For t As Integer = 0 To tri.Count - 1 Step 3
            tris.Add(num(tri(t)) & " " & num(tri(t + 1)) & " " & num(tri(t + 2)))
        Next
        File.WriteAllLines(pointsFile, pts)
        File.WriteAllLines(trianglesFile, tris)
    End Sub

    ''' <summary>
    ''' Topography: a grid of at most 400 cells a side over the surface (.par: di, dj, Nx, ny,
    ''' lx, ly, lh), its node heights in hundredths above lh in .g (both numbers, -25100 where
    ''' the surface has none) and the first and last node with a height of each row in .brd.
    ''' Design: the second number of each node the design surface covers.
    ''' </summary>
    Private Sub WriteGrid(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal design As Boolean)
        Dim rec As two_longs
        Dim f As Integer = FreeFile()
        If design Then
            If Dir(project & ".g") = "" Or Nx <= 0 Or ny <= 0 Then Exit Sub
        Else
            Dim minx = tri.Min(Function(i) px(i)), maxx = tri.Max(Function(i) px(i))
            Dim miny = tri.Min(Function(i) py(i)), maxy = tri.Max(Function(i) py(i))
            di = Math.Max(0.01, Math.Ceiling(Math.Max(maxx - minx, maxy - miny) / 4) / 100)
            dj = di : lx = minx : ly = miny
            Nx = CInt(Math.Ceiling((maxx - minx) / di)) : ny = CInt(Math.Ceiling((maxy - miny) / dj))
            File.WriteAllText(project & ".par", String.Join(",", DxfNum(di), DxfNum(dj), Nx, ny, DxfNum(lx), DxfNum(ly), lh) & vbCrLf)
            If File.Exists(project & ".g") Then File.Delete(project & ".g")
        End If
        Dim gx As Double = lx, gy As Double = ly, gdi As Double = di, gdj As Double = dj
        Dim g(Nx, ny) As Integer
        For j As Integer = 0 To ny
            For i As Integer = 0 To Nx
                g(i, j) = -25100
            Next
        Next
        For t As Integer = 0 To tri.Count \ 3 - 1
            Dim i0 = Math.Max(0, CInt(Math.Floor((Math.Min(px(tri(3 * t)), Math.Min(px(tri(3 * t + 1)), px(tri(3 * t + 2)))) - gx) / gdi)))
            Dim i1 = Math.Min(Nx, CInt(Math.Ceiling((Math.Max(px(tri(3 * t)), Math.Max(px(tri(3 * t + 1)), px(tri(3 * t + 2)))) - gx) / gdi)))
            Dim j0 = Math.Max(0, CInt(Math.Floor((Math.Min(py(tri(3 * t)), Math.Min(py(tri(3 * t + 1)), py(tri(3 * t + 2)))) - gy) / gdj)))
            Dim j1 = Math.Min(ny, CInt(Math.Ceiling((Math.Max(py(tri(3 * t)), Math.Max(py(tri(3 * t + 1)), py(tri(3 * t + 2)))) - gy) / gdj)))
            For j As Integer = j0 To j1
                For i As Integer = i0 To i1
                    Dim h As Double? = PlaneHeight(gx + i * gdi, gy + j * gdj, px, py, pz, tri, t)
                    If h.HasValue Then g(i, j) = CInt(Math.Round((h.Value - lh) * 100))
                Next
            Next
        Next
        FileOpen(f, project & ".g", OpenMode.Random, , , 8)
        Dim rows As New List(Of String)
        If Not design Then ReDim MODULE11.Borders(1000, 2)
        For j As Integer = 0 To ny
            Dim firstI As Integer = Nx, lastI As Integer = 0, found As Boolean = False
            For i As Integer = 0 To Nx
                If design Then
                    If g(i, j) = -25100 Then Continue For
                    FileGet(f, rec, j * (Nx + 1) + i + 1)
                    rec.second_number = g(i, j)
                Else
                    rec.first_number = g(i, j) : rec.second_number = g(i, j)
                    If g(i, j) <> -25100 Then
                        If Not found Then firstI = i
                        lastI = i : found = True
                    End If
                End If
                FilePut(f, rec, j * (Nx + 1) + i + 1)
            Next
            rows.Add(firstI & "," & lastI)
            If Not design And j <= 1000 Then MODULE11.Borders(j, 1) = firstI : MODULE11.Borders(j, 2) = lastI
        Next
        FileClose(f)
        If Not design Then File.WriteAllLines(project & ".brd", rows)
    End Sub

    Friend Function LayerFile(ByVal layer As Short) As List(Of String)
        Dim lines As New List(Of String)
        Dxftable(CStr(layer), lines)
        Return lines
    End Function

    Friend Sub EndLayerFile(ByVal layer As Short, ByVal lines As List(Of String))
        lines.AddRange({"0", "ENDSEC", "0", "EOF"})
        File.WriteAllLines(project & ".l" & Trim(Str(layer)), lines)
    End Sub

    Private Sub WriteTriangles(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal layer As Short)
        Dim lines As List(Of String) = LayerFile(layer)
        For t As Integer = 0 To tri.Count - 1 Step 3
            lines.AddRange({"0", "3DFACE", "8", "LAYER" & layer})
            For k As Integer = 0 To 3
                Dim v As Integer = tri(t + Math.Min(k, 2))
                lines.AddRange({CStr(10 + k), DxfNum(px(v)), CStr(20 + k), DxfNum(py(v)), CStr(30 + k), DxfNum(pz(v))})
            Next
        Next
        EndLayerFile(layer, lines)
    End Sub

    ''' <summary>
    ''' The contours of the surface every stp, as lists of points (x, y, x, y, ...) with their
    ''' heights. Each triangle gives a piece per height between its lowest and highest corner;
    ''' pieces meeting on a side are joined. A corner at a contour height counts as above it.
    ''' </summary>
    Public Function TraceContours(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal stp As Double, ByRef heights As List(Of Double)) As List(Of List(Of Double))
        Dim pieces As New List(Of Long())   ' key of the start side, key of the end side, level
        Dim ends As New Dictionary(Of Long, List(Of Integer))
        Dim np As Long = px.Count + 1
        Dim cross As New Dictionary(Of Long, Double())
        For t As Integer = 0 To tri.Count - 1 Step 3
            Dim lo = Math.Min(pz(tri(t)), Math.Min(pz(tri(t + 1)), pz(tri(t + 2))))
            Dim hi = Math.Max(pz(tri(t)), Math.Max(pz(tri(t + 1)), pz(tri(t + 2))))
            For lev As Long = CLng(Math.Ceiling(lo / stp - 0.000001)) To CLng(Math.Floor(hi / stp + 0.000001))
                Dim h As Double = lev * stp
                Dim keys As New List(Of Long)
                For k As Integer = 0 To 2
                    Dim a = tri(t + k), b = tri(t + (k + 1) Mod 3)
                    If (pz(a) >= h) <> (pz(b) >= h) Then
                        Dim key As Long = ((Math.Min(a, b) * np + Math.Max(a, b)) * 4000000L) + (lev + 2000000L)
                        If Not cross.ContainsKey(key) Then
                            Dim r As Double = (h - pz(a)) / (pz(b) - pz(a))
                            cross(key) = {px(a) + r * (px(b) - px(a)), py(a) + r * (py(b) - py(a))}
                        End If
                        keys.Add(key)
                    End If
                Next
                If keys.Count = 2 Then
                    pieces.Add({keys(0), keys(1), lev})
                    For Each key In keys
                        If Not ends.ContainsKey(key) Then ends(key) = New List(Of Integer)
                        ends(key).Add(pieces.Count - 1)
                    Next
                End If
            Next
        Next
        Dim used(pieces.Count - 1) As Boolean
        Dim result As New List(Of List(Of Double))
        heights = New List(Of Double)
        For s As Integer = 0 To pieces.Count - 1
            If used(s) Then Continue For
            used(s) = True
            Dim chain As New LinkedList(Of Long)
            chain.AddLast(pieces(s)(0)) : chain.AddLast(pieces(s)(1))
            For side As Integer = 0 To 1
                Do
                    Dim key As Long = If(side = 0, chain.Last.Value, chain.First.Value)
                    Dim nextPiece As Integer = -1
                    For Each o In ends(key)
                        If Not used(o) Then nextPiece = o
                    Next
                    If nextPiece < 0 Then Exit Do
                    used(nextPiece) = True
                    Dim other As Long = If(pieces(nextPiece)(0) = key, pieces(nextPiece)(1), pieces(nextPiece)(0))
                    If side = 0 Then chain.AddLast(other) Else chain.AddFirst(other)
                Loop
            Next
            Dim line As New List(Of Double)
            For Each key In chain
                line.Add(cross(key)(0)) : line.Add(cross(key)(1))
            Next
            result.Add(line)
            heights.Add(pieces(s)(2) * stp)
        Next
        Return result
    End Function

    ''' <summary>The line through the points, each piece drawn as `pieces` pieces of a Catmull-Rom curve.</summary>
    Private Function SmoothLine(ByVal line As List(Of Double), ByVal pieces As Integer) As List(Of Double)
        Dim n As Integer = line.Count \ 2
        If pieces <= 1 Or n < 3 Then Return line
        Dim closed As Boolean = line(0) = line(2 * n - 2) And line(1) = line(2 * n - 1)
        Dim result As New List(Of Double)
        For i As Integer = 0 To n - 2
            Dim i0 = If(i > 0, i - 1, If(closed, n - 2, 0)), i3 = If(i + 2 < n, i + 2, If(closed, 1, n - 1))
            For s As Integer = 0 To pieces - 1
                Dim u As Double = s / pieces
                For c As Integer = 0 To 1
                    Dim p0 = line(2 * i0 + c), p1 = line(2 * i + c), p2 = line(2 * i + 2 + c), p3 = line(2 * i3 + c)
                    result.Add(0.5 * (2 * p1 + (p2 - p0) * u + (2 * p0 - 5 * p1 + 4 * p2 - p3) * u * u + (3 * p1 - p0 - 3 * p2 + p3) * u * u * u))
                Next
            Next
        Next
        result.Add(line(2 * n - 2)) : result.Add(line(2 * n - 1))
        Return result
    End Function

    Private Sub WriteContours(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer), ByVal stp As Double, ByVal firstLayer As Short, ByVal LayersSet() As GeneralParameters.contourslayertype, ByVal pieces As Integer, ByVal outline As List(Of Integer))
        Dim files(4) As List(Of String)
        Dim order = Enumerable.Range(0, 5).OrderByDescending(Function(k) LayersSet(k).intervals).ToList()
        For k As Integer = 0 To 4
            If File.Exists(project & ".l" & Trim(Str(firstLayer + k))) Then File.Delete(project & ".l" & Trim(Str(firstLayer + k)))
            If LayersSet(k).Unused = 0 Then files(k) = LayerFile(firstLayer + k)
        Next
        If outline IsNot Nothing Then
            Dim k0 As Integer = Array.FindIndex(files, Function(f) f IsNot Nothing)
            For i As Integer = 0 To outline.Count - 1 Step 2
                If k0 < 0 Then Exit For
                Dim a = outline(i), b = outline(i + 1)
                files(k0).AddRange({"0", "LINE", "8", "LAYER" & (firstLayer + k0), "10", DxfNum(px(a)), "20", DxfNum(py(a)), "30", "0", "11", DxfNum(px(b)), "21", DxfNum(py(b)), "31", "0"})
                waschanged(k0) = True
            Next
        End If
        Dim heights As List(Of Double) = Nothing
        Dim lines = TraceContours(px, py, pz, tri, stp, heights)
        For c As Integer = 0 To lines.Count - 1
            Dim h As Double = heights(c), target As Integer = -1
            For Each k In order
                If LayersSet(k).Unused <> 0 Then Continue For
                Dim m As Double = If(LayersSet(k).intervals > 0, h / LayersSet(k).intervals, 0)
                If Math.Abs(m - Math.Round(m)) < 0.0001 Then target = k : Exit For
            Next
            If target < 0 Then Continue For
            ' A contour that only touches a corner at its height has no length and is not drawn.
            If Enumerable.Range(0, lines(c).Count \ 2).All(Function(i) lines(c)(2 * i) = lines(c)(0) And lines(c)(2 * i + 1) = lines(c)(1)) Then Continue For
            Dim layer As String = "LAYER" & (firstLayer + target)
            Dim line As List(Of Double) = SmoothLine(lines(c), pieces)
            files(target).AddRange({"0", "POLYLINE", "8", layer, "66", "1", "70", "8", "0", "VERTEX"})
            For i As Integer = 0 To line.Count - 1 Step 2
                If i > 0 Then files(target).AddRange({"0", "VERTEX"})
                files(target).AddRange({"8", layer, "10", DxfNum(line(i)), "20", DxfNum(line(i + 1)), "30", DxfNum(h), "70", "32"})
            Next
            files(target).AddRange({"0", "SEQEND", "8", layer})
            waschanged(target) = True
        Next
        For k As Integer = 0 To 4
            If files(k) IsNot Nothing And waschanged(k) Then EndLayerFile(firstLayer + k, files(k))
        Next
    End Sub

End Module

Option Strict Off
Option Explicit On
Imports System.IO

''' <summary>
''' The road layout run of okbutton_Click: RunSect places the design points of each of the road's
''' sections (metuch5, as GetSect4 loaded them) on the plan, coordinates stores them in the road's
''' .rco file (GetRoadBorder's format), and the drawers write the road's layers: plan outline,
''' break lines, levels, distances, contours, and the road triangles surface (ObjptrRoad).
''' </summary>
Partial Friend Class RoadLayout_frm
    ''' <summary>True until the first road of a run has added its triangles.</summary>
    Dim FirstRoad As Boolean
    ' The current road's sections: each a list of design points {offset, x, y, level} by offset.
    Dim rlSec As New List(Of List(Of Double()))
    Dim rlSt() As Single
    ' The road triangles surface of the whole run: points and 0-based triples.
    Dim rtX, rtY, rtZ As New List(Of Double)
    Dim rtT As New List(Of Integer)

    ''' <summary>
    ''' The road's sections with design points: dl the stations, aplus/dw the centreline point,
    ''' azim2 the heading, SlopeHash/sectorslope the left and right offsets; SectType their count
    ''' and ipark the IP count of the road.
    ''' </summary>
    Public Sub RunSect(ByRef Labelselect() As RoadLayer_Name_Index, ByRef RsNames As DAO.Recordset, ByRef dl() As Single, ByRef ipark As Short, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByRef SectType As Short, ByVal LayOn As Integer, ByVal j1 As Short, ByVal Road As String, ByRef Sta1H() As Single, ByVal num9 As Short, ByVal Road2 As String)
        Dim ip() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, clo() As Single = Nothing, r() As Single = Nothing, clo2() As Single = Nothing
        rlSec.Clear() : SectType = 0
        ReDim dl(0), aplus(0), dw(0), azim2(0), SlopeHash(0), sectorslope(0)
        If Not GEtRoadData(ip, X, Y, clo, r, clo2, ipark, Road) Or metuch5 Is Nothing Then Exit Sub
        For ni As Integer = 0 To UBound(metuch5)
            Dim pts As New List(Of Double())
            Dim cx, cy, lx, ly, tot As Object
            For j As Integer = 0 To 80
                If metuch5(ni).Elev Is Nothing Then Exit For
                If metuch5(ni).Elev(j) <> 0 Then
                    Dim ox, oy As Object
                    RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, ipark, metuch5(ni).st, -metuch5(ni).offset(j), ox, oy, tot)
                    pts.Add({metuch5(ni).offset(j), ox, oy, metuch5(ni).Elev(j)})
                End If
            Next
            If pts.Count < 2 Then Continue For
            pts.Sort(Function(a, b) a(0).CompareTo(b(0)))
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, ipark, metuch5(ni).st, 0, cx, cy, tot)
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, ipark, metuch5(ni).st, 1, lx, ly, tot)
            rlSec.Add(pts) : SectType += 1
            ReDim Preserve dl(SectType), aplus(SectType), dw(SectType), azim2(SectType), SlopeHash(SectType), sectorslope(SectType)
            dl(SectType) = metuch5(ni).st : aplus(SectType) = cx : dw(SectType) = cy
            azim2(SectType) = Math.Atan2(ly - cy, lx - cx) - Math.PI / 2
            SlopeHash(SectType) = pts(0)(0) : sectorslope(SectType) = pts(pts.Count - 1)(0)
        Next
        rlSt = dl
    End Sub

    ''' <summary>
    ''' Writes the sections' points to project.rcoN (N the road number): desc, x, y, level, cover
    ''' a point; the leftmost point is -40, the rightmost 40 (which ends the section).
    ''' </summary>
    Public Sub coordinates(ByVal RdNM As String, ByRef dl() As Single, ByVal ipark As Short, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByVal SectType As Short, ByVal Road As String)
        Dim f As Integer = FreeFile()
        FileOpen(f, RdNM & ".rco" & Mid(Road, 2), OpenMode.Output)
        For Each s In rlSec
            For i As Integer = 0 To s.Count - 1
                WriteLine(f, CShort(If(i = s.Count - 1, 40, -40 + i)), s(i)(1), s(i)(2), CSng(s(i)(3)), CShort(0))
            Next
        Next
        FileClose(f)
    End Sub

    ''' <summary>Deletes the stored road coordinates of all roads.</summary>
    Public Sub DeleteFromRoadCoordinates()
        For Each fn In Directory.GetFiles(If(Path.GetDirectoryName(project) = "", ".", Path.GetDirectoryName(project)), Path.GetFileName(project) & ".rco*")
            If fn.Length > (project & ".rco").Length AndAlso IsNumeric(fn.Substring((project & ".rco").Length)) Then File.Delete(fn)
        Next
    End Sub

    Private Function rlLayer(ByVal layername As String) As Short
        Return CShort(Mid(layername, 6))
    End Function

    Private Sub rlPoly(ByVal L As List(Of String), ByVal layername As String, ByVal p As List(Of Double()), ByVal with3D As Boolean)
        If p.Count < 2 Then Exit Sub
        DXFPolyHeader(0, layername, L)
        For Each v In p
            DXFVertex(0, v(1), v(2), If(with3D, CSng(v(3)), -5000), layername, L)
        Next
        DXFPolyEnd(0, layername, L)
    End Sub

    Private Sub rlText(ByVal L As List(Of String), ByVal layername As String, ByVal t As String, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal h As Double, ByVal ang As Double, ByVal style As String)
        L.AddRange({"0", "TEXT", "8", layername, "10", DxfNum(x), "20", DxfNum(y), "30", DxfNum(z), "40", DxfNum(If(h > 0, h, 1)), "1", t, "50", DxfNum(ang * 180 / Math.PI)})
        If style <> "" Then L.AddRange({"7", style})
    End Sub

    ''' <summary>The plan of the road: both edges and each section line across it.</summary>
    Private Function rlPlan(ByVal layername As String, ByVal with3D As Boolean) As Boolean
        If rlSec.Count = 0 Then Return False
        Dim L As List(Of String) = LayerFile(rlLayer(layername))
        rlPoly(L, layername, rlSec.Select(Function(s) s(0)).ToList, with3D)
        rlPoly(L, layername, rlSec.Select(Function(s) s(s.Count - 1)).ToList, with3D)
        For Each s In rlSec
            rlPoly(L, layername, s, with3D)
        Next
        EndLayerFile(rlLayer(layername), L)
        Return True
    End Function

    Public Function Layout_Function(ByVal RdNM As String, ByVal Laystr As String, ByVal layername As String, ByVal lay As Short) As Boolean
        Return rlPlan(layername, False)
    End Function

    Public Function Layout3D(ByVal RdNM As String, ByVal Laystr As String, ByVal layername As String) As Boolean
        Return rlPlan(layername, True)
    End Function

    ''' <summary>
    ''' The road's 3D break lines (layer 7: the n-th point from the left of each section joined
    ''' along the road) and, with ShowSlopes, its outer edges in 3D (layer 13).
    ''' </summary>
    Public Function Layout2(ByVal RdNM As String, ByRef Labelselect() As RoadLayer_Name_Index, ByVal ShowSlopes As Boolean, ByVal qx As Object) As Boolean
        If rlSec.Count < 2 Then Return False
        Dim n7 As Short = RoadsLayer + (qx - 1) * Rod_Lr + 7, n13 As Short = RoadsLayer + (qx - 1) * Rod_Lr + 13
        Dim L As List(Of String) = LayerFile(n7)
        For i As Integer = 0 To rlSec.Max(Function(s) s.Count) - 1
            Dim line As New List(Of Double())
            For Each s In rlSec
                If i < s.Count Then
                    line.Add(s(i))
                Else
                    rlPoly(L, "LAYER" & n7, line, True) : line = New List(Of Double())
                End If
            Next
            rlPoly(L, "LAYER" & n7, line, True)
        Next
        EndLayerFile(n7, L)
        If ShowSlopes Then
            L = LayerFile(n13)
            rlPoly(L, "LAYER" & n13, rlSec.Select(Function(s) s(0)).ToList, True)
            rlPoly(L, "LAYER" & n13, rlSec.Select(Function(s) s(s.Count - 1)).ToList, True)
            EndLayerFile(n13, L)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Triangles between each two following sections (their points in order of offset, each step
    ''' taking the shorter diagonal), added to px/py/pz/tri.
    ''' </summary>
    Private Sub rlTriangles(ByVal px As List(Of Double), ByVal py As List(Of Double), ByVal pz As List(Of Double), ByVal tri As List(Of Integer))
        Dim first As New List(Of Integer)
        For Each s In rlSec
            first.Add(px.Count)
            For Each p In s
                px.Add(p(1)) : py.Add(p(2)) : pz.Add(p(3))
            Next
        Next
        For k As Integer = 0 To rlSec.Count - 2
            Dim a As Integer = first(k), b As Integer = first(k + 1), i As Integer = 0, j As Integer = 0
            Dim na As Integer = rlSec(k).Count - 1, nb As Integer = rlSec(k + 1).Count - 1
            Do While i < na Or j < nb
                Dim nextA As Boolean = j >= nb OrElse (i < na AndAlso
                    (px(a + i + 1) - px(b + j)) ^ 2 + (py(a + i + 1) - py(b + j)) ^ 2 <= (px(b + j + 1) - px(a + i)) ^ 2 + (py(b + j + 1) - py(a + i)) ^ 2)
                If nextA Then
                    tri.AddRange({a + i, a + i + 1, b + j}) : i += 1
                Else
                    tri.AddRange({a + i, b + j + 1, b + j}) : j += 1
                End If
            Loop
        Next
    End Sub

    ''' <summary>Adds the road's triangles to the run's road surface (the first road starts it).</summary>
    Public Sub BuildRoadTriangles(ByVal Road As String)
        If FirstRoad Then rtX.Clear() : rtY.Clear() : rtZ.Clear() : rtT.Clear() : FirstRoad = False
        rlTriangles(rtX, rtY, rtZ, rtT)
    End Sub

    ''' <summary>
    ''' Writes the run's road surface to project.rcor/.rtri (points "x y z", z the level in metres,
    ''' as the road heights are read; triangles as 0-based point numbers) and loads it as ObjptrRoad.
    ''' </summary>
    Public Sub CreateObjptrRoad()
        If rtT.Count = 0 Then Exit Sub
        Dim inv = Globalization.CultureInfo.InvariantCulture
        File.WriteAllLines(project & ".rcor", Enumerable.Range(0, rtX.Count).Select(Function(i) DxfNum(rtX(i)) & " " & DxfNum(rtY(i)) & " " & rtZ(i).ToString("0.####", inv)))
        File.WriteAllLines(project & ".rtri", Enumerable.Range(0, rtT.Count \ 3).Select(Function(t) rtT(3 * t) & " " & rtT(3 * t + 1) & " " & rtT(3 * t + 2)))
        If ObjptrRoad <> 0 Then DestroyDll3(ObjptrRoad)
        ObjptrRoad = CreateDll3()
        LoadDataAndCreateCellsDll3(ObjptrRoad, project & ".rcor", project & ".rtri")
    End Sub

    ''' <summary>The index of the section at station st among the label stations, or -1.</summary>
    Private Function rlAt(ByRef dl() As Single, ByVal st As Single) As Integer
        For k As Integer = 1 To rlSec.Count
            If Math.Abs(dl(k) - st) < 0.01 Then Return k - 1
        Next
        Return -1
    End Function

    ''' <summary>The sections at the label stations Sta1H(1..num9), all sections when there are none.</summary>
    Private Function rlLabelled(ByRef Sta1H() As Single, ByVal num9 As Short, ByRef dl() As Single) As List(Of Integer)
        Dim ks As New List(Of Integer)
        If num9 = 0 Or Sta1H Is Nothing Then Return Enumerable.Range(0, rlSec.Count).ToList
        For i As Integer = 1 To Math.Min(num9, UBound(Sta1H))
            Dim k As Integer = rlAt(dl, Sta1H(i))
            If k >= 0 And Not ks.Contains(k) Then ks.Add(k)
        Next
        Return ks
    End Function

    ''' <summary>The design level of each point of the labelled sections, written beside the point.</summary>
    Public Function SectLevel(ByRef Sta1H() As Single, ByVal num9 As Short, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByVal SectType As Short, ByVal depth2 As Single, ByVal Laystr As String, ByVal layername As String, ByVal Road As String, ByVal IP3D As Boolean, ByVal style As String) As Boolean
        Return rlLabels(Sta1H, num9, azim2, depth2, layername, IP3D, style, 3)
    End Function

    ''' <summary>The offset of each point of the labelled sections, written beside the point.</summary>
    Public Function sectDist(ByRef Sta1H() As Single, ByVal num9 As Short, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByVal SectType As Short, ByVal depth2 As Single, ByVal Laystr As String, ByVal layername As String, ByVal style As String) As Boolean
        Return rlLabels(Sta1H, num9, azim2, depth2, layername, False, style, 0)
    End Function

    Private Function rlLabels(ByRef Sta1H() As Single, ByVal num9 As Short, ByRef azim2() As Single, ByVal h As Single, ByVal layername As String, ByVal IP3D As Boolean, ByVal style As String, ByVal item As Integer) As Boolean
        If rlSec.Count = 0 Then Return False
        Dim dl() As Single = rlSt
        Dim L As List(Of String) = LayerFile(rlLayer(layername))
        For Each k In rlLabelled(Sta1H, num9, dl)
            For Each p In rlSec(k)
                rlText(L, layername, Format(p(item), "0.00"), p(1), p(2), If(IP3D, p(3), 0), h, azim2(k + 1) + Math.PI / 2, style)
            Next
        Next
        EndLayerFile(rlLayer(layername), L)
        Return True
    End Function

    ''' <summary>
    ''' The centreline level at the labelled sections as text (layer 8) and the centreline at its
    ''' design level as a 3D line through all sections (layer 32).
    ''' </summary>
    Public Function CLlevel(ByRef Sta1H() As Single, ByVal num9 As Short, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByVal SectType As Short, ByVal Road As String, ByVal Laystr As String, ByVal layername As String, ByVal Laystr2 As String, ByVal layername2 As String, ByVal depth2 As Single, ByVal IP3D As Boolean, ByVal style As String) As Boolean
        If rlSec.Count = 0 Then Return False
        Dim cl As New List(Of Double())
        For k As Integer = 0 To rlSec.Count - 1
            Dim z As Object = 0
            RoadSect.OnSect(rlSec(k).Select(Function(p) p(0)).ToArray, rlSec(k).Select(Function(p) p(3)).ToArray, 0, z)
            cl.Add({0, aplus(k + 1), dw(k + 1), z})
        Next
        Dim L As List(Of String) = LayerFile(rlLayer(layername))
        For Each k In rlLabelled(Sta1H, num9, rlSt)
            rlText(L, layername, Format(cl(k)(3), "0.00"), cl(k)(1), cl(k)(2), If(IP3D, cl(k)(3), 0), depth2, azim2(k + 1) + Math.PI / 2, style)
        Next
        EndLayerFile(rlLayer(layername), L)
        L = LayerFile(rlLayer(layername2))
        rlPoly(L, layername2, cl, True)
        EndLayerFile(rlLayer(layername2), L)
        Return True
    End Function

    ''' <summary>The section lines at the label stations with their station at the left end (layer 10).</summary>
    Public Sub SectLevel2(ByRef Labelselect() As RoadLayer_Name_Index, ByRef Sta1H() As Single, ByVal num9 As Short, ByVal IP3D As Boolean, ByRef aplus() As Double, ByRef dw() As Double, ByRef azim2() As Single, ByRef SlopeHash() As Single, ByRef sectorslope() As Single, ByVal SectType As Short, ByVal qx As Object, ByRef data() As String)
        If rlSec.Count = 0 Then Exit Sub
        Dim n As Short = RoadsLayer + (qx - 1) * Rod_Lr + 10, ln As String = "LAYER" & n
        Dim dl() As Single = rlSt
        Dim L As List(Of String) = LayerFile(n)
        For Each k In rlLabelled(Sta1H, num9, dl)
            Dim p0 = rlSec(k)(0), p1 = rlSec(k)(rlSec(k).Count - 1)
            rlPoly(L, ln, New List(Of Double()) From {p0, p1}, IP3D)
            rlText(L, ln, Format(dl(k + 1), "0.00"), p0(1), p0(2), If(IP3D, p0(3), 0), Labelselect(3).ScaLayer, azim2(k + 1), data(n))
        Next
        EndLayerFile(n, L)
    End Sub

    ''' <summary>
    ''' Contours of the road surface every interval: the lines (layer 4), every fifth one
    ''' (layer 11) and the heights of those (layer 12).
    ''' </summary>
    Public Function Contours(ByVal RdNM As String, ByVal interval As Double, ByVal depth2 As Single, ByVal Laystr As String, ByVal layername As String, ByVal Laystr2 As String, ByVal layername2 As String, ByVal Laystr3 As String, ByVal layername3 As String, ByVal lay1 As Short, ByVal lay2 As Short, ByVal lay3 As Short, ByRef data() As String) As Boolean
        If rlSec.Count < 2 Or interval <= 0 Then Return False
        Dim px, py, pz As New List(Of Double), tri As New List(Of Integer), heights As New List(Of Double)
        rlTriangles(px, py, pz, tri)
        Dim lines = TraceContours(px, py, pz, tri, interval, heights)
        Dim L1 = LayerFile(lay1), L2 = LayerFile(lay2), L3 = LayerFile(lay3)
        For c As Integer = 0 To lines.Count - 1
            Dim major As Boolean = Math.Abs(Math.Round(heights(c) / interval) Mod 5) = 0
            Dim p As New List(Of Double())
            For i As Integer = 0 To lines(c).Count - 2 Step 2
                p.Add({0, lines(c)(i), lines(c)(i + 1), heights(c)})
            Next
            rlPoly(If(major, L2, L1), If(major, layername2, layername), p, True)
            If major Then rlText(L3, layername3, Format(heights(c), "0.00"), p(0)(1), p(0)(2), heights(c), depth2, 0, data(lay3))
        Next
        EndLayerFile(lay1, L1) : EndLayerFile(lay2, L2) : EndLayerFile(lay3, L3)
        Return True
    End Function
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Design planes (deplanes, shown in the design planes panel): the panel's point list, planes
''' taken from drawn polylines, their layers, and cut and fill against the topography.
''' </summary>
Module mdplanes

    ''' <summary>Shows the points of plane index in the panel's point list (none when clear is set).</summary>
    Public Sub update_plane(ByVal index As Integer, ByVal clear As Boolean)
        If dosntload("DplanesA") Then Exit Sub
        dplanes.Coorlist.Items.Clear()
        If clear Or deplanes Is Nothing OrElse index < 0 OrElse index > UBound(deplanes) Then Exit Sub
        With deplanes(index)
            For j As Integer = 1 To .numberofcoor
                dplanes.Coorlist.Items.Add(.CoorName(j))
            Next
            If .numberofcoor > 0 Then dplanes.SetLastPoint(.Coorx(.numberofcoor), .Coory(.numberofcoor))
        End With
    End Sub

    ''' <summary>The slot after the last plane, where appended planes start.</summary>
    Public Function FindLastPlanes() As Integer
        If deplanes Is Nothing Then Return 0
        Return UBound(deplanes) + 1
    End Function

    ''' <summary>Drops the planes beyond the panel's list (all of them when everything is set).</summary>
    Public Sub ClearUnusedDPlanes(ByVal everything As Boolean)
        Dim keep As Integer = If(everything Or dosntload("DplanesA"), 0, dplanes.Planeslist.Items.Count)
        If keep = 0 Then deplanes = Nothing Else ReDim Preserve deplanes(keep - 1)
    End Sub

    ''' <summary>
    ''' Makes plane index from the vertices of a drawn polyline: kind 1 gives x, y pairs at height
    ''' z, kinds 2 and 3 give x, y, z triples. The plane is named by its number and listed.
    ''' </summary>
    Public Sub AddDesignPlanes(ByVal kind As Short, ByVal index As Integer, ByVal vertices As Object, ByVal firstIndex As Integer, ByVal z As Double)
        Dim v() As Double = CType(vertices, Double())
        Dim stride As Integer = If(kind = 1, 2, 3)
        If deplanes Is Nothing OrElse UBound(deplanes) < index Then ReDim Preserve deplanes(index)
        Dim pl As dplanes_type
        pl.Initialize()
        pl.Name = CStr(index + 1)
        pl.Names = 1
        pl.numberofcoor = CShort(Math.Min(400, (v.Length \ stride)))
        For j As Integer = 1 To pl.numberofcoor
            pl.CoorName(j) = "<Noname>"
            pl.Coorx(j) = v(stride * (j - 1)) : pl.Coory(j) = v(stride * (j - 1) + 1)
            pl.CoorH(j) = CSng(If(kind = 1, z, v(stride * (j - 1) + 2)))
        Next
        deplanes(index) = pl
        If Not dosntload("DplanesA") Then dplanes.Planeslist.Items.Add(pl.Name)
    End Sub

    ''' <summary>Height of (x, y) on the plane through the polygon's corners (its triangles), or Nothing outside it.</summary>
    Private Function PlaneHeight(ByVal xs() As Double, ByVal ys() As Double, ByVal hs() As Single, ByVal n As Integer, ByVal tri As List(Of Integer), ByVal x As Double, ByVal y As Double) As Double?
        For t As Integer = 0 To tri.Count - 1 Step 3
            Dim a = tri(t) + 1, b = tri(t + 1) + 1, c = tri(t + 2) + 1
            Dim d As Double = (ys(b) - ys(c)) * (xs(a) - xs(c)) + (xs(c) - xs(b)) * (ys(a) - ys(c))
            If d = 0 Then Continue For
            Dim l1 As Double = ((ys(b) - ys(c)) * (x - xs(c)) + (xs(c) - xs(b)) * (y - ys(c))) / d
            Dim l2 As Double = ((ys(c) - ys(a)) * (x - xs(c)) + (xs(a) - xs(c)) * (y - ys(c))) / d
            If l1 >= 0 And l2 >= 0 And l1 + l2 <= 1 Then Return l1 * hs(a) + l2 * hs(b) + (1 - l1 - l2) * hs(c)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Cut and fill of a plane (corners xs, ys, hs 1..n) against the topography, sampled every
    ''' stp metres over the plane: cut where the ground is above the plane. Volumes and areas
    ''' come back in cut, fill, cutArea, fillArea and their sum in vol; the result is the number
    ''' of samples. Mode is not read.
    ''' </summary>
    Public Function lsupdatemap(ByVal n As Integer, ByVal names() As String, ByVal xs() As Double, ByVal ys() As Double, ByVal hs() As Single, ByVal stp As Single, ByRef cut As Double, ByRef fill As Double, ByRef cutArea As Double, ByRef fillArea As Double, ByRef vol As Double, ByVal mode As Short) As Integer
        cut = 0 : fill = 0 : cutArea = 0 : fillArea = 0 : vol = 0
        If n < 3 Or stp <= 0 Or ObjptrTopo = 0 Then Return 0
        Dim px(n - 1), py(n - 1) As Double
        For i As Integer = 1 To n
            px(i - 1) = xs(i) : py(i - 1) = ys(i)
        Next
        Dim all As List(Of Integer) = Triangulation.Delaunay(px, py, n), tri As New List(Of Integer)
        For t As Integer = 0 To all.Count - 1 Step 3
            If Contours2.InsidePolygon((px(all(t)) + px(all(t + 1)) + px(all(t + 2))) / 3, (py(all(t)) + py(all(t + 1)) + py(all(t + 2))) / 3, xs, ys, n) Then tri.AddRange({all(t), all(t + 1), all(t + 2)})
        Next
        Dim count As Integer = 0, cell As Double = stp * stp
        For x As Double = px.Min() + stp / 2 To px.Max() Step stp
            For y As Double = py.Min() + stp / 2 To py.Max() Step stp
                Dim h As Double? = PlaneHeight(xs, ys, hs, n, tri, x, y)
                If Not h.HasValue Then Continue For
                Dim g As Single = GetHeightDll3(ObjptrTopo, x, y, 1, 0, 10)
                If g = -99999.99F Then Continue For
                Dim d As Double = g / 100 + lh - h.Value
                If d > 0 Then cut += d * cell : cutArea += cell Else fill -= d * cell : fillArea += cell
                count += 1
            Next
        Next
        vol = cut + fill
        Return count
    End Function

    ''' <summary>
    ''' Writes the design planes: each plane with two points or more as a closed 3D polyline on the
    ''' Designplanes layer and its name (when its options ask) at its centre on DesignData.
    ''' True when any plane was written.
    ''' </summary>
    Public Function dplaneslayer() As Boolean
        Dim layer As Short = LayersName("Designplanes"), dataLayer As Short = LayersName("DesignData")
        Dim lines As List(Of String) = LayerFile(layer), data As List(Of String) = LayerFile(dataLayer)
        Dim sc As Short = layersScaleIndex(dataLayer)
        Dim textHeight As Double = 0.004 * If(sc < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(sc))
        Dim written As Boolean = False
        If deplanes IsNot Nothing Then
            For Each pl As dplanes_type In deplanes
                If pl.Coorx Is Nothing OrElse pl.numberofcoor < 2 Then Continue For
                lines.AddRange({"0", "POLYLINE", "8", "LAYER" & layer, "66", "1", "70", "9"})
                Dim cx As Double = 0, cy As Double = 0
                For i As Integer = 1 To pl.numberofcoor
                    lines.AddRange({"0", "VERTEX", "8", "LAYER" & layer, "10", DxfNum(pl.Coorx(i)), "20", DxfNum(pl.Coory(i)), "30", DxfNum(pl.CoorH(i)), "70", "32"})
                    cx += pl.Coorx(i) / pl.numberofcoor : cy += pl.Coory(i) / pl.numberofcoor
                Next
                lines.AddRange({"0", "SEQEND", "8", "LAYER" & layer})
                If pl.Names <> 0 Then mTPlanes.AddText(data, "LAYER" & dataLayer, cx, cy, textHeight, pl.Name)
                written = True
            Next
        End If
        EndLayerFile(layer, lines)
        EndLayerFile(dataLayer, data)
        cil(layer) = True : cil(dataLayer) = True
        Return written
    End Function

End Module

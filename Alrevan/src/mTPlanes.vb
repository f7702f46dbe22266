Option Strict Off
Option Explicit On

''' <summary>Topography planes (parcels of survey points): their layers, and straight-line slopes.</summary>
Module mTPlanes

    ''' <summary>The slope of the line from (x1, h1) to (x2, h2): (h2 - h1) / (x2 - x1); 0 when x1 = x2.</summary>
    Public Function polate(ByVal h1 As Double, ByVal h2 As Double, ByVal x1 As Double, ByVal x2 As Double) As Double
        If x2 = x1 Then Return 0
        Return (h2 - h1) / (x2 - x1)
    End Function

    ''' <summary>Area (shoelace) and perimeter of the closed polygon xs(1..n), ys(1..n).</summary>
    Public Sub PolygonMeasures(ByVal xs() As Double, ByVal ys() As Double, ByVal n As Integer, ByRef area As Double, ByRef perimeter As Double)
        area = 0 : perimeter = 0
        For i As Integer = 1 To n
            Dim j As Integer = If(i = n, 1, i + 1)
            area += xs(i) * ys(j) - xs(j) * ys(i)
            perimeter += Math.Sqrt((xs(j) - xs(i)) ^ 2 + (ys(j) - ys(i)) ^ 2)
        Next
        area = Math.Abs(area) / 2
    End Sub

    ''' <summary>A TEXT entity for a layer file.</summary>
    Friend Sub AddText(ByVal lines As List(Of String), ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal height As Double, ByVal text As String)
        lines.AddRange({"0", "TEXT", "8", layer, "10", DxfNum(x), "20", DxfNum(y), "30", "0", "40", DxfNum(height), "1", text})
    End Sub

    ''' <summary>
    ''' Writes the topography planes: each plane with two points or more as a closed polyline on
    ''' the topoplanes layer and, as its options ask, its name, area and perimeter at its centre
    ''' on the topodata layer.
    ''' </summary>
    Public Sub planeslayer()
        Dim layer As Short = LayersName("topoplanes"), dataLayer As Short = LayersName("topodata")
        Dim lines As List(Of String) = LayerFile(layer), data As List(Of String) = LayerFile(dataLayer)
        Dim sc As Short = layersScaleIndex(dataLayer)
        Dim textHeight As Double = 0.004 * If(sc < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(sc))
        If Planes IsNot Nothing Then
            For Each pl As planes_type In Planes
                If pl.Coorx Is Nothing OrElse pl.numberofcoor < 2 Then Continue For
                lines.AddRange({"0", "POLYLINE", "8", "LAYER" & layer, "66", "1", "70", "1"})
                Dim cx As Double = 0, cy As Double = 0
                For i As Integer = 1 To pl.numberofcoor
                    lines.AddRange({"0", "VERTEX", "8", "LAYER" & layer, "10", DxfNum(pl.Coorx(i)), "20", DxfNum(pl.Coory(i)), "30", "0"})
                    cx += pl.Coorx(i) / pl.numberofcoor : cy += pl.Coory(i) / pl.numberofcoor
                Next
                lines.AddRange({"0", "SEQEND", "8", "LAYER" & layer})
                Dim area, perimeter As Double
                PolygonMeasures(pl.Coorx, pl.Coory, pl.numberofcoor, area, perimeter)
                Dim y As Double = cy
                If pl.Names <> 0 Then AddText(data, "LAYER" & dataLayer, cx, y, textHeight, pl.Name) : y -= 1.5 * textHeight
                If pl.area <> 0 Then AddText(data, "LAYER" & dataLayer, cx, y, textHeight, "A=" & makestring(area)) : y -= 1.5 * textHeight
                If pl.Perimeter <> 0 Then AddText(data, "LAYER" & dataLayer, cx, y, textHeight, "P=" & makestring(perimeter))
            Next
        End If
        EndLayerFile(layer, lines)
        EndLayerFile(dataLayer, data)
        cil(layer) = True : cil(dataLayer) = True
    End Sub

End Module

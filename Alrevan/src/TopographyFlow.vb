Option Strict Off
Option Explicit On

Imports System.Globalization

''' <summary>
''' Water on the topography surface (.cor/.tri): the flow direction of each triangle (down its
''' steepest slope), the stream beds (the flow paths that gather water from many triangles),
''' the watershed lines between the areas that drain to different outlets, and the surface
''' painted by height.
''' </summary>
Module TopographyFlow

    Public TriDist As Single
    Public PaintLines() As Double
    Public NumPaintlines As Integer

    Private sx(), sy() As Double, sz() As Single, t1(), t2(), t3() As Integer, ntri As Integer

    Private Function N(ByVal v As Double) As String
        Return v.ToString("0.0###", CultureInfo.InvariantCulture)
    End Function

    Private Function LoadSurface() As Boolean
        Dim np As Integer
        ReDim t1(1), t2(1), t3(1)
        ReadFromFiles(sx, sy, sz, t1, t2, t3, project & ".cor", project & ".tri", np, ntri)
        For i As Integer = 1 To np
            sz(i) = sz(i) / 100 + lh
        Next
        Return ntri > 0
    End Function

    Private Function Corner(ByVal t As Integer, ByVal k As Integer) As Integer
        Return If(k = 0, t1(t), If(k = 1, t2(t), t3(t)))
    End Function

    ''' <summary>The downhill direction (unit) of triangle t; False when it is flat.</summary>
    Private Function Downhill(ByVal t As Integer, ByRef dx As Double, ByRef dy As Double) As Boolean
        Dim a = t1(t), b = t2(t), c = t3(t)
        Dim ux = sx(b) - sx(a), uy = sy(b) - sy(a), uz = sz(b) - sz(a)
        Dim vx = sx(c) - sx(a), vy = sy(c) - sy(a), vz = sz(c) - sz(a)
        Dim nx = uy * vz - uz * vy, ny = uz * vx - ux * vz, nz = ux * vy - uy * vx
        If nz = 0 Then Return False
        ' The plane z = gx x + gy y + c has gx = -nx / nz, gy = -ny / nz; water runs along -(gx, gy).
        dx = nx / nz : dy = ny / nz
        Dim l As Double = Math.Sqrt(dx * dx + dy * dy)
        If l < 0.000000001 Then Return False
        dx /= l : dy /= l
        Return True
    End Function

    Private Sub Centroid(ByVal t As Integer, ByRef x As Double, ByRef y As Double)
        x = (sx(t1(t)) + sx(t2(t)) + sx(t3(t))) / 3
        y = (sy(t1(t)) + sy(t2(t)) + sy(t3(t))) / 3
    End Sub

    Private Sub WriteLine(ByVal f As Integer, ByVal layer As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        PrintLine(f, "0") : PrintLine(f, "LINE") : PrintLine(f, "8") : PrintLine(f, layer)
        PrintLine(f, "10") : PrintLine(f, N(x1)) : PrintLine(f, "20") : PrintLine(f, N(y1)) : PrintLine(f, "30") : PrintLine(f, "0")
        PrintLine(f, "11") : PrintLine(f, N(x2)) : PrintLine(f, "21") : PrintLine(f, N(y2)) : PrintLine(f, "31") : PrintLine(f, "0")
    End Sub

    Private Sub EndFile(ByVal f As Integer)
        PrintLine(f, "0") : PrintLine(f, "ENDSEC") : PrintLine(f, "0") : PrintLine(f, "EOF")
        FileClose(f)
    End Sub

    ''' <summary>
    ''' Writes an arrow down the slope of each triangle, at its centre and about its size, to
    ''' the layer file open on channel 3 (flowfile, layer), and ends the file.
    ''' </summary>
    Public Sub StreamBeds(ByVal flowfile As String, ByVal layer As String)
        If LoadSurface() Then WriteArrows(3, layer)
        EndFile(3)
    End Sub

    Private Sub WriteArrows(ByVal f As Integer, ByVal layer As String)
        For t As Integer = 1 To ntri
            Dim dx, dy, cx, cy As Double
            If Not Downhill(t, dx, dy) Then Continue For
            Centroid(t, cx, cy)
            Dim area As Double = Math.Abs((sx(t2(t)) - sx(t1(t))) * (sy(t3(t)) - sy(t1(t))) - (sy(t2(t)) - sy(t1(t))) * (sx(t3(t)) - sx(t1(t)))) / 2
            Dim l As Double = 0.6 * Math.Sqrt(2 * area)
            Dim hx = cx + dx * l / 2, hy = cy + dy * l / 2
            WriteLine(f, layer, cx - dx * l / 2, cy - dy * l / 2, hx, hy)
            For Each s As Double In {1, -1}
                Dim a As Double = Math.Atan2(-dy, -dx) + s * 25 * Math.PI / 180
                WriteLine(f, layer, hx, hy, hx + l / 3 * Math.Cos(a), hy + l / 3 * Math.Sin(a))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Water of each triangle runs to the neighbour across the side its slope leads to, until it
    ''' leaves the surface or comes round to a triangle again (a pit): that triangle is its
    ''' outlet. The stream beds (the paths of the triangles that gather water from at least a
    ''' fiftieth of the surface, three at least) go to channel 3 (flowfile, flowlayer), the
    ''' watershed lines (the sides between triangles of different outlets) to channel 4; both
    ''' files are ended.
    ''' </summary>
    Public Sub StreamBeds2(ByVal flowfile As String, ByVal flowlayer As String, ByVal waterfile As String, ByVal waterlayer As String)
        If LoadSurface() Then WriteStreams(flowlayer, waterlayer)
        EndFile(3)
        EndFile(4)
    End Sub

    Private Sub WriteStreams(ByVal flowlayer As String, ByVal waterlayer As String)
        Dim side As New Dictionary(Of Long, List(Of Integer))
        For t As Integer = 1 To ntri
            For k As Integer = 0 To 2
                Dim key As Long = SideKey(Corner(t, k), Corner(t, (k + 1) Mod 3))
                If Not side.ContainsKey(key) Then side(key) = New List(Of Integer)
                side(key).Add(t)
            Next
        Next
        Dim drain(ntri) As Integer
        For t As Integer = 1 To ntri
            Dim dx, dy, cx, cy As Double
            If Not Downhill(t, dx, dy) Then Continue For
            Centroid(t, cx, cy)
            For k As Integer = 0 To 2
                Dim a = Corner(t, k), b = Corner(t, (k + 1) Mod 3)
                ' The ray from the centre leaves through side a-b when a and b lie on its two sides.
                Dim sa = dx * (sy(a) - cy) - dy * (sx(a) - cx), sb = dx * (sy(b) - cy) - dy * (sx(b) - cx)
                If sa * sb <= 0 And (dx * (sx(a) + sx(b) - 2 * cx) + dy * (sy(a) + sy(b) - 2 * cy)) > 0 Then
                    For Each o As Integer In side(SideKey(a, b))
                        If o <> t Then drain(t) = o
                    Next
                    Exit For
                End If
            Next
        Next
        Dim outlet(ntri), gathered(ntri) As Integer
        For t As Integer = 1 To ntri
            Dim seen As New HashSet(Of Integer), p As Integer = t
            Do While drain(p) <> 0 And seen.Add(p)
                p = drain(p)
            Loop
            outlet(t) = p
            seen.Clear() : p = t
            Do While seen.Add(p)
                gathered(p) += 1
                If drain(p) = 0 Then Exit Do
                p = drain(p)
            Loop
        Next
        Dim least As Integer = Math.Max(3, ntri \ 50)
        For t As Integer = 1 To ntri
            If drain(t) <> 0 And gathered(t) >= least Then
                Dim x1, y1, x2, y2 As Double
                Centroid(t, x1, y1) : Centroid(drain(t), x2, y2)
                WriteLine(3, flowlayer, x1, y1, x2, y2)
            End If
        Next
        For Each kv In side
            If kv.Value.Count = 2 AndAlso outlet(kv.Value(0)) <> outlet(kv.Value(1)) Then
                Dim a As Integer = CInt(kv.Key \ 10000000L), b As Integer = CInt(kv.Key Mod 10000000L)
                WriteLine(4, waterlayer, sx(a), sy(a), sx(b), sy(b))
            End If
        Next
    End Sub

    Private Function SideKey(ByVal a As Integer, ByVal b As Integer) As Long
        Return CLng(Math.Min(a, b)) * 10000000L + Math.Max(a, b)
    End Function

    ''' <summary>
    ''' After a topography build: paints the triangles by height (addColor, ten bands from the
    ''' lowest to the highest point, on the paint layer), and draws the flow direction
    ''' (addDirection) and the stream beds and watershed lines (addStreams).
    ''' </summary>
    Public Sub AddToTopoA(ByVal addColor As Short, ByVal addDirection As Short, ByVal addStreams As Short, ByVal interval As Single, ByVal smooth As Boolean)
        Dim flowLayer As Short = LayersName("FlowDirection"), waterLayer As Short = LayersName("WaterShed")
        If addColor = 1 AndAlso LoadSurface() Then
            Dim layer As Short = LayersName("paint")
            Dxftable(layer)
            FileClose(3)
            FileOpen(3, project & ".l" & layer, OpenMode.Append)
            Dim lo As Single = Single.MaxValue, hi As Single = Single.MinValue
            For t As Integer = 1 To ntri
                For k As Integer = 0 To 2
                    lo = Math.Min(lo, sz(Corner(t, k))) : hi = Math.Max(hi, sz(Corner(t, k)))
                Next
            Next
            For t As Integer = 1 To ntri
                Dim band As Integer = If(hi > lo, Math.Min(9, CInt(Int(((sz(t1(t)) + sz(t2(t)) + sz(t3(t))) / 3 - lo) / (hi - lo) * 10))), 0)
                PrintLine(3, "0") : PrintLine(3, "SOLID") : PrintLine(3, "8") : PrintLine(3, "LAYER" & layer)
                PrintLine(3, "62") : PrintLine(3, CStr(10 + 20 * band))
                For k As Integer = 0 To 3
                    Dim v As Integer = Corner(t, Math.Min(k, 2))
                    PrintLine(3, CStr(10 + k)) : PrintLine(3, N(sx(v))) : PrintLine(3, CStr(20 + k)) : PrintLine(3, N(sy(v))) : PrintLine(3, CStr(30 + k)) : PrintLine(3, "0")
                Next
            Next
            EndFile(3)
            isLayerOn(layer) = 1
        End If
        If (addDirection = 1 Or addStreams = 1) AndAlso LoadSurface() Then
            Dxftable(flowLayer)
            FileClose(3)
            FileOpen(3, project & ".l" & flowLayer, OpenMode.Append)
            If addDirection = 1 Then WriteArrows(3, "LAYER" & flowLayer)
            If addStreams = 1 Then
                Dxftable(waterLayer)
                FileClose(4)
                FileOpen(4, project & ".l" & waterLayer, OpenMode.Append)
                WriteStreams("LAYER" & flowLayer, "LAYER" & waterLayer)
                EndFile(4)
                isLayerOn(waterLayer) = 1
            End If
            EndFile(3)
            isLayerOn(flowLayer) = 1
        End If
    End Sub

End Module

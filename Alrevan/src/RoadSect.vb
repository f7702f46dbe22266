Option Strict Off
Option Explicit On

''' <summary>
''' Cross sections: the section layers of the current road, utility and ditch records, sections of
''' a triangulated surface along a section line (TopoSect, SectGround), levels on a section line
''' (OnSect), the areas between two section lines (SectArea, SectArea2) and the DXF text of the
''' section drawings. Section arrays hold slots 0..80 (grid rows 1..81, centre slot 40); a slot
''' whose offset and level are both 0 is empty.
''' </summary>
Partial Module RoadSect

    ''' <summary>A section layer: name, shown or not, colour.</summary>
    Public Structure SectLayer
        Dim LayerName As String
        Dim Visible As Boolean
        Dim layercolor As Integer
    End Structure

    ''' <summary>The utilities of a section (&lt;road&gt;Utilities), 1..Unum.</summary>
    Public Structure Utilit
        Dim Unum As Short
        Dim UST As String
        Dim Uname() As String
        Dim Uoffset() As String
        Dim Uinvert() As String
        Dim Udepth() As String
        Dim Udia() As String
        Dim Usize() As String
        Dim UBlock() As String
        Sub Initialize()
            ReDim Uname(100) : ReDim Uoffset(100) : ReDim Uinvert(100) : ReDim Udepth(100)
            ReDim Udia(100) : ReDim Usize(100) : ReDim UBlock(100)
        End Sub
    End Structure

    ''' <summary>The left and right ditches of a section.</summary>
    Public Structure Ditchmain
        Dim Leftditch As LandXml.DitchData
        Dim Rightditch As LandXml.DitchData
    End Structure

    Public AllLayers(30) As SectLayer
    Public AllDesignLayers(30) As SectLayer
    Public AllStructureLayers(30) As SectLayer
    Public DesTypePointer As Short
    Public StructTypePointer As Short
    Public Numplan As Short

    ''' <summary>Empties the three layer lists (slot 0, the main layer, is named by the sections screen).</summary>
    Public Sub ResetLayers()
        For i As Integer = 1 To 30
            AllLayers(i) = Nothing : AllDesignLayers(i) = Nothing : AllStructureLayers(i) = Nothing
        Next
        DesTypePointer = 0 : StructTypePointer = 0
    End Sub

    ''' <summary>The design level at the centre (row 41) of the section shown.</summary>
    Public Function CentreLevel() As Single
        Try
            Return MyCsng(ConvertPoint(RoadSection.Basin.get_TextMatrix(41, 2)))
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>The block of a wall or utility as stored (its file name), with the path of the blocks folder of the program.</summary>
    Public Function NewBlockPath(ByVal block As Object) As String
        Dim b As String = Trim(block & "")
        If b = "" Then Return ""
        Return AppPath & "\blocks\" & IO.Path.GetFileName(b.Replace("\", "/").Split("/"c).Last())
    End Function

    ''' <summary>The filled points of a section array, by offset.</summary>
    Private Function Points(ByRef xs As Object, ByRef ys As Object) As List(Of Double())
        Dim l As New List(Of Double())
        If Not IsArray(xs) OrElse Not IsArray(ys) Then Return l
        For i As Integer = LBound(xs) To Math.Min(UBound(xs), UBound(ys))
            If xs(i) <> 0 Or ys(i) <> 0 Then l.Add(New Double() {xs(i), ys(i)})
        Next
        l.Sort(Function(a, b) a(0).CompareTo(b(0)))
        Return l
    End Function

    Private Function LevelOn(ByVal p As List(Of Double()), ByVal x As Double) As Double?
        For i As Integer = 0 To p.Count - 2
            If x >= p(i)(0) And x <= p(i + 1)(0) Then Return RoadLayout.inter(p(i)(0), p(i)(1), p(i + 1)(0), p(i + 1)(1), x)
        Next
        If p.Count = 1 AndAlso p(0)(0) = x Then Return p(0)(1)
        Return Nothing
    End Function

    ''' <summary>The level at offset x of the section line (xs, ys); 0 off the line.</summary>
    Public Sub OnSect(ByRef xs As Object, ByRef ys As Object, ByVal x As Double, ByRef y As Object, Optional ByVal flag As Object = 0)
        Dim v As Double? = LevelOn(Points(xs, ys), x)
        y = If(v.HasValue, v.Value, 0)
    End Sub

    ''' <summary>
    ''' The areas between section line 1 (x1, y1) and line 2 (x2, y2) over the offsets both cover:
    ''' a1 where line 1 is above line 2 (fill for a design over the ground), a2 where it is under
    ''' (cut), a3 both together, w the width covered.
    ''' </summary>
    Public Sub SectArea(ByRef x1 As Object, ByRef y1 As Object, ByRef x2 As Object, ByRef y2 As Object, ByRef util As Object, ByRef a1 As Object, ByRef a2 As Object, ByRef a3 As Object, ByRef w As Object)
        Dim p As List(Of Double()) = Points(x1, y1), q As List(Of Double()) = Points(x2, y2)
        Dim up, dn, wd As Double
        Areas(p, q, up, dn, wd)
        a1 = up : a2 = dn : a3 = up + dn : w = wd
    End Sub

    Private Sub Areas(ByVal p As List(Of Double()), ByVal q As List(Of Double()), ByRef up As Double, ByRef dn As Double, ByRef wd As Double, Optional ByRef wUp As Double = 0, Optional ByRef wDn As Double = 0)
        up = 0 : dn = 0 : wd = 0 : wUp = 0 : wDn = 0
        If p.Count < 2 Or q.Count < 2 Then Exit Sub
        Dim a As Double = Math.Max(p(0)(0), q(0)(0)), b As Double = Math.Min(p(p.Count - 1)(0), q(q.Count - 1)(0))
        If b <= a Then Exit Sub
        wd = b - a
        Dim xs As New SortedSet(Of Double) From {a, b}
        For Each t In p.Concat(q)
            If t(0) > a And t(0) < b Then xs.Add(t(0))
        Next
        Dim xl As List(Of Double) = xs.ToList()
        For i As Integer = 0 To xl.Count - 2
            Dim u As Double = xl(i), v As Double = xl(i + 1)
            Dim d1 As Double = LevelOn(p, u).Value - LevelOn(q, u).Value, d2 As Double = LevelOn(p, v).Value - LevelOn(q, v).Value
            If d1 * d2 < 0 Then
                Dim m As Double = u + (v - u) * d1 / (d1 - d2)
                Part(d1, m - u, up, dn, wUp, wDn, True)
                Part(d2, v - m, up, dn, wUp, wDn, True)
            Else
                Part(d1, v - u, up, dn, wUp, wDn, False, d2)
            End If
        Next
    End Sub

    Private Sub Part(ByVal d As Double, ByVal len As Double, ByRef up As Double, ByRef dn As Double, ByRef wUp As Double, ByRef wDn As Double, ByVal triangle As Boolean, Optional ByVal d2 As Double = 0)
        Dim area As Double = If(triangle, d * len / 2, (d + d2) * len / 2)
        If area > 0 Or (area = 0 And d > 0) Then up += area : wUp += len Else dn -= area : wDn += len
    End Sub

    ''' <summary>
    ''' The earthworks of a section from the ground (xg, g) and the design (xh, h) lines: the cut
    ''' and fill areas after stripping (Scut metres of topsoil off the cut width, Sfill metres added
    ''' under the fill width), the stripped area and the section's width. Returns the number of
    ''' design points.
    ''' </summary>
    Public Function SectArea2(ByRef q As Object, ByVal Scut As Single, ByVal Sfill As Single, ByVal mode As Object, ByRef xg As Object, ByRef g As Object, ByRef xh As Object, ByRef h As Object,
                              ByRef cover As Object, ByRef util As Object, ByRef cutA As Object, ByRef fillA As Object, ByRef stripA As Object, ByRef width As Object, Optional ByVal a As Object = 0, Optional ByVal b As Boolean = False) As Short
        Dim dsg As List(Of Double()) = Points(xh, h)
        Dim up, dn, wd, wUp, wDn As Double
        Areas(dsg, Points(xg, g), up, dn, wd, wUp, wDn)
        fillA = up + Sfill * wUp
        cutA = Math.Max(dn - Scut * wDn, 0)
        stripA = Sfill * wUp + Math.Min(Scut * wDn, dn)
        width = wd
        Return dsg.Count
    End Function

    ''' <summary>Starts a DXF TEXT on file 3 (the text itself is printed next by the caller).</summary>
    Public Sub TextS(ByRef l As String, ByVal x As Double, ByVal y As Double, ByVal h As Double, ByVal rot As Double)
        RoadLayout.Text(l, x, y, h, rot)
    End Sub

    ''' <summary>
    ''' The section of the surface (points px, py, pz; triangles t1..t3) along the line from
    ''' (xL, yL) to (xR, yR): its ends and its crossings of the triangles' edges, as offsets from leftOff (the
    ''' left end) and levels in ox, oy (slots 0..80: left of the centre 0..39, centre 40, right
    ''' 41..80; at most 40 a side). result is 1 when the line meets no triangle.
    ''' </summary>
    Public Sub TopoSect(ByRef px As Object, ByRef py As Object, ByRef pz As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object, ByVal nPts As Object, ByVal nTri As Object,
                        ByVal xL As Double, ByVal yL As Double, ByVal xR As Double, ByVal yR As Double, ByVal leftOff As Double, ByVal rightOff As Double, ByVal minStep As Object,
                        ByVal sinA As Object, ByVal cosA As Object, ByRef ox As Object, ByRef oy As Object, ByRef result As Object)
        result = 1
        Dim outX(80), outY(80) As Single
        Try
            Dim len As Double = Math.Sqrt((xR - xL) ^ 2 + (yR - yL) ^ 2)
            Dim pts As New SortedDictionary(Of Double, Double)
            For i As Integer = 1 To UBound(t1)
                Dim v() As Integer = {t1(i), t2(i), t3(i), t1(i)}
                For k As Integer = 0 To 2
                    Dim a As Integer = v(k), b As Integer = v(k + 1)
                    If a < 1 Or b < 1 Or a > UBound(px) Or b > UBound(px) Then Continue For
                    Dim ix, iy As Object
                    If RoadCenterLine.LineSegment(xL, yL, xR, yR, px(a), py(a), px(b), py(b), ix, iy) Then
                        Dim s As Double = Math.Sqrt((ix - xL) ^ 2 + (iy - yL) ^ 2)
                        Dim e As Double = Math.Sqrt((px(b) - px(a)) ^ 2 + (py(b) - py(a)) ^ 2)
                        Dim f As Double = If(e = 0, 0, Math.Sqrt((ix - px(a)) ^ 2 + (iy - py(a)) ^ 2) / e)
                        If s <= len + 0.0001 Then pts(Math.Round(s, 4)) = (pz(a) + f * (pz(b) - pz(a))) / 100 + lh
                    End If
                Next
            Next
            ' The ends and the centre (offset 0, slot 40: the right side's points follow it from 41).
            For Each e In {New Double() {xL, yL, 0}, New Double() {xR, yR, len}, New Double() {xL - (xR - xL) * leftOff / len, yL - (yR - yL) * leftOff / len, -leftOff}}
                Dim z As Single = RoadLongt.Level3(e(0), e(1), px, py, pz, t1, t2, t3)
                If z <> -5000 Then pts(Math.Round(e(2), 4)) = z
            Next
            If pts.Count = 0 Then GoTo done
            Dim left As New List(Of KeyValuePair(Of Double, Double)), right As New List(Of KeyValuePair(Of Double, Double))
            For Each kv In pts
                Dim o As Double = kv.Key + leftOff
                If o < 0 Then left.Add(New KeyValuePair(Of Double, Double)(o, kv.Value)) Else right.Add(New KeyValuePair(Of Double, Double)(o, kv.Value))
            Next
            left = Thin(left, 40) : right = Thin(right, 41)
            For i As Integer = 0 To left.Count - 1
                outX(40 - left.Count + i) = left(i).Key : outY(40 - left.Count + i) = left(i).Value
            Next
            For i As Integer = 0 To right.Count - 1
                outX(40 + i) = right(i).Key : outY(40 + i) = right(i).Value
            Next
            result = 0
        Catch
        End Try
done:
        ox = outX : oy = outY
    End Sub

    Private Function Thin(ByVal l As List(Of KeyValuePair(Of Double, Double)), ByVal n As Integer) As List(Of KeyValuePair(Of Double, Double))
        If l.Count <= n Then Return l
        Dim r As New List(Of KeyValuePair(Of Double, Double))
        For i As Integer = 0 To n - 1
            r.Add(l(CInt(Math.Round(i * (l.Count - 1) / (n - 1)))))
        Next
        Return r
    End Function

    ''' <summary>
    ''' The ground section at a station: the section line from offset left to right across the
    ''' road's centre line (IPs X, Y, clothoids, radii), cut through the surface as TopoSect does;
    ''' with center set, the centre level comes from the ground profile (longSt, longEl, nLong) when
    ''' there is one. Offsets and levels go to ox, oy; EXIT5 tells a failure.
    ''' </summary>
    Public Sub SectGround(ByRef px As Object, ByRef py As Object, ByRef pz As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object, ByVal project As Object,
                          ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Object,
                          ByRef longSt As Object, ByRef longEl As Object, ByVal nLong As Object, ByVal center As Object, ByVal station As Double,
                          ByVal left As Double, ByVal right As Double, ByRef ox As Object, ByRef oy As Object,
                          Optional ByVal gFile As Object = "", Optional ByVal pFile As Object = "", Optional ByVal tFile As Object = "", Optional ByVal s As Object = "")
        EXIT5 = False
        Try
            Dim xl, yl, xr, yr, tot As Object
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, -left, xl, yl, tot)
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, -right, xr, yr, tot)
            Dim res As Object
            TopoSect(px, py, pz, t1, t2, t3, 0, 0, xl, yl, xr, yr, left, right, 0, 0, 0, ox, oy, res)
            If res <> 0 Then EXIT5 = True : Exit Sub
            If Val(center & "") <> 0 Then
                Dim c As Object = 0
                If Val(nLong & "") > 1 Then
                    RoadLongt.OnLong(longSt, longEl, nLong, station, c)
                Else
                    Dim cx, cy As Object
                    RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, 0, cx, cy, tot)
                    c = RoadLongt.Level3(cx, cy, px, py, pz, t1, t2, t3)
                End If
                If c <> 0 And c <> -5000 Then ox(40) = 0 : oy(40) = c
            End If
        Catch
            EXIT5 = True
        End Try
    End Sub

    ''' <summary>
    ''' The ends of the section at a station from the road's reference layer (roadslist Layer): the
    ''' section line, across the centre line out to 1000 m a side, cut with the layer's lines; the
    ''' nearest crossing left and right gives (xLeft, yLeft) / (xRight, yRight) and their offsets.
    ''' (0, 0) where none is found: the callers then take the road's section limits.
    ''' </summary>
    Public Sub LeftRightXYbyLayer(ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Object, ByVal station As Object,
                                  ByRef xLeft As Object, ByRef yLeft As Object, ByRef xRight As Object, ByRef yRight As Object, ByVal Road As String, ByRef leftOff As Object, ByRef rightOff As Object)
        xLeft = 0 : yLeft = 0 : xRight = 0 : yRight = 0
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; select Layer from roadslist where road=[pR]")
            q.Parameters(0).Value = Road
            Dim rs As DAO.Recordset = q.OpenRecordset()
            If rs.EOF OrElse Trim(rs.Fields(0).Value & "") = "" Then Exit Sub
            Dim lines() As RoadEXTRAC.Rline = LayerLines(rs.Fields(0).Value & "")
            Dim cx, cy, lx, ly, rx, ry, tot As Object
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, 0, cx, cy, tot)
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, 1000, lx, ly, tot)
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, station, -1000, rx, ry, tot)
            Dim bl As Double = Double.MaxValue, br As Double = Double.MaxValue
            For Each l As RoadEXTRAC.Rline In lines.Skip(1)
                For j As Integer = 1 To l.num - 1
                    For Each s In {New Object() {lx, ly, True}, New Object() {rx, ry, False}}
                        Dim ix, iy As Object
                        If RoadCenterLine.LineSegment(cx, cy, s(0), s(1), l.points(j).X, l.points(j).Y, l.points(j + 1).X, l.points(j + 1).Y, ix, iy) Then
                            Dim dd As Double = Math.Sqrt((ix - cx) ^ 2 + (iy - cy) ^ 2)
                            If s(2) And dd < bl Then bl = dd : xLeft = ix : yLeft = iy : leftOff = dd
                            If Not s(2) And dd < br Then br = dd : xRight = ix : yRight = iy : rightOff = dd
                        End If
                    Next
                Next
            Next
        Catch
        End Try
    End Sub

    ''' <summary>The first and last stations of a road's cross sections.</summary>
    Public Sub RoadRange(ByRef stMin As Object, ByRef stMax As Object, ByVal Road As String)
        Dim nm() As String, st() As Single, n As Short
        stMin = 0 : stMax = 0
        SectArray(Road, nm, st, n, False)
        If n > 0 Then stMin = st(1) : stMax = st(n)
    End Sub

    ''' <summary>Clears the existing ground data of all the current road's sections, when the user agrees.</summary>
    Public Sub ClearSectionsData()
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        If MsgBox(convertstring("About to erase all", p.lang) & " " & convertstring("Existing G.L.", p.lang) & " " & convertstring("data", p.lang), MsgBoxStyle.OkCancel, convertstring("Warning", p.lang)) <> MsgBoxResult.Ok Then Exit Sub
        Try
            db.Execute("delete * from [" & Globalvalue & "exist1]")
            db.Execute("delete * from [" & Globalvalue & "sectLayers] where typeL=0")
            db.Execute("update [" & Globalvalue & "names] set updatesect=True")
            RoadSection.Exist.Rows = 1
            RoadSection.Exist.Rows = 82
        Catch
        End Try
    End Sub


    ''' <summary>The slope (horizontal per 1 vertical) in text v, or d when v is empty or not a positive number.</summary>
    Private Function Sl(ByVal v As Object, ByVal d As Double) As Double
        Dim t As Double = Val(ConvertPoint(v & ""))
        Return If(t > 0, t, d)
    End Function

    ''' <summary>The outermost filled slot of a section array on a side (-1 left, 1 right), or -1.</summary>
    Private Function EdgeSlot(ByRef xs As Object, ByRef ys As Object, ByVal side As Integer) As Integer
        Dim best As Integer = -1
        For i As Integer = 0 To UBound(xs)
            If xs(i) <> 0 Or ys(i) <> 0 Then
                If best = -1 OrElse (side < 0 And xs(i) < xs(best)) OrElse (side > 0 And xs(i) > xs(best)) Then best = i
            End If
        Next
        Return best
    End Function

    ''' <summary>Puts a point in the first free slot beyond the side's edge slot (toward 0 on the left, 80 on the right).</summary>
    Private Function AddOutward(ByRef xs As Object, ByRef ys As Object, ByRef cover As Object, ByVal side As Integer, ByVal x As Double, ByVal y As Double, ByVal code As Short) As Boolean
        Dim e As Integer = EdgeSlot(xs, ys, side)
        Dim i As Integer = If(e = -1, 40, e + side)
        Do While i >= 0 And i <= UBound(xs)
            If xs(i) = 0 And ys(i) = 0 Then
                xs(i) = x : ys(i) = y
                If IsArray(cover) AndAlso i <= UBound(cover) Then cover(i) = code
                Return True
            End If
            i += side
        Loop
        Return False
    End Function

    ''' <summary>Where the line from (x0, y0) outward on a side at slope 1:n (rising for up) meets the ground; Nothing when it does not within 1000 m.</summary>
    Private Function CatchPoint(ByVal g As List(Of Double()), ByVal x0 As Double, ByVal y0 As Double, ByVal side As Integer, ByVal n As Double, ByVal up As Boolean) As Double()
        Dim k As Double = If(up, 1, -1) / n
        Dim px As Double = x0, pd As Double? = Nothing
        For Each x As Double In g.Select(Function(p) p(0)).Where(Function(v) (v - x0) * side >= 0).OrderBy(Function(v) Math.Abs(v - x0)).Concat({x0 + side * 1000})
            Dim gl As Double? = LevelOn(g, x)
            If Not gl.HasValue Then gl = If(side < 0, g(0)(1), g(g.Count - 1)(1))
            Dim d As Double = y0 + k * Math.Abs(x - x0) - gl.Value
            If pd.HasValue AndAlso pd.Value * d <= 0 Then
                Dim t As Double = If(pd.Value = d, 0, pd.Value / (pd.Value - d))
                Dim xc As Double = px + (x - px) * t
                Return New Double() {xc, y0 + k * Math.Abs(xc - x0)}
            End If
            px = x : pd = d
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Closes the design section (dx, dy) on the ground (gx, gy) at both sides: from each outermost
    ''' design point a side slope goes up in cut or down in fill until it meets the ground, and the
    ''' meeting point is added to the design with cover code 7 (cut) or 8 (fill). The slopes are
    ''' the first of the section's variable slopes (1:n, left/right cut and fill), 1.5 when none.
    ''' </summary>
    Public Sub Dikur(ByVal station As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef slopes As Object, ByRef cover As Object, Optional ByVal a As Object = "", Optional ByVal b As Object = 0, Optional ByVal c As Object = 0)
        DikurSide(gx, gy, dx, dy, slopes, cover, -1)
        DikurSide(gx, gy, dx, dy, slopes, cover, 1)
    End Sub

    Public Sub Dikurleft(ByVal station As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef slopes As Object, ByRef cover As Object, Optional ByVal a As Object = "", Optional ByVal b As Object = 0, Optional ByVal c As Object = 0)
        DikurSide(gx, gy, dx, dy, slopes, cover, -1)
    End Sub

    Public Sub Dikurright(ByVal station As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef slopes As Object, ByRef cover As Object, Optional ByVal a As Object = "", Optional ByVal b As Object = 0, Optional ByVal c As Object = 0)
        DikurSide(gx, gy, dx, dy, slopes, cover, 1)
    End Sub

    ''' <summary>As Dikur for a structure under the design: the structure (sx, sy) is closed on the design (dx, dy) where it lies inside the design's width, else on the ground.</summary>
    Public Sub dikur2(ByVal nc As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef sx As Object, ByRef sy As Object, ByRef slopes As Object, ByVal a As Object, ByVal b As Object, ByRef dcover As Object, ByRef scover As Object, Optional ByVal c As Object = 0, Optional ByVal d As Object = 0)
        DikurSide(gx, gy, sx, sy, slopes, scover, -1)
        DikurSide(gx, gy, sx, sy, slopes, scover, 1)
    End Sub

    Public Sub dikur2left(ByVal nc As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef sx As Object, ByRef sy As Object, ByRef slopes As Object, ByVal a As Object, ByVal b As Object, ByRef dcover As Object, ByRef scover As Object, Optional ByVal c As Object = 0, Optional ByVal d As Object = 0)
        DikurSide(gx, gy, sx, sy, slopes, scover, -1)
    End Sub

    Public Sub dikur2right(ByVal nc As Object, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef sx As Object, ByRef sy As Object, ByRef slopes As Object, ByVal a As Object, ByVal b As Object, ByRef dcover As Object, ByRef scover As Object, Optional ByVal c As Object = 0, Optional ByVal d As Object = 0)
        DikurSide(gx, gy, sx, sy, slopes, scover, 1)
    End Sub

    Private Sub DikurSide(ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef slopes As Object, ByRef cover As Object, ByVal side As Integer)
        Try
            Dim g As List(Of Double()) = Points(gx, gy)
            Dim e As Integer = EdgeSlot(dx, dy, side)
            If g.Count < 2 Or e < 0 Then Exit Sub
            If IsArray(cover) AndAlso e <= UBound(cover) AndAlso (cover(e) = 7 Or cover(e) = 8) Then Exit Sub
            Dim gl As Double? = LevelOn(g, dx(e))
            If Not gl.HasValue Then Exit Sub
            Dim cut As Boolean = dy(e) < gl.Value
            Dim s1, s2 As Object
            Try
                s1 = If(side < 0, slopes.Lslope1(1), slopes.Rslope1(1)) : s2 = If(side < 0, slopes.Lslope2(1), slopes.Rslope2(1))
            Catch
            End Try
            Dim p() As Double = CatchPoint(g, dx(e), dy(e), side, Sl(If(cut, s1, s2), 1.5), cut)
            If p IsNot Nothing Then AddOutward(dx, dy, cover, side, p(0), p(1), If(cut, 7S, 8S))
        Catch
        End Try
    End Sub

    ''' <summary>Where the segment (x1, y1)-(x2, y2) meets the ground line (gx, gy); (rx, ry) unchanged when it does not.</summary>
    Public Sub DikurKav(ByRef gx As Object, ByRef gy As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef rx As Object, ByRef ry As Object)
        Dim g As List(Of Double()) = Points(gx, gy)
        For i As Integer = 0 To g.Count - 2
            Dim ix, iy As Object
            If RoadCenterLine.LineSegment(x1, y1, x2, y2, g(i)(0), g(i)(1), g(i + 1)(0), g(i + 1)(1), ix, iy) Then rx = ix : ry = iy : Exit Sub
        Next
    End Sub

    ''' <summary>The side slopes of every section of the current road (&lt;road&gt;SideSlope: height, left/right cut/fill), by the sections' order.</summary>
    Public Sub GetSide3(ByRef v() As RoadLayout.VarSlopes)
        Try
            Dim nm() As String, st() As Single, n As Short
            SectArray(Globalvalue, nm, st, n, False)
            For i As Integer = 1 To Math.Min(n, UBound(v))
                GetSideAt(st(i), v(i))
            Next
        Catch
        End Try
    End Sub

    ''' <summary>The side slopes of one station, up to 5 height steps.</summary>
    Public Sub GetSideAt(ByVal st As Single, ByRef v As RoadLayout.VarSlopes)
        If v.height1 Is Nothing Then v.Initialize()
        v.st = st
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from [" & Globalvalue & "SideSlope] where st=[pSt] order by indexput")
            q.Parameters(0).Value = makestring(st, False)
            Dim rs As DAO.Recordset = q.OpenRecordset()
            Dim k As Integer = 0
            Do While Not rs.EOF And k < 5
                k += 1
                v.height1(k) = rs.Fields("height").Value & "" : v.Lslope1(k) = rs.Fields("LCut").Value & "" : v.Lslope2(k) = rs.Fields("LFill").Value & ""
                v.Rslope1(k) = rs.Fields("RCut").Value & "" : v.Rslope2(k) = rs.Fields("RFill").Value & ""
                rs.MoveNext()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>The ditches of a station (left from DITCHL1, right from DITCHR1).</summary>
    Public Sub getDataditch(ByVal st As Object, ByRef k As Ditchmain)
        k.Leftditch = ReadDitch("DITCHL1", st)
        k.Rightditch = ReadDitch("DITCHR1", st)
    End Sub

    Private Function ReadDitch(ByVal t As String, ByVal st As Object) As LandXml.DitchData
        Dim d As LandXml.DitchData
        d.Station = st
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from [" & Globalvalue & t & "] where st=[pSt]")
            q.Parameters(0).Value = makestring(st, False)
            Dim rs As DAO.Recordset = q.OpenRecordset()
            If rs.EOF Then Return d
            Dim f = Function(n As String) As Single
                        Try
                            Return MyCsng(ConvertPoint(rs.Fields(n).Value & ""))
                        Catch
                            Return 0
                        End Try
                    End Function
            d.slopeL = f("SlopL") : d.slopeR = f("SlopR") : d.dist = f("Dist") : d.bottom = f("Bottom") : d.DistF = f("DistF")
            d.DepC = f("DEPC") : d.DepF = f("DEPF") : d.INVERT = f("Invert") : d.dist1 = f("Dist1") : d.DepFfrom = f("DepFfrom")
            d.Depedg = f("Depedg") : d.start_Renamed = f("Start") : d.end_Renamed = f("End") : d.SLC = f("SlLC") : d.SRC = f("SlRC")
            d.DistlF = f("DistlF") : d.SLF = f("SlLF") : d.SRF = f("SlRF") : d.CheckEx = f("CheckEx") : d.dH = f("Dh") : d.freeze = f("Freeze") : d.offs = f("Offs")
        Catch
        End Try
        Return d
    End Function

    ''' <summary>
    ''' Digs the station's ditches into the design section (dx, dy) in cut: beyond the outermost
    ''' design point, after the shoulder (dist), the inner side slope (1:slopeL) goes down to the
    ''' ditch depth (DepC under the edge), the bottom (width bottom) follows, and the outer side
    ''' (1:slopeR) goes up to the ground. The bottom levels are the inverts. False when no ditch is dug.
    ''' </summary>
    Public Function ditches(ByVal st As Object, ByRef k As Ditchmain, ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef sx As Object, ByRef sy As Object,
                            ByRef slopes As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByRef dcover As Object, ByRef scover As Object, Optional ByVal flag As Boolean = False) As Boolean
        ditches = DigSide(gx, gy, dx, dy, dcover, -1, k.Leftditch) Or DigSide(gx, gy, dx, dy, dcover, 1, k.Rightditch)
    End Function

    Private Function DigSide(ByRef gx As Object, ByRef gy As Object, ByRef dx As Object, ByRef dy As Object, ByRef cover As Object, ByVal side As Integer, ByRef d As LandXml.DitchData) As Boolean
        Try
            If d.DepC <= 0 Then Return False
            Dim g As List(Of Double()) = Points(gx, gy)
            Dim e As Integer = EdgeSlot(dx, dy, side)
            If g.Count < 2 Or e < 0 Then Return False
            Dim gl As Double? = LevelOn(g, dx(e))
            If Not gl.HasValue OrElse dy(e) >= gl.Value Then Return False
            Dim x As Double = dx(e) + side * d.dist, y As Double = dy(e)
            If d.dist > 0 Then AddOutward(dx, dy, cover, side, x, y, 0)
            x += side * Sl(d.slopeL, 1) * d.DepC : y -= d.DepC
            d.INVERT = y
            AddOutward(dx, dy, cover, side, x, y, 0)
            If d.bottom > 0 Then x += side * d.bottom : AddOutward(dx, dy, cover, side, x, y, 0)
            Dim p() As Double = CatchPoint(g, x, y, side, Sl(d.slopeR, 1), True)
            If p IsNot Nothing Then AddOutward(dx, dy, cover, side, p(0), p(1), 7)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Writes the ditch inverts of the stations (left dl, right dr, stations st, 0..n) into the ditch tables.</summary>
    Public Sub FillRS3(ByRef dl As Object, ByRef dr As Object, ByRef st As Object, ByVal n As Object)
        Try
            For i As Integer = 0 To Math.Min(Val(n & ""), UBound(st))
                If st(i) = 0 And dl(i) = 0 And dr(i) = 0 Then Continue For
                For Each t In {New Object() {"DITCHL1", dl(i)}, New Object() {"DITCHR1", dr(i)}}
                    If t(1) = 0 Then Continue For
                    Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pI Text, pSt Text; update [" & Globalvalue & t(0) & "] set Invert=[pI] where st=[pSt]")
                    q.Parameters(0).Value = makeC(t(1)) : q.Parameters(1).Value = makestring(st(i), False)
                    q.Execute()
                Next
            Next
        Catch
        End Try
    End Sub

    ''' <summary>Writes sections (the design or, for type 1, the structure of every station) to the recordset of basin1 / structure1.</summary>
    Public Sub FillRS2(ByRef rs As DAO.Recordset, ByRef sects As Object, ByRef subl As Object, ByVal type As Short)
        Try
            For s As Integer = LBound(sects) To UBound(sects)
                If sects(s).offset Is Nothing Then Continue For
                For j As Integer = 0 To 80
                    If sects(s).offset(j) = 0 And sects(s).Elev(j) = 0 Then Continue For
                    rs.AddNew()
                    rs.Fields("st").Value = CStr(CSng(sects(s).st)) ' as station2 and the readers have it ("50")
                    rs.Fields("offset").Value = makestring(sects(s).offset(j), False)
                    rs.Fields("elevation").Value = makeC(sects(s).Elev(j))
                    rs.Fields("indexput").Value = j + 1
                    rs.Fields("Cover").Value = CStr(sects(s).Cover(j))
                    If sects(s).WALL(j) & "" <> "" Then rs.Fields("wallblock").Value = sects(s).WALL(j) & ""
                    If sects(s).SlopeIN IsNot Nothing AndAlso sects(s).SlopeIN(j) <> 0 Then rs.Fields("Slope").Value = CStr(sects(s).SlopeIN(j))
                    Try
                        If subl(s).sublayers(j) & "" <> "" Then rs.Fields("layers").Value = subl(s).sublayers(j)
                    Catch
                    End Try
                    rs.Update()
                Next
            Next
        Catch
        End Try
    End Sub

    ''' <summary>The lines and polylines of a drawing layer as lines 1..n (index 0 unused).</summary>
    Public Function LayerLines(ByVal layer As String) As RoadEXTRAC.Rline()
        Dim l As New List(Of RoadEXTRAC.Rline) From {Nothing}
        Try
            For Each e As Object In acadapp.ActiveDocument.ModelSpace
                If UCase(e.Layer) <> UCase(layer) Then Continue For
                Dim nm As String = UCase(e.ObjectName), p() As Double, d As Integer = 3
                If InStr(nm, "LINE") = 0 Then Continue For
                If nm = "ACDBLINE" Then
                    p = CType(e.StartPoint, Double()).Concat(CType(e.EndPoint, Double())).ToArray()
                Else
                    p = e.Coordinates : d = If(InStr(nm, "3D") > 0, 3, 2)
                End If
                Dim r As RoadEXTRAC.Rline
                r.num = p.Length \ d
                ReDim r.points(r.num) : ReDim r.Bulges(r.num)
                For k As Integer = 1 To r.num
                    r.points(k).X = p((k - 1) * d) : r.points(k).Y = p((k - 1) * d + 1)
                    If d = 3 Then r.points(k).Z = p((k - 1) * d + 2)
                Next
                l.Add(r)
            Next
        Catch
        End Try
        Return l.ToArray()
    End Function
End Module

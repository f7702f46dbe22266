Option Strict Off
Option Explicit On

''' <summary>
''' The walls' own data and drawings: new walls and their table of typical ranges
''' (&lt;wall&gt;WALLnames: st, st2, indexput, secindex = the typical id r&lt;N&gt;), the typical
''' dimensions (walldimen) and their section drawing, the wall profile drawings (wall.dxf) and
''' the levels the profile screens take from the roads (design ground, road level), and the
''' sections ROADS adds at the ends of reference lines.
''' </summary>
Partial Module Walls

    ''' <summary>Makes the table of typical ranges of wall id when it is missing.</summary>
    Public Sub CreateWallNames(ByVal id As String)
        On Error Resume Next
        If Trim(id) = "" Or FindDbTable(Trim(id) & "WALLnames", "") Then Exit Sub
        Dim td As DAO.TableDef = db.CreateTableDef(Trim(id) & "WALLnames")
        td.Fields.Append(td.CreateField("st", DAO.DataTypeEnum.dbText, 20))
        td.Fields.Append(td.CreateField("st2", DAO.DataTypeEnum.dbText, 20))
        td.Fields.Append(td.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
        td.Fields.Append(td.CreateField("secindex", DAO.DataTypeEnum.dbText, 20))
        db.TableDefs.Append(td)
    End Sub

    ''' <summary>
    ''' Adds wall w&lt;N&gt; ("Wall&lt;N&gt;"), N one more than the highest wall number, standing on
    ''' road Road (none when empty), with its table of typical ranges; returns its id.
    ''' </summary>
    Public Function NewWall(ByVal Road As String) As String
        Dim p As GeneralParameters.Parameters, n As Integer
        ROADS.RodOpen()
        CreateWallDB()
        Dim rs As DAO.Recordset = db.OpenRecordset("select * from wallslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            n = Math.Max(n, CInt(Val(Mid(rs.Fields("name").Value & "", 2))))
            rs.MoveNext()
        Loop
        n += 1
        rs.AddNew()
        rs.Fields("name").Value = "w" & n
        rs.Fields("wallname").Value = "Wall" & n
        rs.Fields("wallinfo").Value = "0"
        rs.Fields("WallYMin").Value = 0
        rs.Fields("road").Value = Road
        rs.Update()
        rs.Close()
        CreateWallNames("w" & n)
        GlobalParams.generalParam.readparameters(p)
        p.DbWallIndex = n
        p.WallCounter = p.WallCounter + 1
        GlobalParams.generalParam.writeparameters(p)
        Return "w" & n
    End Function

    ''' <summary>The first wall of a project, on the current road.</summary>
    Public Sub DefaultWall(ByRef dbase As DAO.Database, ByRef frm As Object)
        NewWall(Globalvalue)
    End Sub

    ''' <summary>The first wall of a project that has no road yet.</summary>
    Public Sub DefaultWall2()
        NewWall("")
    End Sub

    ''' <summary>The per section wall values table of road id.</summary>
    Public Sub CreateWA(ByVal id As String)
        CreateWaAttach(id)
    End Sub

    ''' <summary>Stores the typical ranges of the dimensions screen (from, to, typical id) for the current wall.</summary>
    Public Sub UpdateDBWalls()
        On Error GoTo er
        If Trim(SpecialValue) = "" Or db Is Nothing Then Exit Sub
        Dim t As String = Trim(SpecialValue) & "WALLnames", k As Integer
        CreateWallNames(SpecialValue)
        db.Execute("delete * from " & t)
        Dim rs As DAO.Recordset = db.OpenRecordset(t, DAO.RecordsetTypeEnum.dbOpenDynaset)
        With Dimensions_frm.TypicalList
            For r As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(r, 1) & "") = "" Then Continue For
                k += 1
                rs.AddNew()
                rs.Fields("st").Value = Trim(.get_TextMatrix(r, 1))
                rs.Fields("st2").Value = Trim(.get_TextMatrix(r, 2))
                rs.Fields("indexput").Value = k
                rs.Fields("secindex").Value = Trim(.get_TextMatrix(r, 5))
                rs.Update()
            Next
        End With
        rs.Close()
er:
    End Sub

    ''' <summary>
    ''' The dimensions of typical id of the current wall (walldimen): a to e and the slopes S1 to
    ''' S3, fill zone in index 1 and cut zone in index 2 (each stored field holds both, 20
    ''' characters each).
    ''' </summary>
    Public Sub GetWall3(ByRef a() As String, ByRef b() As String, ByRef c() As String, ByRef d() As String, ByRef e() As String,
                        ByRef s1() As Single, ByRef s2() As Single, ByRef s3() As Single, ByRef h() As String, ByRef m() As String, ByRef p() As String, ByVal id As String)
        On Error Resume Next
        Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pWall Text, pSt Text; select * from walldimen where wall=[pWall] and st=[pSt]")
        qd.Parameters("pWall").Value = SpecialValue
        qd.Parameters("pSt").Value = Trim(id)
        Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.RecordCount = 0 Then Exit Sub
        For i As Integer = 1 To 2
            Dim v(8) As String
            For f As Integer = 1 To 8
                v(f) = Trim(Mid(rs.Fields(f).Value & "", (i - 1) * 20 + 1, 20))
            Next
            a(i) = v(1) : b(i) = v(2) : c(i) = v(3) : d(i) = v(4) : e(i) = v(5)
            s1(i) = Val(v(6)) : s2(i) = Val(v(7)) : s3(i) = Val(v(8))
        Next
    End Sub

    ''' <summary>Row headers (column 0) of a grid from headers(1..n).</summary>
    Public Sub FillGridRowsHeader(ByRef headers() As String, ByVal n As Short, ByRef g As Object)
        If g.Rows < n + 1 Then g.Rows = n + 1
        For i As Integer = 1 To n
            g.set_TextMatrix(i, 0, headers(i))
        Next
    End Sub

    ''' <summary>The greatest height (top - base, walldata) of the current wall between stations s1 and s2.</summary>
    Private Function RangeHeight(ByVal s1 As Double, ByVal s2 As Double) As Double
        Dim h As Double = 0
        For k As Integer = 0 To 4
            h = Math.Max(h, WallHeightAt(SpecialValue, s1 + (s2 - s1) * k / 4))
        Next
        Return h
    End Function

    ''' <summary>
    ''' Draws the typical section of the wall between stations FromSt and ToSt into wall.dxf: for the
    ''' fill zone (index 1) and, beside it, the cut zone (index 2), the footing (width b, thickness
    ''' c), the stem on it from the end of the toe (d) with top width a, front face battered S1:1 and
    ''' back face S2:1 (vertical : horizontal, 0 = vertical), the backfill from the top of the back
    ''' face at 1:S3 (0 = level) and the front ground e above the footing's underside, with the
    ''' dimensions written under it. The stem is as high as the wall is at its highest in the range
    ''' (walldata, less the footing), or as b when the wall has no levels yet.
    ''' </summary>
    Public Sub Wdimension(ByVal FromSt As Single, ByVal ToSt As Single, ByRef a() As String, ByRef b() As String, ByRef c() As String, ByRef d() As String, ByRef e() As String,
                          ByRef s1() As Single, ByRef s2() As Single, ByRef s3() As Single)
        Dim wh As Double = 0, x0 As Double = 0, th As Double
        Dim names() As String = {"", "Fill zone", "Cut zone"}
        Try
            If SpecialValue <> "" And db IsNot Nothing Then wh = RangeHeight(FromSt, ToSt)
            FileClose(3)
            FileOpen(3, AppPath & "\wall.dxf", OpenMode.Output)
            PrintLine(3, "0" & vbCrLf & "SECTION" & vbCrLf & "2" & vbCrLf & "ENTITIES")
            For i As Integer = 1 To 2
                Dim va As Double = Val(a(i) & ""), vb As Double = Val(b(i) & ""), vc As Double = Val(c(i) & ""), vd As Double = Val(d(i) & ""), ve As Double = Val(e(i) & "")
                If vb <= 0 And va <= 0 Then Continue For
                Dim h As Double = If(wh - vc > 0, wh - vc, vb)
                Dim f1 As Double = vd + If(s1(i) > 0, h / s1(i), 0)
                Dim b1 As Double = f1 + va, b0 As Double = b1 + If(s2(i) > 0, h / s2(i), 0)
                th = Math.Max(0.1, Math.Max(vb, h) / 25)
                RoadLayout.Qstart("wall", 1)
                RoadLayout.vertex("wall", x0, 0) : RoadLayout.vertex("wall", x0 + vb, 0) : RoadLayout.vertex("wall", x0 + vb, vc) : RoadLayout.vertex("wall", x0, vc)
                RoadLayout.qend("wall")
                RoadLayout.Qstart("wall", 1)
                RoadLayout.vertex("wall", x0 + vd, vc) : RoadLayout.vertex("wall", x0 + f1, vc + h) : RoadLayout.vertex("wall", x0 + b1, vc + h) : RoadLayout.vertex("wall", x0 + b0, vc)
                RoadLayout.qend("wall")
                Dim xe As Double = Math.Max(vb, b0) + h / 2
                RoadLayout.kav1("design", x0 + b1, vc + h, x0 + xe, vc + h + If(s3(i) > 0, (xe - b1) / s3(i), 0))
                If ve > 0 Then RoadLayout.kav1("exist", x0 - h / 2, ve, x0 + vd, ve)
                Dim ty As Double = -2 * th
                RoadLayout.Text("text", x0, ty, th, 0) : PrintLine(3, names(i))
                Dim lbl() As String = {"a", "b", "c", "d", "e", "S1", "S2", "S3"}
                Dim vals() As Object = {a(i), b(i), c(i), d(i), e(i), s1(i), s2(i), s3(i)}
                For k As Integer = 0 To 7
                    ty -= 1.5 * th
                    RoadLayout.Text("text", x0, ty, th, 0) : PrintLine(3, lbl(k) & " = " & Trim(vals(k) & ""))
                Next
                x0 += xe + 4 * th
            Next
            RoadLayout.Text("text", 0, -16 * Math.Max(th, 0.1), Math.Max(th, 0.1), 0) : PrintLine(3, "St. " & makestring(FromSt, False) & " - " & makestring(ToSt, False))
            PrintLine(3, "0" & vbCrLf & "ENDSEC" & vbCrLf & "0" & vbCrLf & "EOF")
        Catch
        Finally
            FileClose(3)
        End Try
    End Sub

    ''' <summary>A profile (stations st, levels el, 1..n) in the wall drawing, from s1 to s2.</summary>
    Private Sub ProfileLine(ByVal ly As String, ByRef st As Object, ByRef el As Object, ByVal n As Integer, ByVal s1 As Double, ByVal s2 As Double, ByVal ex As Double)
        Dim k As Integer = 0
        For i As Integer = 1 To n
            If st(i) >= s1 And st(i) <= s2 Then
                If k = 0 Then RoadLayout.Qstart(ly)
                k += 1
                RoadLayout.vertex(ly, st(i), (el(i) - Wbas2) * ex)
            End If
        Next
        If k > 0 Then RoadLayout.qend(ly)
    End Sub

    ''' <summary>
    ''' Writes the wall profile to wall.dxf: the three level profiles (layers exist, basin and elev),
    ''' the wall (walltop, wallbase: each run of rows with stations is one wall outline, the base
    ''' stepping down by the drop at its station) and, at every wall station, its station and levels
    ''' under the datum, each named prefix + number from FirstNum when a prefix or number is given.
    ''' Stations are drawn 1:1, levels as (level - Wbas2) * lenScale / hScale; a datum of 0 becomes
    ''' the whole metre 2 m under the lowest level. Only FromSt to ToSt is drawn (the whole wall when
    ''' ToSt is not past FromSt).
    ''' </summary>
    Private Sub WallProfile(ByVal X() As Double, ByVal Y() As Double, ByVal clo() As Single, ByVal r() As Single, ByVal clo2() As Single, ByVal nIP As Short,
                            ByVal FromSt As Double, ByVal ToSt As Double, ByRef Wtab As Object, ByVal nW As Integer,
                            ByRef p1s As Object, ByRef p1e As Object, ByVal n1 As Integer, ByRef p2s As Object, ByRef p2e As Object, ByVal n2 As Integer,
                            ByRef p3s As Object, ByRef p3e As Object, ByVal n3 As Integer, ByVal lenScale As Single, ByVal hScale As Single,
                            ByVal FirstNum As Integer, ByVal Prefix As String, ByVal Named As Boolean, Optional ByVal FileName As String = "")
        Try
            Dim ws As New List(Of Double()), lo As Double = Double.MaxValue
            For i As Integer = 1 To nW
                If Trim(Wtab(1, i) & "") = "" Then
                    ws.Add(Nothing)
                Else
                    ws.Add(New Double() {Val(Wtab(1, i)), Val(Wtab(2, i) & ""), Val(Wtab(3, i) & ""), Val(Wtab(4, i) & "")})
                End If
            Next
            If ToSt <= FromSt Then
                Dim ox, oy, tot As Object
                tot = 0
                If nIP >= 2 AndAlso X IsNot Nothing Then RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, 0, 0, ox, oy, tot)
                FromSt = 0 : ToSt = tot
                For Each w As Double() In ws
                    If w IsNot Nothing Then ToSt = Math.Max(ToSt, w(0))
                Next
            End If
            For Each w As Double() In ws
                If w IsNot Nothing AndAlso w(0) >= FromSt AndAlso w(0) <= ToSt Then lo = Math.Min(lo, Math.Min(w(1), w(2) - w(3)))
            Next
            For Each pr As Object() In New Object() {New Object() {p1s, p1e, n1}, New Object() {p2s, p2e, n2}, New Object() {p3s, p3e, n3}}
                For i As Integer = 1 To pr(2)
                    If pr(0)(i) >= FromSt And pr(0)(i) <= ToSt Then lo = Math.Min(lo, pr(1)(i))
                Next
            Next
            If lo = Double.MaxValue Then lo = 2
            If Wbas2 = 0 Then Wbas2 = Math.Floor(lo) - 2
            Dim ex As Double = If(lenScale > 0 And hScale > 0, lenScale / hScale, 1)
            Dim th As Double = Math.Max(0.2, (ToSt - FromSt) / 100)
            FileClose(3)
            FileOpen(3, If(FileName = "", AppPath & "\wall.dxf", FileName), OpenMode.Output)
            PrintLine(3, "0" & vbCrLf & "SECTION" & vbCrLf & "2" & vbCrLf & "ENTITIES")
            ProfileLine("exist", p1s, p1e, n1, FromSt, ToSt, ex)
            ProfileLine("basin", p2s, p2e, n2, FromSt, ToSt, ex)
            ProfileLine("elev", p3s, p3e, n3, FromSt, ToSt, ex)
            ws.Add(Nothing)
            Dim run As New List(Of Double())
            Dim num As Integer = FirstNum
            For Each w As Double() In ws
                If w IsNot Nothing AndAlso w(0) >= FromSt AndAlso w(0) <= ToSt Then
                    run.Add(w)
                    Dim xs As Double = w(0)
                    RoadLayout.kav1("text", xs, 0, xs, -3 * th)
                    RoadLayout.Text("text", xs - th / 2, -th, th, 90) : PrintLine(3, makestring(xs, False))
                    RoadLayout.Text("text", xs + th / 2, -th, th * 0.8, 90) : PrintLine(3, "T" & makestring(w(1), False) & " B" & makestring(w(2), False))
                    If Named Then RoadLayout.Text("text", xs, (w(1) - Wbas2) * ex + th, th, 0) : PrintLine(3, Prefix & num)
                    num += 1
                ElseIf run.Count > 0 Then
                    If run.Count > 1 Then
                        RoadLayout.Qstart("walltop")
                        For Each q As Double() In run
                            RoadLayout.vertex("walltop", q(0), (q(1) - Wbas2) * ex)
                        Next
                        RoadLayout.qend("walltop")
                        RoadLayout.Qstart("wallbase")
                        For Each q As Double() In run
                            RoadLayout.vertex("wallbase", q(0), (q(2) - Wbas2) * ex)
                            If q(3) <> 0 Then RoadLayout.vertex("wallbase", q(0), (q(2) - q(3) - Wbas2) * ex)
                        Next
                        RoadLayout.qend("wallbase")
                        For Each q As Double() In New Double()() {run(0), run(run.Count - 1)}
                            RoadLayout.kav1("walltop", q(0), (q(2) - Wbas2) * ex, q(0), (q(1) - Wbas2) * ex)
                        Next
                    End If
                    run.Clear()
                End If
            Next
            RoadLayout.kav1("text", FromSt, 0, ToSt, 0)
            RoadLayout.Text("text", FromSt, th, th, 0) : PrintLine(3, "DATUM " & makestring(Wbas2, False))
            PrintLine(3, "0" & vbCrLf & "ENDSEC" & vbCrLf & "0" & vbCrLf & "EOF")
        Catch
        Finally
            FileClose(3)
        End Try
    End Sub

    ''' <summary>
    ''' The wall profile of format 1 (existing ground, designed ground and road level, the wall's
    ''' top and base) to wall.dxf; see WallProfile.
    ''' </summary>
    Public Sub LongWall(ByVal WallName As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByVal nIP As Short, ByRef clo2() As Single,
                        ByVal FromSt As Single, ByVal ToSt As Single, ByRef Wtab As Object, ByVal nW As Short,
                        ByRef desSt As Object, ByRef desEl As Object, ByVal nDes As Short, ByRef exSt As Object, ByRef exEl As Object, ByVal nEx As Short,
                        ByRef levSt As Object, ByRef levEl As Object, ByVal nLev As Short, ByVal lenScale As Single, ByVal hScale As Single,
                        ByVal DxfType As Short, ByVal flag As Short, Optional ByRef dummy As Object = Nothing)
        WallProfile(X, Y, clo, r, clo2, nIP, FromSt, ToSt, Wtab, nW, exSt, exEl, nEx, desSt, desEl, nDes, levSt, levEl, nLev, lenScale, hScale, 0, "", False)
    End Sub

    ''' <summary>
    ''' The wall profile of format 2 (front and back ground, existing ground, the wall's top and base,
    ''' the wall stations named Prefix + number from FirstNum) to wall.dxf; see WallProfile.
    ''' </summary>
    Public Sub LongWallA(ByVal WallName As String, ByRef X() As Double, ByRef Y() As Double, ByRef r() As Single, ByVal nIP As Short, ByVal FromSt As Single, ByVal ToSt As Single,
                         ByRef exSt As Object, ByRef exEl As Object, ByVal nEx As Short, ByRef frSt As Object, ByRef frEl As Object, ByVal nFr As Short,
                         ByRef bkSt As Object, ByRef bkEl As Object, ByVal nBk As Short, ByRef Wtab As Object, ByVal nW As Short, ByVal lenScale As Single, ByVal hScale As Single,
                         ByVal DxfType As Short, ByVal a1 As Short, ByVal a2 As Short, ByVal FirstNum As Short, ByVal Prefix As String)
        Dim none(nIP) As Single
        WallProfile(X, Y, none, r, none, nIP, FromSt, ToSt, Wtab, nW, frSt, frEl, nFr, bkSt, bkEl, nBk, exSt, exEl, nEx, lenScale, hScale, Math.Max(FirstNum, 0), Prefix, True)
    End Sub

    ''' <summary>
    ''' The current wall's profile, as the walls vertical alignment screen shows it (its grids, its
    ''' From and To and the format of the options), to FileName at the scales 1:lenScale, 1:hScale.
    ''' </summary>
    Public Sub WallDxf(ByVal FileName As String, ByVal lenScale As Single, ByVal hScale As Single)
        Dim p As GeneralParameters.Parameters
        Dim ip() As String, X(), Y() As Double, clo(), r(), clo2() As Single, n As Short
        Dim wt(,) As String, nw, nb, ne, nl As Short, bs(), be(), es(), ee(), ls(), le() As Single
        GlobalParams.generalParam.readparameters(p)
        GEtWallData(ip, X, Y, clo, r, clo2, n, SpecialValue)
        Longtdu.GetLocData(wt, nw, bs, be, nb, es, ee, ne, ls, le, nl)
        Dim f As Single = Val(RoadsVAList.rtxtFrom.Text), t As Single = Val(RoadsVAList.rtxtTo.Text)
        If p.FormatWall = 0 Then
            WallProfile(X, Y, clo, r, clo2, n, f, t, wt, nw, es, ee, ne, bs, be, nb, ls, le, nl, lenScale, hScale, 0, "", False, FileName)
        Else
            WallProfile(X, Y, clo, r, clo2, n, f, t, wt, nw, es, ee, ne, bs, be, nb, ls, le, nl, lenScale, hScale, Math.Max(GetWallFirstTurnNum(SpecialValue), 0), GetWallPrefix(SpecialValue), True, FileName)
        End If
    End Sub

    ''' <summary>The designed ground (surface .dor/.dri) every 5 m along the wall's alignment.</summary>
    Public Sub DesignedGL(ByVal Side As Short, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short,
                          ByVal gFile As String, ByRef st() As Single, ByRef el() As Single, ByRef n As Short)
        GetLongData(X, Y, clo, r, clo2, nIP, 0, st, el, n, gFile, project & ".dor", project & ".dri", 5)
    End Sub

    ''' <summary>Level at offset o of a section's points (offsets off, levels el, level 0 = no point); False off the section.</summary>
    Private Function WallSectLevel(ByRef off() As Single, ByRef el() As Single, ByVal o As Double, ByRef z As Double) As Boolean
        Dim pts As New SortedList(Of Double, Double)
        If off Is Nothing Then Return False
        For j As Integer = 0 To UBound(off)
            If el(j) <> 0 And Not pts.ContainsKey(off(j)) Then pts.Add(off(j), el(j))
        Next
        For j As Integer = 0 To pts.Count - 2
            If o >= pts.Keys(j) And o <= pts.Keys(j + 1) Then
                z = RoadLayout.inter(pts.Keys(j), pts.Values(j), pts.Keys(j + 1), pts.Values(j + 1), o)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The road's level at the wall (format 1 "Road level"): at each design section of the road
    ''' (ROADS.metuch5, as GetSect4 loads it) where the section line meets the wall, the wall's
    ''' station and the section's level at the wall's offset. flag is 1 when there is none.
    ''' </summary>
    Public Sub RoadLevel(ByVal Side As Short, ByRef st() As Single, ByRef el() As Single, ByRef flag As Short)
        Dim ip() As String, wx(), wy() As Double, wc(), wr(), wc2() As Single, nw As Short
        Dim rp() As String, rx(), ry() As Double, rc(), rr(), rc2() As Single, nr As Short
        Dim res As New SortedList(Of Double, Double)
        flag = 1
        ReDim st(0), el(0)
        Try
            If metuch5 Is Nothing Then Exit Sub
            If Not GEtRoadData(ip, wx, wy, wc, wr, wc2, nw, SpecialValue, False, SpecialValue) Then Exit Sub
            If Not GEtRoadData(rp, rx, ry, rc, rr, rc2, nr, Globalvalue, False, Globalvalue) Then Exit Sub
            Dim tot As Object = 0, px, py As Object
            RoadCenterLine.OnCenterLine(wx, wy, wc, wr, wc2, nw, 0, 0, px, py, tot)
            ' The wall is followed every metre; a wall point that lies on a section's station gives that section's level.
            Dim prevS As Double = Double.NaN, prevO As Double
            For s As Double = 0 To tot + 0.0001 Step 1
                Dim rs, ro, ins As Object
                RoadCenterLine.OnCenterLine(wx, wy, wc, wr, wc2, nw, Math.Min(s, CDbl(tot)), 0, px, py, tot)
                RoadCenterLine.Oncenterline2A(rx, ry, rc, rr, rc2, nr, px, py, rs, ro, ins)
                If Not Double.IsNaN(prevS) Then
                    For ni As Integer = 1 To UBound(metuch5)
                        Dim ss As Double = metuch5(ni).st
                        If (ss - prevS) * (ss - rs) <= 0 And prevS <> rs Then
                            Dim t As Double = (ss - prevS) / (rs - prevS), z As Double
                            If WallSectLevel(metuch5(ni).offset, metuch5(ni).Elev, prevO + t * (ro - prevO), z) Then res(Math.Round(s - 1 + t, 2)) = z
                        End If
                    Next
                End If
                prevS = rs : prevO = ro
            Next
        Catch
        End Try
        If res.Count = 0 Then Exit Sub
        ReDim st(res.Count), el(res.Count)
        For k As Integer = 0 To res.Count - 1
            st(k + 1) = res.Keys(k) : el(k + 1) = res.Values(k)
        Next
        flag = 0
    End Sub

    ''' <summary>
    ''' The road's level at the wall from its vertical alignment (format 1 "Road level" by profile):
    ''' every 5 m along the wall, the design level (LONGDES) at the station the point has on the
    ''' road. flag is 1 when there is none.
    ''' </summary>
    Public Sub RoadLevel2(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short,
                          ByRef st() As Single, ByRef el() As Single, ByRef flag As Short)
        Dim rp() As String, rx(), ry() As Double, rc(), rr(), rc2() As Single, nr As Short
        Dim ls(), lh(), lt() As Single, nl As Short
        Dim k As Integer = 0
        flag = 1
        ReDim st(0), el(0)
        Try
            If Not GEtRoadData(rp, rx, ry, rc, rr, rc2, nr, Globalvalue, False, Globalvalue) Then Exit Sub
            GetDesCl2(ls, lh, lt, nl, Globalvalue)
            If nl < 2 Then Exit Sub
            Dim tot As Object = 0, px, py, rs, ro, ins, z As Object
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, 0, 0, px, py, tot)
            Dim s As Double = 0
            Do
                RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, s, 0, px, py, tot)
                RoadCenterLine.Oncenterline2A(rx, ry, rc, rr, rc2, nr, px, py, rs, ro, ins)
                If ins = 1 Then
                    z = 0
                    OnLong2(ls, lh, lt, nl, rs, z)
                    k += 1
                    ReDim Preserve st(k), el(k)
                    st(k) = s : el(k) = z
                End If
                If s >= tot Then Exit Do
                s = Math.Min(s + 5, CDbl(tot))
            Loop
        Catch
        End Try
        If k > 0 Then flag = 0
    End Sub

    ''' <summary>The sections of road Road: stations, in order.</summary>
    Private Function SectStations(ByVal Road As String) As List(Of Double)
        Dim l As New List(Of Double)
        Dim nm() As String, s() As Single, n As Short
        SectArray(Road, nm, s, n, True)
        For i As Integer = 1 To n
            If Not l.Contains(s(i)) Then l.Add(s(i))
        Next
        l.Sort()
        Return l
    End Function

    ''' <summary>The rows of a section table whose station is st (stations are kept as text, "12.5" or "12.50").</summary>
    Private Function SectRows(ByVal table As String, ByVal st As Double) As List(Of Object())
        Dim l As New List(Of Object())
        Dim rs As DAO.Recordset = db.OpenRecordset("select * from " & table & " order by indexput")
        Do While Not rs.EOF
            If Math.Abs(Val(rs.Fields(0).Value & "") - st) < 0.005 Then
                Dim v(rs.Fields.Count - 1) As Object
                For f As Integer = 0 To rs.Fields.Count - 1
                    v(f) = rs.Fields(f).Value
                Next
                l.Add(v)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Return l
    End Function

    ''' <summary>Replaces the rows of station st in a section table.</summary>
    Private Sub PutSectRows(ByVal table As String, ByVal st As Double, ByVal rows As List(Of Object()))
        For Each v As Object() In SectRows(table, st)
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; delete * from " & table & " where st=[pSt]")
            qd.Parameters("pSt").Value = v(0) & ""
            qd.Execute()
        Next
        Dim rs As DAO.Recordset = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenDynaset)
        For Each v As Object() In rows
            rs.AddNew()
            For f As Integer = 0 To Math.Min(v.Length, rs.Fields.Count) - 1
                rs.Fields(f).Value = v(f)
            Next
            rs.Fields(0).Value = ConvertPoint(CSng(st))
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The existing ground of a section added at station st of road Road (&lt;road&gt;exist1): the
    ''' surface (.cor/.tri) every metre across the road's section width (Left5 to Right5).
    ''' </summary>
    Public Sub GetTopoInAddedSec(ByVal st As Single, ByVal Road As String)
        Try
            Dim rp() As String, rx(), ry() As Double, rc(), rr(), rc2() As Single, nr As Short
            Dim px(), py() As Double, pz() As Single, t1(), t2(), t3() As Integer, np, nt As Object
            If Not GEtRoadData(rp, rx, ry, rc, rr, rc2, nr, Road, False, Road) Then Exit Sub
            GlobalFunctions.ReadFromFiles(px, py, pz, t1, t2, t3, project & ".cor", project & ".tri", np, nt)
            If nt = 0 Then Exit Sub
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text; select Left5, Right5 from roadslist where road=[pRoad]")
            qd.Parameters("pRoad").Value = Road
            Dim rl As DAO.Recordset = qd.OpenRecordset()
            Dim lf As Double = -20, rt As Double = 20
            If Not rl.EOF Then lf = Val(rl.Fields(0).Value & "") : rt = Val(rl.Fields(1).Value & "")
            Dim rows As New List(Of Object()), k As Integer = 0
            Dim o As Double = Math.Min(lf, rt)
            Do
                Dim x, y, tot As Object
                RoadCenterLine.OnCenterLine(rx, ry, rc, rr, rc2, nr, st, -o, x, y, tot)
                Dim h As Single = Level3(x, y, px, py, pz, t1, t2, t3)
                If h <> -5000 Then
                    k += 1
                    rows.Add(New Object() {"", makestring(o, False), makestring(h, True), k})
                End If
                If o >= Math.Max(lf, rt) Then Exit Do
                o = Math.Min(o + 1, Math.Max(lf, rt))
            Loop
            If rows.Count > 0 Then PutSectRows(Trim(Road) & "exist1", st, rows)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The design and structure of a section added at station st of road Road (&lt;road&gt;basin1,
    ''' &lt;road&gt;structure1): point by point between the sections before and after it when they
    ''' have as many points, else the nearer one's points.
    ''' </summary>
    Public Sub InterpolateSection(ByVal st As Single, ByVal Road As String)
        Try
            Dim sts As List(Of Double) = SectStations(Road)
            Dim s0 As Double = Double.NaN, s1 As Double = Double.NaN
            For Each s As Double In sts
                If s < st - 0.001 Then s0 = s
                If s > st + 0.001 And Double.IsNaN(s1) Then s1 = s
            Next
            For Each t As String In New String() {"basin1", "structure1"}
                Dim tb As String = Trim(Road) & t
                Dim a As List(Of Object()) = If(Double.IsNaN(s0), Nothing, SectRows(tb, s0))
                Dim b As List(Of Object()) = If(Double.IsNaN(s1), Nothing, SectRows(tb, s1))
                If a IsNot Nothing AndAlso a.Count = 0 Then a = Nothing
                If b IsNot Nothing AndAlso b.Count = 0 Then b = Nothing
                If a Is Nothing And b Is Nothing Then Continue For
                Dim rows As New List(Of Object())
                If a IsNot Nothing And b IsNot Nothing AndAlso a.Count = b.Count Then
                    Dim f As Double = (st - s0) / (s1 - s0)
                    For i As Integer = 0 To a.Count - 1
                        Dim v() As Object = a(i).Clone()
                        For c As Integer = 1 To 2
                            v(c) = makestring(Val(a(i)(c) & "") + f * (Val(b(i)(c) & "") - Val(a(i)(c) & "")), c = 2)
                        Next
                        rows.Add(v)
                    Next
                Else
                    rows = If(b Is Nothing OrElse (a IsNot Nothing AndAlso st - s0 <= s1 - st), a, b)
                End If
                PutSectRows(tb, st, rows)
            Next
        Catch
        End Try
    End Sub

End Module

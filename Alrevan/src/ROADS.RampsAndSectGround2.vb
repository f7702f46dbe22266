Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>Line_Sect's place: the section slot the next line passed to it stands for.</summary>
    Public Structure VsectN
        Dim n As Short
        Sub Initialize()
            n = 0
        End Sub
    End Structure

    ''' <summary>The project's roads (roadslist.road) in strsect(1 to NumOfRoads).</summary>
    Public Sub Ramps(ByRef strsect() As String, ByRef NumOfRoads As Short)
        NumOfRoads = 0
        ReDim strsect(0)
        On Error GoTo er
        Dim rs As DAO.Recordset = db.OpenRecordset("select road from roadslist")
        Do While Not rs.EOF
            NumOfRoads += 1S
            ReDim Preserve strsect(NumOfRoads)
            strsect(NumOfRoads) = rs.Fields("road").Value & ""
            rs.MoveNext()
        Loop
        rs.Close()
er:
    End Sub

    ''' <summary>
    ''' Where the cut (xs, ys)-(xe, ye) crosses the road lines: adds each crossing after slot cnt,
    ''' zy its distance from the cut's start (0 to roadL) and bz the line's elevation there, the added
    ''' ones ordered by zy. True when any crossing was found.
    ''' </summary>
    Public Function RampSect3(ByRef Lines() As RoadEXTRAC.Rline, ByVal n As Short, ByVal xs As Double, ByVal ys As Double, ByVal xe As Double, ByVal ye As Double, ByVal roadL As Single, ByRef zy() As Single, ByRef bz() As Single, ByRef cnt As Short, Optional ByVal unused As Short = 0) As Boolean
        Dim k, j, first As Short, t, u As Double, d As Single, z As Single
        first = cnt + 1S
        For k = 1 To n
            With Lines(k)
                For j = 1 To .num - 1S
                    If SegCross(xs, ys, xe, ye, .points(j).X, .points(j).Y, .points(j + 1).X, .points(j + 1).Y, t, u) AndAlso t >= 0 And t <= 1 And u >= 0 And u <= 1 Then
                        cnt += 1S
                        ReDim Preserve zy(cnt) : ReDim Preserve bz(cnt)
                        zy(cnt) = t * roadL
                        bz(cnt) = .points(j).Z + u * (.points(j + 1).Z - .points(j).Z)
                    End If
                Next
            End With
        Next
        For k = first + 1S To cnt
            d = zy(k) : z = bz(k) : j = k - 1S
            Do While j >= first AndAlso zy(j) > d
                zy(j + 1) = zy(j) : bz(j + 1) = bz(j) : j -= 1S
            Loop
            zy(j + 1) = d : bz(j + 1) = z
        Next
        Return cnt >= first
    End Function

    ''' <summary>
    ''' Where the section line (x1, y1)-(x2, y2) crosses one road line of RampSLines' mode 0: the
    ''' distance from (x1, y1) into vs1(slot) and the line's elevation into vs2(slot). Called for the
    ''' lines in order, slot is xsect's count, which starts over after the last slot of vs1.
    ''' </summary>
    Public Sub Line_Sect(ByRef l As RoadEXTRAC.Rline, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef vs1() As Single, ByRef vs2() As Single, ByRef xsect As VsectN)
        Dim j As Short, t, u As Double, k As Short = xsect.n
        xsect.n = If(k >= UBound(vs1), 0S, k + 1S)
        For j = 1 To l.num - 1S
            If SegCross(x1, y1, x2, y2, l.points(j).X, l.points(j).Y, l.points(j + 1).X, l.points(j + 1).Y, t, u) AndAlso t >= 0 And t <= 1 And u >= 0 And u <= 1 Then
                vs1(k) = t * dist(x1, y1, x2, y2)
                vs2(k) = l.points(j).Z + u * (l.points(j + 1).Z - l.points(j).Z)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Adds the block file BlockPath (its DXF beside it) to the DXF open as file 3, named after the file.</summary>
    Public Sub InsertBlock(ByVal BlockPath As String)
        If Len(BlockPath) < 4 Then Exit Sub
        Dim nm As String = cut_point(BlockPath)
        nm = Mid(nm, InStrRev(nm, "\") + 1)
        If Dir(Left(BlockPath, Len(BlockPath) - 3) & "dxf") <> "" Then InsertBlocksIntoFile(nm, 3, BlockPath)
    End Sub

    ''' <summary>
    ''' Writes CLview.cor in the application folder: -100, then the road's border as x, y, h rows (the
    ''' outermost design line forward, then the other outermost back), then -200.
    ''' </summary>
    Public Sub CreateBasicRoadModel(ByVal RoadTag As String)
        Dim L() As RoadEXTRAC.Rline, n, k, a, b As Short, f As Short = FreeFile(), fail As Boolean
        RoadSect.RampSLines(RoadTag, 1, L, n, fail)
        FileOpen(f, AppPath & "\CLview.cor", OpenMode.Output)
        PrintLine(f, "-100,0,0")
        For a = 1 To If(n > 0, 2, 0)
            Dim l1 As RoadEXTRAC.Rline = L(If(a = 1, 1, n))
            For b = 1 To l1.num
                k = If(a = 1, b, l1.num + 1S - b)
                PrintLine(f, ns1(l1.points(k).X) & "," & ns1(l1.points(k).Y) & "," & ns1(l1.points(k).Z))
            Next
        Next
        PrintLine(f, "-200,0,0")
        FileClose(f)
    End Sub

    ''' <summary>
    ''' Makes slot 9 of the road's existing layers (the slot the sections form lists ramps from) the
    ''' visible "Ramps" layer, in the colour of the layer picked (Which1, the place in the list of
    ''' named existing layers); nothing when the pick was cancelled.
    ''' </summary>
    Public Sub RampsLayers(ByVal Which1 As Short)
        Dim i, n As Short, color As Integer
        If Which1 < 0 Then Exit Sub
        On Error GoTo er
        GetLayersRoad(Globalvalue)
        n = -1
        For i = 0 To 30
            If RoadSect.AllLayers(i).LayerName <> "" Then n += 1S
            If n = Which1 Then color = RoadSect.AllLayers(i).layercolor : Exit For
        Next
        Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & "layers] where typeL=0 and indexput=9", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF Then rs.AddNew() Else rs.Edit()
        rs.Fields("indexput").Value = 9 : rs.Fields("typeL").Value = 0
        rs.Fields("nameL").Value = "Ramps" : rs.Fields("visible").Value = 1 : rs.Fields("color").Value = color
        rs.Update()
        rs.Close()
er:
    End Sub

    ''' <summary>
    ''' The existing ground of the section at StartStation from the points px, py, pz (1 to n): the
    ''' points within Maxdist of the section line and between offsets superleft and superright, in
    ''' offset order, into LongDistz (offsets) and LongDistTops (levels) from slot 0, at most 81 of
    ''' them (evenly picked when more). When the points reach both sides of the centre line, the
    ''' station and its centre level are added to SectionLayer and DistList1 at StationSelect + 1.
    ''' </summary>
    Public Sub SectGround2(ByRef px() As Double, ByRef py() As Double, ByRef pz() As Single, ByVal n As Integer, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clout() As Single, ByVal nIP As Short, ByVal StartStation As Single, ByVal superleft As Single, ByVal superright As Single, ByVal Maxdist As Single, ByRef LongDistz() As Single, ByRef LongDistTops() As Single, ByRef SectionLayer() As Single, ByRef DistList1() As Single, ByRef StationSelect As Short)
        Dim FS() As Double, TS() As Double, rad() As Double, CT() As Short, lT() As Single, cx() As Double, cy() As Double
        Dim ang, ox, oy As Object, i, m As Integer, dx, dy, a, o As Double
        Dim offs As New List(Of Single), lev As New List(Of Single)
        CenterLine2(X, Y, clo, r, clout, FS, TS, rad, CT, nIP, lT, cx, cy, 0)
        OnCenter2(X, Y, clo, r, clout, FS, TS, CT, nIP, cx, cy, lT, StartStation, ang, ox, oy)
        For i = 1 To n
            dx = px(i) - ox : dy = py(i) - oy
            a = dx * Math.Cos(ang) + dy * Math.Sin(ang)
            o = dx * Math.Sin(ang) - dy * Math.Cos(ang)
            If Math.Abs(a) <= Maxdist And o >= superleft And o <= superright Then
                m = offs.Count
                Do While m > 0 AndAlso offs(m - 1) > o
                    m -= 1
                Loop
                offs.Insert(m, CSng(o)) : lev.Insert(m, pz(i))
            End If
        Next
        m = offs.Count
        If m = 0 Then Exit Sub
        For i = 0 To Math.Min(m, 81) - 1
            Dim k As Integer = If(m > 81, CInt(i * (m - 1) / 80), i)
            LongDistz(i) = offs(k) : LongDistTops(i) = lev(k)
        Next
        If offs(0) > 0 Or offs(m - 1) < 0 Then Exit Sub
        i = 1
        Do While offs(i) < 0
            i += 1
        Loop
        StationSelect += 1S
        SectionLayer(StationSelect) = StartStation
        DistList1(StationSelect) = inter(offs(i - 1), lev(i - 1), offs(i), lev(i), 0)
    End Sub
End Module

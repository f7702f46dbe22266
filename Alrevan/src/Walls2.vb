Option Strict Off
Option Explicit On

''' <summary>
''' The walls of the project: the current wall (SpecialValue, its id as in wallslist.name), which
''' screen opened the wall dimensions (SenderOfWall), and the wall tables of the roads database.
''' wallslist holds a row per wall: id (name), display name (wallname), number of wall sections
''' (wallinfo), zero level (WallYMin), the road it belongs to (road), its format (walltype), and the
''' prefix and first number of its turns (prefix, firstturn). A wall's horizontal alignment is kept
''' in centerlines under its id, as a road's is.
''' </summary>
Public Module Walls2

    Public SpecialValue As String = ""
    Public SenderOfWall As Short
    Public SenderOfStatOption As Short

    ''' <summary>The display names of the walls, by id; one empty name when there is none.</summary>
    Public Function GetWallsDisplayNames() As String()
        Dim l As New List(Of String)
        Try
            If FindDbTable("wallslist", "") Then
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from wallslist order by name")
                Do While Not rs.EOF
                    l.Add(rs.Fields("wallname").Value & "")
                    rs.MoveNext()
                Loop
                rs.Close()
            End If
        Catch
        End Try
        If l.Count = 0 Then l.Add("")
        Return l.ToArray()
    End Function

    Private Sub NewTable(ByVal name As String, ByVal ParamArray cols() As String)
        If FindDbTable(name, "") Then Exit Sub
        Dim td As DAO.TableDef = db.CreateTableDef(name)
        For Each c As String In cols
            Dim p() As String = c.Split(":"c)
            If p.Length = 1 Then
                td.Fields.Append(td.CreateField(p(0), DAO.DataTypeEnum.dbText, 50))
            Else
                td.Fields.Append(td.CreateField(p(0), DAO.DataTypeEnum.dbInteger))
            End If
        Next
        db.TableDefs.Append(td)
    End Sub

    ''' <summary>Makes the walls list when the database has none.</summary>
    Public Sub CreateWalls()
        On Error Resume Next
        NewTable("wallslist", "name", "wallname", "wallinfo", "WallYMin:i")
        AddToWalls()
    End Sub

    ''' <summary>Adds to the walls list the columns an older database lacks.</summary>
    Public Sub AddToWalls()
        On Error Resume Next
        If Not FindDbTable("wallslist", "") Then Exit Sub
        Dim td As DAO.TableDef = db.TableDefs("wallslist")
        For Each c As String In New String() {"WallYMin:i", "road", "walltype:i", "prefix", "firstturn:i"}
            Dim p() As String = c.Split(":"c)
            If Not FindDbTable("wallslist", p(0)) Then
                td.Fields.Append(If(p.Length = 1, td.CreateField(p(0), DAO.DataTypeEnum.dbText, 50), td.CreateField(p(0), DAO.DataTypeEnum.dbInteger)))
            End If
        Next
    End Sub

    ''' <summary>Makes the walls' tables that the database lacks.</summary>
    Public Sub CreateWallDB()
        On Error Resume Next
        CreateWalls()
        NewTable("walldata", "road", "st", "walltop", "wallbase", "basedrop", "indexput:i")
        For Each t As String In New String() {"wallDES", "WaLLExist", "wallfrontdes", "wallelev"}
            NewTable(t, "road", "st", "elevation", "indexput:i")
        Next
        CreateWA2()
    End Sub

    ''' <summary>Makes the wall dimensions table (road, eight packed rows of the dimensions grid, wall, station).</summary>
    Public Sub CreateWA2()
        On Error Resume Next
        NewTable("walldimen", "road", "d1", "d2", "d3", "d4", "d5", "d6", "d7", "d8", "WALL", "st")
    End Sub


    Public CurrentWall As Short
    Public nwallA As Short
    Public nwallB As Short
    Public wallDAT() As Walls.RWALL_1
    Public RwallDAT() As Walls.RWALL_1
    Public UpdateCrossSectionFromWall As Boolean
    ''' <summary>The side of the wall that the wall profile screens work on (-1 left, 1 right).</summary>
    Public Side5 As Short = 1

    ''' <summary>One field of a wall's wallslist row, "" when the wall or the column is missing.</summary>
    Private Function WallField(ByVal key As String, ByVal byDisplayName As Boolean, ByVal field As String) As String
        Try
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pW Text; select * from wallslist where " & If(byDisplayName, "wallname", "name") & "=[pW]")
            qd.Parameters("pW").Value = key
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            If rs.EOF Then Return ""
            Return rs.Fields(field).Value & ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The wall shown as WallName: the road it stands on, its id, its format as text, its place in
    ''' the walls list and (value) its number of wall sections.
    ''' </summary>
    Public Sub GetWallGlobal(ByVal WallName As String, ByRef Road As Object, ByRef WallId As Object, ByRef WallType As Object, ByRef index As Object, ByRef value As Object)
        WallId = WallField(WallName, True, "name")
        Road = WallField(WallName, True, "road")
        WallType = WallField(WallName, True, "walltype")
        value = Val(WallField(WallName, True, "wallinfo"))
        index = Array.IndexOf(GetWallsDisplayNames(), WallName)
    End Sub

    ''' <summary>The road a wall stands on.</summary>
    Public Function GetRoadIDByWallID(ByVal WallId As String) As String
        Return WallField(WallId, False, "road")
    End Function

    ''' <summary>The prefix of the turn names of a wall (format 2).</summary>
    Public Function GetWallPrefix(ByVal WallId As String) As String
        Return Trim(WallField(WallId, False, "prefix"))
    End Function

    ''' <summary>The number of the first turn of a wall (format 2); -1 when none is set.</summary>
    Public Function GetWallFirstTurnNum(ByVal WallId As String) As Short
        Dim v As String = WallField(WallId, False, "firstturn")
        Return If(IsNumeric(v), CShort(v), -1)
    End Function

    ''' <summary>The number of wall sections of a wall.</summary>
    Public Sub GetWan(ByRef n As Short, ByVal WallId As String)
        n = Val(WallField(WallId, False, "wallinfo"))
    End Sub

    ''' <summary>The walls standing on a road (side -1 for a wall of negative format: on the left).</summary>
    Public Sub GetRoadWall(ByVal Road As String, ByRef RoadWalls As Walls.WallsOfRoad)
        RoadWalls.Num = 0
        ReDim RoadWalls.WallId(0) : ReDim RoadWalls.Side(0)
        Try
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; select * from wallslist where road=[pR] order by name")
            qd.Parameters("pR").Value = Road
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            Do While Not rs.EOF
                RoadWalls.Num += 1
                ReDim Preserve RoadWalls.WallId(RoadWalls.Num) : ReDim Preserve RoadWalls.Side(RoadWalls.Num)
                RoadWalls.WallId(RoadWalls.Num) = rs.Fields("name").Value & ""
                RoadWalls.Side(RoadWalls.Num) = If(Val(rs.Fields("walltype").Value & "") < 0, -1, 1)
                rs.MoveNext()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>Makes the per section wall values table of a road or wall (&lt;id&gt;WallTab: st and the values of side positions -18..18).</summary>
    Public Sub CreateWaAttach(ByVal id As String)
        On Error Resume Next
        If FindDbTable(id & "WallTab", "") Then Exit Sub
        Dim c As New List(Of String) From {"st", "indexput:i"}
        For i As Integer = 0 To 36
            c.Add("w" & i)
        Next
        NewTable(id & "WallTab", c.ToArray())
    End Sub

    ''' <summary>Reads the per section wall values of road/wall id into d(1..n); n comes in as the road's section count (the callers pass SectArray's) and keeps at least that.</summary>
    Public Sub GetWaAttach(ByRef d() As Walls.RWALL_1, ByRef n As Object, ByVal id As String)
        Dim given As Integer = Val(n & "")
        n = 0
        ReDim d(0)
        Try
            If Not FindDbTable(id & "WallTab", "") Then Exit Sub
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & id & "WallTab] order by indexput")
            Do While Not rs.EOF
                n += 1
                ReDim Preserve d(n)
                d(n).Station = MyCsng(rs.Fields("st").Value & "")
                For i As Integer = -18 To 18
                    d(n).wa(i) = rs.Fields("w" & (i + 18)).Value & ""
                Next
                rs.MoveNext()
            Loop
            rs.Close()
        Catch
        Finally
            If given > n Then n = given : ReDim Preserve d(n)
        End Try
    End Sub

    ''' <summary>The wall values of wall id: rows 1..b of its table (a is the first, 1).</summary>
    Public Sub GetWa(ByRef d() As Walls.RWALL_1, ByRef a As Short, ByRef b As Short, ByVal id As String)
        Dim n As Object
        GetWaAttach(d, n, id)
        a = 1
        b = n
    End Sub

    ''' <summary>Writes rows a..b of the wall values of the current wall (SpecialValue).</summary>
    Public Sub SaveWa(ByRef d() As Walls.RWALL_1, ByVal a As Short, ByVal b As Short)
        Try
            If SpecialValue = "" Or d Is Nothing Then Exit Sub
            CreateWaAttach(SpecialValue)
            db.Execute("delete * from [" & SpecialValue & "WallTab]")
            Dim rs As DAO.Recordset = db.OpenRecordset(SpecialValue & "WallTab", DAO.RecordsetTypeEnum.dbOpenTable)
            For k As Integer = Math.Max(a, 1) To Math.Min(b, UBound(d))
                rs.AddNew()
                rs.Fields("st").Value = makestring(d(k).Station, False)
                rs.Fields("indexput").Value = k
                For i As Integer = -18 To 18
                    rs.Fields("w" & (i + 18)).Value = d(k).wa(i)
                Next
                rs.Update()
            Next
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The horizontal alignment of wall id (its IPs in centerlines, as a road's), as GEtRoadData
    ''' gives a road's: names, X, Y, clothoid in, radius, clothoid out and the number of IPs.
    ''' </summary>
    Public Function GEtWallData(ByRef ip As Object, ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByRef n As Object, ByVal id As String) As Boolean
        Dim a() As String, bx(), by() As Double, c1(), rr(), c2() As Single, k As Short
        Try
            GEtWallData = GEtRoadData(a, bx, by, c1, rr, c2, k, id, False, "")
            ip = a : X = bx : Y = by : clo = c1 : r = rr : clo2 = c2 : n = k
        Catch
            n = 0
        End Try
    End Function

    ''' <summary>The height (top - base) of wall id at station s along it, from walldata; 0 where none.</summary>
    Public Function WallHeightAt(ByVal id As String, ByVal s As Double) As Double
        Dim st(0), tp(0), bs(0) As Single, n As Integer
        Try
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; select * from walldata where road=[pR] order by indexput")
            qd.Parameters("pR").Value = id
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("st").Value) Then
                    n += 1
                    ReDim Preserve st(n) : ReDim Preserve tp(n) : ReDim Preserve bs(n)
                    st(n) = MyCsng(rs.Fields("st").Value & "") : tp(n) = MyCsng(rs.Fields("walltop").Value & "") : bs(n) = MyCsng(rs.Fields("wallbase").Value & "")
                End If
                rs.MoveNext()
            Loop
            Dim t, b As Object
            RoadLongt.OnLong(st, tp, n, s, t)
            RoadLongt.OnLong(st, bs, n, s, b)
            Return t - b
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Marks in attach (1..n) the road sections (stations Xdist) that the wall WallName spans,
    ''' measured along the road from the wall's first to its last IP, and writes the wall's height
    ''' at those sections as the road's wall value (position 7) on the wall's side.
    ''' </summary>
    Public Sub MergeRoadWalls(ByVal WallName As String, ByVal Road As String, ByRef Xdist As Object, ByRef attach As Object, ByVal n As Short, ByRef value As Object)
        Try
            Dim id, rd, wt, ix, nv As Object
            GetWallGlobal(WallName, rd, id, wt, ix, nv)
            Dim ipw(), ipr() As String, xw(), yw(), xr(), yr() As Double, c1(), r1(), c2(), d1(), e1(), f1() As Single, nw, nr As Short
            If Not GEtRoadData(ipw, xw, yw, c1, r1, c2, nw, id, False, "") Or Not GEtRoadData(ipr, xr, yr, d1, e1, f1, nr, Road, False, "") Then Exit Sub
            Dim s1, s2, o, ins As Object
            RoadCenterLine.Oncenterline2A(xr, yr, d1, e1, f1, nr, xw(1), yw(1), s1, o, ins)
            RoadCenterLine.Oncenterline2A(xr, yr, d1, e1, f1, nr, xw(nw), yw(nw), s2, o, ins)
            Dim side As Integer = If(o < 0, -7, 7)
            Dim lo As Double = Math.Min(s1, s2), hi As Double = Math.Max(s1, s2)
            Dim d() As Walls.RWALL_1, m As Object
            GetWaAttach(d, m, Road)
            ReDim Preserve d(n)
            For i As Integer = 1 To n
                d(i).Station = Xdist(i)
                If Xdist(i) >= lo And Xdist(i) <= hi Then
                    attach(i) = 1
                    d(i).wa(side) = makestring(WallHeightAt(id, Xdist(i) - lo), False)
                End If
            Next
            Dim keep As String = SpecialValue
            SpecialValue = Road
            SaveWa(d, 1, n)
            SpecialValue = keep
        Catch
        End Try
    End Sub

    ''' <summary>Writes the walls of road Road into its cross sections as land development heights.</summary>
    Public Sub UpdateWallCross(ByRef WallNames As Object, ByVal Road As String)
        Try
            If Road = "" Then Exit Sub
            Dim nm() As String, st() As Single, n As Short
            SectArray(Road, nm, st, n, False)
            If n = 0 Then Exit Sub
            Dim att(n) As Short
            For Each w As Object In WallNames
                If w & "" <> "" AndAlso WallField(w, True, "road") = Road Then MergeRoadWalls(w, Road, st, att, n, 0)
            Next
            Dim d() As Walls.RWALL_1, m As Object
            GetWaAttach(d, m, Road)
            For i As Integer = 1 To m
                Dim dv As RoadLayout.Develop
                dv.RdelopH1 = d(i).wa(7) : dv.LdelopH1 = d(i).wa(-7)
                If dv.RdelopH1 <> "" Or dv.LdelopH1 <> "" Then PutLand(Road, d(i).Station, dv)
            Next
        Catch
        End Try
    End Sub
End Module

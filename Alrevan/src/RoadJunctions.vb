Option Strict Off
Option Explicit On

''' <summary>
''' The junctions of each road (table RoadJunctions of the roads database): where another road
''' meets it, the stretch of stations the junction takes, and which roads join on its left and
''' right (direction 1 when the side road starts at the junction, -1 when it ends there).
''' RJunctions is indexed by the road's number (r3 is RJunctions(3)).
''' </summary>
Public Module RoadJunctions

    Public Structure Junction
        Dim X As Double
        Dim Y As Double
        Dim Fromst As Single
        Dim Tost As Single
        Dim LeftRoad As String
        Dim Ldirection As Short
        Dim RightRoad As String
        Dim Rdirection As Short
        Dim Main As Boolean
    End Structure

    Public Structure RoadJunc
        Dim JuncNum As Short
        Dim Jdata() As Junction
    End Structure

    Public RJunctions(300) As RoadJunc

    Private Sub MakeTable()
        ROADS.RodOpen()
        If Not FindAnyDbTable(ROADS.db, "RoadJunctions", "road") Then
            ROADS.db.Execute("CREATE TABLE RoadJunctions (road TEXT(20) COLLATE NOCASE, INDEXPUT SMALLINT, X DOUBLE, Y DOUBLE, Fromst TEXT(20) COLLATE NOCASE, Tost TEXT(20) COLLATE NOCASE, LeftRoad TEXT(20) COLLATE NOCASE, Ldirection SMALLINT, RightRoad TEXT(20) COLLATE NOCASE, Rdirection SMALLINT, Main BIT)")
        End If
    End Sub

    ''' <summary>Reads the junctions of Road into J (Jdata from 1 to JuncNum).</summary>
    Public Sub GetCCJunctions(ByRef J As RoadJunc, ByVal Road As String)
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        On Error GoTo L0
        J.JuncNum = 0
        ReDim J.Jdata(0)
        MakeTable()
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select * from RoadJunctions where road = [pRoad] order by indexput")
        qd.Parameters("pRoad").Value = Road
        rs = qd.OpenRecordset()
        Do While Not rs.EOF
            J.JuncNum += 1
            ReDim Preserve J.Jdata(J.JuncNum)
            With J.Jdata(J.JuncNum)
                .X = rs.Fields("X").Value : .Y = rs.Fields("Y").Value
                .Fromst = MyCsng(ConvertPoint(rs.Fields("Fromst").Value)) : .Tost = MyCsng(ConvertPoint(rs.Fields("Tost").Value))
                .LeftRoad = rs.Fields("LeftRoad").Value & "" : .Ldirection = Val(rs.Fields("Ldirection").Value & "")
                .RightRoad = rs.Fields("RightRoad").Value & "" : .Rdirection = Val(rs.Fields("Rdirection").Value & "")
                .Main = CBool(Val(rs.Fields("Main").Value & ""))
            End With
            rs.MoveNext()
        Loop
        rs.Close()
        Exit Sub
L0:
        Err.Clear()
    End Sub

    ''' <summary>Replaces the junctions of Road in the database by J.</summary>
    Public Sub SetCCJunctions(ByRef J As RoadJunc, ByVal Road As String)
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        MakeTable()
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); delete * from RoadJunctions where road = [pRoad]")
        qd.Parameters("pRoad").Value = Road
        qd.Execute()
        rs = ROADS.db.OpenRecordset("RoadJunctions", DAO.RecordsetTypeEnum.dbOpenDynaset)
        For i As Integer = 1 To J.JuncNum
            With J.Jdata(i)
                rs.AddNew()
                rs.Fields("road").Value = Road : rs.Fields("INDEXPUT").Value = i
                rs.Fields("X").Value = .X : rs.Fields("Y").Value = .Y
                rs.Fields("Fromst").Value = makestring(.Fromst, False) : rs.Fields("Tost").Value = makestring(.Tost, False)
                rs.Fields("LeftRoad").Value = .LeftRoad : rs.Fields("Ldirection").Value = .Ldirection
                rs.Fields("RightRoad").Value = .RightRoad : rs.Fields("Rdirection").Value = .Rdirection
                rs.Fields("Main").Value = .Main
                rs.Update()
            End With
        Next
        rs.Close()
    End Sub

    ''' <summary>The stretch (yst to yend) of the junction, within the road's stations 0 to EndChain.</summary>
    Public Sub JuncRange(ByRef Jd As Junction, ByVal EndChain As Single, ByRef yst As Single, ByRef yend As Single)
        yst = Math.Max(0, Math.Min(Jd.Fromst, Jd.Tost))
        yend = Math.Max(Jd.Fromst, Jd.Tost)
        If EndChain > 0 And yend > EndChain Then yend = EndChain
    End Sub

    ''' <summary>
    ''' The junctions other roads make with Road: a road that starts or ends within half of Road's
    ''' width of its centre line joins it there, on the side it lies; its stretch is half of the
    ''' joining road's width either side of the meeting station.
    ''' </summary>
    Public Function FindJunctions(ByVal Road As String) As RoadJunc
        Dim J As RoadJunc, ids() As String = Nothing, n As Short
        Dim ip() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, clo() As Single = Nothing, r() As Single = Nothing, clo2() As Single = Nothing, nIP As Short
        Dim ip2() As String = Nothing, X2() As Double = Nothing, Y2() As Double = Nothing, clo_2() As Single = Nothing, r2() As Single = Nothing, clo22() As Single = Nothing, nIP2 As Short
        ReDim J.Jdata(0)
        ROADS.GetAllRoads(ids, n)
        If Not ROADS.GEtRoadData(ip, X, Y, clo, r, clo2, nIP, Road) Then Return J
        Dim half As Single = RoadWidth(Road) / 2
        For k As Integer = 1 To n
            If ids(k) = Road OrElse Not ROADS.GEtRoadData(ip2, X2, Y2, clo_2, r2, clo22, nIP2, ids(k)) Then Continue For
            For Each e As Integer In New Integer() {1, nIP2}
                Dim st, off, inside As Object
                RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, nIP, X2(e), Y2(e), st, off, inside)
                If inside <> 1 OrElse Math.Abs(off) > half Then Continue For
                J.JuncNum += 1
                ReDim Preserve J.Jdata(J.JuncNum)
                Dim w As Single = RoadWidth(ids(k)) / 2
                With J.Jdata(J.JuncNum)
                    .X = X2(e) : .Y = Y2(e) : .Fromst = CSng(st) - w : .Tost = CSng(st) + w : .LeftRoad = "" : .RightRoad = ""
                    ' The side is that of the joining road's next point.
                    Dim o2, st2, in2 As Object, nx As Integer = IIf(e = 1, 2, nIP2 - 1)
                    RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, nIP, X2(nx), Y2(nx), st2, o2, in2)
                    If o2 < 0 Then
                        .LeftRoad = ids(k) : .Ldirection = IIf(e = 1, 1, -1)
                    Else
                        .RightRoad = ids(k) : .Rdirection = IIf(e = 1, 1, -1)
                    End If
                End With
            Next
        Next
        Return J
    End Function

    ''' <summary>The road's width, Right5 less Left5 from roadslist (40 when not given).</summary>
    Public Function RoadWidth(ByVal Road As String) As Single
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        On Error GoTo L0
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select * from roadslist where road = [pRoad]")
        qd.Parameters("pRoad").Value = Road
        rs = qd.OpenRecordset()
        If Not rs.EOF Then RoadWidth = Math.Abs(MyCsng(ConvertPoint(rs.Fields("Right5").Value & "")) - MyCsng(ConvertPoint(rs.Fields("Left5").Value & "")))
        rs.Close()
L0:
        If RoadWidth = 0 Then RoadWidth = 40
    End Function

End Module

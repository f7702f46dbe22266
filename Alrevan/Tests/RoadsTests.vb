Imports Alrevan

''' <summary>Roads: the roads list and the horizontal alignment, on the project's .rod database.</summary>
Public Class RoadsTests

    ''' <summary>Adds a road through the Roads List pane; gives its id and name.</summary>
    Friend Shared Function NewRoad() As String()
        Session.Execute(ID_ROADS_ROADS_LIST)
        Session.Panel(Of EditCenterA)().Newbutton.PerformClick()
        Return Session.Rows(".rod", "select road, RoadName from roadslist order by indexput").Last()
    End Function

    <Fact>
    Public Sub RoadsListAddsRoadsWithTheirTablesAndDeletesThem()
        Session.Run(Sub()
                        Dim a() As String = NewRoad(), b() As String = NewRoad()
                        Assert.Equal("r" & Val(Mid(a(0), 2)) + 1, b(0))
                        Assert.Equal("Road" & Mid(b(0), 2), b(1))
                        Assert.Equal({-20.0, 20.0}, Session.Rows(".rod", "select Left5, Right5 from roadslist where road = '" & a(0) & "'")(0).Select(Function(v) Val(v)))
                        Assert.Single(Session.Rows(".rod", "select name from sqlite_master where name = '" & a(0) & "names'"))
                        Assert.Equal({"Segment", "Leader", "Conform", "Side"}, Session.Rows(".rod", "select name from pragma_table_info('" & a(0) & "SuperLeaders')").Select(Function(r) r(0)))
                        Dim list As EditCenterA = Session.Panel(Of EditCenterA)()
                        list.RoadsGrid.Row = Enumerable.Range(1, list.RoadsGrid.Rows - 1).First(Function(r) list.RoadsGrid.get_TextMatrix(r, 1) = a(0))
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        list.Deletebutton.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select road from roadslist where road = '" & a(0) & "'"))
                        Assert.Empty(Session.Rows(".rod", "select name from sqlite_master where name like '" & a(0) & "n%'"))
                        Assert.Single(Session.Rows(".rod", "select road from roadslist where road = '" & b(0) & "'"))
                    End Sub)
    End Sub

    ''' <summary>A new road with the IPs (0,0), (100,0) radius 50 with the clothoids given, (100,100), and the blank row the pane keeps last, computed in its pane.</summary>
    Friend Shared Function Alignment(ByVal clothoid As String) As CenterA
        Dim road() As String = NewRoad()
        Session.Execute(ID_ROADS_HORIZONTAL_ALIGNMENT)
        Dim c As CenterA = Session.Panel(Of CenterA)()
        c.Roadselect.SelectedIndex = c.Roadselect.Items.IndexOf(road(1))
        c.IPGrid.Rows = 5
        Dim ips()() As String = {New String() {"A", "0", "0", "", "", ""}, New String() {"B", "100", "0", "50", clothoid, clothoid}, New String() {"C", "100", "100", "", "", ""}}
        For r As Integer = 1 To 3
            For k As Integer = 0 To 5
                c.IPGrid.set_TextMatrix(r, k, ips(r - 1)(k))
            Next
        Next
        c.Computebutton.PerformClick()
        Return c
    End Function

    <Theory>
    <InlineData("", "50.00 50.00 128.54 128.54", "178.54")>
    <InlineData("20", "39.68 59.68 118.22 138.22", "177.90")>
    Public Sub AlignmentGivesTheCurvePointsOfAnIP(ByVal clothoid As String, ByVal points As String, ByVal length As String)
        Session.Run(Sub()
                        Dim c As CenterA = Alignment(clothoid)
                        Assert.Equal(points, String.Join(" ", Enumerable.Range(3, 4).Select(Function(k) c.ElemGrid.get_TextMatrix(1, k))))
                        Assert.Equal(length, c.dist2.Text)
                        c.okbutton.PerformClick()
                        Assert.Equal({"A", "B", "C"}, Session.Rows(".rod", "select ip from centerlines where road = '" & ROADS.Globalvalue & "' order by indexput").Select(Function(r) r(0)))
                    End Sub)
    End Sub

    <Fact>
    Public Sub StationAndOffsetToCoordinatesAndBackFromAPick()
        Session.Run(Sub()
                        Alignment("").okbutton.PerformClick()
                        Session.Execute(ID_ROADS_COORDINATES_COMPUTATIONS)
                        Dim s As RStaCompA = Session.Panel(Of RStaCompA)()
                        s.Roadselect.SelectedIndex = s.Roadselect.Items.Count - 1
                        s.CoordGrid.Rows = 2
                        s.CoordGrid.set_TextMatrix(1, 1, "60")
                        s.CoordGrid.set_TextMatrix(1, 2, "-5")
                        s.ToCoord.PerformClick()
                        Assert.Equal({"58.94", "5.90"}, {s.CoordGrid.get_TextMatrix(1, 3), s.CoordGrid.get_TextMatrix(1, 4)})
                        AcadStub.Input.Add(New Double() {58.94, 5.897, 0})
                        s.Pickbutton.PerformClick()
                        Dim last As Integer = Enumerable.Range(1, s.CoordGrid.Rows - 1).Last(Function(r) s.CoordGrid.get_TextMatrix(r, 3) <> "")
                        Assert.Equal({"60.00", "-5.00"}, {s.CoordGrid.get_TextMatrix(last, 1), s.CoordGrid.get_TextMatrix(last, 2)})
                    End Sub)
    End Sub

    ''' <summary>
    ''' Makes the CAD stand-in's drawing hold only the entities given ("L x1 y1 x2 y2 [layer]" lines,
    ''' "A xc yc r a0 a1" arcs in degrees, "C xc yc r" circles, "I x y" a point's block, "P layer x1 y1 x2 y2 ..." a closed
    ''' polyline, split by "|") and queues the answers ("x,y" a pick, else typed text).
    ''' </summary>
    Private Shared Sub Draw(ByVal entities As String, ByVal answers As String)
        Dim doc As Object = acadapp.ActiveDocument, dxf As String = Path.Combine(AppPath, "tool.dxf")
        For Each e As Object In doc.ModelSpace
            e.Delete()
        Next
        Dim g As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        For Each e As String() In entities.Split("|"c).Select(Function(t) t.Split(" "c))
            g.AddRange(If(e(0) = "L", {"0", "LINE", "8", If(e.Length > 5, e(5), "0"), "10", e(1), "20", e(2), "11", e(3), "21", e(4)},
                       If(e(0) = "A", {"0", "ARC", "8", "0", "10", e(1), "20", e(2), "40", e(3), "50", e(4), "51", e(5)},
                       If(e(0) = "C", {"0", "CIRCLE", "8", "0", "10", e(1), "20", e(2), "40", e(3)},
                       If(e(0) = "I", {"0", "INSERT", "8", "0", "2", "PT", "10", e(1), "20", e(2)},
                          {"0", "LWPOLYLINE", "8", e(1), "70", "1"}.Concat(e.Skip(2).SelectMany(Function(v, i) {If(i Mod 2 = 0, "10", "20"), v})).ToArray())))))
        Next
        File.WriteAllLines(dxf, g.Concat({"0", "ENDSEC", "0", "EOF"}))
        doc.Import(dxf, New Double(2) {}, 1.0)
        AcadStub.Input.Clear()
        If answers <> "" Then AcadStub.Input.Add(answers.Split("|"c).Select(Function(a) If(a.Contains(","), CObj(a.Split(","c).Select(Function(v) Val(v)).Concat({0.0}).ToArray()), a)).ToArray())
    End Sub

    ''' <summary>
    ''' Runs a horizontal alignment tool on the entities drawn (see Draw) with the answers queued; gives
    ''' what it left on layer HorzEdit: "LINE x1 y1 x2 y2", "ARC xc yc r a0 a1", "POLYLINE x0 y0 xn yn".
    ''' </summary>
    Private Shared Function Tool(ByVal id As Integer, ByVal entities As String, ByVal answers As String) As String
        Dim doc As Object = acadapp.ActiveDocument
        Draw(entities, answers)
        Session.Execute(id)
        AcadStub.Input.Clear()
        Dim f As Func(Of Object, String) = Function(v) Math.Round(CDbl(v), 2).ToString(Globalization.CultureInfo.InvariantCulture)
        Dim drawn As New List(Of String)
        For Each e As Object In doc.ModelSpace
            If e.Layer <> "HorzEdit" Then Continue For
            If e.ObjectName = "AcDbArc" Then
                drawn.Add(String.Join(" ", "ARC", f(e.Center(0)), f(e.Center(1)), f(e.Radius), f((e.StartAngle * 180 / Math.PI + 360) Mod 360), f((e.EndAngle * 180 / Math.PI + 360) Mod 360)))
            Else
                drawn.Add(String.Join(" ", e.ObjectName.Substring(4).ToUpper(), f(e.StartPoint(0)), f(e.StartPoint(1)), f(e.EndPoint(0)), f(e.EndPoint(1))))
            End If
        Next
        Return String.Join("; ", drawn)
    End Function

    <Theory>
    <InlineData(ID_ROADS_SEGMENTS_LINE_LINE_CURVES, "L 0 0 190 0|L 200 10 200 300", "90,0|200,100|0|50|0", "LINE 0 0 150 0; ARC 150 50 50 270 0; LINE 200 50 200 300")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_LINE_RECURVES, "L 0 0 100 0|L 200 20 300 20", "50,0|250,20|0|100", "LINE 0 0 100 0; ARC 100 100 100 270 295.84; ARC 187.18 -80 100 90 115.84; POLYLINE 187.18 20 300 20")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_LINE_FITCLOTO_r, "L 0 0 190 0|L 200 10 200 300", "90,0|200,100|50", "LINE 0 0 106.5 0; POLYLINE 106.5 0 180.33 19.67; POLYLINE 180.33 19.67 200 93.5; LINE 200 93.5 200 300")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_LINE_FITCLOTO_l, "L 0 0 190 0|L 200 10 200 300", "90,0|200,100|60|60", "LINE 0 0 128.57 0; POLYLINE 128.57 0 184.97 15.03; POLYLINE 184.97 15.03 200 71.43; LINE 200 71.43 200 300")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_LINE_FITRECLOTO, "L 0 0 100 0|L 200 20 300 20", "50,0|250,20|100", "LINE 0 0 100 0; POLYLINE 100 0 131.72 1.68; POLYLINE 131.72 1.68 162.37 10; POLYLINE 162.37 10 193.02 18.32; POLYLINE 193.02 18.32 224.74 20; LINE 224.74 20 300 20")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_ARC_LINE_FITCLOTO, "L 0 0 190 0|A 154 46 45 270 360|L 200 10 200 300", "90,0|199,46|200,100", "LINE 0 0 137.6 0; POLYLINE 137.6 0 170.11 3.98; ARC 154 46 45 290.97 339.03; POLYLINE 196.02 29.89 200 62.4; LINE 200 62.4 200 300")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_ARC_LINE_FITRECLOTO, "L 0 0 90 0|A 146 -46 45 90 180|L 100 10 100 200", "45,0|101,-46|100,100", "POLYLINE 0 0 129.6 0; POLYLINE 129.6 0 162.11 -3.98; ARC 146 -46 45 200.97 69.03; POLYLINE 103.98 -62.11 100 -29.6; POLYLINE 100 -29.6 100 200")>
    <InlineData(ID_ROADS_SEGMENTS_ARC_ARC_FITTANGENT, "A 0 0 50 180 300|A 200 0 50 240 360", "-50,1|250,1|20|10", "ARC 0 0 50 180 258.61; POLYLINE -9.87 -49.02 10.05 -50.32; LINE 10.05 -50.32 195.06 -50.09; POLYLINE 195.06 -50.09 205.05 -49.74; ARC 200 0 50 275.8 0")>
    <InlineData(ID_ROADS_SEGMENTS_ARC_ARC_FITTANGENT2, "A 0 0 50 180 300|A 200 0 50 240 360", "-50,1|250,1|20", "ARC 0 0 50 180 258.54; POLYLINE -9.93 -49 9.99 -50.33; LINE 9.99 -50.33 190.01 -50.33; POLYLINE 190.01 -50.33 209.93 -49; ARC 200 0 50 281.46 0")>
    <InlineData(ID_ROADS_SEGMENTS_ARC_POINT_FITTANGENT, "A 0 0 50 150 250", "-43.3,25|100,-50|0", "ARC 0 0 50 150 270; LINE 0 -50 100 -50")>
    <InlineData(ID_ROADS_SEGMENTS_LINEEDGE_LINE_FITARC, "L 0 0 50 0|L 100 10 100 200", "25,0|100,100", "ARC 50 50 50 270 0; LINE 100 50 100 200")>
    <InlineData(ID_ROADS_SEGMENTS_LINEEDGE_POINT_FITARC, "L 0 0 50 0", "25,0|100,50", "ARC 50 50 50 270 0")>
    <InlineData(ID_ROADS_SEGMENTS_LINEEDGE_RADUIS_FITARC, "L 0 0 50 0", "25,0|80,60|40", "ARC 50 40 40 270 33.69")>
    <InlineData(ID_ROADS_SEGMENTS_ARC_ARC_FITCLOTO, "A 0 0 100 200 300|A 30 0 50 0 360", "-50,-86.6|80,1|A", "ARC 0 0 100 200 299.05; POLYLINE 48.56 -87.42 -12.77 25.9; ARC 30 0 50 148.81 0")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_ARC_FITCLOTO, "L 0 0 100 0|A 150 46 45 270 360", "50,0|195,46", "POLYLINE 0 0 133.6 0; POLYLINE 133.6 0 166.11 3.98; ARC 150 46 45 290.97 0")>
    <InlineData(ID_ROADS_SEGMENTS_LINE_ARC_FITCLOTO, "L 0 0 100 0|C 150 46 45", "50,0|195,46", "POLYLINE 0 0 133.6 0; POLYLINE 133.6 0 166.11 3.98; ARC 150 46 45 290.97 0")>
    <InlineData(ID_ROADS_SEGMENTS_CONNECT_ARC, "A 0 0 50 180 270|A 200 0 50 180 270", "-50,1|150,1", "ARC 0 150 200 270 323.13")>
    Public Sub ToolFitsTheHandComputedSegments(ByVal id As Integer, ByVal entities As String, ByVal answers As String, ByVal expected As String)
        Session.Run(Sub()
                        Dim t As String = Tool(id, entities, answers)
                        Assert.Equal(expected, t)
                    End Sub)
    End Sub

    <Theory>
    <InlineData("L 0 0 100 0|L 0 10 100 10", "50,0|50,10|0|50|0", "Can't create requested segment")>
    <InlineData("L 0 0 190 0|L 200 10 200 300", "90,0|200,100|80|50|80", "Cloto. in - Cloto. out overlap")>
    <InlineData("L 0 0 190 0|L 200 10 200 300", "90,0|200,100|0|0|0", "No radius or no selected arc")>
    Public Sub LineLineCurveTellsWhyNoCurveFits(ByVal entities As String, ByVal answers As String, ByVal message As String)
        Session.Run(Sub()
                        Assert.Equal("", Tool(ID_ROADS_SEGMENTS_LINE_LINE_CURVES, entities, answers))
                        Assert.EndsWith(message, Session.Unanswered.Last())
                    End Sub)
    End Sub

    ''' <summary>The arc of a radius from a line's end is not drawn, and the reason is said, for no radius or for a side point on the line itself.</summary>
    <Theory>
    <InlineData("25,0|80,60|0", "No radius or no selected arc")>
    <InlineData("25,0|80,0|40", "Can't create requested segment")>
    Public Sub LineEdgeRadiusFitTellsWhyNoArcFits(ByVal answers As String, ByVal message As String)
        Session.Run(Sub()
                        Dim n As Integer = Session.Unanswered.Count
                        Assert.Equal("", Tool(ID_ROADS_SEGMENTS_LINEEDGE_RADUIS_FITARC, "L 0 0 50 0", answers))
                        Assert.Equal({AppVerName & ": " & message}, Session.Unanswered.Skip(n))
                    End Sub)
    End Sub

    ''' <summary>Grades +5% and -5% meeting at 200 with no curve: from 100 an eye 1.05 high sees an object 1.3 high 114 m ahead.</summary>
    <Fact>
    Public Sub VisibilityGivesTheSightDistanceOverACrest()
        Session.Run(Sub()
                        Dim road() As String = NewRoad()
                        Session.Sql(".rod", "insert into longdes (road, st, elevation, tt, indexput) values ('" & road(0) & "', '0', '100', '0', 1), ('" & road(0) & "', '200', '110', '0', 2), ('" & road(0) & "', '400', '100', '0', 3)")
                        Session.Execute(ID_ROADS_VISIBILITY)
                        Dim v As RoadVisibility = Application.OpenForms.OfType(Of RoadVisibility)().Single()
                        v.Roadselect.SelectedIndex = v.Roadselect.Items.IndexOf(road(1))
                        v.OptBox(1).Text = "1.05"
                        v.OptBox(3).Text = "1.3"
                        v.Computebutton.PerformClick()
                        Assert.Equal({"100", "114"}, {Val(v.ResultGrid.get_TextMatrix(6, 0)).ToString(), Val(v.ResultGrid.get_TextMatrix(6, 1)).ToString()})
                        v.okbutton.PerformClick()
                        Assert.Equal({1.05, 1.3}, Session.Rows(".rod", "select height, ObHeight from RoadsVisibility where ROADIND = '" & road(0) & "'").Single().Select(Function(h) Math.Round(Val(h), 2)))
                        v.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub BridgesAndTunnelsAreStoredWithTheirStations()
        Session.Run(Sub()
                        Dim road() As String = NewRoad()
                        Session.Execute(ID_ROADS_BRIDGES_TONNELS)
                        Dim b As RoadBridgesTonnelsA = Session.Panel(Of RoadBridgesTonnelsA)()
                        b.Roadselect.SelectedIndex = b.Roadselect.Items.IndexOf(road(1))
                        b.BridgesGrid.Rows = 4
                        Dim rows()() As String = {New String() {"B1", "", "100", "150"}, New String() {"T1", "tunnel", "300", "400"}, New String() {"X", "Bridge", "", "9"}}
                        For i As Integer = 0 To 2
                            For k As Integer = 0 To 3
                                b.BridgesGrid.set_TextMatrix(i + 1, k, rows(i)(k))
                            Next
                        Next
                        b.okbutton.PerformClick()
                        Assert.Equal({"B1 Bridge 100 150", "T1 Tunnel 300 400"}, Session.Rows(".rod", "select Name, type, Fromst, Tost from RoadBridges where road = '" & road(0) & "' order by INDEXPUT").Select(Function(r) String.Join(" ", r(0), r(1), Val(r(2)), Val(r(3)))))
                    End Sub)
    End Sub

    ''' <summary>A new road, straight from (x1, y1) to (x2, y2); gives its id and name.</summary>
    Private Shared Function Straight(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As String()
        Dim road() As String = NewRoad()
        Session.Sql(".rod", String.Format("insert into centerlines (road, ip, x, y, radius, INDEXPUT, clot, clotout) values ('{0}', 'A', '{1}', '{2}', '0', 1, '0', '0'), ('{0}', 'B', '{3}', '{4}', '0', 2, '0', '0')", road(0), x1, y1, x2, y2))
        Return road
    End Function

    <Fact>
    Public Sub JunctionsAreFoundWhereARoadStartsOnTheChosenOne()
        Session.Run(Sub()
                        Dim main() As String = Straight(1000, 0, 1200, 0), side() As String = Straight(1100, 0, 1100, 100)
                        Session.Execute(ID_CIVIL_JUCTIONS_DEFINITION)
                        Dim j As JunctionsList = Session.Panel(Of JunctionsList)()
                        j.Roadselect.SelectedIndex = j.Roadselect.Items.IndexOf(main(1))
                        j.Findbutton.PerformClick()
                        Assert.Equal({"1100", "0", "80", "120", side(1), "1", "", "0", "0"}, Enumerable.Range(0, 9).Select(Function(k) If(k < 4, Val(j.JuncGrid.get_TextMatrix(1, k)).ToString(), j.JuncGrid.get_TextMatrix(1, k))))
                        Assert.Equal("", j.JuncGrid.get_TextMatrix(2, 0))
                        j.okbutton.PerformClick()
                        Assert.Equal({"1100", "80", "120", side(0), "1"}, Session.Rows(".rod", "select X, Fromst, Tost, LeftRoad, Ldirection from RoadJunctions where road = '" & main(0) & "'").Single().Select(Function(v) If(IsNumeric(v), Val(v).ToString(), v)))
                    End Sub)
    End Sub

    ''' <summary>Roads › Junctions opens the junctions pane, which lists the project's roads.</summary>
    <Fact>
    Public Sub JunctionsOpensThePaneOfTheRoadsJunctions()
        Session.Run(Sub()
                        Dim road() As String = NewRoad()
                        Session.Execute(ID_ROADS_JUNCTIONS)
                        Dim j As JunctionsList = Session.Panel(Of JunctionsList)()
                        Assert.NotNull(j)
                        Assert.Contains(road(1), j.Roadselect.Items.Cast(Of String))
                    End Sub)
    End Sub

    <Fact>
    Public Sub RotateBySingleLineTurnsThePickedBlocksAlongIt()
        Session.Run(Sub()
                        Draw("L 0 0 100 100|I 50 40", "20,20|50,40")
                        Session.Execute(ID_REVERSE_BY_LINE)
                        Assert.Equal(45.0, CDbl(Block().Rotation) * 180 / Math.PI, 6)
                    End Sub)
    End Sub

    ''' <summary>The line on layer L1 runs at -135 degrees: the block is turned the readable way, 45, though the L2 line is nearer.</summary>
    <Fact>
    Public Sub RotateByLayerTurnsBlocksToTheNearestLineOfTheLayer()
        Session.Run(Sub()
                        Draw("L 100 100 0 0 L1|L 0 50 100 50 L2|I 50 45", "")
                        Session.Execute(ID_REVERSE_BY_LAYER)
                        Dim u As RoadUtil = Application.OpenForms.OfType(Of RoadUtil)().Single()
                        u.LayerList.SelectedIndex = u.LayerList.Items.IndexOf("L1")
                        u.okbutton.PerformClick()
                        Assert.Equal(45.0, CDbl(Block().Rotation) * 180 / Math.PI, 6)
                    End Sub)
    End Sub

    Private Shared Function Block() As Object
        For Each e As Object In acadapp.ActiveDocument.ModelSpace
            If e.ObjectName = "AcDbBlockReference" Then Return e
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub RoadComboAndExtractMakeTheChosenRoadCurrent()
        Session.Run(Sub()
                        Dim road() As String = NewRoad()
                        Dim combo As Object = GetType(ew).GetField("ToolBar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Global.Alrevan.My.MyProject.Forms.ew).Controls(12)
                        combo.Text = road(1)
                        Session.Execute(ID_ROADSLIST)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(road(1), p.currentroadname)
                        Assert.Equal(CInt(Session.Rows(".rod", "select INDEXPUT from roadslist where road = '" & road(0) & "'").Single()(0)) - 1, CInt(p.CurrentRoad1))
                        ROADS.Globalvalue = ""
                        Session.Execute(ID_EXTRACT)
                        Assert.Equal(road(0), ROADS.Globalvalue)
                    End Sub)
    End Sub

    <Fact>
    Public Sub RoadsLotsAddFilteredPolylinesAfterTheLotsKept()
        Session.Run(Sub()
                        Session.Sql(".rod", "delete from RoadLots")
                        Session.Sql(".rod", "insert into RoadLots (LotId, pindex, Road1, Road2, X, Y, z) values (1, 1, 'r1', '', 0, 0, 0), (1, 2, 'r1', '', 10, 0, 0), (1, 3, 'r1', '', 0, 10, 0), " &
                                    "(2, 1, 'r2', '', 50, 0, 0), (2, 2, 'r2', '', 60, 0, 0), (2, 3, 'r2', '', 50, 10, 0)")
                        Session.Execute(ID_ROADS_LOTS)
                        Dim l As RoadsLots = Session.Panel(Of RoadsLots)()
                        Assert.Equal({"1", "2"}, l.Planeslist.Items.Cast(Of String)())
                        l.Planeslist.SelectedItem = "1"
                        l.Deletebutton.PerformClick()
                        ' Filter adds the closed polylines of layer LOTS as lots after those listed.
                        Draw("P LOTS 100 0 130 0 130 40", "")
                        l.Filterbutton.PerformClick()
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.No)
                        Dim filt As EditFiltA = Session.Panel(Of EditFiltA)()
                        filt.LayesList.SelectedItem = "LOTS"
                        filt.type1.SelectedItem = "LWPolyline"
                        filt.Allbutton.PerformClick()
                        l.okbutton.PerformClick()
                        Assert.Equal({"1 r2 50 0", "1 r2 60 0", "1 r2 50 10", "2  100 0", "2  130 40", "2  130 0", "2  100 0"}, Session.Rows(".rod", "select LotId, Road1, X, Y from RoadLots order by LotId, pindex").Select(Function(r) String.Join(" ", r)))
                        l.Exitbutton.PerformClick()
                    End Sub)
    End Sub
    ''' <summary>
    ''' A lot at 105 between two roads of SectionsTests (edges at 20 m), the second moved 60 m south:
    ''' the lot (10..42, -18..-42) is cut every 5 m from x = 10 to 40 and at its closing side x = 42,
    ''' across the 20 m between the road edges, on ground 100 + x / 10: fill 80, 70 .. 20, 16 m2,
    ''' summing 366; by end areas a step (5 m) apart 1500 + (20 + 16) / 2 * 5 = 1590 m3.
    ''' </summary>
    <Fact>
    Public Sub RoadsLotsReportTheLotsCutAndFillBetweenTheRoadSections()
        Session.Run(Sub()
                        For k As Integer = 1 To 2
                            SectionsTests.DesignedSections()
                        Next
                        Dim r()() As String = Session.Rows(".rod", "select road, RoadName from roadslist order by indexput").ToArray()
                        Session.Sql(".rod", "update centerlines set y = y - 60 where road = '" & r.Last()(0) & "'")
                        Session.Sql(".rod", "delete from RoadLots")
                        For Each p() As Integer In {New Integer() {1, 10, -18}, New Integer() {2, 42, -18}, New Integer() {3, 42, -42}, New Integer() {4, 10, -42}, New Integer() {5, 10, -18}}
                            Session.Sql(".rod", "insert into RoadLots (LotId, pindex, Road1, Road2, X, Y, z) values (1, " & p(0) & ", '" & r(r.Length - 2)(1) & "', '" & r.Last()(1) & "', " & p(1) & ", " & p(2) & ", 105)")
                        Next
                        Session.Execute(ID_ROADS_LOTS)
                        Session.Answer("Roads lots report", Sub(f) f.Close())
                        Dim l As RoadsLots = Session.Panel(Of RoadsLots)()
                        l.reportbutton.PerformClick()
                        l.Exitbutton.PerformClick()
                        Dim row As String() = File.ReadAllLines(project & ".rlot").First(Function(t) t.StartsWith("|   1 ")).Split("|"c).Select(Function(v) v.Trim()).Where(Function(v) v <> "").ToArray()
                        Assert.Equal({"1", "0.00", "0.00", "366.00", "1590.00"}, row)
                    End Sub)
    End Sub

    ''' <summary>The border of a road with no sections yet is read (no points), and the current road stays the one chosen.</summary>
    <Fact>
    Public Sub RouteBorderKeepsTheCurrentRoad()
        Session.Run(Sub()
                        Dim road() As String = NewRoad()
                        ROADS.Globalvalue = road(0)
                        Dim border() As Double
                        Assert.True(ROADS.GetRouteBorder(border, road(0)))
                        Assert.Equal(road(0), ROADS.Globalvalue)
                    End Sub)
    End Sub

    ''' <summary>Get design all with the block box ticked rebuilds the selected section only: station 50 takes the design surface's 101 across again, station 0 keeps what it had.</summary>
    <Fact>
    Public Sub GetDesignAllWithBlockRebuildsOnlyTheSelectedSections()
        Session.Run(Sub()
                        Dim s As RoadSection = SectionsTests.DesignedSections()
                        Dim levels As Func(Of String, String()) = Function(st) Session.Rows(".rod", "select elevation from " & ROADS.Globalvalue & "basin1 where st = '" & st & "' order by indexput").Select(Function(r) r(0)).ToArray()
                        Dim kept() As String = levels("0").Select(Function(l) "99.000").ToArray()
                        Session.Sql(".rod", "update " & ROADS.Globalvalue & "basin1 set elevation = '99.000' where st in ('0', '50')")
                        s.block.Checked = True
                        s.SectionsList.row = 2 : s.SectionsList.RowSel = 2
                        SectionsTests.GetDesignAll(s)
                        Assert.Equal({"101.000", "101.000", "101.000"}, levels("50"))
                        Assert.Equal(kept, levels("0"))
                        ' Again with a 50 m tolerance from the centre-line profile (the Options' min/max): 101 is within it.
                        Session.Sql(".rod", "update roadslist set RELATE = 50 where road = '" & ROADS.Globalvalue & "'")
                        SectionsTests.GetDesignAll(s)
                        s.block.Checked = False
                        Assert.Equal({"101.000", "101.000", "101.000"}, levels("50"))
                    End Sub)
    End Sub
End Class

Imports System.IO
Imports Alrevan

''' <summary>The Geometry menu: each panel opened by its menu id, filled row by row, computed.</summary>
Public Class GeometryTests

    ''' <summary>
    ''' Opens the panel of the command, fills its rows from the top ("x,y" for a point row, a value
    ''' otherwise, rows split by "|"), presses Compute and gives the panel and its result text.
    ''' </summary>
    Friend Shared Function Compute(ByVal id As Integer, ByVal rows As String) As CogoPanel
        Session.Execute(id)
        Dim panel As CogoPanel = Session.Panel(Of CogoPanel)()
        Dim values As New Queue(Of String)(rows.Split("|"c))
        For Each c As Control In panel.Controls.Cast(Of Control).OrderBy(Function(k) k.Top)
            If TypeOf c Is CogoPoint Then
                Dim xy() As String = values.Dequeue().Split(","c)
                DirectCast(c, CogoPoint).PX.Text = xy(0)
                DirectCast(c, CogoPoint).PY.Text = xy(1)
            ElseIf TypeOf c Is TextBox AndAlso c IsNot panel.Result AndAlso values.Count > 0 Then
                c.Text = values.Dequeue()
            End If
        Next
        panel.okbutton.PerformClick()
        Return panel
    End Function

    <Theory>
    <InlineData(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH, "0,0|90|100", "Point: X 100.000  Y 0.000")>
    <InlineData(ID_GEOMETRY_DISTANCE_AND_AZIMUTH, "0,0|100,0", "Distance: 100.000")>
    <InlineData(ID_GEOMETRY_DISTANCE_AND_ANGLE, "0,0|0,100|100,0", "Angle: 90.0000")>
    <InlineData(ID_GEOMETRY_DIST_OFFSET_AZIMUTH, "0,0|90|100|10", "Point: X 100.000  Y -10.000")>
    <InlineData(ID_GEOMETRY_DIST_OFFS_2_POINTS, "0,0|0,200|100|10", "Point: X 10.000  Y 100.000")>
    <InlineData(ID_GEOMETRY_INTERSECTION_2_DISTANCES, "0,0|70.7107|100,0|70.7107", "Right of A-B: X 50.000  Y -50.000")>
    <InlineData(ID_GEOMETRY_INTERSECTION_2_ANGLES_DISTANCE, "0,0|100,0||45|45", "Point: X 50.000  Y -50.000")>
    <InlineData(ID_GEOMETRY_INTERSECTION_3_ANGLES, "0,100|100,0|0,-100|0|90|180", "Station: X 0.000  Y 0.000")>
    <InlineData(ID_GEOMETRY_INTERSECTION_LINE_ARC, "-100,0|100,0|0,0|50", "Point 1: X 50.000  Y 0.000")>
    <InlineData(ID_GEOMETRY_INTERSECTION_LINE_LINE, "0,0|100,100|0,100|100,0", "Point: X 50.000  Y 50.000")>
    <InlineData(ID_GEOMETRY_LOCATE_POINT_ON_LINE, "0,0|0,200|50", "Point: X 0.000  Y 50.000")>
    <InlineData(ID_GEOMETRY_OFFSET_FROM_POINT, "10,20|5|-5", "Point: X 15.000  Y 15.000")>
    <InlineData(ID_GEOMETRY_OFFSET_ON_LINE, "0,0|100,0|30,-20", "Offset: 20.000")>
    <InlineData(ID_GEOMETRY_TANGENTS, "0,0|100,0|60", "Tangent length: 80.000")>
    <InlineData(ID_GEOMETRY_ARC_2_POINTS, "0,0|100,0|50", "Arc length: 157.080")>
    <InlineData(ID_GEOMETRY_ARC_3_POINTS, "0,100|100,0|0,-100", "Radius: 100.000")>
    <InlineData(ID_GEOMETRY_ARC_CENTER_1_POINT, "0,0|0,100|157.0796", "Point: X 100.000  Y 0.000")>
    <InlineData(ID_GEOMETRY_ARC_3_OUTSIDE_POINTS, "0,-100|0,0|100,0|50", "Center: X 50.000  Y -50.000")>
    <InlineData(ID_GEOMETRY_ARC_SEGMENT, "0,0|100,0|100", "Arc length: 104.720")>
    <InlineData(ID_GEOMETRY_LOCATE_POINT_BY_ANGLE, "0,0|0,100|90|100", "Point: X 100.000  Y 0.000")>
    <InlineData(ID_GEOMETRY_PARALLEL_LINES, "0,0|100,0|10", "From: X 0.000  Y -10.000")>
    <InlineData(ID_GEOMETRY_OFFSET_INTERSECTION, "0,0|100,0|10|50,-100|50,100|10", "Point: X 60.000  Y -10.000")>
    <InlineData(ID_GEOMETRY_AZIMUTH_DIST_INTERSECTION, "0,0|90|50,30|50", "Point 1: X 90.000  Y 0.000")>
    Public Sub PanelGivesTheHandComputedResult(ByVal id As Integer, ByVal rows As String, ByVal expected As String)
        Session.Run(Sub() Assert.Contains(expected, Compute(id, rows).Result.Text))
    End Sub

    ''' <summary>The panels that read points named in the points list: a 100 m square P1 to P4.</summary>
    <Theory>
    <InlineData(ID_GEOMETRY_AREA, "P1,P2,P3,P4", "Area: 10000.00")>
    <InlineData(ID_GEOMETRY_CONTINUOUS_DISTANCE, "P1,P2,P3", "Total: 200.000")>
    <InlineData(ID_GEOMETRY_LADDER_TABLE, "0,0|0,100|P2", "P2: 90.0000  100.000")>
    Public Sub ListedPointsPanelGivesTheHandComputedResult(ByVal id As Integer, ByVal rows As String, ByVal expected As String)
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 100}, {100, 100, 100}, {0, 100, 100})
                        Assert.Contains(expected, Compute(id, rows).Result.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DistomatReadingsBecomePoints()
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100}, {0, 100, 100})
                        Dim data As String = Path.Combine(AppPath, "geometry.dis")
                        File.WriteAllLines(data, {"P1                  1.50", Obs("P2", "0000000", "0900000", 100),
                                                  Obs("N1", "0900000", "0900000", 50), Obs("N2", "1800000", "0800000", 100)})
                        Session.Execute(ID_GEOMETRY_DISTOMATS_DATA)
                        Dim d As Distomat1 = Application.OpenForms.OfType(Of Distomat1)().First()
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, data))
                        d.Loadbutton.PerformClick()
                        File.Delete(data)
                        d.okbutton.PerformClick()
                        Assert.Equal({"0.000", "-98.481", "117.365"}, {d.Grid.TextMatrix(4, 9), d.Grid.TextMatrix(4, 10), d.Grid.TextMatrix(4, 11)})
                        d.addbutton.PerformClick()
                        Dim n1 As MyTopo.TDpoints = MyTopo.Tpontslist.First(Function(p) p.name = "N1")
                        Assert.Equal({"50.000", "0.000", "100.000"}, {n1.x, n1.y, n1.z})
                        d.Close()
                    End Sub)
    End Sub

    ''' <summary>An observation line in the distomat's default columns: point, H, V, slope distance, prism height.</summary>
    Private Shared Function Obs(ByVal name As String, ByVal h As String, ByVal v As String, ByVal sd As Double) As String
        Return String.Format("{0,-10}{1,-10}{2,-10}{3,-10}1.50", name, h, v, sd)
    End Function

    <Fact>
    Public Sub TransformationMovesThePointsOntoTheNewSystemAndClearClearsIt()
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 100}, {50, 0, -999})
                        Session.Execute(ID_GEOMETRY_COORDINATES_TRANSFORMATION)
                        Dim t As TransformA = Session.Panel(Of TransformA)()
                        t.Topo.Checked = True
                        t.start1.Text = "P1" : t.end1.Text = "P2"
                        t.Op1x.Text = "0" : t.Op1y.Text = "0" : t.Op2x.Text = "100" : t.Op2y.Text = "0"
                        t.Np1x.Text = "10" : t.Np1y.Text = "10" : t.Np2x.Text = "10" : t.Np2y.Text = "110"
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        t.okbutton.PerformClick()
                        Dim p As MyTopo.TDpoints = MyTopo.Tpontslist.First(Function(k) k.name = "P3")
                        Assert.Equal({"10.000", "60.000", ""}, {p.x, p.y, p.z})
                        Session.Click(t.Deleteb)
                        Assert.Equal({"", "", ""}, {t.start1.Text, t.Op1x.Text, t.Np2y.Text})
                    End Sub)
    End Sub

    <Fact>
    Public Sub AnglesFollowTheUnitsChosenInGeometryParameters()
        Session.Run(Sub()
                        Try
                            SetUnits(grads:=True)
                            Dim p As GeneralParameters.Parameters
                            GlobalParams.generalParam.readparameters(p)
                            Assert.Equal(0S, p.gunits)
                            Assert.Contains("Point: X 100.000  Y 0.000", Compute(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH, "0,0|100|100").Result.Text)
                        Finally
                            SetUnits(grads:=False)
                        End Try
                        Assert.Contains("Point: X 70.711  Y 70.711", Compute(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH, "0,0|45|100").Result.Text)
                    End Sub)
    End Sub

    Private Shared Sub SetUnits(ByVal grads As Boolean)
        Session.Execute(ID_GEOMETRY_GEOMETRY_PARAMETERS)
        Dim panel As GparamA = Session.Panel(Of GparamA)()
        panel.Grads.Checked = grads
        panel.Degrees.Checked = Not grads
        panel.okbutton.PerformClick()
    End Sub

    <Fact>
    Public Sub WrongDataAndNoSolutionAreSaid()
        Session.Run(Sub()
                        Assert.Equal("Missing or wrong data", Compute(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH, "0,0|x|100").Result.Text)
                        Assert.Equal("No solution", Compute(ID_GEOMETRY_INTERSECTION_LINE_LINE, "0,0|100,0|0,10|100,10").Result.Text)
                        Assert.Equal("No solution", Compute(ID_GEOMETRY_ARC_2_POINTS, "0,0|100,0|40").Result.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AddPutsTheResultIntoTheTopographyPoints()
        Session.Run(Sub()
                        Compute(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH, "0,0|90|100").addbutton.PerformClick()
                        Dim p As MyTopo.TDpoints = MyTopo.Tpontslist.Last()
                        Assert.Equal({"100.000", "0.000"}, {p.x, p.y})
                    End Sub)
    End Sub

    ''' <summary>An SDR file in the 16-character layout: a point name longer than the 10 columns still loads (its right 10 characters) with the points after it.</summary>
    <Fact>
    Public Sub SdrFileWithALongPointNameLoads()
        Session.Run(Sub()
                        Dim data As String = Path.Combine(AppPath, "long.sdr")
                        File.WriteAllLines(data, {"00NMSDR33", "02TP" & "ST1".PadRight(16) & "0".PadRight(16) & "1.50".PadRight(32) & "1.50",
                                                  "03NM1.50", SdrObs("P2", 100), SdrObs("BOUNDARY0105", 50), SdrObs("P4", 25)})
                        Session.Execute(ID_GEOMETRY_DISTOMATS_DATA)
                        Dim d As Distomat1 = Application.OpenForms.OfType(Of Distomat1)().First()
                        d.LoadFile(data)
                        File.Delete(data)
                        File.Delete(data & "m")
                        Dim points = Enumerable.Range(1, d.Grid.Rows - 1).Where(Function(r) d.Grid.TextMatrix(r, 6) <> "")
                        Assert.Equal({"P2 100.000", "UNDARY0105 50.000", "P4 25.000"}, points.Select(Function(r) d.Grid.TextMatrix(r, 3) & " " & d.Grid.TextMatrix(r, 6)))
                        d.Close()
                    End Sub)
    End Sub

    ''' <summary>An SDR observation (09) of station ST1 in the 16-character layout: point, slope distance, vertical 90, horizontal 0.</summary>
    Private Shared Function SdrObs(ByVal name As String, ByVal sd As Double) As String
        Return "09F1" & "ST1".PadRight(16) & name.PadRight(16) & CStr(sd).PadRight(16) & "90.0000".PadRight(16) & "0.0000"
    End Function
End Class

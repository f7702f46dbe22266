Imports Alrevan

''' <summary>Roads vertical alignment: the profile panes and the design grade with its vertical curves.</summary>
Public Class ProfileTests

    <Fact>
    Public Sub VerticalAlignmentOpensTheRoadsProfilePanes()
        Session.Run(Sub()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(ID_ROADS_VERTICAL_ALIGNMENT)
                        Assert.Same(RoadsVAList, Session.Panel(Of VerticalAlignmentListA)())
                        Assert.Equal("Roads Vertical Alignment", PanesRight.Title)
                        Assert.Equal("Vertical Alignment", PanesBottom.Title)
                        Assert.Same(Longtdu, Session.Panel(Of VerticalAlignmentBottomA)())
                        ' Each entry of the pick selector can be chosen.
                        Dim kept As Integer = Longtdu.Choose_Renamed.SelectedIndex
                        Longtdu.Choose_Renamed.SelectedIndex = 1
                        Longtdu.Choose_Renamed.SelectedIndex = kept
                    End Sub)
    End Sub

    ''' <summary>
    ''' The road of RoadsTests.Alignment over the topography z = 100 + x / 10, its profile opened and
    ''' applied with the PVIs (0, 100), (100, 102) with a 100 m curve, (178.54, 100.4292): grades +2%, -2%.
    ''' </summary>
    Friend Shared Function Profile() As SDFGrid.SDFlexGrid
        TopoTests.TopoPoints({0, -100, 100}, {300, -100, 130}, {300, 200, 130}, {0, 200, 100})
        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
        RoadsTests.Alignment("").okbutton.PerformClick()
        Session.Execute(ID_ROADS_VERTICAL_ALIGNMENT)
        Dim d As SDFGrid.SDFlexGrid = Longtdu.Design
        d.Rows = 5
        For Each p() As String In {New String() {"1", "0", "100", ""}, New String() {"2", "100", "102", "100"}, New String() {"3", "178.54", "100.4292", ""}}
            d.set_TextMatrix(CInt(p(0)), 1, p(1)) : d.set_TextMatrix(CInt(p(0)), 2, p(2)) : d.set_TextMatrix(CInt(p(0)), 4, p(3))
        Next
        Session.Answer("Apply", Sub(f) CType(f, ApplyMsg).cmdVertical.PerformClick())
        RoadsVAList.okbutton.PerformClick()
        Return d
    End Function

    ''' <summary>The vertices (x, y) of the polylines on a layer of a DXF file.</summary>
    Friend Shared Function Vertices(ByVal dxf As String, ByVal layer As String) As List(Of Double())
        Dim l() As String = File.ReadAllLines(dxf).Select(Function(t) t.Trim()).ToArray(), v As New List(Of Double())
        For i As Integer = 0 To l.Length - 4 Step 2
            If l(i) = "0" AndAlso l(i + 1) = "VERTEX" AndAlso l(i + 3) = layer Then v.Add({Val(l(i + 5)), Val(l(i + 7))})
        Next
        Return v
    End Function

    ''' <summary>Apply samples the ground from the surface, stores both profiles and draws the design (datum 98, heights x10).</summary>
    <Fact>
    Public Sub ApplySamplesTheGroundStoresTheProfileAndDrawsTheCurve()
        Session.Run(Sub()
                        Profile()
                        Dim r As String = Globalvalue
                        Assert.Equal({"102.50", "105.00"}, Session.Rows(".rod", "select elevation from LONGEXIST where road = '" & r & "' and st in ('25.00', '50.00') order by indexput").Select(Function(x) x(0)))
                        Assert.Equal({"0", "100", "0"}, Session.Rows(".rod", "select tt from LONGDES where road = '" & r & "' order by indexput").Select(Function(x) x(0)))
                        Dim design As List(Of Double()) = Vertices(AppPath & "\long5.dxf", "LONGDESIGN")
                        Assert.Equal(30.0, design.First(Function(p) p(0) = 50)(1), 3)
                        Assert.Equal(33.75, design.First(Function(p) p(0) = 75)(1), 3)
                        Assert.Equal(35.0, design.First(Function(p) p(0) = 100)(1), 3)
                    End Sub)
    End Sub

    ''' <summary>The long section's DXF at the road's scales (1000, 100) has both profiles; Frames division adds the sheet frame.</summary>
    <Fact>
    Public Sub LongSectionDxfDrawsBothProfilesAndFramesWhenAsked()
        Session.Run(Sub()
                        Profile()
                        Dim dxf As String = project & "_" & Globalvalue & "_ver.dxf"
                        Session.Answer(" Vertical alignment DXF", Sub(f) CType(f, RoadScale).okbutton.PerformClick())
                        Session.Execute(ID_GENERAL_Dxfout_long)
                        Assert.Equal(45.0, Vertices(dxf, "LONGEXIST").First(Function(p) p(0) = 25)(1), 3)
                        Assert.Equal(35.0, Vertices(dxf, "LONGDESIGN").First(Function(p) p(0) = 100)(1), 3)
                        Assert.Empty(Vertices(dxf, "LONGFRAME"))
                        Session.Answer(" Print to scale", Sub(f) CType(f, RoadScale).okbutton.PerformClick())
                        Session.Execute(ID_GENERAL_Frames_long)
                        Assert.Equal(4, Vertices(dxf, "LONGFRAME").Count)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AddDHMakesTheDesignFromTheGroundAndApplies()
        Session.Run(Sub()
                        Dim d As SDFGrid.SDFlexGrid = Profile()
                        Session.Answer("Add dH", Sub(f)
                                                    CType(f, RoadLONG).dHText.Text = "1"
                                                    CType(f, RoadLONG).okbutton.PerformClick()
                                                End Sub)
                        Session.Answer("Apply", Sub(f) CType(f, ApplyMsg).cmdVertical.PerformClick())
                        Session.Click(Longtdu.ToolbarDES.Items("DhCMD"))
                        Assert.Equal({"106.000"}, Session.Rows(".rod", "select elevation from LONGDES where road = '" & Globalvalue & "' and st = '50.00'").Select(Function(x) x(0)))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DesignedSlopeAddsAPointAtTheGradeFromTheLastOne()
        Session.Run(Sub()
                        Dim d As SDFGrid.SDFlexGrid = Profile()
                        ' Slope "a" is no number: "Wrong data", then Exit, and no point is added.
                        Session.Answer("Define designed slope", Sub(f)
                                                                    CType(f, RoadVerticalSlopesA).SlopeText.Text = "a"
                                                                    CType(f, RoadVerticalSlopesA).ToText.Text = "250"
                                                                    Session.Answer(AppVerName, Sub(m)
                                                                                                   m.DialogResult = DialogResult.OK
                                                                                                   Session.Press(f, CType(f, RoadVerticalSlopesA).Exitbutton)
                                                                                               End Sub)
                                                                    Session.Press(f, CType(f, RoadVerticalSlopesA).okbutton)
                                                                End Sub)
                        Session.Click(Longtdu.ToolbarDES.Items("Ucs"))
                        Assert.Equal("", d.get_TextMatrix(4, 1))
                        Session.Answer("Define designed slope", Sub(f)
                                                                    CType(f, RoadVerticalSlopesA).SlopeText.Text = "-1"
                                                                    CType(f, RoadVerticalSlopesA).ToText.Text = "190"
                                                                    CType(f, RoadVerticalSlopesA).okbutton.PerformClick()
                                                                End Sub)
                        Session.Click(Longtdu.ToolbarDES.Items("Ucs"))
                        Assert.Equal({"190.00", "100.315", "-1.00"}, {d.get_TextMatrix(4, 1), d.get_TextMatrix(4, 2), d.get_TextMatrix(4, 3)})
                    End Sub)
    End Sub

    ''' <summary>Erase design redraws the profile from the whole ground grid, past a row emptied by the user (station 50).</summary>
    <Fact>
    Public Sub EraseDesignRedrawsTheGroundPastAnEmptiedRow()
        Session.Run(Sub()
                        Profile()
                        Dim t As SDFGrid.SDFlexGrid = Longtdu.Topo
                        Dim r As Integer = Enumerable.Range(1, t.Rows - 1).First(Function(k) t.get_TextMatrix(k, 1) <> "" AndAlso Val(t.get_TextMatrix(k, 1)) = 50)
                        t.set_TextMatrix(r, 1, "") : t.set_TextMatrix(r, 2, "")
                        Session.Answer("warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(Longtdu.ToolbarDES.Items("DesClear"))
                        Assert.Contains(Vertices(AppPath & "\long5.dxf", "LONGEXIST"), Function(p) Math.Abs(p(0) - 100) < 0.01)
                    End Sub)
    End Sub

    ''' <summary>PVIs (0, 100), (100, 102), (200, 100): grades +2% and -2%, a 100 m curve at the middle one.</summary>
    <Theory>
    <InlineData(25, 100.5)>
    <InlineData(50, 101.0)>
    <InlineData(100, 101.5)>
    <InlineData(150, 101.0)>
    <InlineData(175, 100.5)>
    Public Sub DesignLevelFollowsTheGradesAndTheParabolaBetweenThem(ByVal station As Double, ByVal level As Double)
        Dim y As Object = Nothing
        RoadLongt.OnLong2(New Double() {0, 0, 100, 200}, New Double() {0, 100, 102, 100}, New Double() {0, 0, 100, 0}, 3, station, y)
        Assert.Equal(level, CDbl(y), 6)
    End Sub

    <Fact>
    Public Sub GetTopoDataFillsTheGroundFromTheSurface()
        Session.Run(Sub()
                        Profile()
                        Dim t As SDFGrid.SDFlexGrid = Longtdu.Topo
                        t.Rows = 1 : t.Rows = 2
                        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).okbutton))
                        Session.Click(Longtdu.Toolbar1.Items("Get1"))
                        Dim level As Func(Of Double, Double) = Function(st) Val(t.get_TextMatrix(Enumerable.Range(1, t.Rows - 1).First(Function(r) t.get_TextMatrix(r, 1) <> "" AndAlso Val(t.get_TextMatrix(r, 1)) = st), 2))
                        Assert.Equal({102.5, 105.0}, {level(25), level(50)})
                    End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsAndLoadFromCarryTheDesignThroughASectionFile()
        Session.Run(Sub()
                        Dim d As SDFGrid.SDFlexGrid = Profile()
                        Dim file As String = Path.Combine(AppPath, "profile.sel")
                        Dim designed As Action(Of Form) = Sub(f)
                                                              CType(f, RoadWich).WhichLong.SelectedIndex = 1
                                                              Session.Press(f, CType(f, RoadWich).okbutton)
                                                          End Sub
                        Session.Answer("Select table", designed)
                        Session.Answer("Save table as section", Sub(f) Session.ChooseFile(f, file))
                        Session.Click(RoadsVAList.Toolbar1.Items("Saveas_button"))
                        d.Rows = 1 : d.Rows = 2
                        ' The apply that follows the load (Update all chosen last) rebuilds the changed ditches.
                        VertApply = 2 : ChangeRDitchInVer = True
                        Session.Answer("Import Section", Sub(f) Session.ChooseFile(f, file))
                        Session.Answer("Warnning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Answer("Select table", designed)
                        Session.Click(RoadsVAList.Toolbar1.Items("Loadfrom_button"))
                        Assert.Equal({"0", "100", "178.54"}, Enumerable.Range(1, 3).Select(Function(r) Val(d.get_TextMatrix(r, 1)).ToString()))
                        Assert.Equal(100, Val(d.get_TextMatrix(2, 4)))
                        Assert.False(ChangeRDitchInVer)
                    End Sub)
    End Sub
    ''' <summary>Offsets 10 m left and right on the ground z = 100 + y / 10: the road runs east from (0, 0), so its left side is north (station 25 at 101) and its right south (99).</summary>
    <Fact>
    Public Sub OffsetsSampleTheGroundBesideTheCentreLine()
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, -100, 90}, {300, -100, 90}, {300, 200, 120}, {0, 200, 120})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(ID_ROADS_VERTICAL_ALIGNMENT)
                        Dim kept() As String = {RoadsVAList.Lef1.Text, RoadsVAList.Ret1.Text}
                        RoadsVAList.Lef1.Text = "10" : RoadsVAList.Ret1.Text = "10"
                        Session.Click(RoadsVAList.Toolbar1.Items("GOffset"))
                        RoadsVAList.Lef1.Text = kept(0) : RoadsVAList.Ret1.Text = kept(1)
                        Dim at25 As Func(Of String, Double) = Function(t) Val(Session.Rows(".rod", "select elevation, offset from " & t & " where road = '" & Globalvalue & "' and st = 25").Single()(0))
                        Assert.Equal(101.0, at25("LongOffsetL"), 3)
                        Assert.Equal(99.0, at25("LongOffsetR"), 3)
                    End Sub)
    End Sub

    ''' <summary>The profile with the alternative A1, pasted from the centre line (index 0), and the automatic alternative.</summary>
    Private Shared Sub Alternatives()
        Profile()
        Session.Answer("Name of centerline alterntive", Sub(f)
                                                            f.Controls.OfType(Of TextBox)().First().Text = "A1"
                                                            f.DialogResult = DialogResult.OK
                                                        End Sub)
        Session.Click(RoadsVAList.ToolAlt.Items("newbutton"))
        RoadsVAList.Sel3.SelectedIndex = 0
        Session.Click(RoadsVAList.ToolAlt.Items("copybutton"))
        RoadsVAList.Sel3.SelectedIndex = 4
        Session.Click(RoadsVAList.ToolAlt.Items("pastebutton"))
        Session.Click(RoadsVAList.ToolAlt.Items("Autobutton"))
    End Sub

    ''' <summary>
    ''' A new alternative "A1" with the centre line's PVIs copied and pasted into it keeps them (index 1); the
    ''' automatic one (index 2) thins the ground profile to PVIs from (0, 100) to the road's end (178.54, 110).
    ''' </summary>
    <Fact>
    Public Sub AlternativesKeepThePastedDesignAndAutoDesignFollowsTheGround()
        Session.Run(Sub()
                        Alternatives()
                        Dim rows As IEnumerable(Of String) = Session.Rows(".rod", "select namea, indexalt, st, elevation from " & Globalvalue & "VerticalAlternatives order by indexalt, indexput").Select(Function(r) r(0) & " " & r(1) & " " & Val(r(2)) & " " & Math.Round(Val(r(3)), 3))
                        Assert.Equal({"A1 1 0 100", "A1 1 100 102", "A1 1 178.54 100.429", "AutoDesign 2 0 100"}, rows.Take(4))
                        Assert.Equal("AutoDesign 2 178.54 110", rows.Last())
                        Assert.Equal("AutoDesign", RoadsVAList.Sel3.Text)
                    End Sub)
    End Sub

    ''' <summary>Utilities: a line of the chosen layer across the road at x = 30.5 (level 97) becomes a utility at station 30.50.</summary>
    <Fact>
    Public Sub UtilitiesTakeTheLayersLinesCrossingTheRoad()
        Session.Run(Sub()
                        Profile()
                        acadapp.ActiveDocument.Layers.Add("UTILV")
                        Dim line As Object = acadapp.ActiveDocument.ModelSpace.AddLine(New Double() {30.5, -10, 97}, New Double() {30.5, 10, 97})
                        line.Layer = "UTILV"
                        Session.Click(RoadsVAList.Toolbar1.Items("Util"))
                        Dim u As RoadUtil = Application.OpenForms.OfType(Of RoadUtil)().First()
                        u.LayerList.SelectedIndex = u.LayerList.Items.IndexOf("UTILV")
                        u.okbutton.PerformClick()
                        line.Delete()
                        Assert.Equal({"30.50", "UTILV", "97.000"}, Session.Rows(".rod", "select st, name1, elev from " & Globalvalue & "LongUtil").Single())
                        Assert.Equal("30.50", Longtdu.Utilities.get_TextMatrix(1, 1))
                        ' Delete on the last row's number clears that row and adds none.
                        Dim g As SDFGrid.SDFlexGrid = Longtdu.Utilities, n As Integer = g.Rows
                        g.Row = n - 1 : g.Col = 0
                        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {New KeyEventArgs(Keys.Delete)})
                        Assert.Equal(n, g.Rows)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Wall init from 0 to 40, top 2 above and base 1 under the ground (0, 50)-(40, 52): interval 0 is
    ''' refused; every 15 m, the last step short, the wall data is saved, though the wall's drawing
    ''' left the progress bar at 100.
    ''' </summary>
    <Fact>
    Public Sub WallInitSetsTheWallAboveAndUnderTheGround()
        Session.Run(Sub()
                        Dim w() As String = WallsTests.NewWall()
                        Session.Execute(ID_WALLS_VERTICAL_ALIGNMENT)
                        RoadsVAList.cmbWallSelect.SelectedIndex = RoadsVAList.cmbWallSelect.Items.IndexOf(w(1))
                        Dim g As SDFGrid.SDFlexGrid = Longtdu.sdflexExist
                        g.Rows = 4
                        g.set_TextMatrix(1, 1, "0") : g.set_TextMatrix(1, 2, "50") : g.set_TextMatrix(2, 1, "40") : g.set_TextMatrix(2, 2, "52")
                        Dim message As String = Nothing
                        Session.Answer(" Wall init", Sub(f)
                                                         Dim d As Wallinit = CType(f, Wallinit)
                                                         d.txtFrom.Text = "0" : d.txtTo.Text = "40" : d.txtInterval.Text = "0" : d.txtHeight.Text = "2" : d.txtDepth.Text = "1"
                                                         Session.Answer(AppVerName, Sub(m)
                                                                                        message = CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m))
                                                                                        m.DialogResult = DialogResult.OK
                                                                                        d.txtInterval.Text = "15"
                                                                                        Session.Press(f, d.okbutton)
                                                                                    End Sub)
                                                         Session.Press(f, d.okbutton)
                                                     End Sub)
                        Session.Click(RoadsVAList.toolbarWallVert.Items("Init"))
                        Assert.Equal("Missing or wrong data", message)
                        Assert.Equal({"0 52 49", "15 52.75 49.75", "30 53.5 50.5", "40 54 51"}, Session.Rows(".rod", "select st, walltop, wallbase from walldata where road = '" & w(0) & "' order by indexput").Select(Function(r) String.Join(" ", r.Select(Function(v) Val(v)))))
                    End Sub)
    End Sub

    ''' <summary>
    ''' Update wall: a wall on the road's left from (45, 5) to (55, 5), 5 m high (WallsTests.WallLevels), spans the
    ''' road's section at 50 only, which gets the height on the left (w11 = wa(-7)) of the road's WallTab.
    ''' </summary>
    <Fact>
    Public Sub UpdateWallGivesItsHeightToTheRoadSectionsItSpans()
        Session.Run(Sub()
                        SectionsTests.Sections("100", False)
                        Dim road As String = Globalvalue
                        Dim w() As String = WallsTests.WallLevels()
                        Session.Execute(ID_WALLS_WALLS_LIST)
                        Dim l As SDFGrid.SDFlexGrid = Session.Panel(Of WallsListA)().WallsGrid
                        l.set_TextMatrix(Enumerable.Range(1, l.Rows - 1).First(Function(k) l.get_TextMatrix(k, 1) = w(0)), 3, RoadUserName(road))
                        Session.Panel(Of WallsListA)().okbutton.PerformClick()
                        Session.Execute(ID_WALLS_HORIZONTAL_ALIGNMENT)
                        Dim h As WallHorzA = Session.Panel(Of WallHorzA)()
                        h.Wallselect.SelectedIndex = h.Wallselect.Items.IndexOf(w(1))
                        h.IPGrid.Rows = 3
                        h.IPGrid.set_TextMatrix(1, 1, "45") : h.IPGrid.set_TextMatrix(1, 2, "5") : h.IPGrid.set_TextMatrix(2, 1, "55") : h.IPGrid.set_TextMatrix(2, 2, "5")
                        h.okbutton.PerformClick()
                        Session.Execute(ID_WALLS_VERTICAL_ALIGNMENT)
                        RoadsVAList.cmbWallSelect.SelectedIndex = RoadsVAList.cmbWallSelect.Items.IndexOf(w(1))
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(RoadsVAList.toolbarWallVert.Items("Update1"))
                        Assert.Equal({"0 ", "50 5", "100 "}, Session.Rows(".rod", "select st, w11 from " & road & "WallTab order by indexput").Select(Function(r) Val(r(0)) & " " & If(r(1) = "", "", Val(r(1)).ToString())))
                    End Sub)
    End Sub

    <Fact>
    Public Sub EraseWallDataRemovesTheWallsLevels()
        Session.Run(Sub()
                        Dim w() As String = WallsTests.WallLevels()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(Longtdu.toolbarWallData.Items("EraseWallData"))
                        Assert.Empty(Session.Rows(".rod", "select st from walldata where road = '" & w(0) & "'"))
                        Assert.Equal(2, Longtdu.sdflexWallData.Rows)
                    End Sub)
    End Sub

    ''' <summary>Save project (Road_Vertical bar) of a named project copies the working database with the profile to the project's own .rod.</summary>
    <Fact>
    Public Sub SaveProjectCopiesTheProfileIntoTheProject()
        Session.Run(Sub()
                        Dim name As String = FileTests.NewProject()
                        Profile()
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Session.Execute(ID_GENERAL_Saveproject_long)
                        GlobalParams.generalParam.writeparameters(p)
                        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & name & ".rod"), q As New Mono.Data.Sqlite.SqliteCommand("select count(*) from longdes where road = '" & Globalvalue & "'", c)
                            c.Open()
                            Assert.Equal(3L, CLng(q.ExecuteScalar()))
                        End Using
                    End Sub)
    End Sub

    ''' <summary>Erase edges data deletes the road's rows of both edge profiles (LongDESR, LongDESL), not another road's.</summary>
    <Fact>
    Public Sub EraseEdgesDataDeletesOnlyTheRoadsEdgeProfiles()
        Session.Run(Sub()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(ID_ROADS_VERTICAL_ALIGNMENT)
                        Dim r As String = Globalvalue
                        For Each t As String In {"LongDESR", "LongDESL"}
                            Session.Sql(".rod", "insert into " & t & " (road, st, elevation, indexput) values ('" & r & "', '0', '100', 1), ('zz', '0', '100', 1)")
                        Next
                        Session.Answer("warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(RoadsVAList.Toolbar1.Items("Erase_button"))
                        Dim left As List(Of String) = Session.Rows(".rod", "select road from LongDESR where road in ('" & r & "', 'zz') union all select road from LongDESL where road in ('" & r & "', 'zz')").Select(Function(x) x(0)).ToList()
                        Session.Sql(".rod", "delete from LongDESR where road = 'zz'") : Session.Sql(".rod", "delete from LongDESL where road = 'zz'")
                        Assert.Equal({"zz", "zz"}, left)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Set as center line makes the automatic alternative (the ground thinned, (0, 100) to (178.54, 110)) the road's design;
    ''' Erase alternative then drops it from the alternatives and Delete all the rest (A1, the centre line's copy).
    ''' </summary>
    <Fact>
    Public Sub AlternativeSetAsCenterLineThenEraseAndDeleteAll()
        Session.Run(Sub()
                        Alternatives()
                        Dim r As String = Globalvalue
                        Session.Click(RoadsVAList.ToolAlt.Items("setcenterline"))
                        Application.OpenForms.OfType(Of LongSetCenter)().First().okbutton.PerformClick()
                        Dim des As List(Of String) = Session.Rows(".rod", "select st, elevation from LONGDES where road = '" & r & "' order by indexput").Select(Function(x) Val(x(0)) & " " & Math.Round(Val(x(1)), 3)).ToList()
                        Assert.Equal({"0 100", "178.54 110"}, {des.First(), des.Last()})
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(RoadsVAList.ToolAlt.Items("erasebutton"))
                        Assert.Equal({"A1"}, Session.Rows(".rod", "select distinct namea from " & r & "VerticalAlternatives").Select(Function(x) x(0)))
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(RoadsVAList.ToolAlt.Items("deleteall"))
                        Assert.Empty(Session.Rows(".rod", "select namea from " & r & "VerticalAlternatives"))
                        Assert.Equal(4, RoadsVAList.Sel3.Items.Count)
                    End Sub)
    End Sub
End Class

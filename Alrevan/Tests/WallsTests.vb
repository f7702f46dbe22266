Imports Alrevan

''' <summary>Roads › Culverts and the Walls menu, on the project's .rod database.</summary>
Public Class WallsTests

    ''' <summary>Adds a wall through the Walls List pane; gives its id and name.</summary>
    Friend Shared Function NewWall() As String()
        Session.Execute(ID_WALLS_WALLS_LIST)
        Session.Panel(Of WallsListA)().Newbutton.PerformClick()
        Return Session.Rows(".rod", "select name, wallname from wallslist order by rowid").Last()
    End Function

    ''' <summary>A new wall in the walls vertical alignment with the levels top 105, base 100 at stations 0 and 10, typed in its wall data grid and left.</summary>
    Friend Shared Function WallLevels() As String()
        Dim w() As String = NewWall()
        Session.Execute(ID_WALLS_VERTICAL_ALIGNMENT)
        RoadsVAList.cmbWallSelect.SelectedIndex = RoadsVAList.cmbWallSelect.Items.IndexOf(w(1))
        Dim g As SDFGrid.SDFlexGrid = Longtdu.sdflexWallData
        g.Rows = 4
        For k As Integer = 1 To 6
            g.set_TextMatrix((k + 2) \ 3, (k - 1) Mod 3 + 1, {"0", "105", "100", "10", "105", "100"}(k - 1))
        Next
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {EventArgs.Empty})
        Return w
    End Function

    ''' <summary>Wall w (display name) in the Dimensions form with the typical a 0.3, b 2, c 0.5 (no batters) from station 0 to 10, applied.</summary>
    Private Shared Function Dimensioned(ByVal w As String) As Dimensions_frm
        Session.Execute(ID_WALLS_DIMENSIONS)
        Dim d As Dimensions_frm = Application.OpenForms.OfType(Of Dimensions_frm)().First()
        d.Roadselect1.SelectedIndex = d.Roadselect1.Items.IndexOf(w)
        d.TypicalList.set_TextMatrix(1, 1, "0")
        d.TypicalList.set_TextMatrix(1, 2, "10")
        d.TypicalList.Row = 1
        d.TypicalList_ClickEvent(d.TypicalList, EventArgs.Empty)
        d.Dimen.set_TextMatrix(2, 1, "0.3")
        d.Dimen.set_TextMatrix(3, 1, "2")
        d.Dimen.set_TextMatrix(4, 1, "0.5")
        d.okbutton1.PerformClick()
        Return d
    End Function

    <Fact>
    Public Sub WallsListNewAddsNumberedWallsWithTheColumnsThePrototypeLacks()
        Session.Run(Sub()
                        Dim a() As String = NewWall(), b() As String = NewWall()
                        Assert.Equal("w" & Val(Mid(a(0), 2)) + 1, b(0))
                        Assert.Equal("Wall" & Mid(b(0), 2), b(1))
                        Dim cols As IEnumerable(Of String) = Session.Rows(".rod", "pragma table_info(wallslist)").Select(Function(c) c(1).ToLower())
                        Assert.Empty({"road", "walltype", "prefix", "firstturn"}.Except(cols))
                        Assert.Single(Session.Rows(".rod", "select name from sqlite_master where name = '" & b(0) & "WALLnames'"))
                        Dim g As SDFGrid.SDFlexGrid = Session.Panel(Of WallsListA)().WallsGrid
                        Assert.Contains(Enumerable.Range(1, g.Rows - 1), Function(r) g.get_TextMatrix(r, 1) = b(0) And g.get_TextMatrix(r, 2) = b(1))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WallsListDeleteRemovesTheWallAndItsTables()
        Session.Run(Sub()
                        Dim w() As String = NewWall()
                        Dim l As WallsListA = Session.Panel(Of WallsListA)()
                        l.WallsGrid.Row = Enumerable.Range(1, l.WallsGrid.Rows - 1).First(Function(r) l.WallsGrid.get_TextMatrix(r, 1) = w(0))
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        l.Deletebutton.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select name from wallslist where name = '" & w(0) & "'"))
                        Assert.Empty(Session.Rows(".rod", "select name from sqlite_master where name = '" & w(0) & "WALLnames'"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WallsListFormat2SavesTheSidePrefixAndFirstNumber()
        Session.Run(Sub()
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        p.FormatWall = 1
                        GlobalParams.generalParam.writeparameters(p)
                        Try
                            Dim w() As String = NewWall()
                            Dim g As SDFGrid.SDFlexGrid = Session.Panel(Of WallsListA)().WallsGrid
                            Dim r As Integer = Enumerable.Range(1, g.Rows - 1).First(Function(k) g.get_TextMatrix(k, 1) = w(0))
                            g.set_TextMatrix(r, 4, "Left") : g.set_TextMatrix(r, 5, "T") : g.set_TextMatrix(r, 6, "3")
                            Session.Panel(Of WallsListA)().okbutton.PerformClick()
                            Assert.Equal({"-1", "T", "3"}, Session.Rows(".rod", "select walltype, prefix, firstturn from wallslist where name = '" & w(0) & "'")(0))
                        Finally
                            p.FormatWall = 0
                            GlobalParams.generalParam.writeparameters(p)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub HorizontalAlignmentSavesTheWallsIPsAndLength()
        Session.Run(Sub()
                        Dim w() As String = NewWall()
                        Session.Execute(ID_WALLS_HORIZONTAL_ALIGNMENT)
                        Dim h As WallHorzA = Session.Panel(Of WallHorzA)()
                        h.Wallselect.SelectedIndex = h.Wallselect.Items.IndexOf(w(1))
                        h.IPGrid.Rows = 3
                        h.IPGrid.set_TextMatrix(1, 1, "0") : h.IPGrid.set_TextMatrix(1, 2, "0")
                        h.IPGrid.set_TextMatrix(2, 1, "30") : h.IPGrid.set_TextMatrix(2, 2, "40")
                        h.okbutton.PerformClick()
                        Assert.Equal("50.00", h.dist2.Text)
                        Assert.Equal({"0 0", "30 40"}, Session.Rows(".rod", "select x, y from centerlines where road = '" & w(0) & "' order by indexput").Select(Function(r) Val(r(0)) & " " & Val(r(1))))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WallsVerticalAlignmentShowsTheWallAndSavesItsLevels()
        Session.Run(Sub()
                        Dim w() As String = WallLevels()
                        Assert.Equal("Walls Vertical Alignment", PanesRight.Title)
                        Assert.True(RoadsVAList.frWallsList.Visible)
                        Assert.Equal(w(0), Walls2.SpecialValue)
                        Assert.Equal({"0 105 100", "10 105 100"}, Session.Rows(".rod", "select st, walltop, wallbase from walldata where road = '" & w(0) & "' order by indexput").Select(Function(r) String.Join(" ", r.Select(Function(v) Val(v)))))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WallDxfDrawsTheWallLevels()
        Session.Run(Sub()
                        WallLevels()
                        Session.Execute(ID_WALLS_VERTICAL_DXF)
                        Dim s As RoadScale = Application.OpenForms.OfType(Of RoadScale)().First()
                        Dim name As String = s.txtFile.Text
                        s.okbutton.PerformClick()
                        Dim dxf As String = File.ReadAllText(name)
                        Assert.Contains("walltop", dxf)
                        Assert.Contains("T105.00 B100.00", dxf)
                    End Sub)
    End Sub

    <Theory>
    <InlineData("Erase_button")>
    <InlineData("Erase_All")>
    Public Sub DimensionsApplyStoresTheTypicalAndEraseRemovesIt(ByVal button As String)
        Session.Run(Sub()
                        Dim d As Dimensions_frm = Dimensioned(NewWall()(1))
                        Dim id As String = d.TypicalList.get_TextMatrix(1, 5), w As String = Walls2.SpecialValue
                        Assert.Equal({"0", "10", id}, Session.Rows(".rod", "select st, st2, secindex from " & w & "WALLnames")(0))
                        Dim dims() As String = Session.Rows(".rod", "select * from walldimen where wall = '" & w & "' and st = '" & id & "'")(0)
                        Assert.Equal({"0.3", "2", "0.5"}, dims.Skip(1).Take(3).Select(Function(v) Trim(Left(v, 20))))
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        If button = "Erase_All" Then d.Erase_All.PerformClick() Else d.Erase_button.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select * from walldimen where wall = '" & w & "'"))
                        Assert.Empty(Session.Rows(".rod", "select * from " & w & "WALLnames"))
                        d.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub QuantitiesGiveLengthHeightFaceAndConcreteOfEachTypical()
        Session.Run(Sub()
                        Dim w() As String = WallLevels()
                        Dim d As Dimensions_frm = Dimensioned(w(1))
                        Dim id As String = d.TypicalList.get_TextMatrix(1, 5)
                        d.Close()
                        Session.Execute(ID_WALLS_QUANTITIES)
                        Dim q As WallQuantA = Session.Panel(Of WallQuantA)()
                        q.Wallselect.SelectedIndex = q.Wallselect.Items.IndexOf(w(1))
                        Assert.Equal(id & "|0.00|10.00|10.00|5.00|50.00|23.50", String.Join("|", Enumerable.Range(0, 7).Select(Function(k) q.QuantGrid.get_TextMatrix(1, k))))
                    End Sub)
    End Sub

    ''' <summary>A road (RoadsTests.Alignment) in the culverts pane with the culvert station 50, area 100 du., i 60 mm/hr, t 15 min, C 0.4, applied.</summary>
    Friend Shared Function Culverts() As RoadCulverts
        RoadsTests.Alignment("").okbutton.PerformClick()
        Session.Execute(ID_ROADS_CULVERTS)
        Dim c As RoadCulverts = Session.Panel(Of RoadCulverts)()
        c.Roadselect.SelectedIndex = c.Roadselect.Items.Count - 1
        c.Coof.Text = "0.4"
        c.ComputeFreq.Checked = False
        c.CulvertsList.Rows = 3
        For k As Integer = 1 To 4
            c.CulvertsList.set_TextMatrix(1, k, {"50", "100", "60", "15"}(k - 1))
        Next
        c.cmdApplyCulverts.PerformClick()
        Return c
    End Function

    <Fact>
    Public Sub CulvertsGiveTheFlowAndPipeOptionsInTheDrawingAndReport()
        Session.Run(Sub()
                        Dim c As RoadCulverts = Culverts()
                        Assert.Equal({"1 x D80", "2 x D60"}, Session.Rows(".rod", "select Dimensions from RoadCulverts where RoadId = '" & ROADS.Globalvalue & "' order by rowid").Select(Function(r) r(0)))
                        Dim layer As Integer = RoadsLayer + c.Roadselect.SelectedIndex * Rod_Lr + 37
                        Assert.Contains("Q=0.667 m3/s 1 x D80", File.ReadAllText(Session.ProjectFile(".l" & layer)))
                        Session.Answer("Report", Sub(f) f.Close())
                        Session.Click(c.ToolCulverts.Items("report"))
                        Assert.Contains(File.ReadAllLines(Session.ProjectFile(".erp")), Function(l) l.Contains("0.667") And l.EndsWith("1 x D80, 2 x D60"))
                        ' A second culvert at the same station, area 50 du. (0.333 m3/s, one D60), keeps its own dimensions when the road's
                        ' culverts are loaded again.
                        c.CulvertsList.Rows = 4
                        For k As Integer = 1 To 4
                            c.CulvertsList.set_TextMatrix(2, k, {"50", "50", "60", "15"}(k - 1))
                        Next
                        c.cmdApplyCulverts.PerformClick()
                        Dim loaded As ROADS.rCulverts
                        loaded.Initialize()
                        For k As Integer = 0 To 50
                            loaded.CulvertsArray(k).Initialize()
                        Next
                        ROADS.GetRoadCulverts(ROADS.Globalvalue, loaded)
                        Assert.Equal(2, CInt(loaded.num))
                        Assert.Equal({"1 x D80", "2 x D60"}, loaded.CulvertsArray(1).Dimensions.Where(Function(d) d <> ""))
                        Assert.Equal({"1 x D60"}, loaded.CulvertsArray(2).Dimensions.Where(Function(d) d <> ""))
                    End Sub)
    End Sub

    <Fact>
    Public Sub CulvertsDeleteAllLeavesTheRoadWithoutCulvertsOnClose()
        Session.Run(Sub()
                        Dim c As RoadCulverts = Culverts()
                        Dim road As String = ROADS.Globalvalue
                        ' Going into the road box (which stores the grid) and closing keeps the culvert.
                        GetType(RoadCulverts).GetMethod("Roadselect_Enter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {c.Roadselect, EventArgs.Empty})
                        c.Exitbutton.PerformClick()
                        Assert.Single(Session.Rows(".rod", "select distinct Station from RoadCulverts where RoadId = '" & road & "'"))
                        Session.Execute(ID_ROADS_CULVERTS)
                        c = Session.Panel(Of RoadCulverts)()
                        Assert.Equal("50", c.CulvertsList.get_TextMatrix(1, 1))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(c.ToolCulverts.Items("deleteb"))
                        Assert.Equal(2, c.CulvertsList.Rows)
                        c.Exitbutton.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select * from RoadCulverts where RoadId = '" & road & "'"))
                    End Sub)
    End Sub
    ''' <summary>The pointer over the section drawing shows the elevation a click there writes: drawing Y + Wbas2.</summary>
    <Fact>
    Public Sub DimensionsShowTheElevationUnderThePointer()
        Session.Run(Sub()
                        Dim d As Dimensions_frm = Dimensioned(NewWall()(1))
                        GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d.Pic, {New MouseEventArgs(MouseButtons.None, 0, 10, 20, 0)})
                        Assert.EndsWith(", Elevation: " & makestring(d.Pic.IntToRealY(20) + Walls.Wbas2, False), d.CoordCross.Text)
                        d.Close()
                    End Sub)
    End Sub
    ''' <summary>Switch view (button 33) on a typical when wall.dxf is not there yet: the section is drawn into wall.dxf.</summary>
    <Fact>
    Public Sub SwitchViewDrawsTheSectionWhenWallDxfIsMissing()
        Session.Run(Sub()
                        Dim d As Dimensions_frm = Dimensioned(NewWall()(1))
                        Dim dxf As String = AppPath & "\wall.dxf"
                        If File.Exists(dxf) Then File.Delete(dxf)
                        Dim e As New AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent(New XtremeCommandBars.CommandBarButton With {.Id = 33})
                        GetType(Dimensions_frm).GetMethod("CommandBars1_Execute", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, New Object() {d.CommandBars1, e})
                        Assert.True(File.Exists(dxf))
                        d.Close()
                    End Sub)
    End Sub
End Class

Imports Alrevan
Imports System.Text.RegularExpressions

''' <summary>Pipelines: the pipelines list and the reports, on the project's .pip database.</summary>
Public Class PipesTests

    ''' <summary>Adds a pipeline of the type through the Pipelines List pane; gives its id.</summary>
    Private Shared Function NewPipeline(ByVal name As String, ByVal type As String) As String
        Session.Execute(ID_PIPELINES_PIPELINES_LIST)
        Dim list As PipesList_frm = Session.Panel(Of PipesList_frm)()
        Dim row As Integer = Enumerable.Range(1, list.listpipes.Rows - 1).First(Function(r) list.listpipes.TextMatrix(r, 0) = "")
        If row = list.listpipes.Rows - 1 Then list.listpipes.AddItem("")
        list.listpipes.TextMatrix(row, 0) = name
        list.listpipes.TextMatrix(row, 1) = type
        list.btnOk.PerformClick()
        Return Session.Rows(".pip", "select pipes_id from pipes_list where pipes_name = '" & name & "'").Single()(0)
    End Function

    ''' <summary>A pipeline name of its own: the prefix and five random letters.</summary>
    Private Shared Function UniqueName(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 5)
    End Function

    <Fact>
    Public Sub PipelinesListStoresNamesTypesAndNewIds()
        Session.Run(Sub()
                        Dim a As String = NewPipeline(UniqueName("S"), "Sewage")
                        Dim b As String = NewPipeline(UniqueName("W"), "Water Supply")
                        Assert.Equal(Val(a) + 1, Val(b))
                        Assert.Equal({"0", "Round"}, Session.Rows(".pip", "select pipes_type, pipes_profile from pipes_list where pipes_id = " & a).Single())
                        Assert.Equal({"2", "Round"}, Session.Rows(".pip", "select pipes_type, pipes_profile from pipes_list where pipes_id = " & b).Single())
                    End Sub)
    End Sub

    <Fact>
    Public Sub ManholesReportGivesTheDepthsUnderTheGround()
        Session.Run(Sub()
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, ground, il_lt, slope, diameter) values " &
                                        "(" & id & ", 'M2', 50, 102.5, '99.5', 1, 200), (" & id & ", 'M1', 0, 102, '100', null, 200)")
                        Session.Execute(ID_PIPELINES_REPORTS)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        For i As Integer = 0 To r.listPipes.Items.Count - 1
                            r.listPipes.SetItemChecked(i, CStr(r.listPipes.Items(i)) = name)
                        Next
                        r.Reportbutton.PerformClick()
                        Dim rows() As String = File.ReadAllLines(Session.ProjectFile(".erp"))
                        Assert.Equal({"M1", "0.00", "102.00", "100.000", "2.00"}, rows.First(Function(l) l.Trim().StartsWith("M1 ")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(5))
                        Assert.Equal({"M2", "50.00", "102.50", "99.500", "3.00", "1.00"}, rows.First(Function(l) l.Trim().StartsWith("M2 ")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(6))
                    End Sub)
    End Sub
    ''' <summary>The Layout pane on the pipeline: the manholes (name, station, x, y) typed in its grid, then Apply.</summary>
    Private Shared Function Layout(ByVal name As String, ByVal ParamArray manholes()() As String) As Pipes_horizontalA
        Session.Execute(ID_PIPELINES_LAYOUT)
        Dim h As Pipes_horizontalA = Session.Panel(Of Pipes_horizontalA)()
        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(name)
        h.listmanholes.Rows = manholes.Length + 2
        For r As Integer = 1 To manholes.Length
            For Each c As Integer() In {New Integer() {1, 0}, New Integer() {2, 1}, New Integer() {4, 2}, New Integer() {5, 3}}
                h.listmanholes.set_TextMatrix(r, c(0), manholes(r - 1)(c(1)))
            Next
        Next
        h.okbutton.PerformClick()
        Return h
    End Function

    ''' <summary>A new sewage pipeline whose layout holds M1 (station 0 at 10, 10), M2 (50 at 40, 50) and M3 (150 at 100, 130); id gives its pipes_id.</summary>
    Private Shared Function SewerM1M2M3(ByRef id As String) As Pipes_horizontalA
        Dim name As String = UniqueName("S")
        id = NewPipeline(name, "Sewage")
        Return Layout(name, {"M1", "0", "10", "10"}, {"M2", "50", "40", "50"}, {"M3", "150", "100", "130"})
    End Function

    <Fact>
    Public Sub LayoutApplyStoresTheManholesAndDrawsTheirBlocks()
        Session.Run(Sub()
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Dim h As Pipes_horizontalA = Layout(name, {"M1", "0", "10", "10"}, {"M2", "50", "40", "50"}, {"M3", "150", "100", "130"})
                        Assert.Equal({"M1 0 10 10", "M2 50 40 50", "M3 150 100 130"}, Session.Rows(".pip", "select manholes_name, manholes_st, manholes_x, manholes_y from manholes where pipes_id = " & id & " order by manholes_st").Select(Function(r) String.Join(" ", r)))
                        ' The sewage manholes layer file ends with a manhole block at each (the pipelines in id order).
                        Dim dxf As String = String.Join("|", File.ReadAllLines(project & ".l" & LayersName("Sewage_manholes")))
                        Dim blocks As List(Of String) = Regex.Matches(dxf, "MANHOLESBLOCK\|10\|([^|]+)\|20\|([^|]+)").Cast(Of Match).Select(Function(m) m.Groups(1).Value & "," & m.Groups(2).Value).ToList()
                        Assert.Equal({"10,10", "40,50", "100,130"}, blocks.Skip(blocks.Count - 3))
                        ' Export to IFC lists the pipeline under its type.
                        Dim listed As String = Nothing
                        Session.Answer("", Sub(f)
                                               Dim tree As TreeView = f.Controls(0).Controls.OfType(Of TreeView).Single()
                                               listed = String.Join(",", tree.Nodes(1).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                               f.Close()
                                           End Sub)
                        Session.Click(h.ToolPipes_Horizontal.Items("update"))
                        Assert.Contains(name, listed)
                        ' A water pipeline after it: the sewage layer files, left for the water ones, still end with the closing pairs.
                        Dim water As String = UniqueName("W")
                        NewPipeline(water, "Water Supply")
                        Layout(water, {"W1", "0", "0", "0"}, {"W2", "100", "80", "60"})
                        Dim lines() As String = File.ReadAllLines(project & ".l" & LayersName("Sewage_manholes"))
                        Assert.Equal({"0", "ENDSEC", "0", "EOF"}, lines.Skip(lines.Length - 4))
                    End Sub)
    End Sub
    <Fact>
    Public Sub LayoutPickModeNamesAndStationsThePickedManholes()
        Session.Run(Sub()
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Dim cables As String = UniqueName("C")
                        NewPipeline(cables, "Cables")
                        Dim h As Pipes_horizontalA = Layout(name)
                        AcadStub.Input.Clear()
                        AcadStub.Input.Add(New Double() {100, 100, 0}, New Double() {130, 140, 0}, New Double() {190, 220, 0})
                        h.modebox.SelectedIndex = 2
                        EarthworksTests.Settle()
                        h.okbutton.PerformClick()
                        ' Named MN and the next numbers; stations 0, 50 and 50 + 100.
                        Dim rows As List(Of String()) = Session.Rows(".pip", "select manholes_coor, manholes_st, manholes_x, manholes_y from manholes where pipes_id = " & id & " order by manholes_st")
                        Dim n As Integer = Val(Mid(rows(0)(0), 3))
                        Assert.Equal({"MN" & n & " 0 100 100", "MN" & n + 1 & " 50 130 140", "MN" & n + 2 & " 150 190 220"}, rows.Select(Function(r) String.Join(" ", r)))
                        ' A cable line along (0,0)-(100,0): the first manhole picked in its empty Cables grid stays, with its station.
                        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(cables)
                        h.GridRoad.Rows = 4
                        h.GridRoad.set_TextMatrix(1, 0, "B1") : h.GridRoad.set_TextMatrix(1, 3, "0") : h.GridRoad.set_TextMatrix(1, 4, "0")
                        h.GridRoad.set_TextMatrix(2, 0, "B2") : h.GridRoad.set_TextMatrix(2, 3, "100") : h.GridRoad.set_TextMatrix(2, 4, "0")
                        h.Combo2.SelectedIndex = 1
                        h.Insertion.CheckState = CheckState.Unchecked
                        AcadStub.Input.Clear()
                        AcadStub.Input.Add(New Double() {30, 4, 0})
                        h.modeboxcab.SelectedIndex = 1
                        EarthworksTests.Settle()
                        Assert.Equal({"30.00", "30", "4"}, {2, 5, 6}.Select(Function(c) h.Cablemanholes.get_TextMatrix(1, c)))
                        ' Back to its IP view and OK, B2 named as the last design point: the line keeps B1 and B2 through the saves, B2 at that point.
                        Dpontslist.Add(New MyTopo.TDpoints With {.name = "B2", .x = "100", .y = "10", .z = ""})
                        h.Combo2.SelectedIndex = 0
                        h.okbutton.PerformClick()
                        Dpontslist.RemoveAt(Dpontslist.Count - 1)
                        Assert.Equal({"B1 0 0", "B2 100 10"}, Session.Rows(".pip", "select ip, center_x, center_y from cables_center where pipes_id = (select pipes_id from pipes_list where pipes_name = '" & cables & "') order by ip").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    <Fact>
    Public Sub ComputeWaterCoordinatesPutsADesignPointAtEveryStationInterval()
        Session.Run(Sub()
                        Dim name As String = UniqueName("W")
                        Dim id As String = NewPipeline(name, "Water Supply")
                        Session.Sql(".pip", "update pipes_list set DistBetweenStations = 25 where pipes_id = " & id)
                        Session.Execute(ID_DESIGN_COORDINATES)
                        Dim h As Pipes_horizontalA = Layout(name, {"W1", "0", "0", "0"}, {"W2", "100", "80", "60"})
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        Session.Click(h.ToolPipes_Horizontal.Items("Compute"))
                        ' Every 25 m of the 100 m from (0,0) to (80,60).
                        Assert.Equal({"0 0", "20 15", "40 30", "60 45", "80 60"}, Dpontslist.Skip(Dpontslist.Count - 5).Select(Function(p) Val(p.x) & " " & Val(p.y)))
                    End Sub)
    End Sub
    <Fact>
    Public Sub CrossingsFindTheDrawnLineAndItsClearanceOverThePipe()
        Session.Run(Sub()
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, manholes_x, manholes_y, il_lt) values " &
                                        "(" & id & ", 'M1', 0, 10, 0, '99'), (" & id & ", 'M2', 100, 110, 0, '98')")
                        acadapp.ActiveDocument.Layers.Add("UTIL")
                        Dim line As Object = acadapp.ActiveDocument.ModelSpace.AddLine(New Double() {50, -10, 97}, New Double() {50, 10, 97})
                        line.Layer = "UTIL"
                        Session.Execute(ID_PIPELINES_CROSSINGS)
                        Dim c As Pipes_crossingsA = Session.Panel(Of Pipes_crossingsA)()
                        c.Combo1.SelectedIndex = c.Combo1.Items.IndexOf(name)
                        c.Filterbutton.PerformClick()
                        EditFilt.LayesList.SetSelected(EditFilt.LayesList.Items.IndexOf("UTIL"), True)
                        EditFilt.type1.SetSelected(2, True)
                        EditFilt.Allbutton.PerformClick()
                        line.Delete()
                        Assert.Equal({"40.00", "97.000"}, {c.listcross.get_TextMatrix(1, 0), c.listcross.get_TextMatrix(1, 1)})
                        ' A water line: the crossing types give its minimum clearance.
                        Session.Answer(" Options", Sub(f)
                                                       Dim t As Crossings_status = DirectCast(f, Crossings_status)
                                                       t.CrossType.Rows = 3
                                                       t.CrossType.set_TextMatrix(1, 0, "W") : t.CrossType.set_TextMatrix(1, 1, "Water") : t.CrossType.set_TextMatrix(1, 2, "0.5")
                                                       t.okbutton.PerformClick()
                                                   End Sub)
                        c.Typesbutton.PerformClick()
                        c.listcross.set_TextMatrix(1, 3, "W")
                        c.okbutton.PerformClick()
                        Assert.Equal({"40", "97", "-1.6", "W", "0.5"}, Session.Rows(".pip", "select station, i_l, round(dh, 2), type, cross_min from crossings where pipes_id = " & id).Single())
                    End Sub)
    End Sub
    ''' <summary>A new sewer of manholes M1, M2, M3 at stations 0, 50, 100 (x, x + 50, x + 100 on y = 0) over the ground 102.30, 101.80, 101.00, M1's invert 100.00, open in the Sections form.</summary>
    Private Shared Function Sections(ByRef id As String, Optional ByVal type As String = "Sewage", Optional ByVal x As Integer = 10) As PipesSectionsAcad_frm
        Dim name As String = UniqueName("S")
        id = NewPipeline(name, type)
        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, manholes_x, manholes_y, ground, il_lt) values " &
                        "(" & id & ", 'M1', 0, " & x & ", 0, 102.3, '100'), (" & id & ", 'M2', 50, " & x + 50 & ", 0, 101.8, null), (" & id & ", 'M3', 100, " & x + 100 & ", 0, 101, null)")
        Dim s As PipesSectionsAcad_frm = Global.Alrevan.My.MyProject.Forms.PipesSectionsAcad_frm
        ' The form reads the pipelines when it opens: one left open by a failed test is left by its Exit first.
        If isPipesSectionsFormLoad Then s.btnExit.PerformClick()
        Session.Execute(ID_PIPELINES_SECTIONS)
        ' The form's timer waits for its own CAD, then enables the form and shows the pipeline it had.
        Dim limit As Date = Now.AddSeconds(10)
        Do While s.AutocadLoadTimer.Enabled And Now < limit
            Application.DoEvents()
        Loop
        s.cmbPipelineName.SelectedIndex = s.cmbPipelineName.Items.IndexOf(name)
        Return s
    End Function

    ''' <summary>Types the slope -1% into M2 and M3 of the Sections grid, as a user does: cell by cell, then leaving the column.</summary>
    Private Shared Sub SlopesDown(ByVal g As SDFGrid.SDFlexGrid)
        For r As Integer = 2 To 3
            g.Row = r : g.Col = 7
            g.set_TextMatrix(r, 7, "-1")
        Next
        g.Col = 1
    End Sub

    <Fact>
    Public Sub SectionsCarryTheSlopesDownToInvertsDepthsAndSizes()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        ' No surface under the pipeline: Apply, then leaving the form, keeps the manholes' ground.
                        Dim s As PipesSectionsAcad_frm = Sections(id, , 100010)
                        Dim g As SDFGrid.SDFlexGrid = s.listmanholes
                        SlopesDown(g)
                        Assert.Equal({100, 99.5, 99}, Enumerable.Range(1, 3).Select(Function(r) Math.Round(Val(g.get_TextMatrix(r, 4)), 3)))
                        Assert.Equal({2.3, 2.3, 2}, Enumerable.Range(1, 3).Select(Function(r) Math.Round(Val(g.get_TextMatrix(r, 6)), 3)))
                        ' Size: the round manhole of each depth (to 2 m 100, to 3 m 125).
                        Session.Click(s.Toolbar_Vertical_Right.Items("S"))
                        s.btnOk.PerformClick()
                        s.btnExit.PerformClick()
                        Assert.Equal({"100 *125 102.3", "99.5 *125 101.8", "99 *100 101"}, Session.Rows(".pip", "select il_lt, size, ground from manholes where pipes_id = " & id & " order by manholes_st").Select(Function(r) String.Join(" ", r)))
                        ' Nor is a design taken: Get design leaves gaps (-5000) every 10 m.
                        s = Sections(id, , 100010)
                        Session.Click(s.toolbarVerticalLeft.Items("GetD"))
                        s.btnExit.PerformClick()
                        Assert.Equal({"-5000"}, Session.Rows(".pip", "select distinct elevation from designed_ground where pipes_id = " & id).Select(Function(r) r(0)))
                    End Sub)
    End Sub
    <Fact>
    Public Sub AutoDesignKeepsTheDepthAndTheSlopeOfItsRange()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        ' The range 0 to 100: depth 1.5, slope 0.5%.
                        Session.Answer("Pipes stations", Sub(f)
                                                             Dim r As Pipes_designRange = DirectCast(f, Pipes_designRange)
                                                             r.Stlist.Rows = 3
                                                             For Each c As String() In {New String() {"0", "0"}, New String() {"1", "1.5"}, New String() {"2", "100"}, New String() {"3", "0.5"}}
                                                                 r.Stlist.set_TextMatrix(1, CInt(c(0)), c(1))
                                                             Next
                                                             r.okbutton.PerformClick()
                                                         End Sub)
                        Session.Click(s.Toolbar_Vertical_Right.Items("D"))
                        Assert.Equal({100.8, 100.3, 99.5}, Enumerable.Range(1, 3).Select(Function(r) Math.Round(Val(s.listmanholes.get_TextMatrix(r, 4)), 3)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub SectionsToolbarWritesTheLongSectionDxfAndPlotsIt()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        Session.Answer(" Sections DXF output", Sub(f) DirectCast(f, PipesDXF).okbutton.PerformClick())
                        Session.Execute(ID_GENERAL_Dxfout_pipe)
                        Dim lines() As String = File.ReadAllLines(project & "_sections.dxf")
                        Dim texts As List(Of String) = Enumerable.Range(0, lines.Length - 1).Where(Function(i) lines(i) = "1").Select(Function(i) lines(i + 1)).ToList()
                        Assert.Equal("Datum 98.00|Ground|102.30|101.80|101.00|Invert|100.000|Depth|2.30|Slope (%)|Station|0.00|50.00|100.00|Name|M1|M2|M3", String.Join("|", texts))
                        Session.Answer(" Print sections", Sub(f) DirectCast(f, PipesDXF).okbutton.PerformClick())
                        Session.Execute(ID_GENERAL_Print_pipe)
                        Assert.Contains("_plot" & vbCr, CType(s.docPs.Commands, IEnumerable(Of String)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub PipeLengthsReportCountsAsStandardTheFirstPipeWithoutAMaterial()
        Session.Run(Sub()
                        Dim id As String = NewPipeline(UniqueName("D"), "Drainage")
                        ' No material on any manhole: the pipes of 315 (0 to 40) and 250 (40 to 100) are Standard.
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, diameter) values " &
                                        "(" & id & ", 'M1', 0, 315), (" & id & ", 'M2', 40, 250), (" & id & ", 'M3', 100, null)")
                        Session.Execute(ID_PIPELINES_REPORTS)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        r.cmbType.SelectedIndex = 1
                        r.cmbReport.SelectedIndex = 2
                        r.Reportbutton.PerformClick()
                        ' The pipes go again: the lengths report of the next tests would list them.
                        Session.Sql(".pip", "delete from manholes where pipes_id = " & id)
                        Dim rows As List(Of String) = File.ReadAllLines(Session.ProjectFile(".erp")).ToList()
                        Dim standard = rows.Skip(rows.IndexOf("  Standard pipes") + 1).TakeWhile(Function(l) l <> "").Select(Function(l) l.Split("|"c))
                        Assert.Contains({"315.00", "40.00"}, standard.Where(Function(f) f.Length > 3).Select(Function(f) {f(2).Trim(), f(3).Trim()}))
                    End Sub)
    End Sub
    <Fact>
    Public Sub PipeLengthsReportSumsThePipesOfEachDiameter()
        Session.Run(Sub()
                        Dim id As String = NewPipeline(UniqueName("D"), "Drainage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, diameter, manholes_material) values " &
                                        "(" & id & ", 'M1', 0, 300, 'PVC'), (" & id & ", 'M2', 50, 200, 'PVC'), (" & id & ", 'M3', 150, 200, 'PVC'), (" & id & ", 'M4', 170, null, 'PVC')")
                        Session.Execute(ID_PIPELINES_REPORTS)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        r.cmbType.SelectedIndex = 1
                        r.cmbReport.SelectedIndex = 2
                        r.Reportbutton.PerformClick()
                        Dim rows() As String = File.ReadAllLines(Session.ProjectFile(".erp"))
                        Assert.Equal("  PVC pipes", rows(1))
                        Assert.Equal({"|1      |200.00           |120.00      |", "|2      |300.00           |50.00       |"}, rows.Where(Function(l) l.StartsWith("|1 ") Or l.StartsWith("|2 ")))
                        ' In Hebrew the report reads its own template, Lpipe-heb.prt, which is not there: the report ends, and no report is shown.
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Dim lang As Short = p.lang
                        p.lang = 1
                        GlobalParams.generalParam.writeparameters(p)
                        Try
                            File.Delete(Session.ProjectFile(".erp"))
                            r.Reportbutton.PerformClick()
                            Assert.Equal("", r.txtReport.Text)
                        Finally
                            p.lang = lang
                            GlobalParams.generalParam.writeparameters(p)
                        End Try
                    End Sub)
    End Sub
    <Fact>
    Public Sub PipeLengthsReportSumsTheRectangularPipesOfEachSize()
        Session.Run(Sub()
                        Dim id As String = NewPipeline(UniqueName("D"), "Drainage")
                        Session.Sql(".pip", "update pipes_list set pipes_profile = 'Rect.' where pipes_id = " & id)
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, profile_size) values " &
                                        "(" & id & ", 'M1', 0, '100x50'), (" & id & ", 'M2', 50, '100x50'), (" & id & ", 'M3', 150, '200x50'), (" & id & ", 'M4', 170, null)")
                        Session.Execute(ID_PIPELINES_REPORTS)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        r.cmbType.SelectedIndex = 1
                        r.cmbReport.SelectedIndex = 2
                        r.Reportbutton.PerformClick()
                        ' The pipeline goes again: the lengths report of the next tests would list it.
                        Session.Sql(".pip", "delete from manholes where pipes_id = " & id)
                        Session.Sql(".pip", "update pipes_list set pipes_profile = 'Round' where pipes_id = " & id)
                        Dim rows As List(Of String) = File.ReadAllLines(Session.ProjectFile(".erp")).ToList()
                        Dim rect = rows.Skip(rows.IndexOf("  Rect. pipes") + 1).Select(Function(l) l.Split("|"c)).Where(Function(f) f.Length > 3).Select(Function(f) {f(2).Trim(), f(3).Trim()})
                        Assert.Equal({New String() {"100x50", "150.00"}, New String() {"200x50", "20.00"}}, rect.Where(Function(f) f(0).Contains("x")))
                    End Sub)
    End Sub
    <Fact>
    Public Sub UnitsControlKeepsTheUnitOfEachTypesSizes()
        Session.Run(Sub()
                        Session.Execute(ID_PIPELINES_PIPELINES_LIST)
                        ' Cables, wall thickness: the last row.
                        Session.Answer(" Units control", Sub(f)
                                                             Dim u As PipesListUnitsControl = DirectCast(f, PipesListUnitsControl)
                                                             u.listUnits.set_TextMatrix(u.listUnits.Rows - 1, 2, "Inches")
                                                             u.okbutton.PerformClick()
                                                         End Sub)
                        Session.Click(Session.Panel(Of PipesList_frm)().ToolPipes_list.Items("UnitsControl"))
                        Assert.Equal("Inches", Session.Rows(".pip", "select unit from Units where pipelinesType = 'Cables' and unitType = 'WallThickness'").Single()(0))
                        Assert.Equal("Inches", pipes.GetDiamUnitByPipeType(3, GlobalEnums.UnitType.WallThickness))
                    End Sub)
    End Sub
    <Fact>
    Public Sub SleevesAddedInSectionsAreTotalledInTheQuantitiesReport()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        Dim s As PipesSectionsAcad_frm = Sections(id)
                        Dim name As String = s.cmbPipelineName.Text
                        ' One sleeve from 10 to 30, diameter 400, steel.
                        Session.Answer(" Sleeves - " & name, Sub(f)
                                                                  Dim v As PipesSectionsSleeves = DirectCast(f, PipesSectionsSleeves)
                                                                  For Each c As String() In {New String() {"0", "10"}, New String() {"1", "30"}, New String() {"2", "400"}, New String() {"3", "10"}, New String() {"4", "Steel"}}
                                                                      v.listSleeves.set_TextMatrix(1, CInt(c(0)), c(1))
                                                                  Next
                                                                  v.okbutton.PerformClick()
                                                              End Sub)
                        Session.Click(s.Toolbar_Vertical_Right.Items("btnSleeves"))
                        s.btnExit.PerformClick()
                        ' Pipes of 200 in PVC, set after the form (leaving it writes its grid back).
                        Session.Sql(".pip", "update manholes set diameter = 200, manholes_material = 'PVC' where pipes_id = " & id)
                        Session.Execute(ID_PIPELINES_REPORTS)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        For i As Integer = 0 To r.listPipes.Items.Count - 1
                            r.listPipes.SetItemChecked(i, CStr(r.listPipes.Items(i)) = name)
                        Next
                        r.cmbReport.SelectedIndex = 1
                        r.txtDepths.Text = "2;3"
                        r.Reportbutton.PerformClick()
                        Dim rows As List(Of String) = File.ReadAllLines(Session.ProjectFile(".erp")).ToList()
                        Dim Fields = Function(i As Integer) rows(i).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Assert.Equal({"200", "100.00"}, Fields(rows.IndexOf("  Material: PVC") + 2).Take(2))
                        Assert.Equal({"400", "20.00"}, Fields(rows.IndexOf("  Sleeves by diameter") + 1))
                    End Sub)
    End Sub
    ''' <summary>The quantities report (cmbReport 1) of the named pipelines of the type at cmbType's index, as the lines of project.erp.</summary>
    Private Shared Function QuantitiesReport(ByVal type As Integer, ByVal ParamArray names() As String) As List(Of String)
        Session.Execute(ID_PIPELINES_REPORTS)
        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
        r.cmbType.SelectedIndex = type
        For i As Integer = 0 To r.listPipes.Items.Count - 1
            r.listPipes.SetItemChecked(i, names.Contains(CStr(r.listPipes.Items(i))))
        Next
        r.cmbReport.SelectedIndex = 1
        r.Reportbutton.PerformClick()
        Return File.ReadAllLines(Session.ProjectFile(".erp")).ToList()
    End Function

    ''' <summary>The drops of the quantities report of two new sewage pipelines a and b (drops from 0.5 m counted), with the manholes the given values make of their ids.</summary>
    Private Shared Function DropsReport(ByVal manholes As Func(Of String, String, String)) As List(Of String)
        Dim names() As String = {UniqueName("S"), UniqueName("S")}
        Dim a As String = NewPipeline(names(0), "Sewage"), b As String = NewPipeline(names(1), "Sewage")
        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, diameter, il_rt) values " & manholes(a, b))
        Session.Sql(".pip", "insert into pipes_types (pipes_type, external_drop) values ('Sewage', 50)")
        Try
            Dim rows As List(Of String) = QuantitiesReport(0, names)
            Return rows.Skip(rows.FindIndex(Function(l) l.StartsWith("  Drops: "))).Select(Function(l) String.Join(" ", l.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToList()
        Finally
            Session.Sql(".pip", "delete from pipes_types where pipes_type = 'Sewage'")
        End Try
    End Function
    <Fact>
    Public Sub QuantitiesReportListsMoreThanTwentyMaterials()
        Session.Run(Sub()
                        Dim name As String = UniqueName("D")
                        Dim id As String = NewPipeline(name, "Drainage")
                        ' 22 manholes 10 m apart: 21 pipes of 200, each of a material of its own (A1 to A21).
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, diameter, manholes_material) values " &
                                        String.Join(", ", Enumerable.Range(1, 22).Select(Function(i) "(" & id & ", 'M" & i & "', " & (i - 1) * 10 & ", 200, 'A" & Math.Min(i, 21) & "')")))
                        Dim rows As List(Of String) = QuantitiesReport(1, name)
                        Assert.Equal({"200", "10.00"}, rows(rows.IndexOf("  Material: A21") + 2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(2))
                    End Sub)
    End Sub
    <Fact>
    Public Sub QuantitiesReportCountsDropsUnderTheirOwnDiameters()
        Session.Run(Sub()
                        ' Five manholes on a, three on b, whose M2 drops 3 m: b is shorter than a.
                        Assert.Equal({"Drops: 1", "200 <=3.00: 1"}, DropsReport(Function(a, b) String.Join(", ", Enumerable.Range(0, 5).Select(Function(i) "(" & a & ", 'M" & i & "', " & i * 10 & ", 200, null)")) &
                                                                                               ", (" & b & ", 'M1', 0, 200, null), (" & b & ", 'M2', 10, 200, '3'), (" & b & ", 'M3', 20, 200, null)").Take(2))
                        ' Three manholes on each; M1 and M2 drop 1 m, on pipes of 200 and 300, then of 400 and 500.
                        Assert.Equal({"Drops: 4", "200 <=1.00: 1", "300 <=1.00: 1", "400 <=1.00: 1", "500 <=1.00: 1"}, DropsReport(Function(a, b) "(" & a & ", 'M1', 0, 200, '1'), (" & a & ", 'M2', 10, 300, '1'), (" & a & ", 'M3', 20, null, null), " &
                                                                                                                                            "(" & b & ", 'M1', 0, 400, '1'), (" & b & ", 'M2', 10, 500, '1'), (" & b & ", 'M3', 20, null, null)").Take(5))
                    End Sub)
    End Sub
    <Fact>
    Public Sub WaterQuantitiesReportSumsAMaterialThatChangesMoreThanTwentyTimes()
        Session.Run(Sub()
                        Dim name As String = UniqueName("W")
                        Dim id As String = NewPipeline(name, "Water Supply")
                        ' 22 design points 10 m apart, in PVC and steel by turns: 21 changes of material.
                        Session.Sql(".pip", "insert into design (pipes_id, station, elevation, dh, diam, matName) values " &
                                        String.Join(", ", Enumerable.Range(0, 22).Select(Function(i) "(" & id & ", " & i * 10 & ", 100, 1.5, 100, '" & If(i Mod 2 = 0, "PVC", "Steel") & "')")))
                        Dim rows As List(Of String) = QuantitiesReport(2, name)
                        Dim Fields = Function(m As String) rows(rows.IndexOf("  Material: " & m) + 2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(2)
                        Assert.Equal({"100", "100.00"}, Fields("PVC"))
                        Assert.Equal({"100", "110.00"}, Fields("Steel"))
                    End Sub)
    End Sub
    ''' <summary>The fields of the first row of the material in a quantities report: diameter, length and the lengths of the depths.</summary>
    Private Shared Function MaterialRow(ByVal rows As List(Of String), ByVal material As String) As String()
        Return rows(rows.IndexOf("  Material: " & material) + 2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function
    <Fact>
    Public Sub WaterQuantitiesReportTakesTheGroundEveryTwentyMetresOnlyOfAPipelineMeasuredFartherApart()
        Session.Run(Sub()
                        Dim name As String = UniqueName("W")
                        Dim id As String = NewPipeline(name, "Water Supply")
                        ' Design points 50 m apart at level 100, PVC from 0 and steel from 100; the ground at 102, so 2 m deep.
                        Session.Sql(".pip", "insert into design (pipes_id, station, elevation, dh, diam, matName) values (" & id & ", 0, 100, 1.5, 100, 'PVC'), (" &
                                        id & ", 50, 100, 1.5, 100, null), (" & id & ", 100, 100, 1.5, 100, 'Steel'), (" & id & ", 150, 100, 1.5, 100, null)")
                        Session.Sql(".pip", "insert into existing_ground (pipes_id, ground_station, ground_elevation) values (" & id & ", 0, 102), (" & id & ", 150, 102)")
                        Dim rows As List(Of String) = QuantitiesReport(2, name)
                        Assert.Equal({"100", "100.00", "0.00", "100.00"}, MaterialRow(rows, "PVC").Take(4))
                        ' The points at 50 and 150 have no material: their pipes are of the material before them, once.
                        Assert.Equal({"100", "50.00"}, MaterialRow(rows, "Steel").Take(2))
                        ' Points 10 m apart, 2.5 m deep and no ground: the depths are the design's.
                        name = UniqueName("W")
                        id = NewPipeline(name, "Water Supply")
                        Session.Sql(".pip", "insert into design (pipes_id, station, elevation, dh, diam, matName) values " &
                                        String.Join(", ", Enumerable.Range(0, 4).Select(Function(i) "(" & id & ", " & i * 10 & ", 100, 2.5, 100, 'PVC')")))
                        Assert.Equal({"100", "30.00", "0.00", "0.00", "30.00"}, MaterialRow(QuantitiesReport(2, name), "PVC").Take(5))
                    End Sub)
    End Sub
    <Fact>
    Public Sub ReversePipelineTurnsTheManholesAroundAndRestationsThem()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        Dim h As Pipes_horizontalA = SewerM1M2M3(id)
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        Session.Click(h.ToolPipes_Horizontal.Items("reverse"))
                        ' The manholes keep their names; the line runs from the last one, stations measured from it.
                        h.okbutton.PerformClick()
                        Assert.Equal({"M1 0 100 130", "M2 100 40 50", "M3 150 10 10"}, Session.Rows(".pip", "select manholes_name, manholes_st, manholes_x, manholes_y from manholes where pipes_id = " & id & " order by manholes_st").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    <Fact>
    Public Sub DivisionPutsDesignPointsAtTheLinesPointsAndEveryDistance()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing, "Water Supply")
                        Session.Answer(" Pipe's division", Sub(f)
                                                               Dim d As PipesDivisionDlg = DirectCast(f, PipesDivisionDlg)
                                                               d.chkEveryIp.Checked = True : d.chkEveryDistance.Checked = True : d.txtDistance.Text = "40"
                                                               d.okbutton.PerformClick()
                                                           End Sub)
                        Session.Click(s.Tool_VerticalLeft.Items("btnPipeDivision"))
                        ' The line's points at 0, 50, 100 and every 40 m from its start.
                        Assert.Equal({"0.00", "40.00", "50.00", "80.00", "100.00"}, Enumerable.Range(1, s.listdesign.Rows - 1).Select(Function(r) s.listdesign.get_TextMatrix(r, 1)).Where(Function(t) t <> ""))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub AddDhRaisesTheChosenManholesInvert()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        Session.Click(s.Toolbar_Vertical_Right.Items("DhBottom"))
                        Dim d As pipes_dh = Global.Alrevan.My.MyProject.Forms.pipes_dh
                        ' M1 (invert 100) chosen, dH 0.5 typed.
                        d.listman.Items(0).Selected = True
                        Session.Answer("Add dH to manholes", Sub(f)
                                                                 Dim all As List(Of Control) = Session.Controls(f).ToList()
                                                                 all.OfType(Of TextBox).First().Text = "0.5"
                                                                 all.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                                             End Sub)
                        d.okbutton.PerformClick()
                        Assert.Equal({"100.500", "", ""}, Enumerable.Range(1, 3).Select(Function(r) s.listmanholes.get_TextMatrix(r, 4)))
                        s.btnExit.PerformClick()
                        ' A cables pipeline of manholes 1, 2, 3 at depth 2: all marked, dH 0.3 typed, each depth grows by it.
                        s = Sections(Nothing, "Cables")
                        s.listcables.Rows = 4
                        For r As Integer = 1 To 3
                            s.listcables.set_TextMatrix(r, 1, CStr(r)) : s.listcables.set_TextMatrix(r, 2, CStr(50 * (r - 1))) : s.listcables.set_TextMatrix(r, 5, "2")
                        Next
                        Session.Click(s.Toolbar_Vertical_Right.Items("DhBottom"))
                        d = Global.Alrevan.My.MyProject.Forms.pipes_dh
                        d.Text_dh.Text = "0.3"
                        Session.Click(d.TooldH.Items("All"))
                        d.okbutton.PerformClick()
                        Assert.Equal({"2.300", "2.300", "2.300"}, Enumerable.Range(1, 3).Select(Function(r) s.listcables.get_TextMatrix(r, 5)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub ErasedPipelineGoesWithItsManholesOnOK()
        Session.Run(Sub()
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st) values (" & id & ", 'M1', 0)")
                        Session.Execute(ID_PIPELINES_PIPELINES_LIST)
                        Dim list As PipesList_frm = Session.Panel(Of PipesList_frm)()
                        Dim kept As Integer = list.listpipes.Rows - 3
                        list.listpipes.Row = Enumerable.Range(1, list.listpipes.Rows - 1).First(Function(r) list.listpipes.TextMatrix(r, 0) = name)
                        Session.Answer("", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(list.ToolPipes_list.Items("Delete"))
                        list.btnOk.PerformClick()
                        Assert.Empty(Session.Rows(".pip", "select pipes_id from pipes_list where pipes_name = '" & name & "'"))
                        Assert.Empty(Session.Rows(".pip", "select manholes_name from manholes where pipes_id = " & id))
                        Assert.Equal(kept, Session.Rows(".pip", "select pipes_id from pipes_list").Count)
                    End Sub)
    End Sub
    <Fact>
    Public Sub LayoutDeleteRowAndClearAllLeaveTheirManholes()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        Dim h As Pipes_horizontalA = SewerM1M2M3(id)
                        Dim Manholes = Function() Session.Rows(".pip", "select manholes_name from manholes where pipes_id = " & id & " order by manholes_st").Select(Function(r) r(0))
                        h.listmanholes.Row = 2
                        Session.Click(h.ToolPipes_Horizontal.Items("Delete"))
                        h.okbutton.PerformClick()
                        Assert.Equal({"M1", "M3"}, Manholes())
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(h.ToolPipes_Horizontal.Items("Erasee"))
                        h.okbutton.PerformClick()
                        Assert.Empty(Manholes())
                    End Sub)
    End Sub
    <Fact>
    Public Sub LayoutShowsThePipelineAndGivesThePickedStation()
        Session.Run(Sub()
                        Dim c1 As String = UniqueName("C"), c2 As String = UniqueName("C")
                        Dim c1id As String = NewPipeline(c1, "Cables")
                        Dim c2id As String = NewPipeline(c2, "Cables")
                        Session.Sql(".pip", "insert into cables_center (pipes_id, IP, center_x, center_y) values (" & c2id & ", 'B1', 5, 5), (" & c2id & ", 'B2', 6, 6)")
                        Dim h As Pipes_horizontalA = SewerM1M2M3(Nothing)
                        Dim sewer As String = h.Combo1.Text
                        ' Two cable pipelines chosen one after the other: the first is left without the sewer's manholes.
                        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(c1)
                        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(c2)
                        Assert.Empty(Session.Rows(".pip", "select manholes_name from manholes where pipes_id = " & c1id))
                        ' The first, chosen again in the Cables view and left: it does not take the second's centre line.
                        h.Combo2.SelectedIndex = 1
                        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(c1)
                        h.Combo1.SelectedIndex = h.Combo1.Items.IndexOf(sewer)
                        Assert.Empty(Session.Rows(".pip", "select IP from cables_center where pipes_id = " & c1id))
                        Session.Click(h.ToolPipes_Horizontal.Items("Showe"))
                        Dim shown As Object = CType(acadapp.ActiveDocument.ModelSpace, IEnumerable).Cast(Of Object).Last()
                        Assert.Equal({10.0, 10, 40, 50, 100, 130}, CType(shown.Coordinates, Double()))
                        shown.Delete()
                        ' (25, 30) lies halfway from M1 to M2; Esc ends the picking.
                        AcadStub.Input.Clear()
                        AcadStub.Input.Add(New Double() {25, 30, 0})
                        Session.Click(h.ToolPipes_Horizontal.Items("pick"))
                        Assert.Equal("Station: 25/Click the next station on the pipeline/(Esc)nd:", AcadStub.Input.Prompts(1))
                    End Sub)
    End Sub
    <Fact>
    Public Sub KeepSlopesPutsTheDropOfEachManholeAndDeleteAllClearsTheDesign()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        Dim g As SDFGrid.SDFlexGrid = s.listmanholes
                        SlopesDown(g)
                        Session.Click(s.Toolbar_Vertical_Right.Items("S"))
                        ' M2 (size 125): the slope -1% over the 1.25 m gives the drop -0.0125.
                        Session.Click(s.Toolbar_Vertical_Right.Items("KeepSlopeMH"))
                        Assert.Equal({"", "-0.0125", ""}, Enumerable.Range(1, 3).Select(Function(r) g.get_TextMatrix(r, 5)))
                        ' Inverts not shifted (the setting's default): M3 keeps 99, its slope from 99.5 - 0.0125 over 50 m.
                        Assert.Equal({"99", "-0.975"}, {g.get_TextMatrix(3, 4), g.get_TextMatrix(3, 7)})
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar_Vertical_Right.Items("EraseRight"))
                        Assert.Equal({"0.00", "50.00", "100.00", "", "", ""}, Enumerable.Range(1, 3).Select(Function(r) g.get_TextMatrix(r, 2)).Concat(Enumerable.Range(1, 3).Select(Function(r) g.get_TextMatrix(r, 4) & g.get_TextMatrix(r, 7))))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub PipelinesListFindsAPipelineAndClearAllErasesEveryOne()
        Session.Run(Sub()
                        Dim kept As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(kept)
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st) values (" & id & ", 'M1', 0)")
                        Session.Execute(ID_PIPELINES_PIPELINES_LIST)
                        Dim list As PipesList_frm = Session.Panel(Of PipesList_frm)()
                        list.listpipes.Row = 1
                        Session.Answer("Search pipeline", Sub(f)
                                                              DirectCast(f, PipesListFind).txtFindText.Text = name
                                                              Session.Press(f, DirectCast(f, PipesListFind).cmdFind)
                                                          End Sub)
                        Session.Click(list.ToolPipes_list.Items("Find"))
                        Assert.Equal(name, list.listpipes.TextMatrix(list.listpipes.Row, 0))
                        Session.Answer("", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(list.ToolPipes_list.Items("Erasee"))
                        list.btnOk.PerformClick()
                        Assert.Empty(Session.Rows(".pip", "select pipes_id from pipes_list"))
                        Assert.Empty(Session.Rows(".pip", "select pipes_id from manholes"))
                        GlobalParams.generalParam.writeparameters(kept)
                    End Sub)
    End Sub
    <Fact>
    Public Sub SelectedPolylineBecomesTheDesignLine()
        Session.Run(Sub()
                        ' A ground under the pipeline (Apply draws the profile only with one).
                        EarthworksTests.Surfaces(101, {0, -50, 100}, {200, -50, 120}, {200, 50, 120}, {0, 50, 100})
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        Dim Design = Function() CType(s.docPs.ModelSpace, IEnumerable).Cast(Of Object).Where(Function(e) UCase(e.Layer) = "VEREDIT").ToList()
                        ' Slopes -1%, then Apply draws the design line from the grid.
                        SlopesDown(s.listmanholes)
                        s.btnOk.PerformClick()
                        Assert.Single(Design())
                        ' A polyline drawn by the user, then chosen in the drawing: it alone is the design line.
                        Dim pl As Object = s.docPs.ModelSpace.AddLightWeightPolyline(New Double() {0, 0, 50, 10, 100, 0})
                        AcadStub.Input.Clear()
                        AcadStub.Input.Add(pl)
                        Session.Click(s.Tool_VerticalLeft.Items("polyline"))
                        Global.Alrevan.My.MyProject.Forms.PipesSectionsSelectLine.Selectbutton.PerformClick()
                        Assert.Same(pl, Design().Single())
                        Assert.False(s.FlagVerChanged)
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub SectionsSaveWritesTheNamedProject()
        Session.Run(Sub()
                        FileTests.NewProject()
                        Dim id As String = Nothing
                        Dim s As PipesSectionsAcad_frm = Sections(id)
                        s.listmanholes.Row = 2 : s.listmanholes.Col = 7
                        s.listmanholes.set_TextMatrix(2, 7, "-1")
                        s.listmanholes.Col = 1
                        Session.Execute(ID_GENERAL_Saveproject_pipe)
                        s.btnExit.PerformClick()
                        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & trueproject & ".pip"), q As New Mono.Data.Sqlite.SqliteCommand("select il_lt from manholes where pipes_id = " & id & " and manholes_name = 'M2'", c)
                            c.Open()
                            Assert.Equal(99.5, Math.Round(Val(q.ExecuteScalar()), 3))
                        End Using
                    End Sub)
    End Sub
    <Fact>
    Public Sub LeftBarReadsTheGroundAndTheDesignAlongThePipelineAndClearsThem()
        Session.Run(Sub()
                        ' Ground z = 100 + x / 10, design flat 101; the manholes lie at x = 10, 60, 110.
                        EarthworksTests.Surfaces(101, {0, -50, 100}, {200, -50, 120}, {200, 50, 120}, {0, 50, 100})
                        Dim id As String = Nothing
                        Dim s As PipesSectionsAcad_frm = Sections(id)
                        Session.Click(s.toolbarVerticalLeft.Items("GetT"))
                        ' Every 10 m: station st at 101 + st / 10; the manholes take their ground.
                        Assert.Equal(Enumerable.Range(0, 11).Select(Function(k) 101.0 + k), Enumerable.Range(1, 11).Select(Function(r) Math.Round(Val(s.listtopo.get_TextMatrix(r, 2)), 2)))
                        Assert.Equal({101.0, 106, 111}, Enumerable.Range(1, 3).Select(Function(r) Math.Round(Val(s.listmanholes.get_TextMatrix(r, 15)), 2)))
                        Session.Click(s.toolbarVerticalLeft.Items("GetD"))
                        Assert.Equal("11", Session.Rows(".pip", "select count(*) from designed_ground where pipes_id = " & id & " and elevation = 101").Single()(0))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.Yes)
                        Session.Click(s.toolbarVerticalLeft.Items("EraseLeft"))
                        Assert.Equal("2 rows, level ", s.listtopo.Rows & " rows, level " & s.listtopo.get_TextMatrix(1, 2))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub SectionTextSavedAndLoadedBringsTheManholesBackOnTheirGround()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        Dim s As PipesSectionsAcad_frm = Sections(id)
                        Dim g As SDFGrid.SDFlexGrid = s.listmanholes
                        Dim name As String = Path.Combine(Path.GetTempPath(), "pipes" & Guid.NewGuid().ToString("N") & ".txt")
                        Dim last() As String = {eworks.lastFileName, eworks.lastDirect} ' the file dialogs' folder, set back for the others
                        Dim Table As Action(Of Form) = Sub(f)
                                                           DirectCast(f, PipesWich).optSection.Checked = True
                                                           Session.Press(f, DirectCast(f, PipesWich).okbutton)
                                                       End Sub
                        SlopesDown(g)
                        Session.Answer(" Section table", Table)
                        Session.Answer("Save table as section file", Sub(f) Session.ChooseFile(f, name))
                        Session.Click(s.Tool_VerticalLeft.Items("Save"))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar_Vertical_Right.Items("EraseRight"))
                        ' The ground profile 102.3, 101.8, 101 at 0, 50, 100: the loaded manholes take their ground and its slope.
                        Session.Sql(".pip", "insert into existing_ground (pipes_id, ground_station, ground_elevation) values (" & id & ", 0, 102.3), (" & id & ", 50, 101.8), (" & id & ", 100, 101)")
                        Session.Answer(" Section table", Table)
                        Session.Answer("Import Section", Sub(f) Session.ChooseFile(f, name))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Tool_VerticalLeft.Items("Load"))
                        Assert.Equal({"M1 0.00 100.00 102.300 ", "M2 50.00 99.50 101.800 -1.000", "M3 100.00 99.00 101.000 -1.600"}, Enumerable.Range(1, 3).Select(Function(r) String.Join(" ", {1, 2, 4, 15, 16}.Select(Function(c) g.get_TextMatrix(r, c)))))
                        ' A blank line after M1, and a manhole M4 with no station yet at the end.
                        Dim lines As List(Of String) = File.ReadAllLines(name).ToList()
                        Dim m4() As String = Regex.Split(lines(2), "::")
                        m4(0) = "M4" : m4(1) = ""
                        lines.Insert(1, "")
                        lines.Add(String.Join("::", m4))
                        File.WriteAllLines(name, lines)
                        Session.Answer(" Section table", Table)
                        Session.Answer("Import Section", Sub(f) Session.ChooseFile(f, name))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Tool_VerticalLeft.Items("Load"))
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        File.Delete(name)
                        ' No row for the blank line; M4 gets no ground and no ground slope.
                        Assert.Equal({"M1 0.00 102.300 ", "M2 50.00 101.800 -1.000", "M3 100.00 101.000 -1.600", "M4   "}, Enumerable.Range(1, 4).Select(Function(r) String.Join(" ", {1, 2, 15, 16}.Select(Function(c) g.get_TextMatrix(r, c)))))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub GetAllReadsTheGroundAndTheDesignOfEveryPipeline()
        Session.Run(Sub()
                        ' Ground z = 100 + x / 10, design flat 101; another pipeline, not shown, from x = 50 to 75.
                        EarthworksTests.Surfaces(101, {0, -50, 100}, {200, -50, 120}, {200, 50, 120}, {0, 50, 100})
                        Dim other As String = NewPipeline(UniqueName("S"), "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, manholes_x, manholes_y) values (" & other & ", 'M1', 0, 50, 0), (" & other & ", 'M2', 25, 75, 0)")
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing)
                        Session.Click(s.Tool_VerticalLeft.Items("GetTAll"))
                        Session.Click(s.Tool_VerticalLeft.Items("GetDAll"))
                        ' Every 10 m and at the last manhole.
                        Assert.Equal({"0 105", "10 106", "20 107", "25 107.5"}, Session.Rows(".pip", "select ground_station, round(ground_elevation, 2) from existing_ground where pipes_id = " & other & " order by ground_station").Select(Function(r) String.Join(" ", r)))
                        Assert.Equal({"0 101", "10 101", "20 101", "25 101"}, Session.Rows(".pip", "select station, round(elevation, 2) from designed_ground where pipes_id = " & other & " order by station").Select(Function(r) String.Join(" ", r)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub ToDCopiesTheGroundStationsIntoTheEmptyDesignTable()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing, "Water Supply")
                        s.listtopo.Rows = 4
                        For Each c As String() In {New String() {"1", "0", "0.00"}, New String() {"2", "0", "30.00"}, New String() {"2", "1", "30.00"}, New String() {"3", "0", "45.00"}, New String() {"3", "1", "15.00"}}
                            s.listtopo.set_TextMatrix(CInt(c(0)), CInt(c(1)), c(2))
                        Next
                        Session.Click(s.toolbarVerticalLeft.Items("ToD"))
                        Assert.Equal({"0.00 ", "30.00 30.00", "45.00 15.00"}, Enumerable.Range(1, 3).Select(Function(r) s.listdesign.get_TextMatrix(r, 1) & " " & s.listdesign.get_TextMatrix(r, 2)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub ErasedCablesPipelineLeavesTheNextPipelineItsManholes()
        Session.Run(Sub()
                        Dim cables As String = UniqueName("C")
                        NewPipeline(cables, "Cables")
                        Dim name As String = UniqueName("S")
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st) values (" & id & ", 'M1', 0)")
                        Session.Execute(ID_PIPELINES_PIPELINES_LIST)
                        Dim list As PipesList_frm = Session.Panel(Of PipesList_frm)()
                        list.listpipes.Row = Enumerable.Range(1, list.listpipes.Rows - 1).First(Function(r) list.listpipes.TextMatrix(r, 0) = cables)
                        Session.Answer("", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(list.ToolPipes_list.Items("Delete"))
                        list.btnOk.PerformClick()
                        ' The later pipeline moves down to the erased id, and its manholes go with it.
                        Assert.Equal({"M1"}, Session.Rows(".pip", "select manholes_name from manholes where pipes_id = (select pipes_id from pipes_list where pipes_name = '" & name & "')").Select(Function(r) r(0)))
                    End Sub)
    End Sub
    <Fact>
    Public Sub CablesTypesAfterOneWithNoNameAreShownAndKeptOnOK()
        Session.Run(Sub()
                        Session.Sql(".pip", "delete from type_list")
                        Session.Sql(".pip", "insert into type_list (type, length, width) values ('', 1, 1), ('T1', 2, 1), ('T2', 3, 1)")
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing, "Cables")
                        Dim shown() As String = Nothing
                        Session.Answer(" Manhole's size", Sub(f)
                                                                  Dim m As PipesSectionsManholesSizes = DirectCast(f, PipesSectionsManholesSizes)
                                                                  shown = Enumerable.Range(1, 3).Select(Function(r) m.typelist.get_TextMatrix(r, 0)).ToArray()
                                                                  m.okbutton.PerformClick()
                                                              End Sub)
                        Session.Click(s.Tool_VerticalLeft.Items("Status"))
                        ' The type with no name shows as a blank row and is not kept; the types after it are.
                        Assert.Equal({"", "T1", "T2"}, shown)
                        Assert.Equal({"T1", "T2"}, Session.Rows(".pip", "select type from type_list order by type").Select(Function(r) r(0)))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub DivisionEveryDistanceStepsByAFractionOfAMetre()
        Session.Run(Sub()
                        Dim id As String = Nothing
                        Dim s As PipesSectionsAcad_frm = Sections(id, "Water Supply")
                        Session.Sql(".pip", "insert into existing_ground (pipes_id, ground_station, ground_elevation) values (" & id & ", 0, 102), (" & id & ", 10, 101)")
                        Dim kept As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(kept)
                        Session.Answer(" Pipe's division", Sub(f)
                                                               Dim d As PipesDivisionDlg = DirectCast(f, PipesDivisionDlg)
                                                               d.chkEveryIp.Checked = False : d.chkEveryDistance.Checked = True : d.txtDistance.Text = "2.5"
                                                               d.okbutton.PerformClick()
                                                           End Sub)
                        Session.Click(s.Tool_VerticalLeft.Items("btnPipeDivision"))
                        GlobalParams.generalParam.writeparameters(kept)
                        ' Every 2.5 m to the ground's end at 10, each 2.5 m from the point before.
                        Assert.Equal({"0.00 ", "2.50 2.50", "5.00 2.50", "7.50 2.50", "10.00 2.50"}, Enumerable.Range(1, s.listdesign.Rows - 1).Select(Function(r) s.listdesign.get_TextMatrix(r, 1) & " " & s.listdesign.get_TextMatrix(r, 2)).Where(Function(t) t <> " "))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub CablesDepthFillsTheGapBelowAFirstRowWithoutDepth()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing, "Cables")
                        Dim g As SDFGrid.SDFlexGrid = s.listcables
                        ' Row 1: invert 100 over ground 102, no depth; row 2: ground only; row 3: invert 99 over ground 101.
                        g.Rows = 4
                        Dim cells()() As String = {New String() {"0", "100", "", "102"}, New String() {"50", "", "", "101.8"}, New String() {"100", "", "", "101"}}
                        For r As Integer = 1 To 3
                            For Each c As Integer In {2, 4, 5, 6}
                                g.set_TextMatrix(r, c, cells(r - 1)(If(c = 2, 0, c - 3)))
                            Next
                        Next
                        ' The depth 2 typed into row 3 gives its invert 99; row 2 lies on the grade from 100 to 99.
                        g.Row = 3 : g.Col = 5
                        g.set_TextMatrix(3, 5, "2")
                        g.Col = 1
                        Assert.Equal({99.5, 2.3}, {Math.Round(Val(g.get_TextMatrix(2, 4)), 3), Math.Round(Val(g.get_TextMatrix(2, 5)), 3)})
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    <Fact>
    Public Sub DesignSlopeAfterARowWithoutLevelGivesNoLevel()
        Session.Run(Sub()
                        Dim s As PipesSectionsAcad_frm = Sections(Nothing, "Water Supply")
                        Dim g As SDFGrid.SDFlexGrid = s.listdesign
                        ' Level 100 at 0; no level at 50; the slope -1% typed at 100 has no level to start from.
                        g.Rows = 4
                        Dim cells()() As String = {New String() {"0", "100"}, New String() {"50", ""}, New String() {"100", ""}}
                        For r As Integer = 1 To 3
                            g.set_TextMatrix(r, 1, cells(r - 1)(0)) : g.set_TextMatrix(r, 3, cells(r - 1)(1))
                            g.set_TextMatrix(r, 4, "") : g.set_TextMatrix(r, 5, "")
                        Next
                        g.Row = 3 : g.Col = 5
                        g.set_TextMatrix(3, 5, "-1")
                        g.Col = 1
                        Assert.Equal("", g.get_TextMatrix(3, 3))
                        s.btnExit.PerformClick()
                    End Sub)
    End Sub
    ''' <summary>The crossing types G, a record without a type, then E: the Types form lists G and E, then its blank row; a clearance typed as text: OK refuses it with a message, and the stored crossing types stay as they were; then OK keeps G and E.</summary>
    <Fact>
    Public Sub CrossingTypesAfterARecordWithoutATypeAreListedAndStayWhenAClearanceIsNotANumber()
        Session.Run(Sub()
                        Session.Sql(".pip", "delete from cross_type")
                        Session.Sql(".pip", "insert into cross_type (type, description, cross_min) values ('G', 'Gas', 0.4), (null, 'None', 0.2), ('E', 'Electric', 0.6)")
                        Dim shown As New List(Of String)
                        Session.Answer(" Options", Sub(f)
                                                       Dim t As Crossings_status = DirectCast(f, Crossings_status)
                                                       For r As Integer = 1 To t.CrossType.Rows - 1
                                                           shown.Add(t.CrossType.get_TextMatrix(r, 0) & " " & t.CrossType.get_TextMatrix(r, 1))
                                                       Next
                                                       t.CrossType.set_TextMatrix(2, 2, "0.6m")
                                                       ' Pressed once the answer has returned, so that the message box it opens is answered too.
                                                       t.BeginInvoke(New MethodInvoker(Sub()
                                                                                           t.okbutton.PerformClick()
                                                                                           If t.Visible Then t.Exitbutton.PerformClick()
                                                                                       End Sub))
                                                   End Sub)
                        ' As the Crossings pane's Types button opens it.
                        Call New Crossings_status().ShowDialog()
                        Dim kept As List(Of String()) = Session.Rows(".pip", "select type, round(cross_min, 2) from cross_type")
                        ' Every clearance a number: OK writes the listed types back.
                        Session.Answer(" Options", Sub(f)
                                                       Dim t As Crossings_status = DirectCast(f, Crossings_status)
                                                       t.BeginInvoke(New MethodInvoker(Sub()
                                                                                           t.okbutton.PerformClick()
                                                                                           If t.Visible Then t.Exitbutton.PerformClick()
                                                                                       End Sub))
                                                   End Sub)
                        Call New Crossings_status().ShowDialog()
                        Dim saved As List(Of String()) = Session.Rows(".pip", "select type, round(cross_min, 2) from cross_type")
                        Session.Sql(".pip", "delete from cross_type")
                        Assert.Equal({"G Gas", "E Electric", " "}, shown)
                        Assert.Equal({"G 0.4", " 0.2", "E 0.6"}, kept.Select(Function(r) r(0) & " " & r(1)))
                        Assert.EndsWith("must be a number.", Session.Unanswered.Last())
                        Assert.Equal({"G 0.4", "E 0.6"}, saved.Select(Function(r) r(0) & " " & r(1)))
                    End Sub)
    End Sub
End Class

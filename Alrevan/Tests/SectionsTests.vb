Imports Alrevan

''' <summary>Roads cross sections and road earthworks on the road and profile of ProfileTests.</summary>
Public Class SectionsTests

    ''' <summary>The sections of Sections("50", True) with the design surface taken across each (Designed G.L., Get design all).</summary>
    Friend Shared Function DesignedSections() As RoadSection
        Dim s As RoadSection = Sections("50", True)
        GetDesignAll(s)
        Return s
    End Function

    ''' <summary>Get design all on the sections shown, from the Designed G.L. table.</summary>
    Friend Shared Sub GetDesignAll(ByVal s As RoadSection)
        Session.Answer("Select table", Sub(f)
                                           Dim w As RoadWich = CType(f, RoadWich)
                                           w.Which.SelectedIndex = w.Which.Items.IndexOf("Designed G.L.")
                                           Session.Press(f, w.okbutton)
                                       End Sub)
        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Click(s.Toolbar6.Items("GetDall"))
    End Sub

    ''' <summary>
    ''' The profile of ProfileTests.Profile (with a flat design surface at 101 when asked), its cross
    ''' sections defined from 0 to last every 50 m and their ground taken from the surface (Get all).
    ''' </summary>
    Friend Shared Function Sections(ByVal last As String, ByVal design As Boolean) As RoadSection
        ProfileTests.Profile()
        If design Then
            Session.Execute(ID_DESIGN_COORDINATES)
            Session.Execute(ID_DESIGN_COORDINATES)
            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
            Session.Click(surfaceFrm.ToolbarTopo.Items("Clearall"))
            For Each p() As Double In {New Double() {0, -100}, New Double() {300, -100}, New Double() {300, 200}, New Double() {0, 200}}
                surfaceFrm.AddRowToList("D" & p(0) & "_" & p(1), p(0), p(1), 101)
            Next
            Session.Execute(ID_DESIGN_CONTOURS)
            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
            Session.Panel(Of DcontoursA)().btnApply.PerformClick()
        End If
        Session.Execute(ID_ROADS_CROSS_SECTIONS)
        Dim s As RoadSection = Global.Alrevan.My.MyProject.Forms.RoadSection
        s.Roadselect.SelectedIndex = s.Roadselect.Items.Count - 1
        ' The dialogs' buttons are pressed once they are shown (what they open in turn is then answered too).
        Session.Answer("Define sections", Sub(f)
                                              Dim c As RoadSectConfig = CType(f, RoadSectConfig)
                                              c.FromText.Text = "0" : c.ToText.Text = last : c.StepText.Text = "50"
                                              Session.Press(f, c.okbutton)
                                          End Sub)
        Session.Click(s.Toolbar5.Items("News"))
        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).okbutton))
        Session.Click(s.Toolbar6.Items("GetAll"))
        Return s
    End Function

    Private Shared Function Levels(ByVal table As String, ByVal st As String) As String()
        Return Session.Rows(".rod", "select elevation from " & Globalvalue & table & " where st = '" & st & "' order by indexput").Select(Function(r) r(0)).ToArray()
    End Function

    ''' <summary>Sections every 50 m carry the profile's design level; Get all cuts the ground z = 100 + x / 10 across them.</summary>
    <Fact>
    Public Sub DefinedSectionsShowTheDesignLevelAndGetTheGroundAcross()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("150", False)
                        Assert.Equal({"0", "50", "100", "150"}, Session.Rows(".rod", "select st from " & Globalvalue & "names order by indexput").Select(Function(r) r(0)))
                        Assert.Equal({"100.000", "101.000", "101.500", "101.000"}, Enumerable.Range(1, 4).Select(Function(r) s.SectionsList.get_TextMatrix(r, 3)))
                        ' Station 150 runs north along x = 100: offset -20 lies at x = 80, +20 at x = 120.
                        Assert.Equal({"108.000", "110.000", "112.000"}, Levels("exist1", "150"))
                        ' A curve length of "4d" on a point with no diam of its own takes the diam given before it: 4 * 1000 * 0.025 = 100, as typed in full.
                        Session.Sql(".rod", "update longdes set diam = case indexput when 1 then '1000' end, tt = case indexput when 2 then '4d' else tt end")
                        s.SectionsList.set_TextMatrix(3, 3, "")
                        s.SectionsList_Leave(s.SectionsList, EventArgs.Empty)
                        Assert.Equal("101.500", s.SectionsList.get_TextMatrix(3, 3))
                    End Sub)
    End Sub

    <Fact>
    Public Sub DeleteSectionsRemovesTheChosenStationsFromTheTables()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("100", False)
                        Session.Answer("Delete Sections", Sub(f)
                                                              Dim d As RoadSend = CType(f, RoadSend)
                                                              d.SectList.SetItemChecked(1, True)
                                                              Session.Press(f, d.okbutton)
                                                          End Sub)
                        Session.Click(s.Toolbar5.Items("TopoClear1"))
                        Assert.Equal({"0", "100"}, Session.Rows(".rod", "select st from " & Globalvalue & "names order by indexput").Select(Function(r) r(0)))
                        Assert.Empty(Levels("exist1", "50"))
                        Assert.Equal(3, Levels("exist1", "100").Length)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Design 101 on ground 100 at station 0 and 105 at 50, over the 40 m both sections cover:
    ''' fill 40 m2 then cut 160 m2, 50 m apart: fill 1000 m3, cut 4000 m3.
    ''' </summary>
    <Fact>
    Public Sub RoadEarthworksReportTheSectionAreasAndTheVolumesBetween()
        Session.Run(Sub()
                        Dim s As RoadSection = DesignedSections()
                        Assert.Equal({"101.000", "101.000", "101.000"}, Levels("basin1", "50").Skip(1).Take(3))
                        Session.Execute(ID_ROADS_EARTHWORKS)
                        Dim e As RoadEarthworks_frm = Session.Panel(Of RoadEarthworks_frm)()
                        e.Roadselect.SelectedIndex = e.Roadselect.Items.Count - 1
                        e.okbutton.PerformClick()
                        Dim rows As String()() = File.ReadAllLines(project & ".rd3").Where(Function(l) l.StartsWith("|")).Skip(1).Select(Function(l) l.Split("|"c).Select(Function(v) v.Trim()).Where(Function(v) v <> "").ToArray()).ToArray()
                        Assert.Equal({"0.00", "0.00", "40.00", "0.00", "0.00", "0.00", "0.00"}, rows(0))
                        Assert.Equal({"50.00", "50.00", "0.00", "160.00", "50.00", "1000.00", "4000.00"}, rows(1))
                        Assert.Equal({"Total", "1000.00", "4000.00"}, rows(2))
                        ' The table's lines, header and total too, as wide as its frame.
                        Assert.All(File.ReadAllLines(project & ".rd3").Where(Function(l) l.StartsWith("|") OrElse l.StartsWith("+")), Sub(l) Assert.Equal(80, l.Length))
                        Session.Click(e.ToolRoadRbt.Items("Reportb"))
                        ' The detailed report (.rd4): the sections at 0 and 50, that at 50 with its fill and cut areas.
                        Dim rd4() As String = File.ReadAllLines(project & ".rd4")
                        Assert.Contains("|Section No':0.00  St :0         |", rd4)
                        Assert.Contains("|Section No':50.00  St :50       |", rd4)
                        ' Its table in the frame and captions of ROADSEW4.PRT, each value in its cell.
                        Dim at As Integer = Array.IndexOf(rd4, "|Section No':50.00  St :50       |")
                        Dim frame As String = "+" & String.Concat(Enumerable.Repeat("----------+", 8))
                        Assert.Equal({frame, "|Areas                |Left side slopes     |Designed G.L.        |Existing G.L.        |", frame,
                                      "|Fill area |Cut area  |Fill slope|Cut slope |Elevation |Offset    |Elevation |Offset    |", frame}, rd4.Skip(at + 1).Take(5))
                        Assert.Equal("|0.00      |160.00    |1:0       |1:0       |          |          |    105.00|-20.000   |", rd4(at + 6))
                        Assert.StartsWith("|Stripping            |Right side slopes    |", rd4(at + 8))
                        Assert.StartsWith("|Width     |Area      |Fill slope|Cut slope |", rd4(at + 10))
                        Assert.StartsWith("|40.00     |0.00      |1:0       |1:0       |", rd4(at + 12))
                        Assert.Equal(frame, rd4(at + 13))
                    End Sub)
    End Sub

    ''' <summary>
    ''' Two roads of DesignedSections ticked in Select roads are reported together in .rdall: each road's table (fill 1000,
    ''' cut 4000 as above), then their total volumes, fill 2000, cut 8000, and "****"; a road picked in the box after is alone again.
    ''' </summary>
    <Fact>
    Public Sub RoadEarthworksOfTheRoadsTickedInSelectRoadsAddUpInTheTotals()
        Session.Run(Sub()
                        DesignedSections() : DesignedSections()
                        Dim r() As String = Session.Rows(".rod", "select RoadName from roadslist order by indexput").Select(Function(x) x(0)).ToArray()
                        Session.Execute(ID_ROADS_EARTHWORKS)
                        Dim e As RoadEarthworks_frm = Session.Panel(Of RoadEarthworks_frm)()
                        e.Selectbut.PerformClick()
                        Dim l As CheckedListBox = Global.Alrevan.My.MyProject.Forms.RoadRepTag.RoadsList
                        l.SetItemChecked(l.Items.Count - 2, True) : l.SetItemChecked(l.Items.Count - 1, True)
                        e.okbutton.PerformClick()
                        Dim all() As String = File.ReadAllLines(project & ".rdall")
                        Assert.Equal(r.Skip(r.Length - 2), all.Where(Function(t) r.Contains(t)))
                        Assert.Equal(2, all.Count(Function(t) t.StartsWith("|Total ") AndAlso t.EndsWith("1000.00|     4000.00|")))
                        Dim v As String = all(Array.IndexOf(all, "Total volumes") + 4)
                        Assert.Equal({"2000.00", "8000.00"}, {Mid(v, 2, 10).Trim(), Mid(v, 26, 10).Trim()})
                        Assert.Equal("****", all.Last())
                        Session.Click(e.ToolRoadRbt.Items("Reportb")) ' neither hangs nor fails for several roads
                        Session.Click(e.ToolRoadRbt.Items("summarize"))
                        e.Roadselect.SelectedIndex = e.Roadselect.Items.Count - 2
                        Assert.True(e.SectionsList.Enabled)
                        e.okbutton.PerformClick()
                        Assert.Equal({r.Last()}, File.ReadAllLines(project & ".rd3").Where(Function(t) r.Contains(t)))
                    End Sub)
    End Sub

    ''' <summary>A design layer added in Section layers is stored with the road and offered when a table is chosen.</summary>
    <Fact>
    Public Sub SectionLayersAddsALayerToTheRoad()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Session.Answer("Section layers", Sub(f)
                                                             Dim m As LayersManager = CType(f, LayersManager)
                                                             m.LayersGrid.Rows.Add("L1", "Design", True)
                                                             Session.Press(f, m.okbutton)
                                                         End Sub)
                        Session.Click(s.ToolStrip1.Items("Layersb"))
                        Assert.Equal({"L1", "1", "1"}, Session.Rows(".rod", "select nameL, typeL, numLayer from " & Globalvalue & "layers where nameL = 'L1'").Single())
                        Assert.Equal({"Existing G.L.", "Designed G.L.", "L1"}, New RoadWich().Which.Items.Cast(Of String)().Take(3))
                    End Sub)
    End Sub

    ''' <summary>
    ''' Design (-5, 99) to (5, 101) across ground 100: it crosses at 0, 2.5 m2 of cut and of fill;
    ''' stripping takes its depth off the 5 m of cut and adds it under the 5 m of fill.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, 2.5, 2.5)>
    <InlineData(0.2, 0, 1.5, 2.5)>
    <InlineData(0, 0.2, 2.5, 3.5)>
    Public Sub SectionAreasSplitWhereTheDesignCrossesTheGroundAndTakeTheStripping(ByVal sCut As Single, ByVal sFill As Single, ByVal cut As Double, ByVal fill As Double)
        Dim xg(80), g(80), xh(80), h(80) As Single, cover(80) As Short
        xg(39) = -10 : g(39) = 100 : xg(41) = 10 : g(41) = 100
        xh(39) = -5 : h(39) = 99 : xh(41) = 5 : h(41) = 101
        Dim u As RoadSect.Utilit, c, f, s, w As Object
        u.Initialize()
        RoadSect.SectArea2(0, sCut, sFill, 2, xg, g, xh, h, cover, u, c, f, s, w)
        Assert.Equal({cut, fill, 10.0}, {Math.Round(CDbl(c), 4), Math.Round(CDbl(f), 4), CDbl(w)})
    End Sub
    ''' <summary>
    ''' Erase empties the ground of station 50; Interpolate fills it halfway between station 0 (100 across)
    ''' and station 100, on the curve of centre (50, 50): offsets -20/+20 lie at radius 30/70, x = 50 + r sin 1, ground
    ''' 107.524/110.890, the centre takes the ground profile's 109.21; station 50 gets 103.762/104.605/105.445.
    ''' </summary>
    <Fact>
    Public Sub EraseEmptiesASectionAndInterpolateFillsItFromItsNeighbours()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("100", False)
                        s.SectionsList.row = 2
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Erase_button"))
                        Assert.Empty(Levels("exist1", "50"))
                        Session.Answer("Select table", Sub(f)
                                                           Dim w As RoadWich = CType(f, RoadWich)
                                                           w.WhichInter.SelectedIndex = w.WhichInter.Items.IndexOf("Existing G.L.")
                                                           Session.Press(f, w.okbutton)
                                                       End Sub)
                        Session.Click(s.ToolStrip1.Items("InterP"))
                        Assert.Equal({"103.762", "104.605", "105.445"}, Levels("exist1", "50"))
                        ' A block from row 2 (station 100) to the last row, erased while row 1 is current, leaves station 0 as it is.
                        s.block.Checked = True
                        For Each bound As String In {"r1", "r2"}
                            GetType(RoadSection).GetField(bound, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(s, If(bound = "r1", 2S, CShort(s.SectionsList.Rows - 1)))
                        Next
                        s.SectionsList.row = 1
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Erase_button"))
                        s.block.Checked = False
                        Assert.Equal(3, Levels("exist1", "0").Length)
                        Assert.Empty(Levels("exist1", "100"))
                    End Sub)
    End Sub

    ''' <summary>Add dH 0.5 to the ground of station 0 only: 100 across becomes 100.500, station 50 stays at 105.</summary>
    <Fact>
    Public Sub AddDhRaisesTheChosenSectionsOfTheChosenTable()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Session.Answer("Add dH", Sub(f)
                                                     f.Controls.OfType(Of TextBox)().First().Text = "0.5"
                                                     Session.Press(f, f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK"))
                                                 End Sub)
                        Session.Answer("Select table", Sub(f)
                                                           Dim w As RoadWich = CType(f, RoadWich)
                                                           w.Which.SelectedIndex = w.Which.Items.IndexOf("Existing G.L.")
                                                           Session.Press(f, w.okbutton)
                                                       End Sub)
                        Session.Answer("Select sections for dH", Sub(f)
                                                                     Dim d As RoadSend = CType(f, RoadSend)
                                                                     d.SectList.SetItemChecked(0, True)
                                                                     Session.Press(f, d.okbutton)
                                                                 End Sub)
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar6.Items("DhCMD"))
                        Assert.Equal({"100.500", "100.500", "100.500"}, Levels("exist1", "0"))
                        Assert.Equal({"105.000", "105.000", "105.000"}, Levels("exist1", "50"))
                    End Sub)
    End Sub

    ''' <summary>Default guard rails saved to a text file, erased, and opened again come back: working width row 3 is offset 1.3, dH -0.052, slope -4.</summary>
    <Fact>
    Public Sub GuardRailsSavedToATextFileComeBackAfterErase()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Dim name As String = Path.Combine(Path.GetTempPath(), "rails" & Guid.NewGuid().ToString("N"))
                        Dim last() As String = {eworks.lastFileName, eworks.lastDirect} ' the file dialogs' folder, set back for the others
                        Dim row3 As Func(Of String()) = Function() Enumerable.Range(1, 3).Select(Function(c) s.Wwidth.get_TextMatrix(3, c)).ToArray()
                        Session.Click(s.ToolbarGuardrails.Items("Defaultg"))
                        Dim rails As String() = row3()
                        Session.Answer("Save as text file", Sub(f) Session.ChooseFile(f, name))
                        Session.Click(s.ToolbarGuardrails.Items("Saveg"))
                        ' The dialog's name already ends in .txt, and no second .txt is added.
                        Assert.True(File.Exists(name & ".txt"))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.ToolbarGuardrails.Items("Eraseg"))
                        Assert.Equal({"", "", ""}, row3())
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, Directory.GetFiles(Path.GetTempPath(), Path.GetFileName(name) & "*").Single()))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.ToolbarGuardrails.Items("Openg"))
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        Assert.Equal({"1.30", "-0.05", "-4.00"}, rails)
                        Assert.Equal(rails, row3())
                    End Sub)
    End Sub
    ''' <summary>Apply on a typical section gives it a code and stores its design template (offset 5, dH -0.1) and its span, 0 to the road's end
    ''' (50 + 25 pi + 50 = 178.5398, cut to the cm: 178.53), under that code.</summary>
    <Fact>
    Public Sub TypicalSectionApplyStoresTheTemplateUnderItsCode()
        Session.Run(Sub()
                        ProfileTests.Profile()
                        ' A road without a stored dese gets the default written back when chosen.
                        Session.Sql(".rod", "update roadslist set dese = null where indexput = (select max(indexput) from roadslist)")
                        Session.Execute(ID_ROADS_EXTRACT)
                        Dim s As RoadSection = Global.Alrevan.My.MyProject.Forms.RoadSection
                        s.Roadselect1.SelectedIndex = s.Roadselect1.Items.Count - 1
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(CStr(p.DesOrE), Session.Rows(".rod", "select dese from roadslist where road = '" & Globalvalue & "'").Single()(0))
                        s.TpDes.set_TextMatrix(46, 1, "5") : s.TpDes.set_TextMatrix(46, 2, "-0.1")
                        s.Okbutton1.PerformClick()
                        Dim code As String = s.TypicalList.get_TextMatrix(1, 11)
                        Assert.StartsWith("r", code)
                        Assert.Equal({"0", "178.53", code}, Session.Rows(".rod", "select * from " & Globalvalue & "Tnames").Select(Function(r) {r(0), r(1), r(11)}).Single())
                        Assert.Equal({"5", "-0.1"}, Session.Rows(".rod", "select * from " & Globalvalue & "Tbasin1 where st = '" & code & "'").Select(Function(r) {r(1), r(2)}).Single())
                        ' Applied again with a cover and a wall block on that point and a second point, the template comes back whole.
                        s.TpDes.set_TextMatrix(46, 4, "1-Asphalt") : s.TpDes.set_TextMatrix(46, 5, "wall.dwg")
                        s.TpDes.set_TextMatrix(47, 1, "2") : s.TpDes.set_TextMatrix(47, 2, "-0.2")
                        s.Okbutton1.PerformClick()
                        Assert.Equal({"5", "-0.1", "1-Asphalt", RoadSect.NewBlockPath("wall.dwg")}, {1, 2, 4, 5}.Select(Function(c) s.TpDes.get_TextMatrix(46, c)))
                        Assert.Equal({"2", "-0.2"}, {s.TpDes.get_TextMatrix(47, 1), s.TpDes.get_TextMatrix(47, 2)})
                        ' Clear on the structure empties the structure's own slope boxes, not the design's.
                        s.TYLCUT.Text = "2" : s.TYLCUT1.Text = "1"
                        Session.Answer("warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar1.Items("TopoClear"))
                        Assert.Equal({"2", ""}, {s.TYLCUT.Text, s.TYLCUT1.Text})
                        ' Erase with block ticked erases the typicals selected in the list, and their templates.
                        s.block.Checked = True
                        s.TypicalList.row = 1 : s.TypicalList.RowSel = 1
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar3.Items("Eraseb"))
                        s.block.Checked = False
                        Assert.Empty(Session.Rows(".rod", "select * from " & Globalvalue & "Tbasin1 where st = '" & code & "'"))
                        Assert.NotEqual(code, s.TypicalList.get_TextMatrix(1, 11))
                    End Sub)
    End Sub
    ''' <summary>
    ''' Create layout places each section's design points on the plan (x, y, level), left to right: station 0 heads east,
    ''' its 1 m of fill on ground 100 meets the ground 1.5 m past the edges (slope 1:1.5); station 50 is in cut.
    ''' </summary>
    <Fact>
    Public Sub CreateLayoutStoresTheDesignPointsOnThePlan()
        Session.Run(Sub()
                        Dim s As RoadSection = DesignedSections()
                        Session.Answer(" Layout", Sub(f) Session.Press(f, CType(f, RoadLayout_frm).okbutton))
                        Session.Click(s.Toolbar5.Items("layout"))
                        Assert.Equal({"0,21.5,100", "0,20,101", "0,0,101", "0,-20,101", "0,-21.5,100", "50,20,101", "50,0,101", "50,-20,101"},
                                     File.ReadAllLines(project & ".rco" & Mid(Globalvalue, 2)).Select(Function(l) String.Join(",", l.Split(","c).Skip(1).Take(3))))
                    End Sub)
    End Sub
    ''' <summary>
    ''' Create layout with Triangles makes the road surface; a height pick on the road (station 25, centre) shows its level 101 as the design height.
    ''' Both sections are labelled with their station (layer 10), station 50 too with no hide1 in its names row.
    ''' </summary>
    <Fact>
    Public Sub CreateLayoutTrianglesGiveThePickedDesignHeightOnTheRoad()
        Session.Run(Sub()
                        Dim s As RoadSection = DesignedSections()
                        Session.Sql(".rod", "update " & Globalvalue & "names set hide1 = null where st = '50'")
                        Session.Answer(" Layout", Sub(f)
                                                      CType(f, RoadLayout_frm).Lay.Checked = True : CType(f, RoadLayout_frm).Triangles.Checked = True
                                                      Session.Press(f, CType(f, RoadLayout_frm).okbutton)
                                                  End Sub)
                        Session.Click(s.Toolbar5.Items("layout"))
                        Dim n As Integer = Session.Rows(".rod", "select road from roadslist").FindIndex(Function(r) r(0) = Globalvalue)
                        Dim l10() As String = File.ReadAllLines(project & ".l" & (RoadsLayer + n * Rod_Lr + 10))
                        Assert.Equal({"0.00", "50.00"}, Enumerable.Range(0, l10.Length).Where(Function(i) l10(i) = "TEXT").Select(Function(i) l10(i + 12)))
                        AcadStub.Input.Add(New Double() {25, 0, 0})
                        Session.Execute(ID_PICK_HEIGHT)
                        Assert.Equal("Height_D: 101.00", Global.Alrevan.My.MyProject.Forms.ew.sbStatusBar.Items(2).Text)
                    End Sub)
    End Sub
    ''' <summary>Clear empties the ground of the shown section (station 50); Get topo cuts it again from the surface: x = 50 across, 105.</summary>
    <Fact>
    Public Sub ClearAndGetTopoRedoTheGroundOfOneSection()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Session.Sql(".rod", "insert into " & Globalvalue & "basin1 (st, offset, elevation, indexput, Cover, wallblock) values ('50', '-10', '101', 30, '1', 'wall.dwg')")
                        s.SectionsList.row = 2
                        s.SectionsList_ClickEvent(s.SectionsList, EventArgs.Empty)
                        ' The shown section's design point keeps its cover and its wall block.
                        Assert.Equal({"1-Asphalt", "wall.dwg"}, {s.Basin.get_TextMatrix(30, 4), s.Basin.get_TextMatrix(30, 5)})
                        Session.Answer("warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar1.Items("TopoClear"))
                        Assert.Empty(Levels("exist1", "50"))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar1.Items("Get1"))
                        Assert.Equal({"105.000", "105.000", "105.000"}, Levels("exist1", "50"))
                    End Sub)
    End Sub
    ''' <summary>
    ''' Extract takes a structure point's offset from the plan: the typical's point at slot 46 (right) on layer EDGE,
    ''' a line 5 m right of the road (y = -5) along stations 0 to 50, gives offset 5 at the profile's level (100, 101).
    ''' With no layer chosen for that point, Extract names its segment (5) and extracts nothing.
    ''' </summary>
    <Fact>
    Public Sub ExtractTakesTheOffsetsFromTheLinesOfTheTypicalsLayers()
        Session.Run(Sub()
                        Sections("50", False)
                        Dim edge As Object = acadapp.ActiveDocument.ModelSpace.AddLine(New Double() {-10, -5, 0}, New Double() {60, -5, 0})
                        edge.Layer = "EDGE"
                        Session.Execute(ID_ROADS_EXTRACT)
                        Dim s As RoadSection = Global.Alrevan.My.MyProject.Forms.RoadSection
                        s.Roadselect1.SelectedIndex = s.Roadselect1.Items.Count - 1
                        s.TpStruc.set_TextMatrix(46, 1, "4")
                        s.Okbutton1.PerformClick()
                        Session.Click(s.ToolStrip3.Items("Extractb"))
                        Assert.EndsWith("No layer was chosen for segment: '5'", Session.Unanswered.Last())
                        Assert.Empty(Session.Rows(".rod", "select st from " & Globalvalue & "structure1"))
                        s.TpStruc.set_TextMatrix(46, 8, "EDGE")
                        s.Okbutton1.PerformClick()
                        Session.Answer("Select sections to change", Sub(f)
                                                                        Dim d As RoadSend = CType(f, RoadSend)
                                                                        Session.Press(f, d.AllButton) : Session.Press(f, d.okbutton)
                                                                    End Sub)
                        Session.Answer("Warning!", Sub(f) Session.Press(f, CType(f, RoadDia).okbutton))
                        Session.Answer(" Layout", Sub(f) Session.Press(f, CType(f, RoadLayout_frm).Exitbutton)) ' no layout drawn after
                        Session.Click(s.ToolStrip3.Items("Extractb"))
                        edge.Delete()
                        Assert.Equal({"0 5.00 100.000 46", "50 5.00 101.000 46"}, Session.Rows(".rod", "select st, offset, elevation, indexput from " & Globalvalue & "structure1 order by st, indexput").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    ''' <summary>
    ''' Extracting only the 3rd and 4th sections (100, 150) of a road whose sections exist keeps every section once:
    ''' the names table holds each station once, and the beside row of the chosen 150 stays.
    ''' </summary>
    <Fact>
    Public Sub ExtractFromTheThirdSectionOnKeepsEachSectionOnce()
        Session.Run(Sub()
                        Sections("150", False)
                        Session.Sql(".rod", "insert into " & Globalvalue & "beside (st, distcl) values ('150', '2')")
                        Session.Execute(ID_ROADS_EXTRACT)
                        Dim s As RoadSection = Global.Alrevan.My.MyProject.Forms.RoadSection
                        s.Roadselect1.SelectedIndex = s.Roadselect1.Items.Count - 1
                        s.TpStruc.set_TextMatrix(46, 1, "4") : s.TpStruc.set_TextMatrix(46, 8, "EDGE")
                        s.Okbutton1.PerformClick()
                        Session.Answer("Select sections to change", Sub(f)
                                                                        Dim d As RoadSend = CType(f, RoadSend)
                                                                        d.SectList.SetItemChecked(2, True) : d.SectList.SetItemChecked(3, True)
                                                                        Session.Press(f, d.okbutton)
                                                                    End Sub)
                        Session.Answer("Warning!", Sub(f) Session.Press(f, CType(f, RoadDia).okbutton))
                        Session.Answer(" Layout", Sub(f) Session.Press(f, CType(f, RoadLayout_frm).Exitbutton))
                        Session.Click(s.ToolStrip3.Items("Extractb"))
                        Assert.Equal({"0", "50", "100", "150"}, Session.Rows(".rod", "select st from " & Globalvalue & "names order by indexput").Select(Function(r) r(0)))
                        Assert.Equal({"2"}, Session.Rows(".rod", "select distcl from " & Globalvalue & "beside where st = '150'").Select(Function(r) r(0)))
                    End Sub)
    End Sub
    ''' <summary>A typical section (offset 5, dH -0.1) saved as a template (Saveb), changed to offset 7 and opened again (openb) is stored at 5 anew; EraseAll empties the typicals.</summary>
    <Fact>
    Public Sub TypicalSavedAsTemplateComesBackAndEraseAllEmptiesTheTypicals()
        Session.Run(Sub()
                        ProfileTests.Profile()
                        Session.Execute(ID_ROADS_EXTRACT)
                        Dim s As RoadSection = Global.Alrevan.My.MyProject.Forms.RoadSection
                        Dim name As String = Path.Combine(Path.GetTempPath(), "tml" & Guid.NewGuid().ToString("N"))
                        Dim last() As String = {eworks.lastFileName, eworks.lastDirect}
                        Dim rows As Func(Of String()()) = Function() Session.Rows(".rod", "select * from " & Globalvalue & "Tbasin1").Select(Function(r) {r(1), r(2)}).ToArray()
                        s.Roadselect1.SelectedIndex = s.Roadselect1.Items.Count - 1
                        s.TpDes.set_TextMatrix(46, 1, "5") : s.TpDes.set_TextMatrix(46, 2, "-0.1")
                        s.Okbutton1.PerformClick()
                        Session.Answer("Save tables", Sub(f) Session.ChooseFile(f, name))
                        Session.Click(s.Toolbar3.Items("Saveb"))
                        s.TpDes.set_TextMatrix(46, 1, "7")
                        s.Okbutton1.PerformClick()
                        Assert.Equal({"7", "-0.1"}, rows().Single())
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, name & ".tml"))
                        Session.Click(s.Toolbar3.Items("openb"))
                        File.Delete(name & ".tml")
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        Assert.Equal({"5", "-0.1"}, rows().Single())
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar3.Items("EraseAll"))
                        Assert.Empty(rows())
                        Assert.Empty(Session.Rows(".rod", "select * from " & Globalvalue & "Tnames"))
                    End Sub)
    End Sub
    ''' <summary>Slopes inheritance (Slopes2 on the design tab) gives the design layer L1 of each section the section's own side slopes: 1, 1.5, 2, 3 at station 0, none (0) at 50.</summary>
    <Fact>
    Public Sub SlopesInheritanceGivesTheDesignLayersTheSectionsSideSlopes()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Session.Answer("Section layers", Sub(f)
                                                             CType(f, LayersManager).LayersGrid.Rows.Add("L1", "Design", True)
                                                             Session.Press(f, CType(f, LayersManager).okbutton)
                                                         End Sub)
                        Session.Click(s.ToolStrip1.Items("Layersb"))
                        s.RightT.SelectedIndex = 1
                        Session.Sql(".rod", "update " & Globalvalue & "names set dslopeLC = '1', dslopeLF = '1.5', dslopeRC = '2', dslopeRF = '3' where st = '0'")
                        Session.Click(s.Toolbar2.Items("Slopes2"))
                        Global.Alrevan.My.MyProject.Forms.SlopesStrDes.okbutton.PerformClick()
                        Assert.Equal({"0.00 1 1.5 2 3 L1", "50.00 0 0 0 0 L1"}, Session.Rows(".rod", "select st, EslopeLC, EslopeLF, EslopeRC, EslopeRF, nameL from " & Globalvalue & "slopeLayer order by st").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    ''' <summary>Update culverts with the runoff coefficient 0.2 in place of 0.4 halves the flow (0.2 x 60 x 100 / 3600 = 0.333 m3/s): one D60 (0.614 m3/s full) is enough.</summary>
    <Fact>
    Public Sub UpdateCulvertsResizesThemForTheNewCoefficient()
        Session.Run(Sub()
                        Dim p As GeneralParameters.Parameters
                        generalParam.readparameters(p)
                        Dim c As RoadCulverts = WallsTests.Culverts()
                        c.Coof.Text = "0.2"
                        Session.Click(c.ToolCulverts.Items("Updateb"))
                        generalParam.writeparameters(p)
                        Assert.Equal({"1 x D60"}, Session.Rows(".rod", "select Dimensions from RoadCulverts where RoadId = '" & ROADS.Globalvalue & "' and Dimensions <> ''").Select(Function(r) r(0)))
                    End Sub)
    End Sub

    ''' <summary>The ground saved as a section file (.Sec), station 50's erased, and loaded again from that file comes back: offsets -20, 0, 20 at 105.</summary>
    <Fact>
    Public Sub SectionsSavedAsASecFileComeBackAfterErase()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Dim name As String = Path.Combine(AppPath, "sections.Sec")
                        Dim last() As String = {eworks.lastFileName, eworks.lastDirect}
                        Session.Answer("Save table as section", Sub(f) Session.ChooseFile(f, name, 0))
                        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).okbutton))
                        Session.Click(s.Toolbar5.Items("Saveas_button"))
                        s.SectionsList.row = 2
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Erase_button"))
                        Assert.Empty(Levels("exist1", "50"))
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, name, 1))
                        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).okbutton))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Loadfrom_button"))
                        Dim saved() As String = File.ReadAllLines(name)
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        File.Delete(name)
                        Assert.Equal({"-20 105", "0 105", "20 105"}, Session.Rows(".rod", "select offset, elevation from " & Globalvalue & "exist1 where st = '50' order by indexput").Select(Function(r) Val(r(0)) & " " & Val(r(1))))
                        ' The file loaded again, its table choice cancelled (the erase warning, if asked, confirmed): nothing is erased.
                        File.WriteAllLines(name, saved)
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, name, 1))
                        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).Exitbutton))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Loadfrom_button"))
                        Assert.Equal({"0", "50"}, Session.Rows(".rod", "select st from " & Globalvalue & "names order by indexput").Select(Function(r) r(0)))
                        ' Station 50 alone as a CS-out file, its new-station prompt left empty: the station keeps its number.
                        File.WriteAllLines(name, {saved(1)})
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, name, 2))
                        Session.Answer("Select table", Sub(f) Session.Press(f, CType(f, RoadWich).okbutton))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Loadfrom_button"))
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        File.Delete(name)
                        Assert.Equal({"50"}, Session.Rows(".rod", "select distinct st from " & Globalvalue & "exist1").Select(Function(r) r(0)))
                        Assert.Equal({"-20 105", "0 105", "20 105"}, Session.Rows(".rod", "select offset, elevation from " & Globalvalue & "exist1 where st = '50' order by indexput").Select(Function(r) Val(r(0)) & " " & Val(r(1))))
                        ' Ground and design of stations 0 and 50 as a CS-out file (offset and level in hundredths): the design of 50, the last line, is loaded too.
                        File.WriteAllLines(name, {"1  A               0 -2000 10000  2000 10000", "2  A               0 -1000 10100  1000 10100", "1  A            5000 -2000 10500  2000 10500", "2  A            5000 -1000 10100  1000 10100"})
                        Session.Answer("Open", Sub(f) Session.ChooseFile(f, name, 2))
                        Session.Answer("Warning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.Toolbar5.Items("Loadfrom_button"))
                        eworks.lastFileName = last(0) : eworks.lastDirect = last(1)
                        File.Delete(name)
                        Assert.Equal({"-10 101", "10 101"}, Session.Rows(".rod", "select offset, elevation from " & Globalvalue & "basin1 where st = '50' order by indexput").Select(Function(r) Val(r(0)) & " " & Val(r(1))))
                    End Sub)
    End Sub

    ''' <summary>Cross sections to scale into a file that cannot be written (a folder in the way of cross.dxf) ends with the error's message.</summary>
    <Fact>
    Public Sub CrossSectionsToScaleReportAFileThatCannotBeWritten()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Dim name As String = Path.Combine(AppPath, "cross"), message As String = Nothing
                        Directory.CreateDirectory(name & ".dxf")
                        Session.Answer(" Cross sections to scale", Sub(f) Session.Press(f, CType(f, RoadScale).okbutton))
                        Session.Answer("Export DXF", Sub(f) Session.ChooseFile(f, name))
                        Session.Answer(AppVerName, Sub(m)
                                                       message = CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m))
                                                       m.DialogResult = DialogResult.OK
                                                   End Sub)
                        ' Print to scale (22) of the sections' command bar.
                        Dim e As New AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent(New XtremeCommandBars.CommandBarButton With {.Id = 22})
                        GetType(RoadSection).GetMethod("CommandBars1_Execute", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(s, {s.CommandBars1, e})
                        Directory.Delete(name & ".dxf")
                        Assert.StartsWith("Access to the path", message)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Update design by the structure's sub layers at station 0, on ground g across: a structure at top t with points at -10 (slot 22, the
    ''' outermost), -1 and the centre, the outer two under 50 cm of one template. Its bottom b = t - 0.5 lies under the ground, so each outer
    ''' point gets a step back up to t in the next slot out; the step at -1 pushes the point at -10 past slot 22, and it is written all the same.
    ''' Levels within half a metre of 0 are kept too.
    ''' </summary>
    <Theory>
    <InlineData("100.000", "100.300", "99.800")>
    <InlineData("0.100", "0.400", "-0.100")>
    Public Sub UpdateDesignBySubLayersWritesEveryPointOfTheSection(ByVal g As String, ByVal t As String, ByVal b As String)
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        Dim tml As String = "'T" & Globalvalue & "'"
                        Session.Sql(".rod", "update " & Globalvalue & "exist1 set elevation = '" & g & "' where st = '0'")
                        Session.Sql(".rod", "insert into RoadMaterialsTemplates (tmlid, NameTml, matid, material, thick) values (1, " & tml & ", 1, 'Asphalt', 50)")
                        For Each p As String() In {New String() {"23", "-10", tml}, New String() {"40", "-1", tml}, New String() {"41", "0", "null"}}
                            Session.Sql(".rod", "insert into " & Globalvalue & "structure1 (st, offset, elevation, indexput, layers) values ('0', '" & p(1) & "', '" & t & "', " & p(0) & ", " & p(2) & ")")
                        Next
                        Session.Answer("Send to sections", Sub(f)
                                                               CType(f, RoadSend).SectList.SetItemChecked(0, True)
                                                               Session.Press(f, CType(f, RoadSend).okbutton)
                                                           End Sub)
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(s.ToolStrip1.Items("UpdateDesign"))
                        ' Then the section is closed on the ground right of the centre.
                        Assert.Equal({"-10.00 " & t, "-10.00 " & b, "-1.00 " & t, "-1.00 " & b, "0.00 " & b},
                                     Session.Rows(".rod", "select offset, elevation from " & Globalvalue & "basin1 where st = '0' order by indexput").Take(5).Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    ''' <summary>With levels relative to the design, the Basin rows hold steps up and down from row 41, saved as running sums and row 41 once: 41 (0, 1) and 42 (5, -0.5) over 100 at 50 give 41 (0, 101) and 42 (5, 100.5).</summary>
    <Fact>
    Public Sub UpdateRelateSavesTheStepsFromRow41WithRow41Once()
        Session.Run(Sub()
                        Dim s As RoadSection = Sections("50", False)
                        s.station2.Text = "50" : s.Elevation1.Text = "100"
                        For r As Integer = 1 To s.Basin.Rows - 1
                            For c As Integer = 1 To 5 : s.Basin.set_TextMatrix(r, c, "") : Next
                        Next
                        s.Basin.set_TextMatrix(41, 1, "0") : s.Basin.set_TextMatrix(41, 2, "1") : s.Basin.set_TextMatrix(42, 1, "5") : s.Basin.set_TextMatrix(42, 2, "-0.5")
                        ROADS.UpdateRelate(s.Basin, "Basin1")
                        Assert.Equal({"0 101 41", "5 100.5 42"}, Session.Rows(".rod", "select offset, elevation, indexput from " & Globalvalue & "basin1 where st = '50' order by indexput").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
    ''' <summary>WRITEDATA rewrites a station's rows from its slots: slots 40 (0, 101) and 46 (5, 100.5) at 50 become rows 41 and 47, and 47 keeps its layer.</summary>
    <Fact>
    Public Sub WriteDataRewritesTheRowsOfTheStation()
        Session.Run(Sub()
                        Sections("50", False)
                        Session.Sql(".rod", "insert into " & Globalvalue & "structure1 (st, offset, elevation, indexput, layers) values ('50', '3', '100', 47, 'EDGE')")
                        Dim off(80), ele(80) As Single, cov(80) As Short
                        For r As Integer = 0 To 80 : ele(r) = -5000 : Next
                        ele(40) = 101 : off(46) = 5 : ele(46) = 100.5
                        ROADS.WRITEDATA(off, ele, "50", cov, Globalvalue & "structure1")
                        Assert.Equal({"0 101 41 ", "5 100.5 47 EDGE"}, Session.Rows(".rod", "select offset, elevation, indexput, layers from " & Globalvalue & "structure1 where st = '50' order by indexput").Select(Function(r) String.Join(" ", r)))
                    End Sub)
    End Sub
End Class

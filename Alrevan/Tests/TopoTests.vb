Imports Alrevan

''' <summary>Topography: points in, the triangulated surface, its heights and contours out.</summary>
Public Class TopoTests

    ''' <summary>The topography points become the given ones (x, y, z): the list is cleared through its toolbar first.</summary>
    Friend Shared Sub TopoPoints(ByVal ParamArray xyz()() As Double)
        Session.Execute(ID_TOPOGRAPHY_COORDINATES)
        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Click(surfaceFrm.ToolbarTopo.Items("Clearall"))
        For i As Integer = 0 To xyz.Length - 1
            surfaceFrm.AddRowToList("P" & i + 1, xyz(i)(0), xyz(i)(1), CSng(xyz(i)(2)))
        Next
    End Sub

    <Fact>
    Public Sub ContoursTriangulateThePointsIntoTheSurface()
        Session.Run(Sub()
                        ' The plane z = 100 + x / 10 over a square with its centre.
                        TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        c.intervals.Text = "1"
                        c.layer.PerformClick()
                        Assert.Equal(4, File.ReadAllLines(Session.ProjectFile(".tri")).Count(Function(l) l.Trim() <> ""))
                        Assert.Equal(5, File.ReadAllLines(Session.ProjectFile(".cor")).Count(Function(l) l.Trim() <> ""))
                        Assert.Equal(102.5F, DXFpoints.GetHeightByXY(25, 60, GlobalEnums.SurfacesType.Topography), 3)
                        Assert.Equal(107.5F, DXFpoints.GetHeightByXY(75, 10, GlobalEnums.SurfacesType.Topography), 3)
                    End Sub)
    End Sub

    <Fact>
    Public Sub HeightsOutsideTheSurfaceComeFromNearbyPointsOnlyWhenAsked()
        Session.Run(Sub()
                        TopoPoints({0, 0, 100}, {100, 0, 110}, {0, 100, 100})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        ' Heights are kept in hundredths above the base level lh, the lowest point + 250.
                        Assert.Equal(350S, lh)
                        Assert.Equal(-99999.99F, GetHeightDll3(ObjptrTopo, 90, 90, 0, 0, 10))
                        Assert.Equal(-24000.0F, GetHeightDll3(ObjptrTopo, 105, 0, 1, 1, 10))
                        Assert.Equal(-99999.99F, GetHeightDll3(ObjptrTopo, 130, 0, 1, 1, 10))
                    End Sub)
    End Sub

    ''' <summary>The plane z = 100 + x / 10 (corners and centre of 0..100) as the topography surface.</summary>
    Private Shared Sub TopoPlane()
        TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
    End Sub

    Private Shared Sub Toolbar(ByVal name As String)
        Session.Click(surfaceFrm.ToolbarTopo.Items(name))
    End Sub

    ''' <summary>The named topography points as "name x y z".</summary>
    Private Shared Function Names() As String()
        Return MyTopo.Tpontslist.Where(Function(p) Trim(p.name) <> "").Select(Function(p) Trim(p.name) & " " & p.x & " " & p.y & " " & p.z).ToArray()
    End Function

    ''' <summary>Waits for the CAD worker to end (a mode box's picks run there).</summary>
    Private Shared Sub WaitCad()
        Application.DoEvents()
        While AcadCommands.AcadBackgroundWorker.IsBusy
            Application.DoEvents()
        End While
        Application.DoEvents()
    End Sub

    ''' <summary>A key pressed in a control, as the keyboard raises it.</summary>
    Private Shared Sub Press(ByVal c As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub PointsSavedAsTextLoadBackIntoTheList()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30}, {40, 50, 60})
                        Dim f As String = Path.Combine(AppPath, "points.txt")
                        Session.Answer("Save as text file", Sub(d) Session.ChooseFile(d, f))
                        Toolbar("Saveas")
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        Toolbar("Clearall")
                        Assert.Empty(Names())
                        Session.Answer("Load from text file", Sub(d) Session.ChooseFile(d, f))
                        Toolbar("LoadFrom")
                        Assert.Equal({"P1 10.000 20.000 30.000", "P2 40.000 50.000 60.000"}, Names())
                    End Sub)
    End Sub

    <Fact>
    Public Sub ExchangeXYIsUndoneRowByRow()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30})
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        Toolbar("Exchange")
                        Assert.Equal({"P1 20.000 10.000 30.000"}, Names())
                        Toolbar("Undo")
                        Assert.Equal({"P1 10.000 20.000 30.000"}, Names())
                    End Sub)
    End Sub

    <Fact>
    Public Sub CtrlYErasesTheSelectedRowOnceAfterTheListIsOpenedAgain()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30}, {40, 50, 60}, {70, 80, 90})
                        Session.Execute(ID_TOPOGRAPHY_COORDINATES)
                        surfaceFrm.SelectedRowByIndex(2, False)
                        Press(surfaceFrm.CoorListTopo, Keys.Control Or Keys.Y)
                        Assert.Equal({"P1 10.000 20.000 30.000", "P3 70.000 80.000 90.000"}, Names())
                    End Sub)
    End Sub

    <Fact>
    Public Sub BlockEraseIsUndoneAloneInOneStep()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30}, {40, 50, 60}, {70, 80, 90})
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        Toolbar("Exchange")
                        surfaceFrm.Block_mode.CheckState = CheckState.Checked
                        Try
                            ' Row 0 is the blank row Clear all leaves.
                            surfaceFrm.SelectedRowByIndex(2, False)
                            surfaceFrm.SelectedRowByIndex(3, True)
                            Toolbar("Erasee")
                            Assert.Equal({"P1 20.000 10.000 30.000"}, Names())
                            Toolbar("Undo")
                            Assert.Equal({"P1 20.000 10.000 30.000", "P2 50.000 40.000 60.000", "P3 80.000 70.000 90.000"}, Names())
                        Finally
                            surfaceFrm.Block_mode.CheckState = CheckState.Unchecked
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub HeightsComeFromTheSurfaceAndDHRaisesThem()
        Session.Run(Sub()
                        TopoPlane()
                        surfaceFrm.AddRowToList("Q", 30, 40, -999)
                        surfaceFrm.SelectedRowByIndex(surfaceFrm.CoorListTopo.Items.Count - 1, False)
                        Toolbar("Plush")
                        Assert.Equal("Q 30.000 40.000 103.000", Names().Last())
                        Session.Answer("Add dH", Sub(d)
                                                     Dim all As New List(Of Control)
                                                     Dim walk As Action(Of Control) = Sub(c)
                                                                                          all.Add(c)
                                                                                          For Each k As Control In c.Controls
                                                                                              walk(k)
                                                                                          Next
                                                                                      End Sub
                                                     walk(d)
                                                     all.OfType(Of TextBox)().First().Text = "1.5"
                                                     d.DialogResult = DialogResult.OK
                                                 End Sub)
                        surfaceFrm.SelectedRowByIndex(surfaceFrm.CoorListTopo.Items.Count - 1, False)
                        Toolbar("dH")
                        Assert.Equal("Q 30.000 40.000 104.500", Names().Last())
                    End Sub)
    End Sub

    <Fact>
    Public Sub BlockRotationComesBackFromTheDrawing()
        Session.Run(Sub()
                        FileTests.NewProject()
                        TopoPoints({10, 20, 30})
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Dim blocks As Boolean = p.Topo_Blocks_Mode
                        p.Topo_Blocks_Mode = True
                        GlobalParams.generalParam.writeparameters(p)
                        ' A point's block on the points layer, turned 45 degrees in the drawing.
                        Dim f As String = Path.Combine(AppPath, "block.dxf")
                        File.WriteAllLines(f, {"0", "SECTION", "2", "ENTITIES", "0", "INSERT", "8", "CIVIL", "2", "P", "10", "10", "20", "20", "30", "0", "50", "45", "0", "ENDSEC", "0", "EOF"})
                        acadapp.ActiveDocument.Import(f, New Double() {0, 0, 0}, 1)
                        Try
                            Toolbar("Update")
                            Assert.Equal("45", surfaceFrm.CoorListTopo.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "P1").SubItems(5).Text)
                            ' File › Save writes it into the .tco, columns 77-85.
                            Session.Execute(ID_FILE_SAVE)
                            Assert.Equal("45", Mid(File.ReadAllLines(Session.ProjectFile(".tco")).Single(Function(l) l.StartsWith("P1 ")), 77).Trim())
                        Finally
                            acadapp.ActiveDocument.ModelSpace.Item(acadapp.ActiveDocument.ModelSpace.Count - 1).Delete()
                            p.Topo_Blocks_Mode = blocks
                            GlobalParams.generalParam.writeparameters(p)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub ScanOfNamesFindsThePointsNameText()
        Session.Run(Sub()
                        For Each s As String In {"Topo", "Design"}
                            Session.Execute(If(s = "Topo", ID_TOPOGRAPHY_COORDINATES, ID_DESIGN_COORDINATES))
                            Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                            Toolbar("Clearall")
                            ' N1 (20, 30) and N2 (60, 35) typed into the list: Enter on the last row adds a blank one after it.
                            For Each p() As String In {New String() {"N1", "20", "30"}, New String() {"N2", "60", "35"}}
                                surfaceFrm.CoordealName.Text = p(0) : surfaceFrm.CoordealX.Text = p(1) : surfaceFrm.CoordealY.Text = p(2)
                                Press(surfaceFrm.CoordealY, Keys.Enter)
                            Next
                            ' Their names drawn beside them on the names layer, turned 90 and 45 degrees.
                            Dim text = Function(n As String, x As String, y As String, r As String) {"0", "TEXT", "8", layersNamesGlobal(LayersName(s & "pointsnames")), "10", x, "20", y, "30", "0", "40", "1", "1", n, "50", r}
                            Dim f As String = Path.Combine(AppPath, "name.dxf")
                            File.WriteAllLines(f, {"0", "SECTION", "2", "ENTITIES"}.Concat(text("N1", "21", "31", "90")).Concat(text("N2", "61.5", "36", "45")).Concat({"0", "ENDSEC", "0", "EOF"}))
                            acadapp.ActiveDocument.Import(f, New Double() {0, 0, 0}, 1)
                            Try
                                Toolbar("FilterNames")
                                ' The point's line (columns 1-59), then from column 60 its name's X, Y and rotation and its height label's (none).
                                Assert.Equal({"N1 20 30 | 21 31 90 0 0 0", "N2 60 35 | 61.5 36 45 0 0 0"}, File.ReadAllLines(Session.ProjectFile(If(s = "Topo", ".tco2", ".dco2"))).Select(Function(l) String.Join(" ", l.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))))
                            Finally
                                For i As Integer = 1 To 2
                                    acadapp.ActiveDocument.ModelSpace.Item(acadapp.ActiveDocument.ModelSpace.Count - 1).Delete()
                                Next
                                ' The scan leaves the file's lines in the list in place of the points' rows.
                                Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                                Toolbar("Clearall")
                            End Try
                        Next
                    End Sub)
    End Sub

    <Fact>
    Public Sub CoordinatesReportListsThePointsInTheReportWindow()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30})
                        ' The report window of an earlier report is closed, as the user does.
                        Global.Alrevan.My.MyProject.Forms.greport.Close()
                        Toolbar("Report")
                        Dim rows() As String = File.ReadAllLines(Session.ProjectFile(".rptn"))
                        Assert.Equal("COORDINATES", rows(1).Trim())
                        Assert.Contains(rows, Function(r) r.StartsWith("|P1") AndAlso r.Contains("10.000") AndAlso r.Contains("20.000") AndAlso r.Contains("30.000"))
                        Assert.Contains(Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items.Cast(Of Object)(), Function(r) CStr(r).StartsWith("|P1"))
                        Global.Alrevan.My.MyProject.Forms.greport.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub FindSelectsThePointOfTheName()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30}, {40, 50, 60})
                        Session.Answer("Find", Sub(d)
                                                   Dim f As TopographyFind = DirectCast(d, TopographyFind)
                                                   f.Findstring.Text = "P2"
                                                   f.FindNext.PerformClick()
                                                   f.Close()
                                               End Sub)
                        Toolbar("Find")
                        Assert.Equal({"P2"}, surfaceFrm.CoorListTopo.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text))
                    End Sub)
    End Sub

    <Fact>
    Public Sub NewCoordinatesSystemShiftsThePoints()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30})
                        Session.Sql(".prj", "delete from CoordSystem")
                        Session.Sql(".prj", "insert into CoordSystem values ('S', '100', '-5', 1)")
                        Session.Answer("New coordinates system", Sub(d) DirectCast(d, TopoNewCoorSystem).okbutton.PerformClick())
                        Toolbar("NewSystem")
                        Assert.Equal({"P1 110.000 15.000 30.000"}, Names())
                    End Sub)
    End Sub

    <Fact>
    Public Sub PickModeAddsThePickedPoints()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30})
                        ' Without automatic names a new point takes the counter's value.
                        globalcounter = 70
                        AcadStub.Input.Add(New Double() {7, 8, 0})
                        surfaceFrm.ModeBox.SelectedIndex = 1
                        WaitCad()
                        surfaceFrm.ModeBox.SelectedIndex = 0
                        Assert.StartsWith("70 7.000 8.000 ", Names().Last())
                    End Sub)
    End Sub

    <Fact>
    Public Sub DesignContoursBuildTheDesignSurface()
        Session.Run(Sub()
                        TopoPlane()
                        Session.Execute(ID_DESIGN_COORDINATES)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Toolbar("Clearall")
                        For Each p() As Double In {New Double() {0, 0}, New Double() {100, 0}, New Double() {100, 100}, New Double() {0, 100}}
                            surfaceFrm.AddRowToList("D" & p(0) & "_" & p(1), p(0), p(1), CSng(102 + p(1) / 50))
                        Next
                        Session.Execute(ID_DESIGN_CONTOURS)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Panel(Of DcontoursA)().btnApply.PerformClick()
                        Session.Execute(ID_TOPOGRAPHY_COORDINATES)
                        Assert.Equal(4, File.ReadAllLines(Session.ProjectFile(".dor")).Count(Function(l) l.Trim() <> ""))
                        Assert.Equal(2, File.ReadAllLines(Session.ProjectFile(".dri")).Count(Function(l) l.Trim() <> ""))
                        Assert.Equal(103.0F, DXFpoints.GetHeightByXY(30, 50, GlobalEnums.SurfacesType.Design), 3)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AMissingPointsFileGivesTheSurfacesOwnList()
        Session.Run(Sub() Assert.Same(MyTopo.Dpontslist, TopographySurface.LoadPointsFromFileToList(Path.Combine(AppPath, "none.dco"), GlobalEnums.SurfacesType.Design)))
    End Sub

    <Fact>
    Public Sub PlaneReportsItsArea()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_PLANES)
                        Dim t As TplanesA = Session.Panel(Of TplanesA)()
                        t.PlaneName.Text = "L1"
                        t.NewPlane.PerformClick()
                        t.Coordeal.Text = "0 0,10 0,10 10,0 10"
                        Press(t.Coordeal, Keys.Enter)
                        t.Apply.PerformClick()
                        Dim data() As String = File.ReadAllLines(project & ".l" & LayersName("topodata"))
                        t.ErasePlane.PerformClick()
                        Assert.Contains("L1", data)
                        Assert.Contains("A=100.00", data)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DesignPlaneIsDrawnWithItsNameAtItsCentre()
        Session.Run(Sub()
                        Session.Execute(ID_DESIGN_PLANES)
                        Dim d As DplanesA = Session.Panel(Of DplanesA)()
                        d.PlaneName.Text = "D1"
                        d.NewPlane.PerformClick()
                        Try
                            d.Coordeal.Text = "5 5,15 5,15 15,5 15"
                            Press(d.Coordeal, Keys.Enter)
                            d.Apply.PerformClick()
                            Assert.Equal(4, EarthworksTests.Entities("Designplanes", "VERTEX").Count)
                            Dim t As Dictionary(Of String, String) = EarthworksTests.Entities("DesignData", "TEXT").Single(Function(x) x("1") = "D1")
                            Assert.Equal({10.0, 10.0}, {Val(t("10")), Val(t("20"))})
                        Finally
                            d.ErasePlane.PerformClick()
                            d.Apply.PerformClick()
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub CodesAreSavedToTheLabelSet()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CODES)
                        Dim c As CodesA = Session.Panel(Of CodesA)()
                        c.Code.Text = "TR" : c.Block.Text = "TREE" : c.Layer.Text = "TREES" : c.Color.Text = "3"
                        c.SetCode.PerformClick()
                        c.Save.PerformClick()
                        loadmyblock()
                        Assert.Contains(myblock, Function(b) Trim(b.Code & "") = "TR" AndAlso Trim(b.block & "") = "TREE" AndAlso b.color = 3)
                    End Sub)
    End Sub

    ''' <summary>A point code of no block in the set takes the default block (Default_BlockIndex, 0-based), here the second code's, HT.</summary>
    <Fact>
    Public Sub ACodeOfNoBlockTakesTheDefaultBlock()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CODES)
                        Dim c As CodesA = Session.Panel(Of CodesA)()
                        For Each b() As String In {New String() {"TR", "TREE"}, New String() {"HT", "HEIGHT"}}
                            c.Code.Text = b(0) : c.Block.Text = b(1) : c.Layer.Text = b(1) : c.Color.Text = "2"
                            c.SetCode.PerformClick()
                        Next
                        c.Save.PerformClick()
                        OpenMainSet()
                        Dim p, saved As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        saved = p
                        p.Default_BlockIndex = CShort(Enumerable.Range(0, Myblockcount).First(Function(k) Trim(myblock(k).Code & "") = "HT"))
                        GlobalParams.generalParam.writeparameters(p)
                        Try
                            Assert.Equal("HEIGHT", Trim(myblock(listlookup(myblock, Myblockcount, "NOSUCH") - 1).block))
                        Finally
                            GlobalParams.generalParam.writeparameters(saved)
                        End Try
                    End Sub)
    End Sub

    ''' <summary>Point symbols of a label set other than Main clear the layer of each code's block before they are drawn again: B's LB, not C's LC.</summary>
    <Fact>
    Public Sub BlocksOfALabelSetClearTheLayerOfTheCodesOwnBlock()
        WithLabelSet("T49", Sub(tco)
                                Session.Execute(ID_TOPOGRAPHY_CODES)
                                Dim c As CodesA = Session.Panel(Of CodesA)()
                                For Each b As String In {"A", "B", "C"}
                                    c.Code.Text = b : c.Block.Text = "S" & b : c.Layer.Text = "L" & b : c.Color.Text = "2"
                                    c.SetCode.PerformClick()
                                Next
                                c.Save.PerformClick()
                                File.WriteAllLines(tco, {"Q1 10 20 100 B"})
                                Dim ents As New List(Of Object)
                                For Each l As String In {"LB", "LC"}
                                    Dim e As Object = acadapp.ActiveDocument.ModelSpace.AddLine(New Double() {0, 0, 0}, New Double() {1, 1, 0})
                                    e.Layer = l : ents.Add(e)
                                Next
                                CreateBlocks(0, True, False)
                                Assert.Equal({False, True}, ents.Select(Function(e) CType(acadapp.ActiveDocument.ModelSpace, IEnumerable).Cast(Of Object)().Contains(e)))
                                ents(1).Delete()
                            End Sub)
    End Sub

    ''' <summary>A symbol of the Main set with no attribute definitions is written as a whole block: BLOCK, its line, ENDBLK; one whose file is missing, as an empty block.</summary>
    <Fact>
    Public Sub BlocksOfTheMainSetEndEvenWithoutAttributes()
        WithLabelSet("MAIN", Sub(tco)
                                 ' The Main set's folder, as the program is installed with it.
                                 Directory.CreateDirectory(Path.Combine(AppPath, "Codes", "MAIN"))
                                 Session.Execute(ID_TOPOGRAPHY_CODES)
                                 Dim c As CodesA = Session.Panel(Of CodesA)()
                                 For Each b As String In {"B", "C"}
                                     c.Code.Text = b : c.Block.Text = "S" & b : c.Layer.Text = "L" & b : c.FileN.Text = "S" & b & ".dwg" : c.Color.Text = "2"
                                     c.SetCode.PerformClick()
                                 Next
                                 c.Save.PerformClick()
                                 ' The symbol where the import reads it (spelt codes, one folder with Codes where case counts).
                                 Directory.CreateDirectory(Path.Combine(AppPath, "codes", "MAIN"))
                                 File.WriteAllLines(Path.Combine(AppPath, "codes", "MAIN", "SB.dxf"), {"0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "0", "10", "0", "20", "0", "11", "1", "21", "1", "0", "ENDSEC", "0", "EOF"})
                                 File.WriteAllLines(tco, {"Q1 10 20 100 B", "Q2 30 40 100 C"})
                                 Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                                 CreateBlocks(0, True, False)
                                 Dim l() As String = File.ReadAllLines(Path.Combine(AppPath, "importit.dxf")).Select(Function(s) s.Trim()).ToArray()
                                 Assert.Equal(l.Count(Function(s) s = "BLOCK"), l.Count(Function(s) s = "ENDBLK"))
                             End Sub)
    End Sub

    ''' <summary>Runs body in a session under the label set given; the settings and the project's .tco, whose path body takes, are put back after.</summary>
    Private Shared Sub WithLabelSet(ByVal labelset As String, ByVal body As Action(Of String))
        Session.Run(Sub()
                        Dim p, saved As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(saved)
                        p = saved : p.labelset = labelset
                        Dim tco As String = project & ".tco", before() As String = If(File.Exists(tco), File.ReadAllLines(tco), Nothing)
                        GlobalParams.generalParam.writeparameters(p)
                        Try
                            body(tco)
                        Finally
                            GlobalParams.generalParam.writeparameters(saved)
                            If before Is Nothing Then File.Delete(tco) Else File.WriteAllLines(tco, before)
                        End Try
                    End Sub)
    End Sub

    ''' <summary>A border picked open (Esc, not Close) into empty arrays, as in a new project, is closed by the contours' Apply: topography and design.</summary>
    <Fact>
    Public Sub BorderPickedOpenIsClosedByApply()
        Session.Run(Sub()
                        TopoPlane()
                        Dim square() As Object = {New Double() {20, 20, 0}, New Double() {80, 20, 0}, New Double() {80, 80, 0}, New Double() {20, 80, 0}}
                        Dim t As TcontoursA = Session.Panel(Of TcontoursA)()
                        t.btnClose.PerformClick()
                        File.Delete(project & ".tca")
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        t = Session.Panel(Of TcontoursA)()
                        AcadStub.Input.Add(square)
                        t.Modebox.SelectedIndex = 2
                        WaitCad()
                        t.layer.PerformClick()
                        Dim topo As Integer = t.Coorlist.Items.Count
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        t.Clearall.PerformClick()
                        t.layer.PerformClick()
                        Session.Execute(ID_DESIGN_CONTOURS)
                        Dim c As DcontoursA = Session.Panel(Of DcontoursA)()
                        c.btnClose.PerformClick()
                        File.Delete(project & ".dca")
                        Session.Execute(ID_DESIGN_CONTOURS)
                        c = Session.Panel(Of DcontoursA)()
                        AcadStub.Input.Add(square)
                        c.Modebox.SelectedIndex = 2
                        WaitCad()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        c.btnApply.PerformClick()
                        Dim design As Integer = c.Coorlist.Items.Count
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(c.ToolDcontours.Items("Clearall"))
                        Assert.Equal({5, 5}, {topo, design})
                    End Sub)
    End Sub

    ''' <summary>A border point whose x PrintLine follows with fewer than four spaces (11 characters) comes back when the contours panel opens again: topography and design.</summary>
    <Fact>
    Public Sub BorderOfWideCoordinatesComesBackWhenThePanelOpensAgain()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim t As TcontoursA = Session.Panel(Of TcontoursA)()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        t.Clearall.PerformClick()
                        t.Coordeal.Text = "1234567.891 20"
                        Press(t.Coordeal, Keys.Enter)
                        t.btnClose.PerformClick()
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim topo() As Double = {tca_x(1), tca_y(1)}
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Panel(Of TcontoursA)().Clearall.PerformClick()
                        Session.Execute(ID_DESIGN_CONTOURS)
                        Dim c As DcontoursA = Session.Panel(Of DcontoursA)()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(c.ToolDcontours.Items("Clearall"))
                        c.Coordeal.Text = "1234567.891 20"
                        Press(c.Coordeal, Keys.Enter)
                        c.btnClose.PerformClick()
                        Session.Execute(ID_DESIGN_CONTOURS)
                        Dim design() As Double = {dca_x(1), dca_y(1)}
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(Session.Panel(Of DcontoursA)().ToolDcontours.Items("Clearall"))
                        Assert.Equal({1234567.891, 20, 1234567.891, 20}, topo.Concat(design))
                    End Sub)
    End Sub

    ''' <summary>Design names at automatic scale take it from the design points' own extents (150 m: 1:250, text 1) when the topography names layer is on and its symbols layer off.</summary>
    <Fact>
    Public Sub DesignNamesTakeTheScaleOfTheirOwnExtents()
        Session.Run(Sub()
                        Session.Execute(ID_DESIGN_COORDINATES)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Toolbar("Clearall")
                        surfaceFrm.AddRowToList("D1", 0, 0, 100)
                        surfaceFrm.AddRowToList("D2", 150, 150, 100)
                        Dim layers() As Integer = {LayersName("Topopointsnames"), LayersName("Topopointssymbols")}
                        Dim kept() As Short = {isLayerOn(layers(0)), isLayerOn(layers(1)), layersScaleIndex(LayersName("Designpointsnames"))}
                        isLayerOn(layers(0)) = 1 : isLayerOn(layers(1)) = 0 : layersScaleIndex(LayersName("Designpointsnames")) = 0
                        Try
                            updateDesignpoints()
                            CreatePoints(LayersName("Designpointsnames"), 1, 0, 0, 0, 0, 0, 0, False, False, 0)
                            Assert.Equal({"1", "1"}, EarthworksTests.Entities("Designpointsnames", "TEXT").Select(Function(e) e("40")))
                        Finally
                            isLayerOn(layers(0)) = kept(0) : isLayerOn(layers(1)) = kept(1) : layersScaleIndex(LayersName("Designpointsnames")) = kept(2)
                            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                            Toolbar("Clearall")
                        End Try
                    End Sub)
    End Sub

    ''' <summary>The style of a layer is Nothing, not an error, when the project's database cannot be opened.</summary>
    <Fact>
    Public Sub StyleOfALayerIsNothingWithoutTheProjectsDatabase()
        Session.Run(Sub()
                        Dim kept As String = project
                        project = Path.Combine(AppPath, "none")
                        Try
                            Assert.Null(GetStyleByLayer(LayersName("EWcontoursH")))
                        Finally
                            project = kept
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub SectionListsTheHeightsAlongThePickedLine()
        Session.Run(Sub()
                        TopoPlane()
                        Session.Execute(ID_DESIGN_SECTION)
                        Dim s As TsectA = Session.Panel(Of TsectA)()
                        s.StepBox.Text = "25"
                        AcadStub.Input.Add(New Double() {0, 50, 0}, New Double() {100, 50, 0})
                        s.PickLine.PerformClick()
                        Assert.Equal(5, s.Heights.Items.Count)
                        Assert.StartsWith("25.00  102.50", CStr(s.Heights.Items(1)))
                        ' Into the drawing: a folder in the way of section.dxf fails the export with a message; the
                        ' folder gone, OK again exports and closes the scales.
                        Dim dxf As String = AppPath & "/section.dxf", message As String = Nothing
                        Directory.CreateDirectory(dxf)
                        Session.Answer(" Section scales", Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                                                                      Session.Answer("Alrevan", Sub(m)
                                                                                                                                    message = CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m))
                                                                                                                                    m.DialogResult = DialogResult.OK
                                                                                                                                End Sub)
                                                                                                      CType(f, secscales).okbutton.PerformClick()
                                                                                                      Directory.Delete(dxf)
                                                                                                      CType(f, secscales).okbutton.PerformClick()
                                                                                                  End Sub)))
                        s.ToDrawing.PerformClick()
                        Assert.StartsWith("Access to the path", message)
                        Assert.True(File.Exists(dxf))
                    End Sub)
    End Sub

    <Fact>
    Public Sub View3DShowsTheTriangles()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        c.Triangles.Checked = True
                        TopoPlane()
                        c.Triangles.Checked = False
                        Session.Execute(ID_DESIGN_3D_VIEW)
                        Session.Panel(Of D3viewA)().View.PerformClick()
                        Assert.True(Global.Alrevan.My.MyProject.Forms.d3viewpic.Visible)
                        Global.Alrevan.My.MyProject.Forms.d3viewpic.Close()
                    End Sub)
    End Sub

    <Fact>
    Public Sub FlowDirectionPointsDownTheSlope()
        Session.Run(Sub()
                        TopoPlane()
                        Session.Click(Session.Panel(Of TcontoursA)().ToolTcontours2.Items("flow"))
                        Dim l() As String = File.ReadAllLines(project & ".l" & LayersName("FlowDirection"))
                        Dim i As Integer = Array.IndexOf(l, "LINE")
                        Assert.True(i > 0)
                        ' From (x1, y1) to (x2, y2): downhill is towards smaller x, y unchanged.
                        Assert.True(Val(l(i + 10)) < Val(l(i + 4)))
                        Assert.Equal(Val(l(i + 6)), Val(l(i + 12)), 3)
                    End Sub)
    End Sub

    <Fact>
    Public Sub WatershedRunsAlongTheRidge()
        Session.Run(Sub()
                        ' A roof: the ridge x = 50 at 110 falls to 100 at x = 0 and x = 100.
                        TopoPoints({0, 0, 100}, {0, 100, 100}, {50, 0, 110}, {50, 100, 110}, {100, 0, 100}, {100, 100, 100})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        c.layer.PerformClick()
                        Session.Click(c.ToolTcontours2.Items("Water"))
                        Dim l As Dictionary(Of String, String) = EarthworksTests.Entities("WaterShed", "LINE").Single()
                        Assert.Equal({50.0, 50.0, 100.0}, {Val(l("10")), Val(l("11")), Math.Abs(Val(l("21")) - Val(l("20")))})
                    End Sub)
    End Sub

    <Fact>
    Public Sub BorderLeavesTheOutsideOffTheSurface()
        Session.Run(Sub()
                        TopoPlane()
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        Try
                            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                            c.Clearall.PerformClick()
                            c.shrink.Checked = True
                            c.Coordeal.Text = "20 20,80 20,80 80,20 80"
                            Press(c.Coordeal, Keys.Enter)
                            c.Setb.PerformClick()
                            c.layer.PerformClick()
                            Assert.Equal(-99999.99F, GetHeightDll3(ObjptrTopo, 10, 10, 0, 0, 10))
                            Assert.Equal(105.0F, GetHeightDll3(ObjptrTopo, 50, 50, 0, 0, 10) / 100 + lh, 3)
                        Finally
                            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                            c.Clearall.PerformClick()
                            c.shrink.Checked = False
                            c.layer.PerformClick()
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub LocateModeTakesTheNearestPointsIntoTheBorder()
        Session.Run(Sub()
                        TopoPoints({20, 20, 100}, {80, 20, 106})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        c.Clearall.PerformClick()
                        AcadStub.Input.Add(New Double() {20.3, 20, 0}, New Double() {80, 19.8, 0})
                        c.Modebox.SelectedIndex = 1
                        WaitCad()
                        c.Modebox.SelectedIndex = 0
                        Dim names() As String = c.Coorlist.Items.Cast(Of Object).Select(Function(i) Trim(CStr(i))).ToArray()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        c.Clearall.PerformClick()
                        Assert.Equal({"P1", "P2"}, names)
                    End Sub)
    End Sub
    ''' <summary>The plane z = 100 + x / 10 + y / 20 on a 10 m grid over 0..40, with the given extra points, as the surface.</summary>
    Private Shared Sub GridPlane(ByVal ParamArray extra()() As Double)
        Dim p As New List(Of Double())
        For x As Integer = 0 To 40 Step 10
            For y As Integer = 0 To 40 Step 10
                p.Add(New Double() {x, y, 100 + x / 10 + y / 20})
            Next
        Next
        TopoPoints(p.Concat(extra).ToArray())
        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
    End Sub

    ''' <summary>A new line of the lines panel (menu id 303 topography, 403 design) from picks of the given points; the panel is left open.</summary>
    Private Shared Function PickLine(ByVal id As Integer, ByVal ParamArray xy()() As Double) As TbreaklineA
        Session.Execute(id)
        Dim b As TbreaklineA = Session.Panel(Of TbreaklineA)()
        Session.Click(b.ToolTBreakBottom.Items("NewL"))
        For Each p() As Double In xy
            AcadStub.Input.Add(New Double() {p(0), p(1), 0})
        Next
        b.modebox.SelectedIndex = 1
        WaitCad()
        Return b
    End Function

    ''' <summary>Closes the lines panel and drops its lines (the file and the arrays), which later tests would see.</summary>
    Private Shared Sub DropLines(ByVal b As TbreaklineA)
        b.Exitbutton.PerformClick()
        File.Delete(Session.ProjectFile(".Tbl"))
        tbreaknum = 0 : ReDim tbreak(0)
    End Sub

    <Fact>
    Public Sub PickedBreakLineCarriesTheSurface()
        Session.Run(Sub()
                        ' A point at x = 0 counts as none in the line's grid, so the line starts at x = 10.
                        GridPlane({10, 15, 110}, {40, 15, 110})
                        Try
                            PickLine(ID_TOPOGRAPHY_LINES, {10, 15}, {40, 15}).Exitbutton.PerformClick()
                            Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                            Session.Panel(Of TcontoursA)().layer.PerformClick()
                            Assert.Equal(110.0F, GetHeightDll3(ObjptrTopo, 20, 15, 0, 0, 10) / 100 + lh, 3)
                        Finally
                            File.Delete(Session.ProjectFile(".Tbl"))
                            tbreaknum = 0 : ReDim tbreak(0)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub TypedNamesGoIntoTheBreakLine()
        Session.Run(Sub()
                        TopoPoints({10, 20, 100}, {40, 60, 105}, {70, 20, 102})
                        Session.Execute(ID_TOPOGRAPHY_LINES)
                        Dim b As TbreaklineA = Session.Panel(Of TbreaklineA)()
                        Try
                            Session.Click(b.ToolTBreakBottom.Items("NewL"))
                            ' "P*", typed into the blank last row, names every point and is committed at once.
                            For Each c As Char In "P*" & vbCr
                                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(b.CoorGrid, {New KeyPressEventArgs(c)})
                            Next
                            With tbreak(tbreaknum)
                                Assert.Equal({"P1", "P2", "P3"}, { .CoorName(1), .CoorName(2), .CoorName(3)})
                                Assert.Equal({10.0, 40, 70, 20, 60, 20}, { .Coorx(1), .Coorx(2), .Coorx(3), .Coory(1), .Coory(2), .Coory(3)})
                                Assert.Equal(105.0F, .CoorH(2))
                            End With
                        Finally
                            DropLines(b)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub ErasedLineLeavesTheList()
        Session.Run(Sub()
                        TopoPoints({10, 20, 100}, {40, 60, 105}, {70, 20, 102})
                        Dim b As TbreaklineA = PickLine(ID_TOPOGRAPHY_LINES, {10, 20}, {40, 60})
                        Try
                            ' The panel comes anew and reads its lines back: an empty first line, then the two picked.
                            b = PickLine(ID_TOPOGRAPHY_LINES, {40, 60}, {70, 20})
                            b.lineslist.ClearSelected()
                            b.lineslist.SetSelected(1, True)
                            Session.Answer("", Sub(d) DirectCast(d, MessageForm).cmdYes.PerformClick())
                            Session.Click(b.ToolTBreakBottom.Items("DeleteButtom"))
                            Assert.Equal({"1", "2"}, b.lineslist.Items.Cast(Of String)())
                            Assert.Equal({40.0, 70}, {tbreak(2).Coorx(1), tbreak(2).Coorx(2)})
                        Finally
                            DropLines(b)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub LinesSavedAsDisReadBack()
        Session.Run(Sub()
                        TopoPoints({10, 20, 100}, {40, 60, 105})
                        Dim b As TbreaklineA = PickLine(ID_TOPOGRAPHY_LINES, {10, 20}, {40, 60})
                        Dim f As String = Path.Combine(AppPath, "lines.Dis")
                        Try
                            Session.Answer("Save As breaklines file", Sub(d) Session.ChooseFile(d, f))
                            Session.Click(b.ToolTBreakBottom.Items("SaveL"))
                            ' No: the read points join the points list.
                            Session.Answer("Read from .Dis file", Sub(d) Session.ChooseFile(d, f))
                            Session.Answer(AppVerName, Sub(d) d.DialogResult = DialogResult.No)
                            Session.Click(b.ToolTBreakBottom.Items("LoadL"))
                            With tbreak(1)
                                Assert.Equal({"Dis0", "Dis1"}, { .CoorName(1), .CoorName(2)})
                                Assert.Equal({10.0, 20, 100, 40, 60, 105}, { .Coorx(1), .Coory(1), .CoorH(1), .Coorx(2), .Coory(2), .CoorH(2)})
                            End With
                            Assert.Equal(1, tbreaknum)
                            ' A last record that starts a line of its own is read too.
                            File.AppendAllLines(f, {System.Text.RegularExpressions.Regex.Replace(File.ReadAllLines(f).Last(), "\d+(\s*)$", "9$1")})
                            Session.Answer("Read from .Dis file", Sub(d) Session.ChooseFile(d, f))
                            Session.Answer(AppVerName, Sub(d) d.DialogResult = DialogResult.No)
                            Session.Answer(AppVerName, Sub(d) d.DialogResult = DialogResult.No)
                            Session.Click(b.ToolTBreakBottom.Items("LoadL"))
                            Assert.Equal(2, tbreaknum)
                            Assert.Equal({40.0, 60}, {tbreak(2).Coorx(1), tbreak(2).Coory(1)})
                        Finally
                            DropLines(b)
                            File.Delete(f)
                            TopoPoints()
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub LinesFilteredFromTheDrawing()
        Session.Run(Sub()
                        acadapp.ActiveDocument.Layers.Add("BRK")
                        Dim pl As Object = acadapp.ActiveDocument.ModelSpace.AddLightWeightPolyline(New Double() {10, 20, 30, 40, 50, 60})
                        pl.Layer = "BRK"
                        pl.Elevation = 7
                        Session.Execute(ID_TOPOGRAPHY_LINES)
                        Dim b As TbreaklineA = Session.Panel(Of TbreaklineA)()
                        Try
                            Session.Click(b.ToolTBreakUp.Items("Filter"))
                            EditFilt.LayesList.SelectedItem = "BRK"
                            EditFilt.type1.SelectedItem = "LWPolyline"
                            EditFilt.Op1.Checked = True
                            EditFilt.Brk.Checked = True
                            ' Yes: the lines' points stay out of the points list.
                            Session.Answer("Attention", Sub(d) d.DialogResult = DialogResult.Yes)
                            Session.Answer(AppVerName, Sub(d) d.DialogResult = DialogResult.OK)
                            EditFilt.Allbutton.PerformClick()
                            Assert.Equal(1, tbreaknum)
                            With tbreak(1)
                                Assert.Equal(3, .numberofcoor)
                                Assert.Equal({10.0, 20, 7, 50, 60, 7}, { .Coorx(1), .Coory(1), .CoorH(1), .Coorx(3), .Coory(3), .CoorH(3)})
                            End With
                        Finally
                            pl.Delete()
                            EditFilt.Exitbutton.PerformClick()
                            b.Exitbutton.PerformClick()
                            ' The filter writes .tbl, the panel .Tbl: two files where names keep their case.
                            Array.ForEach(Directory.GetFiles(AppPath, "*.?bl"), AddressOf File.Delete)
                            tbreaknum = 0 : ReDim tbreak(0)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub LineHeightsRiseByDHAndComeBackFromTheSurface()
        Session.Run(Sub()
                        ' On z = 100 + x / 10 + y / 20: (10, 10) at 101.5, (30, 20) at 104.
                        GridPlane()
                        Dim b As TbreaklineA = PickLine(ID_TOPOGRAPHY_LINES, {10, 10}, {30, 20})
                        Try
                            Session.Answer("Add dH", Sub(d)
                                                         d.Controls.OfType(Of TextBox)().First().Text = "1.5"
                                                         d.DialogResult = DialogResult.OK
                                                     End Sub)
                            Session.Click(b.ToolTBreakBottom.Items("dh"))
                            Assert.Equal({103.0F, 105.5F}, {tbreak(2).CoorH(1), tbreak(2).CoorH(2)})
                            Session.Answer(AppVerName, Sub(d) d.DialogResult = DialogResult.Yes)
                            Session.Click(b.ToolTBreakUp.Items("GetT"))
                            Assert.Equal({101.5F, 104.0F}, {tbreak(2).CoorH(1), tbreak(2).CoorH(2)})
                        Finally
                            DropLines(b)
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub DesignLinesReportGivesTheLength()
        Session.Run(Sub()
                        Session.Execute(ID_DESIGN_COORDINATES)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Toolbar("Clearall")
                        surfaceFrm.AddRowToList("R1", 1, 1, 100)
                        surfaceFrm.AddRowToList("R2", 4, 5, 100)
                        Try
                            Dim b As TbreaklineA = PickLine(ID_DESIGN_LINES, {1, 1}, {4, 5})
                            Session.Click(b.ToolTBreakBottom.Items("Report"))
                            b.Exitbutton.PerformClick()
                            Assert.Contains(File.ReadAllLines(Session.ProjectFile(".rptn")), Function(r) r.Contains("points: 2") AndAlso r.EndsWith("length: 5.00"))
                        Finally
                            File.Delete(Session.ProjectFile(".Dbl"))
                            tbreaknum = 0 : ReDim tbreak(0)
                            Global.Alrevan.My.MyProject.Forms.greport.Close()
                            Session.Execute(ID_DESIGN_COORDINATES)
                            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                            Toolbar("Clearall")
                        End Try
                    End Sub)
    End Sub
    <Fact>
    Public Sub LocateTableDrawsTheReportAtThePickedPoint()
        Session.Run(Sub()
                        TopoPoints({10, 20, 30})
                        Toolbar("Report")
                        Global.Alrevan.My.MyProject.Forms.greport.Close()
                        AcadStub.Input.Add(New Double() {100, 200, 0})
                        Toolbar("Locatetable")
                        Dim l() As String = File.ReadAllLines(project & ".l" & LayersName("TopoTable"))
                        ' The table's frame starts at the picked point.
                        Dim e As Integer = Array.IndexOf(l, "ENTITIES")
                        Assert.Equal({"LINE", "100", "200"}, {l(e + 2), l(e + 6).Trim(), l(e + 8).Trim()})
                        Assert.Contains(l, Function(r) r.StartsWith("|   REFERENCE"))
                        Assert.Contains(l, Function(r) r.StartsWith("|P1") AndAlso r.Contains("10.000"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub BorderIsReadFromADisFile()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        ' Border 1's corners as the lines panel saves a .dis file: x in columns 11-20, y in 21-30, the line's number from 43.
                        Dim f As String = Path.Combine(AppPath, "border.dis")
                        File.WriteAllLines(f, {New Double() {20, 20}, New Double() {80, 20}, New Double() {80, 80}, New Double() {20, 80}}.Select(Function(p, i) String.Format("{0,6}    {1,10:0.00}{2,10:0.00} {3,9:0.00}  1", i + 1, p(0), p(1), 100)))
                        Session.Answer("Open", Sub(d) Session.ChooseFile(d, f))
                        Session.Click(c.Load)
                        Try
                            ' The border is closed by its first point.
                            Assert.Equal(5, c.Coorlist.Items.Count)
                            Assert.Equal({20.0, 80, 80, 20, 20, 20, 20, 80, 80, 20}, tca_x.Skip(1).Take(5).Concat(tca_y.Skip(1).Take(5)))
                        Finally
                            Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                            c.Clearall.PerformClick()
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub OnlyTheFirstBorderOfADisFileIsRead()
        Session.Run(Sub()
                        ' Borders 1 and 2 as the lines panel saves them (the line's number from column 43); border 2 starts at (50, 50).
                        Dim f As String = Path.Combine(AppPath, "borders.dis")
                        File.WriteAllLines(f, {New Double() {20, 20, 1}, New Double() {80, 20, 1}, New Double() {80, 80, 1}, New Double() {50, 50, 2}, New Double() {60, 50, 2}}.Select(Function(p, i) String.Format("{0,6}    {1,10:0.00}{2,10:0.00} {3,9:0.00}  {4}", i + 1, p(0), p(1), 100, p(2))))
                        ' Border 1, closed by its first point, in the topography and the design panel.
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim t As TcontoursA = Session.Panel(Of TcontoursA)()
                        Session.Answer("Open", Sub(d) Session.ChooseFile(d, f))
                        Session.Click(t.Load)
                        Dim topo() As Double = tca_x.Skip(1).Take(t.Coorlist.Items.Count).ToArray()
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        t.Clearall.PerformClick()
                        Session.Execute(ID_DESIGN_CONTOURS)
                        Dim c As DcontoursA = Session.Panel(Of DcontoursA)()
                        Session.Answer("Open", Sub(d) Session.ChooseFile(d, f))
                        Session.Click(c.ToolDcontours.Items("Load"))
                        Dim design() As Double = dca_x.Skip(1).Take(c.Coorlist.Items.Count).ToArray()
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        Session.Click(c.ToolDcontours.Items("Clearall"))
                        Assert.Equal({20.0, 80, 80, 20}, topo)
                        Assert.Equal({20.0, 80, 80, 20}, design)
                    End Sub)
    End Sub

    <Fact>
    Public Sub OpenKeepsABreakLinesFileOfAVersionNotToUpgrade()
        Session.Run(Sub()
                        Dim name As String = FileTests.NewProject()
                        ' The project's lines file (one line of two points) at 3.4 written with a decimal comma, as the lines'
                        ' loaders expect: its version reads as "3", no version the upgrade knows.
                        Dim lines() As String = {" 3,4 ", " 1 ", " 0 ", " 1 ", " 0 ", " 0 ", " 0 ", " 1 ", " 2 ", "P1", " 10 ", " 20 ", " 100 ", " 0 ", "P2", " 40 ", " 60 ", " 105 ", " 0 "}
                        File.WriteAllLines(project & ".Tbl", lines)
                        Try
                            FileTests.OpenProject(name)
                            Assert.Equal(lines, File.ReadAllLines(Session.ProjectFile(".Tbl")))
                        Finally
                            File.Delete(Session.ProjectFile(".Tbl"))
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub SortPutsTheRowsInNameOrder()
        Session.Run(Sub()
                        TopoPoints()
                        For Each n As String In {"C", "A", "B"}
                            surfaceFrm.AddRowToList(n, 1, 2, 3)
                        Next
                        Session.Answer("Warning!", Sub(d) d.DialogResult = DialogResult.OK)
                        Toolbar("Sort")
                        ' The blank row Clear all leaves sorts first.
                        Assert.Equal({"", "A", "B", "C"}, surfaceFrm.CoorListTopo.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                        Assert.Equal({"A 1.000 2.000 3.000", "B 1.000 2.000 3.000", "C 1.000 2.000 3.000"}, Names())
                    End Sub)
    End Sub
    <Fact>
    Public Sub DisplayHeightsLabelsTheContourThePickedLineCrosses()
        Session.Run(Sub()
                        TopoPlane()
                        Dim c As TcontoursA = Session.Panel(Of TcontoursA)()
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Dim old() As Short = p.Televations
                        ' Heights on every contour layer, as the options' elevation boxes set them.
                        p.Televations = New Short() {1, 1, 1, 1, 1}
                        GlobalParams.generalParam.writeparameters(p)
                        Dim f As String = project & ".l501"
                        Try
                            ' The line (45, 40)-(55, 40) crosses one contour, 105 at x = 50.
                            AcadStub.Input.Add(New Double() {45, 40, 0}, New Double() {55, 40, 0})
                            Session.Click(c.Display)
                            Dim l() As String = File.ReadAllLines(f).Select(Function(s) s.Trim()).ToArray()
                            Dim e As New Dictionary(Of String, String)
                            For i As Integer = Array.LastIndexOf(l, "TEXT") + 1 To l.Length - 2 Step 2
                                e(l(i)) = l(i + 1)
                            Next
                            ' The label's text and its alignment point, the crossing.
                            Assert.Equal({"105", "50", "40"}, {e("1"), e("11"), e("21")})
                            ' The labelled contour layer file still ends with the DXF trailer.
                            Dim t() As String = File.ReadAllLines(project & ".l" & LayersName("Topocontours0"))
                            Assert.Equal({"0", "ENDSEC", "0", "EOF"}, t.Skip(t.Length - 4))
                        Finally
                            p.Televations = old
                            GlobalParams.generalParam.writeparameters(p)
                            File.Delete(f)
                            c.layer.PerformClick()
                        End Try
                    End Sub)
    End Sub

    ''' <summary>The names of the points that a code entry ("C:" and the code) expands to in the mode.</summary>
    Private Shared Function CodePoints(ByVal entry As String, ByVal mode As Short) As String()
        Dim found As Ebordertype
        surfaceFrm.AnalyzeCODEexpand(entry, found, mode)
        Return Enumerable.Range(1, found.num).Select(Function(i) found.points(i).Name).ToArray()
    End Function

    <Fact>
    Public Sub CodeExpandsToThePointsOfThatCode()
        Session.Run(Sub()
                        TopoPoints()
                        surfaceFrm.AddRowToList("K1", 1, 2, 100, "KB")
                        surfaceFrm.AddRowToList("K2", 3, 4, 100, "XX")
                        ' The code matches whatever its case.
                        Assert.Equal({"K1"}, CodePoints("C:kb", 1))
                        Session.Execute(ID_DESIGN_COORDINATES)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Toolbar("Clearall")
                        surfaceFrm.AddRowToList("D1", 5, 6, 100, "KB")
                        Try
                            ' Mode 2 gives each point of the code once, the design points first.
                            Assert.Equal({"D1", "K1"}, CodePoints("C:KB", 2))
                        Finally
                            Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                            Toolbar("Clearall")
                        End Try
                    End Sub)
    End Sub
End Class

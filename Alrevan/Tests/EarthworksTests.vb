Imports Alrevan

''' <summary>Earthworks: the cut and fill between the topography and the design surfaces.</summary>
Public Class EarthworksTests

    ''' <summary>The topography from its points (x, y, z) and a flat design at level over their outline, each built by its Contours command.</summary>
    Friend Shared Sub Surfaces(ByVal level As Single, ByVal ParamArray topo()() As Double)
        TopoTests.TopoPoints(topo)
        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
        ' Opened twice: without a .dco file the first opening leaves the design list unbound.
        Session.Execute(ID_DESIGN_COORDINATES)
        Session.Execute(ID_DESIGN_COORDINATES)
        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Click(surfaceFrm.ToolbarTopo.Items("Clearall"))
        For Each p() As Double In topo
            surfaceFrm.AddRowToList("D" & p(0) & "_" & p(1), p(0), p(1), level)
        Next
        Session.Execute(ID_DESIGN_CONTOURS)
        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Panel(Of DcontoursA)().btnApply.PerformClick()
    End Sub

    ''' <summary>Lets the CAD worker finish a pick the panel started.</summary>
    Friend Shared Sub Settle()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While AcadCommands.AcadBackgroundWorker.IsBusy
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The topography z = 100 + x / 10 and a flat design at 105 over the square 0..100 (corners and
    ''' centre), each surface built by its Contours command, then the Triangles report with dH.
    ''' Gives the Total row: area, 3D area, cut area, cut, fill area, fill.
    ''' </summary>
    Private Shared Function TrianglesTotal(ByVal dH As String) As Double()
        Surfaces(105, {0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
        Session.Execute(ID_EARTHWORKS_TRIANGLES)
        Dim t As TrianglesA = Session.Panel(Of TrianglesA)()
        t.dH.Text = dH
        t.reportbutton.PerformClick()
        Dim total As String = File.ReadAllLines(Session.ProjectFile(".erp")).First(Function(l) l.Contains("Total"))
        Return total.Split("|"c).Skip(3).Take(6).Select(Function(v) Val(v)).ToArray()
    End Function

    ' dH 0: the centre point lies on the design, and the two triangles through it that cross x = 50
    ' split at it (each lone corner a pyramid, the rest by the mean of its four corners).
    <Theory>
    <InlineData("10", 0, 0, 10000, 100000)>
    <InlineData("-20", 10000, 200000, 0, 0)>
    <InlineData("0", 5000, 11979.17, 5000, 11979.17)>
    Public Sub TrianglesGiveTheCutAndFillOfTheDesignRaisedByDH(ByVal dH As String, ByVal cutArea As Double, ByVal cut As Double, ByVal fillArea As Double, ByVal fill As Double)
        Session.Run(Sub()
                        Dim t() As Double = TrianglesTotal(dH)
                        Assert.Equal(10000.0, t(0), 2)
                        Assert.Equal({cutArea, cut, fillArea, fill}, {t(2), t(3), t(4), t(5)})
                    End Sub)
    End Sub

    ''' <summary>z = 100 + x / 10 under a flat design at 101, the border picked as the square (5,5)-(15,15): cut and fill 12.5 each (on the grid's nodes), also when a picked point is deleted from it.</summary>
    <Fact>
    Public Sub GeneralApplyReportsTheCutAndFillInsideThePickedBorder()
        Session.Run(Sub()
                        Surfaces(101, {0, 0, 100}, {20, 0, 102}, {20, 20, 102}, {0, 20, 100})
                        Session.Execute(ID_EARTHWORKS_GENERAL)
                        Dim g As EwgenA = Session.Panel(Of EwgenA)()
                        ' Then picked again with (19,19) among its corners, and Delete takes that point off: the same report.
                        For Each picked As Double()() In {New Double()() {New Double() {5, 5}, New Double() {15, 5}, New Double() {15, 15}, New Double() {5, 15}},
                                                          New Double()() {New Double() {5, 5}, New Double() {15, 5}, New Double() {19, 19}, New Double() {15, 15}, New Double() {5, 15}}}
                            If picked.Length = 5 Then
                                Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                                Session.Click(g.Eraseg)
                            End If
                            AcadStub.Input.Add(picked)
                            g.Modebox.SelectedIndex = 1
                            Settle()
                            If picked.Length = 5 Then
                                g.Coorlist.SelectedIndex = 2
                                Session.Click(g.Delete)
                                Assert.Equal(4, g.Coorlist.Items.Count)
                            End If
                            g.reportbutton.PerformClick()
                            Assert.Equal(5, g.Coorlist.Items.Count)
                            Dim v() As Double = CStr(Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items(7)).Split("|"c).Skip(2).Take(4).Select(Function(t) Val(t)).ToArray()
                            Assert.Equal(12.5, v(0), 0.2)
                            Assert.Equal(12.5, v(1), 0.2)
                            Assert.Equal(50.0, v(2), 1.0)
                            Assert.Equal(50.0, v(3), 1.0)
                        Next
                    End Sub)
    End Sub

    ''' <summary>The entities of a type (LINE, TEXT) in a layer file the program wrote, each as its group codes and values.</summary>
    Friend Shared Function Entities(ByVal layer As String, ByVal type As String) As List(Of Dictionary(Of String, String))
        Dim l() As String = File.ReadAllLines(Session.ProjectFile(".l" & LayersName(layer))).Select(Function(s) s.Trim()).ToArray()
        Dim all As New List(Of Dictionary(Of String, String))
        For i As Integer = 0 To l.Length - 2 Step 2
            If l(i) = "0" Then all.Add(New Dictionary(Of String, String) From {{"0", l(i + 1)}}) Else If all.Count > 0 Then all.Last()(l(i)) = l(i + 1)
        Next
        Return all.Where(Function(e) e("0") = type).ToList()
    End Function

    ''' <summary>
    ''' The square (5,5)-(15,15) typed as a topography (302) or design (402) plane, then its
    ''' Planes Earthworks table (502/503) over z = 100 + x / 10 and a flat design at 101.
    ''' </summary>
    <Theory>
    <InlineData(ID_TOPOGRAPHY_PLANES, ID_EARTHWORKS_TOPO_PLANES)>
    <InlineData(ID_DESIGN_PLANES, ID_EARTHWORKS_DESIGN_PLANES)>
    Public Sub PlanesTableHoldsThePlanesCutFillAreaAndPerimeter(ByVal planes As Integer, ByVal earthworks As Integer)
        Session.Run(Sub()
                        Surfaces(101, {0, 0, 100}, {20, 0, 102}, {20, 20, 102}, {0, 20, 100})
                        Session.Execute(planes)
                        Dim d As Object = If(planes = ID_TOPOGRAPHY_PLANES, CObj(Session.Panel(Of TplanesA)()), Session.Panel(Of DplanesA)())
                        d.PlaneName.Text = "SQ"
                        d.NewPlane.PerformClick()
                        d.Coordeal.Text = "5 5,15 5,15 15,5 15"
                        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d.Coordeal, {New KeyEventArgs(Keys.Enter)})
                        Session.Execute(earthworks)
                        Dim e As EwplanesA = Session.Panel(Of EwplanesA)()
                        e.planeslist.SelectedIndex = e.planeslist.Items.IndexOf("SQ")
                        AcadStub.Input.Add(New Double() {100, 100})
                        e.reportbutton.PerformClick()
                        Dim t As List(Of String) = Entities("PlanesEW", "TEXT").Select(Function(x) x("1")).ToList()
                        Dim v() As Double = t.Skip(t.IndexOf("SQ") + 1).Select(Function(x) Val(x)).ToArray()
                        Assert.Equal(12.5, v(0), 0.2)
                        Assert.Equal(12.5, v(1), 0.2)
                        Assert.Equal({100.0, 40.0}, {v(4), v(5)})
                        ' The plane goes again: a design plane would shape the next tests' designs.
                        Session.Execute(planes)
                        d = If(planes = ID_TOPOGRAPHY_PLANES, CObj(Session.Panel(Of TplanesA)()), Session.Panel(Of DplanesA)())
                        d.Planeslist.SelectedIndex = d.Planeslist.Items.IndexOf("SQ")
                        d.ErasePlane.PerformClick()
                    End Sub)
    End Sub

    ''' <summary>A 20 by 20 grid of 10 m cells from (0,0) over a flat topography at 100 and design at 101: each cell fills 100; an X step of 0.5 is raised to 1.</summary>
    <Fact>
    Public Sub GridApplyReportsEachCellsCutAndFill()
        Session.Run(Sub()
                        Surfaces(101, {0, 0, 100}, {100, 0, 100}, {100, 100, 100}, {0, 100, 100})
                        ' The grid's report is an option of the earthworks (General earthworks' Options button).
                        Session.Execute(ID_EARTHWORKS_GENERAL)
                        Session.Answer(" Options", Sub(f)
                                                       DirectCast(GetType(Options).GetField("pageOptionsEarthworks", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), OptionsEarthworks).VolumesGrid.Checked = True
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of EwgenA)().Status)
                        Session.Execute(ID_EARTHWORKS_GRID)
                        Dim g As EwgridA = Session.Panel(Of EwgridA)()
                        g.BFX.Text = "0" : g.BFY.Text = "0" : g.BSX.Text = "20" : g.BSY.Text = "0" : g.ECX.Text = "20" : g.ECY.Text = "20"
                        g.Xsteps.Text = "10" : g.Ysteps.Text = "10"
                        g.reportbutton.PerformClick()
                        Dim r As List(Of String) = Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items.Cast(Of String).ToList()
                        Assert.Equal({100.0, 100.0, 100.0, 100.0}, r.Skip(7).Take(4).Select(Function(l) Val(l.Split("|"c)(4))))
                        Assert.Equal({0.0, 400.0}, r.First(Function(l) l.Contains("|Total")).Split("|"c).Skip(3).Take(2).Select(Function(v) Val(v)))
                        ' Locate table draws the report on EWtable, from its title to the ratio under the volumes inside the border.
                        AcadStub.Input.Add(New Double() {100, 0})
                        g.Locate.PerformClick()
                        Dim texts As List(Of String) = Entities("EWtable", "TEXT").Select(Function(t) t("1").Trim()).ToList()
                        Assert.Contains("Grids Earthworks - Computed grid = 10.00 * 10.00", texts)
                        Assert.Contains("Cut/Fill ratio: 0.00", texts)
                        ' A step below 1 is raised to 1: cells of 1 by 10 m, each filling 10.
                        g.Xsteps.Text = "0.5"
                        g.reportbutton.PerformClick()
                        Assert.Equal("1.00", g.Xsteps.Text)
                        r = Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items.Cast(Of String).ToList()
                        Assert.Equal({10.0, 10.0, 10.0, 10.0}, r.Skip(7).Take(4).Select(Function(l) Val(l.Split("|"c)(4))))
                    End Sub)
    End Sub

    ''' <summary>z = 100 + x / 10 under a flat design at 101, every 0.5: the cut/fill depth is 1 - x / 10, the 0 contour labelled too.</summary>
    <Fact>
    Public Sub ContoursDrawTheLinesOfEqualCutAndFill()
        Session.Run(Sub()
                        Surfaces(101, {0, 0, 100}, {20, 0, 102}, {20, 20, 102}, {0, 20, 100})
                        Session.Execute(ID_EARTHWORKS_CONTOURS)
                        Dim c As EcontoursA = Session.Panel(Of EcontoursA)()
                        c.Intervals.Text = "0.5"
                        c.Elevations.Checked = True
                        c.reportbutton.PerformClick()
                        Dim lines As List(Of Dictionary(Of String, String)) = Entities("EWcontours0", "LINE")
                        Dim x As Func(Of Double, Double) = Function(depth) lines.Where(Function(l) Val(l("30")) = depth).Average(Function(l) Val(l("10")))
                        ' Within a cell of the levels' grid (0.05).
                        Assert.Equal(5.0, x(0.5), 0.1)
                        Assert.Equal(10.0, x(0), 0.1)
                        Assert.Equal(15.0, x(-0.5), 0.1)
                        Assert.Contains("-0.50", Entities("EWcontoursH", "TEXT").Select(Function(l) l("1")))
                        ' The contour of no cut and no fill is labelled too.
                        Assert.Contains("0.00", Entities("EWcontoursH", "TEXT").Select(Function(l) l("1")))
                    End Sub)
    End Sub

    ''' <summary>Clear border brings back the Extents, so Apply covers the whole 30 by 30 surface, flat at 100 under a design at 101 (every node fills: fill 900 over 900 m2); Locate table draws the report on EWtable.</summary>
    <Fact>
    Public Sub GeneralClearBorderReportsTheExtentsAndLocatesTheTable()
        Session.Run(Sub()
                        Surfaces(101, {0, 0, 100}, {30, 0, 100}, {30, 30, 100}, {0, 30, 100})
                        Session.Execute(ID_EARTHWORKS_GENERAL)
                        Dim g As EwgenA = Session.Panel(Of EwgenA)()
                        AcadStub.Input.Add(New Double() {5, 5}, New Double() {15, 5}, New Double() {15, 15})
                        g.Modebox.SelectedIndex = 1
                        Settle()
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Click(g.Eraseg)
                        Assert.Equal({"Extents"}, g.Coorlist.Items.Cast(Of String))
                        g.reportbutton.PerformClick()
                        Dim v() As Double = CStr(Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items(7)).Split("|"c).Skip(2).Take(4).Select(Function(t) Val(t)).ToArray()
                        Assert.Equal({0.0, 900.0, 0.0, 900.0}, v)
                        AcadStub.Input.Add(New Double() {100, 0})
                        Session.Click(g.Locate)
                        Assert.Contains("General earthworks", Entities("EWtable", "TEXT").Select(Function(t) t("1").Trim()))
                        ' A picked border of two points does not close, so Apply gives no report, the second time too (not this Extents report).
                        Global.Alrevan.My.MyProject.Forms.greport.Close()
                        AcadStub.Input.Add(New Double() {5, 5}, New Double() {15, 5})
                        g.Modebox.SelectedIndex = 1
                        Settle()
                        g.reportbutton.PerformClick()
                        g.reportbutton.PerformClick()
                        Assert.False(Application.OpenForms.OfType(Of greport)().Any())
                    End Sub)
    End Sub

    ''' <summary>The grid's input rules: no steps, or more than 32757 cells, stop Apply with a message.</summary>
    <Theory>
    <InlineData("", "20", "Grid's steps is not specified")>
    <InlineData("10", "2000", "Error in Grid. Please check coordinates")>
    Public Sub GridRefusesMissingStepsAndTooManyCells(ByVal steps As String, ByVal side As String, ByVal message As String)
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100}, {20, 0, 100}, {0, 20, 100})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        Session.Execute(ID_EARTHWORKS_GRID)
                        Dim g As EwgridA = Session.Panel(Of EwgridA)()
                        g.BFX.Text = "0" : g.BFY.Text = "0" : g.BSX.Text = side : g.BSY.Text = "0" : g.ECX.Text = side : g.ECY.Text = side
                        g.Xsteps.Text = steps : g.Ysteps.Text = steps
                        Dim n As Integer = Session.Unanswered.Count
                        g.reportbutton.PerformClick()
                        Assert.Equal({"Error message: " & message}, Session.Unanswered.Skip(n))
                    End Sub)
    End Sub
End Class

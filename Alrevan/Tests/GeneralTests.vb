Imports Alrevan

''' <summary>The General menu: caption, coordinates frame, frames, reservoirs, project parameters, filtering.</summary>
Public Class GeneralTests

    ''' <summary>The eight caption lines typed, OK: the project's .cap holds them.</summary>
    <Fact>
    Public Sub CaptionOkWritesItsLinesToTheProjectsCap()
        Session.Run(Sub()
                        Session.Execute(ID_GENERAL_CAPTION)
                        Dim c As Captionsform = Global.Alrevan.My.MyProject.Forms.Captionsform
                        For i As Integer = 0 To 7
                            c.Lines(i).Text = "L" & i
                        Next
                        c.okbutton.PerformClick()
                        Assert.Equal(Enumerable.Range(0, 8).Select(Function(i) "L" & i), File.ReadAllLines(Session.ProjectFile(".cap")))
                    End Sub)
    End Sub

    ''' <summary>The frame (0,0)-(200,100) every 100: its four sides, a cross (two lines) at each of the six grid points, and the grid's coordinates.</summary>
    <Fact>
    Public Sub CoordinatesFrameDrawsItsSidesCrossesAndCoordinates()
        Session.Run(Sub()
                        Session.Execute(ID_GENERAL_COORDINATES_FRAME)
                        Dim b As BordcoraA = Session.Panel(Of BordcoraA)()
                        b.X1.Text = "200" : b.Y1.Text = "100" : b.X2.Text = "0" : b.Y2.Text = "0" : b.Steps.Text = "100"
                        b.Frameborder.Checked = True : b.Crosses.Checked = True
                        b.reportbutton.PerformClick()
                        Assert.Equal(16, EarthworksTests.Entities("Frame", "LINE").Count)
                        Assert.Equal({"0.00", "0.00", "100.00", "100.00", "200.00"}, EarthworksTests.Entities("Frame", "TEXT").Select(Function(t) t("1")).OrderBy(Function(t) Val(t)))
                    End Sub)
    End Sub

    ''' <summary>Add places an A4 sheet (297 by 210 mm at the frame's scale) at the picked corner; Apply keeps it in the .bor.</summary>
    <Fact>
    Public Sub FramesMakerAddsAnA4SheetAtThePickedCorner()
        Session.Run(Sub()
                        Session.Execute(ID_GENERAL_FRAME_MAKER)
                        Dim f As FrmBorMakerA = Session.Panel(Of FrmBorMakerA)()
                        Dim n As Integer = f.borlist.Items.Count
                        AcadStub.Input.Add(New Double() {10, 20})
                        f.Addbutton.PerformClick()
                        f.reportbutton.PerformClick()
                        Assert.Equal(n + 1, f.borlist.Items.Count)
                        Dim c()() As Double = File.ReadAllLines(Session.ProjectFile(".bor")).Skip(1 + 4 * n).Select(Function(l) l.Split(","c).Take(2).Select(Function(v) Val(v)).ToArray()).ToArray()
                        Assert.Equal({10.0, 20.0}, c(0))
                        Assert.Equal({c(1)(0), 20.0}, c(1))
                        Assert.Equal(297 / 210, (c(2)(0) - 10) / (c(2)(1) - 20), 6)
                        Assert.Equal({10.0, c(2)(1)}, c(3))
                        f.borlist.SetSelected(n, True)
                        f.Deletebutton.PerformClick()
                    End Sub)
    End Sub

    ''' <summary>A flat design at 100 inside a selected 10 by 10 polyline, levels 100 to 102: capacities 0, 100, 200 (on the grid's nodes).</summary>
    <Fact>
    Public Sub ReservoirReportsTheCapacityAtEachLevel()
        Session.Run(Sub()
                        EarthworksTests.Surfaces(100, {0, 0, 99}, {20, 0, 99}, {20, 20, 99}, {0, 20, 99})
                        Session.Execute(ID_GENERAL_RESERVOIR)
                        Dim c As CapaA = Session.Panel(Of CapaA)()
                        AcadStub.Input.Add(acadapp.ActiveDocument.ModelSpace.AddLightWeightPolyline(New Double() {5, 5, 15, 5, 15, 15, 5, 15}))
                        c.Modebox.SelectedIndex = 1
                        EarthworksTests.Settle()
                        c.Fromlevel.Text = "100" : c.Tolevel.Text = "102" : c.Steplevel.Text = "1"
                        c.reportbutton.PerformClick()
                        Dim cap() As Double = Global.Alrevan.My.MyProject.Forms.greport.Listnew.Items.Cast(Of String).Skip(5).Take(3).Select(Function(l) Val(l.Split("|"c)(3))).ToArray()
                        Assert.Equal(0.0, cap(0))
                        Assert.Equal(100.0, cap(1), 2.0)
                        Assert.Equal(200.0, cap(2), 4.0)
                    End Sub)
    End Sub

    ''' <summary>The grid of the 20 by 20 topography: 401 nodes a side, its base level the lowest point + 250; 4 points in each surface.</summary>
    <Fact>
    Public Sub ProjectParametersShowTheSurfacesGrid()
        Session.Run(Sub()
                        EarthworksTests.Surfaces(101, {0, 0, 100}, {20, 0, 102}, {20, 20, 102}, {0, 20, 100})
                        Session.Execute(ID_GENERAL_PROJECT_PARAMETERS)
                        Dim v As List(Of String) = Session.Panel(Of PparamA)().Values.Items.Cast(Of String).ToList()
                        Assert.Contains("Grid nodes X    401", v)
                        Assert.Contains("Base level      350", v)
                        Assert.Contains("Topo. points    4", v)
                        Assert.Contains("Design points   4", v)
                    End Sub)
    End Sub

    ''' <summary>The vertices of a polyline on the chosen layer become topography points; with the options' minimum distance 30, (30,40) goes (28.3 from the first point).</summary>
    <Theory>
    <InlineData("", "10,20 30,40 50,60")>
    <InlineData("30", "10,20 50,60")>
    Public Sub FilteringTakesTheDrawnPolylinesVerticesAsTopographyPoints(ByVal minDistance As String, ByVal points As String)
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100})
                        acadapp.ActiveDocument.Layers.Add("SURV" & minDistance)
                        Dim pl As Object = acadapp.ActiveDocument.ModelSpace.AddLightWeightPolyline(New Double() {10, 20, 30, 40, 50, 60})
                        pl.Layer = "SURV" & minDistance
                        Session.Execute(ID_GENERAL_FILTERING)
                        Dim f As EditFiltA = Session.Panel(Of EditFiltA)()
                        f.Optionsbutton.PerformClick()
                        Dim o As EditFiltOptionsA = Session.Panel(Of EditFiltOptionsA)()
                        o.chk_ReducePolyPoints.Checked = minDistance <> ""
                        o.txtPolyMinDistance.Text = minDistance
                        o.okbutton.PerformClick()
                        f.LayesList.SetSelected(f.LayesList.Items.IndexOf("SURV" & minDistance), True)
                        f.type1.SetSelected(3, True)
                        f.Op1.Checked = True
                        f.Allbutton.PerformClick()
                        pl.Delete()
                        Assert.Equal(points, String.Join(" ", Tpontslist.Skip(2).Select(Function(p) Val(p.x) & "," & Val(p.y))))
                    End Sub)
    End Sub

    ''' <summary>More than 15000 filtered topography points turn the topography point labels off (names, elevations); the design ones stay.</summary>
    <Fact>
    Public Sub FilteringMoreThan15000PointsTurnsTheTopographyLabelsOff()
        Session.Run(Sub()
                        Dim p, saved As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(saved)
                        p = saved
                        p.tpn = 1 : p.tpe = 1 : p.dpn = 1
                        GlobalParams.generalParam.writeparameters(p)
                        ' The filter counts its points across runs; the count is put back after.
                        Dim total As Reflection.FieldInfo = GetType(GeneralFiltering).GetField("TotalPoints", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
                        Dim before As Object = total.GetValue(Nothing)
                        acadapp.ActiveDocument.Layers.Add("MANY")
                        Dim pl As Object = acadapp.ActiveDocument.ModelSpace.AddLightWeightPolyline(Enumerable.Range(0, 30002).Select(Function(i) CDbl(i)).ToArray())
                        pl.Layer = "MANY"
                        Try
                            Session.Execute(ID_GENERAL_FILTERING)
                            Dim f As EditFiltA = Session.Panel(Of EditFiltA)()
                            f.Optionsbutton.PerformClick()
                            Dim o As EditFiltOptionsA = Session.Panel(Of EditFiltOptionsA)()
                            o.chk_ReducePolyPoints.Checked = False
                            o.okbutton.PerformClick()
                            f.LayesList.SetSelected(f.LayesList.Items.IndexOf("MANY"), True)
                            f.type1.SetSelected(3, True)
                            f.Op1.Checked = True
                            f.Allbutton.PerformClick()
                            GlobalParams.generalParam.readparameters(p)
                            Assert.Equal({0, 0, 1}, {CInt(p.tpn), CInt(p.tpe), CInt(p.dpn)})
                        Finally
                            pl.Delete()
                            TopoTests.TopoPoints({0, 0, 100})
                            total.SetValue(Nothing, before)
                            GlobalParams.generalParam.writeparameters(saved)
                        End Try
                    End Sub)
    End Sub
End Class

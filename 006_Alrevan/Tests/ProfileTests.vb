Imports Alrevan

''' <summary>Roads vertical alignment: the profile panes and the design grade with its vertical curves.</summary>
Public Class ProfileTests

    <Fact>
    Public Sub VerticalAlignmentOpensTheRoadsProfilePanes()
        Session.Run(Sub()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(703)
                        Assert.Same(RoadsVAList, Session.Panel(Of VerticalAlignmentListA)())
                        Assert.Equal("Roads Vertical Alignment", PanesRight.Title)
                        Assert.Equal("Vertical Alignment", PanesBottom.Title)
                        Assert.Same(Longtdu, Session.Panel(Of VerticalAlignmentBottomA)())
                    End Sub)
    End Sub

    ''' <summary>
    ''' The road of RoadsTests.Alignment over the topography z = 100 + x / 10, its profile opened and
    ''' applied with the PVIs (0, 100), (100, 102) with a 100 m curve, (178.54, 100.4292): grades +2%, -2%.
    ''' </summary>
    Friend Shared Function Profile() As SDFGrid.SDFlexGrid
        TopoTests.TopoPoints({0, -100, 100}, {300, -100, 130}, {300, 200, 130}, {0, 200, 100})
        Session.Execute(301)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
        RoadsTests.Alignment("").okbutton.PerformClick()
        Session.Execute(703)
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
                        Session.Execute(1202)
                        Assert.Equal(45.0, Vertices(dxf, "LONGEXIST").First(Function(p) p(0) = 25)(1), 3)
                        Assert.Equal(35.0, Vertices(dxf, "LONGDESIGN").First(Function(p) p(0) = 100)(1), 3)
                        Assert.Empty(Vertices(dxf, "LONGFRAME"))
                        Session.Answer(" Print to scale", Sub(f) CType(f, RoadScale).okbutton.PerformClick())
                        Session.Execute(1203)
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
                        Session.Answer("Define designed slope", Sub(f)
                                                                    CType(f, RoadVerticalSlopesA).SlopeText.Text = "-1"
                                                                    CType(f, RoadVerticalSlopesA).ToText.Text = "190"
                                                                    CType(f, RoadVerticalSlopesA).okbutton.PerformClick()
                                                                End Sub)
                        Session.Click(Longtdu.ToolbarDES.Items("Ucs"))
                        Assert.Equal({"190.00", "100.315", "-1.00"}, {d.get_TextMatrix(4, 1), d.get_TextMatrix(4, 2), d.get_TextMatrix(4, 3)})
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
                        Session.Answer("Import Section", Sub(f) Session.ChooseFile(f, file))
                        Session.Answer("Warnning", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Answer("Select table", designed)
                        Session.Click(RoadsVAList.Toolbar1.Items("Loadfrom_button"))
                        Assert.Equal({"0", "100", "178.54"}, Enumerable.Range(1, 3).Select(Function(r) Val(d.get_TextMatrix(r, 1)).ToString()))
                        Assert.Equal(100, Val(d.get_TextMatrix(2, 4)))
                    End Sub)
    End Sub
End Class

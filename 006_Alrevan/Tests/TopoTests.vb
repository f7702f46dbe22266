Imports Alrevan

''' <summary>Topography: points in, the triangulated surface, its heights and contours out.</summary>
Public Class TopoTests

    ''' <summary>The topography points become the given ones (x, y, z): the list is cleared through its toolbar first.</summary>
    Friend Shared Sub TopoPoints(ByVal ParamArray xyz()() As Double)
        Session.Execute(300)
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
                        Session.Execute(301)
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
                        Session.Execute(301)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        ' Heights are kept in hundredths above the base level lh, the lowest point + 250.
                        Assert.Equal(350S, lh)
                        Assert.Equal(-99999.99F, GetHeightDll3(ObjptrTopo, 90, 90, 0, 0, 10))
                        Assert.Equal(-24000.0F, GetHeightDll3(ObjptrTopo, 105, 0, 1, 1, 10))
                        Assert.Equal(-99999.99F, GetHeightDll3(ObjptrTopo, 130, 0, 1, 1, 10))
                    End Sub)
    End Sub
End Class

Imports Alrevan

''' <summary>Roads: the roads list and the horizontal alignment, on the project's .rod database.</summary>
Public Class RoadsTests

    ''' <summary>Adds a road through the Roads List pane; gives its id and name.</summary>
    Friend Shared Function NewRoad() As String()
        Session.Execute(700)
        Session.Panel(Of EditCenterA)().Newbutton.PerformClick()
        Return Session.Rows(".rod", "select road, RoadName from roadslist order by indexput").Last()
    End Function

    <Fact>
    Public Sub RoadsListAddsRoadsWithTheirTablesAndDeletesThem()
        Session.Run(Sub()
                        Dim a() As String = NewRoad(), b() As String = NewRoad()
                        Assert.Equal("r" & Val(Mid(a(0), 2)) + 1, b(0))
                        Assert.Equal("Road" & Mid(b(0), 2), b(1))
                        Assert.Equal({-20.0, 20.0}, Session.Rows(".rod", "select Left5, Right5 from roadslist where road = '" & a(0) & "'")(0).Select(Function(v) Val(v)))
                        Assert.Single(Session.Rows(".rod", "select name from sqlite_master where name = '" & a(0) & "names'"))
                        Dim list As EditCenterA = Session.Panel(Of EditCenterA)()
                        list.RoadsGrid.Row = Enumerable.Range(1, list.RoadsGrid.Rows - 1).First(Function(r) list.RoadsGrid.get_TextMatrix(r, 1) = a(0))
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        list.Deletebutton.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select road from roadslist where road = '" & a(0) & "'"))
                        Assert.Empty(Session.Rows(".rod", "select name from sqlite_master where name like '" & a(0) & "n%'"))
                        Assert.Single(Session.Rows(".rod", "select road from roadslist where road = '" & b(0) & "'"))
                    End Sub)
    End Sub

    ''' <summary>A new road with the IPs (0,0), (100,0) radius 50 with the clothoids given, (100,100), computed in its pane.</summary>
    Friend Shared Function Alignment(ByVal clothoid As String) As CenterA
        Dim road() As String = NewRoad()
        Session.Execute(701)
        Dim c As CenterA = Session.Panel(Of CenterA)()
        c.Roadselect.SelectedIndex = c.Roadselect.Items.IndexOf(road(1))
        c.IPGrid.Rows = 4
        Dim ips()() As String = {New String() {"A", "0", "0", "", "", ""}, New String() {"B", "100", "0", "50", clothoid, clothoid}, New String() {"C", "100", "100", "", "", ""}}
        For r As Integer = 1 To 3
            For k As Integer = 0 To 5
                c.IPGrid.set_TextMatrix(r, k, ips(r - 1)(k))
            Next
        Next
        c.Computebutton.PerformClick()
        Return c
    End Function

    <Theory>
    <InlineData("", "50.00 50.00 128.54 128.54", "178.54")>
    <InlineData("20", "39.68 59.68 118.22 138.22", "177.90")>
    Public Sub AlignmentGivesTheCurvePointsOfAnIP(ByVal clothoid As String, ByVal points As String, ByVal length As String)
        Session.Run(Sub()
                        Dim c As CenterA = Alignment(clothoid)
                        Assert.Equal(points, String.Join(" ", Enumerable.Range(3, 4).Select(Function(k) c.ElemGrid.get_TextMatrix(1, k))))
                        Assert.Equal(length, c.dist2.Text)
                        c.okbutton.PerformClick()
                        Assert.Equal({"A", "B", "C"}, Session.Rows(".rod", "select ip from centerlines where road = '" & ROADS.Globalvalue & "' order by indexput").Select(Function(r) r(0)))
                    End Sub)
    End Sub

    <Fact>
    Public Sub StationAndOffsetToCoordinatesAndBackFromAPick()
        Session.Run(Sub()
                        Alignment("").okbutton.PerformClick()
                        Session.Execute(702)
                        Dim s As RStaCompA = Session.Panel(Of RStaCompA)()
                        s.Roadselect.SelectedIndex = s.Roadselect.Items.Count - 1
                        s.CoordGrid.Rows = 2
                        s.CoordGrid.set_TextMatrix(1, 1, "60")
                        s.CoordGrid.set_TextMatrix(1, 2, "-5")
                        s.ToCoord.PerformClick()
                        Assert.Equal({"58.94", "5.90"}, {s.CoordGrid.get_TextMatrix(1, 3), s.CoordGrid.get_TextMatrix(1, 4)})
                        AcadStub.Input.Add(New Double() {58.94, 5.897, 0})
                        s.Pickbutton.PerformClick()
                        Dim last As Integer = Enumerable.Range(1, s.CoordGrid.Rows - 1).Last(Function(r) s.CoordGrid.get_TextMatrix(r, 3) <> "")
                        Assert.Equal({"60.00", "-5.00"}, {s.CoordGrid.get_TextMatrix(last, 1), s.CoordGrid.get_TextMatrix(last, 2)})
                    End Sub)
    End Sub
End Class

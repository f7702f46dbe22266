Imports Alrevan

''' <summary>The Geometry menu: each panel opened by its menu id, filled row by row, computed.</summary>
Public Class GeometryTests

    ''' <summary>
    ''' Opens the panel of the command, fills its rows from the top ("x,y" for a point row, a value
    ''' otherwise, rows split by "|"), presses Compute and gives the panel and its result text.
    ''' </summary>
    Friend Shared Function Compute(ByVal id As Integer, ByVal rows As String) As CogoPanel
        Session.Execute(id)
        Dim panel As CogoPanel = Session.Panel(Of CogoPanel)()
        Dim values As New Queue(Of String)(rows.Split("|"c))
        For Each c As Control In panel.Controls.Cast(Of Control).OrderBy(Function(k) k.Top)
            If TypeOf c Is CogoPoint Then
                Dim xy() As String = values.Dequeue().Split(","c)
                DirectCast(c, CogoPoint).PX.Text = xy(0)
                DirectCast(c, CogoPoint).PY.Text = xy(1)
            ElseIf TypeOf c Is TextBox AndAlso c IsNot panel.Result AndAlso values.Count > 0 Then
                c.Text = values.Dequeue()
            End If
        Next
        panel.okbutton.PerformClick()
        Return panel
    End Function

    <Theory>
    <InlineData(1017, "0,0|90|100", "Point: X 100.000  Y 0.000")>
    <InlineData(1010, "0,0|100,0", "Distance: 100.000")>
    <InlineData(1009, "0,0|0,100|100,0", "Angle: 90.0000")>
    <InlineData(1025, "0,0|90|100|10", "Point: X 100.000  Y -10.000")>
    <InlineData(10311, "0,0|0,200|100|10", "Point: X 10.000  Y 100.000")>
    <InlineData(1011, "0,0|70.7107|100,0|70.7107", "Right of A-B: X 50.000  Y -50.000")>
    <InlineData(1012, "0,0|100,0||45|45", "Point: X 50.000  Y -50.000")>
    <InlineData(1013, "0,100|100,0|0,-100|0|90|180", "Station: X 0.000  Y 0.000")>
    <InlineData(1014, "-100,0|100,0|0,0|50", "Point 1: X 50.000  Y 0.000")>
    <InlineData(1015, "0,0|100,100|0,100|100,0", "Point: X 50.000  Y 50.000")>
    <InlineData(1016, "0,0|0,200|50", "Point: X 0.000  Y 50.000")>
    <InlineData(1023, "10,20|5|-5", "Point: X 15.000  Y 15.000")>
    <InlineData(1019, "0,0|100,0|30,-20", "Offset: 20.000")>
    <InlineData(1021, "0,0|100,0|60", "Tangent length: 80.000")>
    <InlineData(1003, "0,0|100,0|50", "Arc length: 157.080")>
    <InlineData(1004, "0,100|100,0|0,-100", "Radius: 100.000")>
    Public Sub PanelGivesTheHandComputedResult(ByVal id As Integer, ByVal rows As String, ByVal expected As String)
        Session.Run(Sub() Assert.Contains(expected, Compute(id, rows).Result.Text))
    End Sub

    <Fact>
    Public Sub AnglesFollowTheUnitsChosenInGeometryParameters()
        Session.Run(Sub()
                        Try
                            SetUnits(grads:=True)
                            Dim p As GeneralParameters.Parameters
                            GlobalParams.generalParam.readparameters(p)
                            Assert.Equal(0S, p.gunits)
                            Assert.Contains("Point: X 100.000  Y 0.000", Compute(1017, "0,0|100|100").Result.Text)
                        Finally
                            SetUnits(grads:=False)
                        End Try
                        Assert.Contains("Point: X 70.711  Y 70.711", Compute(1017, "0,0|45|100").Result.Text)
                    End Sub)
    End Sub

    Private Shared Sub SetUnits(ByVal grads As Boolean)
        Session.Execute(1022)
        Dim panel As GparamA = Session.Panel(Of GparamA)()
        panel.Grads.Checked = grads
        panel.Degrees.Checked = Not grads
        panel.okbutton.PerformClick()
    End Sub

    <Fact>
    Public Sub WrongDataAndNoSolutionAreSaid()
        Session.Run(Sub()
                        Assert.Equal("Missing or wrong data", Compute(1017, "0,0|x|100").Result.Text)
                        Assert.Equal("No solution", Compute(1015, "0,0|100,0|0,10|100,10").Result.Text)
                        Assert.Equal("No solution", Compute(1003, "0,0|100,0|40").Result.Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AddPutsTheResultIntoTheTopographyPoints()
        Session.Run(Sub()
                        Compute(1017, "0,0|90|100").addbutton.PerformClick()
                        Dim p As MyTopo.TDpoints = MyTopo.Tpontslist.Last()
                        Assert.Equal({"100.000", "0.000"}, {p.x, p.y})
                    End Sub)
    End Sub
End Class

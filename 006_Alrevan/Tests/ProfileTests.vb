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
End Class

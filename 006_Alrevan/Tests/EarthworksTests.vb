Imports Alrevan

''' <summary>Earthworks: the cut and fill between the topography and the design surfaces.</summary>
Public Class EarthworksTests

    ''' <summary>
    ''' The topography z = 100 + x / 10 and a flat design at 105 over the square 0..100 (corners and
    ''' centre), each surface built by its Contours command, then the Triangles report with dH.
    ''' Gives the Total row: area, 3D area, cut area, cut, fill area, fill.
    ''' </summary>
    Private Shared Function TrianglesTotal(ByVal dH As String) As Double()
        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
        Session.Execute(301)
        Session.Panel(Of TcontoursA)().layer.PerformClick()
        ' Opened twice: without a .dco file the first opening leaves the design list unbound (reported).
        Session.Execute(400)
        Session.Execute(400)
        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Click(surfaceFrm.ToolbarTopo.Items("Clearall"))
        For Each p() As Double In {New Double() {0, 0}, New Double() {100, 0}, New Double() {100, 100}, New Double() {0, 100}, New Double() {50, 50}}
            surfaceFrm.AddRowToList("D" & p(0) & "_" & p(1), p(0), p(1), 105)
        Next
        Session.Execute(401)
        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
        Session.Panel(Of DcontoursA)().btnApply.PerformClick()
        Session.Execute(501)
        Dim t As TrianglesA = Session.Panel(Of TrianglesA)()
        t.dH.Text = dH
        t.reportbutton.PerformClick()
        Dim total As String = File.ReadAllLines(Session.ProjectFile(".erp")).First(Function(l) l.Contains("Total"))
        Return total.Split("|"c).Skip(3).Take(6).Select(Function(v) Val(v)).ToArray()
    End Function

    <Theory>
    <InlineData("10", 0, 0, 10000, 100000)>
    <InlineData("-20", 10000, 200000, 0, 0)>
    Public Sub TrianglesGiveTheCutAndFillOfTheDesignRaisedByDH(ByVal dH As String, ByVal cutArea As Double, ByVal cut As Double, ByVal fillArea As Double, ByVal fill As Double)
        Session.Run(Sub()
                        Dim t() As Double = TrianglesTotal(dH)
                        Assert.Equal(10000.0, t(0), 2)
                        Assert.Equal({cutArea, cut, fillArea, fill}, {t(2), t(3), t(4), t(5)})
                    End Sub)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Asked when a selected polyline (design planes, SegmentFrom 1, or filtering, SegmentFrom 2)
''' has arcs: the distance between the points its arcs are turned into
''' (PlaneSegmentArcDelta of the settings).
''' </summary>
Friend Class DPlanesArcSeg

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DPlanesArcSeg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        ArcDelta.Text = CStr(If(p.PlaneSegmentArcDelta > 0, p.PlaneSegmentArcDelta, 1))
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        If Val(ArcDelta.Text) > 0 Then p.PlaneSegmentArcDelta = CSng(Val(ArcDelta.Text))
        generalParam.writeparameters(p)
        Close()
    End Sub

End Class

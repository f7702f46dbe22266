''' <summary>
''' Horizontal alignment page of the Options dialog, filled and read by Load_Status_Roads and
''' Save_Status_Roads. The precision buttons keep the vertical and cross-section pages on the same
''' choice through the dialog.
''' </summary>
Friend Class OptionsRoadsHorizontal

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Sets the controls that depend on another choice before the stored values arrive.</summary>
    Public Sub InitControls()
        opbTrueLength.Enabled = opbCubicParabola.Checked
        opbHorizProjection.Enabled = opbCubicParabola.Checked
    End Sub

    Private Sub opbCubicParabola_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opbCubicParabola.CheckedChanged
        InitControls()
    End Sub

    Private Sub culv_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles culv.CheckedChanged
        Road_culv_width.Enabled = culv.Checked
        Label31.Enabled = culv.Checked
    End Sub

    ''' <summary>The center line slopes are shown only with the data outside the road.</summary>
    Private Sub Outside_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Outside.CheckedChanged
        CENT.Enabled = Outside.Checked
        If Not Outside.Checked Then CENT.CheckState = CheckState.Unchecked
    End Sub

    Private Sub opt2Horiz_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt2Horiz.CheckedChanged
        If opt2Horiz.Checked And frmOptions IsNot Nothing Then frmOptions.opt2Horiz_CheckedChanged()
    End Sub

    Private Sub opt3Horiz_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt3Horiz.CheckedChanged
        If opt3Horiz.Checked And frmOptions IsNot Nothing Then frmOptions.opt3Horiz_CheckedChanged()
    End Sub
End Class

''' <summary>
''' Road pages of the Options dialog: coordinates computations, vertical alignment, cross sections
''' and earthworks, filled and read by Load_Status_Roads and Save_Status_Roads. The page lists the
''' cross-section layers of the road (RoadSect.AllLayers) to choose the ones shown.
''' </summary>
Friend Class OptionsRoads

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>The gas fields stay hidden unless Load_Status_Roads finds a gas road.</summary>
    Public Sub InitControls()
        For Each c As Control In New Control() {GasTitle, Label2, Label3, Label4, GasIndexE, GasIndexC, GasIndexH, chbGasShowEdges, FramePrecision, Text7, Frame8, FrameAngleDisplay, Text8, Frame6}
            c.Visible = False
        Next
    End Sub

    ''' <summary>Lists the named cross-section layers of the road held in RoadSect.AllLayers, checked when shown.</summary>
    Public Sub ShowLayers(ByVal road As String)
        lstLayers.Items.Clear()
        For i As Short = 1 To UBound(RoadSect.AllLayers)
            If RoadSect.AllLayers(i).LayerName <> "" Then lstLayers.Items.Add(RoadSect.AllLayers(i).LayerName, RoadSect.AllLayers(i).Visible)
        Next
    End Sub

    ''' <summary>Shows or hides each listed layer in RoadSect.AllLayers as it is checked.</summary>
    Public Sub SaveSelectLayers()
        For i As Short = 1 To UBound(RoadSect.AllLayers)
            Dim n As Integer = lstLayers.Items.IndexOf(RoadSect.AllLayers(i).LayerName)
            If RoadSect.AllLayers(i).LayerName <> "" And n >= 0 Then RoadSect.AllLayers(i).Visible = lstLayers.GetItemChecked(n)
        Next
    End Sub

    Private Sub Bylayer_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Bylayer.CheckedChanged
        Layer.Enabled = Bylayer.Checked
        Toolbar3.Items(0).Enabled = Bylayer.Checked
    End Sub

    ''' <summary>Design sections take the earthworks addition; earthworks sections take the tables.</summary>
    Private Sub OptDesign_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OptDesign.CheckedChanged
        ch1.Enabled = Not OptDesign.Checked
        Ch2.Enabled = ch1.Enabled
        Ch3.Enabled = ch1.Enabled
        ckbAddEarth.Enabled = OptDesign.Checked
    End Sub

    Private Sub optSRoads_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optSRoads.CheckedChanged
        optSREvelavion.Enabled = optSRoads.Checked
    End Sub

    Private Sub Precision_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles opt2Ver.CheckedChanged, opt3Ver.CheckedChanged, opt2CS.CheckedChanged, opt3CS.CheckedChanged
        If frmOptions Is Nothing OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        If sender Is opt2Ver Then frmOptions.opt2Ver_CheckedChanged()
        If sender Is opt3Ver Then frmOptions.opt3Ver_CheckedChanged()
        If sender Is opt2CS Then frmOptions.opt2CS_CheckedChanged()
        If sender Is opt3CS Then frmOptions.opt3CS_CheckedChanged()
    End Sub
End Class

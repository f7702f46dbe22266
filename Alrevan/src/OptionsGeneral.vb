''' <summary>
''' General page of the Options dialog (frames maker), filled and read by Load_Status_General and
''' Save_Status_General. The page size is typed only for the page type "Other...".
''' </summary>
Friend Class OptionsGeneral

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FramePageCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FramePageCombo.SelectedIndexChanged
        txtPageWidth.Enabled = (FramePageCombo.Text = "Other...")
        txtPageHeigh.Enabled = txtPageWidth.Enabled
    End Sub
End Class

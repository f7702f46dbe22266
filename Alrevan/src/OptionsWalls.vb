''' <summary>
''' Walls page of the Options dialog, filled and read by Load_Status_Walls and Save_Status_Walls.
''' Format 1 walls follow the road up to a maximum distance; format 2 walls take increasing names.
''' </summary>
Friend Class OptionsWalls

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmbFormatWall_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFormatWall.SelectedIndexChanged
        rtxtRoadWallMaxDist.Enabled = (cmbFormatWall.SelectedIndex = 0)
        chbAutoIncPrefix.Enabled = Not rtxtRoadWallMaxDist.Enabled
    End Sub
End Class

''' <summary>
''' Design page of the Options dialog: contours, lines, planes, coordinates and section frames,
''' filled and read by Load_Status_Design and Save_Status_Design. The page edits the five design
''' contour layers (Dlocallayer, DElev) itself.
''' </summary>
Friend Class OptionsDesign

    Private showing As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Shows contour layer index (0 to 4) of Dlocallayer and DElev.</summary>
    Public Sub showlayerDesign(ByVal index As Short)
        If index < 0 Then Exit Sub
        showing = True
        LayerUnused.CheckState = Dlocallayer(index).Unused
        LayerDoubled.CheckState = Dlocallayer(index).Doubled
        LayerDashed.CheckState = Dlocallayer(index).Dashed
        LayerIntervals.Text = CStr(Dlocallayer(index).intervals)
        LayerElevations.CheckState = DElev(index)
        showing = False
    End Sub

    Private Sub Dlayerslist_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Dlayerslist.SelectedIndexChanged
        showlayerDesign(Dlayerslist.SelectedIndex)
    End Sub

    Private Sub Layer_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles LayerUnused.CheckStateChanged, LayerDoubled.CheckStateChanged, LayerDashed.CheckStateChanged, LayerElevations.CheckStateChanged, LayerIntervals.TextChanged
        Dim i As Short = Dlayerslist.SelectedIndex
        If showing Or i < 0 Then Exit Sub
        Dlocallayer(i).Unused = LayerUnused.CheckState
        Dlocallayer(i).Doubled = LayerDoubled.CheckState
        Dlocallayer(i).Dashed = LayerDashed.CheckState
        Dlocallayer(i).intervals = Val(LayerIntervals.Text)
        DElev(i) = LayerElevations.CheckState
    End Sub

    Private Sub DFcolor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DFcolor.Click
        Dim dlg As New ColorDialog With {.Color = DFcolor.BackColor}
        If dlg.ShowDialog() = DialogResult.OK Then DFcolor.BackColor = dlg.Color
    End Sub

    Private Sub StMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StMode.CheckedChanged
        For Each c As Control In New Control() {DNamesCoor, DElevationsCoor, DCodesin, DCircled, DCrosses, DBarracksCoor, Dformat, Dmillim}
            c.Enabled = StMode.Checked
        Next
    End Sub
End Class

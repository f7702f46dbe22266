''' <summary>
''' Topography page of the Options dialog: contours, lines, planes and coordinates frames. The
''' dialog fills and reads the controls (Load_Status_Topography, Save_Status_Topography). The page
''' itself edits the five contour layers (locallayer, Elevv) and keeps dependent controls enabled
''' only while the box they depend on is checked.
''' </summary>
Friend Class OptionsTopo

    Private showing As Boolean

    Public Sub New()
        InitializeComponent()
        AddHandler AreaUnits(5).CheckedChanged, AddressOf AreaUnits5_CheckedChanged
    End Sub

    ''' <summary>Sets the parts that Load_Status_Topography leaves to the page.</summary>
    Public Sub Initcontrols()
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        If p.TopoPlanesDataPrecesion Then opDataPrecesionTrue.Checked = True Else opDataPrecesionFalse.Checked = True
    End Sub

    ''' <summary>Shows contour layer index (0 to 4) of locallayer and Elevv.</summary>
    Public Sub showlayer(ByVal index As Short)
        If index < 0 Then Exit Sub
        showing = True
        LayerUnused.CheckState = locallayer(index).Unused
        LayerDoubled.CheckState = locallayer(index).Doubled
        LayerDashed.CheckState = locallayer(index).Dashed
        LayerIntervals.Text = CStr(locallayer(index).intervals)
        LayerElevations.CheckState = Elevv(index)
        showing = False
    End Sub

    Private Sub layerslist_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles layerslist.SelectedIndexChanged
        showlayer(layerslist.SelectedIndex)
    End Sub

    Private Sub Layer_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles LayerUnused.CheckStateChanged, LayerDoubled.CheckStateChanged, LayerDashed.CheckStateChanged, LayerElevations.CheckStateChanged, LayerIntervals.TextChanged
        Dim i As Short = layerslist.SelectedIndex
        If showing Or i < 0 Then Exit Sub
        locallayer(i).Unused = LayerUnused.CheckState
        locallayer(i).Doubled = LayerDoubled.CheckState
        locallayer(i).Dashed = LayerDashed.CheckState
        locallayer(i).intervals = Val(LayerIntervals.Text)
        Elevv(i) = LayerElevations.CheckState
    End Sub

    Private Sub Fcolor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Fcolor.Click
        Dim dlg As New ColorDialog With {.Color = Fcolor.BackColor}
        If dlg.ShowDialog() = DialogResult.OK Then Fcolor.BackColor = dlg.Color
    End Sub

    Private Sub Dependent_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Distances.CheckedChanged, Bearings.CheckedChanged, coor_names.CheckedChanged, Coor_circled.CheckedChanged, DoubleBorder.CheckedChanged
        DistState.Enabled = Distances.Checked
        BearStat1.Enabled = Bearings.Checked
        BearStat2.Enabled = Bearings.Checked
        BorderStat.Enabled = coor_names.Checked
        CircStat.Enabled = Coor_circled.Checked
        ShowPoint.Enabled = Coor_circled.Checked
        CircRect.Enabled = Coor_circled.Checked
        OffsetBorder.Enabled = DoubleBorder.Checked
    End Sub

    Private Sub AreaUnits5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Ha(11).Enabled = AreaUnits(5).Checked
        HECT(6).Enabled = AreaUnits(5).Checked
    End Sub

    ''' <summary>The point labels are set here only in point features mode; blocks carry their own.</summary>
    Private Sub StMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StMode.CheckedChanged
        For Each c As Control In New Control() {NamesCoor, ElevationsCoor, Codesin, Circled, Crosses, millim, BarracksCoor, format_Renamed}
            c.Enabled = StMode.Checked
        Next
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Filtering options: the settings the filtering reads from MODULE11's *St fields: take point
''' names (from a names layer or the block's layer) and plane names from texts within a radius,
''' point heights from texts of a heights layer, and drop polyline points closer than a distance.
''' </summary>
Partial Friend Class EditFiltOptionsA

    Private Sub EditFiltOptionsA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        For Each c As ComboBox In {lstNames, lstPlaneName, lstHeights}
            c.Items.Clear()
            Try
                For Each l As Object In acadapp.ActiveDocument.Layers
                    c.Items.Add(CStr(l.Name))
                Next
            Catch ex As Exception
            End Try
        Next
        chkNames.CheckState = chkNamesSt : chkPlaneName.CheckState = chkPlaneNameSt : chkHeights.CheckState = chkHeightsSt
        optNameType2.Checked = optNameType2St : Htype2.Checked = Htype2St
        txtRadius.Text = txtRadiusSt : txtZreadius.Text = txtZreadiusSt
        lstNames.Text = lstNamesSt : lstPlaneName.Text = lstPlaneNameSt : lstHeights.Text = lstHeightsSt
        chk_ReducePolyPoints.CheckState = chk_ReducePolyPointsSt : txtPolyMinDistance.Text = txtPolyMinDistanceSt
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        chkNamesSt = chkNames.CheckState : chkPlaneNameSt = chkPlaneName.CheckState : chkHeightsSt = chkHeights.CheckState
        optNameType1St = optNameType1.Checked : optNameType2St = optNameType2.Checked
        Htype1St = Htype1.Checked : Htype2St = Htype2.Checked
        txtRadiusSt = txtRadius.Text : txtZreadiusSt = txtZreadius.Text
        lstNamesSt = lstNames.Text : lstPlaneNameSt = lstPlaneName.Text : lstHeightsSt = lstHeights.Text
        chk_ReducePolyPointsSt = chk_ReducePolyPoints.CheckState : txtPolyMinDistanceSt = txtPolyMinDistance.Text
        Check_Filtering_UI = True
        Exitbutton_Click(sender, e)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        If Not PanesRightFiltOptions Is Nothing Then
            PanesRightFiltOptions.Close()
            PanesRightFiltOptions.Id = 0
            PanesRightFiltOptions = Nothing
        End If
        Close()
    End Sub
End Class

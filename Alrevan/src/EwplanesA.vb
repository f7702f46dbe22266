Option Strict Off
Option Explicit On

''' <summary>
''' Planes earthworks, for the topography planes (ew.sender unchecked, Planes()) or the design
''' planes (checked, deplanes): the cut and fill between the surfaces inside each selected plane,
''' with its area and perimeter, drawn as a table (eworks.create_dxftable) at a picked point.
''' The last list entry is the total row. The table's columns are kept in ewpT (topography) or
''' ewp (design).
''' </summary>
Partial Friend Class EwplanesA

    Private Function Design() As Boolean
        Return ew.sender.CheckState = CheckState.Checked
    End Function

    Private Sub EwplanesA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Text = If(Design(), "Designed planes earthworks", "Topo. planes earthworks")
        Captionbox.Text = convertstring(Text, p.lang)
        planeslist.Items.Clear()
        If Design() Then
            If deplanes IsNot Nothing Then
                For Each pl As dplanes_type In deplanes
                    planeslist.Items.Add(pl.Name)
                Next
            End If
        ElseIf Planes IsNot Nothing Then
            For Each pl As planes_type In Planes
                planeslist.Items.Add(pl.Name)
            Next
        End If
        planeslist.Items.Add(convertstring("Total", p.lang))
        Dim cols() As Short = If(Design(), p.ewp, p.ewpT)
        For j As Integer = 0 To 5
            table(j).Checked = cols Is Nothing OrElse cols(j) <> 0
        Next
        FillScalesArray()
        Scales.Items.Add("0")
        For i As Short = 1 To UBound(Scale_Gl_Val)
            Scales.Items.Add(CStr(Scale_Gl_Val(i)))
        Next
        Scales.SelectedIndex = Math.Max(0, Math.Min(layersScaleIndex(LayersName.Item("PlanesEW")), Scales.Items.Count - 1))
    End Sub

    Private Sub EwplanesA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim cols(6) As Short
        For j As Integer = 0 To 5
            cols(j) = table(j).CheckState
        Next
        If Design() Then p.ewp = cols Else p.ewpT = cols
        generalParam.writeparameters(p)
    End Sub

    ''' <summary>Sizes the table from the checked columns and selected rows and draws it at a picked point.</summary>
    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim last As Integer = planeslist.Items.Count - 1
        If planeslist.SelectedIndices.Count = 0 Or last < 1 Then
            MsgBox(convertstring("No plane has been selected", p.lang), MsgBoxStyle.Information, AppVerName)
            Exit Sub
        End If
        Dim cols, rows As Integer
        For j As Integer = 0 To 5
            If table(j).Checked Then cols += 1
        Next
        For i As Integer = 0 To last - 1
            If planeslist.GetSelected(i) Then rows += 1
        Next
        Dim sc As Single = If(Scales.SelectedIndex < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(Scales.SelectedIndex))
        tabw = (23 + 11 * cols) * sc * 0.004
        tabh = (If(planeslist.GetSelected(last), 9, 7) + rows) * sc * 0.006
        If Not a14tablepick(tabX, tabY) Then Exit Sub
        ' The differences of the surfaces are read again, so the volumes follow the latest surfaces.
        ewgrid_report(1)
        create_dxftable()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class

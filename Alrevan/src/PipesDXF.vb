Option Strict Off
Option Explicit On

''' <summary>
''' Output of the long sections of the chosen pipelines: as DXF files (one per pipeline, the
''' pipeline's name added to the file name when more than one is chosen), or printed from the
''' sections form's drawing when gPipesPrintSect is set.
''' </summary>
Friend Class PipesDXF
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub PipesDXF_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(gPipesPrintSect, " Print sections", " Sections DXF output")
        txtFile.Visible = Not gPipesPrintSect
        Browsebutton.Visible = Not gPipesPrintSect
        With PipesSectionsAcad_frm
            txtLength.Text = .txbScaleLength.Text
            txtHeight.Text = .txbScaleHeight.Text
            For Each name As Object In .cmbPipelineName.Items
                listPipes.Items.Add(name, CStr(name) = .cmbPipelineName.Text)
            Next
        End With
        txtFile.Text = MODULE11.project & "_sections.dxf"
    End Sub

    Private Sub Browsebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Browsebutton.Click
        Using d As New SaveFileDialog With {.Filter = "DXF files (*.dxf)|*.dxf|All files (*.*)|*.*", .FileName = txtFile.Text}
            If d.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = d.FileName
        End Using
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim sca As Single = ROADS.PortVal(txtLength.Text), sch As Single = ROADS.PortVal(txtHeight.Text)
        Dim keepFactor As Single = pipes.hfactor, keepBase As Single = pipes.pipesbas
        For Each name As Object In listPipes.CheckedItems
            Dim id As Integer = pipes.GetpipesID(pipes.pipesdb, CStr(name))
            If gPipesPrintSect Then
                PipesSectionsAcad_frm.cmbPipelineName.SelectedItem = name
                PipesSectionsAcad_frm.docPs.SendCommand("_plot" & vbCr)
            Else
                Dim file As String = txtFile.Text
                If listPipes.CheckedItems.Count > 1 Then file = IO.Path.ChangeExtension(file, Nothing) & "_" & CStr(name) & ".dxf"
                PipesSectionsAcad_frm.SectionDxf(pipes.pipesdb, id, pipes.PipeTypeOf(id), sca, sch, file)
            End If
        Next
        If Not gPipesPrintSect Then pipes.hfactor = keepFactor : pipes.pipesbas = keepBase
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class

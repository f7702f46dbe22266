''' <summary>
''' Export to IFC: the tree of the project's surfaces and pipelines (part 004's control), docked in
''' the left pane by File › Collaborate or shown on its own by the pipelines layout panel. The
''' button writes the checked items to one IFC file that the user names.
''' </summary>
Friend Class ExportToIfc_frm

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32)
    End Sub

    Private Sub ExportToIfc_frm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CtlIfcExport1.Init(project)
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExport.Click
        Dim mResult As IfcExport.ResultMessageId
        If Not CtlIfcExport1.ExportToIfc(mResult) And mResult = IfcExport.ResultMessageId.SurfaceFilesDontExist Then
            MsgBox("Not enough data to create IFC file.", MsgBoxStyle.Exclamation, AppVerName)
        End If
        ' Opened on its own, the form has no border to close it by, so it closes after the export.
        If Modal Then Close()
    End Sub
End Class

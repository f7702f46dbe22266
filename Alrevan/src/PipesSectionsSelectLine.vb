Option Strict Off
Option Explicit On

''' <summary>
''' Takes a polyline drawn in the section drawing as the design line: the picked polyline
''' replaces the line of layer VerEdit, and Apply reads the levels from it.
''' </summary>
Friend Class PipesSectionsSelectLine
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub Selectbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Selectbutton.Click
        Try
            Dim doc As Object = acadAppPS.ActiveDocument
            Dim ent As Object = Nothing, pt As Object = Nothing
            doc.Utility.GetEntity(ent, pt, "Select the polyline of the design:")
            If Not (ent.ObjectName Like "AcDb*Polyline") Then
                lblStatus.Text = "Not a polyline."
                Exit Sub
            End If
            For Each other As Object In doc.ModelSpace
                If UCase(other.Layer) = "VEREDIT" And other IsNot ent Then other.Delete()
            Next
            ent.Layer = "VerEdit"
            PipesSectionsAcad_frm.FlagVerChanged = False
            Me.Close()
        Catch ex As Exception
            lblStatus.Text = "No polyline selected."
        End Try
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class

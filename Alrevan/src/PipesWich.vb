Option Strict Off
Option Explicit On

''' <summary>
''' Asks which table a section text file is loaded into or saved from: ground level (W23 = 0),
''' design level (1) or the design section, the manholes or design points (2). Cancel gives -55.
''' </summary>
Friend Class PipesWich
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub PipesWich_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ROADS.W23 = -55
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        ROADS.W23 = If(optGround.Checked, 0, If(optDesignLevel.Checked, 1, 2))
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        ROADS.W23 = -55
        Me.Close()
    End Sub
End Class

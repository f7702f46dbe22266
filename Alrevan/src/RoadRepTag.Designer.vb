<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadRepTag
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents RoadsList As System.Windows.Forms.CheckedListBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.RoadsList = New System.Windows.Forms.CheckedListBox() With {.Name = "RoadsList", .CheckOnClick = True, .Dock = DockStyle.Fill}
        Me.Controls.Add(Me.RoadsList)
        Me.ClientSize = New System.Drawing.Size(179, 300)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "RoadRepTag"
        Me.Text = "Select roads"
        Me.ResumeLayout(False)
    End Sub
End Class

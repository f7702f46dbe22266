<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadQuickSections
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents SectList As System.Windows.Forms.ListBox
    Public WithEvents Pic As System.Windows.Forms.PictureBox
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.SectList = New System.Windows.Forms.ListBox() With {.Name = "SectList", .Location = New System.Drawing.Point(4, 4), .Size = New System.Drawing.Size(150, 370), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom}
        Me.Pic = New System.Windows.Forms.PictureBox() With {.Name = "Pic", .BackColor = System.Drawing.Color.Black, .Location = New System.Drawing.Point(160, 4), .Size = New System.Drawing.Size(560, 370), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Close", .Location = New System.Drawing.Point(640, 380), .Size = New System.Drawing.Size(80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SectList, Me.Pic, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(726, 412)
        Me.Name = "RoadQuickSections"
        Me.Text = "Quick sections view"
        Me.ResumeLayout(False)
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class SlopesStrDes
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents FromSection As System.Windows.Forms.CheckBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.FromSection = New System.Windows.Forms.CheckBox() With {.Name = "FromSection", .Checked = True, .Text = "Layers inherit the section's side slopes", .Location = New System.Drawing.Point(8, 10), .Size = New System.Drawing.Size(270, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(60, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(150, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.FromSection, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(290, 74)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "SlopesStrDes"
        Me.Text = "Slopes inheritance"
        Me.ResumeLayout(False)
    End Sub
End Class

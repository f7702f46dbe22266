<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class LongSetCenter
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents Caption As System.Windows.Forms.Label
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Caption = New System.Windows.Forms.Label() With {.Name = "Caption", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(270, 36)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(60, 50), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(150, 50), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Caption, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(290, 84)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "LongSetCenter"
        Me.Text = "Set as center line"
        Me.ResumeLayout(False)
    End Sub
End Class

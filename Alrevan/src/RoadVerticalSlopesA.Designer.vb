<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadVerticalSlopesA
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents SlopeText As ExtensionsUI.TextBoxEx
    Public WithEvents ToText As ExtensionsUI.TextBoxEx
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Slope (%)", .Location = New System.Drawing.Point(8, 12), .Size = New System.Drawing.Size(90, 18)})
        Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = "To station", .Location = New System.Drawing.Point(8, 38), .Size = New System.Drawing.Size(90, 18)})
        Me.SlopeText = New ExtensionsUI.TextBoxEx() With {.Name = "SlopeText", .Location = New System.Drawing.Point(100, 9), .Size = New System.Drawing.Size(80, 20)}
        Me.ToText = New ExtensionsUI.TextBoxEx() With {.Name = "ToText", .Location = New System.Drawing.Point(100, 35), .Size = New System.Drawing.Size(80, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(10, 64), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(100, 64), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SlopeText, Me.ToText, Me.okbutton, Me.Exitbutton})
        Me.AcceptButton = Me.okbutton
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(190, 98)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadVerticalSlopesA"
        Me.Text = "Define designed slope"
        Me.ResumeLayout(False)
    End Sub
End Class

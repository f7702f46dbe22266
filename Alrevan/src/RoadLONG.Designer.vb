<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadLONG
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents dHText As ExtensionsUI.TextBoxEx
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = "dH", .Location = New System.Drawing.Point(8, 12), .Size = New System.Drawing.Size(40, 18)})
        Me.dHText = New ExtensionsUI.TextBoxEx() With {.Name = "dHText", .Text = "0", .Location = New System.Drawing.Point(50, 9), .Size = New System.Drawing.Size(80, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(10, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(100, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.dHText, Me.okbutton, Me.Exitbutton})
        Me.AcceptButton = Me.okbutton
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(190, 74)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadLONG"
        Me.Text = "Add dH to topography"
        Me.ResumeLayout(False)
    End Sub
End Class

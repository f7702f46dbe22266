<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadSectiFind
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents StationText As ExtensionsUI.TextBoxEx
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Label1 = New System.Windows.Forms.Label() With {.Name = "Label1", .Text = "Station or name", .Location = New System.Drawing.Point(8, 12), .Size = New System.Drawing.Size(100, 18)}
        Me.StationText = New ExtensionsUI.TextBoxEx() With {.Name = "StationText", .Location = New System.Drawing.Point(110, 9), .Size = New System.Drawing.Size(110, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "Find", .Location = New System.Drawing.Point(30, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Close", .Location = New System.Drawing.Point(120, 40), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.StationText, Me.okbutton, Me.Exitbutton})
        Me.AcceptButton = Me.okbutton
        Me.ClientSize = New System.Drawing.Size(230, 74)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RoadSectiFind"
        Me.Text = "Find section"
        Me.ResumeLayout(False)
    End Sub
End Class

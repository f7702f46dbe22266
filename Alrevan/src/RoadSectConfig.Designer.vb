<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadSectConfig
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents FromText As ExtensionsUI.TextBoxEx
    Public WithEvents ToText As ExtensionsUI.TextBoxEx
    Public WithEvents StepText As ExtensionsUI.TextBoxEx
    Public WithEvents AtIP As System.Windows.Forms.CheckBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Dim y As Integer = 8
        For Each t In {"From station", "To station", "Interval"}
            Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = t, .Location = New System.Drawing.Point(8, y + 3), .Size = New System.Drawing.Size(100, 18)})
            y += 26
        Next
        Me.FromText = New ExtensionsUI.TextBoxEx() With {.Name = "FromText", .Location = New System.Drawing.Point(110, 8), .Size = New System.Drawing.Size(90, 20)}
        Me.ToText = New ExtensionsUI.TextBoxEx() With {.Name = "ToText", .Location = New System.Drawing.Point(110, 34), .Size = New System.Drawing.Size(90, 20)}
        Me.StepText = New ExtensionsUI.TextBoxEx() With {.Name = "StepText", .Text = "20", .Location = New System.Drawing.Point(110, 60), .Size = New System.Drawing.Size(90, 20)}
        Me.AtIP = New System.Windows.Forms.CheckBox() With {.Name = "AtIP", .Text = "Sections at the IPs", .Location = New System.Drawing.Point(8, 86), .Size = New System.Drawing.Size(190, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(20, 112), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(110, 112), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.FromText, Me.ToText, Me.StepText, Me.AtIP, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(210, 146)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadSectConfig"
        Me.Text = "Define sections"
        Me.ResumeLayout(False)
    End Sub
End Class

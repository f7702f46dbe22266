<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadExtractSTAT
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents AttachCheck As System.Windows.Forms.CheckBox
    Public WithEvents ByTypicals As System.Windows.Forms.CheckBox
    Public WithEvents GetTopoCheck As System.Windows.Forms.CheckBox
    Public WithEvents StepText As ExtensionsUI.TextBoxEx
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.AttachCheck = New System.Windows.Forms.CheckBox() With {.Name = "AttachCheck", .Text = "Attach sections to lines", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(220, 20)}
        Me.ByTypicals = New System.Windows.Forms.CheckBox() With {.Name = "ByTypicals", .Text = "Extract by typical ranges", .Location = New System.Drawing.Point(8, 32), .Size = New System.Drawing.Size(220, 20)}
        Me.GetTopoCheck = New System.Windows.Forms.CheckBox() With {.Name = "GetTopoCheck", .Text = "Get existing G.L. after extract", .Location = New System.Drawing.Point(8, 56), .Size = New System.Drawing.Size(220, 20)}
        Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = "Step", .Location = New System.Drawing.Point(8, 86), .Size = New System.Drawing.Size(60, 18)})
        Me.StepText = New ExtensionsUI.TextBoxEx() With {.Name = "StepText", .Location = New System.Drawing.Point(70, 83), .Size = New System.Drawing.Size(70, 20)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(30, 112), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(120, 112), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.AttachCheck, Me.ByTypicals, Me.GetTopoCheck, Me.StepText, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(236, 146)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadExtractSTAT"
        Me.Text = "Extract options"
        Me.ResumeLayout(False)
    End Sub
End Class

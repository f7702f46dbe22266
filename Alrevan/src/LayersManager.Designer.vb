<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class LayersManager
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents LayersGrid As System.Windows.Forms.DataGridView
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.LayersGrid = New System.Windows.Forms.DataGridView() With {.Name = "LayersGrid", .Location = New System.Drawing.Point(4, 4), .Size = New System.Drawing.Size(380, 260), .AllowUserToAddRows = True, .AllowUserToDeleteRows = True}
        Dim t As New System.Windows.Forms.DataGridViewComboBoxColumn() With {.Name = "TypeL", .HeaderText = "Type", .Width = 100}
        t.Items.AddRange("Existing", "Design", "Structure")
        Me.LayersGrid.Columns.Add(New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "NameL", .HeaderText = "Layer", .Width = 170})
        Me.LayersGrid.Columns.Add(t)
        Me.LayersGrid.Columns.Add(New System.Windows.Forms.DataGridViewCheckBoxColumn() With {.Name = "VisibleL", .HeaderText = "Visible", .Width = 60})
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(210, 270), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(300, 270), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LayersGrid, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(390, 302)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "Layers"
        Me.Text = "Section layers"
        Me.ResumeLayout(False)
    End Sub
End Class

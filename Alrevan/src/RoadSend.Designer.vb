<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadSend
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents SectList As System.Windows.Forms.CheckedListBox
    Public WithEvents AllButton As System.Windows.Forms.Button
    Public WithEvents NoneButton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.SectList = New System.Windows.Forms.CheckedListBox() With {.Name = "SectList", .CheckOnClick = True, .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(220, 260)}
        Me.AllButton = New System.Windows.Forms.Button() With {.Name = "AllButton", .Text = "All", .Location = New System.Drawing.Point(236, 8), .Size = New System.Drawing.Size(70, 24)}
        Me.NoneButton = New System.Windows.Forms.Button() With {.Name = "NoneButton", .Text = "None", .Location = New System.Drawing.Point(236, 38), .Size = New System.Drawing.Size(70, 24)}
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(236, 214), .Size = New System.Drawing.Size(70, 24)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(236, 244), .Size = New System.Drawing.Size(70, 24)}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SectList, Me.AllButton, Me.NoneButton, Me.okbutton, Me.Exitbutton})
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(314, 276)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadSend"
        Me.Text = "Send to sections"
        Me.ResumeLayout(False)
    End Sub
End Class

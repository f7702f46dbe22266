<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadSuper
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents SuperTab As SDFGrid.SDFlexGrid
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.SuperTab = New SDFGrid.SDFlexGrid() With {.Name = "SuperTab", .Location = New System.Drawing.Point(4, 4), .Size = New System.Drawing.Size(780, 360), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom}
        Me.SuperTab.Cols = 45
        Me.SuperTab.FixedRows = 1
        Me.SuperTab.Rows = 2
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "Apply", .Location = New System.Drawing.Point(610, 370), .Size = New System.Drawing.Size(80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Close", .Location = New System.Drawing.Point(700, 370), .Size = New System.Drawing.Size(80, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SuperTab, Me.okbutton, Me.Exitbutton})
        Me.ClientSize = New System.Drawing.Size(790, 402)
        Me.Name = "RoadSuper"
        Me.Text = "Super elevations"
        Me.ResumeLayout(False)
    End Sub
End Class

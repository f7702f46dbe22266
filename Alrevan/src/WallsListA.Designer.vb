<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WallsListA
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents WallsGrid As SDFGrid.SDFlexGrid
    Public WithEvents Newbutton As System.Windows.Forms.Button
    Public WithEvents Deletebutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WallsGrid = New SDFGrid.SDFlexGrid()
        Me.Newbutton = New System.Windows.Forms.Button()
        Me.Deletebutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.WallsGrid.Location = New System.Drawing.Point(4, 4) : Me.WallsGrid.Size = New System.Drawing.Size(380, 300) : Me.WallsGrid.Name = "WallsGrid"
        Me.WallsGrid.Cols = 5 : Me.WallsGrid.FormatString = "No.|Wall|Name|Road|Side"
        Me.Newbutton.Location = New System.Drawing.Point(4, 310) : Me.Newbutton.Size = New System.Drawing.Size(78, 26) : Me.Newbutton.Text = "New"
        Me.Deletebutton.Location = New System.Drawing.Point(86, 310) : Me.Deletebutton.Size = New System.Drawing.Size(78, 26) : Me.Deletebutton.Text = "Delete"
        Me.okbutton.Location = New System.Drawing.Point(168, 310) : Me.okbutton.Size = New System.Drawing.Size(78, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(250, 310) : Me.Exitbutton.Size = New System.Drawing.Size(78, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(390, 342)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.WallsGrid, Me.Newbutton, Me.Deletebutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "WallsListA"
        Me.Text = "Walls List"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

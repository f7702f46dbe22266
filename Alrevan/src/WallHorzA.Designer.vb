<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WallHorzA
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
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Wallselect As System.Windows.Forms.ComboBox
    Public WithEvents IPGrid As SDFGrid.SDFlexGrid
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents dist2 As System.Windows.Forms.Label
    Public WithEvents Computebutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Wallselect = New System.Windows.Forms.ComboBox()
        Me.IPGrid = New SDFGrid.SDFlexGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dist2 = New System.Windows.Forms.Label()
        Me.Computebutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(4, 8) : Me.Label1.Size = New System.Drawing.Size(50, 18) : Me.Label1.Text = "Wall"
        Me.Wallselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Wallselect.Location = New System.Drawing.Point(56, 4) : Me.Wallselect.Size = New System.Drawing.Size(170, 24) : Me.Wallselect.Name = "Wallselect"
        Me.IPGrid.Location = New System.Drawing.Point(4, 32) : Me.IPGrid.Size = New System.Drawing.Size(380, 260) : Me.IPGrid.Name = "IPGrid"
        Me.IPGrid.Cols = 6 : Me.IPGrid.FormatString = "IP|X|Y|Radius|Cloto in|Cloto out"
        Me.Label2.Location = New System.Drawing.Point(4, 300) : Me.Label2.Size = New System.Drawing.Size(60, 18) : Me.Label2.Text = "Length"
        Me.dist2.Location = New System.Drawing.Point(66, 300) : Me.dist2.Size = New System.Drawing.Size(90, 18) : Me.dist2.Name = "dist2"
        Me.Computebutton.Location = New System.Drawing.Point(4, 326) : Me.Computebutton.Size = New System.Drawing.Size(90, 26) : Me.Computebutton.Text = "Compute"
        Me.okbutton.Location = New System.Drawing.Point(100, 326) : Me.okbutton.Size = New System.Drawing.Size(90, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(196, 326) : Me.Exitbutton.Size = New System.Drawing.Size(90, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(390, 358)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Wallselect, Me.IPGrid, Me.Label2, Me.dist2, Me.Computebutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "WallHorzA"
        Me.Text = "Walls-Horizontal"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

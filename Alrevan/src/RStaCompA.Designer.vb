<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RStaCompA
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
    Public WithEvents Roadselect As System.Windows.Forms.ComboBox
    Public WithEvents CoordGrid As SDFGrid.SDFlexGrid
    Public WithEvents ToCoord As System.Windows.Forms.Button
    Public WithEvents ToStation As System.Windows.Forms.Button
    Public WithEvents Pickbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.CoordGrid = New SDFGrid.SDFlexGrid()
        Me.ToCoord = New System.Windows.Forms.Button()
        Me.ToStation = New System.Windows.Forms.Button()
        Me.Pickbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(4, 8) : Me.Label1.Size = New System.Drawing.Size(50, 18) : Me.Label1.Text = "Road"
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.Location = New System.Drawing.Point(56, 4) : Me.Roadselect.Size = New System.Drawing.Size(170, 24) : Me.Roadselect.Name = "Roadselect"
        Me.CoordGrid.Location = New System.Drawing.Point(4, 32) : Me.CoordGrid.Size = New System.Drawing.Size(380, 300) : Me.CoordGrid.Name = "CoordGrid"
        Me.CoordGrid.Cols = 5 : Me.CoordGrid.FormatString = "Name|Station|Offset|X|Y"
        Me.ToCoord.Location = New System.Drawing.Point(4, 338) : Me.ToCoord.Size = New System.Drawing.Size(110, 26) : Me.ToCoord.Text = "Coordinates"
        Me.ToStation.Location = New System.Drawing.Point(118, 338) : Me.ToStation.Size = New System.Drawing.Size(110, 26) : Me.ToStation.Text = "Stations"
        Me.Pickbutton.Location = New System.Drawing.Point(232, 338) : Me.Pickbutton.Size = New System.Drawing.Size(70, 26) : Me.Pickbutton.Text = "Pick"
        Me.Exitbutton.Location = New System.Drawing.Point(306, 338) : Me.Exitbutton.Size = New System.Drawing.Size(70, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(390, 370)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Roadselect, Me.CoordGrid, Me.ToCoord, Me.ToStation, Me.Pickbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "RStaCompA"
        Me.Text = "Coordinates Computations"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

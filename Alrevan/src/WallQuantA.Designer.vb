<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WallQuantA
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
    Public WithEvents QuantGrid As SDFGrid.SDFlexGrid
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Wallselect = New System.Windows.Forms.ComboBox()
        Me.QuantGrid = New SDFGrid.SDFlexGrid()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(4, 8) : Me.Label1.Size = New System.Drawing.Size(50, 18) : Me.Label1.Text = "Wall"
        Me.Wallselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Wallselect.Location = New System.Drawing.Point(56, 4) : Me.Wallselect.Size = New System.Drawing.Size(170, 24) : Me.Wallselect.Name = "Wallselect"
        Me.QuantGrid.Location = New System.Drawing.Point(4, 32) : Me.QuantGrid.Size = New System.Drawing.Size(420, 300) : Me.QuantGrid.Name = "QuantGrid"
        Me.QuantGrid.Cols = 7 : Me.QuantGrid.FormatString = "Typical|From|To|Length|Height|Face area|Concrete"
        Me.Exitbutton.Location = New System.Drawing.Point(4, 340) : Me.Exitbutton.Size = New System.Drawing.Size(90, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(430, 372)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Wallselect, Me.QuantGrid, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "WallQuantA"
        Me.Text = "Walls-Quantities"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

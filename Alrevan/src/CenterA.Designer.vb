<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CenterA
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
    Public WithEvents IPGrid As SDFGrid.SDFlexGrid
    Public WithEvents ElemGrid As SDFGrid.SDFlexGrid
    Public WithEvents modebox As System.Windows.Forms.ListBox
    Public WithEvents Insertion As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents dist2 As System.Windows.Forms.Label
    Public WithEvents Computebutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.IPGrid = New SDFGrid.SDFlexGrid()
        Me.ElemGrid = New SDFGrid.SDFlexGrid()
        Me.modebox = New System.Windows.Forms.ListBox()
        Me.Insertion = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dist2 = New System.Windows.Forms.Label()
        Me.Computebutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(4, 8) : Me.Label1.Size = New System.Drawing.Size(50, 18) : Me.Label1.Text = "Road"
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.Location = New System.Drawing.Point(56, 4) : Me.Roadselect.Size = New System.Drawing.Size(170, 24) : Me.Roadselect.Name = "Roadselect"
        Me.IPGrid.Location = New System.Drawing.Point(4, 32) : Me.IPGrid.Size = New System.Drawing.Size(380, 220) : Me.IPGrid.Name = "IPGrid"
        Me.IPGrid.Cols = 6 : Me.IPGrid.FormatString = "IP|X|Y|Radius|Cloto in|Cloto out"
        Me.modebox.Location = New System.Drawing.Point(4, 258) : Me.modebox.Size = New System.Drawing.Size(110, 52) : Me.modebox.Name = "modebox"
        Me.modebox.Items.AddRange(New Object() {"", "Locate", "Pick"})
        Me.Insertion.Location = New System.Drawing.Point(120, 258) : Me.Insertion.Size = New System.Drawing.Size(110, 20) : Me.Insertion.Text = "Insert" : Me.Insertion.Name = "Insertion"
        Me.Label2.Location = New System.Drawing.Point(120, 284) : Me.Label2.Size = New System.Drawing.Size(60, 18) : Me.Label2.Text = "Length"
        Me.dist2.Location = New System.Drawing.Point(182, 284) : Me.dist2.Size = New System.Drawing.Size(90, 18) : Me.dist2.Name = "dist2"
        Me.ElemGrid.Location = New System.Drawing.Point(4, 316) : Me.ElemGrid.Size = New System.Drawing.Size(380, 150) : Me.ElemGrid.Name = "ElemGrid"
        Me.ElemGrid.Cols = 7 : Me.ElemGrid.FormatString = "IP|Deflection|Radius|TS|SC|CS|ST"
        Me.Computebutton.Location = New System.Drawing.Point(4, 472) : Me.Computebutton.Size = New System.Drawing.Size(90, 26) : Me.Computebutton.Text = "Compute"
        Me.okbutton.Location = New System.Drawing.Point(100, 472) : Me.okbutton.Size = New System.Drawing.Size(90, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(196, 472) : Me.Exitbutton.Size = New System.Drawing.Size(90, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(390, 504)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Roadselect, Me.IPGrid, Me.modebox, Me.Insertion, Me.Label2, Me.dist2, Me.ElemGrid, Me.Computebutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CenterA"
        Me.Text = "Horizontal Alignment"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

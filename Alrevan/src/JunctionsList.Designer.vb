<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JunctionsList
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
    Public WithEvents JuncGrid As SDFGrid.SDFlexGrid
    Public WithEvents Findbutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.JuncGrid = New SDFGrid.SDFlexGrid()
        Me.Findbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(4, 8) : Me.Label1.Size = New System.Drawing.Size(50, 18) : Me.Label1.Text = "Road"
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.Location = New System.Drawing.Point(56, 4) : Me.Roadselect.Size = New System.Drawing.Size(170, 24) : Me.Roadselect.Name = "Roadselect"
        Me.JuncGrid.Location = New System.Drawing.Point(4, 32) : Me.JuncGrid.Size = New System.Drawing.Size(420, 250) : Me.JuncGrid.Name = "JuncGrid"
        Me.JuncGrid.Cols = 9 : Me.JuncGrid.FormatString = "X|Y|From|To|Left road|Dir.|Right road|Dir.|Main"
        Me.Findbutton.Location = New System.Drawing.Point(4, 288) : Me.Findbutton.Size = New System.Drawing.Size(90, 26) : Me.Findbutton.Text = "Find"
        Me.okbutton.Location = New System.Drawing.Point(100, 288) : Me.okbutton.Size = New System.Drawing.Size(90, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(196, 288) : Me.Exitbutton.Size = New System.Drawing.Size(90, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(430, 320)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Roadselect, Me.JuncGrid, Me.Findbutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "JunctionsList"
        Me.Text = "Junctions Definition"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RoadUtil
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
    Public WithEvents LayerList As System.Windows.Forms.ComboBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LayerList = New System.Windows.Forms.ComboBox()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 10) : Me.Label1.Size = New System.Drawing.Size(60, 18) : Me.Label1.Text = "Layer"
        Me.LayerList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerList.Location = New System.Drawing.Point(70, 6) : Me.LayerList.Size = New System.Drawing.Size(180, 24) : Me.LayerList.Name = "LayerList"
        Me.okbutton.Location = New System.Drawing.Point(70, 40) : Me.okbutton.Size = New System.Drawing.Size(86, 26) : Me.okbutton.Text = "OK"
        Me.Exitbutton.Location = New System.Drawing.Point(164, 40) : Me.Exitbutton.Size = New System.Drawing.Size(86, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(260, 74)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.LayerList, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RoadUtil"
        Me.Text = "Road utilities"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

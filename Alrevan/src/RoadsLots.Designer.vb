<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RoadsLots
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
    Public WithEvents Planeslist As System.Windows.Forms.ListBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents StepBox As System.Windows.Forms.TextBox
    Public WithEvents Filterbutton As System.Windows.Forms.Button
    Public WithEvents reportbutton As System.Windows.Forms.Button
    Public WithEvents Deletebutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Planeslist = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StepBox = New System.Windows.Forms.TextBox()
        Me.Filterbutton = New System.Windows.Forms.Button()
        Me.reportbutton = New System.Windows.Forms.Button()
        Me.Deletebutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Planeslist.Location = New System.Drawing.Point(4, 4) : Me.Planeslist.Size = New System.Drawing.Size(150, 260) : Me.Planeslist.Name = "Planeslist"
        Me.Planeslist.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Label1.Location = New System.Drawing.Point(160, 8) : Me.Label1.Size = New System.Drawing.Size(80, 18) : Me.Label1.Text = "Interval"
        Me.StepBox.Location = New System.Drawing.Point(160, 28) : Me.StepBox.Size = New System.Drawing.Size(80, 22) : Me.StepBox.Text = "5" : Me.StepBox.Name = "StepBox"
        Me.Filterbutton.Location = New System.Drawing.Point(160, 60) : Me.Filterbutton.Size = New System.Drawing.Size(80, 26) : Me.Filterbutton.Text = "Filter"
        Me.reportbutton.Location = New System.Drawing.Point(160, 92) : Me.reportbutton.Size = New System.Drawing.Size(80, 26) : Me.reportbutton.Text = "Report"
        Me.Deletebutton.Location = New System.Drawing.Point(160, 124) : Me.Deletebutton.Size = New System.Drawing.Size(80, 26) : Me.Deletebutton.Text = "Delete"
        Me.okbutton.Location = New System.Drawing.Point(160, 156) : Me.okbutton.Size = New System.Drawing.Size(80, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(160, 188) : Me.Exitbutton.Size = New System.Drawing.Size(80, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(250, 270)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Planeslist, Me.Label1, Me.StepBox, Me.Filterbutton, Me.reportbutton, Me.Deletebutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "RoadsLots"
        Me.Text = "Roads Lots"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RoadVisibility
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
    Public WithEvents Roadselect As System.Windows.Forms.ComboBox
    Public OptBox() As System.Windows.Forms.TextBox
    Public WithEvents ResultGrid As SDFGrid.SDFlexGrid
    Public WithEvents Computebutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim captions() As String = {"Eye offset", "Eye height", "Direction", "Object height", "Interval", "Object offset"}
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.ResultGrid = New SDFGrid.SDFlexGrid()
        Me.Computebutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.Location = New System.Drawing.Point(4, 4) : Me.Roadselect.Size = New System.Drawing.Size(200, 24) : Me.Roadselect.Name = "Roadselect"
        Me.Controls.Add(Me.Roadselect)
        ReDim Me.OptBox(5)
        For i As Integer = 0 To 5
            Dim l As New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(4, 36 + 26 * i), .Size = New System.Drawing.Size(100, 18), .Text = captions(i)}
            Me.OptBox(i) = New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(108, 34 + 26 * i), .Size = New System.Drawing.Size(80, 22), .Name = "Option" & i}
            Me.Controls.Add(l) : Me.Controls.Add(Me.OptBox(i))
        Next
        Me.ResultGrid.Location = New System.Drawing.Point(4, 196) : Me.ResultGrid.Size = New System.Drawing.Size(250, 200) : Me.ResultGrid.Name = "ResultGrid"
        Me.ResultGrid.Cols = 2 : Me.ResultGrid.FormatString = "Station|Sight distance"
        Me.Computebutton.Location = New System.Drawing.Point(4, 402) : Me.Computebutton.Size = New System.Drawing.Size(80, 26) : Me.Computebutton.Text = "Compute"
        Me.okbutton.Location = New System.Drawing.Point(88, 402) : Me.okbutton.Size = New System.Drawing.Size(80, 26) : Me.okbutton.Text = "Save"
        Me.Exitbutton.Location = New System.Drawing.Point(172, 402) : Me.Exitbutton.Size = New System.Drawing.Size(80, 26) : Me.Exitbutton.Text = "Exit"
        Me.ClientSize = New System.Drawing.Size(260, 434)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ResultGrid, Me.Computebutton, Me.okbutton, Me.Exitbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RoadVisibility"
        Me.Text = "Visibility"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DplanesSlopeA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents FromPoint As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ToPoint As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents CutSlope As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents FillSlope As System.Windows.Forms.TextBox
    Public WithEvents Locate As System.Windows.Forms.CheckBox
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label() : Me.FromPoint = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label() : Me.ToPoint = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label() : Me.CutSlope = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label() : Me.FillSlope = New System.Windows.Forms.TextBox()
        Me.Locate = New System.Windows.Forms.CheckBox() : Me.OK = New System.Windows.Forms.Button() : Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 11) : Me.Label1.Size = New System.Drawing.Size(90, 16) : Me.Label1.Text = "From point"
        Me.FromPoint.Location = New System.Drawing.Point(100, 8) : Me.FromPoint.Size = New System.Drawing.Size(100, 20)
        Me.Label2.Location = New System.Drawing.Point(8, 37) : Me.Label2.Size = New System.Drawing.Size(90, 16) : Me.Label2.Text = "To point"
        Me.ToPoint.Location = New System.Drawing.Point(100, 34) : Me.ToPoint.Size = New System.Drawing.Size(100, 20)
        Me.Label3.Location = New System.Drawing.Point(8, 63) : Me.Label3.Size = New System.Drawing.Size(90, 16) : Me.Label3.Text = "Cut slope"
        Me.CutSlope.Location = New System.Drawing.Point(100, 60) : Me.CutSlope.Size = New System.Drawing.Size(100, 20)
        Me.Label4.Location = New System.Drawing.Point(8, 89) : Me.Label4.Size = New System.Drawing.Size(90, 16) : Me.Label4.Text = "Fill slope"
        Me.FillSlope.Location = New System.Drawing.Point(100, 86) : Me.FillSlope.Size = New System.Drawing.Size(100, 20)
        Me.Locate.Location = New System.Drawing.Point(8, 112) : Me.Locate.Size = New System.Drawing.Size(192, 20) : Me.Locate.Text = "Locate points in the drawing"
        Me.OK.Location = New System.Drawing.Point(8, 138) : Me.OK.Size = New System.Drawing.Size(90, 26) : Me.OK.Text = "OK"
        Me.Cancel.Location = New System.Drawing.Point(110, 138) : Me.Cancel.Size = New System.Drawing.Size(90, 26) : Me.Cancel.Text = "Cancel"
        Me.AcceptButton = Me.OK : Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(210, 172)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.FromPoint, Me.Label2, Me.ToPoint, Me.Label3, Me.CutSlope, Me.Label4, Me.FillSlope, Me.Locate, Me.OK, Me.Cancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.Name = "DplanesSlopeA"
        Me.Text = "Slope plane"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TsectA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents StepBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Exaggeration As System.Windows.Forms.TextBox
    Public WithEvents PickLine As System.Windows.Forms.Button
    Public WithEvents ToDrawing As System.Windows.Forms.Button
    Public WithEvents Heights As System.Windows.Forms.ListBox
    Public WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label() : Me.StepBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label() : Me.Exaggeration = New System.Windows.Forms.TextBox()
        Me.PickLine = New System.Windows.Forms.Button() : Me.ToDrawing = New System.Windows.Forms.Button()
        Me.Heights = New System.Windows.Forms.ListBox() : Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 11) : Me.Label1.Size = New System.Drawing.Size(100, 16) : Me.Label1.Text = "Intervals"
        Me.StepBox.Location = New System.Drawing.Point(110, 8) : Me.StepBox.Size = New System.Drawing.Size(98, 20) : Me.StepBox.Text = "1"
        Me.Label2.Location = New System.Drawing.Point(8, 37) : Me.Label2.Size = New System.Drawing.Size(100, 16) : Me.Label2.Text = "Exaggeration"
        Me.Exaggeration.Location = New System.Drawing.Point(110, 34) : Me.Exaggeration.Size = New System.Drawing.Size(98, 20) : Me.Exaggeration.Text = "10"
        Me.PickLine.Location = New System.Drawing.Point(8, 60) : Me.PickLine.Size = New System.Drawing.Size(200, 26) : Me.PickLine.Text = "Pick section line"
        Me.ToDrawing.Location = New System.Drawing.Point(8, 90) : Me.ToDrawing.Size = New System.Drawing.Size(200, 26) : Me.ToDrawing.Text = "Section to drawing"
        Me.Heights.Location = New System.Drawing.Point(8, 120) : Me.Heights.Size = New System.Drawing.Size(200, 160) : Me.Heights.Name = "Heights"
        Me.btnClose.Location = New System.Drawing.Point(8, 286) : Me.btnClose.Size = New System.Drawing.Size(200, 26) : Me.btnClose.Text = "Close"
        Me.ClientSize = New System.Drawing.Size(216, 320)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.StepBox, Me.Label2, Me.Exaggeration, Me.PickLine, Me.ToDrawing, Me.Heights, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TsectA"
        Me.ShowInTaskbar = False
        Me.Text = "Section"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

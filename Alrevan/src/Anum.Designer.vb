<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Anum
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents FromNumber As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents StepNumber As System.Windows.Forms.TextBox
    Public WithEvents SelectedOnly As System.Windows.Forms.CheckBox
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents sender As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label() : Me.FromNumber = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label() : Me.StepNumber = New System.Windows.Forms.TextBox()
        Me.SelectedOnly = New System.Windows.Forms.CheckBox() : Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button() : Me.sender = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 11) : Me.Label1.Size = New System.Drawing.Size(90, 16) : Me.Label1.Text = "First number"
        Me.FromNumber.Location = New System.Drawing.Point(100, 8) : Me.FromNumber.Size = New System.Drawing.Size(90, 20) : Me.FromNumber.Text = "1"
        Me.Label2.Location = New System.Drawing.Point(8, 37) : Me.Label2.Size = New System.Drawing.Size(90, 16) : Me.Label2.Text = "Step"
        Me.StepNumber.Location = New System.Drawing.Point(100, 34) : Me.StepNumber.Size = New System.Drawing.Size(90, 20) : Me.StepNumber.Text = "1"
        Me.SelectedOnly.Location = New System.Drawing.Point(8, 60) : Me.SelectedOnly.Size = New System.Drawing.Size(182, 20) : Me.SelectedOnly.Text = "Selected lines only"
        Me.OK.Location = New System.Drawing.Point(8, 86) : Me.OK.Size = New System.Drawing.Size(86, 26) : Me.OK.Text = "OK"
        Me.Cancel.Location = New System.Drawing.Point(104, 86) : Me.Cancel.Size = New System.Drawing.Size(86, 26) : Me.Cancel.Text = "Cancel"
        Me.sender.Location = New System.Drawing.Point(8, 116) : Me.sender.Size = New System.Drawing.Size(90, 16) : Me.sender.Visible = False
        Me.AcceptButton = Me.OK : Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(198, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.FromNumber, Me.Label2, Me.StepNumber, Me.SelectedOnly, Me.OK, Me.Cancel, Me.sender})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.Name = "Anum"
        Me.Text = "Auto numbers"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopoNewCoorSystem
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents SysList As System.Windows.Forms.ComboBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Cancelbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label() : Me.SysList = New System.Windows.Forms.ComboBox()
        Me.okbutton = New System.Windows.Forms.Button() : Me.Cancelbutton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 8) : Me.Label1.Size = New System.Drawing.Size(200, 16) : Me.Label1.Text = "Select name of new system:"
        Me.SysList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SysList.Location = New System.Drawing.Point(8, 28) : Me.SysList.Size = New System.Drawing.Size(200, 21) : Me.SysList.Enabled = False
        Me.okbutton.Location = New System.Drawing.Point(8, 56) : Me.okbutton.Size = New System.Drawing.Size(96, 26) : Me.okbutton.Text = "OK"
        Me.Cancelbutton.Location = New System.Drawing.Point(112, 56) : Me.Cancelbutton.Size = New System.Drawing.Size(96, 26) : Me.Cancelbutton.Text = "Cancel"
        Me.AcceptButton = Me.okbutton : Me.CancelButton = Me.Cancelbutton
        Me.ClientSize = New System.Drawing.Size(216, 90)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.SysList, Me.okbutton, Me.Cancelbutton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.Name = "TopoNewCoorSystem"
        Me.Text = "New coordinates system"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

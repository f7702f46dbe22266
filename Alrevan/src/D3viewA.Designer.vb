<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class D3viewA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Topo As System.Windows.Forms.RadioButton
    Public WithEvents Design As System.Windows.Forms.RadioButton
    Public WithEvents View As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Topo = New System.Windows.Forms.RadioButton() : Me.Design = New System.Windows.Forms.RadioButton()
        Me.View = New System.Windows.Forms.Button() : Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Topo.Location = New System.Drawing.Point(8, 8) : Me.Topo.Size = New System.Drawing.Size(200, 20) : Me.Topo.Text = "Topography" : Me.Topo.Checked = True
        Me.Design.Location = New System.Drawing.Point(8, 30) : Me.Design.Size = New System.Drawing.Size(200, 20) : Me.Design.Text = "Design"
        Me.View.Location = New System.Drawing.Point(8, 56) : Me.View.Size = New System.Drawing.Size(200, 26) : Me.View.Text = "View"
        Me.btnClose.Location = New System.Drawing.Point(8, 88) : Me.btnClose.Size = New System.Drawing.Size(200, 26) : Me.btnClose.Text = "Close"
        Me.ClientSize = New System.Drawing.Size(216, 122)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Topo, Me.Design, Me.View, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "D3viewA"
        Me.ShowInTaskbar = False
        Me.Text = "3D view"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

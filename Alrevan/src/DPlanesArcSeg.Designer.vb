<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DPlanesArcSeg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ArcDelta As System.Windows.Forms.TextBox
    Public WithEvents OK As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label() : Me.ArcDelta = New System.Windows.Forms.TextBox() : Me.OK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 8) : Me.Label1.Size = New System.Drawing.Size(220, 30) : Me.Label1.Text = "The polyline has arcs. Distance between points along an arc:"
        Me.ArcDelta.Location = New System.Drawing.Point(8, 42) : Me.ArcDelta.Size = New System.Drawing.Size(100, 20)
        Me.OK.Location = New System.Drawing.Point(128, 40) : Me.OK.Size = New System.Drawing.Size(100, 26) : Me.OK.Text = "OK"
        Me.AcceptButton = Me.OK
        Me.ClientSize = New System.Drawing.Size(236, 74)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.ArcDelta, Me.OK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.Name = "DPlanesArcSeg"
        Me.Text = "Arc segments"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

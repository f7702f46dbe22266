<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TplanesA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Planeslist As System.Windows.Forms.ListBox
    Public WithEvents PlaneName As System.Windows.Forms.TextBox
    Public WithEvents NewPlane As System.Windows.Forms.Button
    Public WithEvents ErasePlane As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Coorlist As System.Windows.Forms.ListBox
    Public WithEvents Coordeal As System.Windows.Forms.TextBox
    Public WithEvents ErasePoint As System.Windows.Forms.Button
    Public WithEvents Apply As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Planeslist = New System.Windows.Forms.ListBox()
        Me.PlaneName = New System.Windows.Forms.TextBox()
        Me.NewPlane = New System.Windows.Forms.Button()
        Me.ErasePlane = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Coorlist = New System.Windows.Forms.ListBox()
        Me.Coordeal = New System.Windows.Forms.TextBox()
        Me.ErasePoint = New System.Windows.Forms.Button()
        Me.Apply = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 8) : Me.Label1.Size = New System.Drawing.Size(200, 16) : Me.Label1.Text = "Planes"
        Me.Planeslist.Location = New System.Drawing.Point(8, 26) : Me.Planeslist.Size = New System.Drawing.Size(200, 95) : Me.Planeslist.Name = "Planeslist"
        Me.Planeslist.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.PlaneName.Location = New System.Drawing.Point(8, 126) : Me.PlaneName.Size = New System.Drawing.Size(96, 20) : Me.PlaneName.Name = "PlaneName"
        Me.NewPlane.Location = New System.Drawing.Point(108, 124) : Me.NewPlane.Size = New System.Drawing.Size(100, 24) : Me.NewPlane.Text = "New plane"
        Me.ErasePlane.Location = New System.Drawing.Point(108, 150) : Me.ErasePlane.Size = New System.Drawing.Size(100, 24) : Me.ErasePlane.Text = "Erase plane"
        Me.Label2.Location = New System.Drawing.Point(8, 180) : Me.Label2.Size = New System.Drawing.Size(200, 16) : Me.Label2.Text = "Points"
        Me.Coorlist.Location = New System.Drawing.Point(8, 198) : Me.Coorlist.Size = New System.Drawing.Size(200, 134) : Me.Coorlist.Name = "Coorlist"
        Me.Coordeal.Location = New System.Drawing.Point(8, 336) : Me.Coordeal.Size = New System.Drawing.Size(200, 20) : Me.Coordeal.Name = "Coordeal"
        Me.ErasePoint.Location = New System.Drawing.Point(8, 360) : Me.ErasePoint.Size = New System.Drawing.Size(200, 24) : Me.ErasePoint.Text = "Erase last point"
        Me.Apply.Location = New System.Drawing.Point(8, 390) : Me.Apply.Size = New System.Drawing.Size(96, 26) : Me.Apply.Text = "Apply"
        Me.btnClose.Location = New System.Drawing.Point(112, 390) : Me.btnClose.Size = New System.Drawing.Size(96, 26) : Me.btnClose.Text = "Close"
        Me.ClientSize = New System.Drawing.Size(216, 424)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Planeslist, Me.PlaneName, Me.NewPlane, Me.ErasePlane, Me.Label2, Me.Coorlist, Me.Coordeal, Me.ErasePoint, Me.Apply, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TplanesA"
        Me.ShowInTaskbar = False
        Me.Text = "Topography Planes"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignSectionPicture
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents Picture2 As AxDXFINPro51.AxDXF
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Public WithEvents HScroll1 As System.Windows.Forms.HScrollBar
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Picture2 = New AxDXFINPro51.AxDXF()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.VScroll1 = New System.Windows.Forms.VScrollBar()
        Me.HScroll1 = New System.Windows.Forms.HScrollBar()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Picture2.Location = New System.Drawing.Point(1, 1) : Me.Picture2.Size = New System.Drawing.Size(486, 351) : Me.Picture2.Name = "Picture2"
        Me.Picture1.Location = New System.Drawing.Point(487, 352) : Me.Picture1.Size = New System.Drawing.Size(17, 17) : Me.Picture1.Name = "Picture1"
        Me.VScroll1.Location = New System.Drawing.Point(487, 0) : Me.VScroll1.Size = New System.Drawing.Size(17, 352) : Me.VScroll1.Minimum = -100 : Me.VScroll1.Maximum = 109
        Me.HScroll1.Location = New System.Drawing.Point(0, 352) : Me.HScroll1.Size = New System.Drawing.Size(487, 17) : Me.HScroll1.Minimum = -100 : Me.HScroll1.Maximum = 109
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0) : Me.ShapeContainer1.Size = New System.Drawing.Size(504, 369)
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        Me.Line1.X1 = 504 : Me.Line1.Y1 = 0 : Me.Line1.X2 = 504 : Me.Line1.Y2 = 352 : Me.Line1.Name = "Line1"
        Me.ClientSize = New System.Drawing.Size(504, 369)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Picture2, Me.Picture1, Me.VScroll1, Me.HScroll1, Me.ShapeContainer1})
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Tsectpic"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class

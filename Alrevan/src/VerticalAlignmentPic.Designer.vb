<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VerticalAlignmentPic
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CoordCross As System.Windows.Forms.Label
    Public WithEvents CoordCrossFrame As System.Windows.Forms.Panel
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Public WithEvents HScroll1 As System.Windows.Forms.HScrollBar
    Public WithEvents Pic As AxDXFINPro51.AxDXF
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VerticalAlignmentPic))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.CoordCrossFrame = New System.Windows.Forms.Panel()
    Me.CoordCross = New System.Windows.Forms.Label()
    Me.Picture1 = New System.Windows.Forms.PictureBox()
    Me.VScroll1 = New System.Windows.Forms.VScrollBar()
    Me.HScroll1 = New System.Windows.Forms.HScrollBar()
    Me.Pic = New AxDXFINPro51.AxDXF()
    Me.CoordCrossFrame.SuspendLayout()
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'CoordCrossFrame
    '
    Me.CoordCrossFrame.BackColor = System.Drawing.SystemColors.Control
    Me.CoordCrossFrame.Controls.Add(Me.CoordCross)
    Me.CoordCrossFrame.Cursor = System.Windows.Forms.Cursors.Default
    Me.CoordCrossFrame.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CoordCrossFrame.Location = New System.Drawing.Point(14, 241)
    Me.CoordCrossFrame.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.CoordCrossFrame.Name = "CoordCrossFrame"
    Me.CoordCrossFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CoordCrossFrame.Size = New System.Drawing.Size(212, 19)
    Me.CoordCrossFrame.TabIndex = 4
    '
    'CoordCross
    '
    Me.CoordCross.BackColor = System.Drawing.SystemColors.Control
    Me.CoordCross.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.CoordCross.Cursor = System.Windows.Forms.Cursors.Default
    Me.CoordCross.ForeColor = System.Drawing.SystemColors.WindowText
    Me.CoordCross.Location = New System.Drawing.Point(0, 0)
    Me.CoordCross.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.CoordCross.Name = "CoordCross"
    Me.CoordCross.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CoordCross.Size = New System.Drawing.Size(210, 19)
    Me.CoordCross.TabIndex = 5
    '
    'Picture1
    '
    Me.Picture1.BackColor = System.Drawing.SystemColors.Menu
    Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Picture1.Location = New System.Drawing.Point(291, 229)
    Me.Picture1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.Picture1.Name = "Picture1"
    Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Picture1.Size = New System.Drawing.Size(14, 15)
    Me.Picture1.TabIndex = 3
    Me.Picture1.TabStop = False
    '
    'VScroll1
    '
    Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
    Me.VScroll1.Location = New System.Drawing.Point(292, 0)
    Me.VScroll1.Maximum = 109
    Me.VScroll1.Minimum = -100
    Me.VScroll1.Name = "VScroll1"
    Me.VScroll1.Size = New System.Drawing.Size(17, 230)
    Me.VScroll1.TabIndex = 1
    Me.VScroll1.TabStop = True
    '
    'HScroll1
    '
    Me.HScroll1.Cursor = System.Windows.Forms.Cursors.Default
    Me.HScroll1.Location = New System.Drawing.Point(0, 228)
    Me.HScroll1.Maximum = 109
    Me.HScroll1.Minimum = -100
    Me.HScroll1.Name = "HScroll1"
    Me.HScroll1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.HScroll1.Size = New System.Drawing.Size(292, 17)
    Me.HScroll1.TabIndex = 0
    Me.HScroll1.TabStop = True
    '
    'Pic
    '
    Me.Pic.Enabled = True
    Me.Pic.Location = New System.Drawing.Point(1, 1)
    Me.Pic.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.Pic.Name = "Pic"
    Me.Pic.OcxState = CType(resources.GetObject("Pic.OcxState"), System.Windows.Forms.AxHost.State)
    Me.Pic.Size = New System.Drawing.Size(486, 351)
    Me.Pic.TabIndex = 2
    '
    'LongtduPic
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(416, 273)
    Me.ControlBox = False
    Me.Controls.Add(Me.CoordCrossFrame)
    Me.Controls.Add(Me.Picture1)
    Me.Controls.Add(Me.VScroll1)
    Me.Controls.Add(Me.HScroll1)
    Me.Controls.Add(Me.Pic)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(-123, -12)
    Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "LongtduPic"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.CoordCrossFrame.ResumeLayout(False)
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
#End Region
End Class

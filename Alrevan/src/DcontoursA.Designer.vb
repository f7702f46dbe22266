<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DcontoursA
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents Pickmode As System.Windows.Forms.CheckBox
	Public WithEvents btnApply As System.Windows.Forms.Button
	Public WithEvents btnClose As System.Windows.Forms.Button
	Public WithEvents TriOnly As System.Windows.Forms.CheckBox
	Public WithEvents LevelSmooth As System.Windows.Forms.ComboBox
	Public WithEvents Border As System.Windows.Forms.CheckBox
	Public WithEvents smooth As System.Windows.Forms.CheckBox
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents Coorlist As System.Windows.Forms.ListBox
	Public WithEvents shrink As System.Windows.Forms.CheckBox
	Public WithEvents Triangles As System.Windows.Forms.CheckBox
	Public WithEvents intervals As Alrevan.ExtensionsUI.TextBoxEx
	Public WithEvents mil As Alrevan.ExtensionsUI.TextBoxEx
	Public WithEvents Coordeal As Alrevan.ExtensionsUI.TextBoxEx
	Public WithEvents Load As System.Windows.Forms.ToolStripButton
	Public WithEvents Delete As System.Windows.Forms.ToolStripButton
	Public WithEvents Clearall As System.Windows.Forms.ToolStripButton
	Public WithEvents Showb As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents Setc As System.Windows.Forms.ToolStripButton
	Public WithEvents Display As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolDcontours As Alrevan.ExtensionsUI.ToolStripEx
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DcontoursA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.LevelSmooth = New System.Windows.Forms.ComboBox
		Me.smooth = New System.Windows.Forms.CheckBox
		Me.Pickmode = New System.Windows.Forms.CheckBox
		Me.btnApply = New System.Windows.Forms.Button
		Me.btnClose = New System.Windows.Forms.Button
		Me.TriOnly = New System.Windows.Forms.CheckBox
		Me.Border = New System.Windows.Forms.CheckBox
		Me.Modebox = New System.Windows.Forms.ListBox
		Me.Coorlist = New System.Windows.Forms.ListBox
		Me.shrink = New System.Windows.Forms.CheckBox
		Me.Triangles = New System.Windows.Forms.CheckBox
		Me.intervals = New ExtensionsUI.TextBoxEx
		Me.mil = New ExtensionsUI.TextBoxEx
		Me.Coordeal = New ExtensionsUI.TextBoxEx
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.Delau = New AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.ToolDcontours = New Alrevan.ExtensionsUI.ToolStripEx
		Me.Load = New System.Windows.Forms.ToolStripButton
		Me.Delete = New System.Windows.Forms.ToolStripButton
		Me.Clearall = New System.Windows.Forms.ToolStripButton
		Me.Showb = New System.Windows.Forms.ToolStripButton
		Me.Status = New System.Windows.Forms.ToolStripButton
		Me.Setc = New System.Windows.Forms.ToolStripButton
		Me.Display = New System.Windows.Forms.ToolStripButton
		Me.Panel1 = New System.Windows.Forms.Panel
		CType(Me.Delau, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ToolDcontours.SuspendLayout()
		Me.SuspendLayout()
		'
		'LevelSmooth
		'
		Me.LevelSmooth.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.LevelSmooth.Cursor = System.Windows.Forms.Cursors.Default
		Me.LevelSmooth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.LevelSmooth.DropDownWidth = 77
		Me.LevelSmooth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LevelSmooth.Items.AddRange(New Object() {"Level 1", "Level 2", "Level 3", "Level 4", "Level 5", "Level 6", "Level 7", "Level 8", "Level 9", "Level 10"})
		Me.LevelSmooth.Location = New System.Drawing.Point(128, 355)
		Me.LevelSmooth.Name = "LevelSmooth"
		Me.LevelSmooth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LevelSmooth.Size = New System.Drawing.Size(100, 24)
		Me.LevelSmooth.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.LevelSmooth, "Level 1 - Slower; Level 10 - Faster")
		'
		'smooth
		'
		Me.smooth.AutoSize = True
		Me.smooth.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.smooth.Cursor = System.Windows.Forms.Cursors.Default
		Me.smooth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.smooth.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.smooth.Location = New System.Drawing.Point(5, 355)
		Me.smooth.Name = "smooth"
		Me.smooth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.smooth.Size = New System.Drawing.Size(98, 21)
		Me.smooth.TabIndex = 9
		Me.smooth.TabStop = False
		Me.smooth.Text = "Smooth    ="
		Me.ToolTip1.SetToolTip(Me.smooth, "Level 1 - Slower; Level 10 - Faster")
		Me.smooth.UseVisualStyleBackColor = False
		'
		'Pickmode
		'
		Me.Pickmode.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Pickmode.Cursor = System.Windows.Forms.Cursors.Default
		Me.Pickmode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Pickmode.ForeColor = System.Drawing.Color.White
		Me.Pickmode.Location = New System.Drawing.Point(80, 215)
		Me.Pickmode.Name = "Pickmode"
		Me.Pickmode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Pickmode.Size = New System.Drawing.Size(125, 23)
		Me.Pickmode.TabIndex = 4
		Me.Pickmode.TabStop = False
		Me.Pickmode.Text = "Display heights"
		Me.Pickmode.UseVisualStyleBackColor = False
		Me.Pickmode.Visible = False
		'
		'btnApply
		'
		Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.btnApply.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnApply.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnApply.ForeColor = System.Drawing.Color.White
		Me.btnApply.Location = New System.Drawing.Point(15, 540)
		Me.btnApply.Name = "btnApply"
		Me.btnApply.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnApply.Size = New System.Drawing.Size(89, 26)
		Me.btnApply.TabIndex = 16
		Me.btnApply.Text = "Apply"
		Me.btnApply.UseVisualStyleBackColor = False
		'
		'btnClose
		'
		Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnClose.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnClose.ForeColor = System.Drawing.Color.White
		Me.btnClose.Location = New System.Drawing.Point(130, 540)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnClose.Size = New System.Drawing.Size(89, 26)
		Me.btnClose.TabIndex = 17
		Me.btnClose.Text = "Close"
		Me.btnClose.UseVisualStyleBackColor = False
		'
		'TriOnly
		'
		Me.TriOnly.AutoSize = True
		Me.TriOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.TriOnly.Cursor = System.Windows.Forms.Cursors.Default
		Me.TriOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.TriOnly.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.TriOnly.Location = New System.Drawing.Point(5, 330)
		Me.TriOnly.Name = "TriOnly"
		Me.TriOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TriOnly.Size = New System.Drawing.Size(156, 21)
		Me.TriOnly.TabIndex = 8
		Me.TriOnly.Text = "Create triangles only"
		Me.TriOnly.UseVisualStyleBackColor = False
		'
		'Border
		'
		Me.Border.AutoSize = True
		Me.Border.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Border.Cursor = System.Windows.Forms.Cursors.Default
		Me.Border.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Border.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Border.Location = New System.Drawing.Point(5, 305)
		Me.Border.Name = "Border"
		Me.Border.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Border.Size = New System.Drawing.Size(113, 21)
		Me.Border.TabIndex = 7
		Me.Border.Text = "Show borders"
		Me.Border.UseVisualStyleBackColor = False
		'
		'Modebox
		'
		Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox.ItemHeight = 16
		Me.Modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick", "Select"})
		Me.Modebox.Location = New System.Drawing.Point(5, 170)
		Me.Modebox.Name = "Modebox"
		Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox.Size = New System.Drawing.Size(60, 66)
		Me.Modebox.TabIndex = 3
		Me.Modebox.TabStop = False
		'
		'Coorlist
		'
		Me.Coorlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Coorlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Coorlist.Cursor = System.Windows.Forms.Cursors.Default
		Me.Coorlist.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Coorlist.ItemHeight = 16
		Me.Coorlist.Items.AddRange(New Object() {"Extents"})
		Me.Coorlist.Location = New System.Drawing.Point(5, 34)
		Me.Coorlist.Name = "Coorlist"
		Me.Coorlist.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Coorlist.Size = New System.Drawing.Size(222, 130)
		Me.Coorlist.TabIndex = 2
		Me.Coorlist.TabStop = False
		'
		'shrink
		'
		Me.shrink.AutoSize = True
		Me.shrink.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.shrink.Cursor = System.Windows.Forms.Cursors.Default
		Me.shrink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.shrink.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.shrink.Location = New System.Drawing.Point(5, 280)
		Me.shrink.Name = "shrink"
		Me.shrink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.shrink.Size = New System.Drawing.Size(96, 21)
		Me.shrink.TabIndex = 6
		Me.shrink.TabStop = False
		Me.shrink.Text = "Fix borders"
		Me.shrink.UseVisualStyleBackColor = False
		'
		'Triangles
		'
		Me.Triangles.AutoSize = True
		Me.Triangles.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Triangles.Cursor = System.Windows.Forms.Cursors.Default
		Me.Triangles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Triangles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Triangles.Location = New System.Drawing.Point(5, 255)
		Me.Triangles.Name = "Triangles"
		Me.Triangles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Triangles.Size = New System.Drawing.Size(118, 21)
		Me.Triangles.TabIndex = 5
		Me.Triangles.TabStop = False
		Me.Triangles.Text = "Show triangles"
		Me.Triangles.UseVisualStyleBackColor = False
		'
		'intervals
		'
		Me.intervals.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.intervals.CausesValidation = False
		Me.intervals.Location = New System.Drawing.Point(128, 384)
		Me.intervals.Name = "intervals"
		Me.intervals.Size = New System.Drawing.Size(100, 22)
		Me.intervals.TabIndex = 12
		Me.intervals.Text = "Default"
		'
		'mil
		'
		Me.mil.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.mil.Location = New System.Drawing.Point(128, 412)
		Me.mil.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.mil.Name = "mil"
		Me.mil.Size = New System.Drawing.Size(100, 22)
		Me.mil.TabIndex = 14
		Me.mil.Text = "None"
		'
		'Coordeal
		'
		Me.Coordeal.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Coordeal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Coordeal.Location = New System.Drawing.Point(5, 10)
		Me.Coordeal.MaxLength = 20
		Me.Coordeal.Name = "Coordeal"
		Me.Coordeal.Size = New System.Drawing.Size(222, 22)
		Me.Coordeal.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(5, 404)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(117, 36)
		Me.Label1.TabIndex = 13
		Me.Label1.Text = "Max interpolation length"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(5, 385)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(61, 17)
		Me.Label2.TabIndex = 11
		Me.Label2.Text = "Intervals"
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.FileName = "OpenFileDialog1"
		'
		'Delau
		'
		Me.Delau.Enabled = True
		Me.Delau.Location = New System.Drawing.Point(112, 604)
		Me.Delau.Name = "Delau"
		Me.Delau.OcxState = CType(resources.GetObject("Delau.OcxState"), System.Windows.Forms.AxHost.State)
		Me.Delau.Size = New System.Drawing.Size(32, 32)
		Me.Delau.TabIndex = 18
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.Black
		Me.Panel2.ForeColor = System.Drawing.Color.Black
		Me.Panel2.Location = New System.Drawing.Point(0, 500)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(235, 1)
		Me.Panel2.TabIndex = 19
		'
		'ToolDcontours
		'
		Me.ToolDcontours.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ToolDcontours.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolDcontours.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolDcontours.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolDcontours.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.ToolDcontours.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Load, Me.Delete, Me.Clearall, Me.Showb, Me.Status, Me.Setc, Me.Display})
		Me.ToolDcontours.Location = New System.Drawing.Point(5, 471)
		Me.ToolDcontours.Name = "ToolDcontours"
		Me.ToolDcontours.Size = New System.Drawing.Size(206, 27)
		Me.ToolDcontours.TabIndex = 15
		'
		'Load
		'
		Me.Load.Image = CType(resources.GetObject("Load.Image"), System.Drawing.Image)
		Me.Load.Name = "Load"
		Me.Load.Size = New System.Drawing.Size(29, 24)
		Me.Load.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Load.ToolTipText = "Read borders from dis file"
		'
		'Delete
		'
		Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
		Me.Delete.Name = "Delete"
		Me.Delete.Size = New System.Drawing.Size(29, 24)
		Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Delete.ToolTipText = "Erase last point "
		'
		'Clearall
		'
		Me.Clearall.Image = CType(resources.GetObject("Clearall.Image"), System.Drawing.Image)
		Me.Clearall.Name = "Clearall"
		Me.Clearall.Size = New System.Drawing.Size(29, 24)
		Me.Clearall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Clearall.ToolTipText = "Clear all borders list"
		'
		'Showb
		'
		Me.Showb.Image = CType(resources.GetObject("Showb.Image"), System.Drawing.Image)
		Me.Showb.Name = "Showb"
		Me.Showb.Size = New System.Drawing.Size(29, 24)
		Me.Showb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Showb.ToolTipText = "Show borders"
		'
		'Status
		'
		Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
		Me.Status.Name = "Status"
		Me.Status.Size = New System.Drawing.Size(29, 24)
		Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Status.ToolTipText = "Options"
		'
		'Setc
		'
		Me.Setc.Image = CType(resources.GetObject("Setc.Image"), System.Drawing.Image)
		Me.Setc.Name = "Setc"
		Me.Setc.Size = New System.Drawing.Size(29, 24)
		Me.Setc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Setc.ToolTipText = "Set the list as border"
		'
		'Display
		'
		Me.Display.Image = CType(resources.GetObject("Display.Image"), System.Drawing.Image)
		Me.Display.Name = "Display"
		Me.Display.Size = New System.Drawing.Size(29, 24)
		Me.Display.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Display.ToolTipText = "Display heights"
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.Black
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.Location = New System.Drawing.Point(0, 469)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(235, 1)
		Me.Panel1.TabIndex = 19
		'
		'DcontoursA
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(239, 689)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Delau)
		Me.Controls.Add(Me.Pickmode)
		Me.Controls.Add(Me.btnApply)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.TriOnly)
		Me.Controls.Add(Me.LevelSmooth)
		Me.Controls.Add(Me.Border)
		Me.Controls.Add(Me.smooth)
		Me.Controls.Add(Me.Modebox)
		Me.Controls.Add(Me.Coorlist)
		Me.Controls.Add(Me.shrink)
		Me.Controls.Add(Me.Triangles)
		Me.Controls.Add(Me.intervals)
		Me.Controls.Add(Me.mil)
		Me.Controls.Add(Me.Coordeal)
		Me.Controls.Add(Me.ToolDcontours)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.White
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(153, -16)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DcontoursA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Designed Contours"
		CType(Me.Delau, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ToolDcontours.ResumeLayout(False)
		Me.ToolDcontours.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents Delau As AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
End Class

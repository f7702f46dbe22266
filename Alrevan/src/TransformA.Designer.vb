<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransformA
	Inherits System.Windows.Forms.Form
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
	Public WithEvents end2 As ExtensionsUI.TextBoxEx
	Public WithEvents start2 As ExtensionsUI.TextBoxEx
	Public WithEvents end1 As ExtensionsUI.TextBoxEx
	Public WithEvents start1 As ExtensionsUI.TextBoxEx
	Public WithEvents ModeboxNew As System.Windows.Forms.ListBox
	Public WithEvents Text1 As ExtensionsUI.TextBoxEx
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Text3 As ExtensionsUI.TextBoxEx
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents exitbutton As System.Windows.Forms.Button
	Public WithEvents Design As System.Windows.Forms.CheckBox
	Public WithEvents Topo As System.Windows.Forms.CheckBox
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents Deleteb As System.Windows.Forms.ToolStripButton
	Public WithEvents _ToolGeometry_0 As ExtensionsUI.ToolStripEx
	Public WithEvents Np1x As ExtensionsUI.TextBoxEx
	Public WithEvents Np1y As ExtensionsUI.TextBoxEx
	Public WithEvents Np2x As ExtensionsUI.TextBoxEx
	Public WithEvents Np2y As ExtensionsUI.TextBoxEx
	Public WithEvents Op2x As ExtensionsUI.TextBoxEx
	Public WithEvents Op2y As ExtensionsUI.TextBoxEx
	Public WithEvents Op1x As ExtensionsUI.TextBoxEx
	Public WithEvents Op1y As ExtensionsUI.TextBoxEx
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents _X_0 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents _X_2 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _X_1 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Line3 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line4 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents ToolGeometry As Microsoft.VisualBasic.Compatibility.VB6.ToolStripArray
	Public WithEvents X As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransformA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.Line4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.end2 = New ExtensionsUI.TextBoxEx()
		Me.start2 = New ExtensionsUI.TextBoxEx()
		Me.end1 = New ExtensionsUI.TextBoxEx()
		Me.start1 = New ExtensionsUI.TextBoxEx()
		Me.ModeboxNew = New System.Windows.Forms.ListBox()
		Me.Text1 = New ExtensionsUI.TextBoxEx()
		Me.Frame1 = New System.Windows.Forms.Panel()
		Me.Text3 = New ExtensionsUI.TextBoxEx()
		Me.Frame3 = New System.Windows.Forms.Panel()
		Me.okbutton = New System.Windows.Forms.Button()
		Me.exitbutton = New System.Windows.Forms.Button()
		Me.Design = New System.Windows.Forms.CheckBox()
		Me.Topo = New System.Windows.Forms.CheckBox()
		Me.Modebox = New System.Windows.Forms.ListBox()
		Me._ToolGeometry_0 = New ExtensionsUI.ToolStripEx()
		Me.Deleteb = New System.Windows.Forms.ToolStripButton()
		Me.Np1x = New ExtensionsUI.TextBoxEx()
		Me.Np1y = New ExtensionsUI.TextBoxEx()
		Me.Np2x = New ExtensionsUI.TextBoxEx()
		Me.Np2y = New ExtensionsUI.TextBoxEx()
		Me.Op2x = New ExtensionsUI.TextBoxEx()
		Me.Op2y = New ExtensionsUI.TextBoxEx()
		Me.Op1x = New ExtensionsUI.TextBoxEx()
		Me.Op1y = New ExtensionsUI.TextBoxEx()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me._X_0 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me._X_2 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me._X_1 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.ToolGeometry = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripArray(Me.components)
		Me.X = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me._ToolGeometry_0.SuspendLayout()
		CType(Me.ToolGeometry, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line3, Me.Line4})
		Me.ShapeContainer1.Size = New System.Drawing.Size(257, 567)
		Me.ShapeContainer1.TabIndex = 35
		Me.ShapeContainer1.TabStop = False
		'
		'Line3
		'
		Me.Line3.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line3.Name = "Line3"
		Me.Line3.X1 = -3
		Me.Line3.X2 = 174
		Me.Line3.Y1 = 278
		Me.Line3.Y2 = 278
		'
		'Line4
		'
		Me.Line4.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line4.Name = "Line4"
		Me.Line4.X1 = -3
		Me.Line4.X2 = 174
		Me.Line4.Y1 = 306
		Me.Line4.Y2 = 306
		'
		'end2
		'
		Me.end2.AcceptsReturn = True
		Me.end2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.end2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.end2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.end2.Location = New System.Drawing.Point(85, 209)
		Me.end2.Margin = New System.Windows.Forms.Padding(4)
		Me.end2.MaxLength = 0
		Me.end2.Name = "end2"
		Me.end2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.end2.Size = New System.Drawing.Size(75, 22)
		Me.end2.TabIndex = 3
		'
		'start2
		'
		Me.start2.AcceptsReturn = True
		Me.start2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.start2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.start2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.start2.Location = New System.Drawing.Point(85, 180)
		Me.start2.Margin = New System.Windows.Forms.Padding(4)
		Me.start2.MaxLength = 0
		Me.start2.Name = "start2"
		Me.start2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.start2.Size = New System.Drawing.Size(75, 22)
		Me.start2.TabIndex = 2
		'
		'end1
		'
		Me.end1.AcceptsReturn = True
		Me.end1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.end1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.end1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.end1.Location = New System.Drawing.Point(85, 59)
		Me.end1.Margin = New System.Windows.Forms.Padding(4)
		Me.end1.MaxLength = 0
		Me.end1.Name = "end1"
		Me.end1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.end1.Size = New System.Drawing.Size(75, 22)
		Me.end1.TabIndex = 1
		'
		'start1
		'
		Me.start1.AcceptsReturn = True
		Me.start1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.start1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.start1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.start1.Location = New System.Drawing.Point(85, 30)
		Me.start1.Margin = New System.Windows.Forms.Padding(4)
		Me.start1.MaxLength = 0
		Me.start1.Name = "start1"
		Me.start1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.start1.Size = New System.Drawing.Size(75, 22)
		Me.start1.TabIndex = 0
		'
		'ModeboxNew
		'
		Me.ModeboxNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.ModeboxNew.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.ModeboxNew.Cursor = System.Windows.Forms.Cursors.Default
		Me.ModeboxNew.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ModeboxNew.ItemHeight = 16
		Me.ModeboxNew.Items.AddRange(New Object(){"Unused", "Locate", "Pick"})
		Me.ModeboxNew.Location = New System.Drawing.Point(21, 250)
		Me.ModeboxNew.Margin = New System.Windows.Forms.Padding(4)
		Me.ModeboxNew.Name = "ModeboxNew"
		Me.ModeboxNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ModeboxNew.Size = New System.Drawing.Size(63, 48)
		Me.ModeboxNew.TabIndex = 34
		Me.ModeboxNew.TabStop = False
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Text1.ForeColor = System.Drawing.Color.White
		Me.Text1.Location = New System.Drawing.Point(67, 155)
		Me.Text1.Margin = New System.Windows.Forms.Padding(4)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(96, 16)
		Me.Text1.TabIndex = 9
		Me.Text1.Text = "  New system"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame1.Location = New System.Drawing.Point(12, 162)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(216, 1)
		Me.Frame1.TabIndex = 10
		'
		'Text3
		'
		Me.Text3.AcceptsReturn = True
		Me.Text3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Text3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Text3.ForeColor = System.Drawing.Color.White
		Me.Text3.Location = New System.Drawing.Point(71, 5)
		Me.Text3.Margin = New System.Windows.Forms.Padding(4)
		Me.Text3.MaxLength = 0
		Me.Text3.Name = "Text3"
		Me.Text3.ReadOnly = True
		Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text3.Size = New System.Drawing.Size(87, 16)
		Me.Text3.TabIndex = 29
		Me.Text3.Text = "  Old system"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame3.Location = New System.Drawing.Point(11, 12)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(216, 1)
		Me.Frame3.TabIndex = 28
		'
		'okbutton
		'
		Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.okbutton.ForeColor = System.Drawing.Color.White
		Me.okbutton.Location = New System.Drawing.Point(15, 393)
		Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.okbutton.Name = "okbutton"
		Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton.Size = New System.Drawing.Size(89, 26)
		Me.okbutton.TabIndex = 4
		Me.okbutton.Text = "Apply"
		Me.okbutton.UseVisualStyleBackColor = False
		'
		'exitbutton
		'
		Me.exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.exitbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.exitbutton.ForeColor = System.Drawing.Color.White
		Me.exitbutton.Location = New System.Drawing.Point(124, 393)
		Me.exitbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.exitbutton.Name = "exitbutton"
		Me.exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.exitbutton.Size = New System.Drawing.Size(89, 26)
		Me.exitbutton.TabIndex = 5
		Me.exitbutton.Text = "Close"
		Me.exitbutton.UseVisualStyleBackColor = False
		'
		'Design
		'
		Me.Design.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Design.Checked = True
		Me.Design.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Design.Cursor = System.Windows.Forms.Cursors.Default
		Me.Design.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Design.ForeColor = System.Drawing.Color.White
		Me.Design.Location = New System.Drawing.Point(103, 281)
		Me.Design.Margin = New System.Windows.Forms.Padding(4)
		Me.Design.Name = "Design"
		Me.Design.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Design.Size = New System.Drawing.Size(151, 21)
		Me.Design.TabIndex = 8
		Me.Design.TabStop = False
		Me.Design.Text = "Designed points"
		Me.Design.UseVisualStyleBackColor = False
		'
		'Topo
		'
		Me.Topo.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Topo.Checked = True
		Me.Topo.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Topo.Cursor = System.Windows.Forms.Cursors.Default
		Me.Topo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Topo.ForeColor = System.Drawing.Color.White
		Me.Topo.Location = New System.Drawing.Point(103, 256)
		Me.Topo.Margin = New System.Windows.Forms.Padding(4)
		Me.Topo.Name = "Topo"
		Me.Topo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Topo.Size = New System.Drawing.Size(140, 21)
		Me.Topo.TabIndex = 7
		Me.Topo.TabStop = False
		Me.Topo.Text = "Topo points"
		Me.Topo.UseVisualStyleBackColor = False
		'
		'Modebox
		'
		Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox.ItemHeight = 16
		Me.Modebox.Items.AddRange(New Object(){"Unused", "Locate", "Pick"})
		Me.Modebox.Location = New System.Drawing.Point(21, 98)
		Me.Modebox.Margin = New System.Windows.Forms.Padding(4)
		Me.Modebox.Name = "Modebox"
		Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox.Size = New System.Drawing.Size(63, 48)
		Me.Modebox.TabIndex = 6
		Me.Modebox.TabStop = False
		'
		'_ToolGeometry_0
		'
		Me._ToolGeometry_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me._ToolGeometry_0.Dock = System.Windows.Forms.DockStyle.None
		Me._ToolGeometry_0.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me._ToolGeometry_0.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolGeometry.SetIndex(Me._ToolGeometry_0, CType(0, Short))
		Me._ToolGeometry_0.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.Deleteb})
		Me._ToolGeometry_0.Location = New System.Drawing.Point(1, 345)
		Me._ToolGeometry_0.Name = "_ToolGeometry_0"
		Me._ToolGeometry_0.Size = New System.Drawing.Size(27, 25)
		Me._ToolGeometry_0.TabIndex = 11
		'
		'Deleteb
		'
		Me.Deleteb.AutoSize = False
		Me.Deleteb.Image = CType(resources.GetObject("Deleteb.Image"),System.Drawing.Image)
		Me.Deleteb.Name = "Deleteb"
		Me.Deleteb.Size = New System.Drawing.Size(24, 22)
		Me.Deleteb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Deleteb.ToolTipText = "Clear values"
		'
		'Np1x
		'
		Me.Np1x.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Np1x.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Np1x.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Np1x.Location = New System.Drawing.Point(21, 420)
		Me.Np1x.Margin = New System.Windows.Forms.Padding(4)
		Me.Np1x.MaxLength = 16
		Me.Np1x.Name = "Np1x"
		Me.Np1x.Size = New System.Drawing.Size(89, 23)
		Me.Np1x.TabIndex = 12
		Me.Np1x.Visible = False
		'
		'Np1y
		'
		Me.Np1y.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Np1y.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Np1y.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Np1y.Location = New System.Drawing.Point(21, 448)
		Me.Np1y.Margin = New System.Windows.Forms.Padding(4)
		Me.Np1y.MaxLength = 16
		Me.Np1y.Name = "Np1y"
		Me.Np1y.Size = New System.Drawing.Size(89, 23)
		Me.Np1y.TabIndex = 13
		Me.Np1y.Visible = False
		'
		'Np2x
		'
		Me.Np2x.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Np2x.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Np2x.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Np2x.Location = New System.Drawing.Point(141, 420)
		Me.Np2x.Margin = New System.Windows.Forms.Padding(4)
		Me.Np2x.MaxLength = 16
		Me.Np2x.Name = "Np2x"
		Me.Np2x.Size = New System.Drawing.Size(89, 23)
		Me.Np2x.TabIndex = 16
		Me.Np2x.Visible = False
		'
		'Np2y
		'
		Me.Np2y.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Np2y.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Np2y.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Np2y.Location = New System.Drawing.Point(141, 448)
		Me.Np2y.Margin = New System.Windows.Forms.Padding(4)
		Me.Np2y.MaxLength = 16
		Me.Np2y.Name = "Np2y"
		Me.Np2y.Size = New System.Drawing.Size(89, 23)
		Me.Np2y.TabIndex = 17
		Me.Np2y.Visible = False
		'
		'Op2x
		'
		Me.Op2x.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Op2x.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Op2x.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Op2x.Location = New System.Drawing.Point(141, 485)
		Me.Op2x.Margin = New System.Windows.Forms.Padding(4)
		Me.Op2x.MaxLength = 16
		Me.Op2x.Name = "Op2x"
		Me.Op2x.Size = New System.Drawing.Size(89, 23)
		Me.Op2x.TabIndex = 20
		Me.Op2x.Visible = False
		'
		'Op2y
		'
		Me.Op2y.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Op2y.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Op2y.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Op2y.Location = New System.Drawing.Point(141, 512)
		Me.Op2y.Margin = New System.Windows.Forms.Padding(4)
		Me.Op2y.MaxLength = 16
		Me.Op2y.Name = "Op2y"
		Me.Op2y.Size = New System.Drawing.Size(89, 23)
		Me.Op2y.TabIndex = 21
		Me.Op2y.Visible = False
		'
		'Op1x
		'
		Me.Op1x.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Op1x.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Op1x.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Op1x.Location = New System.Drawing.Point(21, 485)
		Me.Op1x.Margin = New System.Windows.Forms.Padding(4)
		Me.Op1x.MaxLength = 16
		Me.Op1x.Name = "Op1x"
		Me.Op1x.Size = New System.Drawing.Size(89, 23)
		Me.Op1x.TabIndex = 24
		Me.Op1x.Visible = False
		'
		'Op1y
		'
		Me.Op1y.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Op1y.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Op1y.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Op1y.Location = New System.Drawing.Point(21, 513)
		Me.Op1y.Margin = New System.Windows.Forms.Padding(4)
		Me.Op1y.MaxLength = 16
		Me.Op1y.Name = "Op1y"
		Me.Op1y.Size = New System.Drawing.Size(89, 23)
		Me.Op1y.TabIndex = 25
		Me.Op1y.Visible = False
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(23, 180)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(60, 20)
		Me.Label8.TabIndex = 33
		Me.Label8.Text = "Point 1:"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(21, 209)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(60, 20)
		Me.Label7.TabIndex = 32
		Me.Label7.Text = "Point 2:"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.White
		Me.Label5.Location = New System.Drawing.Point(21, 59)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(60, 20)
		Me.Label5.TabIndex = 31
		Me.Label5.Text = "Point 2:"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.White
		Me.Label3.Location = New System.Drawing.Point(21, 30)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(71, 20)
		Me.Label3.TabIndex = 30
		Me.Label3.Text = "Point 1:"
		'
		'_X_0
		'
		Me._X_0.BackColor = System.Drawing.SystemColors.Control
		Me._X_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._X_0.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me._X_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.X.SetIndex(Me._X_0, CType(0, Short))
		Me._X_0.Location = New System.Drawing.Point(7, 489)
		Me._X_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._X_0.Name = "_X_0"
		Me._X_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._X_0.Size = New System.Drawing.Size(12, 21)
		Me._X_0.TabIndex = 27
		Me._X_0.Text = "Y"
		Me._X_0.Visible = False
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(7, 514)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(12, 21)
		Me.Label9.TabIndex = 26
		Me.Label9.Text = "X"
		Me.Label9.Visible = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(127, 514)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(12, 21)
		Me.Label2.TabIndex = 23
		Me.Label2.Text = "X"
		Me.Label2.Visible = False
		'
		'_X_2
		'
		Me._X_2.BackColor = System.Drawing.SystemColors.Control
		Me._X_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._X_2.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me._X_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.X.SetIndex(Me._X_2, CType(2, Short))
		Me._X_2.Location = New System.Drawing.Point(127, 489)
		Me._X_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._X_2.Name = "_X_2"
		Me._X_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._X_2.Size = New System.Drawing.Size(12, 21)
		Me._X_2.TabIndex = 22
		Me._X_2.Text = "Y"
		Me._X_2.Visible = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(127, 425)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(12, 21)
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Y"
		Me.Label6.Visible = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(127, 452)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(12, 21)
		Me.Label1.TabIndex = 18
		Me.Label1.Text = "X"
		Me.Label1.Visible = False
		'
		'_X_1
		'
		Me._X_1.BackColor = System.Drawing.SystemColors.Control
		Me._X_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._X_1.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me._X_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.X.SetIndex(Me._X_1, CType(1, Short))
		Me._X_1.Location = New System.Drawing.Point(7, 425)
		Me._X_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me._X_1.Name = "_X_1"
		Me._X_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._X_1.Size = New System.Drawing.Size(12, 21)
		Me._X_1.TabIndex = 15
		Me._X_1.Text = "Y"
		Me._X_1.Visible = False
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(7, 452)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(12, 21)
		Me.Label4.TabIndex = 14
		Me.Label4.Text = "X"
		Me.Label4.Visible = False
		'
		'TransformA
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(257, 567)
		Me.Controls.Add(Me.end2)
		Me.Controls.Add(Me.start2)
		Me.Controls.Add(Me.end1)
		Me.Controls.Add(Me.start1)
		Me.Controls.Add(Me.ModeboxNew)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Text3)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.okbutton)
		Me.Controls.Add(Me.exitbutton)
		Me.Controls.Add(Me.Design)
		Me.Controls.Add(Me.Topo)
		Me.Controls.Add(Me.Modebox)
		Me.Controls.Add(Me._ToolGeometry_0)
		Me.Controls.Add(Me.Np1x)
		Me.Controls.Add(Me.Np1y)
		Me.Controls.Add(Me.Np2x)
		Me.Controls.Add(Me.Np2y)
		Me.Controls.Add(Me.Op2x)
		Me.Controls.Add(Me.Op2y)
		Me.Controls.Add(Me.Op1x)
		Me.Controls.Add(Me.Op1y)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me._X_0)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me._X_2)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me._X_1)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.ShapeContainer1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.White
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(455, 18)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "TransformA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Coordinates transformation"
		Me._ToolGeometry_0.ResumeLayout(False)
		Me._ToolGeometry_0.PerformLayout()
		CType(Me.ToolGeometry, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class

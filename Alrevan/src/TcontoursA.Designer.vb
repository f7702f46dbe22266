<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TcontoursA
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
	Public WithEvents Pickmode1 As System.Windows.Forms.CheckBox
	Public WithEvents btnClose As System.Windows.Forms.Button
	Public WithEvents layer As System.Windows.Forms.Button
	Public WithEvents TriOnly As System.Windows.Forms.CheckBox
	Public WithEvents LevelSmooth As System.Windows.Forms.ComboBox
	Public WithEvents Border As System.Windows.Forms.CheckBox
	Public WithEvents smooth As System.Windows.Forms.CheckBox
	Public WithEvents Coorlist As System.Windows.Forms.ListBox
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents shrink As System.Windows.Forms.CheckBox
	Public WithEvents Triangles As System.Windows.Forms.CheckBox
	Public WithEvents Coordeal As ExtensionsUI.TextBoxEx
	Public WithEvents intervals As ExtensionsUI.TextBoxEx
	Public WithEvents mil As ExtensionsUI.TextBoxEx
	Public WithEvents Load As System.Windows.Forms.ToolStripButton
	Public WithEvents Delete As System.Windows.Forms.ToolStripButton
	Public WithEvents Clearall As System.Windows.Forms.ToolStripButton
	Public WithEvents Show1 As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents Setb As System.Windows.Forms.ToolStripButton
	Public WithEvents Display As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolTcontours As ExtensionsUI.ToolStripEx
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents tri As AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TcontoursA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LevelSmooth = New System.Windows.Forms.ComboBox()
        Me.smooth = New System.Windows.Forms.CheckBox()
        Me.Pickmode1 = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.layer = New System.Windows.Forms.Button()
        Me.TriOnly = New System.Windows.Forms.CheckBox()
        Me.Border = New System.Windows.Forms.CheckBox()
        Me.Coorlist = New System.Windows.Forms.ListBox()
        Me.Modebox = New System.Windows.Forms.ListBox()
        Me.shrink = New System.Windows.Forms.CheckBox()
        Me.Triangles = New System.Windows.Forms.CheckBox()
        Me.Coordeal = New ExtensionsUI.TextBoxEx()
        Me.intervals = New ExtensionsUI.TextBoxEx()
        Me.mil = New ExtensionsUI.TextBoxEx()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tri = New AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolTcontours2 = New ExtensionsUI.ToolStripEx()
        Me.flow = New System.Windows.Forms.ToolStripButton()
        Me.Water = New System.Windows.Forms.ToolStripButton()
        Me.ToolTcontours = New ExtensionsUI.ToolStripEx()
        Me.Load = New System.Windows.Forms.ToolStripButton()
        Me.Delete = New System.Windows.Forms.ToolStripButton()
        Me.Clearall = New System.Windows.Forms.ToolStripButton()
        Me.Show1 = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.Setb = New System.Windows.Forms.ToolStripButton()
        Me.Display = New System.Windows.Forms.ToolStripButton()
        CType(Me.tri, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolTcontours2.SuspendLayout()
        Me.ToolTcontours.SuspendLayout()
        Me.SuspendLayout()
        '
        'LevelSmooth
        '
        Me.LevelSmooth.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LevelSmooth.Cursor = System.Windows.Forms.Cursors.Default
        Me.LevelSmooth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LevelSmooth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LevelSmooth.Items.AddRange(New Object() {"Level 1", "Level 2", "Level 3", "Level 4", "Level 5", "Level 6", "Level 7", "Level 8", "Level 9", "Level 10"})
        Me.LevelSmooth.Location = New System.Drawing.Point(176, 474)
        Me.LevelSmooth.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.LevelSmooth.Name = "LevelSmooth"
        Me.LevelSmooth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LevelSmooth.Size = New System.Drawing.Size(136, 32)
        Me.LevelSmooth.TabIndex = 10
        Me.LevelSmooth.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LevelSmooth, "Level 1 - Slower; Level 10 - Faster")
        '
        'smooth
        '
        Me.smooth.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.smooth.Cursor = System.Windows.Forms.Cursors.Default
        Me.smooth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.smooth.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.smooth.Location = New System.Drawing.Point(7, 476)
        Me.smooth.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.smooth.Name = "smooth"
        Me.smooth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.smooth.Size = New System.Drawing.Size(160, 32)
        Me.smooth.TabIndex = 9
        Me.smooth.TabStop = False
        Me.smooth.Text = "Smooth    ="
        Me.ToolTip1.SetToolTip(Me.smooth, "Level 1 - Slower; Level 10 - Faster")
        Me.smooth.UseVisualStyleBackColor = False
        '
        'Pickmode1
        '
        Me.Pickmode1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Pickmode1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pickmode1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Pickmode1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pickmode1.Location = New System.Drawing.Point(110, 278)
        Me.Pickmode1.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Pickmode1.Name = "Pickmode1"
        Me.Pickmode1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pickmode1.Size = New System.Drawing.Size(220, 32)
        Me.Pickmode1.TabIndex = 4
        Me.Pickmode1.TabStop = False
        Me.Pickmode1.Text = "Display heights"
        Me.Pickmode1.UseVisualStyleBackColor = False
        Me.Pickmode1.Visible = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(179, 810)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.Size = New System.Drawing.Size(122, 39)
        Me.btnClose.TabIndex = 18
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'layer
        '
        Me.layer.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.layer.Cursor = System.Windows.Forms.Cursors.Default
        Me.layer.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.layer.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.layer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.layer.Location = New System.Drawing.Point(21, 810)
        Me.layer.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.layer.Name = "layer"
        Me.layer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.layer.Size = New System.Drawing.Size(122, 39)
        Me.layer.TabIndex = 17
        Me.layer.Text = "Apply"
        Me.layer.UseVisualStyleBackColor = False
        '
        'TriOnly
        '
        Me.TriOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TriOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.TriOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TriOnly.ForeColor = System.Drawing.Color.Gainsboro
        Me.TriOnly.Location = New System.Drawing.Point(7, 438)
        Me.TriOnly.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.TriOnly.Name = "TriOnly"
        Me.TriOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TriOnly.Size = New System.Drawing.Size(304, 32)
        Me.TriOnly.TabIndex = 8
        Me.TriOnly.Text = "Create triangles only"
        Me.TriOnly.UseVisualStyleBackColor = False
        '
        'Border
        '
        Me.Border.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Border.Cursor = System.Windows.Forms.Cursors.Default
        Me.Border.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Border.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Border.Location = New System.Drawing.Point(7, 400)
        Me.Border.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Border.Name = "Border"
        Me.Border.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Border.Size = New System.Drawing.Size(304, 32)
        Me.Border.TabIndex = 7
        Me.Border.Text = "Show borders"
        Me.Border.UseVisualStyleBackColor = False
        '
        'Coorlist
        '
        Me.Coorlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Coorlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Coorlist.Cursor = System.Windows.Forms.Cursors.Default
        Me.Coorlist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Coorlist.ItemHeight = 24
        Me.Coorlist.Items.AddRange(New Object() {"Extents"})
        Me.Coorlist.Location = New System.Drawing.Point(7, 51)
        Me.Coorlist.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Coorlist.Name = "Coorlist"
        Me.Coorlist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Coorlist.Size = New System.Drawing.Size(304, 146)
        Me.Coorlist.TabIndex = 2
        Me.Coorlist.TabStop = False
        '
        'Modebox
        '
        Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Modebox.ItemHeight = 24
        Me.Modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick", "Select"})
        Me.Modebox.Location = New System.Drawing.Point(7, 206)
        Me.Modebox.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Modebox.Name = "Modebox"
        Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Modebox.Size = New System.Drawing.Size(82, 98)
        Me.Modebox.TabIndex = 3
        Me.Modebox.TabStop = False
        '
        'shrink
        '
        Me.shrink.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.shrink.Cursor = System.Windows.Forms.Cursors.Default
        Me.shrink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.shrink.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.shrink.Location = New System.Drawing.Point(7, 363)
        Me.shrink.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.shrink.Name = "shrink"
        Me.shrink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.shrink.Size = New System.Drawing.Size(304, 32)
        Me.shrink.TabIndex = 6
        Me.shrink.TabStop = False
        Me.shrink.Text = "Fix borders"
        Me.shrink.UseVisualStyleBackColor = False
        '
        'Triangles
        '
        Me.Triangles.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Triangles.Cursor = System.Windows.Forms.Cursors.Default
        Me.Triangles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Triangles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Triangles.Location = New System.Drawing.Point(7, 326)
        Me.Triangles.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Triangles.Name = "Triangles"
        Me.Triangles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Triangles.Size = New System.Drawing.Size(304, 32)
        Me.Triangles.TabIndex = 5
        Me.Triangles.TabStop = False
        Me.Triangles.Text = "Show triangles"
        Me.Triangles.UseVisualStyleBackColor = False
        '
        'Coordeal
        '
        Me.Coordeal.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Coordeal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Coordeal.Location = New System.Drawing.Point(7, 15)
        Me.Coordeal.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.Coordeal.MaxLength = 20
        Me.Coordeal.Name = "Coordeal"
        Me.Coordeal.Size = New System.Drawing.Size(304, 29)
        Me.Coordeal.TabIndex = 1
        '
        'intervals
        '
        Me.intervals.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.intervals.CausesValidation = False
        Me.intervals.Location = New System.Drawing.Point(176, 518)
        Me.intervals.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.intervals.Name = "intervals"
        Me.intervals.Size = New System.Drawing.Size(136, 29)
        Me.intervals.TabIndex = 12
        Me.intervals.Text = "Default"
        '
        'mil
        '
        Me.mil.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.mil.Location = New System.Drawing.Point(176, 560)
        Me.mil.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.mil.Name = "mil"
        Me.mil.Size = New System.Drawing.Size(136, 29)
        Me.mil.TabIndex = 14
        Me.mil.Text = "None"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(7, 518)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(120, 32)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Intervals"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(7, 558)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(160, 56)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Max interpolation length"
        '
        'tri
        '
        Me.tri.Enabled = True
        Me.tri.Location = New System.Drawing.Point(266, 643)
        Me.tri.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.tri.Name = "tri"
        Me.tri.OcxState = CType(resources.GetObject("tri.OcxState"), System.Windows.Forms.AxHost.State)
        Me.tri.Size = New System.Drawing.Size(32, 32)
        Me.tri.TabIndex = 19
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 656)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(316, 2)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 750)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(323, 2)
        Me.Panel2.TabIndex = 1
        '
        'ToolTcontours2
        '
        Me.ToolTcontours2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolTcontours2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolTcontours2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolTcontours2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolTcontours2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.flow, Me.Water})
        Me.ToolTcontours2.Location = New System.Drawing.Point(7, 704)
        Me.ToolTcontours2.Name = "ToolTcontours2"
        Me.ToolTcontours2.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolTcontours2.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolTcontours2.Size = New System.Drawing.Size(85, 30)
        Me.ToolTcontours2.TabIndex = 16
        '
        'flow
        '
        Me.flow.Image = CType(resources.GetObject("flow.Image"), System.Drawing.Image)
        Me.flow.Name = "flow"
        Me.flow.Size = New System.Drawing.Size(40, 24)
        Me.flow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.flow.ToolTipText = "Create flow direction"
        '
        'Water
        '
        Me.Water.Image = CType(resources.GetObject("Water.Image"), System.Drawing.Image)
        Me.Water.Name = "Water"
        Me.Water.Size = New System.Drawing.Size(40, 24)
        Me.Water.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Water.ToolTipText = "Create watershed area"
        '
        'ToolTcontours
        '
        Me.ToolTcontours.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolTcontours.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolTcontours.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolTcontours.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolTcontours.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Load, Me.Delete, Me.Clearall, Me.Show1, Me.Status, Me.Setb, Me.Display})
        Me.ToolTcontours.Location = New System.Drawing.Point(7, 662)
        Me.ToolTcontours.Name = "ToolTcontours"
        Me.ToolTcontours.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolTcontours.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolTcontours.Size = New System.Drawing.Size(285, 30)
        Me.ToolTcontours.TabIndex = 15
        '
        'Load
        '
        Me.Load.Image = CType(resources.GetObject("Load.Image"), System.Drawing.Image)
        Me.Load.Name = "Load"
        Me.Load.Size = New System.Drawing.Size(40, 24)
        Me.Load.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Load.ToolTipText = "Read borders from dis file"
        '
        'Delete
        '
        Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(40, 24)
        Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Delete.ToolTipText = "Erase last point"
        '
        'Clearall
        '
        Me.Clearall.Image = CType(resources.GetObject("Clearall.Image"), System.Drawing.Image)
        Me.Clearall.Name = "Clearall"
        Me.Clearall.Size = New System.Drawing.Size(40, 24)
        Me.Clearall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Clearall.ToolTipText = "Clear all borders list"
        '
        'Show1
        '
        Me.Show1.Image = CType(resources.GetObject("Show1.Image"), System.Drawing.Image)
        Me.Show1.Name = "Show1"
        Me.Show1.Size = New System.Drawing.Size(40, 24)
        Me.Show1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Show1.ToolTipText = "Show borders"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(40, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'Setb
        '
        Me.Setb.Image = CType(resources.GetObject("Setb.Image"), System.Drawing.Image)
        Me.Setb.Name = "Setb"
        Me.Setb.Size = New System.Drawing.Size(40, 24)
        Me.Setb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Setb.ToolTipText = "Set the list as border"
        '
        'Display
        '
        Me.Display.Image = CType(resources.GetObject("Display.Image"), System.Drawing.Image)
        Me.Display.Name = "Display"
        Me.Display.Size = New System.Drawing.Size(40, 24)
        Me.Display.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Display.ToolTipText = "Display heights"
        '
        'TcontoursA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(327, 1034)
        Me.Controls.Add(Me.ToolTcontours2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolTcontours)
        Me.Controls.Add(Me.Pickmode1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.layer)
        Me.Controls.Add(Me.TriOnly)
        Me.Controls.Add(Me.LevelSmooth)
        Me.Controls.Add(Me.Border)
        Me.Controls.Add(Me.smooth)
        Me.Controls.Add(Me.Coorlist)
        Me.Controls.Add(Me.Modebox)
        Me.Controls.Add(Me.shrink)
        Me.Controls.Add(Me.Triangles)
        Me.Controls.Add(Me.Coordeal)
        Me.Controls.Add(Me.intervals)
        Me.Controls.Add(Me.mil)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tri)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(253, -16)
        Me.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TcontoursA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Topography contours"
        CType(Me.tri, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolTcontours2.ResumeLayout(False)
        Me.ToolTcontours2.PerformLayout()
        Me.ToolTcontours.ResumeLayout(False)
        Me.ToolTcontours.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents ToolTcontours2 As ExtensionsUI.ToolStripEx
    Public WithEvents flow As System.Windows.Forms.ToolStripButton
    Public WithEvents Water As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region
End Class

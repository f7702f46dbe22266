<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DcoorA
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
	Public WithEvents ModeBox As System.Windows.Forms.ListBox
	Public WithEvents Block_mode As System.Windows.Forms.CheckBox
	Public WithEvents Lines_show As System.Windows.Forms.Label
	Public WithEvents FrameBox As System.Windows.Forms.GroupBox
	Public WithEvents Coorlist As System.Windows.Forms.ListView
	Public WithEvents Loadfrom As System.Windows.Forms.ToolStripButton
	Public WithEvents Saveas As System.Windows.Forms.ToolStripButton
	Public WithEvents Insert As System.Windows.Forms.ToolStripButton
	Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
	Public WithEvents Clearall As System.Windows.Forms.ToolStripButton
	Public WithEvents Markall As System.Windows.Forms.ToolStripButton
	Public WithEvents Copy As System.Windows.Forms.ToolStripButton
	Public WithEvents Paste As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents Print As System.Windows.Forms.ToolStripButton
	Public WithEvents Freeze As System.Windows.Forms.ToolStripButton
	Public WithEvents Locate As System.Windows.Forms.ToolStripButton
	Public WithEvents Sort As System.Windows.Forms.ToolStripButton
	Public WithEvents Find As System.Windows.Forms.ToolStripButton
	Public WithEvents Autonumbers As System.Windows.Forms.ToolStripButton
	Public WithEvents Plush As System.Windows.Forms.ToolStripButton
	Public WithEvents Exchange As System.Windows.Forms.ToolStripButton
	Public WithEvents dH As System.Windows.Forms.ToolStripButton
	Public WithEvents Distomat As System.Windows.Forms.ToolStripButton
	Public WithEvents Update As System.Windows.Forms.ToolStripButton
	Public WithEvents Filtertext As System.Windows.Forms.ToolStripButton
	Public WithEvents Undo As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolbarDesign As ExtensionsUI.ToolStripEx
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DcoorA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Block_mode = New System.Windows.Forms.CheckBox
        Me.FrameBox = New System.Windows.Forms.GroupBox
        Me.ModeBox = New System.Windows.Forms.ListBox
        Me.Lines_show = New System.Windows.Forms.Label
        Me.Coorlist = New System.Windows.Forms.ListView
        Me.Point = New System.Windows.Forms.ColumnHeader
        Me.X = New System.Windows.Forms.ColumnHeader
        Me.Y = New System.Windows.Forms.ColumnHeader
        Me.Z = New System.Windows.Forms.ColumnHeader
        Me.Code = New System.Windows.Forms.ColumnHeader
        Me.Coordeal = New System.Windows.Forms.Panel
        Me.CoordealAngle = New System.Windows.Forms.RichTextBox
        Me.CoordealCode = New System.Windows.Forms.RichTextBox
        Me.CoordealZ = New System.Windows.Forms.RichTextBox
        Me.CoordealY = New System.Windows.Forms.RichTextBox
        Me.CoordealX = New System.Windows.Forms.RichTextBox
        Me.CoordealName = New System.Windows.Forms.RichTextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolbarDesign = New ExtensionsUI.ToolStripEx
        Me.Loadfrom = New System.Windows.Forms.ToolStripButton
        Me.Saveas = New System.Windows.Forms.ToolStripButton
        Me.Insert = New System.Windows.Forms.ToolStripButton
        Me.Erasee = New System.Windows.Forms.ToolStripButton
        Me.Clearall = New System.Windows.Forms.ToolStripButton
        Me.Markall = New System.Windows.Forms.ToolStripButton
        Me.Copy = New System.Windows.Forms.ToolStripButton
        Me.Paste = New System.Windows.Forms.ToolStripButton
        Me.Status = New System.Windows.Forms.ToolStripButton
        Me.Print = New System.Windows.Forms.ToolStripButton
        Me.Freeze = New System.Windows.Forms.ToolStripButton
        Me.Locate = New System.Windows.Forms.ToolStripButton
        Me.Sort = New System.Windows.Forms.ToolStripButton
        Me.Find = New System.Windows.Forms.ToolStripButton
        Me.Autonumbers = New System.Windows.Forms.ToolStripButton
        Me.Plush = New System.Windows.Forms.ToolStripButton
        Me.Exchange = New System.Windows.Forms.ToolStripButton
        Me.dH = New System.Windows.Forms.ToolStripButton
        Me.Distomat = New System.Windows.Forms.ToolStripButton
        Me.Update = New System.Windows.Forms.ToolStripButton
        Me.Filtertext = New System.Windows.Forms.ToolStripButton
        Me.Undo = New System.Windows.Forms.ToolStripButton
        Me.FrameBox.SuspendLayout()
        Me.Coordeal.SuspendLayout()
        Me.ToolbarDesign.SuspendLayout()
        Me.SuspendLayout()
        '
        'Block_mode
        '
        Me.Block_mode.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Block_mode.Cursor = System.Windows.Forms.Cursors.Default
        Me.Block_mode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Block_mode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Block_mode.ForeColor = System.Drawing.Color.White
        Me.Block_mode.Location = New System.Drawing.Point(13, 49)
        Me.Block_mode.Name = "Block_mode"
        Me.Block_mode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Block_mode.Size = New System.Drawing.Size(86, 22)
        Me.Block_mode.TabIndex = 1
        Me.Block_mode.TabStop = False
        Me.Block_mode.Text = "Block"
        Me.ToolTip1.SetToolTip(Me.Block_mode, "Mark block")
        Me.Block_mode.UseVisualStyleBackColor = False
        '
        'FrameBox
        '
        Me.FrameBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FrameBox.Controls.Add(Me.ModeBox)
        Me.FrameBox.Controls.Add(Me.Block_mode)
        Me.FrameBox.Controls.Add(Me.Lines_show)
        Me.FrameBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameBox.Location = New System.Drawing.Point(973, 41)
        Me.FrameBox.Name = "FrameBox"
        Me.FrameBox.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameBox.Size = New System.Drawing.Size(200, 165)
        Me.FrameBox.TabIndex = 3
        Me.FrameBox.TabStop = False
        '
        'ModeBox
        '
        Me.ModeBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ModeBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ModeBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeBox.ItemHeight = 16
        Me.ModeBox.Items.AddRange(New Object() {"Unused", "Pick", "Locate ", "Freeze", "Erase", "Move"})
        Me.ModeBox.Location = New System.Drawing.Point(128, 20)
        Me.ModeBox.Name = "ModeBox"
        Me.ModeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeBox.Size = New System.Drawing.Size(62, 98)
        Me.ModeBox.TabIndex = 2
        Me.ModeBox.TabStop = False
        '
        'Lines_show
        '
        Me.Lines_show.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lines_show.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lines_show.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lines_show.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Lines_show.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lines_show.Location = New System.Drawing.Point(13, 20)
        Me.Lines_show.Name = "Lines_show"
        Me.Lines_show.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lines_show.Size = New System.Drawing.Size(110, 19)
        Me.Lines_show.TabIndex = 0
        Me.Lines_show.Text = "1:1"
        '
        'Coorlist
        '
        Me.Coorlist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Coorlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Coorlist.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Point, Me.X, Me.Y, Me.Z, Me.Code})
        Me.Coorlist.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte), True)
        Me.Coorlist.FullRowSelect = True
        Me.Coorlist.HideSelection = False
        Me.Coorlist.Location = New System.Drawing.Point(0, 66)
        Me.Coorlist.Margin = New System.Windows.Forms.Padding(4)
        Me.Coorlist.Name = "Coorlist"
        Me.Coorlist.Size = New System.Drawing.Size(877, 129)
        Me.Coorlist.TabIndex = 2
        Me.Coorlist.UseCompatibleStateImageBehavior = False
        Me.Coorlist.View = System.Windows.Forms.View.Details
        '
        'Point
        '
        Me.Point.Text = "Point Name"
        Me.Point.Width = 135
        '
        'X
        '
        Me.X.Text = "X"
        Me.X.Width = 135
        '
        'Y
        '
        Me.Y.Text = "Y"
        Me.Y.Width = 135
        '
        'Z
        '
        Me.Z.Text = "Z"
        Me.Z.Width = 135
        '
        'Code
        '
        Me.Code.Text = "Code"
        Me.Code.Width = 100
        '
        'Coordeal
        '
        Me.Coordeal.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Coordeal.Controls.Add(Me.CoordealAngle)
        Me.Coordeal.Controls.Add(Me.CoordealCode)
        Me.Coordeal.Controls.Add(Me.CoordealZ)
        Me.Coordeal.Controls.Add(Me.CoordealY)
        Me.Coordeal.Controls.Add(Me.CoordealX)
        Me.Coordeal.Controls.Add(Me.CoordealName)
        Me.Coordeal.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Coordeal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Coordeal.Location = New System.Drawing.Point(0, 37)
        Me.Coordeal.Margin = New System.Windows.Forms.Padding(4)
        Me.Coordeal.Name = "Coordeal"
        Me.Coordeal.Size = New System.Drawing.Size(877, 25)
        Me.Coordeal.TabIndex = 1
        '
        'CoordealAngle
        '
        Me.CoordealAngle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealAngle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealAngle.Location = New System.Drawing.Point(620, 1)
        Me.CoordealAngle.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealAngle.MaxLength = 12
        Me.CoordealAngle.Multiline = False
        Me.CoordealAngle.Name = "CoordealAngle"
        Me.CoordealAngle.Size = New System.Drawing.Size(80, 20)
        Me.CoordealAngle.TabIndex = 5
        Me.CoordealAngle.Text = ""
        '
        'CoordealCode
        '
        Me.CoordealCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealCode.Location = New System.Drawing.Point(540, 1)
        Me.CoordealCode.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealCode.MaxLength = 12
        Me.CoordealCode.Multiline = False
        Me.CoordealCode.Name = "CoordealCode"
        Me.CoordealCode.Size = New System.Drawing.Size(80, 20)
        Me.CoordealCode.TabIndex = 4
        Me.CoordealCode.Text = ""
        '
        'CoordealZ
        '
        Me.CoordealZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealZ.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealZ.Location = New System.Drawing.Point(407, 1)
        Me.CoordealZ.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealZ.MaxLength = 12
        Me.CoordealZ.Multiline = False
        Me.CoordealZ.Name = "CoordealZ"
        Me.CoordealZ.Size = New System.Drawing.Size(133, 20)
        Me.CoordealZ.TabIndex = 3
        Me.CoordealZ.Text = ""
        '
        'CoordealY
        '
        Me.CoordealY.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealY.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealY.Location = New System.Drawing.Point(273, 1)
        Me.CoordealY.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealY.MaxLength = 12
        Me.CoordealY.Multiline = False
        Me.CoordealY.Name = "CoordealY"
        Me.CoordealY.Size = New System.Drawing.Size(133, 20)
        Me.CoordealY.TabIndex = 2
        Me.CoordealY.Text = ""
        '
        'CoordealX
        '
        Me.CoordealX.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealX.Location = New System.Drawing.Point(140, 1)
        Me.CoordealX.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealX.MaxLength = 12
        Me.CoordealX.Multiline = False
        Me.CoordealX.Name = "CoordealX"
        Me.CoordealX.Size = New System.Drawing.Size(133, 20)
        Me.CoordealX.TabIndex = 1
        Me.CoordealX.Text = ""
        '
        'CoordealName
        '
        Me.CoordealName.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealName.Location = New System.Drawing.Point(5, 1)
        Me.CoordealName.Margin = New System.Windows.Forms.Padding(4)
        Me.CoordealName.MaxLength = 12
        Me.CoordealName.Multiline = False
        Me.CoordealName.Name = "CoordealName"
        Me.CoordealName.Size = New System.Drawing.Size(133, 20)
        Me.CoordealName.TabIndex = 0
        Me.CoordealName.Text = ""
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ToolbarDesign
        '
        Me.ToolbarDesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolbarDesign.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolbarDesign.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolbarDesign.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Loadfrom, Me.Saveas, Me.Insert, Me.Erasee, Me.Clearall, Me.Markall, Me.Copy, Me.Paste, Me.Status, Me.Print, Me.Freeze, Me.Locate, Me.Sort, Me.Find, Me.Autonumbers, Me.Plush, Me.Exchange, Me.dH, Me.Distomat, Me.Update, Me.Filtertext, Me.Undo})
        Me.ToolbarDesign.Location = New System.Drawing.Point(0, 0)
        Me.ToolbarDesign.Name = "ToolbarDesign"
        Me.ToolbarDesign.Padding = New System.Windows.Forms.Padding(0, 4, 1, 2)
        Me.ToolbarDesign.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolbarDesign.Size = New System.Drawing.Size(1205, 33)
        Me.ToolbarDesign.TabIndex = 0
        '
        'Loadfrom
        '
        Me.Loadfrom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Loadfrom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Loadfrom.Image = CType(resources.GetObject("Loadfrom.Image"), System.Drawing.Image)
        Me.Loadfrom.Name = "Loadfrom"
        Me.Loadfrom.Size = New System.Drawing.Size(29, 24)
        Me.Loadfrom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Loadfrom.ToolTipText = "Load from text file"
        '
        'Saveas
        '
        Me.Saveas.Image = CType(resources.GetObject("Saveas.Image"), System.Drawing.Image)
        Me.Saveas.Name = "Saveas"
        Me.Saveas.Size = New System.Drawing.Size(29, 24)
        Me.Saveas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveas.ToolTipText = "Save all data/current block"
        '
        'Insert
        '
        Me.Insert.Image = CType(resources.GetObject("Insert.Image"), System.Drawing.Image)
        Me.Insert.Name = "Insert"
        Me.Insert.Size = New System.Drawing.Size(29, 24)
        Me.Insert.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Insert.ToolTipText = "Insert an empty line"
        '
        'Erasee
        '
        Me.Erasee.Image = CType(resources.GetObject("Erasee.Image"), System.Drawing.Image)
        Me.Erasee.Name = "Erasee"
        Me.Erasee.Size = New System.Drawing.Size(29, 24)
        Me.Erasee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasee.ToolTipText = "Erase current line/block"
        '
        'Clearall
        '
        Me.Clearall.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Clearall.Image = CType(resources.GetObject("Clearall.Image"), System.Drawing.Image)
        Me.Clearall.Name = "Clearall"
        Me.Clearall.Size = New System.Drawing.Size(29, 24)
        Me.Clearall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Clearall.ToolTipText = "Clear all coordiantes"
        '
        'Markall
        '
        Me.Markall.Image = CType(resources.GetObject("Markall.Image"), System.Drawing.Image)
        Me.Markall.Name = "Markall"
        Me.Markall.Size = New System.Drawing.Size(29, 24)
        Me.Markall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Markall.ToolTipText = "Mark all"
        '
        'Copy
        '
        Me.Copy.Image = CType(resources.GetObject("Copy.Image"), System.Drawing.Image)
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(29, 24)
        Me.Copy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copy.ToolTipText = "Copy current line/block to clipboard"
        '
        'Paste
        '
        Me.Paste.Image = CType(resources.GetObject("Paste.Image"), System.Drawing.Image)
        Me.Paste.Name = "Paste"
        Me.Paste.Size = New System.Drawing.Size(29, 24)
        Me.Paste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste.ToolTipText = "Paste from clipboard"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(29, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'Print
        '
        Me.Print.Image = CType(resources.GetObject("Print.Image"), System.Drawing.Image)
        Me.Print.Name = "Print"
        Me.Print.Size = New System.Drawing.Size(29, 24)
        Me.Print.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Print.ToolTipText = "Print all data/current block"
        '
        'Freeze
        '
        Me.Freeze.Image = CType(resources.GetObject("Freeze.Image"), System.Drawing.Image)
        Me.Freeze.Name = "Freeze"
        Me.Freeze.Size = New System.Drawing.Size(29, 24)
        Me.Freeze.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Freeze.ToolTipText = "Freeze current line/block"
        '
        'Locate
        '
        Me.Locate.Image = CType(resources.GetObject("Locate.Image"), System.Drawing.Image)
        Me.Locate.Name = "Locate"
        Me.Locate.Size = New System.Drawing.Size(29, 24)
        Me.Locate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Locate.ToolTipText = "Zoom to point on drawing"
        '
        'Sort
        '
        Me.Sort.Image = CType(resources.GetObject("Sort.Image"), System.Drawing.Image)
        Me.Sort.Name = "Sort"
        Me.Sort.Size = New System.Drawing.Size(29, 24)
        Me.Sort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Sort.ToolTipText = "Sort"
        '
        'Find
        '
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(29, 24)
        Me.Find.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Find.ToolTipText = "Find"
        '
        'Autonumbers
        '
        Me.Autonumbers.Image = CType(resources.GetObject("Autonumbers.Image"), System.Drawing.Image)
        Me.Autonumbers.Name = "Autonumbers"
        Me.Autonumbers.Size = New System.Drawing.Size(29, 24)
        Me.Autonumbers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Autonumbers.ToolTipText = "Auto numbers"
        '
        'Plush
        '
        Me.Plush.Image = CType(resources.GetObject("Plush.Image"), System.Drawing.Image)
        Me.Plush.Name = "Plush"
        Me.Plush.Size = New System.Drawing.Size(29, 24)
        Me.Plush.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Plush.ToolTipText = "Compute height to current line/block"
        '
        'Exchange
        '
        Me.Exchange.Image = CType(resources.GetObject("Exchange.Image"), System.Drawing.Image)
        Me.Exchange.Name = "Exchange"
        Me.Exchange.Size = New System.Drawing.Size(29, 24)
        Me.Exchange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Exchange.ToolTipText = "Exchange X,Y"
        '
        'dH
        '
        Me.dH.Image = CType(resources.GetObject("dH.Image"), System.Drawing.Image)
        Me.dH.Name = "dH"
        Me.dH.Size = New System.Drawing.Size(29, 24)
        Me.dH.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dH.ToolTipText = "Add dH to all data/current block"
        '
        'Distomat
        '
        Me.Distomat.Image = CType(resources.GetObject("Distomat.Image"), System.Drawing.Image)
        Me.Distomat.Name = "Distomat"
        Me.Distomat.Size = New System.Drawing.Size(29, 24)
        Me.Distomat.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Distomat.ToolTipText = "Distomat"
        '
        'Update
        '
        Me.Update.Image = CType(resources.GetObject("Update.Image"), System.Drawing.Image)
        Me.Update.Name = "Update"
        Me.Update.Size = New System.Drawing.Size(29, 24)
        Me.Update.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Update.ToolTipText = "Update block's rotation"
        '
        'Filtertext
        '
        Me.Filtertext.Image = CType(resources.GetObject("Filtertext.Image"), System.Drawing.Image)
        Me.Filtertext.Name = "Filtertext"
        Me.Filtertext.Size = New System.Drawing.Size(29, 24)
        Me.Filtertext.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Filtertext.ToolTipText = "Save coordinates text according to definitions"
        '
        'Undo
        '
        Me.Undo.Image = CType(resources.GetObject("Undo.Image"), System.Drawing.Image)
        Me.Undo.Name = "Undo"
        Me.Undo.Size = New System.Drawing.Size(29, 24)
        Me.Undo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Undo.ToolTipText = "Undo"
        '
        'DcoorA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1205, 220)
        Me.Controls.Add(Me.Coordeal)
        Me.Controls.Add(Me.FrameBox)
        Me.Controls.Add(Me.Coorlist)
        Me.Controls.Add(Me.ToolbarDesign)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(64, 284)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DcoorA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Design Coordinates"
        Me.FrameBox.ResumeLayout(False)
        Me.Coordeal.ResumeLayout(False)
        Me.ToolbarDesign.ResumeLayout(False)
        Me.ToolbarDesign.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Point As System.Windows.Forms.ColumnHeader
    Friend WithEvents X As System.Windows.Forms.ColumnHeader
    Friend WithEvents Y As System.Windows.Forms.ColumnHeader
    Friend WithEvents Z As System.Windows.Forms.ColumnHeader
    Friend WithEvents Code As System.Windows.Forms.ColumnHeader
    Friend WithEvents Coordeal As System.Windows.Forms.Panel
    Friend WithEvents CoordealAngle As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealCode As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealZ As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealY As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealX As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealName As System.Windows.Forms.RichTextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
#End Region
End Class

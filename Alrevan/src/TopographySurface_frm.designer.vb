Partial Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TopographySurface_frm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Block_mode = New System.Windows.Forms.CheckBox()
        Me.FrameBox = New System.Windows.Forms.GroupBox()
        Me.ModeBox = New System.Windows.Forms.ListBox()
        Me.lblLinesItems = New System.Windows.Forms.Label()
        Me.CoorListTopo = New System.Windows.Forms.ListView()
        Me.Point = New System.Windows.Forms.ColumnHeader()
        Me.X = New System.Windows.Forms.ColumnHeader()
        Me.Y = New System.Windows.Forms.ColumnHeader()
        Me.Z = New System.Windows.Forms.ColumnHeader()
        Me.Code = New System.Windows.Forms.ColumnHeader()
        Me.Angle = New System.Windows.Forms.ColumnHeader()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Coordeal = New System.Windows.Forms.Panel()
        Me.CoordealAngle = New System.Windows.Forms.RichTextBox()
        Me.CoordealCode = New System.Windows.Forms.RichTextBox()
        Me.CoordealZ = New System.Windows.Forms.RichTextBox()
        Me.CoordealY = New System.Windows.Forms.RichTextBox()
        Me.CoordealX = New System.Windows.Forms.RichTextBox()
        Me.CoordealName = New System.Windows.Forms.RichTextBox()
        Me.ToolbarTopo = New ExtensionsUI.ToolStripEx()
        Me.LoadFrom = New System.Windows.Forms.ToolStripButton()
        Me.Reorder = New System.Windows.Forms.ToolStripButton()
        Me.Saveas = New System.Windows.Forms.ToolStripButton()
        Me.Insert = New System.Windows.Forms.ToolStripButton()
        Me.Erasee = New System.Windows.Forms.ToolStripButton()
        Me.Clearall = New System.Windows.Forms.ToolStripButton()
        Me.Markall = New System.Windows.Forms.ToolStripButton()
        Me.Copy = New System.Windows.Forms.ToolStripButton()
        Me.Paste = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.Freeze = New System.Windows.Forms.ToolStripButton()
        Me.Locate = New System.Windows.Forms.ToolStripButton()
        Me.Find = New System.Windows.Forms.ToolStripButton()
        Me.Autonumbers = New System.Windows.Forms.ToolStripButton()
        Me.Sort = New System.Windows.Forms.ToolStripButton()
        Me.Plush = New System.Windows.Forms.ToolStripButton()
        Me.Exchange = New System.Windows.Forms.ToolStripButton()
        Me.dH = New System.Windows.Forms.ToolStripButton()
        Me.FilterNames = New System.Windows.Forms.ToolStripButton()
        Me.Distomat = New System.Windows.Forms.ToolStripButton()
        Me.Update = New System.Windows.Forms.ToolStripButton()
        Me.Report = New System.Windows.Forms.ToolStripButton()
        Me.Locatetable = New System.Windows.Forms.ToolStripButton()
        Me.Undo = New System.Windows.Forms.ToolStripButton()
        Me.NewSystem = New System.Windows.Forms.ToolStripButton()
        Me.CoorListDesign = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.FrameBox.SuspendLayout()
        Me.Coordeal.SuspendLayout()
        Me.ToolbarTopo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Block_mode
        '
        Me.Block_mode.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Block_mode.Cursor = System.Windows.Forms.Cursors.Default
        Me.Block_mode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Block_mode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Block_mode.ForeColor = System.Drawing.Color.White
        Me.Block_mode.Location = New System.Drawing.Point(10, 74)
        Me.Block_mode.Margin = New System.Windows.Forms.Padding(6)
        Me.Block_mode.Name = "Block_mode"
        Me.Block_mode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Block_mode.Size = New System.Drawing.Size(116, 32)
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
        Me.FrameBox.Controls.Add(Me.lblLinesItems)
        Me.FrameBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FrameBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameBox.Location = New System.Drawing.Point(1340, 62)
        Me.FrameBox.Margin = New System.Windows.Forms.Padding(6)
        Me.FrameBox.Name = "FrameBox"
        Me.FrameBox.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameBox.Size = New System.Drawing.Size(285, 248)
        Me.FrameBox.TabIndex = 3
        Me.FrameBox.TabStop = False
        '
        'ModeBox
        '
        Me.ModeBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ModeBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ModeBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.142858!)
        Me.ModeBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeBox.ItemHeight = 24
        Me.ModeBox.Items.AddRange(New Object() {"Unused", "Pick", "Locate ", "Freeze", "Erase", "Move"})
        Me.ModeBox.Location = New System.Drawing.Point(190, 30)
        Me.ModeBox.Margin = New System.Windows.Forms.Padding(6)
        Me.ModeBox.Name = "ModeBox"
        Me.ModeBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeBox.Size = New System.Drawing.Size(84, 146)
        Me.ModeBox.TabIndex = 2
        Me.ModeBox.TabStop = False
        '
        'lblLinesItems
        '
        Me.lblLinesItems.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblLinesItems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLinesItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLinesItems.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblLinesItems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblLinesItems.Location = New System.Drawing.Point(10, 30)
        Me.lblLinesItems.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLinesItems.Name = "lblLinesItems"
        Me.lblLinesItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLinesItems.Size = New System.Drawing.Size(170, 28)
        Me.lblLinesItems.TabIndex = 0
        Me.lblLinesItems.Text = "1:1"
        '
        'CoorListTopo
        '
        Me.CoorListTopo.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoorListTopo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CoorListTopo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Point, Me.X, Me.Y, Me.Z, Me.Code, Me.Angle})
        Me.CoorListTopo.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte), True)
        Me.CoorListTopo.FullRowSelect = True
        Me.CoorListTopo.HideSelection = False
        Me.CoorListTopo.Location = New System.Drawing.Point(0, 99)
        Me.CoorListTopo.Margin = New System.Windows.Forms.Padding(6)
        Me.CoorListTopo.Name = "CoorListTopo"
        Me.CoorListTopo.Size = New System.Drawing.Size(1205, 192)
        Me.CoorListTopo.TabIndex = 2
        Me.CoorListTopo.UseCompatibleStateImageBehavior = False
        Me.CoorListTopo.View = System.Windows.Forms.View.Details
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
        'Angle
        '
        Me.Angle.Text = ""
        Me.Angle.Width = 100
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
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
        Me.Coordeal.Location = New System.Drawing.Point(0, 56)
        Me.Coordeal.Margin = New System.Windows.Forms.Padding(6)
        Me.Coordeal.Name = "Coordeal"
        Me.Coordeal.Size = New System.Drawing.Size(1206, 38)
        Me.Coordeal.TabIndex = 1
        '
        'CoordealAngle
        '
        Me.CoordealAngle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealAngle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealAngle.Location = New System.Drawing.Point(852, 2)
        Me.CoordealAngle.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealAngle.MaxLength = 12
        Me.CoordealAngle.Multiline = False
        Me.CoordealAngle.Name = "CoordealAngle"
        Me.CoordealAngle.Size = New System.Drawing.Size(110, 30)
        Me.CoordealAngle.TabIndex = 5
        Me.CoordealAngle.Text = ""
        '
        'CoordealCode
        '
        Me.CoordealCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealCode.Location = New System.Drawing.Point(742, 2)
        Me.CoordealCode.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealCode.MaxLength = 12
        Me.CoordealCode.Multiline = False
        Me.CoordealCode.Name = "CoordealCode"
        Me.CoordealCode.Size = New System.Drawing.Size(110, 30)
        Me.CoordealCode.TabIndex = 4
        Me.CoordealCode.Text = ""
        '
        'CoordealZ
        '
        Me.CoordealZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealZ.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealZ.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CoordealZ.Location = New System.Drawing.Point(560, 2)
        Me.CoordealZ.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealZ.MaxLength = 12
        Me.CoordealZ.Multiline = False
        Me.CoordealZ.Name = "CoordealZ"
        Me.CoordealZ.Size = New System.Drawing.Size(183, 30)
        Me.CoordealZ.TabIndex = 3
        Me.CoordealZ.Text = ""
        '
        'CoordealY
        '
        Me.CoordealY.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealY.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealY.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.CoordealY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CoordealY.Location = New System.Drawing.Point(375, 2)
        Me.CoordealY.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealY.MaxLength = 12
        Me.CoordealY.Multiline = False
        Me.CoordealY.Name = "CoordealY"
        Me.CoordealY.Size = New System.Drawing.Size(183, 30)
        Me.CoordealY.TabIndex = 2
        Me.CoordealY.Text = ""
        '
        'CoordealX
        '
        Me.CoordealX.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealX.Location = New System.Drawing.Point(192, 2)
        Me.CoordealX.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealX.MaxLength = 12
        Me.CoordealX.Multiline = False
        Me.CoordealX.Name = "CoordealX"
        Me.CoordealX.Size = New System.Drawing.Size(183, 30)
        Me.CoordealX.TabIndex = 1
        Me.CoordealX.Text = ""
        '
        'CoordealName
        '
        Me.CoordealName.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoordealName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CoordealName.Location = New System.Drawing.Point(7, 2)
        Me.CoordealName.Margin = New System.Windows.Forms.Padding(6)
        Me.CoordealName.MaxLength = 12
        Me.CoordealName.Multiline = False
        Me.CoordealName.Name = "CoordealName"
        Me.CoordealName.Size = New System.Drawing.Size(183, 30)
        Me.CoordealName.TabIndex = 0
        Me.CoordealName.Text = ""
        '
        'ToolbarTopo
        '
        Me.ToolbarTopo.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolbarTopo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolbarTopo.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolbarTopo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadFrom, Me.Reorder, Me.Saveas, Me.Insert, Me.Erasee, Me.Clearall, Me.Markall, Me.Copy, Me.Paste, Me.Status, Me.Freeze, Me.Locate, Me.Find, Me.Autonumbers, Me.Sort, Me.Plush, Me.Exchange, Me.dH, Me.FilterNames, Me.Distomat, Me.Update, Me.Report, Me.Locatetable, Me.Undo, Me.NewSystem})
        Me.ToolbarTopo.Location = New System.Drawing.Point(0, 0)
        Me.ToolbarTopo.Name = "ToolbarTopo"
        Me.ToolbarTopo.Padding = New System.Windows.Forms.Padding(0, 6, 1, 3)
        Me.ToolbarTopo.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolbarTopo.Size = New System.Drawing.Size(1657, 39)
        Me.ToolbarTopo.TabIndex = 0
        '
        'LoadFrom
        '
        Me.LoadFrom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LoadFrom.Image = CType(resources.GetObject("LoadFrom.Image"), System.Drawing.Image)
        Me.LoadFrom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.LoadFrom.Name = "LoadFrom"
        Me.LoadFrom.Size = New System.Drawing.Size(40, 24)
        Me.LoadFrom.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.LoadFrom.ToolTipText = "Load from file"
        '
        'Reorder
        '
        Me.Reorder.Image = CType(resources.GetObject("Reorder.Image"), System.Drawing.Image)
        Me.Reorder.Name = "Reorder"
        Me.Reorder.Size = New System.Drawing.Size(40, 24)
        Me.Reorder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Reorder.ToolTipText = "Reorder in columns"
        Me.Reorder.Visible = False
        '
        'Saveas
        '
        Me.Saveas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Saveas.Image = CType(resources.GetObject("Saveas.Image"), System.Drawing.Image)
        Me.Saveas.Name = "Saveas"
        Me.Saveas.Size = New System.Drawing.Size(40, 24)
        Me.Saveas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveas.ToolTipText = "Save all data/current block"
        '
        'Insert
        '
        Me.Insert.Image = CType(resources.GetObject("Insert.Image"), System.Drawing.Image)
        Me.Insert.Name = "Insert"
        Me.Insert.Size = New System.Drawing.Size(40, 24)
        Me.Insert.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Insert.ToolTipText = "Insert an empty line"
        '
        'Erasee
        '
        Me.Erasee.Image = CType(resources.GetObject("Erasee.Image"), System.Drawing.Image)
        Me.Erasee.Name = "Erasee"
        Me.Erasee.Size = New System.Drawing.Size(40, 24)
        Me.Erasee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasee.ToolTipText = "Erase current line/block"
        '
        'Clearall
        '
        Me.Clearall.Image = CType(resources.GetObject("Clearall.Image"), System.Drawing.Image)
        Me.Clearall.Name = "Clearall"
        Me.Clearall.Size = New System.Drawing.Size(40, 24)
        Me.Clearall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Clearall.ToolTipText = "Clear all coordinates"
        '
        'Markall
        '
        Me.Markall.Image = CType(resources.GetObject("Markall.Image"), System.Drawing.Image)
        Me.Markall.Name = "Markall"
        Me.Markall.Size = New System.Drawing.Size(40, 24)
        Me.Markall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Markall.ToolTipText = "Mark all"
        '
        'Copy
        '
        Me.Copy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Copy.Image = CType(resources.GetObject("Copy.Image"), System.Drawing.Image)
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(40, 24)
        Me.Copy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copy.ToolTipText = "Copy current line/block to clipboard"
        '
        'Paste
        '
        Me.Paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Paste.Image = CType(resources.GetObject("Paste.Image"), System.Drawing.Image)
        Me.Paste.Name = "Paste"
        Me.Paste.Size = New System.Drawing.Size(40, 24)
        Me.Paste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste.ToolTipText = "Paste from clipboard"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(40, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'Freeze
        '
        Me.Freeze.Image = CType(resources.GetObject("Freeze.Image"), System.Drawing.Image)
        Me.Freeze.Name = "Freeze"
        Me.Freeze.Size = New System.Drawing.Size(40, 24)
        Me.Freeze.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Freeze.ToolTipText = "Freeze current line/block"
        '
        'Locate
        '
        Me.Locate.Image = CType(resources.GetObject("Locate.Image"), System.Drawing.Image)
        Me.Locate.Name = "Locate"
        Me.Locate.Size = New System.Drawing.Size(40, 24)
        Me.Locate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Locate.ToolTipText = "Zoom to point on drawing"
        '
        'Find
        '
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(40, 24)
        Me.Find.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Find.ToolTipText = "Find"
        '
        'Autonumbers
        '
        Me.Autonumbers.Image = CType(resources.GetObject("Autonumbers.Image"), System.Drawing.Image)
        Me.Autonumbers.Name = "Autonumbers"
        Me.Autonumbers.Size = New System.Drawing.Size(40, 24)
        Me.Autonumbers.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Autonumbers.ToolTipText = "Auto numbers"
        '
        'Sort
        '
        Me.Sort.Image = CType(resources.GetObject("Sort.Image"), System.Drawing.Image)
        Me.Sort.Name = "Sort"
        Me.Sort.Size = New System.Drawing.Size(40, 24)
        Me.Sort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Sort.ToolTipText = "Sort"
        '
        'Plush
        '
        Me.Plush.Image = CType(resources.GetObject("Plush.Image"), System.Drawing.Image)
        Me.Plush.Name = "Plush"
        Me.Plush.Size = New System.Drawing.Size(40, 24)
        Me.Plush.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Plush.ToolTipText = "Compute height to current line/block"
        '
        'Exchange
        '
        Me.Exchange.Image = CType(resources.GetObject("Exchange.Image"), System.Drawing.Image)
        Me.Exchange.Name = "Exchange"
        Me.Exchange.Size = New System.Drawing.Size(40, 24)
        Me.Exchange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Exchange.ToolTipText = "Exchange X,Y"
        '
        'dH
        '
        Me.dH.Image = CType(resources.GetObject("dH.Image"), System.Drawing.Image)
        Me.dH.Name = "dH"
        Me.dH.Size = New System.Drawing.Size(40, 24)
        Me.dH.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dH.ToolTipText = "Add dH to all data/current block"
        '
        'FilterNames
        '
        Me.FilterNames.Enabled = False
        Me.FilterNames.Image = CType(resources.GetObject("FilterNames.Image"), System.Drawing.Image)
        Me.FilterNames.Name = "FilterNames"
        Me.FilterNames.Size = New System.Drawing.Size(40, 24)
        Me.FilterNames.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.FilterNames.ToolTipText = "Scan coordinates text according to definitions"
        '
        'Distomat
        '
        Me.Distomat.Image = CType(resources.GetObject("Distomat.Image"), System.Drawing.Image)
        Me.Distomat.Name = "Distomat"
        Me.Distomat.Size = New System.Drawing.Size(40, 24)
        Me.Distomat.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Distomat.ToolTipText = "Distomat"
        Me.Distomat.Visible = False
        '
        'Update
        '
        Me.Update.Image = CType(resources.GetObject("Update.Image"), System.Drawing.Image)
        Me.Update.Name = "Update"
        Me.Update.Size = New System.Drawing.Size(40, 24)
        Me.Update.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Update.ToolTipText = "Update block's rotation"
        '
        'Report
        '
        Me.Report.Image = CType(resources.GetObject("Report.Image"), System.Drawing.Image)
        Me.Report.Name = "Report"
        Me.Report.Size = New System.Drawing.Size(40, 24)
        Me.Report.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Report.ToolTipText = "Coordinates report"
        '
        'Locatetable
        '
        Me.Locatetable.Image = CType(resources.GetObject("Locatetable.Image"), System.Drawing.Image)
        Me.Locatetable.Name = "Locatetable"
        Me.Locatetable.Size = New System.Drawing.Size(40, 24)
        Me.Locatetable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Locatetable.ToolTipText = "Locate table on drawing"
        '
        'Undo
        '
        Me.Undo.Image = CType(resources.GetObject("Undo.Image"), System.Drawing.Image)
        Me.Undo.Name = "Undo"
        Me.Undo.Size = New System.Drawing.Size(40, 24)
        Me.Undo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Undo.ToolTipText = "Undo"
        '
        'NewSystem
        '
        Me.NewSystem.Image = CType(resources.GetObject("NewSystem.Image"), System.Drawing.Image)
        Me.NewSystem.Name = "NewSystem"
        Me.NewSystem.Size = New System.Drawing.Size(40, 24)
        Me.NewSystem.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NewSystem.ToolTipText = "New coordinates system"
        '
        'CoorListDesign
        '
        Me.CoorListDesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoorListDesign.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CoorListDesign.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.CoorListDesign.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte), True)
        Me.CoorListDesign.FullRowSelect = True
        Me.CoorListDesign.HideSelection = False
        Me.CoorListDesign.Location = New System.Drawing.Point(0, 160)
        Me.CoorListDesign.Margin = New System.Windows.Forms.Padding(6)
        Me.CoorListDesign.Name = "CoorListDesign"
        Me.CoorListDesign.Size = New System.Drawing.Size(1205, 192)
        Me.CoorListDesign.TabIndex = 2
        Me.CoorListDesign.UseCompatibleStateImageBehavior = False
        Me.CoorListDesign.View = System.Windows.Forms.View.Details
        Me.CoorListDesign.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Point Name"
        Me.ColumnHeader1.Width = 135
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "X"
        Me.ColumnHeader2.Width = 135
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Y"
        Me.ColumnHeader3.Width = 135
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Z"
        Me.ColumnHeader4.Width = 135
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Code"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = ""
        Me.ColumnHeader6.Width = 100
        '
        'TopographySurface_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1657, 330)
        Me.Controls.Add(Me.Coordeal)
        Me.Controls.Add(Me.FrameBox)
        Me.Controls.Add(Me.CoorListDesign)
        Me.Controls.Add(Me.CoorListTopo)
        Me.Controls.Add(Me.ToolbarTopo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(64, 284)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TopographySurface_frm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Topography Coordinates"
        Me.FrameBox.ResumeLayout(False)
        Me.Coordeal.ResumeLayout(False)
        Me.ToolbarTopo.ResumeLayout(False)
        Me.ToolbarTopo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Point As ColumnHeader
    Friend WithEvents X As ColumnHeader
    Friend WithEvents Y As ColumnHeader
    Friend WithEvents Z As ColumnHeader
    Friend WithEvents Code As ColumnHeader
    Friend WithEvents Angle As ColumnHeader
    Public WithEvents Distomat As ToolStripButton
    Friend WithEvents Coordeal As Panel
End Class

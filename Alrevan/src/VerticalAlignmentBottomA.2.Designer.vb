Partial Class VerticalAlignmentBottomA
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VerticalAlignmentBottomA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ArcFrame = New System.Windows.Forms.Panel()
		Me.ArcMode = New System.Windows.Forms.CheckBox()
		Me.frWallsVert = New System.Windows.Forms.Panel()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.toolbarWallData = New ExtensionsUI.ToolStripEx()
		Me.EraseWallDataRow = New System.Windows.Forms.ToolStripButton()
		Me.EraseWallData = New System.Windows.Forms.ToolStripButton()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.toolbarTopo = New ExtensionsUI.ToolStripEx()
		Me.TopoClear1 = New System.Windows.Forms.ToolStripButton()
		Me.Get21 = New System.Windows.Forms.ToolStripButton()
		Me.cmbTopo = New System.Windows.Forms.ComboBox()
		Me.txtWallData = New ExtensionsUI.TextBoxEx()
		Me.sdflexWallData = New SDFGrid.SDFlexGrid()
		Me.sdflexExist = New SDFGrid.SDFlexGrid()
		Me.sdflexBasin = New SDFGrid.SDFlexGrid()
		Me.sdflexElevations = New SDFGrid.SDFlexGrid()
		Me.Buttons2 = New System.Windows.Forms.Panel()
		Me.ToolbarDES = New ExtensionsUI.ToolStripEx()
		Me.Pick = New System.Windows.Forms.ToolStripButton()
		Me.Ucs = New System.Windows.Forms.ToolStripButton()
		Me.DesClear = New System.Windows.Forms.ToolStripButton()
		Me.DhCMD = New System.Windows.Forms.ToolStripButton()
		Me.ArcThru = New System.Windows.Forms.ToolStripButton()
		Me.Ucs51 = New System.Windows.Forms.ToolStripButton()
		Me.Buttons1 = New System.Windows.Forms.Panel()
		Me.Toolbar1 = New ExtensionsUI.ToolStripEx()
		Me.copy_st = New System.Windows.Forms.ToolStripButton()
		Me.Get1 = New System.Windows.Forms.ToolStripButton()
		Me.Get2 = New System.Windows.Forms.ToolStripButton()
		Me.TopoClear = New System.Windows.Forms.ToolStripButton()
		Me.Choose_Renamed = New System.Windows.Forms.ComboBox()
		Me.Bframe = New System.Windows.Forms.Panel()
		Me.Stopo = New System.Windows.Forms.Label()
		Me.Sdesign = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.StBox = New System.Windows.Forms.Label()
		Me.EleBox = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Modebox = New System.Windows.Forms.ListBox()
		Me.destype = New System.Windows.Forms.Label()
		Me.Slp = New System.Windows.Forms.Label()
		Me.XV3 = New System.Windows.Forms.Label()
		Me.YV3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Utilities = New SDFGrid.SDFlexGrid()
		Me.Design = New SDFGrid.SDFlexGrid()
		Me.Topo1 = New SDFGrid.SDFlexGrid()
		Me.Topo = New SDFGrid.SDFlexGrid()
		Me.Design1 = New SDFGrid.SDFlexGrid()
		Me.AlternativeDes = New SDFGrid.SDFlexGrid()
		Me.ArcFrame.SuspendLayout()
		Me.frWallsVert.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.toolbarWallData.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.toolbarTopo.SuspendLayout()
		Me.Buttons2.SuspendLayout()
		Me.ToolbarDES.SuspendLayout()
		Me.Buttons1.SuspendLayout()
		Me.Toolbar1.SuspendLayout()
		Me.Bframe.SuspendLayout()
		Me.SuspendLayout()
		'
		'ArcFrame
		'
		Me.ArcFrame.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ArcFrame.Controls.Add(Me.ArcMode)
		Me.ArcFrame.Cursor = System.Windows.Forms.Cursors.Default
		Me.ArcFrame.ForeColor = System.Drawing.Color.White
		Me.ArcFrame.Location = New System.Drawing.Point(235, 567)
		Me.ArcFrame.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.ArcFrame.Name = "ArcFrame"
		Me.ArcFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ArcFrame.Size = New System.Drawing.Size(426, 27)
		Me.ArcFrame.TabIndex = 8
		Me.ArcFrame.Text = "Frame1"
		Me.ToolTip1.SetToolTip(Me.ArcFrame, "Select Arc thru Point")
		Me.ArcFrame.Visible = False
		'
		'ArcMode
		'
		Me.ArcMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ArcMode.Cursor = System.Windows.Forms.Cursors.Default
		Me.ArcMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.ArcMode.ForeColor = System.Drawing.Color.White
		Me.ArcMode.Location = New System.Drawing.Point(217, 2)
		Me.ArcMode.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.ArcMode.Name = "ArcMode"
		Me.ArcMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ArcMode.Size = New System.Drawing.Size(211, 27)
		Me.ArcMode.TabIndex = 14
		Me.ArcMode.TabStop = False
		Me.ArcMode.Text = "Pick Point Arc goes thru"
		Me.ArcMode.UseVisualStyleBackColor = False
		Me.ArcMode.Visible = False
		'
		'frWallsVert
		'
		Me.frWallsVert.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.frWallsVert.Controls.Add(Me.Panel2)
		Me.frWallsVert.Controls.Add(Me.Panel1)
		Me.frWallsVert.Controls.Add(Me.cmbTopo)
		Me.frWallsVert.Controls.Add(Me.txtWallData)
		Me.frWallsVert.Controls.Add(Me.sdflexWallData)
		Me.frWallsVert.Controls.Add(Me.sdflexExist)
		Me.frWallsVert.Controls.Add(Me.sdflexBasin)
		Me.frWallsVert.Controls.Add(Me.sdflexElevations)
		Me.frWallsVert.Cursor = System.Windows.Forms.Cursors.Default
		Me.frWallsVert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.frWallsVert.Location = New System.Drawing.Point(9, 2)
		Me.frWallsVert.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.frWallsVert.Name = "frWallsVert"
		Me.frWallsVert.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frWallsVert.Size = New System.Drawing.Size(1369, 267)
		Me.frWallsVert.TabIndex = 0
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Panel2.Controls.Add(Me.toolbarWallData)
		Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Panel2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Panel2.Location = New System.Drawing.Point(368, 48)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Panel2.Size = New System.Drawing.Size(37, 173)
		Me.Panel2.TabIndex = 39
		'
		'toolbarWallData
		'
		Me.toolbarWallData.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.toolbarWallData.Dock = System.Windows.Forms.DockStyle.Left
		Me.toolbarWallData.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.toolbarWallData.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.toolbarWallData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EraseWallDataRow, Me.EraseWallData})
		Me.toolbarWallData.Location = New System.Drawing.Point(0, 0)
		Me.toolbarWallData.Name = "toolbarWallData"
		Me.toolbarWallData.Size = New System.Drawing.Size(36, 173)
		Me.toolbarWallData.TabIndex = 35
		'
		'EraseWallDataRow
		'
		Me.EraseWallDataRow.Image = CType(resources.GetObject("EraseWallDataRow.Image"), System.Drawing.Image)
		Me.EraseWallDataRow.Name = "EraseWallDataRow"
		Me.EraseWallDataRow.Size = New System.Drawing.Size(31, 24)
		Me.EraseWallDataRow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.EraseWallDataRow.ToolTipText = "Delete current row from Wall Data table"
		'
		'EraseWallData
		'
		Me.EraseWallData.Image = CType(resources.GetObject("EraseWallData.Image"), System.Drawing.Image)
		Me.EraseWallData.Name = "EraseWallData"
		Me.EraseWallData.Size = New System.Drawing.Size(31, 24)
		Me.EraseWallData.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.EraseWallData.ToolTipText = "Delete All from Wall Data table"
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Panel1.Controls.Add(Me.toolbarTopo)
		Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Panel1.Location = New System.Drawing.Point(15, 48)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Panel1.Size = New System.Drawing.Size(37, 173)
		Me.Panel1.TabIndex = 38
		'
		'toolbarTopo
		'
		Me.toolbarTopo.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.toolbarTopo.Dock = System.Windows.Forms.DockStyle.Left
		Me.toolbarTopo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.toolbarTopo.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.toolbarTopo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopoClear1, Me.Get21})
		Me.toolbarTopo.Location = New System.Drawing.Point(0, 0)
		Me.toolbarTopo.Name = "toolbarTopo"
		Me.toolbarTopo.Size = New System.Drawing.Size(36, 173)
		Me.toolbarTopo.TabIndex = 34
		'
		'TopoClear1
		'
		Me.TopoClear1.Image = CType(resources.GetObject("TopoClear1.Image"), System.Drawing.Image)
		Me.TopoClear1.Name = "TopoClear1"
		Me.TopoClear1.Size = New System.Drawing.Size(31, 24)
		Me.TopoClear1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.TopoClear1.ToolTipText = "Erase current section"
		'
		'Get21
		'
		Me.Get21.Image = CType(resources.GetObject("Get21.Image"), System.Drawing.Image)
		Me.Get21.Name = "Get21"
		Me.Get21.Size = New System.Drawing.Size(31, 24)
		Me.Get21.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Get21.ToolTipText = "Get data from general project"
		'
		'cmbTopo
		'
		Me.cmbTopo.BackColor = System.Drawing.SystemColors.Window
		Me.cmbTopo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbTopo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTopo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbTopo.Items.AddRange(New Object() {"Existing (Front) G.L.", "Designed (Back) G.L", "Road level"})
		Me.cmbTopo.Location = New System.Drawing.Point(69, 2)
		Me.cmbTopo.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.cmbTopo.Name = "cmbTopo"
		Me.cmbTopo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbTopo.Size = New System.Drawing.Size(281, 28)
		Me.cmbTopo.TabIndex = 28
		'
		'txtWallData
		'
		Me.txtWallData.AcceptsReturn = True
		Me.txtWallData.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.txtWallData.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtWallData.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWallData.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.txtWallData.ForeColor = System.Drawing.Color.White
		Me.txtWallData.Location = New System.Drawing.Point(368, 7)
		Me.txtWallData.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.txtWallData.MaxLength = 0
		Me.txtWallData.Name = "txtWallData"
		Me.txtWallData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWallData.Size = New System.Drawing.Size(253, 18)
		Me.txtWallData.TabIndex = 27
		Me.txtWallData.Text = "Wall Data"
		'
		'sdflexWallData
		'
		Me.sdflexWallData.AddRow = True
		Me.sdflexWallData.AllowUserResizing = CType(3, Short)
		Me.sdflexWallData.Appearance = CType(1, Short)
		Me.sdflexWallData.BorderStyle = CType(0, Short)
		Me.sdflexWallData.CellBackColor = System.Drawing.Color.Black
		Me.sdflexWallData.CellForeColor = System.Drawing.Color.Black
		Me.sdflexWallData.CellFormatCols = ""
		Me.sdflexWallData.CellFormatMask = ""
		Me.sdflexWallData.Change = False
		Me.sdflexWallData.col = CType(0, Short)
		Me.sdflexWallData.Cols = 5
		Me.sdflexWallData.ColSel = CType(0, Short)
		Me.sdflexWallData.DeleteFormat = ""
		Me.sdflexWallData.FillStyle = CType(0, Short)
		Me.sdflexWallData.FixedCols = 0
		Me.sdflexWallData.FixedRows = 1
		Me.sdflexWallData.FocusRect = CType(1, Short)
		Me.sdflexWallData.FontWidth = 0!
		Me.sdflexWallData.FormatString = "<       |<Station     |< Top Elev|<Base Elev|<Drop in base    "
		Me.sdflexWallData.GridLines = CType(1, Short)
		Me.sdflexWallData.GridLinesFixed = CType(2, Short)
		Me.sdflexWallData.GridLineWidth = CType(1, Short)
		Me.sdflexWallData.HighLight = CType(1, Short)
		Me.sdflexWallData.isDelete = False
		Me.sdflexWallData.isDeleteRowRaiseEvent = True
		Me.sdflexWallData.isInsertRowRaiseEvent = True
		Me.sdflexWallData.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.sdflexWallData.Location = New System.Drawing.Point(444, 35)
		Me.sdflexWallData.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.sdflexWallData.MergeCells = CType(0, Short)
		Me.sdflexWallData.MousePointer = CType(0, Short)
		Me.sdflexWallData.Name = "sdflexWallData"
		Me.sdflexWallData.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.sdflexWallData.PictureType = CType(0, Short)
		Me.sdflexWallData.PopupMenuNew = False
		Me.sdflexWallData.Redraw = True
		Me.sdflexWallData.row = CType(1, Short)
		Me.sdflexWallData.RowHeightMin = 0
		Me.sdflexWallData.Rows = 2
		Me.sdflexWallData.RowSel = CType(1, Short)
		Me.sdflexWallData.ScrollBars = CType(2, Short)
		Me.sdflexWallData.ScrollTrack = False
		Me.sdflexWallData.SelectionMode = CType(0, Short)
		Me.sdflexWallData.SendTo = True
		Me.sdflexWallData.Size = New System.Drawing.Size(395, 202)
		Me.sdflexWallData.TabIndex = 29
		Me.sdflexWallData.TextStyle = CType(0, Short)
		Me.sdflexWallData.TextStyleFixed = CType(0, Short)
		Me.sdflexWallData.ToolTipText = ""
		Me.sdflexWallData.TopRow = CType(1, Short)
		Me.sdflexWallData.UserCellFormat = False
		'
		'sdflexExist
		'
		Me.sdflexExist.AddRow = True
		Me.sdflexExist.AllowUserResizing = CType(3, Short)
		Me.sdflexExist.Appearance = CType(1, Short)
		Me.sdflexExist.BorderStyle = CType(0, Short)
		Me.sdflexExist.CellBackColor = System.Drawing.Color.Black
		Me.sdflexExist.CellForeColor = System.Drawing.Color.Black
		Me.sdflexExist.CellFormatCols = ""
		Me.sdflexExist.CellFormatMask = ""
		Me.sdflexExist.Change = False
		Me.sdflexExist.col = CType(0, Short)
		Me.sdflexExist.Cols = 4
		Me.sdflexExist.ColSel = CType(0, Short)
		Me.sdflexExist.DeleteFormat = ""
		Me.sdflexExist.FillStyle = CType(0, Short)
		Me.sdflexExist.FixedCols = 0
		Me.sdflexExist.FixedRows = 1
		Me.sdflexExist.FocusRect = CType(1, Short)
		Me.sdflexExist.FontWidth = 0!
		Me.sdflexExist.FormatString = "<        |< ST                       |< Elev                           |"
		Me.sdflexExist.GridLines = CType(1, Short)
		Me.sdflexExist.GridLinesFixed = CType(2, Short)
		Me.sdflexExist.GridLineWidth = CType(1, Short)
		Me.sdflexExist.HighLight = CType(1, Short)
		Me.sdflexExist.isDelete = False
		Me.sdflexExist.isDeleteRowRaiseEvent = True
		Me.sdflexExist.isInsertRowRaiseEvent = True
		Me.sdflexExist.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.sdflexExist.Location = New System.Drawing.Point(69, 47)
		Me.sdflexExist.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.sdflexExist.MergeCells = CType(0, Short)
		Me.sdflexExist.MousePointer = CType(0, Short)
		Me.sdflexExist.Name = "sdflexExist"
		Me.sdflexExist.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.sdflexExist.PictureType = CType(0, Short)
		Me.sdflexExist.PopupMenuNew = False
		Me.sdflexExist.Redraw = True
		Me.sdflexExist.row = CType(1, Short)
		Me.sdflexExist.RowHeightMin = 0
		Me.sdflexExist.Rows = 2
		Me.sdflexExist.RowSel = CType(1, Short)
		Me.sdflexExist.ScrollBars = CType(2, Short)
		Me.sdflexExist.ScrollTrack = False
		Me.sdflexExist.SelectionMode = CType(0, Short)
		Me.sdflexExist.SendTo = True
		Me.sdflexExist.Size = New System.Drawing.Size(281, 202)
		Me.sdflexExist.TabIndex = 30
		Me.sdflexExist.TextStyle = CType(0, Short)
		Me.sdflexExist.TextStyleFixed = CType(0, Short)
		Me.sdflexExist.ToolTipText = ""
		Me.sdflexExist.TopRow = CType(1, Short)
		Me.sdflexExist.UserCellFormat = False
		'
		'sdflexBasin
		'
		Me.sdflexBasin.AddRow = True
		Me.sdflexBasin.AllowUserResizing = CType(3, Short)
		Me.sdflexBasin.Appearance = CType(1, Short)
		Me.sdflexBasin.BorderStyle = CType(0, Short)
		Me.sdflexBasin.CellBackColor = System.Drawing.Color.Black
		Me.sdflexBasin.CellForeColor = System.Drawing.Color.Black
		Me.sdflexBasin.CellFormatCols = ""
		Me.sdflexBasin.CellFormatMask = ""
		Me.sdflexBasin.Change = False
		Me.sdflexBasin.col = CType(0, Short)
		Me.sdflexBasin.Cols = 4
		Me.sdflexBasin.ColSel = CType(0, Short)
		Me.sdflexBasin.DeleteFormat = ""
		Me.sdflexBasin.FillStyle = CType(0, Short)
		Me.sdflexBasin.FixedCols = 0
		Me.sdflexBasin.FixedRows = 1
		Me.sdflexBasin.FocusRect = CType(1, Short)
		Me.sdflexBasin.FontWidth = 0!
		Me.sdflexBasin.FormatString = "<        |< ST                       |< Elev                           |"
		Me.sdflexBasin.GridLines = CType(1, Short)
		Me.sdflexBasin.GridLinesFixed = CType(2, Short)
		Me.sdflexBasin.GridLineWidth = CType(1, Short)
		Me.sdflexBasin.HighLight = CType(1, Short)
		Me.sdflexBasin.isDelete = False
		Me.sdflexBasin.isDeleteRowRaiseEvent = False
		Me.sdflexBasin.isInsertRowRaiseEvent = False
		Me.sdflexBasin.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.sdflexBasin.Location = New System.Drawing.Point(69, 47)
		Me.sdflexBasin.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.sdflexBasin.MergeCells = CType(0, Short)
		Me.sdflexBasin.MousePointer = CType(0, Short)
		Me.sdflexBasin.Name = "sdflexBasin"
		Me.sdflexBasin.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.sdflexBasin.PictureType = CType(0, Short)
		Me.sdflexBasin.PopupMenuNew = False
		Me.sdflexBasin.Redraw = True
		Me.sdflexBasin.row = CType(1, Short)
		Me.sdflexBasin.RowHeightMin = 0
		Me.sdflexBasin.Rows = 2
		Me.sdflexBasin.RowSel = CType(1, Short)
		Me.sdflexBasin.ScrollBars = CType(2, Short)
		Me.sdflexBasin.ScrollTrack = False
		Me.sdflexBasin.SelectionMode = CType(0, Short)
		Me.sdflexBasin.SendTo = False
		Me.sdflexBasin.Size = New System.Drawing.Size(281, 200)
		Me.sdflexBasin.TabIndex = 31
		Me.sdflexBasin.TextStyle = CType(0, Short)
		Me.sdflexBasin.TextStyleFixed = CType(0, Short)
		Me.sdflexBasin.ToolTipText = ""
		Me.sdflexBasin.TopRow = CType(1, Short)
		Me.sdflexBasin.UserCellFormat = False
		'
		'sdflexElevations
		'
		Me.sdflexElevations.AddRow = True
		Me.sdflexElevations.AllowUserResizing = CType(3, Short)
		Me.sdflexElevations.Appearance = CType(1, Short)
		Me.sdflexElevations.BorderStyle = CType(0, Short)
		Me.sdflexElevations.CellBackColor = System.Drawing.Color.Black
		Me.sdflexElevations.CellForeColor = System.Drawing.Color.Black
		Me.sdflexElevations.CellFormatCols = ""
		Me.sdflexElevations.CellFormatMask = ""
		Me.sdflexElevations.Change = False
		Me.sdflexElevations.col = CType(0, Short)
		Me.sdflexElevations.Cols = 4
		Me.sdflexElevations.ColSel = CType(0, Short)
		Me.sdflexElevations.DeleteFormat = ""
		Me.sdflexElevations.FillStyle = CType(0, Short)
		Me.sdflexElevations.FixedCols = 0
		Me.sdflexElevations.FixedRows = 1
		Me.sdflexElevations.FocusRect = CType(1, Short)
		Me.sdflexElevations.FontWidth = 0!
		Me.sdflexElevations.FormatString = "<        |< ST                       |< Elev                           |"
		Me.sdflexElevations.GridLines = CType(1, Short)
		Me.sdflexElevations.GridLinesFixed = CType(2, Short)
		Me.sdflexElevations.GridLineWidth = CType(1, Short)
		Me.sdflexElevations.HighLight = CType(1, Short)
		Me.sdflexElevations.isDelete = False
		Me.sdflexElevations.isDeleteRowRaiseEvent = False
		Me.sdflexElevations.isInsertRowRaiseEvent = False
		Me.sdflexElevations.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.sdflexElevations.Location = New System.Drawing.Point(69, 47)
		Me.sdflexElevations.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.sdflexElevations.MergeCells = CType(0, Short)
		Me.sdflexElevations.MousePointer = CType(0, Short)
		Me.sdflexElevations.Name = "sdflexElevations"
		Me.sdflexElevations.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.sdflexElevations.PictureType = CType(0, Short)
		Me.sdflexElevations.PopupMenuNew = False
		Me.sdflexElevations.Redraw = True
		Me.sdflexElevations.row = CType(1, Short)
		Me.sdflexElevations.RowHeightMin = 0
		Me.sdflexElevations.Rows = 2
		Me.sdflexElevations.RowSel = CType(1, Short)
		Me.sdflexElevations.ScrollBars = CType(2, Short)
		Me.sdflexElevations.ScrollTrack = False
		Me.sdflexElevations.SelectionMode = CType(0, Short)
		Me.sdflexElevations.SendTo = False
		Me.sdflexElevations.Size = New System.Drawing.Size(281, 200)
		Me.sdflexElevations.TabIndex = 32
		Me.sdflexElevations.TextStyle = CType(0, Short)
		Me.sdflexElevations.TextStyleFixed = CType(0, Short)
		Me.sdflexElevations.ToolTipText = ""
		Me.sdflexElevations.TopRow = CType(1, Short)
		Me.sdflexElevations.UserCellFormat = False
		'
		'Buttons2
		'
		Me.Buttons2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Buttons2.Controls.Add(Me.ToolbarDES)
		Me.Buttons2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Buttons2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Buttons2.Location = New System.Drawing.Point(453, 753)
		Me.Buttons2.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Buttons2.Name = "Buttons2"
		Me.Buttons2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Buttons2.Size = New System.Drawing.Size(39, 255)
		Me.Buttons2.TabIndex = 16
		'
		'ToolbarDES
		'
		Me.ToolbarDES.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ToolbarDES.Dock = System.Windows.Forms.DockStyle.Left
		Me.ToolbarDES.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolbarDES.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolbarDES.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Pick, Me.Ucs, Me.DesClear, Me.DhCMD, Me.ArcThru, Me.Ucs51})
		Me.ToolbarDES.Location = New System.Drawing.Point(0, 0)
		Me.ToolbarDES.Name = "ToolbarDES"
		Me.ToolbarDES.Size = New System.Drawing.Size(36, 255)
		Me.ToolbarDES.TabIndex = 22
		'
		'Pick
		'
		Me.Pick.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Pick.Image = CType(resources.GetObject("Pick.Image"), System.Drawing.Image)
		Me.Pick.Name = "Pick"
		Me.Pick.Size = New System.Drawing.Size(31, 24)
		Me.Pick.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Pick.ToolTipText = "Pick point "
		'
		'Ucs
		'
		Me.Ucs.Image = CType(resources.GetObject("Ucs.Image"), System.Drawing.Image)
		Me.Ucs.Name = "Ucs"
		Me.Ucs.Size = New System.Drawing.Size(31, 24)
		Me.Ucs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Ucs.ToolTipText = "Define designed slope"
		'
		'DesClear
		'
		Me.DesClear.Image = CType(resources.GetObject("DesClear.Image"), System.Drawing.Image)
		Me.DesClear.Name = "DesClear"
		Me.DesClear.Size = New System.Drawing.Size(31, 24)
		Me.DesClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.DesClear.ToolTipText = "Clear all design"
		'
		'DhCMD
		'
		Me.DhCMD.Image = CType(resources.GetObject("DhCMD.Image"), System.Drawing.Image)
		Me.DhCMD.Name = "DhCMD"
		Me.DhCMD.Size = New System.Drawing.Size(31, 24)
		Me.DhCMD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.DhCMD.ToolTipText = "Add dH to topography & make design"
		'
		'ArcThru
		'
		Me.ArcThru.Image = CType(resources.GetObject("ArcThru.Image"), System.Drawing.Image)
		Me.ArcThru.Name = "ArcThru"
		Me.ArcThru.Size = New System.Drawing.Size(31, 24)
		Me.ArcThru.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ArcThru.ToolTipText = "Arc Through Point (mark the currect row )"
		Me.ArcThru.Visible = False
		'
		'Ucs51
		'
		Me.Ucs51.Image = CType(resources.GetObject("Ucs51.Image"), System.Drawing.Image)
		Me.Ucs51.Name = "Ucs51"
		Me.Ucs51.Size = New System.Drawing.Size(31, 24)
		Me.Ucs51.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Ucs51.ToolTipText = "Call Ucs5"
		Me.Ucs51.Visible = False
		'
		'Buttons1
		'
		Me.Buttons1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Buttons1.Controls.Add(Me.Toolbar1)
		Me.Buttons1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Buttons1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Buttons1.Location = New System.Drawing.Point(9, 680)
		Me.Buttons1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Buttons1.Name = "Buttons1"
		Me.Buttons1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Buttons1.Size = New System.Drawing.Size(37, 173)
		Me.Buttons1.TabIndex = 15
		'
		'Toolbar1
		'
		Me.Toolbar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Left
		Me.Toolbar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.copy_st, Me.Get1, Me.Get2, Me.TopoClear})
		Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
		Me.Toolbar1.Name = "Toolbar1"
		Me.Toolbar1.Size = New System.Drawing.Size(36, 173)
		Me.Toolbar1.TabIndex = 20
		'
		'copy_st
		'
		Me.copy_st.Image = CType(resources.GetObject("copy_st.Image"), System.Drawing.Image)
		Me.copy_st.Name = "copy_st"
		Me.copy_st.Size = New System.Drawing.Size(31, 24)
		Me.copy_st.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.copy_st.ToolTipText = "Send existing to designed "
		'
		'Get1
		'
		Me.Get1.Image = CType(resources.GetObject("Get1.Image"), System.Drawing.Image)
		Me.Get1.Name = "Get1"
		Me.Get1.Size = New System.Drawing.Size(31, 24)
		Me.Get1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Get1.ToolTipText = "Get topo data"
		'
		'Get2
		'
		Me.Get2.Image = CType(resources.GetObject("Get2.Image"), System.Drawing.Image)
		Me.Get2.Name = "Get2"
		Me.Get2.Size = New System.Drawing.Size(31, 24)
		Me.Get2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Get2.ToolTipText = "Get design data"
		'
		'TopoClear
		'
		Me.TopoClear.Image = CType(resources.GetObject("TopoClear.Image"), System.Drawing.Image)
		Me.TopoClear.Name = "TopoClear"
		Me.TopoClear.Size = New System.Drawing.Size(31, 24)
		Me.TopoClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.TopoClear.ToolTipText = "Clear all topography"
		'
		'Choose_Renamed
		'
		Me.Choose_Renamed.BackColor = System.Drawing.SystemColors.Window
		Me.Choose_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.Choose_Renamed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Choose_Renamed.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Choose_Renamed.Items.AddRange(New Object() {"Pick Station/Elevation", "Pick Topo/Design slope ", "Select Arc thru Point"})
		Me.Choose_Renamed.Location = New System.Drawing.Point(912, 848)
		Me.Choose_Renamed.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Choose_Renamed.Name = "Choose_Renamed"
		Me.Choose_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Choose_Renamed.Size = New System.Drawing.Size(215, 28)
		Me.Choose_Renamed.TabIndex = 18
		Me.Choose_Renamed.Visible = False
		'
		'Bframe
		'
		Me.Bframe.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Bframe.Controls.Add(Me.Stopo)
		Me.Bframe.Controls.Add(Me.Sdesign)
		Me.Bframe.Controls.Add(Me.Label14)
		Me.Bframe.Controls.Add(Me.Label13)
		Me.Bframe.Controls.Add(Me.StBox)
		Me.Bframe.Controls.Add(Me.EleBox)
		Me.Bframe.Controls.Add(Me.Label8)
		Me.Bframe.Controls.Add(Me.Label6)
		Me.Bframe.Cursor = System.Windows.Forms.Cursors.Default
		Me.Bframe.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Bframe.Location = New System.Drawing.Point(120, 480)
		Me.Bframe.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Bframe.Name = "Bframe"
		Me.Bframe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Bframe.Size = New System.Drawing.Size(555, 32)
		Me.Bframe.TabIndex = 6
		Me.Bframe.Text = "Frame1"
		Me.Bframe.Visible = False
		'
		'Stopo
		'
		Me.Stopo.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Stopo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Stopo.Cursor = System.Windows.Forms.Cursors.Default
		Me.Stopo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Stopo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Stopo.Location = New System.Drawing.Point(345, 2)
		Me.Stopo.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Stopo.Name = "Stopo"
		Me.Stopo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Stopo.Size = New System.Drawing.Size(59, 24)
		Me.Stopo.TabIndex = 18
		'
		'Sdesign
		'
		Me.Sdesign.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Sdesign.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Sdesign.Cursor = System.Windows.Forms.Cursors.Default
		Me.Sdesign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Sdesign.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Sdesign.Location = New System.Drawing.Point(480, 2)
		Me.Sdesign.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Sdesign.Name = "Sdesign"
		Me.Sdesign.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Sdesign.Size = New System.Drawing.Size(59, 24)
		Me.Sdesign.TabIndex = 17
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label14.Location = New System.Drawing.Point(417, 2)
		Me.Label14.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(59, 27)
		Me.Label14.TabIndex = 16
		Me.Label14.Text = "Slp(D):"
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label13.Location = New System.Drawing.Point(285, 2)
		Me.Label13.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(57, 27)
		Me.Label13.TabIndex = 15
		Me.Label13.Text = "Slp(T):"
		'
		'StBox
		'
		Me.StBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.StBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.StBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.StBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.StBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StBox.Location = New System.Drawing.Point(37, 2)
		Me.StBox.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.StBox.Name = "StBox"
		Me.StBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StBox.Size = New System.Drawing.Size(82, 24)
		Me.StBox.TabIndex = 11
		'
		'EleBox
		'
		Me.EleBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.EleBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.EleBox.Cursor = System.Windows.Forms.Cursors.Default
		Me.EleBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.EleBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EleBox.Location = New System.Drawing.Point(195, 2)
		Me.EleBox.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.EleBox.Name = "EleBox"
		Me.EleBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EleBox.Size = New System.Drawing.Size(74, 24)
		Me.EleBox.TabIndex = 10
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label8.Location = New System.Drawing.Point(0, 2)
		Me.Label8.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(39, 27)
		Me.Label8.TabIndex = 9
		Me.Label8.Text = "St. :"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label6.Location = New System.Drawing.Point(138, 2)
		Me.Label6.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(55, 27)
		Me.Label6.TabIndex = 8
		Me.Label6.Text = "Elev. :"
		'
		'Modebox
		'
		Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox.ItemHeight = 20
		Me.Modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick", "Move"})
		Me.Modebox.Location = New System.Drawing.Point(456, 615)
		Me.Modebox.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Modebox.Name = "Modebox"
		Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox.Size = New System.Drawing.Size(69, 82)
		Me.Modebox.TabIndex = 13
		Me.Modebox.TabStop = False
		'
		'destype
		'
		Me.destype.AutoSize = True
		Me.destype.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.destype.Cursor = System.Windows.Forms.Cursors.Default
		Me.destype.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.destype.ForeColor = System.Drawing.Color.White
		Me.destype.Location = New System.Drawing.Point(365, 722)
		Me.destype.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.destype.Name = "destype"
		Me.destype.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.destype.Size = New System.Drawing.Size(46, 19)
		Me.destype.TabIndex = 14
		Me.destype.Text = "Type"
		'
		'Slp
		'
		Me.Slp.BackColor = System.Drawing.SystemColors.Control
		Me.Slp.Cursor = System.Windows.Forms.Cursors.Default
		Me.Slp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Slp.Location = New System.Drawing.Point(638, 98)
		Me.Slp.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Slp.Name = "Slp"
		Me.Slp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Slp.Size = New System.Drawing.Size(81, 22)
		Me.Slp.TabIndex = 3
		Me.Slp.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Slp.Visible = False
		'
		'XV3
		'
		Me.XV3.BackColor = System.Drawing.SystemColors.Control
		Me.XV3.Cursor = System.Windows.Forms.Cursors.Default
		Me.XV3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.XV3.Location = New System.Drawing.Point(635, 53)
		Me.XV3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.XV3.Name = "XV3"
		Me.XV3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.XV3.Size = New System.Drawing.Size(81, 22)
		Me.XV3.TabIndex = 2
		Me.XV3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.XV3.Visible = False
		'
		'YV3
		'
		Me.YV3.BackColor = System.Drawing.SystemColors.Control
		Me.YV3.Cursor = System.Windows.Forms.Cursors.Default
		Me.YV3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.YV3.Location = New System.Drawing.Point(638, 17)
		Me.YV3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.YV3.Name = "YV3"
		Me.YV3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.YV3.Size = New System.Drawing.Size(81, 22)
		Me.YV3.TabIndex = 1
		Me.YV3.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.YV3.Visible = False
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.White
		Me.Label2.Location = New System.Drawing.Point(372, 640)
		Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(63, 19)
		Me.Label2.TabIndex = 12
		Me.Label2.Text = "Design"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(5, 608)
		Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(125, 27)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "Topography"
		'
		'Utilities
		'
		Me.Utilities.AddRow = True
		Me.Utilities.AllowUserResizing = CType(3, Short)
		Me.Utilities.Appearance = CType(1, Short)
		Me.Utilities.BorderStyle = CType(0, Short)
		Me.Utilities.CellBackColor = System.Drawing.Color.Black
		Me.Utilities.CellForeColor = System.Drawing.Color.Black
		Me.Utilities.CellFormatCols = ""
		Me.Utilities.CellFormatMask = ""
		Me.Utilities.Change = False
		Me.Utilities.col = CType(0, Short)
		Me.Utilities.Cols = 7
		Me.Utilities.ColSel = CType(0, Short)
		Me.Utilities.DeleteFormat = "&"
		Me.Utilities.FillStyle = CType(0, Short)
		Me.Utilities.FixedCols = 0
		Me.Utilities.FixedRows = 1
		Me.Utilities.FocusRect = CType(1, Short)
		Me.Utilities.FontWidth = 0!
		Me.Utilities.FormatString = "    |<ST         |<Name      |<Elev.    |Depth    |<Diam.[cm]   |"
		Me.Utilities.GridLines = CType(1, Short)
		Me.Utilities.GridLinesFixed = CType(2, Short)
		Me.Utilities.GridLineWidth = CType(1, Short)
		Me.Utilities.HighLight = CType(1, Short)
		Me.Utilities.isDelete = True
		Me.Utilities.isDeleteRowRaiseEvent = True
		Me.Utilities.isInsertRowRaiseEvent = True
		Me.Utilities.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.Utilities.Location = New System.Drawing.Point(110, 258)
		Me.Utilities.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Utilities.MergeCells = CType(0, Short)
		Me.Utilities.MousePointer = CType(0, Short)
		Me.Utilities.Name = "Utilities"
		Me.Utilities.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.Utilities.PictureType = CType(0, Short)
		Me.Utilities.PopupMenuNew = False
		Me.Utilities.Redraw = True
		Me.Utilities.row = CType(1, Short)
		Me.Utilities.RowHeightMin = 0
		Me.Utilities.Rows = 2
		Me.Utilities.RowSel = CType(1, Short)
		Me.Utilities.ScrollBars = CType(2, Short)
		Me.Utilities.ScrollTrack = False
		Me.Utilities.SelectionMode = CType(0, Short)
		Me.Utilities.SendTo = False
		Me.Utilities.Size = New System.Drawing.Size(383, 202)
		Me.Utilities.TabIndex = 5
		Me.Utilities.TextStyle = CType(0, Short)
		Me.Utilities.TextStyleFixed = CType(0, Short)
		Me.Utilities.ToolTipText = ""
		Me.Utilities.TopRow = CType(1, Short)
		Me.Utilities.UserCellFormat = False
		Me.Utilities.Visible = False
		'
		'Design
		'
		Me.Design.AddRow = True
		Me.Design.AllowUserResizing = CType(3, Short)
		Me.Design.Appearance = CType(1, Short)
		Me.Design.BorderStyle = CType(0, Short)
		Me.Design.CellBackColor = System.Drawing.Color.Black
		Me.Design.CellForeColor = System.Drawing.Color.Black
		Me.Design.CellFormatCols = ""
		Me.Design.CellFormatMask = ""
		Me.Design.Change = False
		Me.Design.col = CType(0, Short)
		Me.Design.Cols = 8
		Me.Design.ColSel = CType(0, Short)
		Me.Design.DeleteFormat = "&"
		Me.Design.FillStyle = CType(0, Short)
		Me.Design.FixedCols = 0
		Me.Design.FixedRows = 1
		Me.Design.FocusRect = CType(1, Short)
		Me.Design.FontWidth = 0!
		Me.Design.FormatString = "<           |< ST                |<  Elev   |<Slope(%)      |<2T      |            "
		Me.Design.GridLines = CType(1, Short)
		Me.Design.GridLinesFixed = CType(2, Short)
		Me.Design.GridLineWidth = CType(1, Short)
		Me.Design.HighLight = CType(1, Short)
		Me.Design.isDelete = True
		Me.Design.isDeleteRowRaiseEvent = True
		Me.Design.isInsertRowRaiseEvent = True
		Me.Design.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.Design.Location = New System.Drawing.Point(705, 355)
		Me.Design.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Design.MergeCells = CType(0, Short)
		Me.Design.MousePointer = CType(0, Short)
		Me.Design.Name = "Design"
		Me.Design.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.Design.PictureType = CType(0, Short)
		Me.Design.PopupMenuNew = False
		Me.Design.Redraw = True
		Me.Design.row = CType(1, Short)
		Me.Design.RowHeightMin = 0
		Me.Design.Rows = 2
		Me.Design.RowSel = CType(1, Short)
		Me.Design.ScrollBars = CType(2, Short)
		Me.Design.ScrollTrack = False
		Me.Design.SelectionMode = CType(0, Short)
		Me.Design.SendTo = False
		Me.Design.Size = New System.Drawing.Size(573, 202)
		Me.Design.TabIndex = 7
		Me.Design.TextStyle = CType(0, Short)
		Me.Design.TextStyleFixed = CType(0, Short)
		Me.Design.ToolTipText = ""
		Me.Design.TopRow = CType(1, Short)
		Me.Design.UserCellFormat = False
		Me.Design.Visible = False
		'
		'Topo1
		'
		Me.Topo1.AddRow = True
		Me.Topo1.AllowUserResizing = CType(3, Short)
		Me.Topo1.Appearance = CType(1, Short)
		Me.Topo1.BorderStyle = CType(0, Short)
		Me.Topo1.CellBackColor = System.Drawing.Color.Black
		Me.Topo1.CellForeColor = System.Drawing.Color.Black
		Me.Topo1.CellFormatCols = ""
		Me.Topo1.CellFormatMask = ""
		Me.Topo1.Change = False
		Me.Topo1.col = CType(0, Short)
		Me.Topo1.Cols = 4
		Me.Topo1.ColSel = CType(0, Short)
		Me.Topo1.DeleteFormat = ""
		Me.Topo1.FillStyle = CType(0, Short)
		Me.Topo1.FixedCols = 0
		Me.Topo1.FixedRows = 1
		Me.Topo1.FocusRect = CType(1, Short)
		Me.Topo1.FontWidth = 0!
		Me.Topo1.FormatString = "<        |< ST                 |< Elev                           |"
		Me.Topo1.GridLines = CType(1, Short)
		Me.Topo1.GridLinesFixed = CType(2, Short)
		Me.Topo1.GridLineWidth = CType(1, Short)
		Me.Topo1.HighLight = CType(1, Short)
		Me.Topo1.isDelete = False
		Me.Topo1.isDeleteRowRaiseEvent = False
		Me.Topo1.isInsertRowRaiseEvent = True
		Me.Topo1.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.Topo1.Location = New System.Drawing.Point(51, 640)
		Me.Topo1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Topo1.MergeCells = CType(0, Short)
		Me.Topo1.MousePointer = CType(0, Short)
		Me.Topo1.Name = "Topo1"
		Me.Topo1.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.Topo1.PictureType = CType(0, Short)
		Me.Topo1.PopupMenuNew = False
		Me.Topo1.Redraw = True
		Me.Topo1.row = CType(1, Short)
		Me.Topo1.RowHeightMin = 0
		Me.Topo1.Rows = 2
		Me.Topo1.RowSel = CType(1, Short)
		Me.Topo1.ScrollBars = CType(2, Short)
		Me.Topo1.ScrollTrack = False
		Me.Topo1.SelectionMode = CType(0, Short)
		Me.Topo1.SendTo = False
		Me.Topo1.Size = New System.Drawing.Size(281, 200)
		Me.Topo1.TabIndex = 11
		Me.Topo1.TextStyle = CType(0, Short)
		Me.Topo1.TextStyleFixed = CType(0, Short)
		Me.Topo1.ToolTipText = ""
		Me.Topo1.TopRow = CType(1, Short)
		Me.Topo1.UserCellFormat = False
		'
		'Topo
		'
		Me.Topo.AddRow = True
		Me.Topo.AllowUserResizing = CType(3, Short)
		Me.Topo.Appearance = CType(1, Short)
		Me.Topo.BorderStyle = CType(0, Short)
		Me.Topo.CellBackColor = System.Drawing.Color.Black
		Me.Topo.CellForeColor = System.Drawing.Color.Black
		Me.Topo.CellFormatCols = ""
		Me.Topo.CellFormatMask = ""
		Me.Topo.Change = False
		Me.Topo.col = CType(0, Short)
		Me.Topo.Cols = 4
		Me.Topo.ColSel = CType(0, Short)
		Me.Topo.DeleteFormat = ""
		Me.Topo.FillStyle = CType(0, Short)
		Me.Topo.FixedCols = 0
		Me.Topo.FixedRows = 1
		Me.Topo.FocusRect = CType(1, Short)
		Me.Topo.FontWidth = 0!
		Me.Topo.FormatString = "<        |< ST                       |< Elev                             |"
		Me.Topo.GridLines = CType(1, Short)
		Me.Topo.GridLinesFixed = CType(2, Short)
		Me.Topo.GridLineWidth = CType(1, Short)
		Me.Topo.HighLight = CType(1, Short)
		Me.Topo.isDelete = False
		Me.Topo.isDeleteRowRaiseEvent = False
		Me.Topo.isInsertRowRaiseEvent = True
		Me.Topo.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.Topo.Location = New System.Drawing.Point(51, 850)
		Me.Topo.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Topo.MergeCells = CType(0, Short)
		Me.Topo.MousePointer = CType(0, Short)
		Me.Topo.Name = "Topo"
		Me.Topo.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.Topo.PictureType = CType(0, Short)
		Me.Topo.PopupMenuNew = False
		Me.Topo.Redraw = True
		Me.Topo.row = CType(1, Short)
		Me.Topo.RowHeightMin = 0
		Me.Topo.Rows = 2
		Me.Topo.RowSel = CType(1, Short)
		Me.Topo.ScrollBars = CType(2, Short)
		Me.Topo.ScrollTrack = False
		Me.Topo.SelectionMode = CType(0, Short)
		Me.Topo.SendTo = False
		Me.Topo.Size = New System.Drawing.Size(281, 200)
		Me.Topo.TabIndex = 4
		Me.Topo.TextStyle = CType(0, Short)
		Me.Topo.TextStyleFixed = CType(0, Short)
		Me.Topo.ToolTipText = ""
		Me.Topo.TopRow = CType(1, Short)
		Me.Topo.UserCellFormat = False
		'
		'Design1
		'
		Me.Design1.AddRow = True
		Me.Design1.AllowUserResizing = CType(3, Short)
		Me.Design1.Appearance = CType(1, Short)
		Me.Design1.BorderStyle = CType(0, Short)
		Me.Design1.CellBackColor = System.Drawing.Color.Black
		Me.Design1.CellForeColor = System.Drawing.Color.Black
		Me.Design1.CellFormatCols = ""
		Me.Design1.CellFormatMask = ""
		Me.Design1.Change = False
		Me.Design1.col = CType(0, Short)
		Me.Design1.Cols = 6
		Me.Design1.ColSel = CType(0, Short)
		Me.Design1.DeleteFormat = "&"
		Me.Design1.FillStyle = CType(0, Short)
		Me.Design1.FixedCols = 0
		Me.Design1.FixedRows = 1
		Me.Design1.FocusRect = CType(1, Short)
		Me.Design1.FontWidth = 0!
		Me.Design1.FormatString = "<           |< ST                  |<  Elev                  |<Slope(%)             | "
		Me.Design1.GridLines = CType(1, Short)
		Me.Design1.GridLinesFixed = CType(2, Short)
		Me.Design1.GridLineWidth = CType(1, Short)
		Me.Design1.HighLight = CType(1, Short)
		Me.Design1.isDelete = True
		Me.Design1.isDeleteRowRaiseEvent = True
		Me.Design1.isInsertRowRaiseEvent = True
		Me.Design1.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.Design1.Location = New System.Drawing.Point(684, 567)
		Me.Design1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.Design1.MergeCells = CType(0, Short)
		Me.Design1.MousePointer = CType(0, Short)
		Me.Design1.Name = "Design1"
		Me.Design1.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.Design1.PictureType = CType(0, Short)
		Me.Design1.PopupMenuNew = False
		Me.Design1.Redraw = True
		Me.Design1.row = CType(1, Short)
		Me.Design1.RowHeightMin = 0
		Me.Design1.Rows = 2
		Me.Design1.RowSel = CType(1, Short)
		Me.Design1.ScrollBars = CType(2, Short)
		Me.Design1.ScrollTrack = False
		Me.Design1.SelectionMode = CType(0, Short)
		Me.Design1.SendTo = False
		Me.Design1.Size = New System.Drawing.Size(445, 202)
		Me.Design1.TabIndex = 10
		Me.Design1.TextStyle = CType(0, Short)
		Me.Design1.TextStyleFixed = CType(0, Short)
		Me.Design1.ToolTipText = ""
		Me.Design1.TopRow = CType(1, Short)
		Me.Design1.UserCellFormat = False
		'
		'AlternativeDes
		'
		Me.AlternativeDes.AddRow = True
		Me.AlternativeDes.AllowUserResizing = CType(3, Short)
		Me.AlternativeDes.Appearance = CType(1, Short)
		Me.AlternativeDes.BorderStyle = CType(0, Short)
		Me.AlternativeDes.CellBackColor = System.Drawing.Color.Black
		Me.AlternativeDes.CellForeColor = System.Drawing.Color.Black
		Me.AlternativeDes.CellFormatCols = ""
		Me.AlternativeDes.CellFormatMask = ""
		Me.AlternativeDes.Change = False
		Me.AlternativeDes.col = CType(0, Short)
		Me.AlternativeDes.Cols = 7
		Me.AlternativeDes.ColSel = CType(0, Short)
		Me.AlternativeDes.DeleteFormat = "&"
		Me.AlternativeDes.FillStyle = CType(0, Short)
		Me.AlternativeDes.FixedCols = 0
		Me.AlternativeDes.FixedRows = 1
		Me.AlternativeDes.FocusRect = CType(1, Short)
		Me.AlternativeDes.FontWidth = 0!
		Me.AlternativeDes.FormatString = "<           |< ST                |<  Elev   |<Slope(%)      |<2T      |            "
		Me.AlternativeDes.GridLines = CType(1, Short)
		Me.AlternativeDes.GridLinesFixed = CType(2, Short)
		Me.AlternativeDes.GridLineWidth = CType(1, Short)
		Me.AlternativeDes.HighLight = CType(1, Short)
		Me.AlternativeDes.isDelete = True
		Me.AlternativeDes.isDeleteRowRaiseEvent = True
		Me.AlternativeDes.isInsertRowRaiseEvent = True
		Me.AlternativeDes.Language = SDFGrid.SDFlexGrid.LangFormat.English
		Me.AlternativeDes.Location = New System.Drawing.Point(532, 792)
		Me.AlternativeDes.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.AlternativeDes.MergeCells = CType(0, Short)
		Me.AlternativeDes.MousePointer = CType(0, Short)
		Me.AlternativeDes.Name = "AlternativeDes"
		Me.AlternativeDes.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
		Me.AlternativeDes.PictureType = CType(0, Short)
		Me.AlternativeDes.PopupMenuNew = False
		Me.AlternativeDes.Redraw = True
		Me.AlternativeDes.row = CType(1, Short)
		Me.AlternativeDes.RowHeightMin = 0
		Me.AlternativeDes.Rows = 2
		Me.AlternativeDes.RowSel = CType(1, Short)
		Me.AlternativeDes.ScrollBars = CType(2, Short)
		Me.AlternativeDes.ScrollTrack = False
		Me.AlternativeDes.SelectionMode = CType(0, Short)
		Me.AlternativeDes.SendTo = False
		Me.AlternativeDes.Size = New System.Drawing.Size(469, 202)
		Me.AlternativeDes.TabIndex = 17
		Me.AlternativeDes.TextStyle = CType(0, Short)
		Me.AlternativeDes.TextStyleFixed = CType(0, Short)
		Me.AlternativeDes.ToolTipText = ""
		Me.AlternativeDes.TopRow = CType(1, Short)
		Me.AlternativeDes.UserCellFormat = False
		Me.AlternativeDes.Visible = False
		'
		'VerticalAlignmentBottomA
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(1579, 1012)
		Me.Controls.Add(Me.Utilities)
		Me.Controls.Add(Me.frWallsVert)
		Me.Controls.Add(Me.Buttons2)
		Me.Controls.Add(Me.Buttons1)
		Me.Controls.Add(Me.ArcFrame)
		Me.Controls.Add(Me.Choose_Renamed)
		Me.Controls.Add(Me.Bframe)
		Me.Controls.Add(Me.Design)
		Me.Controls.Add(Me.Topo1)
		Me.Controls.Add(Me.Modebox)
		Me.Controls.Add(Me.Topo)
		Me.Controls.Add(Me.Design1)
		Me.Controls.Add(Me.AlternativeDes)
		Me.Controls.Add(Me.destype)
		Me.Controls.Add(Me.Slp)
		Me.Controls.Add(Me.XV3)
		Me.Controls.Add(Me.YV3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(-11, 79)
		Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "VerticalAlignmentBottomA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Vertical Alignment"
		Me.ArcFrame.ResumeLayout(False)
		Me.frWallsVert.ResumeLayout(False)
		Me.frWallsVert.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		Me.toolbarWallData.ResumeLayout(False)
		Me.toolbarWallData.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.toolbarTopo.ResumeLayout(False)
		Me.toolbarTopo.PerformLayout()
		Me.Buttons2.ResumeLayout(False)
		Me.Buttons2.PerformLayout()
		Me.ToolbarDES.ResumeLayout(False)
		Me.ToolbarDES.PerformLayout()
		Me.Buttons1.ResumeLayout(False)
		Me.Buttons1.PerformLayout()
		Me.Toolbar1.ResumeLayout(False)
		Me.Toolbar1.PerformLayout()
		Me.Bframe.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class

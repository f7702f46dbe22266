Partial Class Dimensions_frm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dimensions_frm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Modedx = New System.Windows.Forms.ListBox()
		Me.Elevation1 = New System.Windows.Forms.Label()
		Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line5 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.Line3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.FrameDimen = New System.Windows.Forms.Panel()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.Picture2 = New System.Windows.Forms.Panel()
		Me.Exitbutton1 = New System.Windows.Forms.Button()
		Me.okbutton1 = New System.Windows.Forms.Button()
		Me.Toolbar3 = New ExtensionsUI.ToolStripEx()
		Me.Erase_button = New System.Windows.Forms.ToolStripButton()
		Me.Erase_All = New System.Windows.Forms.ToolStripButton()
		Me.Roadselect1 = New System.Windows.Forms.ComboBox()
		Me.ModeBox2 = New System.Windows.Forms.ListBox()
		Me.TypicalList = New SDFGrid.SDFlexGrid()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Dist11 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Wdata1 = New System.Windows.Forms.Panel()
		Me.Wdata2 = New System.Windows.Forms.Label()
		Me.CoordCrossFrame = New System.Windows.Forms.Panel()
		Me.CoordCross = New System.Windows.Forms.Label()
		Me.combo_topo = New System.Windows.Forms.ComboBox()
		Me.ModePick = New System.Windows.Forms.ListBox()
		Me.Exist = New SDFGrid.SDFlexGrid()
		Me.Wdata = New SDFGrid.SDFlexGrid()
		Me.Basin = New SDFGrid.SDFlexGrid()
		Me.Modebox = New System.Windows.Forms.ListBox()
		Me.Modebox1 = New System.Windows.Forms.ListBox()
		Me.HScroll1 = New System.Windows.Forms.HScrollBar()
		Me.VScroll1 = New System.Windows.Forms.VScrollBar()
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.Buttons1 = New System.Windows.Forms.Panel()
		Me.Toolbar2 = New ExtensionsUI.ToolStripEx()
		Me._Toolbar2_Button1 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar2_Button2 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar2_Button4 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar2_Button3 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar2_Button5 = New System.Windows.Forms.ToolStripButton()
		Me.FrameVer = New System.Windows.Forms.Panel()
		Me.Text2 = New ExtensionsUI.TextBoxEx()
		Me.Frame222 = New System.Windows.Forms.GroupBox()
		Me.Toolbar1 = New ExtensionsUI.ToolStripEx()
		Me._Toolbar1_Button1 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar1_Button2 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar1_Button3 = New System.Windows.Forms.ToolStripButton()
		Me._Toolbar1_Button4 = New System.Windows.Forms.ToolStripButton()
		Me.Exitbutton = New System.Windows.Forms.Button()
		Me.okbutton = New System.Windows.Forms.Button()
		Me.Roadselect = New System.Windows.Forms.ComboBox()
		Me.Mode1 = New System.Windows.Forms.ComboBox()
		Me.To1 = New ExtensionsUI.TextBoxEx()
		Me.From1 = New ExtensionsUI.TextBoxEx()
		Me.rtxtLength = New ExtensionsUI.TextBoxEx()
		Me.rtxtHeight = New ExtensionsUI.TextBoxEx()
		Me.Height55 = New System.Windows.Forms.Label()
		Me.Long11 = New System.Windows.Forms.Label()
		Me.Label77 = New System.Windows.Forms.Label()
		Me.Dist1 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Elevations = New SDFGrid.SDFlexGrid()
		Me.Pic = New AxDXFINPro51.AxDXF()
		Me.ToolFrame = New System.Windows.Forms.Panel()
		Me.CommandBars1 = New AxXtremeCommandBars.AxCommandBars()
		Me.Dimen = New SDFGrid.SDFlexGrid()
		Me.CommandBarV = New AxXtremeCommandBars.AxCommandBars()
		Me.station3 = New System.Windows.Forms.Label()
		Me.Name1 = New System.Windows.Forms.Label()
		Me.CurrentRow = New System.Windows.Forms.Label()
		Me.station2 = New System.Windows.Forms.Label()
		Me.imlToolbarIcons4 = New AxXtremeCommandBars.AxImageManager()
		Me.FrameDimen.SuspendLayout()
		Me.Picture2.SuspendLayout()
		Me.Toolbar3.SuspendLayout()
		Me.Wdata1.SuspendLayout()
		Me.CoordCrossFrame.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Buttons1.SuspendLayout()
		Me.Toolbar2.SuspendLayout()
		Me.FrameVer.SuspendLayout()
		Me.Toolbar1.SuspendLayout()
		CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ToolFrame.SuspendLayout()
		CType(Me.CommandBars1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CommandBarV, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imlToolbarIcons4, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Modedx
		'
		Me.Modedx.BackColor = System.Drawing.SystemColors.Window
		Me.Modedx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modedx.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modedx.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modedx.ItemHeight = 16
		Me.Modedx.Items.AddRange(New Object(){"Normal ", "Typical "})
		Me.Modedx.Location = New System.Drawing.Point(555, 10)
		Me.Modedx.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Modedx.Name = "Modedx"
		Me.Modedx.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modedx.Size = New System.Drawing.Size(75, 34)
		Me.Modedx.TabIndex = 2
		Me.Modedx.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Modedx, "show normal or typical sections")
		Me.Modedx.Visible = False
		'
		'Elevation1
		'
		Me.Elevation1.BackColor = System.Drawing.SystemColors.Control
		Me.Elevation1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Elevation1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Elevation1.Location = New System.Drawing.Point(279, 404)
		Me.Elevation1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Elevation1.Name = "Elevation1"
		Me.Elevation1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Elevation1.Size = New System.Drawing.Size(87, 21)
		Me.Elevation1.TabIndex = 12
		Me.ToolTip1.SetToolTip(Me.Elevation1, "Designed C.L. elevation")
		'
		'ShapeContainer3
		'
		Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer3.Name = "ShapeContainer3"
		Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape(){Me.Line5})
		Me.ShapeContainer3.Size = New System.Drawing.Size(591, 46)
		Me.ShapeContainer3.TabIndex = 0
		Me.ShapeContainer3.TabStop = False
		'
		'Line5
		'
		Me.Line5.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line5.BorderWidth = 2
		Me.Line5.Name = "Line5"
		Me.Line5.X1 = 87
		Me.Line5.X2 = 87
		Me.Line5.Y1 = 2
		Me.Line5.Y2 = 442
		'
		'ShapeContainer2
		'
		Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer2.Name = "ShapeContainer2"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape(){Me.Line1, Me.Line3})
		Me.ShapeContainer2.Size = New System.Drawing.Size(237, 378)
		Me.ShapeContainer2.TabIndex = 1
		Me.ShapeContainer2.TabStop = False
		'
		'Line1
		'
		Me.Line1.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Name = "Line1"
		Me.Line1.X1 = 0
		Me.Line1.X2 = 178
		Me.Line1.Y1 = 226
		Me.Line1.Y2 = 226
		'
		'Line3
		'
		Me.Line3.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line3.Name = "Line3"
		Me.Line3.X1 = 0
		Me.Line3.X2 = 178
		Me.Line3.Y1 = 251
		Me.Line3.Y2 = 251
		'
		'FrameDimen
		'
		Me.FrameDimen.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.FrameDimen.Controls.Add(Me.Panel1)
		Me.FrameDimen.Controls.Add(Me.Panel2)
		Me.FrameDimen.Controls.Add(Me.Picture2)
		Me.FrameDimen.Controls.Add(Me.Toolbar3)
		Me.FrameDimen.Controls.Add(Me.Roadselect1)
		Me.FrameDimen.Controls.Add(Me.ModeBox2)
		Me.FrameDimen.Controls.Add(Me.TypicalList)
		Me.FrameDimen.Controls.Add(Me.Label9)
		Me.FrameDimen.Controls.Add(Me.Label8)
		Me.FrameDimen.Controls.Add(Me.Label6)
		Me.FrameDimen.Controls.Add(Me.Dist11)
		Me.FrameDimen.Controls.Add(Me.Label7)
		Me.FrameDimen.Cursor = System.Windows.Forms.Cursors.Default
		Me.FrameDimen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FrameDimen.Location = New System.Drawing.Point(597, 54)
		Me.FrameDimen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.FrameDimen.Name = "FrameDimen"
		Me.FrameDimen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameDimen.Size = New System.Drawing.Size(247, 428)
		Me.FrameDimen.TabIndex = 14
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.Black
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.Location = New System.Drawing.Point(0,342)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(3,2,3,2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(235,1)
		Me.Panel1.TabIndex = 20
		'
		'Panel2
		'
		Me.Panel2.BackColor = System.Drawing.Color.Black
		Me.Panel2.ForeColor = System.Drawing.Color.Black
		Me.Panel2.Location = New System.Drawing.Point(0,375)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(3,2,3,2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(235,1)
		Me.Panel2.TabIndex = 20
		'
		'Picture2
		'
		Me.Picture2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Picture2.Controls.Add(Me.Exitbutton1)
		Me.Picture2.Controls.Add(Me.okbutton1)
		Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture2.Location = New System.Drawing.Point(35, 390)
		Me.Picture2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Picture2.Name = "Picture2"
		Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture2.Size = New System.Drawing.Size(204, 31)
		Me.Picture2.TabIndex = 10
		Me.Picture2.TabStop = True
		'
		'Exitbutton1
		'
		Me.Exitbutton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
		Me.Exitbutton1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Exitbutton1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,CType(177,Byte))
		Me.Exitbutton1.ForeColor = System.Drawing.Color.White
		Me.Exitbutton1.Location = New System.Drawing.Point(103, 0)
		Me.Exitbutton1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Exitbutton1.Name = "Exitbutton1"
		Me.Exitbutton1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Exitbutton1.Size = New System.Drawing.Size(89, 26)
		Me.Exitbutton1.TabIndex = 1
		Me.Exitbutton1.Text = "Close"
		Me.Exitbutton1.UseVisualStyleBackColor = False
		'
		'okbutton1
		'
		Me.okbutton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer), CType(CType(64,Byte),Integer))
		Me.okbutton1.Cursor = System.Windows.Forms.Cursors.Default
		Me.okbutton1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,CType(177,Byte))
		Me.okbutton1.ForeColor = System.Drawing.Color.White
		Me.okbutton1.Location = New System.Drawing.Point(0, 0)
		Me.okbutton1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.okbutton1.Name = "okbutton1"
		Me.okbutton1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton1.Size = New System.Drawing.Size(89, 26)
		Me.okbutton1.TabIndex = 0
		Me.okbutton1.Text = "Apply"
		Me.okbutton1.UseVisualStyleBackColor = False
		'
		'Toolbar3
		'
		Me.Toolbar3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Toolbar3.Dock = System.Windows.Forms.DockStyle.None
		Me.Toolbar3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar3.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.Toolbar3.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.Erase_button, Me.Erase_All})
		Me.Toolbar3.Location = New System.Drawing.Point(5, 346)
		Me.Toolbar3.Name = "Toolbar3"
		Me.Toolbar3.Size = New System.Drawing.Size(61, 27)
		Me.Toolbar3.TabIndex = 9
		'
		'Erase_button
		'
		Me.Erase_button.Image = CType(resources.GetObject("Erase_button.Image"),System.Drawing.Image)
		Me.Erase_button.Name = "Erase_button"
		Me.Erase_button.Size = New System.Drawing.Size(29,24)
		Me.Erase_button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Erase_button.ToolTipText = "Erase current data"
		'
		'Erase_All
		'
		Me.Erase_All.Image = CType(resources.GetObject("Erase_All.Image"),System.Drawing.Image)
		Me.Erase_All.Name = "Erase_All"
		Me.Erase_All.Size = New System.Drawing.Size(29,24)
		Me.Erase_All.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Erase_All.ToolTipText = "Clear all data"
		'
		'Roadselect1
		'
		Me.Roadselect1.BackColor = System.Drawing.SystemColors.Window
		Me.Roadselect1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Roadselect1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Roadselect1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Roadselect1.Location = New System.Drawing.Point(60, 11)
		Me.Roadselect1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Roadselect1.Name = "Roadselect1"
		Me.Roadselect1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Roadselect1.Size = New System.Drawing.Size(176, 24)
		Me.Roadselect1.TabIndex = 2
		Me.Roadselect1.TabStop = False
		'
		'ModeBox2
		'
		Me.ModeBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.ModeBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ModeBox2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ModeBox2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ModeBox2.ItemHeight = 16
		Me.ModeBox2.Items.AddRange(New Object(){"Unused", "Pick"})
		Me.ModeBox2.Location = New System.Drawing.Point(10, 298)
		Me.ModeBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.ModeBox2.MinimumSize = New System.Drawing.Size(2, 42)
		Me.ModeBox2.Name = "ModeBox2"
		Me.ModeBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ModeBox2.Size = New System.Drawing.Size(62, 34)
		Me.ModeBox2.TabIndex = 6
		Me.ModeBox2.TabStop = False
		'
		'TypicalList
		'
		Me.TypicalList.AddRow = true
		Me.TypicalList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.TypicalList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.TypicalList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
		Me.TypicalList.CellBackColor = System.Drawing.Color.Black
		Me.TypicalList.CellForeColor = System.Drawing.Color.Black
		Me.TypicalList.Change = false
		Me.TypicalList.col = CType(0,Short)
		Me.TypicalList.Cols = 11
		Me.TypicalList.ColSel = CType(0,Short)
		Me.TypicalList.isDelete = false
		Me.TypicalList.DeleteFormat = ""
		Me.TypicalList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.TypicalList.FixedCols = 0
		Me.TypicalList.FixedRows = 1
		Me.TypicalList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.TypicalList.FontWidth = 0!
		Me.TypicalList.FormatString = "    |<From St.                  |< To ST.                 |  |  |             |  |  |  |  |           "
		Me.TypicalList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.TypicalList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.TypicalList.GridLineWidth = CType(1,Short)
		Me.TypicalList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.TypicalList.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.TypicalList.Location = New System.Drawing.Point(10, 44)
		Me.TypicalList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.TypicalList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.TypicalList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.TypicalList.Name = "TypicalList"
		Me.TypicalList.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.TypicalList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.TypicalList.PopupMenuNew = false
		Me.TypicalList.Redraw = true
		Me.TypicalList.row = CType(1,Short)
		Me.TypicalList.RowHeightMin = 0
		Me.TypicalList.Rows = 2
		Me.TypicalList.RowSel = CType(1,Short)
		Me.TypicalList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
		Me.TypicalList.ScrollTrack = false
		Me.TypicalList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.TypicalList.SendTo = False
		Me.TypicalList.Size = New System.Drawing.Size(226, 206)
		Me.TypicalList.TabIndex = 3
		Me.TypicalList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.TypicalList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.TypicalList.ToolTipText = ""
		Me.TypicalList.TopRow = CType(1,Short)
		'
		'Label9
		'
		Me.Label9.AutoSize = true
		Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.White
		Me.Label9.Location = New System.Drawing.Point(10, 15)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(39, 17)
		Me.Label9.TabIndex = 1
		Me.Label9.Text = "Wall:"
		'
		'Label8
		'
		Me.Label8.AutoSize = true
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(10, 270)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(48, 17)
		Me.Label8.TabIndex = 4
		Me.Label8.Text = "From: "
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label8.Visible = false
		'
		'Label6
		'
		Me.Label6.AutoSize = true
		Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.White
		Me.Label6.Location = New System.Drawing.Point(135, 272)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(29, 17)
		Me.Label6.TabIndex = 5
		Me.Label6.Text = "To:"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label6.Visible = false
		'
		'Dist11
		'
		Me.Dist11.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Dist11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Dist11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Dist11.ForeColor = System.Drawing.Color.White
		Me.Dist11.Location = New System.Drawing.Point(163, 298)
		Me.Dist11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Dist11.Name = "Dist11"
		Me.Dist11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Dist11.Size = New System.Drawing.Size(73, 20)
		Me.Dist11.TabIndex = 8
		'
		'Label7
		'
		Me.Label7.AutoSize = true
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(77, 299)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(85, 17)
		Me.Label7.TabIndex = 7
		Me.Label7.Text = "Total range:"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Wdata1
		'
		Me.Wdata1.BackColor = System.Drawing.SystemColors.Control
		Me.Wdata1.Controls.Add(Me.Wdata2)
		Me.Wdata1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Wdata1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Wdata1.Location = New System.Drawing.Point(816, 478)
		Me.Wdata1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Wdata1.Name = "Wdata1"
		Me.Wdata1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Wdata1.Size = New System.Drawing.Size(69, 18)
		Me.Wdata1.TabIndex = 19
		Me.Wdata1.Visible = false
		'
		'Wdata2
		'
		Me.Wdata2.BackColor = System.Drawing.SystemColors.Control
		Me.Wdata2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Wdata2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Wdata2.Location = New System.Drawing.Point(3, 0)
		Me.Wdata2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Wdata2.Name = "Wdata2"
		Me.Wdata2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Wdata2.Size = New System.Drawing.Size(108, 16)
		Me.Wdata2.TabIndex = 0
		Me.Wdata2.Text = "Wall data"
		'
		'CoordCrossFrame
		'
		Me.CoordCrossFrame.BackColor = System.Drawing.SystemColors.Control
		Me.CoordCrossFrame.Controls.Add(Me.CoordCross)
		Me.CoordCrossFrame.Cursor = System.Windows.Forms.Cursors.Default
		Me.CoordCrossFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CoordCrossFrame.Location = New System.Drawing.Point(203, 439)
		Me.CoordCrossFrame.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.CoordCrossFrame.Name = "CoordCrossFrame"
		Me.CoordCrossFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CoordCrossFrame.Size = New System.Drawing.Size(377, 20)
		Me.CoordCrossFrame.TabIndex = 13
		'
		'CoordCross
		'
		Me.CoordCross.BackColor = System.Drawing.SystemColors.Control
		Me.CoordCross.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.CoordCross.Cursor = System.Windows.Forms.Cursors.Default
		Me.CoordCross.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CoordCross.Location = New System.Drawing.Point(0, 0)
		Me.CoordCross.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.CoordCross.Name = "CoordCross"
		Me.CoordCross.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CoordCross.Size = New System.Drawing.Size(373, 19)
		Me.CoordCross.TabIndex = 0
		'
		'combo_topo
		'
		Me.combo_topo.BackColor = System.Drawing.SystemColors.Window
		Me.combo_topo.Cursor = System.Windows.Forms.Cursors.Default
		Me.combo_topo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.combo_topo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.combo_topo.Items.AddRange(New Object(){"Designed G.L", "Road level"})
		Me.combo_topo.Location = New System.Drawing.Point(21, 395)
		Me.combo_topo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.combo_topo.Name = "combo_topo"
		Me.combo_topo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.combo_topo.Size = New System.Drawing.Size(169, 24)
		Me.combo_topo.TabIndex = 11
		'
		'ModePick
		'
		Me.ModePick.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.ModePick.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ModePick.Cursor = System.Windows.Forms.Cursors.Default
		Me.ModePick.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ModePick.ItemHeight = 16
		Me.ModePick.Items.AddRange(New Object(){"Unused", "Locate", "Pick", "Move"})
		Me.ModePick.Location = New System.Drawing.Point(203, 548)
		Me.ModePick.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.ModePick.Name = "ModePick"
		Me.ModePick.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ModePick.Size = New System.Drawing.Size(58, 66)
		Me.ModePick.TabIndex = 20
		Me.ModePick.TabStop = False
		Me.ModePick.Visible = False
		'
		'Exist
		'
		Me.Exist.AddRow = true
		Me.Exist.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.Exist.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.Exist.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderSingle
		Me.Exist.CellBackColor = System.Drawing.Color.Black
		Me.Exist.CellForeColor = System.Drawing.Color.Black
		Me.Exist.Change = false
		Me.Exist.col = CType(1,Short)
		Me.Exist.Cols = 2
		Me.Exist.ColSel = CType(1,Short)
		Me.Exist.isDelete = false
		Me.Exist.DeleteFormat = ""
		Me.Exist.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.Exist.FixedCols = 1
		Me.Exist.FixedRows = 1
		Me.Exist.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.Exist.FontWidth = 0!
		Me.Exist.FormatString = ""
		Me.Exist.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.Exist.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.Exist.GridLineWidth = CType(1,Short)
		Me.Exist.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.Exist.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.Exist.Location = New System.Drawing.Point(597, 817)
		Me.Exist.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Exist.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.Exist.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.Exist.Name = "Exist"
		Me.Exist.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.Exist.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.Exist.PopupMenuNew = false
		Me.Exist.Redraw = true
		Me.Exist.row = CType(1,Short)
		Me.Exist.RowHeightMin = 0
		Me.Exist.Rows = 2
		Me.Exist.RowSel = CType(1,Short)
		Me.Exist.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
		Me.Exist.ScrollTrack = false
		Me.Exist.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.Exist.SendTo = False
		Me.Exist.Size = New System.Drawing.Size(236, 198)
		Me.Exist.TabIndex = 24
		Me.Exist.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Exist.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Exist.ToolTipText = ""
		Me.Exist.TopRow = CType(1,Short)
		'
		'Wdata
		'
		Me.Wdata.AddRow = true
		Me.Wdata.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.Wdata.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.Wdata.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderSingle
		Me.Wdata.CellBackColor = System.Drawing.Color.Black
		Me.Wdata.CellForeColor = System.Drawing.Color.Black
		Me.Wdata.Change = false
		Me.Wdata.col = CType(1,Short)
		Me.Wdata.Cols = 2
		Me.Wdata.ColSel = CType(1,Short)
		Me.Wdata.isDelete = false
		Me.Wdata.DeleteFormat = ""
		Me.Wdata.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.Wdata.FixedCols = 1
		Me.Wdata.FixedRows = 1
		Me.Wdata.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.Wdata.FontWidth = 0!
		Me.Wdata.FormatString = ""
		Me.Wdata.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.Wdata.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.Wdata.GridLineWidth = CType(1,Short)
		Me.Wdata.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.Wdata.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.Wdata.Location = New System.Drawing.Point(159, 777)
		Me.Wdata.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Wdata.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.Wdata.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.Wdata.Name = "Wdata"
		Me.Wdata.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.Wdata.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.Wdata.PopupMenuNew = false
		Me.Wdata.Redraw = true
		Me.Wdata.row = CType(1,Short)
		Me.Wdata.RowHeightMin = 0
		Me.Wdata.Rows = 2
		Me.Wdata.RowSel = CType(1,Short)
		Me.Wdata.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
		Me.Wdata.ScrollTrack = false
		Me.Wdata.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.Wdata.SendTo = False
		Me.Wdata.Size = New System.Drawing.Size(417, 198)
		Me.Wdata.TabIndex = 23
		Me.Wdata.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Wdata.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Wdata.ToolTipText = ""
		Me.Wdata.TopRow = CType(1,Short)
		'
		'Basin
		'
		Me.Basin.AddRow = true
		Me.Basin.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.Basin.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.Basin.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderSingle
		Me.Basin.CellBackColor = System.Drawing.Color.Black
		Me.Basin.CellForeColor = System.Drawing.Color.Black
		Me.Basin.Change = false
		Me.Basin.col = CType(1,Short)
		Me.Basin.Cols = 2
		Me.Basin.ColSel = CType(1,Short)
		Me.Basin.isDelete = false
		Me.Basin.DeleteFormat = ""
		Me.Basin.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.Basin.FixedCols = 1
		Me.Basin.FixedRows = 1
		Me.Basin.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.Basin.FontWidth = 0!
		Me.Basin.FormatString = ""
		Me.Basin.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.Basin.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.Basin.GridLineWidth = CType(1,Short)
		Me.Basin.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.Basin.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.Basin.Location = New System.Drawing.Point(859, 833)
		Me.Basin.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Basin.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.Basin.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.Basin.Name = "Basin"
		Me.Basin.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.Basin.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.Basin.PopupMenuNew = false
		Me.Basin.Redraw = true
		Me.Basin.row = CType(1,Short)
		Me.Basin.RowHeightMin = 0
		Me.Basin.Rows = 2
		Me.Basin.RowSel = CType(1,Short)
		Me.Basin.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
		Me.Basin.ScrollTrack = false
		Me.Basin.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.Basin.SendTo = False
		Me.Basin.Size = New System.Drawing.Size(236, 198)
		Me.Basin.TabIndex = 25
		Me.Basin.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Basin.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Basin.ToolTipText = ""
		Me.Basin.TopRow = CType(1,Short)
		'
		'Modebox
		'
		Me.Modebox.BackColor = System.Drawing.SystemColors.Window
		Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox.ItemHeight = 16
		Me.Modebox.Items.AddRange(New Object(){"Unused", "Locate", "Pick"})
		Me.Modebox.Location = New System.Drawing.Point(439, 354)
		Me.Modebox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Modebox.Name = "Modebox"
		Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox.Size = New System.Drawing.Size(57, 18)
		Me.Modebox.TabIndex = 6
		Me.Modebox.TabStop = False
		Me.Modebox.Visible = False
		'
		'Modebox1
		'
		Me.Modebox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.Modebox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modebox1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox1.ItemHeight = 16
		Me.Modebox1.Items.AddRange(New Object(){"Unused", "Locate", "Pick"})
		Me.Modebox1.Location = New System.Drawing.Point(21, 478)
		Me.Modebox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Modebox1.Name = "Modebox1"
		Me.Modebox1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox1.Size = New System.Drawing.Size(62, 50)
		Me.Modebox1.TabIndex = 16
		Me.Modebox1.TabStop = False
		Me.Modebox1.Visible = False
		'
		'HScroll1
		'
		Me.HScroll1.Cursor = System.Windows.Forms.Cursors.Default
		Me.HScroll1.Location = New System.Drawing.Point(1, 354)
		Me.HScroll1.Maximum = 109
		Me.HScroll1.Minimum = -100
		Me.HScroll1.Name = "HScroll1"
		Me.HScroll1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HScroll1.Size = New System.Drawing.Size(520, 17)
		Me.HScroll1.TabIndex = 5
		Me.HScroll1.TabStop = True
		'
		'VScroll1
		'
		Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
		Me.VScroll1.Location = New System.Drawing.Point(536, 68)
		Me.VScroll1.Maximum = 109
		Me.VScroll1.Minimum = -100
		Me.VScroll1.Name = "VScroll1"
		Me.VScroll1.Size = New System.Drawing.Size(17, 346)
		Me.VScroll1.TabIndex = 7
		Me.VScroll1.TabStop = True
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Menu
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Location = New System.Drawing.Point(517, 325)
		Me.Picture1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(23, 22)
		Me.Picture1.TabIndex = 0
		Me.Picture1.TabStop = False
		'
		'Buttons1
		'
		Me.Buttons1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Buttons1.Controls.Add(Me.Toolbar2)
		Me.Buttons1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Buttons1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Buttons1.Location = New System.Drawing.Point(93, 473)
		Me.Buttons1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Buttons1.Name = "Buttons1"
		Me.Buttons1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Buttons1.Size = New System.Drawing.Size(37, 162)
		Me.Buttons1.TabIndex = 17
		'
		'Toolbar2
		'
		Me.Toolbar2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.Toolbar2.Dock = System.Windows.Forms.DockStyle.Left
		Me.Toolbar2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.Toolbar2.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.Toolbar2.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me._Toolbar2_Button1, Me._Toolbar2_Button2, Me._Toolbar2_Button4, Me._Toolbar2_Button3, Me._Toolbar2_Button5})
		Me.Toolbar2.Location = New System.Drawing.Point(0, 0)
		Me.Toolbar2.Name = "Toolbar2"
		Me.Toolbar2.Size = New System.Drawing.Size(30, 162)
		Me.Toolbar2.TabIndex = 0
		'
		'_Toolbar2_Button1
		'
		Me._Toolbar2_Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me._Toolbar2_Button1.Image = CType(resources.GetObject("_Toolbar2_Button1.Image"),System.Drawing.Image)
		Me._Toolbar2_Button1.Name = "_Toolbar2_Button1"
		Me._Toolbar2_Button1.Size = New System.Drawing.Size(27, 24)
		Me._Toolbar2_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar2_Button1.ToolTipText = "Erase current section"
		'
		'_Toolbar2_Button2
		'
		Me._Toolbar2_Button2.ImageIndex = -1
		Me._Toolbar2_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar2_Button2.Name = "_Toolbar2_Button2"
		Me._Toolbar2_Button2.Size = New System.Drawing.Size(27, 20)
		Me._Toolbar2_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar2_Button2.ToolTipText = "Get data from general project"
		'
		'_Toolbar2_Button4
		'
		Me._Toolbar2_Button4.AutoSize = false
		Me._Toolbar2_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar2_Button4.Name = "_Toolbar2_Button4"
		Me._Toolbar2_Button4.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar2_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar2_Button4.ToolTipText = "Copy current table to clipboard"
		'
		'_Toolbar2_Button3
		'
		Me._Toolbar2_Button3.AutoSize = false
		Me._Toolbar2_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar2_Button3.Name = "_Toolbar2_Button3"
		Me._Toolbar2_Button3.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar2_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar2_Button3.ToolTipText = "Get design data"
		'
		'_Toolbar2_Button5
		'
		Me._Toolbar2_Button5.AutoSize = false
		Me._Toolbar2_Button5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar2_Button5.Name = "_Toolbar2_Button5"
		Me._Toolbar2_Button5.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar2_Button5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar2_Button5.ToolTipText = "Paste from clipboard"
		'
		'FrameVer
		'
		Me.FrameVer.BackColor = System.Drawing.SystemColors.Control
		Me.FrameVer.Controls.Add(Me.Text2)
		Me.FrameVer.Controls.Add(Me.Frame222)
		Me.FrameVer.Controls.Add(Me.Toolbar1)
		Me.FrameVer.Controls.Add(Me.Exitbutton)
		Me.FrameVer.Controls.Add(Me.okbutton)
		Me.FrameVer.Controls.Add(Me.Roadselect)
		Me.FrameVer.Controls.Add(Me.Mode1)
		Me.FrameVer.Controls.Add(Me.To1)
		Me.FrameVer.Controls.Add(Me.From1)
		Me.FrameVer.Controls.Add(Me.rtxtLength)
		Me.FrameVer.Controls.Add(Me.rtxtHeight)
		Me.FrameVer.Controls.Add(Me.Height55)
		Me.FrameVer.Controls.Add(Me.Long11)
		Me.FrameVer.Controls.Add(Me.Label77)
		Me.FrameVer.Controls.Add(Me.Dist1)
		Me.FrameVer.Controls.Add(Me.Label4)
		Me.FrameVer.Controls.Add(Me.Label3)
		Me.FrameVer.Controls.Add(Me.Label1)
		Me.FrameVer.Controls.Add(Me.ShapeContainer2)
		Me.FrameVer.Cursor = System.Windows.Forms.Cursors.Default
		Me.FrameVer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.FrameVer.Location = New System.Drawing.Point(1172, 82)
		Me.FrameVer.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.FrameVer.Name = "FrameVer"
		Me.FrameVer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrameVer.Size = New System.Drawing.Size(237, 378)
		Me.FrameVer.TabIndex = 15
		'
		'Text2
		'
		Me.Text2.AcceptsReturn = true
		Me.Text2.BackColor = System.Drawing.SystemColors.Control
		Me.Text2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text2.Location = New System.Drawing.Point(0, 118)
		Me.Text2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Text2.MaxLength = 0
		Me.Text2.Name = "Text2"
		Me.Text2.ReadOnly = true
		Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text2.Size = New System.Drawing.Size(35, 15)
		Me.Text2.TabIndex = 5
		Me.Text2.Text = "View"
		'
		'Frame222
		'
		Me.Frame222.BackColor = System.Drawing.SystemColors.Control
		Me.Frame222.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame222.Location = New System.Drawing.Point(4, 126)
		Me.Frame222.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Frame222.Name = "Frame222"
		Me.Frame222.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame222.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame222.Size = New System.Drawing.Size(253, 2)
		Me.Frame222.TabIndex = 6
		Me.Frame222.TabStop = false
		'
		'Toolbar1
		'
		Me.Toolbar1.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me._Toolbar1_Button1, Me._Toolbar1_Button2, Me._Toolbar1_Button3, Me._Toolbar1_Button4})
		Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
		Me.Toolbar1.Name = "Toolbar1"
		Me.Toolbar1.Size = New System.Drawing.Size(237, 25)
		Me.Toolbar1.TabIndex = 0
		'
		'_Toolbar1_Button1
		'
		Me._Toolbar1_Button1.AutoSize = false
		Me._Toolbar1_Button1.ImageIndex = -1
		Me._Toolbar1_Button1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar1_Button1.Name = "_Toolbar1_Button1"
		Me._Toolbar1_Button1.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar1_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar1_Button1.ToolTipText = "Init options"
		'
		'_Toolbar1_Button2
		'
		Me._Toolbar1_Button2.AutoSize = false
		Me._Toolbar1_Button2.ImageIndex = -1
		Me._Toolbar1_Button2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar1_Button2.Name = "_Toolbar1_Button2"
		Me._Toolbar1_Button2.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar1_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar1_Button2.ToolTipText = "Update design to cross sections land dev."
		'
		'_Toolbar1_Button3
		'
		Me._Toolbar1_Button3.AutoSize = false
		Me._Toolbar1_Button3.ImageIndex = -1
		Me._Toolbar1_Button3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar1_Button3.Name = "_Toolbar1_Button3"
		Me._Toolbar1_Button3.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar1_Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar1_Button3.ToolTipText = "Land Development data"
		'
		'_Toolbar1_Button4
		'
		Me._Toolbar1_Button4.AutoSize = false
		Me._Toolbar1_Button4.ImageIndex = -1
		Me._Toolbar1_Button4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me._Toolbar1_Button4.Name = "_Toolbar1_Button4"
		Me._Toolbar1_Button4.Size = New System.Drawing.Size(24, 22)
		Me._Toolbar1_Button4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me._Toolbar1_Button4.ToolTipText = "Walls Options"
		'
		'Exitbutton
		'
		Me.Exitbutton.BackColor = System.Drawing.SystemColors.Control
		Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.Exitbutton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,CType(177,Byte))
		Me.Exitbutton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Exitbutton.Location = New System.Drawing.Point(127, 325)
		Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Exitbutton.Name = "Exitbutton"
		Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
		Me.Exitbutton.TabIndex = 18
		Me.Exitbutton.Text = "Close"
		Me.Exitbutton.UseVisualStyleBackColor = false
		'
		'okbutton
		'
		Me.okbutton.BackColor = System.Drawing.SystemColors.Control
		Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.okbutton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,CType(177,Byte))
		Me.okbutton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.okbutton.Location = New System.Drawing.Point(28, 325)
		Me.okbutton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.okbutton.Name = "okbutton"
		Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton.Size = New System.Drawing.Size(89, 26)
		Me.okbutton.TabIndex = 17
		Me.okbutton.Text = "Apply"
		Me.okbutton.UseVisualStyleBackColor = false
		'
		'Roadselect
		'
		Me.Roadselect.BackColor = System.Drawing.SystemColors.Window
		Me.Roadselect.Cursor = System.Windows.Forms.Cursors.Default
		Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Roadselect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Roadselect.Location = New System.Drawing.Point(65, 5)
		Me.Roadselect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Roadselect.Name = "Roadselect"
		Me.Roadselect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Roadselect.Size = New System.Drawing.Size(161, 24)
		Me.Roadselect.TabIndex = 2
		'
		'Mode1
		'
		Me.Mode1.BackColor = System.Drawing.SystemColors.Window
		Me.Mode1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Mode1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Mode1.Enabled = false
		Me.Mode1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Mode1.Items.AddRange(New Object(){"Wall dimensions", "Left wall ", "Right wall"})
		Me.Mode1.Location = New System.Drawing.Point(99, 59)
		Me.Mode1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Mode1.Name = "Mode1"
		Me.Mode1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Mode1.Size = New System.Drawing.Size(151, 24)
		Me.Mode1.TabIndex = 4
		Me.Mode1.Visible = false
		'
		'To1
		'
		Me.To1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.To1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.To1.Location = New System.Drawing.Point(164, 162)
		Me.To1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.To1.Name = "To1"
		Me.To1.Size = New System.Drawing.Size(61, 22)
		Me.To1.TabIndex = 14
		'
		'From1
		'
		Me.From1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.From1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.From1.Location = New System.Drawing.Point(52, 162)
		Me.From1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.From1.Name = "From1"
		Me.From1.Size = New System.Drawing.Size(61, 22)
		Me.From1.TabIndex = 12
		Me.From1.Text = "0"
		'
		'rtxtLength
		'
		Me.rtxtLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.rtxtLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.rtxtLength.Location = New System.Drawing.Point(164, 138)
		Me.rtxtLength.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.rtxtLength.Name = "rtxtLength"
		Me.rtxtLength.Size = New System.Drawing.Size(61, 22)
		Me.rtxtLength.TabIndex = 10
		'
		'rtxtHeight
		'
		Me.rtxtHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
		Me.rtxtHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.rtxtHeight.Location = New System.Drawing.Point(52, 138)
		Me.rtxtHeight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.rtxtHeight.Name = "rtxtHeight"
		Me.rtxtHeight.Size = New System.Drawing.Size(61, 22)
		Me.rtxtHeight.TabIndex = 8
		Me.rtxtHeight.Text = "0"
		'
		'Height55
		'
		Me.Height55.AutoSize = true
		Me.Height55.BackColor = System.Drawing.SystemColors.Control
		Me.Height55.Cursor = System.Windows.Forms.Cursors.Default
		Me.Height55.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Height55.Location = New System.Drawing.Point(0, 138)
		Me.Height55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Height55.Name = "Height55"
		Me.Height55.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Height55.Size = New System.Drawing.Size(57, 17)
		Me.Height55.TabIndex = 7
		Me.Height55.Text = "Height: "
		Me.Height55.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Long11
		'
		Me.Long11.AutoSize = true
		Me.Long11.BackColor = System.Drawing.SystemColors.Control
		Me.Long11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Long11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Long11.Location = New System.Drawing.Point(115, 138)
		Me.Long11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Long11.Name = "Long11"
		Me.Long11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Long11.Size = New System.Drawing.Size(56, 17)
		Me.Long11.TabIndex = 9
		Me.Long11.Text = "Length:"
		Me.Long11.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label77
		'
		Me.Label77.BackColor = System.Drawing.SystemColors.Control
		Me.Label77.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label77.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label77.Location = New System.Drawing.Point(0, 187)
		Me.Label77.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label77.Name = "Label77"
		Me.Label77.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label77.Size = New System.Drawing.Size(87, 17)
		Me.Label77.TabIndex = 15
		Me.Label77.Text = "Total range:"
		'
		'Dist1
		'
		Me.Dist1.BackColor = System.Drawing.SystemColors.Menu
		Me.Dist1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Dist1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Dist1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Dist1.Location = New System.Drawing.Point(139, 187)
		Me.Dist1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Dist1.Name = "Dist1"
		Me.Dist1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Dist1.Size = New System.Drawing.Size(86, 18)
		Me.Dist1.TabIndex = 16
		'
		'Label4
		'
		Me.Label4.AutoSize = true
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(115, 166)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(29, 17)
		Me.Label4.TabIndex = 13
		Me.Label4.Text = "To:"
		'
		'Label3
		'
		Me.Label3.AutoSize = true
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(0, 166)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(48, 17)
		Me.Label3.TabIndex = 11
		Me.Label3.Text = "From: "
		'
		'Label1
		'
		Me.Label1.AutoSize = true
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(0, 25)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(39, 17)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Wall:"
		'
		'Elevations
		'
		Me.Elevations.AddRow = true
		Me.Elevations.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.Elevations.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.Elevations.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderSingle
		Me.Elevations.CellBackColor = System.Drawing.Color.Black
		Me.Elevations.CellForeColor = System.Drawing.Color.Black
		Me.Elevations.Change = false
		Me.Elevations.col = CType(1,Short)
		Me.Elevations.Cols = 2
		Me.Elevations.ColSel = CType(1,Short)
		Me.Elevations.isDelete = false
		Me.Elevations.DeleteFormat = ""
		Me.Elevations.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.Elevations.FixedCols = 1
		Me.Elevations.FixedRows = 1
		Me.Elevations.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.Elevations.FontWidth = 0!
		Me.Elevations.FormatString = ""
		Me.Elevations.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.Elevations.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.Elevations.GridLineWidth = CType(1,Short)
		Me.Elevations.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.Elevations.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.Elevations.Location = New System.Drawing.Point(615, 641)
		Me.Elevations.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Elevations.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.Elevations.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.Elevations.Name = "Elevations"
		Me.Elevations.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.Elevations.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.Elevations.PopupMenuNew = false
		Me.Elevations.Redraw = true
		Me.Elevations.row = CType(1,Short)
		Me.Elevations.RowHeightMin = 0
		Me.Elevations.Rows = 2
		Me.Elevations.RowSel = CType(1,Short)
		Me.Elevations.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
		Me.Elevations.ScrollTrack = false
		Me.Elevations.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.Elevations.SendTo = False
		Me.Elevations.Size = New System.Drawing.Size(236, 198)
		Me.Elevations.TabIndex = 21
		Me.Elevations.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Elevations.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Elevations.ToolTipText = ""
		Me.Elevations.TopRow = CType(1,Short)
		'
		'Pic
		'
		Me.Pic.Enabled = true
		Me.Pic.Location = New System.Drawing.Point(0, 40)
		Me.Pic.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Pic.Name = "Pic"
		Me.Pic.OcxState = CType(resources.GetObject("Pic.OcxState"),System.Windows.Forms.AxHost.State)
		Me.Pic.Size = New System.Drawing.Size(730, 497)
		Me.Pic.TabIndex = 4
		'
		'ToolFrame
		'
		Me.ToolFrame.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.ToolFrame.Controls.Add(Me.CommandBars1)
		Me.ToolFrame.Controls.Add(Me.ShapeContainer3)
		Me.ToolFrame.Cursor = System.Windows.Forms.Cursors.Default
		Me.ToolFrame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ToolFrame.Location = New System.Drawing.Point(43, 0)
		Me.ToolFrame.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.ToolFrame.Name = "ToolFrame"
		Me.ToolFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ToolFrame.Size = New System.Drawing.Size(591, 46)
		Me.ToolFrame.TabIndex = 1
		'
		'CommandBars1
		'
		Me.CommandBars1.Enabled = true
		Me.CommandBars1.Location = New System.Drawing.Point(17, 11)
		Me.CommandBars1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.CommandBars1.Name = "CommandBars1"
		Me.CommandBars1.OcxState = CType(resources.GetObject("CommandBars1.OcxState"),System.Windows.Forms.AxHost.State)
		Me.CommandBars1.Size = New System.Drawing.Size(24, 24)
		Me.CommandBars1.TabIndex = 1
		'
		'Dimen
		'
		Me.Dimen.AddRow = true
		Me.Dimen.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
		Me.Dimen.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
		Me.Dimen.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
		Me.Dimen.CellBackColor = System.Drawing.Color.Black
		Me.Dimen.CellForeColor = System.Drawing.Color.Black
		Me.Dimen.Change = false
		Me.Dimen.col = CType(1,Short)
		Me.Dimen.Cols = 5
		Me.Dimen.ColSel = CType(1,Short)
		Me.Dimen.isDelete = false
		Me.Dimen.DeleteFormat = ""
		Me.Dimen.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
		Me.Dimen.FixedCols = 1
		Me.Dimen.FixedRows = 1
		Me.Dimen.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
		Me.Dimen.FontWidth = 0!
		Me.Dimen.FormatString = "<                     |<Fill zone                                 |<Cut zone                          |"
		Me.Dimen.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
		Me.Dimen.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
		Me.Dimen.GridLineWidth = CType(1,Short)
		Me.Dimen.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
		Me.Dimen.Language = CType(0,SDFGrid.SDFlexGrid.LangFormat)
		Me.Dimen.Location = New System.Drawing.Point(1045, 630)
		Me.Dimen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Dimen.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
		Me.Dimen.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
		Me.Dimen.Name = "Dimen"
		Me.Dimen.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
		Me.Dimen.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
		Me.Dimen.PopupMenuNew = false
		Me.Dimen.Redraw = true
		Me.Dimen.row = CType(1,Short)
		Me.Dimen.RowHeightMin = 0
		Me.Dimen.Rows = 11
		Me.Dimen.RowSel = CType(1,Short)
		Me.Dimen.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarNone
		Me.Dimen.ScrollTrack = false
		Me.Dimen.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
		Me.Dimen.SendTo = False
		Me.Dimen.Size = New System.Drawing.Size(355, 209)
		Me.Dimen.TabIndex = 22
		Me.Dimen.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Dimen.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
		Me.Dimen.ToolTipText = ""
		Me.Dimen.TopRow = CType(1,Short)
		'
		'CommandBarV
		'
		Me.CommandBarV.Enabled = true
		Me.CommandBarV.Location = New System.Drawing.Point(0, 0)
		Me.CommandBarV.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.CommandBarV.Name = "CommandBarV"
		Me.CommandBarV.OcxState = CType(resources.GetObject("CommandBarV.OcxState"),System.Windows.Forms.AxHost.State)
		Me.CommandBarV.Size = New System.Drawing.Size(24, 24)
		Me.CommandBarV.TabIndex = 0
		'
		'station3
		'
		Me.station3.BackColor = System.Drawing.SystemColors.Control
		Me.station3.Cursor = System.Windows.Forms.Cursors.Default
		Me.station3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.station3.Location = New System.Drawing.Point(992, 187)
		Me.station3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.station3.Name = "station3"
		Me.station3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.station3.Size = New System.Drawing.Size(65, 31)
		Me.station3.TabIndex = 8
		Me.station3.Visible = false
		'
		'Name1
		'
		Me.Name1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(192,Byte),Integer))
		Me.Name1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Name1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Name1.Location = New System.Drawing.Point(565, 473)
		Me.Name1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Name1.Name = "Name1"
		Me.Name1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Name1.Size = New System.Drawing.Size(49, 21)
		Me.Name1.TabIndex = 18
		'
		'CurrentRow
		'
		Me.CurrentRow.BackColor = System.Drawing.SystemColors.Control
		Me.CurrentRow.Cursor = System.Windows.Forms.Cursors.Default
		Me.CurrentRow.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CurrentRow.Location = New System.Drawing.Point(768, 217)
		Me.CurrentRow.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.CurrentRow.Name = "CurrentRow"
		Me.CurrentRow.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CurrentRow.Size = New System.Drawing.Size(97, 21)
		Me.CurrentRow.TabIndex = 9
		Me.CurrentRow.Visible = false
		'
		'station2
		'
		Me.station2.BackColor = System.Drawing.SystemColors.Control
		Me.station2.Cursor = System.Windows.Forms.Cursors.Default
		Me.station2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.station2.Location = New System.Drawing.Point(725, 39)
		Me.station2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.station2.Name = "station2"
		Me.station2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.station2.Size = New System.Drawing.Size(65, 31)
		Me.station2.TabIndex = 3
		Me.station2.Visible = false
		'
		'imlToolbarIcons4
		'
		Me.imlToolbarIcons4.Enabled = true
		Me.imlToolbarIcons4.Location = New System.Drawing.Point(900, 312)
		Me.imlToolbarIcons4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.imlToolbarIcons4.Name = "imlToolbarIcons4"
		Me.imlToolbarIcons4.OcxState = CType(resources.GetObject("imlToolbarIcons4.OcxState"),System.Windows.Forms.AxHost.State)
		Me.imlToolbarIcons4.Size = New System.Drawing.Size(24, 24)
		Me.imlToolbarIcons4.TabIndex = 10
		'
		'Dimensions_frm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 16!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45,Byte),Integer), CType(CType(45,Byte),Integer), CType(CType(48,Byte),Integer))
		Me.ClientSize = New System.Drawing.Size(1769, 922)
		Me.Controls.Add(Me.imlToolbarIcons4)
		Me.Controls.Add(Me.FrameDimen)
		Me.Controls.Add(Me.Wdata1)
		Me.Controls.Add(Me.CoordCrossFrame)
		Me.Controls.Add(Me.combo_topo)
		Me.Controls.Add(Me.ModePick)
		Me.Controls.Add(Me.Exist)
		Me.Controls.Add(Me.Wdata)
		Me.Controls.Add(Me.Basin)
		Me.Controls.Add(Me.Modedx)
		Me.Controls.Add(Me.Modebox)
		Me.Controls.Add(Me.Modebox1)
		Me.Controls.Add(Me.HScroll1)
		Me.Controls.Add(Me.VScroll1)
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.Buttons1)
		Me.Controls.Add(Me.FrameVer)
		Me.Controls.Add(Me.Elevations)
		Me.Controls.Add(Me.Pic)
		Me.Controls.Add(Me.ToolFrame)
		Me.Controls.Add(Me.Dimen)
		Me.Controls.Add(Me.CommandBarV)
		Me.Controls.Add(Me.station3)
		Me.Controls.Add(Me.Name1)
		Me.Controls.Add(Me.Elevation1)
		Me.Controls.Add(Me.CurrentRow)
		Me.Controls.Add(Me.station2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(- 7, 100)
		Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Name = "Dimensions_frm"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Walls-Vertical"
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Me.FrameDimen.ResumeLayout(false)
		Me.FrameDimen.PerformLayout
		Me.Picture2.ResumeLayout(false)
		Me.Toolbar3.ResumeLayout(false)
		Me.Toolbar3.PerformLayout
		Me.Wdata1.ResumeLayout(false)
		Me.CoordCrossFrame.ResumeLayout(false)
		CType(Me.Picture1,System.ComponentModel.ISupportInitialize).EndInit
		Me.Buttons1.ResumeLayout(false)
		Me.Buttons1.PerformLayout
		Me.Toolbar2.ResumeLayout(false)
		Me.Toolbar2.PerformLayout
		Me.FrameVer.ResumeLayout(false)
		Me.FrameVer.PerformLayout
		Me.Toolbar1.ResumeLayout(false)
		Me.Toolbar1.PerformLayout
		CType(Me.Pic,System.ComponentModel.ISupportInitialize).EndInit
		Me.ToolFrame.ResumeLayout(false)
		CType(Me.CommandBars1,System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.CommandBarV,System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.imlToolbarIcons4,System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)

	End Sub
#End Region 
End Class

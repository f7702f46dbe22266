Partial Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PipesSectionsAcad_frm))
        Me.cmType = New System.Windows.Forms.ComboBox()
        Me.Frame6 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.combo_topo = New System.Windows.Forms.ComboBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Buttons1 = New System.Windows.Forms.Panel()
        Me.Toolbar_Vertical_Right = New ExtensionsUI.ToolStripEx()
        Me.D = New System.Windows.Forms.ToolStripButton()
        Me.S = New System.Windows.Forms.ToolStripButton()
        Me.KeepSlopeMH = New System.Windows.Forms.ToolStripButton()
        Me.DhBottom = New System.Windows.Forms.ToolStripButton()
        Me.btnSleeves = New System.Windows.Forms.ToolStripButton()
        Me.EraseRight = New System.Windows.Forms.ToolStripButton()
        Me.CommandBarsPipes = New AxXtremeCommandBars.AxCommandBars()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.cmbMaterials = New System.Windows.Forms.ComboBox()
        Me.fr2 = New System.Windows.Forms.Panel()
        Me.listtopo = New SDFGrid.SDFlexGrid()
        Me.listmanholes = New SDFGrid.SDFlexGrid()
        Me.listcables = New SDFGrid.SDFlexGrid()
        Me.listdesign = New SDFGrid.SDFlexGrid()
        Me.CtlAutoCAD1 = New AutoCADControl.ctlAutoCAD()
        Me.panelBottom = New System.Windows.Forms.Panel()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.toolbarVerticalLeft = New ExtensionsUI.ToolStripEx()
        Me.ToD = New System.Windows.Forms.ToolStripButton()
        Me.GetT = New System.Windows.Forms.ToolStripButton()
        Me.GetD = New System.Windows.Forms.ToolStripButton()
        Me.EraseLeft = New System.Windows.Forms.ToolStripButton()
        Me.AutocadSendMessageTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AutocadLoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListPipesUp = New AxXtremeCommandBars.AxImageManager()
        Me.ProgressBarPanel = New System.Windows.Forms.Panel()
        Me.ProgressBarPipesSections = New System.Windows.Forms.ProgressBar()
        Me.panelRight = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label = New System.Windows.Forms.Label()
        Me.Picture1 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.keepslopes = New System.Windows.Forms.RadioButton()
        Me.keepil = New System.Windows.Forms.RadioButton()
        Me.Frame3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txbScaleLength = New ExtensionsUI.TextBoxEx()
        Me.txbScaleHeight = New ExtensionsUI.TextBoxEx()
        Me.Height55 = New System.Windows.Forms.Label()
        Me.Long11 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.labeltype = New System.Windows.Forms.Label()
        Me.Tool_VerticalLeft = New ExtensionsUI.ToolStripEx()
        Me.Load = New System.Windows.Forms.ToolStripButton()
        Me.Save = New System.Windows.Forms.ToolStripButton()
        Me.Dh = New System.Windows.Forms.ToolStripButton()
        Me.GetTAll = New System.Windows.Forms.ToolStripButton()
        Me.GetDAll = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.polyline = New System.Windows.Forms.ToolStripButton()
        Me.btnPipeDivision = New System.Windows.Forms.ToolStripButton()
        Me.SmoothAll = New System.Windows.Forms.CheckBox()
        Me.Valvesmanual = New System.Windows.Forms.CheckBox()
        Me.Picture3 = New System.Windows.Forms.Panel()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Picture2 = New System.Windows.Forms.Panel()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Dist = New ExtensionsUI.TextBoxEx()
        Me.Frame5 = New System.Windows.Forms.Panel()
        Me.cmbPipelineName = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame6.SuspendLayout()
        Me.Buttons1.SuspendLayout()
        Me.Toolbar_Vertical_Right.SuspendLayout()
        CType(Me.CommandBarsPipes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBottom.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.toolbarVerticalLeft.SuspendLayout()
        CType(Me.ImageListPipesUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProgressBarPanel.SuspendLayout()
        Me.panelRight.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.Tool_VerticalLeft.SuspendLayout()
        Me.Picture3.SuspendLayout()
        Me.Picture2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmType
        '
        Me.cmType.BackColor = System.Drawing.SystemColors.Window
        Me.cmType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmType.Items.AddRange(New Object() {"KA", "SA"})
        Me.cmType.Location = New System.Drawing.Point(1706, 476)
        Me.cmType.Margin = New System.Windows.Forms.Padding(6)
        Me.cmType.Name = "cmType"
        Me.cmType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmType.Size = New System.Drawing.Size(157, 32)
        Me.cmType.TabIndex = 49
        Me.cmType.Visible = False
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Frame6.Controls.Add(Me.Label2)
        Me.Frame6.Controls.Add(Me.combo_topo)
        Me.Frame6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame6.ForeColor = System.Drawing.Color.White
        Me.Frame6.Location = New System.Drawing.Point(138, 0)
        Me.Frame6.Margin = New System.Windows.Forms.Padding(6)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(385, 48)
        Me.Frame6.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(138, 32)
        Me.Label2.TabIndex = 187
        Me.Label2.Text = "Ground level"
        '
        'combo_topo
        '
        Me.combo_topo.BackColor = System.Drawing.SystemColors.Window
        Me.combo_topo.Cursor = System.Windows.Forms.Cursors.Default
        Me.combo_topo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo_topo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.combo_topo.Items.AddRange(New Object() {"Existing", "Design"})
        Me.combo_topo.Location = New System.Drawing.Point(147, 6)
        Me.combo_topo.Margin = New System.Windows.Forms.Padding(6)
        Me.combo_topo.Name = "combo_topo"
        Me.combo_topo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.combo_topo.Size = New System.Drawing.Size(235, 32)
        Me.combo_topo.TabIndex = 27
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Buttons1
        '
        Me.Buttons1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Buttons1.Controls.Add(Me.Toolbar_Vertical_Right)
        Me.Buttons1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Buttons1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Buttons1.Location = New System.Drawing.Point(660, 75)
        Me.Buttons1.Margin = New System.Windows.Forms.Padding(6)
        Me.Buttons1.Name = "Buttons1"
        Me.Buttons1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Buttons1.Size = New System.Drawing.Size(45, 255)
        Me.Buttons1.TabIndex = 53
        '
        'Toolbar_Vertical_Right
        '
        Me.Toolbar_Vertical_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar_Vertical_Right.Dock = System.Windows.Forms.DockStyle.Left
        Me.Toolbar_Vertical_Right.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar_Vertical_Right.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar_Vertical_Right.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.D, Me.S, Me.KeepSlopeMH, Me.DhBottom, Me.btnSleeves, Me.EraseRight})
        Me.Toolbar_Vertical_Right.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar_Vertical_Right.Name = "Toolbar_Vertical_Right"
        Me.Toolbar_Vertical_Right.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar_Vertical_Right.Size = New System.Drawing.Size(43, 255)
        Me.Toolbar_Vertical_Right.TabIndex = 57
        '
        'D
        '
        Me.D.Image = CType(resources.GetObject("D.Image"), System.Drawing.Image)
        Me.D.Name = "D"
        Me.D.Size = New System.Drawing.Size(36, 24)
        Me.D.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.D.ToolTipText = "Auto Design"
        '
        'S
        '
        Me.S.Image = CType(resources.GetObject("S.Image"), System.Drawing.Image)
        Me.S.Name = "S"
        Me.S.Size = New System.Drawing.Size(36, 24)
        Me.S.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.S.ToolTipText = "Size"
        '
        'KeepSlopeMH
        '
        Me.KeepSlopeMH.Image = CType(resources.GetObject("KeepSlopeMH.Image"), System.Drawing.Image)
        Me.KeepSlopeMH.Name = "KeepSlopeMH"
        Me.KeepSlopeMH.Size = New System.Drawing.Size(36, 24)
        Me.KeepSlopeMH.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.KeepSlopeMH.ToolTipText = "Calculate drops according to slopes inside manholes"
        '
        'DhBottom
        '
        Me.DhBottom.Image = CType(resources.GetObject("DhBottom.Image"), System.Drawing.Image)
        Me.DhBottom.Name = "DhBottom"
        Me.DhBottom.Size = New System.Drawing.Size(36, 24)
        Me.DhBottom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DhBottom.ToolTipText = "Add dH to  Design"
        Me.DhBottom.Visible = False
        '
        'btnSleeves
        '
        Me.btnSleeves.Image = CType(resources.GetObject("btnSleeves.Image"), System.Drawing.Image)
        Me.btnSleeves.Name = "btnSleeves"
        Me.btnSleeves.Size = New System.Drawing.Size(36, 24)
        Me.btnSleeves.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSleeves.ToolTipText = "Add sleeves"
        '
        'EraseRight
        '
        Me.EraseRight.Image = CType(resources.GetObject("EraseRight.Image"), System.Drawing.Image)
        Me.EraseRight.Name = "EraseRight"
        Me.EraseRight.Size = New System.Drawing.Size(36, 24)
        Me.EraseRight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EraseRight.ToolTipText = "Delete all manholes"
        '
        'CommandBarsPipes
        '
        Me.CommandBarsPipes.Enabled = True
        Me.CommandBarsPipes.Location = New System.Drawing.Point(1106, 264)
        Me.CommandBarsPipes.Margin = New System.Windows.Forms.Padding(6)
        Me.CommandBarsPipes.Name = "CommandBarsPipes"
        Me.CommandBarsPipes.OcxState = CType(resources.GetObject("CommandBarsPipes.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CommandBarsPipes.Size = New System.Drawing.Size(24, 24)
        Me.CommandBarsPipes.TabIndex = 50
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(715, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(165, 32)
        Me.Label1.TabIndex = 185
        Me.Label1.Text = "Manhole's details"
        '
        'cmbDevice
        '
        Me.cmbDevice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDevice.Location = New System.Drawing.Point(1642, 375)
        Me.cmbDevice.Margin = New System.Windows.Forms.Padding(6)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDevice.Size = New System.Drawing.Size(180, 32)
        Me.cmbDevice.TabIndex = 46
        Me.cmbDevice.Visible = False
        '
        'cmbMaterials
        '
        Me.cmbMaterials.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMaterials.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMaterials.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbMaterials.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMaterials.Location = New System.Drawing.Point(1591, 627)
        Me.cmbMaterials.Margin = New System.Windows.Forms.Padding(6)
        Me.cmbMaterials.Name = "cmbMaterials"
        Me.cmbMaterials.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMaterials.Size = New System.Drawing.Size(180, 32)
        Me.cmbMaterials.TabIndex = 47
        Me.cmbMaterials.Visible = False
        '
        'fr2
        '
        Me.fr2.BackColor = System.Drawing.SystemColors.Control
        Me.fr2.Cursor = System.Windows.Forms.Cursors.Default
        Me.fr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fr2.Location = New System.Drawing.Point(1682, 544)
        Me.fr2.Margin = New System.Windows.Forms.Padding(6)
        Me.fr2.Name = "fr2"
        Me.fr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fr2.Size = New System.Drawing.Size(183, 38)
        Me.fr2.TabIndex = 45
        Me.fr2.Visible = False
        '
        'listtopo
        '
        Me.listtopo.AddRow = True
        Me.listtopo.AllowUserResizing = CType(MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth, MSFlexGridLib.AllowUserResizeSettings)
        Me.listtopo.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listtopo.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listtopo.CellBackColor = System.Drawing.Color.Black
        Me.listtopo.CellForeColor = System.Drawing.Color.Black
        Me.listtopo.CellFormatCols = ""
        Me.listtopo.CellFormatMask = ""
        Me.listtopo.Change = False
        Me.listtopo.col = CType(0, Short)
        Me.listtopo.Cols = 3
        Me.listtopo.ColSel = CType(0, Short)
        Me.listtopo.DeleteFormat = ""
        Me.listtopo.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listtopo.FixedCols = 0
        Me.listtopo.FixedRows = 1
        Me.listtopo.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listtopo.FontWidth = 0!
        Me.listtopo.FormatString = "<St.              |<Distance           |<Elev.               "
        Me.listtopo.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listtopo.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listtopo.GridLineWidth = CType(1, Short)
        Me.listtopo.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listtopo.isDelete = False
        Me.listtopo.isDeleteRowRaiseEvent = False
        Me.listtopo.isInsertRowRaiseEvent = False
        Me.listtopo.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.listtopo.Location = New System.Drawing.Point(138, 75)
        Me.listtopo.Margin = New System.Windows.Forms.Padding(6)
        Me.listtopo.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listtopo.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listtopo.Name = "listtopo"
        Me.listtopo.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listtopo.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listtopo.PopupMenuNew = False
        Me.listtopo.Redraw = True
        Me.listtopo.row = CType(1, Short)
        Me.listtopo.RowHeightMin = 0
        Me.listtopo.Rows = 2
        Me.listtopo.RowSel = CType(1, Short)
        Me.listtopo.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listtopo.ScrollTrack = False
        Me.listtopo.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listtopo.SendTo = False
        Me.listtopo.Size = New System.Drawing.Size(385, 258)
        Me.listtopo.TabIndex = 6
        Me.listtopo.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listtopo.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listtopo.ToolTipText = ""
        Me.listtopo.TopRow = CType(1, Short)
        Me.listtopo.UserCellFormat = False
        '
        'listmanholes
        '
        Me.listmanholes.AddRow = True
        Me.listmanholes.AllowUserResizing = CType(MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth, MSFlexGridLib.AllowUserResizeSettings)
        Me.listmanholes.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listmanholes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listmanholes.CellBackColor = System.Drawing.Color.Black
        Me.listmanholes.CellForeColor = System.Drawing.Color.Black
        Me.listmanholes.CellFormatCols = "2|3|4|5|6|7|"
        Me.listmanholes.CellFormatMask = "0.00"
        Me.listmanholes.Change = False
        Me.listmanholes.col = CType(0, Short)
        Me.listmanholes.Cols = 23
        Me.listmanholes.ColSel = CType(0, Short)
        Me.listmanholes.DeleteFormat = ""
        Me.listmanholes.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listmanholes.FixedCols = 0
        Me.listmanholes.FixedRows = 1
        Me.listmanholes.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listmanholes.FontWidth = 0!
        Me.listmanholes.FormatString = resources.GetString("listmanholes.FormatString")
        Me.listmanholes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listmanholes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listmanholes.GridLineWidth = CType(1, Short)
        Me.listmanholes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listmanholes.isDelete = False
        Me.listmanholes.isDeleteRowRaiseEvent = True
        Me.listmanholes.isInsertRowRaiseEvent = True
        Me.listmanholes.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.listmanholes.Location = New System.Drawing.Point(715, 75)
        Me.listmanholes.Margin = New System.Windows.Forms.Padding(6)
        Me.listmanholes.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listmanholes.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listmanholes.Name = "listmanholes"
        Me.listmanholes.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listmanholes.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listmanholes.PopupMenuNew = False
        Me.listmanholes.Redraw = True
        Me.listmanholes.row = CType(1, Short)
        Me.listmanholes.RowHeightMin = 0
        Me.listmanholes.Rows = 2
        Me.listmanholes.RowSel = CType(1, Short)
        Me.listmanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listmanholes.ScrollTrack = False
        Me.listmanholes.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listmanholes.SendTo = False
        Me.listmanholes.Size = New System.Drawing.Size(1749, 258)
        Me.listmanholes.TabIndex = 7
        Me.listmanholes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.ToolTipText = ""
        Me.listmanholes.TopRow = CType(1, Short)
        Me.listmanholes.UserCellFormat = True
        '
        'listcables
        '
        Me.listcables.AddRow = True
        Me.listcables.AllowUserResizing = CType(MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth, MSFlexGridLib.AllowUserResizeSettings)
        Me.listcables.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listcables.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listcables.CellBackColor = System.Drawing.Color.Black
        Me.listcables.CellForeColor = System.Drawing.Color.Black
        Me.listcables.CellFormatCols = ""
        Me.listcables.CellFormatMask = ""
        Me.listcables.Change = False
        Me.listcables.col = CType(0, Short)
        Me.listcables.Cols = 16
        Me.listcables.ColSel = CType(0, Short)
        Me.listcables.DeleteFormat = ""
        Me.listcables.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listcables.FixedCols = 0
        Me.listcables.FixedRows = 1
        Me.listcables.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listcables.FontWidth = 0!
        Me.listcables.FormatString = "<  |<Man.  |<St.               |<Distance         |<Elevation      |<Depth       |<Groun" & _
    "d         |<Number     |<Diameter          |<x       |<y   |<height  |<coor  |<Type" & _
    " |<Length  |<Width        "
        Me.listcables.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listcables.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listcables.GridLineWidth = CType(1, Short)
        Me.listcables.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listcables.isDelete = False
        Me.listcables.isDeleteRowRaiseEvent = False
        Me.listcables.isInsertRowRaiseEvent = False
        Me.listcables.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.listcables.Location = New System.Drawing.Point(715, 75)
        Me.listcables.Margin = New System.Windows.Forms.Padding(6)
        Me.listcables.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listcables.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listcables.Name = "listcables"
        Me.listcables.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listcables.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listcables.PopupMenuNew = False
        Me.listcables.Redraw = True
        Me.listcables.row = CType(1, Short)
        Me.listcables.RowHeightMin = 0
        Me.listcables.Rows = 2
        Me.listcables.RowSel = CType(1, Short)
        Me.listcables.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listcables.ScrollTrack = False
        Me.listcables.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listcables.SendTo = False
        Me.listcables.Size = New System.Drawing.Size(1220, 258)
        Me.listcables.TabIndex = 9
        Me.listcables.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listcables.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listcables.ToolTipText = ""
        Me.listcables.TopRow = CType(1, Short)
        Me.listcables.UserCellFormat = False
        Me.listcables.Visible = False
        '
        'listdesign
        '
        Me.listdesign.AddRow = True
        Me.listdesign.AllowUserResizing = CType(MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth, MSFlexGridLib.AllowUserResizeSettings)
        Me.listdesign.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listdesign.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listdesign.CellBackColor = System.Drawing.Color.Black
        Me.listdesign.CellForeColor = System.Drawing.Color.Black
        Me.listdesign.CellFormatCols = "1|2|3|4|5|"
        Me.listdesign.CellFormatMask = "0.00"
        Me.listdesign.Change = False
        Me.listdesign.col = CType(0, Short)
        Me.listdesign.Cols = 18
        Me.listdesign.ColSel = CType(0, Short)
        Me.listdesign.DeleteFormat = ""
        Me.listdesign.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listdesign.FixedCols = 0
        Me.listdesign.FixedRows = 1
        Me.listdesign.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listdesign.FontWidth = 0!
        Me.listdesign.FormatString = resources.GetString("listdesign.FormatString")
        Me.listdesign.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listdesign.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listdesign.GridLineWidth = CType(1, Short)
        Me.listdesign.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listdesign.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.listdesign.isDelete = False
        Me.listdesign.isDeleteRowRaiseEvent = True
        Me.listdesign.isInsertRowRaiseEvent = True
        Me.listdesign.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.listdesign.Location = New System.Drawing.Point(715, 75)
        Me.listdesign.Margin = New System.Windows.Forms.Padding(6)
        Me.listdesign.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listdesign.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listdesign.Name = "listdesign"
        Me.listdesign.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listdesign.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listdesign.PopupMenuNew = False
        Me.listdesign.Redraw = True
        Me.listdesign.row = CType(1, Short)
        Me.listdesign.RowHeightMin = 0
        Me.listdesign.Rows = 2
        Me.listdesign.RowSel = CType(1, Short)
        Me.listdesign.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listdesign.ScrollTrack = False
        Me.listdesign.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listdesign.SendTo = False
        Me.listdesign.Size = New System.Drawing.Size(1650, 258)
        Me.listdesign.TabIndex = 8
        Me.listdesign.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listdesign.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listdesign.ToolTipText = ""
        Me.listdesign.TopRow = CType(1, Short)
        Me.listdesign.UserCellFormat = True
        '
        'CtlAutoCAD1
        '
        Me.CtlAutoCAD1.ActiveLayer = Nothing
        Me.CtlAutoCAD1.Location = New System.Drawing.Point(0, 52)
        Me.CtlAutoCAD1.Margin = New System.Windows.Forms.Padding(6)
        Me.CtlAutoCAD1.Name = "CtlAutoCAD1"
        Me.CtlAutoCAD1.Size = New System.Drawing.Size(1166, 477)
        Me.CtlAutoCAD1.TabIndex = 189
        '
        'panelBottom
        '
        Me.panelBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.panelBottom.Controls.Add(Me.panel1)
        Me.panelBottom.Controls.Add(Me.listtopo)
        Me.panelBottom.Controls.Add(Me.Frame6)
        Me.panelBottom.Controls.Add(Me.Buttons1)
        Me.panelBottom.Controls.Add(Me.listdesign)
        Me.panelBottom.Controls.Add(Me.listcables)
        Me.panelBottom.Controls.Add(Me.Label1)
        Me.panelBottom.Controls.Add(Me.listmanholes)
        Me.panelBottom.Location = New System.Drawing.Point(0, 884)
        Me.panelBottom.Margin = New System.Windows.Forms.Padding(4)
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Size = New System.Drawing.Size(2501, 405)
        Me.panelBottom.TabIndex = 190
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.panel1.Controls.Add(Me.toolbarVerticalLeft)
        Me.panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panel1.Location = New System.Drawing.Point(82, 75)
        Me.panel1.Margin = New System.Windows.Forms.Padding(6)
        Me.panel1.Name = "panel1"
        Me.panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.panel1.Size = New System.Drawing.Size(45, 255)
        Me.panel1.TabIndex = 186
        '
        'toolbarVerticalLeft
        '
        Me.toolbarVerticalLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.toolbarVerticalLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.toolbarVerticalLeft.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolbarVerticalLeft.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.toolbarVerticalLeft.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToD, Me.GetT, Me.GetD, Me.EraseLeft})
        Me.toolbarVerticalLeft.Location = New System.Drawing.Point(0, 0)
        Me.toolbarVerticalLeft.Name = "toolbarVerticalLeft"
        Me.toolbarVerticalLeft.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.toolbarVerticalLeft.Size = New System.Drawing.Size(43, 255)
        Me.toolbarVerticalLeft.TabIndex = 57
        '
        'ToD
        '
        Me.ToD.Image = CType(resources.GetObject("ToD.Image"), System.Drawing.Image)
        Me.ToD.Name = "ToD"
        Me.ToD.Size = New System.Drawing.Size(36, 24)
        Me.ToD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToD.ToolTipText = "Compute coordinates into designed coordinates list"
        '
        'GetT
        '
        Me.GetT.Image = CType(resources.GetObject("GetT.Image"), System.Drawing.Image)
        Me.GetT.Name = "GetT"
        Me.GetT.Size = New System.Drawing.Size(36, 24)
        Me.GetT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetT.ToolTipText = "Get topo data"
        '
        'GetD
        '
        Me.GetD.Image = CType(resources.GetObject("GetD.Image"), System.Drawing.Image)
        Me.GetD.Name = "GetD"
        Me.GetD.Size = New System.Drawing.Size(36, 24)
        Me.GetD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetD.ToolTipText = "Get design data"
        '
        'EraseLeft
        '
        Me.EraseLeft.Image = CType(resources.GetObject("EraseLeft.Image"), System.Drawing.Image)
        Me.EraseLeft.Name = "EraseLeft"
        Me.EraseLeft.Size = New System.Drawing.Size(36, 24)
        Me.EraseLeft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EraseLeft.ToolTipText = "Clear all topography"
        '
        'AutocadSendMessageTimer
        '
        Me.AutocadSendMessageTimer.Enabled = True
        Me.AutocadSendMessageTimer.Interval = 3000
        '
        'AutocadLoadTimer
        '
        Me.AutocadLoadTimer.Interval = 500
        '
        'ImageListPipesUp
        '
        Me.ImageListPipesUp.Enabled = True
        Me.ImageListPipesUp.Location = New System.Drawing.Point(1106, 363)
        Me.ImageListPipesUp.Margin = New System.Windows.Forms.Padding(6)
        Me.ImageListPipesUp.Name = "ImageListPipesUp"
        Me.ImageListPipesUp.OcxState = CType(resources.GetObject("ImageListPipesUp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ImageListPipesUp.Size = New System.Drawing.Size(24, 24)
        Me.ImageListPipesUp.TabIndex = 191
        '
        'ProgressBarPanel
        '
        Me.ProgressBarPanel.AutoSize = True
        Me.ProgressBarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ProgressBarPanel.Controls.Add(Me.ProgressBarPipesSections)
        Me.ProgressBarPanel.Location = New System.Drawing.Point(16, 693)
        Me.ProgressBarPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBarPanel.Name = "ProgressBarPanel"
        Me.ProgressBarPanel.Size = New System.Drawing.Size(1727, 27)
        Me.ProgressBarPanel.TabIndex = 193
        '
        'ProgressBarPipesSections
        '
        Me.ProgressBarPipesSections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBarPipesSections.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBarPipesSections.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBarPipesSections.Name = "ProgressBarPipesSections"
        Me.ProgressBarPipesSections.Size = New System.Drawing.Size(1727, 27)
        Me.ProgressBarPipesSections.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarPipesSections.TabIndex = 193
        '
        'panelRight
        '
        Me.panelRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.panelRight.Controls.Add(Me.Label6)
        Me.panelRight.Controls.Add(Me.Label)
        Me.panelRight.Controls.Add(Me.Picture1)
        Me.panelRight.Controls.Add(Me.Panel4)
        Me.panelRight.Controls.Add(Me.txbScaleLength)
        Me.panelRight.Controls.Add(Me.txbScaleHeight)
        Me.panelRight.Controls.Add(Me.Height55)
        Me.panelRight.Controls.Add(Me.Long11)
        Me.panelRight.Controls.Add(Me.Panel3)
        Me.panelRight.Controls.Add(Me.Panel2)
        Me.panelRight.Controls.Add(Me.Label4)
        Me.panelRight.Controls.Add(Me.labeltype)
        Me.panelRight.Controls.Add(Me.Tool_VerticalLeft)
        Me.panelRight.Controls.Add(Me.SmoothAll)
        Me.panelRight.Controls.Add(Me.Valvesmanual)
        Me.panelRight.Controls.Add(Me.Picture3)
        Me.panelRight.Controls.Add(Me.Picture2)
        Me.panelRight.Controls.Add(Me.Frame1)
        Me.panelRight.Controls.Add(Me.Dist)
        Me.panelRight.Controls.Add(Me.Frame5)
        Me.panelRight.Controls.Add(Me.cmbPipelineName)
        Me.panelRight.Controls.Add(Me.Label12)
        Me.panelRight.Controls.Add(Me.Label5)
        Me.panelRight.Controls.Add(Me.Label3)
        Me.panelRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.panelRight.ForeColor = System.Drawing.Color.White
        Me.panelRight.Location = New System.Drawing.Point(1906, 0)
        Me.panelRight.Margin = New System.Windows.Forms.Padding(6)
        Me.panelRight.Name = "panelRight"
        Me.panelRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.panelRight.Size = New System.Drawing.Size(324, 863)
        Me.panelRight.TabIndex = 194
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(72, 700)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 25)
        Me.Label6.TabIndex = 90
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.Location = New System.Drawing.Point(59, 705)
        Me.Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(0, 25)
        Me.Label.TabIndex = 89
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture1.Controls.Add(Me.Label8)
        Me.Picture1.Controls.Add(Me.keepslopes)
        Me.Picture1.Controls.Add(Me.keepil)
        Me.Picture1.Controls.Add(Me.Frame3)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.Color.White
        Me.Picture1.Location = New System.Drawing.Point(5, 390)
        Me.Picture1.Margin = New System.Windows.Forms.Padding(6)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(302, 108)
        Me.Picture1.TabIndex = 88
        Me.Picture1.TabStop = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(60, 25)
        Me.Label8.TabIndex = 56
        Me.Label8.Text = "Fixed"
        '
        'keepslopes
        '
        Me.keepslopes.AutoSize = True
        Me.keepslopes.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.keepslopes.Cursor = System.Windows.Forms.Cursors.Default
        Me.keepslopes.ForeColor = System.Drawing.Color.White
        Me.keepslopes.Location = New System.Drawing.Point(15, 75)
        Me.keepslopes.Margin = New System.Windows.Forms.Padding(6)
        Me.keepslopes.Name = "keepslopes"
        Me.keepslopes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.keepslopes.Size = New System.Drawing.Size(203, 29)
        Me.keepslopes.TabIndex = 31
        Me.keepslopes.Text = "Keep Fixed Slopes"
        Me.keepslopes.UseVisualStyleBackColor = False
        '
        'keepil
        '
        Me.keepil.AutoSize = True
        Me.keepil.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.keepil.Cursor = System.Windows.Forms.Cursors.Default
        Me.keepil.ForeColor = System.Drawing.Color.White
        Me.keepil.Location = New System.Drawing.Point(15, 38)
        Me.keepil.Margin = New System.Windows.Forms.Padding(6)
        Me.keepil.Name = "keepil"
        Me.keepil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.keepil.Size = New System.Drawing.Size(158, 29)
        Me.keepil.TabIndex = 30
        Me.keepil.Text = "Keep Fixed IL"
        Me.keepil.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.AutoSize = True
        Me.Frame3.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame3.Location = New System.Drawing.Point(66, 13)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(6)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(227, 2)
        Me.Frame3.TabIndex = 29
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel4.Location = New System.Drawing.Point(179, 120)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel4.Size = New System.Drawing.Size(124, 2)
        Me.Panel4.TabIndex = 30
        '
        'txbScaleLength
        '
        Me.txbScaleLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txbScaleLength.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txbScaleLength.Location = New System.Drawing.Point(238, 273)
        Me.txbScaleLength.Margin = New System.Windows.Forms.Padding(6)
        Me.txbScaleLength.Name = "txbScaleLength"
        Me.txbScaleLength.Size = New System.Drawing.Size(68, 29)
        Me.txbScaleLength.TabIndex = 27
        '
        'txbScaleHeight
        '
        Me.txbScaleHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txbScaleHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txbScaleHeight.Location = New System.Drawing.Point(89, 273)
        Me.txbScaleHeight.Margin = New System.Windows.Forms.Padding(6)
        Me.txbScaleHeight.Name = "txbScaleHeight"
        Me.txbScaleHeight.Size = New System.Drawing.Size(68, 29)
        Me.txbScaleHeight.TabIndex = 25
        '
        'Height55
        '
        Me.Height55.AutoSize = True
        Me.Height55.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Height55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Height55.ForeColor = System.Drawing.Color.White
        Me.Height55.Location = New System.Drawing.Point(21, 274)
        Me.Height55.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Height55.Name = "Height55"
        Me.Height55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Height55.Size = New System.Drawing.Size(79, 25)
        Me.Height55.TabIndex = 24
        Me.Height55.Text = "Height: "
        '
        'Long11
        '
        Me.Long11.AutoSize = True
        Me.Long11.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Long11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Long11.ForeColor = System.Drawing.Color.White
        Me.Long11.Location = New System.Drawing.Point(165, 274)
        Me.Long11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Long11.Name = "Long11"
        Me.Long11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Long11.Size = New System.Drawing.Size(78, 25)
        Me.Long11.TabIndex = 26
        Me.Long11.Text = "Length:"
        Me.Long11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Black
        Me.Panel3.ForeColor = System.Drawing.Color.Black
        Me.Panel3.Location = New System.Drawing.Point(0, 673)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(309, 2)
        Me.Panel3.TabIndex = 23
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 720)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(309, 2)
        Me.Panel2.TabIndex = 23
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(5, 232)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(55, 25)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "View"
        '
        'labeltype
        '
        Me.labeltype.AutoSize = True
        Me.labeltype.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.labeltype.Cursor = System.Windows.Forms.Cursors.Default
        Me.labeltype.ForeColor = System.Drawing.Color.White
        Me.labeltype.Location = New System.Drawing.Point(5, 6)
        Me.labeltype.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.labeltype.Name = "labeltype"
        Me.labeltype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labeltype.Size = New System.Drawing.Size(84, 25)
        Me.labeltype.TabIndex = 1
        Me.labeltype.Text = "Sewage"
        '
        'Tool_VerticalLeft
        '
        Me.Tool_VerticalLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Tool_VerticalLeft.Dock = System.Windows.Forms.DockStyle.None
        Me.Tool_VerticalLeft.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Tool_VerticalLeft.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Tool_VerticalLeft.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Load, Me.Save, Me.Dh, Me.GetTAll, Me.GetDAll, Me.Status, Me.polyline, Me.btnPipeDivision})
        Me.Tool_VerticalLeft.Location = New System.Drawing.Point(7, 675)
        Me.Tool_VerticalLeft.Name = "Tool_VerticalLeft"
        Me.Tool_VerticalLeft.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Tool_VerticalLeft.Size = New System.Drawing.Size(325, 30)
        Me.Tool_VerticalLeft.TabIndex = 21
        '
        'Load
        '
        Me.Load.Image = CType(resources.GetObject("Load.Image"), System.Drawing.Image)
        Me.Load.Name = "Load"
        Me.Load.Size = New System.Drawing.Size(40, 24)
        Me.Load.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Load.ToolTipText = "Load section from a text file"
        '
        'Save
        '
        Me.Save.Image = CType(resources.GetObject("Save.Image"), System.Drawing.Image)
        Me.Save.Name = "Save"
        Me.Save.Size = New System.Drawing.Size(40, 24)
        Me.Save.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Save.ToolTipText = "Save section to a text file"
        '
        'Dh
        '
        Me.Dh.Image = CType(resources.GetObject("Dh.Image"), System.Drawing.Image)
        Me.Dh.Name = "Dh"
        Me.Dh.Size = New System.Drawing.Size(40, 24)
        Me.Dh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Dh.ToolTipText = "Add dH to Ground for manholes design"
        '
        'GetTAll
        '
        Me.GetTAll.Image = CType(resources.GetObject("GetTAll.Image"), System.Drawing.Image)
        Me.GetTAll.Name = "GetTAll"
        Me.GetTAll.Size = New System.Drawing.Size(40, 24)
        Me.GetTAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetTAll.ToolTipText = "Get topo data for all the pipelines"
        '
        'GetDAll
        '
        Me.GetDAll.Image = CType(resources.GetObject("GetDAll.Image"), System.Drawing.Image)
        Me.GetDAll.Name = "GetDAll"
        Me.GetDAll.Size = New System.Drawing.Size(40, 24)
        Me.GetDAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetDAll.ToolTipText = "Get design data for all the pipelines"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(40, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'polyline
        '
        Me.polyline.Image = CType(resources.GetObject("polyline.Image"), System.Drawing.Image)
        Me.polyline.Name = "polyline"
        Me.polyline.Size = New System.Drawing.Size(40, 24)
        Me.polyline.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.polyline.ToolTipText = "Select polyline"
        '
        'btnPipeDivision
        '
        Me.btnPipeDivision.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPipeDivision.Image = CType(resources.GetObject("btnPipeDivision.Image"), System.Drawing.Image)
        Me.btnPipeDivision.Name = "btnPipeDivision"
        Me.btnPipeDivision.Size = New System.Drawing.Size(40, 24)
        Me.btnPipeDivision.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnPipeDivision.ToolTipText = "Pipe's Division"
        '
        'SmoothAll
        '
        Me.SmoothAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SmoothAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.SmoothAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SmoothAll.ForeColor = System.Drawing.Color.White
        Me.SmoothAll.Location = New System.Drawing.Point(23, 184)
        Me.SmoothAll.Margin = New System.Windows.Forms.Padding(6)
        Me.SmoothAll.Name = "SmoothAll"
        Me.SmoothAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SmoothAll.Size = New System.Drawing.Size(220, 32)
        Me.SmoothAll.TabIndex = 7
        Me.SmoothAll.Text = "Apply to all sections"
        Me.SmoothAll.UseVisualStyleBackColor = False
        '
        'Valvesmanual
        '
        Me.Valvesmanual.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Valvesmanual.Cursor = System.Windows.Forms.Cursors.Default
        Me.Valvesmanual.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Valvesmanual.ForeColor = System.Drawing.Color.White
        Me.Valvesmanual.Location = New System.Drawing.Point(10, 615)
        Me.Valvesmanual.Margin = New System.Windows.Forms.Padding(6)
        Me.Valvesmanual.Name = "Valvesmanual"
        Me.Valvesmanual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Valvesmanual.Size = New System.Drawing.Size(221, 32)
        Me.Valvesmanual.TabIndex = 20
        Me.Valvesmanual.Text = "Manual definitions"
        Me.Valvesmanual.UseVisualStyleBackColor = False
        Me.Valvesmanual.Visible = False
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture3.Controls.Add(Me.btnExit)
        Me.Picture3.Controls.Add(Me.btnOk)
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.ForeColor = System.Drawing.Color.White
        Me.Picture3.Location = New System.Drawing.Point(20, 800)
        Me.Picture3.Margin = New System.Windows.Forms.Padding(6)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(288, 46)
        Me.Picture3.TabIndex = 22
        Me.Picture3.TabStop = True
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnExit.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(153, 0)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(6)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnExit.Size = New System.Drawing.Size(122, 39)
        Me.btnExit.TabIndex = 44
        Me.btnExit.Text = "Close"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(0, 0)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(122, 39)
        Me.btnOk.TabIndex = 43
        Me.btnOk.Text = "Apply"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture2.Controls.Add(Me.Option1)
        Me.Picture2.Controls.Add(Me.Option2)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.Color.White
        Me.Picture2.Location = New System.Drawing.Point(21, 142)
        Me.Picture2.Margin = New System.Windows.Forms.Padding(6)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(279, 33)
        Me.Picture2.TabIndex = 6
        Me.Picture2.TabStop = True
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.White
        Me.Option1.Location = New System.Drawing.Point(0, 0)
        Me.Option1.Margin = New System.Windows.Forms.Padding(6)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(115, 29)
        Me.Option1.TabIndex = 41
        Me.Option1.Text = "Accurate"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Option2.Checked = True
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.Color.White
        Me.Option2.Location = New System.Drawing.Point(151, 0)
        Me.Option2.Margin = New System.Windows.Forms.Padding(6)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(105, 29)
        Me.Option2.TabIndex = 40
        Me.Option2.TabStop = True
        Me.Option2.Text = "Smooth"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(7, 20)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(293, 2)
        Me.Frame1.TabIndex = 2
        '
        'Dist
        '
        Me.Dist.AcceptsReturn = True
        Me.Dist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Dist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Dist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dist.Location = New System.Drawing.Point(144, 344)
        Me.Dist.Margin = New System.Windows.Forms.Padding(6)
        Me.Dist.MaxLength = 0
        Me.Dist.Name = "Dist"
        Me.Dist.ReadOnly = True
        Me.Dist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dist.Size = New System.Drawing.Size(163, 29)
        Me.Dist.TabIndex = 17
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame5.Location = New System.Drawing.Point(10, 246)
        Me.Frame5.Margin = New System.Windows.Forms.Padding(6)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(293, 2)
        Me.Frame5.TabIndex = 9
        '
        'cmbPipelineName
        '
        Me.cmbPipelineName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPipelineName.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPipelineName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPipelineName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPipelineName.Location = New System.Drawing.Point(99, 46)
        Me.cmbPipelineName.Margin = New System.Windows.Forms.Padding(6)
        Me.cmbPipelineName.Name = "cmbPipelineName"
        Me.cmbPipelineName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPipelineName.Size = New System.Drawing.Size(201, 32)
        Me.cmbPipelineName.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(21, 345)
        Me.Label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(117, 25)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Total range:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(14, 51)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(87, 25)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Pipeline:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(5, 105)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(167, 25)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Topography data:"
        '
        'PipesSectionsAcad_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2519, 1324)
        Me.Controls.Add(Me.panelRight)
        Me.Controls.Add(Me.ProgressBarPanel)
        Me.Controls.Add(Me.ImageListPipesUp)
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.cmbDevice)
        Me.Controls.Add(Me.cmbMaterials)
        Me.Controls.Add(Me.CtlAutoCAD1)
        Me.Controls.Add(Me.cmType)
        Me.Controls.Add(Me.fr2)
        Me.Controls.Add(Me.CommandBarsPipes)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 100)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "PipesSectionsAcad_frm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sections"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Frame6.ResumeLayout(False)
        Me.Buttons1.ResumeLayout(False)
        Me.Buttons1.PerformLayout()
        Me.Toolbar_Vertical_Right.ResumeLayout(False)
        Me.Toolbar_Vertical_Right.PerformLayout()
        CType(Me.CommandBarsPipes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBottom.ResumeLayout(False)
        Me.panel1.ResumeLayout(False)
        Me.panel1.PerformLayout()
        Me.toolbarVerticalLeft.ResumeLayout(False)
        Me.toolbarVerticalLeft.PerformLayout()
        CType(Me.ImageListPipesUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProgressBarPanel.ResumeLayout(False)
        Me.panelRight.ResumeLayout(False)
        Me.panelRight.PerformLayout()
        Me.Picture1.ResumeLayout(False)
        Me.Picture1.PerformLayout()
        Me.Tool_VerticalLeft.ResumeLayout(False)
        Me.Tool_VerticalLeft.PerformLayout()
        Me.Picture3.ResumeLayout(False)
        Me.Picture2.ResumeLayout(False)
        Me.Picture2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

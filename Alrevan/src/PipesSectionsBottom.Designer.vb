Partial Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PipesSectionsBottom))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New ExtensionsUI.TextBoxEx()
        Me.Frame6 = New System.Windows.Forms.Panel()
        Me.combo_topo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New ExtensionsUI.TextBoxEx()
        Me.fr2 = New System.Windows.Forms.Panel()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.cmbMaterials = New System.Windows.Forms.ComboBox()
        Me.cmType = New System.Windows.Forms.ComboBox()
        Me.listdesign = New SDFGrid.SDFlexGrid()
        Me.listcables = New SDFGrid.SDFlexGrid()
        Me.listmanholes = New SDFGrid.SDFlexGrid()
        Me.listtopo = New SDFGrid.SDFlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Toolbar_Vertical_Right = New ExtensionsUI.ToolStripEx()
        Me.D = New System.Windows.Forms.ToolStripButton()
        Me.S = New System.Windows.Forms.ToolStripButton()
        Me.KeepSlopeMH = New System.Windows.Forms.ToolStripButton()
        Me.DhBottom = New System.Windows.Forms.ToolStripButton()
        Me.Deleteb = New System.Windows.Forms.ToolStripButton()
        Me.EraseRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New ExtensionsUI.ToolStripEx()
        Me.ToD = New System.Windows.Forms.ToolStripButton()
        Me.GetT = New System.Windows.Forms.ToolStripButton()
        Me.GetD = New System.Windows.Forms.ToolStripButton()
        Me.EraseLeft = New System.Windows.Forms.ToolStripButton()
        Me.Frame6.SuspendLayout()
        Me.fr2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Toolbar_Vertical_Right.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AcceptsReturn = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(347, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4)
        Me.Label1.MaxLength = 0
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(149, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Manhole's details"
        '
        'Frame6
        '
        Me.Frame6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Frame6.Controls.Add(Me.combo_topo)
        Me.Frame6.Controls.Add(Me.Label2)
        Me.Frame6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame6.ForeColor = System.Drawing.Color.White
        Me.Frame6.Location = New System.Drawing.Point(40, 2)
        Me.Frame6.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame6.Size = New System.Drawing.Size(211, 32)
        Me.Frame6.TabIndex = 6
        '
        'combo_topo
        '
        Me.combo_topo.BackColor = System.Drawing.SystemColors.Window
        Me.combo_topo.Cursor = System.Windows.Forms.Cursors.Default
        Me.combo_topo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo_topo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.combo_topo.Items.AddRange(New Object() {"Existing", "Design"})
        Me.combo_topo.Location = New System.Drawing.Point(112, 5)
        Me.combo_topo.Margin = New System.Windows.Forms.Padding(4)
        Me.combo_topo.Name = "combo_topo"
        Me.combo_topo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.combo_topo.Size = New System.Drawing.Size(97, 24)
        Me.combo_topo.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AcceptsReturn = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(5, 7)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4)
        Me.Label2.MaxLength = 0
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(101, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Ground level"
        '
        'fr2
        '
        Me.fr2.BackColor = System.Drawing.SystemColors.Control
        Me.fr2.Controls.Add(Me.cmbDevice)
        Me.fr2.Controls.Add(Me.cmbMaterials)
        Me.fr2.Cursor = System.Windows.Forms.Cursors.Default
        Me.fr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fr2.Location = New System.Drawing.Point(483, 167)
        Me.fr2.Margin = New System.Windows.Forms.Padding(4)
        Me.fr2.Name = "fr2"
        Me.fr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fr2.Size = New System.Drawing.Size(133, 25)
        Me.fr2.TabIndex = 1
        Me.fr2.Visible = False
        '
        'cmbDevice
        '
        Me.cmbDevice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDevice.Location = New System.Drawing.Point(0, 0)
        Me.cmbDevice.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDevice.Size = New System.Drawing.Size(132, 24)
        Me.cmbDevice.TabIndex = 3
        '
        'cmbMaterials
        '
        Me.cmbMaterials.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMaterials.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMaterials.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMaterials.Location = New System.Drawing.Point(0, 0)
        Me.cmbMaterials.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMaterials.Name = "cmbMaterials"
        Me.cmbMaterials.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMaterials.Size = New System.Drawing.Size(132, 24)
        Me.cmbMaterials.TabIndex = 2
        '
        'cmType
        '
        Me.cmType.BackColor = System.Drawing.SystemColors.Window
        Me.cmType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmType.Items.AddRange(New Object() {"A", "KA", "SA"})
        Me.cmType.Location = New System.Drawing.Point(548, 303)
        Me.cmType.Margin = New System.Windows.Forms.Padding(4)
        Me.cmType.Name = "cmType"
        Me.cmType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmType.Size = New System.Drawing.Size(115, 24)
        Me.cmType.TabIndex = 0
        Me.cmType.Visible = False
        '
        'listdesign
        '
        Me.listdesign.AddRow = True
        Me.listdesign.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listdesign.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listdesign.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listdesign.CellBackColor = System.Drawing.Color.Black
        Me.listdesign.CellForeColor = System.Drawing.Color.Black
        Me.listdesign.Change = False
        Me.listdesign.col = CType(0, Short)
        Me.listdesign.Cols = 18
        Me.listdesign.ColSel = CType(0, Short)
        Me.listdesign.isDelete = False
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
        Me.listdesign.Language = SDFGrid.SDFlexGrid.LangFormat.Default
        Me.listdesign.Location = New System.Drawing.Point(347, 43)
        Me.listdesign.Margin = New System.Windows.Forms.Padding(4)
        Me.listdesign.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listdesign.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listdesign.Name = "listdesign"
        Me.listdesign.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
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
        Me.listdesign.Size = New System.Drawing.Size(1012, 170)
        Me.listdesign.TabIndex = 4
        Me.listdesign.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listdesign.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listdesign.ToolTipText = ""
        Me.listdesign.TopRow = CType(1, Short)
        '
        'listcables
        '
        Me.listcables.AddRow = True
        Me.listcables.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listcables.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listcables.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listcables.CellBackColor = System.Drawing.Color.Black
        Me.listcables.CellForeColor = System.Drawing.Color.Black
        Me.listcables.Change = False
        Me.listcables.col = CType(1, Short)
        Me.listcables.Cols = 16
        Me.listcables.ColSel = CType(1, Short)
        Me.listcables.isDelete = False
        Me.listcables.DeleteFormat = ""
        Me.listcables.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listcables.FixedCols = 1
        Me.listcables.FixedRows = 1
        Me.listcables.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listcables.FontWidth = 0!
        Me.listcables.FormatString = resources.GetString("listcables.FormatString")
        Me.listcables.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listcables.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listcables.GridLineWidth = CType(1, Short)
        Me.listcables.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listcables.Language = SDFGrid.SDFlexGrid.LangFormat.Default
        Me.listcables.Location = New System.Drawing.Point(347, 43)
        Me.listcables.Margin = New System.Windows.Forms.Padding(4)
        Me.listcables.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listcables.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listcables.Name = "listcables"
        Me.listcables.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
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
        Me.listcables.Size = New System.Drawing.Size(887, 170)
        Me.listcables.TabIndex = 5
        Me.listcables.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listcables.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listcables.ToolTipText = ""
        Me.listcables.TopRow = CType(1, Short)
        Me.listcables.Visible = False
        '
        'listmanholes
        '
        Me.listmanholes.AddRow = True
        Me.listmanholes.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listmanholes.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listmanholes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listmanholes.CellBackColor = System.Drawing.Color.Black
        Me.listmanholes.CellForeColor = System.Drawing.Color.Black
        Me.listmanholes.Change = False
        Me.listmanholes.col = CType(0, Short)
        Me.listmanholes.Cols = 23
        Me.listmanholes.ColSel = CType(0, Short)
        Me.listmanholes.isDelete = False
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
        Me.listmanholes.Language = SDFGrid.SDFlexGrid.LangFormat.Default
        Me.listmanholes.Location = New System.Drawing.Point(347, 43)
        Me.listmanholes.Margin = New System.Windows.Forms.Padding(4)
        Me.listmanholes.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listmanholes.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listmanholes.Name = "listmanholes"
        Me.listmanholes.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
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
        Me.listmanholes.Size = New System.Drawing.Size(1350, 170)
        Me.listmanholes.TabIndex = 12
        Me.listmanholes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.ToolTipText = ""
        Me.listmanholes.TopRow = CType(1, Short)
        '
        'listtopo
        '
        Me.listtopo.AddRow = True
        Me.listtopo.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listtopo.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listtopo.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listtopo.CellBackColor = System.Drawing.Color.Black
        Me.listtopo.CellForeColor = System.Drawing.Color.Black
        Me.listtopo.Change = False
        Me.listtopo.col = CType(0, Short)
        Me.listtopo.Cols = 3
        Me.listtopo.ColSel = CType(0, Short)
        Me.listtopo.isDelete = False
        Me.listtopo.DeleteFormat = ""
        Me.listtopo.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listtopo.FixedCols = 0
        Me.listtopo.FixedRows = 1
        Me.listtopo.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listtopo.FontWidth = 0!
        Me.listtopo.FormatString = "<St.        |<Distance|<Elev.           "
        Me.listtopo.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listtopo.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listtopo.GridLineWidth = CType(1, Short)
        Me.listtopo.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listtopo.Language = SDFGrid.SDFlexGrid.LangFormat.Default
        Me.listtopo.Location = New System.Drawing.Point(48, 43)
        Me.listtopo.Margin = New System.Windows.Forms.Padding(4)
        Me.listtopo.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listtopo.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listtopo.Name = "listtopo"
        Me.listtopo.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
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
        Me.listtopo.Size = New System.Drawing.Size(203, 170)
        Me.listtopo.TabIndex = 13
        Me.listtopo.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listtopo.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listtopo.ToolTipText = ""
        Me.listtopo.TopRow = CType(1, Short)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel1.Location = New System.Drawing.Point(5, 39)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(33, 185)
        Me.Panel1.TabIndex = 55
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Toolbar_Vertical_Right)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel2.Location = New System.Drawing.Point(304, 39)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel2.Size = New System.Drawing.Size(33, 185)
        Me.Panel2.TabIndex = 56
        '
        'Toolbar_Vertical_Right
        '
        Me.Toolbar_Vertical_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar_Vertical_Right.Dock = System.Windows.Forms.DockStyle.Left
        Me.Toolbar_Vertical_Right.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar_Vertical_Right.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar_Vertical_Right.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.D, Me.S, Me.KeepSlopeMH, Me.DhBottom, Me.Deleteb, Me.EraseRight})
        Me.Toolbar_Vertical_Right.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar_Vertical_Right.Name = "Toolbar_Vertical_Right"
        Me.Toolbar_Vertical_Right.Size = New System.Drawing.Size(30, 185)
        Me.Toolbar_Vertical_Right.TabIndex = 11
        '
        'D
        '
        Me.D.Image = CType(resources.GetObject("D.Image"), System.Drawing.Image)
        Me.D.Name = "D"
        Me.D.Size = New System.Drawing.Size(27, 24)
        Me.D.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.D.ToolTipText = "Auto Design"
        '
        'S
        '
        Me.S.Image = CType(resources.GetObject("S.Image"), System.Drawing.Image)
        Me.S.Name = "S"
        Me.S.Size = New System.Drawing.Size(27, 24)
        Me.S.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.S.ToolTipText = "Size"
        '
        'KeepSlopeMH
        '
        Me.KeepSlopeMH.Image = CType(resources.GetObject("KeepSlopeMH.Image"), System.Drawing.Image)
        Me.KeepSlopeMH.Name = "KeepSlopeMH"
        Me.KeepSlopeMH.Size = New System.Drawing.Size(27, 24)
        Me.KeepSlopeMH.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.KeepSlopeMH.ToolTipText = "Calculate drops according to slopes inside manholes"
        '
        'DhBottom
        '
        Me.DhBottom.Image = CType(resources.GetObject("DhBottom.Image"), System.Drawing.Image)
        Me.DhBottom.Name = "DhBottom"
        Me.DhBottom.Size = New System.Drawing.Size(27, 24)
        Me.DhBottom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DhBottom.ToolTipText = "Add dH to  Design"
        Me.DhBottom.Visible = False
        '
        'Deleteb
        '
        Me.Deleteb.Image = CType(resources.GetObject("Deleteb.Image"), System.Drawing.Image)
        Me.Deleteb.Name = "Deleteb"
        Me.Deleteb.Size = New System.Drawing.Size(27, 24)
        Me.Deleteb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Deleteb.ToolTipText = "Delete one  manhole"
        '
        'EraseRight
        '
        Me.EraseRight.Image = CType(resources.GetObject("EraseRight.Image"), System.Drawing.Image)
        Me.EraseRight.Name = "EraseRight"
        Me.EraseRight.Size = New System.Drawing.Size(27, 24)
        Me.EraseRight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EraseRight.ToolTipText = "Delete all manholes"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToD, Me.GetT, Me.GetD, Me.EraseLeft})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(30, 185)
        Me.ToolStrip1.TabIndex = 12
        '
        'ToD
        '
        Me.ToD.Image = CType(resources.GetObject("ToD.Image"), System.Drawing.Image)
        Me.ToD.Name = "ToD"
        Me.ToD.Size = New System.Drawing.Size(27, 24)
        Me.ToD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToD.ToolTipText = "Compute coordinates into designed coordinates list"
        '
        'GetT
        '
        Me.GetT.Image = CType(resources.GetObject("GetT.Image"), System.Drawing.Image)
        Me.GetT.Name = "GetT"
        Me.GetT.Size = New System.Drawing.Size(27, 24)
        Me.GetT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetT.ToolTipText = "Get topo data"
        '
        'GetD
        '
        Me.GetD.Image = CType(resources.GetObject("GetD.Image"), System.Drawing.Image)
        Me.GetD.Name = "GetD"
        Me.GetD.Size = New System.Drawing.Size(27, 24)
        Me.GetD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetD.ToolTipText = "Get design data"
        '
        'EraseLeft
        '
        Me.EraseLeft.Image = CType(resources.GetObject("EraseLeft.Image"), System.Drawing.Image)
        Me.EraseLeft.Name = "EraseLeft"
        Me.EraseLeft.Size = New System.Drawing.Size(27, 24)
        Me.EraseLeft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EraseLeft.ToolTipText = "Clear all topography"
        '
        'PipesSectionsBottom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1813, 551)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Frame6)
        Me.Controls.Add(Me.fr2)
        Me.Controls.Add(Me.cmType)
        Me.Controls.Add(Me.listdesign)
        Me.Controls.Add(Me.listcables)
        Me.Controls.Add(Me.listmanholes)
        Me.Controls.Add(Me.listtopo)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PipesSectionsBottom"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.Frame6.ResumeLayout(False)
        Me.Frame6.PerformLayout()
        Me.fr2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Toolbar_Vertical_Right.ResumeLayout(False)
        Me.Toolbar_Vertical_Right.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents ToolStrip1 As ExtensionsUI.ToolStripEx
    Public WithEvents ToD As System.Windows.Forms.ToolStripButton
    Public WithEvents GetT As System.Windows.Forms.ToolStripButton
    Public WithEvents GetD As System.Windows.Forms.ToolStripButton
    Public WithEvents EraseLeft As System.Windows.Forms.ToolStripButton
    Public WithEvents Panel2 As System.Windows.Forms.Panel
End Class

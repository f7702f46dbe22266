Partial Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Pipes_horizontalA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label2 = New ExtensionsUI.TextBoxEx()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.List_shape = New System.Windows.Forms.ListBox()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.modeboxcab = New System.Windows.Forms.ListBox()
        Me.Insertion = New System.Windows.Forms.CheckBox()
        Me.modebox = New System.Windows.Forms.ListBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GridRoad = New SDFGrid.SDFlexGrid()
        Me.listmanholes = New SDFGrid.SDFlexGrid()
        Me.ManholesGrid = New SDFGrid.SDFlexGrid()
        Me.Cablemanholes = New SDFGrid.SDFlexGrid()
        Me.ToolPipes_Horizontal = New ExtensionsUI.ToolStripEx()
        Me.Compute = New System.Windows.Forms.ToolStripButton()
        Me.Delete = New System.Windows.Forms.ToolStripButton()
        Me.Erasee = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.Showe = New System.Windows.Forms.ToolStripButton()
        Me.reverse = New System.Windows.Forms.ToolStripButton()
        Me.pick = New System.Windows.Forms.ToolStripButton()
        Me.update = New System.Windows.Forms.ToolStripButton()
        Me.pnlManholePrefix = New System.Windows.Forms.Panel()
        Me.StartCount = New ExtensionsUI.TextBoxEx()
        Me.rtPref = New ExtensionsUI.TextBoxEx()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlPipeStationPrefix = New System.Windows.Forms.Panel()
        Me.txtPtrefix = New ExtensionsUI.TextBoxEx()
        Me.lblPrefix = New System.Windows.Forms.Label()
        Me.ToolPipes_Horizontal.SuspendLayout()
        Me.pnlManholePrefix.SuspendLayout()
        Me.pnlPipeStationPrefix.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AcceptsReturn = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Label2.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(95, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6)
        Me.Label2.MaxLength = 0
        Me.Label2.Multiline = True
        Me.Label2.Name = "Label2"
        Me.Label2.ReadOnly = True
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(110, 27)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Sewage"
        Me.Label2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(7, 22)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(315, 2)
        Me.Frame1.TabIndex = 2
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(180, 810)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(122, 39)
        Me.Exitbutton.TabIndex = 25
        Me.Exitbutton.Text = "Close"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(21, 810)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(122, 39)
        Me.okbutton.TabIndex = 2
        Me.okbutton.Text = "Apply"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'List_shape
        '
        Me.List_shape.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.List_shape.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.List_shape.Cursor = System.Windows.Forms.Cursors.Default
        Me.List_shape.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.List_shape.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List_shape.ItemHeight = 24
        Me.List_shape.Items.AddRange(New Object() {"Round", "Square"})
        Me.List_shape.Location = New System.Drawing.Point(352, 501)
        Me.List_shape.Margin = New System.Windows.Forms.Padding(6)
        Me.List_shape.MinimumSize = New System.Drawing.Size(2, 53)
        Me.List_shape.Name = "List_shape"
        Me.List_shape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List_shape.Size = New System.Drawing.Size(84, 50)
        Me.List_shape.TabIndex = 13
        Me.List_shape.Visible = False
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Items.AddRange(New Object() {"Centerline", "Cables", "Manholes"})
        Me.Combo2.Location = New System.Drawing.Point(455, 45)
        Me.Combo2.Margin = New System.Windows.Forms.Padding(6)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(191, 32)
        Me.Combo2.TabIndex = 3
        Me.Combo2.Visible = False
        '
        'modeboxcab
        '
        Me.modeboxcab.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.modeboxcab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.modeboxcab.Cursor = System.Windows.Forms.Cursors.Default
        Me.modeboxcab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.modeboxcab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.modeboxcab.ItemHeight = 24
        Me.modeboxcab.Items.AddRange(New Object() {"Unused", "Pick"})
        Me.modeboxcab.Location = New System.Drawing.Point(352, 435)
        Me.modeboxcab.Margin = New System.Windows.Forms.Padding(6)
        Me.modeboxcab.MinimumSize = New System.Drawing.Size(2, 53)
        Me.modeboxcab.Name = "modeboxcab"
        Me.modeboxcab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.modeboxcab.Size = New System.Drawing.Size(84, 50)
        Me.modeboxcab.TabIndex = 11
        Me.modeboxcab.Visible = False
        '
        'Insertion
        '
        Me.Insertion.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Insertion.Checked = True
        Me.Insertion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Insertion.Cursor = System.Windows.Forms.Cursors.Default
        Me.Insertion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Insertion.ForeColor = System.Drawing.Color.White
        Me.Insertion.Location = New System.Drawing.Point(528, 435)
        Me.Insertion.Margin = New System.Windows.Forms.Padding(6)
        Me.Insertion.Name = "Insertion"
        Me.Insertion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Insertion.Size = New System.Drawing.Size(160, 39)
        Me.Insertion.TabIndex = 12
        Me.Insertion.Text = "Insertion"
        Me.Insertion.UseVisualStyleBackColor = False
        Me.Insertion.Visible = False
        '
        'modebox
        '
        Me.modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.modebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.modebox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.modebox.ItemHeight = 24
        Me.modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick", "Select"})
        Me.modebox.Location = New System.Drawing.Point(7, 422)
        Me.modebox.Margin = New System.Windows.Forms.Padding(6)
        Me.modebox.MinimumSize = New System.Drawing.Size(2, 104)
        Me.modebox.Name = "modebox"
        Me.modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.modebox.Size = New System.Drawing.Size(84, 98)
        Me.modebox.TabIndex = 0
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(92, 48)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(6)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(191, 32)
        Me.Combo1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(10, 51)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(104, 32)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Pipeline:"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 750)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(315, 2)
        Me.Panel2.TabIndex = 26
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 704)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(315, 2)
        Me.Panel1.TabIndex = 26
        '
        'GridRoad
        '
        Me.GridRoad.AddRow = True
        Me.GridRoad.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.GridRoad.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.GridRoad.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.GridRoad.CellBackColor = System.Drawing.Color.Black
        Me.GridRoad.CellForeColor = System.Drawing.Color.Black
        Me.GridRoad.CellFormatCols = ""
        Me.GridRoad.CellFormatMask = ""
        Me.GridRoad.Change = False
        Me.GridRoad.col = CType(0, Short)
        Me.GridRoad.Cols = 5
        Me.GridRoad.ColSel = CType(0, Short)
        Me.GridRoad.DeleteFormat = ""
        Me.GridRoad.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.GridRoad.FixedCols = 0
        Me.GridRoad.FixedRows = 1
        Me.GridRoad.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.GridRoad.FontWidth = 0.0!
        Me.GridRoad.FormatString = "<IP             |<Radius     |<Clothoid    |<X   |<Y "
        Me.GridRoad.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.GridRoad.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.GridRoad.GridLineWidth = CType(1, Short)
        Me.GridRoad.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.GridRoad.isDelete = False
        Me.GridRoad.isDeleteRowRaiseEvent = False
        Me.GridRoad.isInsertRowRaiseEvent = False
        Me.GridRoad.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.GridRoad.Location = New System.Drawing.Point(417, 98)
        Me.GridRoad.Margin = New System.Windows.Forms.Padding(6)
        Me.GridRoad.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.GridRoad.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.GridRoad.Name = "GridRoad"
        Me.GridRoad.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.GridRoad.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.GridRoad.PopupMenuNew = False
        Me.GridRoad.Redraw = True
        Me.GridRoad.row = CType(1, Short)
        Me.GridRoad.RowHeightMin = 0
        Me.GridRoad.Rows = 2
        Me.GridRoad.RowSel = CType(1, Short)
        Me.GridRoad.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.GridRoad.ScrollTrack = False
        Me.GridRoad.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.GridRoad.SendTo = False
        Me.GridRoad.Size = New System.Drawing.Size(315, 288)
        Me.GridRoad.TabIndex = 9
        Me.GridRoad.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.GridRoad.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.GridRoad.ToolTipText = ""
        Me.GridRoad.TopRow = CType(1, Short)
        Me.GridRoad.UserCellFormat = False
        Me.GridRoad.Visible = False
        '
        'listmanholes
        '
        Me.listmanholes.AddRow = True
        Me.listmanholes.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listmanholes.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listmanholes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listmanholes.CellBackColor = System.Drawing.Color.Black
        Me.listmanholes.CellForeColor = System.Drawing.Color.Black
        Me.listmanholes.CellFormatCols = ""
        Me.listmanholes.CellFormatMask = ""
        Me.listmanholes.Change = False
        Me.listmanholes.col = CType(0, Short)
        Me.listmanholes.Cols = 20
        Me.listmanholes.ColSel = CType(0, Short)
        Me.listmanholes.DeleteFormat = ""
        Me.listmanholes.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listmanholes.FixedCols = 0
        Me.listmanholes.FixedRows = 1
        Me.listmanholes.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listmanholes.FontWidth = 0.0!
        Me.listmanholes.FormatString = "<Coor.  |<Man.  |<St.        |<p.diam         |<x   |<y               |<ip|<il_lt    " & _
    "|<il_rt   |<slope   |<p.size  |<pop   |< Heigt |<shape |<ground |<WallThick|<" & _
    "RecIL|<Material|<M.size|<Man IL"
        Me.listmanholes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listmanholes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listmanholes.GridLineWidth = CType(1, Short)
        Me.listmanholes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listmanholes.isDelete = False
        Me.listmanholes.isDeleteRowRaiseEvent = False
        Me.listmanholes.isInsertRowRaiseEvent = False
        Me.listmanholes.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.listmanholes.Location = New System.Drawing.Point(7, 98)
        Me.listmanholes.Margin = New System.Windows.Forms.Padding(6)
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
        Me.listmanholes.Size = New System.Drawing.Size(315, 288)
        Me.listmanholes.TabIndex = 6
        Me.listmanholes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listmanholes.ToolTipText = ""
        Me.listmanholes.TopRow = CType(1, Short)
        Me.listmanholes.UserCellFormat = False
        '
        'ManholesGrid
        '
        Me.ManholesGrid.AddRow = True
        Me.ManholesGrid.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.ManholesGrid.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.ManholesGrid.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.ManholesGrid.CellBackColor = System.Drawing.Color.Black
        Me.ManholesGrid.CellForeColor = System.Drawing.Color.Black
        Me.ManholesGrid.CellFormatCols = ""
        Me.ManholesGrid.CellFormatMask = ""
        Me.ManholesGrid.Change = False
        Me.ManholesGrid.col = CType(0, Short)
        Me.ManholesGrid.Cols = 4
        Me.ManholesGrid.ColSel = CType(0, Short)
        Me.ManholesGrid.DeleteFormat = ""
        Me.ManholesGrid.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.ManholesGrid.FixedCols = 0
        Me.ManholesGrid.FixedRows = 1
        Me.ManholesGrid.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.ManholesGrid.FontWidth = 0.0!
        Me.ManholesGrid.FormatString = "<Coor.  |<Length  |<Width    |<Type     "
        Me.ManholesGrid.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.ManholesGrid.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.ManholesGrid.GridLineWidth = CType(1, Short)
        Me.ManholesGrid.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.ManholesGrid.isDelete = False
        Me.ManholesGrid.isDeleteRowRaiseEvent = False
        Me.ManholesGrid.isInsertRowRaiseEvent = False
        Me.ManholesGrid.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.ManholesGrid.Location = New System.Drawing.Point(7, 98)
        Me.ManholesGrid.Margin = New System.Windows.Forms.Padding(6)
        Me.ManholesGrid.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.ManholesGrid.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.ManholesGrid.Name = "ManholesGrid"
        Me.ManholesGrid.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.ManholesGrid.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.ManholesGrid.PopupMenuNew = False
        Me.ManholesGrid.Redraw = True
        Me.ManholesGrid.row = CType(1, Short)
        Me.ManholesGrid.RowHeightMin = 0
        Me.ManholesGrid.Rows = 2
        Me.ManholesGrid.RowSel = CType(1, Short)
        Me.ManholesGrid.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.ManholesGrid.ScrollTrack = False
        Me.ManholesGrid.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.ManholesGrid.SendTo = False
        Me.ManholesGrid.Size = New System.Drawing.Size(315, 288)
        Me.ManholesGrid.TabIndex = 8
        Me.ManholesGrid.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.ManholesGrid.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.ManholesGrid.ToolTipText = ""
        Me.ManholesGrid.TopRow = CType(1, Short)
        Me.ManholesGrid.UserCellFormat = False
        '
        'Cablemanholes
        '
        Me.Cablemanholes.AddRow = True
        Me.Cablemanholes.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.Cablemanholes.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.Cablemanholes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.Cablemanholes.CellBackColor = System.Drawing.Color.Black
        Me.Cablemanholes.CellForeColor = System.Drawing.Color.Black
        Me.Cablemanholes.CellFormatCols = ""
        Me.Cablemanholes.CellFormatMask = ""
        Me.Cablemanholes.Change = False
        Me.Cablemanholes.col = CType(0, Short)
        Me.Cablemanholes.Cols = 14
        Me.Cablemanholes.ColSel = CType(0, Short)
        Me.Cablemanholes.DeleteFormat = ""
        Me.Cablemanholes.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.Cablemanholes.FixedCols = 0
        Me.Cablemanholes.FixedRows = 1
        Me.Cablemanholes.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.Cablemanholes.FontWidth = 0.0!
        Me.Cablemanholes.FormatString = "<Coor.  |<Man.  |<St.       |<No.|<D-r.    |<x          |<y   |<Elevation |<" & _
    "Depth  |<  Ground  |<Height|<Length|<Width|<Type"
        Me.Cablemanholes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.Cablemanholes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.Cablemanholes.GridLineWidth = CType(1, Short)
        Me.Cablemanholes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.Cablemanholes.isDelete = False
        Me.Cablemanholes.isDeleteRowRaiseEvent = False
        Me.Cablemanholes.isInsertRowRaiseEvent = False
        Me.Cablemanholes.Language = SDFGrid.SDFlexGrid.LangFormat.English
        Me.Cablemanholes.Location = New System.Drawing.Point(7, 98)
        Me.Cablemanholes.Margin = New System.Windows.Forms.Padding(6)
        Me.Cablemanholes.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.Cablemanholes.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.Cablemanholes.Name = "Cablemanholes"
        Me.Cablemanholes.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.Cablemanholes.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.Cablemanholes.PopupMenuNew = False
        Me.Cablemanholes.Redraw = True
        Me.Cablemanholes.row = CType(1, Short)
        Me.Cablemanholes.RowHeightMin = 0
        Me.Cablemanholes.Rows = 2
        Me.Cablemanholes.RowSel = CType(1, Short)
        Me.Cablemanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.Cablemanholes.ScrollTrack = False
        Me.Cablemanholes.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.Cablemanholes.SendTo = False
        Me.Cablemanholes.Size = New System.Drawing.Size(315, 288)
        Me.Cablemanholes.TabIndex = 7
        Me.Cablemanholes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.Cablemanholes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.Cablemanholes.ToolTipText = ""
        Me.Cablemanholes.TopRow = CType(1, Short)
        Me.Cablemanholes.UserCellFormat = False
        '
        'ToolPipes_Horizontal
        '
        Me.ToolPipes_Horizontal.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolPipes_Horizontal.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolPipes_Horizontal.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolPipes_Horizontal.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolPipes_Horizontal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Compute, Me.Delete, Me.Erasee, Me.Status, Me.Showe, Me.reverse, Me.pick, Me.update})
        Me.ToolPipes_Horizontal.Location = New System.Drawing.Point(7, 706)
        Me.ToolPipes_Horizontal.Name = "ToolPipes_Horizontal"
        Me.ToolPipes_Horizontal.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolPipes_Horizontal.Size = New System.Drawing.Size(285, 30)
        Me.ToolPipes_Horizontal.TabIndex = 21
        '
        'Compute
        '
        Me.Compute.Image = CType(resources.GetObject("Compute.Image"), System.Drawing.Image)
        Me.Compute.Name = "Compute"
        Me.Compute.Size = New System.Drawing.Size(40, 24)
        Me.Compute.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Compute.ToolTipText = "Compute water supply coordinates"
        '
        'Delete
        '
        Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(40, 24)
        Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Delete.ToolTipText = "Delete one  manhole"
        '
        'Erasee
        '
        Me.Erasee.Image = CType(resources.GetObject("Erasee.Image"), System.Drawing.Image)
        Me.Erasee.Name = "Erasee"
        Me.Erasee.Size = New System.Drawing.Size(40, 24)
        Me.Erasee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasee.ToolTipText = "Clear all Manholes"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(40, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'Showe
        '
        Me.Showe.Image = CType(resources.GetObject("Showe.Image"), System.Drawing.Image)
        Me.Showe.Name = "Showe"
        Me.Showe.Size = New System.Drawing.Size(40, 24)
        Me.Showe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Showe.ToolTipText = "Show pipeline"
        '
        'reverse
        '
        Me.reverse.Image = CType(resources.GetObject("reverse.Image"), System.Drawing.Image)
        Me.reverse.Name = "reverse"
        Me.reverse.Size = New System.Drawing.Size(40, 24)
        Me.reverse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.reverse.ToolTipText = "Reverse current pipeline"
        '
        'pick
        '
        Me.pick.Image = CType(resources.GetObject("pick.Image"), System.Drawing.Image)
        Me.pick.Name = "pick"
        Me.pick.Size = New System.Drawing.Size(40, 24)
        Me.pick.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.pick.ToolTipText = "Pick station"
        '
        'update
        '
        Me.update.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.update.Image = CType(resources.GetObject("update.Image"), System.Drawing.Image)
        Me.update.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.update.Name = "update"
        Me.update.Size = New System.Drawing.Size(40, 24)
        Me.update.ToolTipText = "Export to IFC"
        Me.update.Visible = False
        '
        'pnlManholePrefix
        '
        Me.pnlManholePrefix.AutoSize = True
        Me.pnlManholePrefix.Controls.Add(Me.StartCount)
        Me.pnlManholePrefix.Controls.Add(Me.rtPref)
        Me.pnlManholePrefix.Controls.Add(Me.Label6)
        Me.pnlManholePrefix.Controls.Add(Me.Label5)
        Me.pnlManholePrefix.Controls.Add(Me.Label4)
        Me.pnlManholePrefix.Location = New System.Drawing.Point(10, 600)
        Me.pnlManholePrefix.Name = "pnlManholePrefix"
        Me.pnlManholePrefix.Size = New System.Drawing.Size(273, 78)
        Me.pnlManholePrefix.TabIndex = 30
        '
        'StartCount
        '
        Me.StartCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.StartCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StartCount.Location = New System.Drawing.Point(165, 38)
        Me.StartCount.Margin = New System.Windows.Forms.Padding(6)
        Me.StartCount.Name = "StartCount"
        Me.StartCount.Size = New System.Drawing.Size(84, 29)
        Me.StartCount.TabIndex = 25
        '
        'rtPref
        '
        Me.rtPref.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.rtPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtPref.Location = New System.Drawing.Point(30, 38)
        Me.rtPref.Margin = New System.Windows.Forms.Padding(6)
        Me.rtPref.Name = "rtPref"
        Me.rtPref.Size = New System.Drawing.Size(84, 29)
        Me.rtPref.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(130, 39)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(35, 25)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "M:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(0, 39)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(32, 25)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "N:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(217, 25)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Man. name prefix (N.M)"
        '
        'pnlPipeStationPrefix
        '
        Me.pnlPipeStationPrefix.AutoSize = True
        Me.pnlPipeStationPrefix.Controls.Add(Me.txtPtrefix)
        Me.pnlPipeStationPrefix.Controls.Add(Me.lblPrefix)
        Me.pnlPipeStationPrefix.Location = New System.Drawing.Point(289, 636)
        Me.pnlPipeStationPrefix.Name = "pnlPipeStationPrefix"
        Me.pnlPipeStationPrefix.Size = New System.Drawing.Size(305, 42)
        Me.pnlPipeStationPrefix.TabIndex = 29
        Me.pnlPipeStationPrefix.Visible = False
        '
        'txtPtrefix
        '
        Me.txtPtrefix.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtPtrefix.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPtrefix.Location = New System.Drawing.Point(145, -2)
        Me.txtPtrefix.Margin = New System.Windows.Forms.Padding(6)
        Me.txtPtrefix.Name = "txtPtrefix"
        Me.txtPtrefix.Size = New System.Drawing.Size(135, 29)
        Me.txtPtrefix.TabIndex = 15
        '
        'lblPrefix
        '
        Me.lblPrefix.AutoSize = True
        Me.lblPrefix.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblPrefix.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrefix.ForeColor = System.Drawing.Color.White
        Me.lblPrefix.Location = New System.Drawing.Point(0, 0)
        Me.lblPrefix.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblPrefix.Name = "lblPrefix"
        Me.lblPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrefix.Size = New System.Drawing.Size(145, 25)
        Me.lblPrefix.TabIndex = 14
        Me.lblPrefix.Text = "Station's prefix:"
        '
        'Pipes_horizontalA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(752, 1197)
        Me.Controls.Add(Me.pnlManholePrefix)
        Me.Controls.Add(Me.pnlPipeStationPrefix)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.List_shape)
        Me.Controls.Add(Me.GridRoad)
        Me.Controls.Add(Me.listmanholes)
        Me.Controls.Add(Me.ManholesGrid)
        Me.Controls.Add(Me.Cablemanholes)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me.modeboxcab)
        Me.Controls.Add(Me.Insertion)
        Me.Controls.Add(Me.modebox)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.ToolPipes_Horizontal)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pipes_horizontalA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Layout"
        Me.ToolPipes_Horizontal.ResumeLayout(False)
        Me.ToolPipes_Horizontal.PerformLayout()
        Me.pnlManholePrefix.ResumeLayout(False)
        Me.pnlManholePrefix.PerformLayout()
        Me.pnlPipeStationPrefix.ResumeLayout(False)
        Me.pnlPipeStationPrefix.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class

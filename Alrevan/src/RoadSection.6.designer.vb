Partial Class RoadSection
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadSection))
        Me.ExistLayerSL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ExistLayerSL.Controls.Add(Me.txtCL)
        Me.ExistLayerSL.Controls.Add(Me.txtFL)
        Me.ExistLayerSL.Controls.Add(Me.lblLF)
        Me.ExistLayerSL.Controls.Add(Me.lblExitSL)
        Me.ExistLayerSL.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExistLayerSL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExistLayerSL.Location = New System.Drawing.Point(268, 1059)
        Me.ExistLayerSL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ExistLayerSL.Name = "ExistLayerSL"
        Me.ExistLayerSL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExistLayerSL.Size = New System.Drawing.Size(370, 40)
        Me.ExistLayerSL.TabIndex = 69
        Me.ExistLayerSL.Visible = False
        '
        'txtCL
        '
        Me.txtCL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtCL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCL.Location = New System.Drawing.Point(147, 2)
        Me.txtCL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCL.Name = "txtCL"
        Me.txtCL.Size = New System.Drawing.Size(61, 29)
        Me.txtCL.TabIndex = 0
        '
        'txtFL
        '
        Me.txtFL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtFL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFL.Location = New System.Drawing.Point(270, 2)
        Me.txtFL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtFL.Name = "txtFL"
        Me.txtFL.Size = New System.Drawing.Size(61, 29)
        Me.txtFL.TabIndex = 2
        '
        'lblLF
        '
        Me.lblLF.AutoSize = True
        Me.lblLF.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblLF.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLF.ForeColor = System.Drawing.Color.White
        Me.lblLF.Location = New System.Drawing.Point(210, 8)
        Me.lblLF.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLF.Name = "lblLF"
        Me.lblLF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLF.Size = New System.Drawing.Size(63, 25)
        Me.lblLF.TabIndex = 3
        Me.lblLF.Text = "Fill 1 :"
        '
        'lblExitSL
        '
        Me.lblExitSL.AutoSize = True
        Me.lblExitSL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lblExitSL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExitSL.ForeColor = System.Drawing.Color.White
        Me.lblExitSL.Location = New System.Drawing.Point(0, 6)
        Me.lblExitSL.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblExitSL.Name = "lblExitSL"
        Me.lblExitSL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExitSL.Size = New System.Drawing.Size(155, 25)
        Me.lblExitSL.TabIndex = 1
        Me.lblExitSL.Text = "Slp. left:   Cut 1 :"
        '
        'Ti5
        '
        Me.Ti5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Ti5.Controls.Add(Me.Ti55)
        Me.Ti5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ti5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Ti5.Location = New System.Drawing.Point(1045, 776)
        Me.Ti5.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Ti5.Name = "Ti5"
        Me.Ti5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ti5.Size = New System.Drawing.Size(282, 33)
        Me.Ti5.TabIndex = 54
        Me.Ti5.Text = "Frame3"
        '
        'Ti55
        '
        Me.Ti55.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Ti55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ti55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ti55.ForeColor = System.Drawing.Color.White
        Me.Ti55.Location = New System.Drawing.Point(0, 0)
        Me.Ti55.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Ti55.Name = "Ti55"
        Me.Ti55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ti55.Size = New System.Drawing.Size(278, 29)
        Me.Ti55.TabIndex = 0
        Me.Ti55.Text = "Typical Structure"
        Me.Ti55.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Ti3
        '
        Me.Ti3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Ti3.Controls.Add(Me.Ti33)
        Me.Ti3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ti3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Ti3.Location = New System.Drawing.Point(1045, 831)
        Me.Ti3.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Ti3.Name = "Ti3"
        Me.Ti3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ti3.Size = New System.Drawing.Size(286, 33)
        Me.Ti3.TabIndex = 58
        '
        'Ti33
        '
        Me.Ti33.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Ti33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ti33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ti33.ForeColor = System.Drawing.Color.White
        Me.Ti33.Location = New System.Drawing.Point(0, 0)
        Me.Ti33.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Ti33.Name = "Ti33"
        Me.Ti33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ti33.Size = New System.Drawing.Size(278, 29)
        Me.Ti33.TabIndex = 0
        Me.Ti33.Text = "Typical Designed G.L."
        Me.Ti33.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrBarrier
        '
        Me.FrBarrier.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.FrBarrier.Controls.Add(Me.Panel4)
        Me.FrBarrier.Controls.Add(Me.Wwidth)
        Me.FrBarrier.Controls.Add(Me.SdFlexGrid1)
        Me.FrBarrier.Controls.Add(Me.Label68)
        Me.FrBarrier.Controls.Add(Me.Label69)
        Me.FrBarrier.Controls.Add(Me.Label70)
        Me.FrBarrier.Cursor = System.Windows.Forms.Cursors.Default
        Me.FrBarrier.ForeColor = System.Drawing.Color.White
        Me.FrBarrier.Location = New System.Drawing.Point(1173, 874)
        Me.FrBarrier.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrBarrier.Name = "FrBarrier"
        Me.FrBarrier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrBarrier.Size = New System.Drawing.Size(697, 376)
        Me.FrBarrier.TabIndex = 70
        Me.FrBarrier.Text = "Frame1"
        Me.FrBarrier.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel4.Controls.Add(Me.According)
        Me.Panel4.Controls.Add(Me.Always)
        Me.Panel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel4.Location = New System.Drawing.Point(264, 194)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel4.Size = New System.Drawing.Size(312, 87)
        Me.Panel4.TabIndex = 4
        Me.Panel4.TabStop = True
        '
        'According
        '
        Me.According.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.According.Cursor = System.Windows.Forms.Cursors.Default
        Me.According.ForeColor = System.Drawing.Color.White
        Me.According.Location = New System.Drawing.Point(33, 0)
        Me.According.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.According.Name = "According"
        Me.According.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.According.Size = New System.Drawing.Size(257, 46)
        Me.According.TabIndex = 0
        Me.According.TabStop = True
        Me.According.Text = "According to conditions"
        Me.According.UseVisualStyleBackColor = False
        '
        'Always
        '
        Me.Always.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Always.Checked = True
        Me.Always.Cursor = System.Windows.Forms.Cursors.Default
        Me.Always.ForeColor = System.Drawing.Color.White
        Me.Always.Location = New System.Drawing.Point(33, 38)
        Me.Always.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Always.Name = "Always"
        Me.Always.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Always.Size = New System.Drawing.Size(280, 46)
        Me.Always.TabIndex = 1
        Me.Always.TabStop = True
        Me.Always.Text = "Always"
        Me.Always.UseVisualStyleBackColor = False
        '
        'Wwidth
        '
        Me.Wwidth.AddRow = True
        Me.Wwidth.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeNone
        Me.Wwidth.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.Wwidth.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.Wwidth.CellBackColor = System.Drawing.Color.Black
        Me.Wwidth.CellForeColor = System.Drawing.Color.Black
        Me.Wwidth.CellFormatCols = ""
        Me.Wwidth.CellFormatMask = ""
        Me.Wwidth.Change = False
        Me.Wwidth.col = CType(1, Short)
        Me.Wwidth.Cols = 4
        Me.Wwidth.ColSel = CType(1, Short)
        Me.Wwidth.DeleteFormat = ""
        Me.Wwidth.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.Wwidth.FixedCols = 1
        Me.Wwidth.FixedRows = 1
        Me.Wwidth.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.Wwidth.FontWidth = 0!
        Me.Wwidth.FormatString = "<    |<Offset           |<dH               |<Slope           "
        Me.Wwidth.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.Wwidth.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.Wwidth.GridLineWidth = CType(1, Short)
        Me.Wwidth.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.Wwidth.isDelete = False
        Me.Wwidth.isDeleteRowRaiseEvent = False
        Me.Wwidth.isInsertRowRaiseEvent = False
        Me.Wwidth.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.Wwidth.Location = New System.Drawing.Point(296, 45)
        Me.Wwidth.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Wwidth.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.Wwidth.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.Wwidth.Name = "Wwidth"
        Me.Wwidth.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.Wwidth.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.Wwidth.PopupMenuNew = False
        Me.Wwidth.Redraw = True
        Me.Wwidth.row = CType(1, Short)
        Me.Wwidth.RowHeightMin = 0
        Me.Wwidth.Rows = 4
        Me.Wwidth.RowSel = CType(1, Short)
        Me.Wwidth.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarNone
        Me.Wwidth.ScrollTrack = False
        Me.Wwidth.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.Wwidth.SendTo = True
        Me.Wwidth.Size = New System.Drawing.Size(320, 114)
        Me.Wwidth.TabIndex = 3
        Me.Wwidth.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.Wwidth.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.Wwidth.ToolTipText = ""
        Me.Wwidth.TopRow = CType(1, Short)
        Me.Wwidth.UserCellFormat = False
        '
        'SdFlexGrid1
        '
        Me.SdFlexGrid1.AddRow = True
        Me.SdFlexGrid1.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeNone
        Me.SdFlexGrid1.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.SdFlexGrid1.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.SdFlexGrid1.CellBackColor = System.Drawing.Color.Black
        Me.SdFlexGrid1.CellForeColor = System.Drawing.Color.Black
        Me.SdFlexGrid1.CellFormatCols = ""
        Me.SdFlexGrid1.CellFormatMask = ""
        Me.SdFlexGrid1.Change = False
        Me.SdFlexGrid1.col = CType(1, Short)
        Me.SdFlexGrid1.Cols = 4
        Me.SdFlexGrid1.ColSel = CType(1, Short)
        Me.SdFlexGrid1.DeleteFormat = ""
        Me.SdFlexGrid1.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.SdFlexGrid1.FixedCols = 1
        Me.SdFlexGrid1.FixedRows = 1
        Me.SdFlexGrid1.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.SdFlexGrid1.FontWidth = 0!
        Me.SdFlexGrid1.FormatString = "<    |<Slope          |<Height         | "
        Me.SdFlexGrid1.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.SdFlexGrid1.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.SdFlexGrid1.GridLineWidth = CType(1, Short)
        Me.SdFlexGrid1.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.SdFlexGrid1.isDelete = False
        Me.SdFlexGrid1.isDeleteRowRaiseEvent = False
        Me.SdFlexGrid1.isInsertRowRaiseEvent = False
        Me.SdFlexGrid1.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.SdFlexGrid1.Location = New System.Drawing.Point(0, 45)
        Me.SdFlexGrid1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SdFlexGrid1.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.SdFlexGrid1.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.SdFlexGrid1.Name = "SdFlexGrid1"
        Me.SdFlexGrid1.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.SdFlexGrid1.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.SdFlexGrid1.PopupMenuNew = False
        Me.SdFlexGrid1.Redraw = True
        Me.SdFlexGrid1.row = CType(1, Short)
        Me.SdFlexGrid1.RowHeightMin = 0
        Me.SdFlexGrid1.Rows = 9
        Me.SdFlexGrid1.RowSel = CType(1, Short)
        Me.SdFlexGrid1.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.SdFlexGrid1.ScrollTrack = False
        Me.SdFlexGrid1.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.SdFlexGrid1.SendTo = True
        Me.SdFlexGrid1.Size = New System.Drawing.Size(223, 258)
        Me.SdFlexGrid1.TabIndex = 2
        Me.SdFlexGrid1.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.SdFlexGrid1.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.SdFlexGrid1.ToolTipText = ""
        Me.SdFlexGrid1.TopRow = CType(1, Short)
        Me.SdFlexGrid1.UserCellFormat = False
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label68.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label68.ForeColor = System.Drawing.Color.White
        Me.Label68.Location = New System.Drawing.Point(0, 0)
        Me.Label68.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label68.Size = New System.Drawing.Size(252, 32)
        Me.Label68.TabIndex = 0
        Me.Label68.Text = "Height difference condition:"
        '
        'Label69
        '
        Me.Label69.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label69.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label69.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label69.ForeColor = System.Drawing.Color.White
        Me.Label69.Location = New System.Drawing.Point(0, 312)
        Me.Label69.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label69.Name = "Label69"
        Me.Label69.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label69.Size = New System.Drawing.Size(544, 75)
        Me.Label69.TabIndex = 5
        Me.Label69.Text = "* To enable functionality of ""Guard Rails"" conditions ""Enable automatic guard rai" &
    "ls"" option have to be checked. "
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label70.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label70.ForeColor = System.Drawing.Color.White
        Me.Label70.Location = New System.Drawing.Point(292, 0)
        Me.Label70.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label70.Size = New System.Drawing.Size(148, 32)
        Me.Label70.TabIndex = 1
        Me.Label70.Text = "Working width:"
        '
        'TYRIGHT1
        '
        Me.TYRIGHT1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TYRIGHT1.Controls.Add(Me.TYRFILL1)
        Me.TYRIGHT1.Controls.Add(Me.TYRCUT1)
        Me.TYRIGHT1.Controls.Add(Me.Label49)
        Me.TYRIGHT1.Controls.Add(Me.Label48)
        Me.TYRIGHT1.Controls.Add(Me.Label47)
        Me.TYRIGHT1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TYRIGHT1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TYRIGHT1.Location = New System.Drawing.Point(121, 861)
        Me.TYRIGHT1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRIGHT1.Name = "TYRIGHT1"
        Me.TYRIGHT1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TYRIGHT1.Size = New System.Drawing.Size(363, 40)
        Me.TYRIGHT1.TabIndex = 62
        Me.TYRIGHT1.Text = "Frame2"
        '
        'TYRFILL1
        '
        Me.TYRFILL1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYRFILL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYRFILL1.Location = New System.Drawing.Point(275, 3)
        Me.TYRFILL1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRFILL1.Name = "TYRFILL1"
        Me.TYRFILL1.Size = New System.Drawing.Size(61, 29)
        Me.TYRFILL1.TabIndex = 3
        '
        'TYRCUT1
        '
        Me.TYRCUT1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYRCUT1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYRCUT1.Location = New System.Drawing.Point(150, 3)
        Me.TYRCUT1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRCUT1.Name = "TYRCUT1"
        Me.TYRCUT1.Size = New System.Drawing.Size(61, 29)
        Me.TYRCUT1.TabIndex = 1
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label49.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label49.ForeColor = System.Drawing.Color.White
        Me.Label49.Location = New System.Drawing.Point(0, 8)
        Me.Label49.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label49.Name = "Label49"
        Me.Label49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label49.Size = New System.Drawing.Size(94, 25)
        Me.Label49.TabIndex = 0
        Me.Label49.Text = "Slp. right:"
        '
        'TYLEFT1
        '
        Me.TYLEFT1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TYLEFT1.Controls.Add(Me.TYLFIL1)
        Me.TYLEFT1.Controls.Add(Me.TYLCUT1)
        Me.TYLEFT1.Controls.Add(Me.Label46)
        Me.TYLEFT1.Controls.Add(Me.Label44)
        Me.TYLEFT1.Controls.Add(Me.Label45)
        Me.TYLEFT1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TYLEFT1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TYLEFT1.Location = New System.Drawing.Point(110, 910)
        Me.TYLEFT1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLEFT1.Name = "TYLEFT1"
        Me.TYLEFT1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TYLEFT1.Size = New System.Drawing.Size(363, 40)
        Me.TYLEFT1.TabIndex = 63
        Me.TYLEFT1.Text = "Frame2"
        '
        'TYLFIL1
        '
        Me.TYLFIL1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYLFIL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYLFIL1.Location = New System.Drawing.Point(275, 3)
        Me.TYLFIL1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLFIL1.Name = "TYLFIL1"
        Me.TYLFIL1.Size = New System.Drawing.Size(61, 29)
        Me.TYLFIL1.TabIndex = 3
        '
        'TYLCUT1
        '
        Me.TYLCUT1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYLCUT1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYLCUT1.Location = New System.Drawing.Point(150, 3)
        Me.TYLCUT1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLCUT1.Name = "TYLCUT1"
        Me.TYLCUT1.Size = New System.Drawing.Size(61, 29)
        Me.TYLCUT1.TabIndex = 1
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label45.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label45.ForeColor = System.Drawing.Color.White
        Me.Label45.Location = New System.Drawing.Point(0, 8)
        Me.Label45.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label45.Size = New System.Drawing.Size(82, 25)
        Me.Label45.TabIndex = 0
        Me.Label45.Text = "Slp. left:"
        '
        'Extract1
        '
        Me.Extract1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Extract1.Controls.Add(Me.Panel17)
        Me.Extract1.Controls.Add(Me.Panel16)
        Me.Extract1.Controls.Add(Me.ToolStrip3)
        Me.Extract1.Controls.Add(Me.Picture3)
        Me.Extract1.Controls.Add(Me.type1)
        Me.Extract1.Controls.Add(Me.Toolbar3)
        Me.Extract1.Controls.Add(Me.ModeboxEx)
        Me.Extract1.Controls.Add(Me.lc)
        Me.Extract1.Controls.Add(Me.Roadselect1)
        Me.Extract1.Controls.Add(Me.TypicalList)
        Me.Extract1.Controls.Add(Me.dist2)
        Me.Extract1.Controls.Add(Me.Label777)
        Me.Extract1.Controls.Add(Me.Label333)
        Me.Extract1.Controls.Add(Me.CAP)
        Me.Extract1.Controls.Add(Me.Label111)
        Me.Extract1.Controls.Add(Me.LENRO)
        Me.Extract1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Extract1.ForeColor = System.Drawing.Color.White
        Me.Extract1.Location = New System.Drawing.Point(1511, 18)
        Me.Extract1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Extract1.Name = "Extract1"
        Me.Extract1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Extract1.Size = New System.Drawing.Size(342, 672)
        Me.Extract1.TabIndex = 44
        '
        'Panel17
        '
        Me.Panel17.BackColor = System.Drawing.Color.Black
        Me.Panel17.ForeColor = System.Drawing.Color.Black
        Me.Panel17.Location = New System.Drawing.Point(0, 478)
        Me.Panel17.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(323, 2)
        Me.Panel17.TabIndex = 8
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.Black
        Me.Panel16.ForeColor = System.Drawing.Color.Black
        Me.Panel16.Location = New System.Drawing.Point(0, 570)
        Me.Panel16.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(323, 2)
        Me.Panel16.TabIndex = 11
        '
        'ToolStrip3
        '
        Me.ToolStrip3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Extractb, Me.layoutb, Me.Statusb})
        Me.ToolStrip3.Location = New System.Drawing.Point(7, 526)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip3.Size = New System.Drawing.Size(125, 30)
        Me.ToolStrip3.TabIndex = 10
        '
        'Extractb
        '
        Me.Extractb.Image = CType(resources.GetObject("Extractb.Image"), System.Drawing.Image)
        Me.Extractb.Name = "Extractb"
        Me.Extractb.Size = New System.Drawing.Size(40, 24)
        Me.Extractb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Extractb.ToolTipText = "Extract"
        '
        'layoutb
        '
        Me.layoutb.Image = CType(resources.GetObject("layoutb.Image"), System.Drawing.Image)
        Me.layoutb.Name = "layoutb"
        Me.layoutb.Size = New System.Drawing.Size(40, 24)
        Me.layoutb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.layoutb.ToolTipText = "Create layout"
        '
        'Statusb
        '
        Me.Statusb.Image = CType(resources.GetObject("Statusb.Image"), System.Drawing.Image)
        Me.Statusb.Name = "Statusb"
        Me.Statusb.Size = New System.Drawing.Size(40, 24)
        Me.Statusb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Statusb.ToolTipText = "Options"
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture3.Controls.Add(Me.Exitbutton1)
        Me.Picture3.Controls.Add(Me.Okbutton1)
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.ForeColor = System.Drawing.Color.White
        Me.Picture3.Location = New System.Drawing.Point(48, 602)
        Me.Picture3.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(265, 46)
        Me.Picture3.TabIndex = 13
        Me.Picture3.TabStop = True
        '
        'Exitbutton1
        '
        Me.Exitbutton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton1.Font = New System.Drawing.Font("Tahoma", 7.8!)
        Me.Exitbutton1.ForeColor = System.Drawing.Color.White
        Me.Exitbutton1.Location = New System.Drawing.Point(139, 0)
        Me.Exitbutton1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Exitbutton1.Name = "Exitbutton1"
        Me.Exitbutton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton1.Size = New System.Drawing.Size(122, 39)
        Me.Exitbutton1.TabIndex = 1
        Me.Exitbutton1.Text = "Close"
        Me.Exitbutton1.UseVisualStyleBackColor = False
        '
        'type1
        '
        Me.type1.BackColor = System.Drawing.SystemColors.Window
        Me.type1.Cursor = System.Windows.Forms.Cursors.Default
        Me.type1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.type1.ItemHeight = 24
        Me.type1.Items.AddRange(New Object() {"Circle/Arc", "Lines", "LWPolyline", "Polylines"})
        Me.type1.Location = New System.Drawing.Point(59, 622)
        Me.type1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.type1.Name = "type1"
        Me.type1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.type1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.type1.Size = New System.Drawing.Size(247, 28)
        Me.type1.Sorted = True
        Me.type1.TabIndex = 14
        Me.type1.Visible = False
        '
        'Toolbar3
        '
        Me.Toolbar3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar3.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openb, Me.Saveb, Me.Eraseb, Me.EraseAll, Me.SuperEleb, Me.Copyb, Me.Paste})
        Me.Toolbar3.Location = New System.Drawing.Point(7, 483)
        Me.Toolbar3.Name = "Toolbar3"
        Me.Toolbar3.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar3.Size = New System.Drawing.Size(285, 30)
        Me.Toolbar3.TabIndex = 9
        '
        'openb
        '
        Me.openb.Image = CType(resources.GetObject("openb.Image"), System.Drawing.Image)
        Me.openb.Name = "openb"
        Me.openb.Size = New System.Drawing.Size(40, 24)
        Me.openb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.openb.ToolTipText = "Load sections from text file"
        '
        'Saveb
        '
        Me.Saveb.Image = CType(resources.GetObject("Saveb.Image"), System.Drawing.Image)
        Me.Saveb.Name = "Saveb"
        Me.Saveb.Size = New System.Drawing.Size(40, 24)
        Me.Saveb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveb.ToolTipText = "Save sections to file"
        '
        'Eraseb
        '
        Me.Eraseb.Image = CType(resources.GetObject("Eraseb.Image"), System.Drawing.Image)
        Me.Eraseb.Name = "Eraseb"
        Me.Eraseb.Size = New System.Drawing.Size(40, 24)
        Me.Eraseb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Eraseb.ToolTipText = "Erase current section"
        '
        'EraseAll
        '
        Me.EraseAll.Image = CType(resources.GetObject("EraseAll.Image"), System.Drawing.Image)
        Me.EraseAll.Name = "EraseAll"
        Me.EraseAll.Size = New System.Drawing.Size(40, 24)
        Me.EraseAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EraseAll.ToolTipText = "Clear all sections"
        '
        'SuperEleb
        '
        Me.SuperEleb.Image = CType(resources.GetObject("SuperEleb.Image"), System.Drawing.Image)
        Me.SuperEleb.Name = "SuperEleb"
        Me.SuperEleb.Size = New System.Drawing.Size(40, 24)
        Me.SuperEleb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SuperEleb.ToolTipText = "Super Elevations"
        '
        'Copyb
        '
        Me.Copyb.Image = CType(resources.GetObject("Copyb.Image"), System.Drawing.Image)
        Me.Copyb.Name = "Copyb"
        Me.Copyb.Size = New System.Drawing.Size(40, 24)
        Me.Copyb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copyb.ToolTipText = "Copy current tables to clipboard"
        '
        'Paste
        '
        Me.Paste.Image = CType(resources.GetObject("Paste.Image"), System.Drawing.Image)
        Me.Paste.Name = "Paste"
        Me.Paste.Size = New System.Drawing.Size(40, 24)
        Me.Paste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste.ToolTipText = "Paste all from clipboard"
        '
        'ModeboxEx
        '
        Me.ModeboxEx.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ModeboxEx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ModeboxEx.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeboxEx.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ModeboxEx.IntegralHeight = False
        Me.ModeboxEx.ItemHeight = 24
        Me.ModeboxEx.Items.AddRange(New Object() {"Unused", "Pick"})
        Me.ModeboxEx.Location = New System.Drawing.Point(14, 356)
        Me.ModeboxEx.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ModeboxEx.Name = "ModeboxEx"
        Me.ModeboxEx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeboxEx.Size = New System.Drawing.Size(84, 50)
        Me.ModeboxEx.TabIndex = 5
        Me.ModeboxEx.TabStop = False
        '
        'lc
        '
        Me.lc.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lc.ItemHeight = 24
        Me.lc.Location = New System.Drawing.Point(7, 278)
        Me.lc.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.lc.Name = "lc"
        Me.lc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lc.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lc.Size = New System.Drawing.Size(294, 26)
        Me.lc.Sorted = True
        Me.lc.TabIndex = 4
        Me.lc.Visible = False
        '
        'Roadselect1
        '
        Me.Roadselect1.BackColor = System.Drawing.SystemColors.Window
        Me.Roadselect1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Roadselect1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Roadselect1.Location = New System.Drawing.Point(74, 6)
        Me.Roadselect1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Roadselect1.Name = "Roadselect1"
        Me.Roadselect1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Roadselect1.Size = New System.Drawing.Size(232, 32)
        Me.Roadselect1.TabIndex = 0
        '
        'TypicalList
        '
        Me.TypicalList.AddRow = True
        Me.TypicalList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.TypicalList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.TypicalList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.TypicalList.CellBackColor = System.Drawing.Color.Black
        Me.TypicalList.CellForeColor = System.Drawing.Color.Black
        Me.TypicalList.CellFormatCols = ""
        Me.TypicalList.CellFormatMask = ""
        Me.TypicalList.Change = False
        Me.TypicalList.col = CType(0, Short)
        Me.TypicalList.Cols = 13
        Me.TypicalList.ColSel = CType(0, Short)
        Me.TypicalList.DeleteFormat = ""
        Me.TypicalList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.TypicalList.FixedCols = 0
        Me.TypicalList.FixedRows = 1
        Me.TypicalList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.TypicalList.FontWidth = 0!
        Me.TypicalList.FormatString = "      |<From St.         |< To ST.                    |  |  |  |  |  |  |  |           "
        Me.TypicalList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.TypicalList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.TypicalList.GridLineWidth = CType(1, Short)
        Me.TypicalList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.TypicalList.isDelete = False
        Me.TypicalList.isDeleteRowRaiseEvent = False
        Me.TypicalList.isInsertRowRaiseEvent = False
        Me.TypicalList.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.TypicalList.Location = New System.Drawing.Point(14, 54)
        Me.TypicalList.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TypicalList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.TypicalList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.TypicalList.Name = "TypicalList"
        Me.TypicalList.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.TypicalList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.TypicalList.PopupMenuNew = False
        Me.TypicalList.Redraw = True
        Me.TypicalList.row = CType(1, Short)
        Me.TypicalList.RowHeightMin = 0
        Me.TypicalList.Rows = 2
        Me.TypicalList.RowSel = CType(1, Short)
        Me.TypicalList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.TypicalList.ScrollTrack = False
        Me.TypicalList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.TypicalList.SendTo = False
        Me.TypicalList.Size = New System.Drawing.Size(296, 285)
        Me.TypicalList.TabIndex = 2
        Me.TypicalList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.TypicalList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.TypicalList.ToolTipText = ""
        Me.TypicalList.TopRow = CType(1, Short)
        Me.TypicalList.UserCellFormat = False
        '
        'dist2
        '
        Me.dist2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dist2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dist2.Cursor = System.Windows.Forms.Cursors.Default
        Me.dist2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.dist2.Location = New System.Drawing.Point(183, 429)
        Me.dist2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.dist2.Name = "dist2"
        Me.dist2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dist2.Size = New System.Drawing.Size(135, 32)
        Me.dist2.TabIndex = 7
        '
        'Label777
        '
        Me.Label777.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label777.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label777.ForeColor = System.Drawing.Color.White
        Me.Label777.Location = New System.Drawing.Point(28, 430)
        Me.Label777.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label777.Name = "Label777"
        Me.Label777.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label777.Size = New System.Drawing.Size(147, 32)
        Me.Label777.TabIndex = 6
        Me.Label777.Text = "Road's length :"
        Me.Label777.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label333
        '
        Me.Label333.BackColor = System.Drawing.SystemColors.Control
        Me.Label333.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label333.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label333.Location = New System.Drawing.Point(65, 246)
        Me.Label333.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label333.Name = "Label333"
        Me.Label333.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label333.Size = New System.Drawing.Size(208, 32)
        Me.Label333.TabIndex = 3
        Me.Label333.Text = "layers"
        Me.Label333.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CAP
        '
        Me.CAP.BackColor = System.Drawing.SystemColors.Control
        Me.CAP.Cursor = System.Windows.Forms.Cursors.Default
        Me.CAP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CAP.Location = New System.Drawing.Point(70, 598)
        Me.CAP.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.CAP.Name = "CAP"
        Me.CAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CAP.Size = New System.Drawing.Size(208, 32)
        Me.CAP.TabIndex = 12
        Me.CAP.Text = "Entities"
        Me.CAP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CAP.Visible = False
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label111.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label111.ForeColor = System.Drawing.Color.White
        Me.Label111.Location = New System.Drawing.Point(14, 10)
        Me.Label111.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label111.Name = "Label111"
        Me.Label111.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label111.Size = New System.Drawing.Size(64, 25)
        Me.Label111.TabIndex = 1
        Me.Label111.Text = "Road:"
        '
        'LENRO
        '
        Me.LENRO.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LENRO.Cursor = System.Windows.Forms.Cursors.Default
        Me.LENRO.ForeColor = System.Drawing.Color.White
        Me.LENRO.Location = New System.Drawing.Point(104, 657)
        Me.LENRO.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.LENRO.Name = "LENRO"
        Me.LENRO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LENRO.Size = New System.Drawing.Size(187, 30)
        Me.LENRO.TabIndex = 15
        Me.LENRO.Text = "ROAD LENGTH"
        Me.LENRO.Visible = False
        '
        'LeftT
        '
        Me.LeftT.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LeftT.Cursor = System.Windows.Forms.Cursors.Default
        Me.LeftT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LeftT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LeftT.Items.AddRange(New Object() {"Existing G.L.", "Designed G.L.", "Structure", "Left ditch", "Right ditch", "Berms", "SideSlopes by road height", "References", "Land development", "Beside road", "Changing SideSlopes ", "Guard rails"})
        Me.LeftT.Location = New System.Drawing.Point(279, 1017)
        Me.LeftT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.LeftT.Name = "LeftT"
        Me.LeftT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LeftT.Size = New System.Drawing.Size(264, 32)
        Me.LeftT.TabIndex = 67
        '
        'RightT
        '
        Me.RightT.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.RightT.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RightT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RightT.Items.AddRange(New Object() {"Existing G.L.", "Designed G.L.", "Structure", "Left ditch", "Right ditch", "Berms", "SideSlopes by road height", "References", "Land development", "Beside road", "Changing SideSlopes ", "Guard rails"})
        Me.RightT.Location = New System.Drawing.Point(301, 514)
        Me.RightT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RightT.Name = "RightT"
        Me.RightT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightT.Size = New System.Drawing.Size(257, 32)
        Me.RightT.TabIndex = 29
        '
        'CoordCrossFrame
        '
        Me.CoordCrossFrame.BackColor = System.Drawing.SystemColors.Control
        Me.CoordCrossFrame.Controls.Add(Me.ProgressBarRoadSections)
        Me.CoordCrossFrame.Controls.Add(Me.CoordCross)
        Me.CoordCrossFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.CoordCrossFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CoordCrossFrame.Location = New System.Drawing.Point(6, 963)
        Me.CoordCrossFrame.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CoordCrossFrame.Name = "CoordCrossFrame"
        Me.CoordCrossFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CoordCrossFrame.Size = New System.Drawing.Size(518, 30)
        Me.CoordCrossFrame.TabIndex = 64
        '
        'ProgressBarRoadSections
        '
        Me.ProgressBarRoadSections.Location = New System.Drawing.Point(345, 2)
        Me.ProgressBarRoadSections.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ProgressBarRoadSections.Name = "ProgressBarRoadSections"
        Me.ProgressBarRoadSections.Size = New System.Drawing.Size(1100, 27)
        Me.ProgressBarRoadSections.TabIndex = 1
        Me.ProgressBarRoadSections.Visible = False
        '
        'CoordCross
        '
        Me.CoordCross.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CoordCross.Cursor = System.Windows.Forms.Cursors.Default
        Me.CoordCross.ForeColor = System.Drawing.Color.White
        Me.CoordCross.Location = New System.Drawing.Point(1, 2)
        Me.CoordCross.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.CoordCross.Name = "CoordCross"
        Me.CoordCross.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CoordCross.Size = New System.Drawing.Size(0, 27)
        Me.CoordCross.TabIndex = 0
        '
        'RoadSectionsList1
        '
        Me.RoadSectionsList1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.RoadSectionsList1.Controls.Add(Me.Panel7)
        Me.RoadSectionsList1.Controls.Add(Me.Panel6)
        Me.RoadSectionsList1.Controls.Add(Me.Panel5)
        Me.RoadSectionsList1.Controls.Add(Me.Label67)
        Me.RoadSectionsList1.Controls.Add(Me.Toolbar6)
        Me.RoadSectionsList1.Controls.Add(Me.ToolStrip2)
        Me.RoadSectionsList1.Controls.Add(Me.ToolStrip1)
        Me.RoadSectionsList1.Controls.Add(Me.HideIntermediate)
        Me.RoadSectionsList1.Controls.Add(Me.panelAppyCloseButtons)
        Me.RoadSectionsList1.Controls.Add(Me.SectionsList)
        Me.RoadSectionsList1.Controls.Add(Me.block)
        Me.RoadSectionsList1.Controls.Add(Me.Roadselect)
        Me.RoadSectionsList1.Controls.Add(Me.Frame9)
        Me.RoadSectionsList1.Controls.Add(Me.Toolbar5)
        Me.RoadSectionsList1.Controls.Add(Me.Lab7)
        Me.RoadSectionsList1.Controls.Add(Me.Lef1)
        Me.RoadSectionsList1.Controls.Add(Me.Righ1)
        Me.RoadSectionsList1.Controls.Add(Me.Left5)
        Me.RoadSectionsList1.Controls.Add(Me.Right5)
        Me.RoadSectionsList1.Controls.Add(Me.Lab1)
        Me.RoadSectionsList1.Controls.Add(Me.dist1)
        Me.RoadSectionsList1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RoadSectionsList1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RoadSectionsList1.Location = New System.Drawing.Point(638, 0)
        Me.RoadSectionsList1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RoadSectionsList1.Name = "RoadSectionsList1"
        Me.RoadSectionsList1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RoadSectionsList1.Size = New System.Drawing.Size(341, 1106)
        Me.RoadSectionsList1.TabIndex = 53
        Me.RoadSectionsList1.Text = "Frame7"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Black
        Me.Panel7.ForeColor = System.Drawing.Color.Black
        Me.Panel7.Location = New System.Drawing.Point(0, 800)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(323, 2)
        Me.Panel7.TabIndex = 13
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Black
        Me.Panel6.ForeColor = System.Drawing.Color.Black
        Me.Panel6.Location = New System.Drawing.Point(0, 944)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(323, 2)
        Me.Panel6.TabIndex = 17
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Black
        Me.Panel5.ForeColor = System.Drawing.Color.Black
        Me.Panel5.Location = New System.Drawing.Point(0, 990)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(323, 2)
        Me.Panel5.TabIndex = 19
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label67.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label67.ForeColor = System.Drawing.Color.White
        Me.Label67.Location = New System.Drawing.Point(14, 711)
        Me.Label67.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label67.Size = New System.Drawing.Size(138, 26)
        Me.Label67.TabIndex = 7
        Me.Label67.Text = "Sections width"
        '
        'Toolbar6
        '
        Me.Toolbar6.AllowMerge = False
        Me.Toolbar6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar6.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar6.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar6.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Copy_All, Me.Paste_All, Me.GetAll, Me.GetDall, Me.TopoClearall, Me.ramp, Me.DhCMD})
        Me.Toolbar6.Location = New System.Drawing.Point(6, 946)
        Me.Toolbar6.Name = "Toolbar6"
        Me.Toolbar6.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar6.Size = New System.Drawing.Size(285, 30)
        Me.Toolbar6.TabIndex = 18
        '
        'Copy_All
        '
        Me.Copy_All.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Copy_All.Image = CType(resources.GetObject("Copy_All.Image"), System.Drawing.Image)
        Me.Copy_All.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Copy_All.Name = "Copy_All"
        Me.Copy_All.Size = New System.Drawing.Size(40, 24)
        Me.Copy_All.Text = "ToolStripButton6"
        Me.Copy_All.ToolTipText = "Copy all to clipboard"
        '
        'Paste_All
        '
        Me.Paste_All.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Paste_All.Image = CType(resources.GetObject("Paste_All.Image"), System.Drawing.Image)
        Me.Paste_All.Name = "Paste_All"
        Me.Paste_All.Size = New System.Drawing.Size(40, 24)
        Me.Paste_All.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste_All.ToolTipText = "Paste all from clipboard"
        '
        'GetAll
        '
        Me.GetAll.Image = CType(resources.GetObject("GetAll.Image"), System.Drawing.Image)
        Me.GetAll.Name = "GetAll"
        Me.GetAll.Size = New System.Drawing.Size(40, 24)
        Me.GetAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetAll.ToolTipText = "Get topo data for all sections"
        '
        'GetDall
        '
        Me.GetDall.Image = CType(resources.GetObject("GetDall.Image"), System.Drawing.Image)
        Me.GetDall.Name = "GetDall"
        Me.GetDall.Size = New System.Drawing.Size(40, 24)
        Me.GetDall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetDall.ToolTipText = "Get design data for all sections"
        '
        'TopoClearall
        '
        Me.TopoClearall.Image = CType(resources.GetObject("TopoClearall.Image"), System.Drawing.Image)
        Me.TopoClearall.Name = "TopoClearall"
        Me.TopoClearall.Size = New System.Drawing.Size(40, 24)
        Me.TopoClearall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TopoClearall.ToolTipText = "Clear data in current table"
        '
        'ramp
        '
        Me.ramp.Image = CType(resources.GetObject("ramp.Image"), System.Drawing.Image)
        Me.ramp.Name = "ramp"
        Me.ramp.Size = New System.Drawing.Size(40, 24)
        Me.ramp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ramp.ToolTipText = "Get side roads"
        '
        'DhCMD
        '
        Me.DhCMD.Image = CType(resources.GetObject("DhCMD.Image"), System.Drawing.Image)
        Me.DhCMD.Name = "DhCMD"
        Me.DhCMD.Size = New System.Drawing.Size(40, 24)
        Me.DhCMD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DhCMD.ToolTipText = "Add dH to  sections to be selected"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuickSect, Me.attachditch})
        Me.ToolStrip2.Location = New System.Drawing.Point(6, 891)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip2.Size = New System.Drawing.Size(85, 30)
        Me.ToolStrip2.TabIndex = 16
        '
        'QuickSect
        '
        Me.QuickSect.Image = CType(resources.GetObject("QuickSect.Image"), System.Drawing.Image)
        Me.QuickSect.Name = "QuickSect"
        Me.QuickSect.Size = New System.Drawing.Size(40, 24)
        Me.QuickSect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.QuickSect.ToolTipText = "Quick sections view"
        '
        'attachditch
        '
        Me.attachditch.Image = CType(resources.GetObject("attachditch.Image"), System.Drawing.Image)
        Me.attachditch.Name = "attachditch"
        Me.attachditch.Size = New System.Drawing.Size(40, 24)
        Me.attachditch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.attachditch.ToolTipText = "Attach ditch to line"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SuperEle, Me.InterP, Me.UTIL5, Me.AttachLine, Me.Statusbutton, Me.Layersb, Me.UpdateDesign})
        Me.ToolStrip1.Location = New System.Drawing.Point(7, 849)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(285, 30)
        Me.ToolStrip1.TabIndex = 15
        '
        'SuperEle
        '
        Me.SuperEle.Image = CType(resources.GetObject("SuperEle.Image"), System.Drawing.Image)
        Me.SuperEle.Name = "SuperEle"
        Me.SuperEle.Size = New System.Drawing.Size(40, 24)
        Me.SuperEle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SuperEle.ToolTipText = "Super Elevations"
        '
        'InterP
        '
        Me.InterP.Image = CType(resources.GetObject("InterP.Image"), System.Drawing.Image)
        Me.InterP.Name = "InterP"
        Me.InterP.Size = New System.Drawing.Size(40, 24)
        Me.InterP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.InterP.ToolTipText = "Interpolate empty sections"
        '
        'UTIL5
        '
        Me.UTIL5.Image = CType(resources.GetObject("UTIL5.Image"), System.Drawing.Image)
        Me.UTIL5.Name = "UTIL5"
        Me.UTIL5.Size = New System.Drawing.Size(40, 24)
        Me.UTIL5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.UTIL5.ToolTipText = "Get references by layers"
        '
        'AttachLine
        '
        Me.AttachLine.Image = CType(resources.GetObject("AttachLine.Image"), System.Drawing.Image)
        Me.AttachLine.Name = "AttachLine"
        Me.AttachLine.Size = New System.Drawing.Size(40, 24)
        Me.AttachLine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.AttachLine.ToolTipText = "Attach Lines to Roads"
        '
        'Statusbutton
        '
        Me.Statusbutton.Image = CType(resources.GetObject("Statusbutton.Image"), System.Drawing.Image)
        Me.Statusbutton.Name = "Statusbutton"
        Me.Statusbutton.Size = New System.Drawing.Size(40, 24)
        Me.Statusbutton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Statusbutton.ToolTipText = "Options"
        '
        'Layersb
        '
        Me.Layersb.Image = CType(resources.GetObject("Layersb.Image"), System.Drawing.Image)
        Me.Layersb.Name = "Layersb"
        Me.Layersb.Size = New System.Drawing.Size(40, 24)
        Me.Layersb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Layersb.ToolTipText = "Insert Layers"
        '
        'UpdateDesign
        '
        Me.UpdateDesign.Image = CType(resources.GetObject("UpdateDesign.Image"), System.Drawing.Image)
        Me.UpdateDesign.Name = "UpdateDesign"
        Me.UpdateDesign.Size = New System.Drawing.Size(40, 24)
        Me.UpdateDesign.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.UpdateDesign.ToolTipText = "Update Design G.L. by Structure sub layers"
        '
        'HideIntermediate
        '
        Me.HideIntermediate.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.HideIntermediate.Checked = True
        Me.HideIntermediate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HideIntermediate.Cursor = System.Windows.Forms.Cursors.Default
        Me.HideIntermediate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HideIntermediate.ForeColor = System.Drawing.Color.White
        Me.HideIntermediate.Location = New System.Drawing.Point(14, 615)
        Me.HideIntermediate.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.HideIntermediate.Name = "HideIntermediate"
        Me.HideIntermediate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HideIntermediate.Size = New System.Drawing.Size(309, 46)
        Me.HideIntermediate.TabIndex = 4
        Me.HideIntermediate.Text = "Hide intermediate sections"
        Me.HideIntermediate.UseVisualStyleBackColor = False
        '
        'panelAppyCloseButtons
        '
        Me.panelAppyCloseButtons.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.panelAppyCloseButtons.Controls.Add(Me.Exitbutton)
        Me.panelAppyCloseButtons.Controls.Add(Me.okbutton)
        Me.panelAppyCloseButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.panelAppyCloseButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.panelAppyCloseButtons.Location = New System.Drawing.Point(44, 1030)
        Me.panelAppyCloseButtons.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.panelAppyCloseButtons.Name = "panelAppyCloseButtons"
        Me.panelAppyCloseButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.panelAppyCloseButtons.Size = New System.Drawing.Size(280, 63)
        Me.panelAppyCloseButtons.TabIndex = 20
        Me.panelAppyCloseButtons.TabStop = True
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(139, 9)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(122, 39)
        Me.Exitbutton.TabIndex = 1
        Me.Exitbutton.Text = "Close"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(0, 9)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(122, 39)
        Me.okbutton.TabIndex = 0
        Me.okbutton.Text = "Apply"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'SectionsList
        '
        Me.SectionsList.AddRow = True
        Me.SectionsList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.SectionsList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.SectionsList.BackColor = System.Drawing.Color.White
        Me.SectionsList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.SectionsList.CellBackColor = System.Drawing.Color.Black
        Me.SectionsList.CellForeColor = System.Drawing.Color.Black
        Me.SectionsList.CellFormatCols = ""
        Me.SectionsList.CellFormatMask = ""
        Me.SectionsList.Change = False
        Me.SectionsList.col = CType(0, Short)
        Me.SectionsList.Cols = 16
        Me.SectionsList.ColSel = CType(0, Short)
        Me.SectionsList.DeleteFormat = "$"
        Me.SectionsList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.SectionsList.FixedCols = 0
        Me.SectionsList.FixedRows = 1
        Me.SectionsList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.SectionsList.FontWidth = 0!
        Me.SectionsList.ForeColor = System.Drawing.Color.White
        Me.SectionsList.FormatString = "<    |< Name         |< Station               |<      |"""
        Me.SectionsList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.SectionsList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.SectionsList.GridLineWidth = CType(1, Short)
        Me.SectionsList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.SectionsList.isDelete = True
        Me.SectionsList.isDeleteRowRaiseEvent = False
        Me.SectionsList.isInsertRowRaiseEvent = False
        Me.SectionsList.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.SectionsList.Location = New System.Drawing.Point(14, 62)
        Me.SectionsList.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SectionsList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.SectionsList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.SectionsList.Name = "SectionsList"
        Me.SectionsList.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
    End Sub

End Class

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadSection))
        Me.SectionsList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.SectionsList.PopupMenuNew = False
        Me.SectionsList.Redraw = True
        Me.SectionsList.Row = 1
        Me.SectionsList.RowHeightMin = 0
        Me.SectionsList.Rows = 2
        Me.SectionsList.RowSel = 1
        Me.SectionsList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.SectionsList.ScrollTrack = False
        Me.SectionsList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.SectionsList.SendTo = False
        Me.SectionsList.Size = New System.Drawing.Size(308, 543)
        Me.SectionsList.TabIndex = 2
        Me.SectionsList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.SectionsList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.SectionsList.ToolTipText = ""
        Me.SectionsList.TopRow = 1
        Me.SectionsList.UserCellFormat = False
        Me.Roadselect.BackColor = System.Drawing.SystemColors.Window
        Me.Roadselect.Cursor = System.Windows.Forms.Cursors.Default
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Roadselect.Location = New System.Drawing.Point(106, 6)
        Me.Roadselect.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Roadselect.Name = "Roadselect"
        Me.Roadselect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Roadselect.Size = New System.Drawing.Size(214, 32)
        Me.Roadselect.TabIndex = 1
        Me.Frame9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Frame9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame9.Location = New System.Drawing.Point(154, 723)
        Me.Frame9.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(168, 2)
        Me.Frame9.TabIndex = 8
        Me.Toolbar5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar5.Dock = System.Windows.Forms.DockStyle.None
        Me.Toolbar5.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar5.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.News, Me.Loadfrom_button, Me.Saveas_button, Me.Erase_button, Me.TopoClear1, Me.layout, Me.Find})
        Me.Toolbar5.Location = New System.Drawing.Point(7, 807)
        Me.Toolbar5.Name = "Toolbar5"
        Me.Toolbar5.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar5.Size = New System.Drawing.Size(285, 30)
        Me.Toolbar5.TabIndex = 14
        Me.News.Image = CType(resources.GetObject("News.Image"), System.Drawing.Image)
        Me.News.Name = "News"
        Me.News.Size = New System.Drawing.Size(40, 24)
        Me.News.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.News.ToolTipText = "Define sections"
        Me.Loadfrom_button.Image = CType(resources.GetObject("Loadfrom_button.Image"), System.Drawing.Image)
        Me.Loadfrom_button.Name = "Loadfrom_button"
        Me.Loadfrom_button.Size = New System.Drawing.Size(40, 24)
        Me.Loadfrom_button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Loadfrom_button.ToolTipText = "Load sections from text file"
        Me.Saveas_button.Image = CType(resources.GetObject("Saveas_button.Image"), System.Drawing.Image)
        Me.Saveas_button.Name = "Saveas_button"
        Me.Saveas_button.Size = New System.Drawing.Size(40, 24)
        Me.Saveas_button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveas_button.ToolTipText = "Save sections to file"
        Me.Erase_button.Image = CType(resources.GetObject("Erase_button.Image"), System.Drawing.Image)
        Me.Erase_button.Name = "Erase_button"
        Me.Erase_button.Size = New System.Drawing.Size(40, 24)
        Me.Erase_button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erase_button.ToolTipText = "Erase current section"
        Me.TopoClear1.Image = CType(resources.GetObject("TopoClear1.Image"), System.Drawing.Image)
        Me.TopoClear1.Name = "TopoClear1"
        Me.TopoClear1.Size = New System.Drawing.Size(40, 24)
        Me.TopoClear1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TopoClear1.ToolTipText = "Clear all sections"
        Me.layout.Image = CType(resources.GetObject("layout.Image"), System.Drawing.Image)
        Me.layout.Name = "layout"
        Me.layout.Size = New System.Drawing.Size(40, 24)
        Me.layout.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.layout.ToolTipText = "Create layout"
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(40, 24)
        Me.Find.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Find.ToolTipText = "Find section"
        Me.Lab7.AutoSize = True
        Me.Lab7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Lab7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab7.ForeColor = System.Drawing.Color.White
        Me.Lab7.Location = New System.Drawing.Point(14, 672)
        Me.Lab7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lab7.Name = "Lab7"
        Me.Lab7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lab7.Size = New System.Drawing.Size(141, 25)
        Me.Lab7.TabIndex = 5
        Me.Lab7.Text = "Road's length :"
        Me.Lef1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Lef1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lef1.ForeColor = System.Drawing.Color.White
        Me.Lef1.Location = New System.Drawing.Point(14, 753)
        Me.Lef1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lef1.Name = "Lef1"
        Me.Lef1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lef1.Size = New System.Drawing.Size(51, 30)
        Me.Lef1.TabIndex = 10
        Me.Lef1.Text = "Left:"
        Me.Lef1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Righ1.AutoSize = True
        Me.Righ1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Righ1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Righ1.ForeColor = System.Drawing.Color.White
        Me.Righ1.Location = New System.Drawing.Point(169, 753)
        Me.Righ1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Righ1.Name = "Righ1"
        Me.Righ1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Righ1.Size = New System.Drawing.Size(62, 25)
        Me.Righ1.TabIndex = 11
        Me.Righ1.Text = "Right:"
        Me.Righ1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Left5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Left5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Left5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Left5.ForeColor = System.Drawing.Color.Silver
        Me.Left5.Location = New System.Drawing.Point(69, 752)
        Me.Left5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Left5.Name = "Left5"
        Me.Left5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Left5.Size = New System.Drawing.Size(84, 29)
        Me.Left5.TabIndex = 9
        Me.Left5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Right5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Right5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Right5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Right5.ForeColor = System.Drawing.Color.Silver
        Me.Right5.Location = New System.Drawing.Point(234, 752)
        Me.Right5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Right5.Name = "Right5"
        Me.Right5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Right5.Size = New System.Drawing.Size(84, 29)
        Me.Right5.TabIndex = 12
        Me.Right5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Lab1.AutoSize = True
        Me.Lab1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Lab1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab1.ForeColor = System.Drawing.Color.White
        Me.Lab1.Location = New System.Drawing.Point(21, 14)
        Me.Lab1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Lab1.Name = "Lab1"
        Me.Lab1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lab1.Size = New System.Drawing.Size(64, 25)
        Me.Lab1.TabIndex = 0
        Me.Lab1.Text = "Road:"
        Me.dist1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.dist1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dist1.Cursor = System.Windows.Forms.Cursors.Default
        Me.dist1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dist1.Location = New System.Drawing.Point(192, 672)
        Me.dist1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.dist1.Name = "dist1"
        Me.dist1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.dist1.Size = New System.Drawing.Size(127, 29)
        Me.dist1.TabIndex = 6
        Me.CostT.BackColor = System.Drawing.SystemColors.Window
        Me.CostT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CostT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CostT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CostT.Items.AddRange(New Object() {"0-None", "1-Asphalt", "2-Contours", "3-Sidewalk", "4-Garden", "5-None", "6-Block", "7-In cut only", "8-In fill only"})
        Me.CostT.Location = New System.Drawing.Point(1232, 546)
        Me.CostT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CostT.Name = "CostT"
        Me.CostT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CostT.Size = New System.Drawing.Size(130, 32)
        Me.CostT.TabIndex = 35
        Me.CostT.Visible = False
        Me.TYRIGHT.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TYRIGHT.Controls.Add(Me.TYRFILL)
        Me.TYRIGHT.Controls.Add(Me.TYRCUT)
        Me.TYRIGHT.Controls.Add(Me.Label38)
        Me.TYRIGHT.Controls.Add(Me.Label37)
        Me.TYRIGHT.Controls.Add(Me.Label39)
        Me.TYRIGHT.Cursor = System.Windows.Forms.Cursors.Default
        Me.TYRIGHT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TYRIGHT.Location = New System.Drawing.Point(117, 813)
        Me.TYRIGHT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRIGHT.Name = "TYRIGHT"
        Me.TYRIGHT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TYRIGHT.Size = New System.Drawing.Size(363, 40)
        Me.TYRIGHT.TabIndex = 57
        Me.TYRIGHT.Text = "Frame2"
        Me.TYRFILL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYRFILL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYRFILL.Location = New System.Drawing.Point(275, 3)
        Me.TYRFILL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRFILL.Name = "TYRFILL"
        Me.TYRFILL.Size = New System.Drawing.Size(61, 29)
        Me.TYRFILL.TabIndex = 3
        Me.TYRCUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYRCUT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYRCUT.Location = New System.Drawing.Point(150, 3)
        Me.TYRCUT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYRCUT.Name = "TYRCUT"
        Me.TYRCUT.Size = New System.Drawing.Size(61, 29)
        Me.TYRCUT.TabIndex = 1
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.White
        Me.Label39.Location = New System.Drawing.Point(0, 8)
        Me.Label39.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(94, 25)
        Me.Label39.TabIndex = 0
        Me.Label39.Text = "Slp. right:"
        Me.TYLEFT.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TYLEFT.Controls.Add(Me.TYLFIL)
        Me.TYLEFT.Controls.Add(Me.TYLCUT)
        Me.TYLEFT.Controls.Add(Me.Label36)
        Me.TYLEFT.Controls.Add(Me.Label34)
        Me.TYLEFT.Controls.Add(Me.Label35)
        Me.TYLEFT.Cursor = System.Windows.Forms.Cursors.Default
        Me.TYLEFT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TYLEFT.Location = New System.Drawing.Point(117, 760)
        Me.TYLEFT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLEFT.Name = "TYLEFT"
        Me.TYLEFT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TYLEFT.Size = New System.Drawing.Size(363, 40)
        Me.TYLEFT.TabIndex = 52
        Me.TYLEFT.Text = "Frame2"
        Me.TYLFIL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYLFIL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYLFIL.Location = New System.Drawing.Point(275, 3)
        Me.TYLFIL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLFIL.Name = "TYLFIL"
        Me.TYLFIL.Size = New System.Drawing.Size(61, 29)
        Me.TYLFIL.TabIndex = 1
        Me.TYLCUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TYLCUT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TYLCUT.Location = New System.Drawing.Point(150, 3)
        Me.TYLCUT.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.TYLCUT.Name = "TYLCUT"
        Me.TYLCUT.Size = New System.Drawing.Size(61, 29)
        Me.TYLCUT.TabIndex = 0
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(0, 8)
        Me.Label36.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(94, 32)
        Me.Label36.TabIndex = 2
        Me.Label36.Text = "Slp. left:"
        Me.Co.BackColor = System.Drawing.SystemColors.Window
        Me.Co.Cursor = System.Windows.Forms.Cursors.Default
        Me.Co.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Co.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Co.ItemHeight = 24
        Me.Co.Items.AddRange(New Object() {"0-None", "1-Asphalt", "2-Contours", "3-Sidewalk", "4-Garden", "5-Break", "6-Block", "7-In cut only", "8-In fill only", "9-General"})
        Me.Co.Location = New System.Drawing.Point(1232, 488)
        Me.Co.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Co.Name = "Co"
        Me.Co.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Co.Size = New System.Drawing.Size(130, 32)
        Me.Co.TabIndex = 25
        Me.Co.Visible = False
        Me.Cost.BackColor = System.Drawing.SystemColors.Window
        Me.Cost.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cost.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cost.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cost.Items.AddRange(New Object() {"0-None", "1-Asphalt", "2-Contours", "3-Sidewalk", "4-Garden", "5-Break", "6-Block", "7-In cut only", "8-In fill only", "9-General"})
        Me.Cost.Location = New System.Drawing.Point(1349, 488)
        Me.Cost.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Cost.Name = "Cost"
        Me.Cost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cost.Size = New System.Drawing.Size(130, 32)
        Me.Cost.TabIndex = 26
        Me.Cost.Visible = False
        Me.Co1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Co1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Co1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Co1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Co1.ItemHeight = 24
        Me.Co1.Items.AddRange(New Object() {"0-None", "1-Asphalt", "2-Contours", "3-Sidewalk", "4-Garden", "5-None", "6-Block", "7-In cut only", "8-In fill only"})
        Me.Co1.Location = New System.Drawing.Point(986, 502)
        Me.Co1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Co1.Name = "Co1"
        Me.Co1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Co1.Size = New System.Drawing.Size(102, 26)
        Me.Co1.TabIndex = 27
        Me.Co1.Visible = False
        Me.CoSt1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CoSt1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CoSt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CoSt1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CoSt1.ItemHeight = 24
        Me.CoSt1.Items.AddRange(New Object() {"0-None", "1-Asphalt", "2-Contours", "3-Sidewalk", "4-Garden", "5-None", "6-Block", "7-In cut only", "8-In fill only"})
        Me.CoSt1.Location = New System.Drawing.Point(1122, 513)
        Me.CoSt1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CoSt1.Name = "CoSt1"
        Me.CoSt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CoSt1.Size = New System.Drawing.Size(102, 26)
        Me.CoSt1.TabIndex = 28
        Me.CoSt1.Visible = False
        Me.RightSl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.RightSl2.Controls.Add(Me.FillRight2)
        Me.RightSl2.Controls.Add(Me.CutRight2)
        Me.RightSl2.Controls.Add(Me.Label6)
        Me.RightSl2.Controls.Add(Me.Label10)
        Me.RightSl2.Controls.Add(Me.Label12)
        Me.RightSl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightSl2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RightSl2.Location = New System.Drawing.Point(117, 710)
        Me.RightSl2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RightSl2.Name = "RightSl2"
        Me.RightSl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightSl2.Size = New System.Drawing.Size(363, 40)
        Me.RightSl2.TabIndex = 48
        Me.FillRight2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FillRight2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FillRight2.Location = New System.Drawing.Point(275, 3)
        Me.FillRight2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FillRight2.Name = "FillRight2"
        Me.FillRight2.Size = New System.Drawing.Size(61, 29)
        Me.FillRight2.TabIndex = 3
        Me.CutRight2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CutRight2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CutRight2.Location = New System.Drawing.Point(150, 3)
        Me.CutRight2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CutRight2.Name = "CutRight2"
        Me.CutRight2.Size = New System.Drawing.Size(61, 29)
        Me.CutRight2.TabIndex = 1
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(0, 8)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(94, 25)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Slp. right:"
        Me.LeftSl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LeftSl2.Controls.Add(Me.CutLeft2)
        Me.LeftSl2.Controls.Add(Me.FillLeft2)
        Me.LeftSl2.Controls.Add(Me.Label9)
        Me.LeftSl2.Controls.Add(Me.Label13)
        Me.LeftSl2.Controls.Add(Me.Label8)
        Me.LeftSl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LeftSl2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LeftSl2.Location = New System.Drawing.Point(117, 576)
        Me.LeftSl2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.LeftSl2.Name = "LeftSl2"
        Me.LeftSl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LeftSl2.Size = New System.Drawing.Size(363, 40)
        Me.LeftSl2.TabIndex = 37
        Me.LeftSl2.Visible = False
        Me.CutLeft2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CutLeft2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CutLeft2.Location = New System.Drawing.Point(150, 3)
        Me.CutLeft2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CutLeft2.Name = "CutLeft2"
        Me.CutLeft2.Size = New System.Drawing.Size(61, 29)
        Me.CutLeft2.TabIndex = 1
        Me.FillLeft2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FillLeft2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FillLeft2.Location = New System.Drawing.Point(275, 3)
        Me.FillLeft2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FillLeft2.Name = "FillLeft2"
        Me.FillLeft2.Size = New System.Drawing.Size(61, 29)
        Me.FillLeft2.TabIndex = 3
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(0, 6)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(82, 25)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Slp. left:"
        Me.HScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.HScroll1.Location = New System.Drawing.Point(6, 466)
        Me.HScroll1.Maximum = 109
        Me.HScroll1.Minimum = -100
        Me.HScroll1.Name = "HScroll1"
        Me.HScroll1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HScroll1.Size = New System.Drawing.Size(758, 17)
        Me.HScroll1.TabIndex = 19
        Me.HScroll1.TabStop = True
        Me.VScroll1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VScroll1.Location = New System.Drawing.Point(722, -3)
        Me.VScroll1.Maximum = 109
        Me.VScroll1.Minimum = -100
        Me.VScroll1.Name = "VScroll1"
        Me.VScroll1.Size = New System.Drawing.Size(18, 519)
        Me.VScroll1.TabIndex = 13
        Me.VScroll1.TabStop = True
        Me.CornerBoxPicture.BackColor = System.Drawing.SystemColors.Menu
        Me.CornerBoxPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CornerBoxPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.CornerBoxPicture.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CornerBoxPicture.Location = New System.Drawing.Point(711, 488)
        Me.CornerBoxPicture.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CornerBoxPicture.Name = "CornerBoxPicture"
        Me.CornerBoxPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CornerBoxPicture.Size = New System.Drawing.Size(24, 24)
        Me.CornerBoxPicture.TabIndex = 0
        Me.CornerBoxPicture.TabStop = False
        Me.LeftSl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LeftSl1.Controls.Add(Me.FillLeft1)
        Me.LeftSl1.Controls.Add(Me.CutLeft1)
        Me.LeftSl1.Controls.Add(Me.Label3)
        Me.LeftSl1.Controls.Add(Me.Label2)
        Me.LeftSl1.Controls.Add(Me.Label4)
        Me.LeftSl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LeftSl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LeftSl1.Location = New System.Drawing.Point(117, 621)
        Me.LeftSl1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.LeftSl1.Name = "LeftSl1"
        Me.LeftSl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LeftSl1.Size = New System.Drawing.Size(363, 40)
        Me.LeftSl1.TabIndex = 42
        Me.FillLeft1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FillLeft1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FillLeft1.Location = New System.Drawing.Point(275, 3)
        Me.FillLeft1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FillLeft1.Name = "FillLeft1"
        Me.FillLeft1.Size = New System.Drawing.Size(61, 29)
        Me.FillLeft1.TabIndex = 3
        Me.CutLeft1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CutLeft1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CutLeft1.Location = New System.Drawing.Point(150, 3)
        Me.CutLeft1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CutLeft1.Name = "CutLeft1"
        Me.CutLeft1.Size = New System.Drawing.Size(61, 29)
        Me.CutLeft1.TabIndex = 1
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(0, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(82, 25)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Slp. left:"
        Me.RightSl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.RightSl1.Controls.Add(Me.FillRight1)
        Me.RightSl1.Controls.Add(Me.CutRight1)
        Me.RightSl1.Controls.Add(Me.Label5)
        Me.RightSl1.Controls.Add(Me.Label7)
        Me.RightSl1.Controls.Add(Me.Label11)
        Me.RightSl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightSl1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RightSl1.Location = New System.Drawing.Point(117, 663)
        Me.RightSl1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RightSl1.Name = "RightSl1"
        Me.RightSl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RightSl1.Size = New System.Drawing.Size(363, 40)
        Me.RightSl1.TabIndex = 46
        Me.FillRight1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FillRight1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FillRight1.Location = New System.Drawing.Point(275, 3)
        Me.FillRight1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FillRight1.Name = "FillRight1"
        Me.FillRight1.Size = New System.Drawing.Size(61, 29)
        Me.FillRight1.TabIndex = 3
        Me.CutRight1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CutRight1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CutRight1.Location = New System.Drawing.Point(150, 3)
        Me.CutRight1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CutRight1.Name = "CutRight1"
        Me.CutRight1.Size = New System.Drawing.Size(61, 29)
        Me.CutRight1.TabIndex = 1
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(0, 8)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(94, 25)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Slp. right:"
        Me.Buttons1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Buttons1.Controls.Add(Me.Toolbar1)
        Me.Buttons1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Buttons1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Buttons1.Location = New System.Drawing.Point(22, 638)
        Me.Buttons1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Buttons1.Name = "Buttons1"
        Me.Buttons1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Buttons1.Size = New System.Drawing.Size(45, 315)
        Me.Buttons1.TabIndex = 45
        Me.Toolbar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Toolbar1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TopoClear, Me.Get1, Me.Get2, Me.Copy_button1, Me.Paste_button, Me.Slopes})
        Me.Toolbar1.Location = New System.Drawing.Point(2, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar1.Size = New System.Drawing.Size(43, 315)
        Me.Toolbar1.TabIndex = 0
        Me.TopoClear.Image = CType(resources.GetObject("TopoClear.Image"), System.Drawing.Image)
        Me.TopoClear.Name = "TopoClear"
        Me.TopoClear.Size = New System.Drawing.Size(36, 24)
        Me.TopoClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TopoClear.ToolTipText = "Erase current section"
        Me.Get1.Image = CType(resources.GetObject("Get1.Image"), System.Drawing.Image)
        Me.Get1.Name = "Get1"
        Me.Get1.Size = New System.Drawing.Size(36, 24)
        Me.Get1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Get1.ToolTipText = "Get topo data"
        Me.Get2.Image = CType(resources.GetObject("Get2.Image"), System.Drawing.Image)
        Me.Get2.Name = "Get2"
        Me.Get2.Size = New System.Drawing.Size(36, 24)
        Me.Get2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Get2.ToolTipText = "Get design data"
        Me.Copy_button1.Image = CType(resources.GetObject("Copy_button1.Image"), System.Drawing.Image)
        Me.Copy_button1.Name = "Copy_button1"
        Me.Copy_button1.Size = New System.Drawing.Size(36, 24)
        Me.Copy_button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copy_button1.ToolTipText = "Copy current table to clipboard"
        Me.Paste_button.Image = CType(resources.GetObject("Paste_button.Image"), System.Drawing.Image)
        Me.Paste_button.Name = "Paste_button"
        Me.Paste_button.Size = New System.Drawing.Size(36, 24)
        Me.Paste_button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste_button.ToolTipText = "Paste from clipboard"
        Me.Slopes.Image = CType(resources.GetObject("Slopes.Image"), System.Drawing.Image)
        Me.Slopes.Name = "Slopes"
        Me.Slopes.Size = New System.Drawing.Size(36, 24)
        Me.Slopes.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Slopes.ToolTipText = "Slopes inheritance"
        Me.frame1.BackColor = System.Drawing.SystemColors.Control
        Me.frame1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.frame1.Controls.Add(Me.Elevation2)
        Me.frame1.Controls.Add(Me.Label1)
        Me.frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.frame1.Location = New System.Drawing.Point(1100, 688)
        Me.frame1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.frame1.Name = "frame1"
        Me.frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frame1.Size = New System.Drawing.Size(470, 40)
        Me.frame1.TabIndex = 47
        Me.frame1.TabStop = True
        Me.frame1.Visible = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(148, 38)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Section's Name :"
        Me.Buttons2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Buttons2.Controls.Add(Me.Toolbar2)
        Me.Buttons2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Buttons2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Buttons2.Location = New System.Drawing.Point(60, 621)
        Me.Buttons2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Buttons2.Name = "Buttons2"
        Me.Buttons2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Buttons2.Size = New System.Drawing.Size(50, 310)
        Me.Buttons2.TabIndex = 41
        Me.Toolbar2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Toolbar2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Toolbar2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DesClear, Me.Get3, Me.Get4, Me.Copy_button2, Me.Paste_button2, Me.Slopes2})
        Me.Toolbar2.Location = New System.Drawing.Point(7, 0)
        Me.Toolbar2.Name = "Toolbar2"
        Me.Toolbar2.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Toolbar2.Size = New System.Drawing.Size(43, 310)
        Me.Toolbar2.TabIndex = 0
        Me.DesClear.Image = CType(resources.GetObject("DesClear.Image"), System.Drawing.Image)
        Me.DesClear.Name = "DesClear"
        Me.DesClear.Size = New System.Drawing.Size(36, 24)
        Me.DesClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DesClear.ToolTipText = "Erase current section"
        Me.Get3.Image = CType(resources.GetObject("Get3.Image"), System.Drawing.Image)
        Me.Get3.Name = "Get3"
        Me.Get3.Size = New System.Drawing.Size(36, 24)
        Me.Get3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Get3.ToolTipText = "Get topo data"
        Me.Get4.Image = CType(resources.GetObject("Get4.Image"), System.Drawing.Image)
        Me.Get4.Name = "Get4"
        Me.Get4.Size = New System.Drawing.Size(36, 24)
        Me.Get4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Get4.ToolTipText = "Get design data"
        Me.Copy_button2.Image = CType(resources.GetObject("Copy_button2.Image"), System.Drawing.Image)
        Me.Copy_button2.Name = "Copy_button2"
        Me.Copy_button2.Size = New System.Drawing.Size(36, 24)
        Me.Copy_button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Copy_button2.ToolTipText = "Copy current table to clipboard"
        Me.Paste_button2.Image = CType(resources.GetObject("Paste_button2.Image"), System.Drawing.Image)
        Me.Paste_button2.Name = "Paste_button2"
        Me.Paste_button2.Size = New System.Drawing.Size(36, 24)
        Me.Paste_button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Paste_button2.ToolTipText = "Paste from clipboard"
        Me.Slopes2.Image = CType(resources.GetObject("Slopes2.Image"), System.Drawing.Image)
        Me.Slopes2.Name = "Slopes2"
        Me.Slopes2.Size = New System.Drawing.Size(36, 24)
        Me.Slopes2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Slopes2.ToolTipText = "slopes inheritance"
        Me.ToolFrame.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolFrame.Controls.Add(Me.CommandBars1)
        Me.ToolFrame.Controls.Add(Me.ShapeContainer4)
        Me.ToolFrame.Cursor = System.Windows.Forms.Cursors.Default
        Me.ToolFrame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolFrame.Location = New System.Drawing.Point(935, 82)
        Me.ToolFrame.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ToolFrame.Name = "ToolFrame"
        Me.ToolFrame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolFrame.Size = New System.Drawing.Size(813, 69)
        Me.ToolFrame.TabIndex = 3
        Me.CommandBars1.Enabled = True
        Me.CommandBars1.Location = New System.Drawing.Point(0, 0)
        Me.CommandBars1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CommandBars1.Name = "CommandBars1"
        Me.CommandBars1.OcxState = CType(resources.GetObject("CommandBars1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CommandBars1.Size = New System.Drawing.Size(24, 24)
        Me.CommandBars1.TabIndex = 0
        Me.Right55.AutoSize = True
        Me.Right55.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Right55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Right55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Right55.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Right55.ForeColor = System.Drawing.Color.White
        Me.Right55.Location = New System.Drawing.Point(1056, 798)
        Me.Right55.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Right55.Name = "Right55"
        Me.Right55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Right55.Size = New System.Drawing.Size(157, 26)
        Me.Right55.TabIndex = 56
        Me.Right55.Text = " Slp. Right 1:__    "
        Me.Name2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Name2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Name2.Location = New System.Drawing.Point(940, 195)
        Me.Name2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Name2.Name = "Name2"
        Me.Name2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Name2.Size = New System.Drawing.Size(67, 33)
        Me.Name2.TabIndex = 6
        Me.Name2.Visible = False
        Me.station3.BackColor = System.Drawing.SystemColors.Control
        Me.station3.Cursor = System.Windows.Forms.Cursors.Default
        Me.station3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.station3.Location = New System.Drawing.Point(803, 189)
        Me.station3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.station3.Name = "station3"
        Me.station3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.station3.Size = New System.Drawing.Size(89, 46)
        Me.station3.TabIndex = 5
        Me.station3.Visible = False
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(0, 0)
        Me.Label40.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(133, 32)
        Me.Label40.TabIndex = 0
        Me.Label40.Visible = False
        Me.Max5.AutoSize = True
        Me.Max5.BackColor = System.Drawing.SystemColors.Control
        Me.Max5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Max5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Max5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.Max5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Max5.Location = New System.Drawing.Point(1100, 735)
        Me.Max5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Max5.Name = "Max5"
        Me.Max5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Max5.Size = New System.Drawing.Size(58, 26)
        Me.Max5.TabIndex = 50
        Me.Max5.Text = " Max."
        Me.Left55.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Left55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Left55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Left55.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Left55.ForeColor = System.Drawing.Color.White
        Me.Left55.Location = New System.Drawing.Point(1334, 780)
        Me.Left55.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Left55.Name = "Left55"
        Me.Left55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Left55.Size = New System.Drawing.Size(196, 28)
        Me.Left55.TabIndex = 55
        Me.Left55.Text = " Slp. Left 1:__  "
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(777, 326)
        Me.Label19.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(76, 32)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Label19"
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(777, 266)
        Me.Label16.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(60, 32)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Label16"
        Me.Name1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Name1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Name1.Location = New System.Drawing.Point(469, 222)
        Me.Name1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Name1.Name = "Name1"
        Me.Name1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Name1.Size = New System.Drawing.Size(67, 33)
        Me.Name1.TabIndex = 7
        Me.CurrentRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CurrentRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.CurrentRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CurrentRow.Location = New System.Drawing.Point(1050, 201)
        Me.CurrentRow.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.CurrentRow.Name = "CurrentRow"
        Me.CurrentRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CurrentRow.Size = New System.Drawing.Size(133, 32)
        Me.CurrentRow.TabIndex = 14
        Me.CurrentRow.Visible = False
        Me.station2.BackColor = System.Drawing.SystemColors.Control
        Me.station2.Cursor = System.Windows.Forms.Cursors.Default
        Me.station2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.station2.Location = New System.Drawing.Point(909, 280)
        Me.station2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.station2.Name = "station2"
        Me.station2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.station2.Size = New System.Drawing.Size(89, 46)
        Me.station2.TabIndex = 15
        Me.station2.Visible = False
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.PanelColors.Controls.Add(Me.btnColorClose)
        Me.PanelColors.Controls.Add(Me.Label73)
        Me.PanelColors.Controls.Add(Me.Label72)
        Me.PanelColors.Controls.Add(Me.Label71)
        Me.PanelColors.Controls.Add(Me.btnColorStructure)
        Me.PanelColors.Controls.Add(Me.btnColorDesign)
        Me.PanelColors.Controls.Add(Me.btnColorExisting)
        Me.PanelColors.Location = New System.Drawing.Point(330, 45)
        Me.PanelColors.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.PanelColors.Name = "PanelColors"
        Me.PanelColors.Size = New System.Drawing.Size(268, 166)
        Me.PanelColors.TabIndex = 2
        Me.PanelColors.Visible = False
        Me.btnColorClose.BackColor = System.Drawing.Color.White
        Me.btnColorClose.Image = CType(resources.GetObject("btnColorClose.Image"), System.Drawing.Image)
        Me.btnColorClose.Location = New System.Drawing.Point(236, 0)
        Me.btnColorClose.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.btnColorClose.Name = "btnColorClose"
        Me.btnColorClose.Size = New System.Drawing.Size(29, 30)
        Me.btnColorClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnColorClose.TabIndex = 200
        Me.btnColorClose.TabStop = False
        Me.Label73.AutoSize = True
        Me.Label73.ForeColor = System.Drawing.Color.White
        Me.Label73.Location = New System.Drawing.Point(32, 120)
        Me.Label73.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(91, 25)
        Me.Label73.TabIndex = 4
        Me.Label73.Text = "Structure"
        Me.Label72.AutoSize = True
        Me.Label72.ForeColor = System.Drawing.Color.White
        Me.Label72.Location = New System.Drawing.Point(32, 80)
        Me.Label72.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(114, 25)
        Me.Label72.TabIndex = 2
        Me.Label72.Text = "Design G.L."
        Me.Label71.AutoSize = True
        Me.Label71.ForeColor = System.Drawing.Color.White
        Me.Label71.Location = New System.Drawing.Point(32, 39)
        Me.Label71.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(121, 25)
        Me.Label71.TabIndex = 0
        Me.Label71.Text = "Existing G.L."
        Me.btnColorStructure.BackColor = System.Drawing.Color.Yellow
        Me.btnColorStructure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorStructure.Location = New System.Drawing.Point(183, 120)
        Me.btnColorStructure.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnColorStructure.Name = "btnColorStructure"
        Me.btnColorStructure.Size = New System.Drawing.Size(28, 22)
        Me.btnColorStructure.TabIndex = 5
        Me.btnColorStructure.UseVisualStyleBackColor = False
        Me.btnColorDesign.BackColor = System.Drawing.Color.Red
        Me.btnColorDesign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorDesign.Location = New System.Drawing.Point(183, 80)
        Me.btnColorDesign.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnColorDesign.Name = "btnColorDesign"
        Me.btnColorDesign.Size = New System.Drawing.Size(28, 22)
        Me.btnColorDesign.TabIndex = 3
        Me.btnColorDesign.UseVisualStyleBackColor = False
        Me.btnColorExisting.BackColor = System.Drawing.Color.Lime
        Me.btnColorExisting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorExisting.Location = New System.Drawing.Point(183, 39)
        Me.btnColorExisting.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnColorExisting.Name = "btnColorExisting"
        Me.btnColorExisting.Size = New System.Drawing.Size(28, 22)
        Me.btnColorExisting.TabIndex = 1
        Me.btnColorExisting.UseVisualStyleBackColor = False
        Me.BwR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.BwR.Controls.Add(Me.Panel11)
        Me.BwR.Controls.Add(Me.Panel10)
        Me.BwR.Controls.Add(Me.Panel19)
        Me.BwR.Controls.Add(Me.Panel23)
        Me.BwR.Controls.Add(Me.Panel21)
        Me.BwR.Controls.Add(Me.Panel9)
        Me.BwR.Controls.Add(Me.Panel8)
        Me.BwR.Controls.Add(Me.Label75)
        Me.BwR.Controls.Add(Me.Label74)
        Me.BwR.Controls.Add(Me.OffsR)
        Me.BwR.Controls.Add(Me.Picture6)
        Me.BwR.Controls.Add(Me.Picture5)
        Me.BwR.Controls.Add(Me.Picture4)
        Me.BwR.Controls.Add(Me.SrRF)
        Me.BwR.Controls.Add(Me.SlRF)
        Me.BwR.Controls.Add(Me.DRF)
        Me.BwR.Controls.Add(Me.DhR)
        Me.BwR.Controls.Add(Me.ChGrR)
        Me.BwR.Controls.Add(Me.SrRC)
        Me.BwR.Controls.Add(Me.SlRC)
        Me.BwR.Controls.Add(Me.CmbShouldR)
        Me.BwR.Controls.Add(Me.DepthRF)
        Me.BwR.Controls.Add(Me.DepthRC)
        Me.BwR.Controls.Add(Me.FrSecEdR)
        Me.BwR.Controls.Add(Me.DisR)
        Me.BwR.Controls.Add(Me.DisR1)
        Me.BwR.Controls.Add(Me.DisRF)
        Me.BwR.Controls.Add(Me.WidR)
        Me.BwR.Controls.Add(Me.RR)
        Me.BwR.Controls.Add(Me.RL)
        Me.BwR.Controls.Add(Me.ThickR)
        Me.BwR.Controls.Add(Me.HR)
        Me.BwR.Controls.Add(Me.Label28)
        Me.BwR.Controls.Add(Me.Label27)
        Me.BwR.Controls.Add(Me.Label30)
        Me.BwR.Controls.Add(Me.Label31)
        Me.BwR.Controls.Add(Me.Label32)
        Me.BwR.Controls.Add(Me.Label53)
        Me.BwR.Controls.Add(Me.Label33)
        Me.BwR.Controls.Add(Me.Label43)
        Me.BwR.Controls.Add(Me.Label50)
        Me.BwR.Controls.Add(Me.Label58)
        Me.BwR.Controls.Add(Me.Label59)
        Me.BwR.Controls.Add(Me.Label60)
        Me.BwR.Controls.Add(Me.Label61)
        Me.BwR.Controls.Add(Me.Label62)
        Me.BwR.Controls.Add(Me.Label63)
        Me.BwR.Controls.Add(Me.Label64)
        Me.BwR.Controls.Add(Me.Label65)
        Me.BwR.Controls.Add(Me.Label66)
        Me.BwR.Cursor = System.Windows.Forms.Cursors.Default
        Me.BwR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BwR.Location = New System.Drawing.Point(1187, 1215)
        Me.BwR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.BwR.Name = "BwR"
        Me.BwR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BwR.Size = New System.Drawing.Size(1099, 406)
        Me.BwR.TabIndex = 79
        Me.BwR.Text = "Frame2"
        Me.Panel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel11.Location = New System.Drawing.Point(825, 100)
        Me.Panel11.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel11.Size = New System.Drawing.Size(1, 45)
        Me.Panel11.TabIndex = 17
        Me.Panel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel10.Location = New System.Drawing.Point(522, 22)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel10.Size = New System.Drawing.Size(1, 315)
        Me.Panel10.TabIndex = 6
        Me.Panel19.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel19.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel19.Location = New System.Drawing.Point(791, 273)
        Me.Panel19.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel19.Size = New System.Drawing.Size(302, 2)
        Me.Panel19.TabIndex = 39
        Me.Panel23.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel23.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel23.Location = New System.Drawing.Point(3, 243)
        Me.Panel23.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel23.Size = New System.Drawing.Size(516, 2)
        Me.Panel23.TabIndex = 35
        Me.Panel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel21.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel21.Location = New System.Drawing.Point(65, 106)
        Me.Panel21.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel21.Size = New System.Drawing.Size(454, 2)
        Me.Panel21.TabIndex = 5
        Me.Panel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel9.Location = New System.Drawing.Point(681, 180)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel9.Size = New System.Drawing.Size(412, 2)
        Me.Panel9.TabIndex = 27
        Me.Panel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel8.Location = New System.Drawing.Point(646, 32)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel8.Size = New System.Drawing.Size(447, 2)
        Me.Panel8.TabIndex = 7
        Me.Label75.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label75.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label75.ForeColor = System.Drawing.Color.White
        Me.Label75.Location = New System.Drawing.Point(543, 258)
        Me.Label75.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label75.Name = "Label75"
        Me.Label75.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label75.Size = New System.Drawing.Size(253, 27)
        Me.Label75.TabIndex = 38
        Me.Label75.Text = "Existing G.L. Natural Slope"
        Me.Label74.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label74.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label74.ForeColor = System.Drawing.Color.White
        Me.Label74.Location = New System.Drawing.Point(543, 18)
        Me.Label74.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label74.Name = "Label74"
        Me.Label74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label74.Size = New System.Drawing.Size(110, 27)
        Me.Label74.TabIndex = 3
        Me.Label74.Text = "Shoulders"
        Me.OffsR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.OffsR.Location = New System.Drawing.Point(894, 304)
        Me.OffsR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OffsR.Name = "OffsR"
        Me.OffsR.ShortcutsEnabled = False
        Me.OffsR.Size = New System.Drawing.Size(54, 29)
        Me.OffsR.TabIndex = 43
        Me.Picture6.AutoSize = True
        Me.Picture6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture6.Controls.Add(Me.OptAtStR)
        Me.Picture6.Controls.Add(Me.OptAtDesR)
        Me.Picture6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture6.Location = New System.Drawing.Point(104, 304)
        Me.Picture6.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Picture6.Name = "Picture6"
        Me.Picture6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture6.Size = New System.Drawing.Size(459, 50)
        Me.Picture6.TabIndex = 41
        Me.Picture6.TabStop = True
        Me.OptAtStR.AutoSize = True
        Me.OptAtStR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptAtStR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAtStR.ForeColor = System.Drawing.Color.White
        Me.OptAtStR.Location = New System.Drawing.Point(199, 0)
        Me.OptAtStR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptAtStR.Name = "OptAtStR"
        Me.OptAtStR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAtStR.Size = New System.Drawing.Size(185, 29)
        Me.OptAtStR.TabIndex = 1
        Me.OptAtStR.TabStop = True
    End Sub
#End Region
End Class

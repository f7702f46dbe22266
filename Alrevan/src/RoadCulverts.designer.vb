<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoadCulverts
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
	Public WithEvents ComputeFreq As System.Windows.Forms.CheckBox
	Public WithEvents Freq As ExtensionsUI.TextBoxEx
	Public WithEvents Coof As ExtensionsUI.TextBoxEx
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents cmdApplyCulverts As System.Windows.Forms.Button
	Public WithEvents Roadselect As System.Windows.Forms.ComboBox
	Public WithEvents CulvertsList As SDFGrid.SDFlexGrid
    Public WithEvents Updateb As System.Windows.Forms.ToolStripButton
    Public WithEvents report As System.Windows.Forms.ToolStripButton
    Public WithEvents deleteb As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolCulverts As ExtensionsUI.ToolStripEx
    Public WithEvents DimensionsList As SDFGrid.SDFlexGrid
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadCulverts))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComputeFreq = New System.Windows.Forms.CheckBox()
        Me.Freq = New ExtensionsUI.TextBoxEx()
        Me.Coof = New ExtensionsUI.TextBoxEx()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.cmdApplyCulverts = New System.Windows.Forms.Button()
        Me.Roadselect = New System.Windows.Forms.ComboBox()
        Me.CulvertsList = New SDFGrid.SDFlexGrid()
        Me.DimensionsList = New SDFGrid.SDFlexGrid()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolCulverts = New ExtensionsUI.ToolStripEx()
        Me.Updateb = New System.Windows.Forms.ToolStripButton()
        Me.report = New System.Windows.Forms.ToolStripButton()
        Me.deleteb = New System.Windows.Forms.ToolStripButton()
        Me.ToolCulverts.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComputeFreq
        '
        Me.ComputeFreq.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ComputeFreq.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComputeFreq.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComputeFreq.ForeColor = System.Drawing.Color.White
        Me.ComputeFreq.Location = New System.Drawing.Point(11, 286)
        Me.ComputeFreq.Margin = New System.Windows.Forms.Padding(4)
        Me.ComputeFreq.Name = "ComputeFreq"
        Me.ComputeFreq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComputeFreq.Size = New System.Drawing.Size(215, 21)
        Me.ComputeFreq.TabIndex = 14
        Me.ComputeFreq.Text = "Compute rainfall (i)"
        Me.ComputeFreq.UseVisualStyleBackColor = False
        '
        'Freq
        '
        Me.Freq.AcceptsReturn = True
        Me.Freq.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Freq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Freq.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Freq.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Freq.Location = New System.Drawing.Point(139, 256)
        Me.Freq.Margin = New System.Windows.Forms.Padding(4)
        Me.Freq.MaxLength = 0
        Me.Freq.Name = "Freq"
        Me.Freq.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Freq.Size = New System.Drawing.Size(75, 22)
        Me.Freq.TabIndex = 8
        '
        'Coof
        '
        Me.Coof.AcceptsReturn = True
        Me.Coof.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Coof.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Coof.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Coof.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Coof.Location = New System.Drawing.Point(11, 256)
        Me.Coof.Margin = New System.Windows.Forms.Padding(4)
        Me.Coof.MaxLength = 0
        Me.Coof.Name = "Coof"
        Me.Coof.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Coof.Size = New System.Drawing.Size(75, 22)
        Me.Coof.TabIndex = 7
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(130, 540)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 5
        Me.Exitbutton.Text = "Close"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'cmdApplyCulverts
        '
        Me.cmdApplyCulverts.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApplyCulverts.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApplyCulverts.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmdApplyCulverts.ForeColor = System.Drawing.Color.White
        Me.cmdApplyCulverts.Location = New System.Drawing.Point(15, 540)
        Me.cmdApplyCulverts.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdApplyCulverts.Name = "cmdApplyCulverts"
        Me.cmdApplyCulverts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApplyCulverts.Size = New System.Drawing.Size(89, 26)
        Me.cmdApplyCulverts.TabIndex = 4
        Me.cmdApplyCulverts.Text = "Apply"
        Me.cmdApplyCulverts.UseVisualStyleBackColor = False
        '
        'Roadselect
        '
        Me.Roadselect.BackColor = System.Drawing.SystemColors.Window
        Me.Roadselect.Cursor = System.Windows.Forms.Cursors.Default
        Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Roadselect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Roadselect.Location = New System.Drawing.Point(64, 10)
        Me.Roadselect.Margin = New System.Windows.Forms.Padding(4)
        Me.Roadselect.Name = "Roadselect"
        Me.Roadselect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Roadselect.Size = New System.Drawing.Size(162, 24)
        Me.Roadselect.TabIndex = 0
        '
        'CulvertsList
        '
        Me.CulvertsList.AddRow = True
        Me.CulvertsList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.CulvertsList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.CulvertsList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.CulvertsList.CellBackColor = System.Drawing.Color.Black
        Me.CulvertsList.CellForeColor = System.Drawing.Color.Black
        Me.CulvertsList.Change = False
        Me.CulvertsList.col = CType(0, Short)
        Me.CulvertsList.Cols = 5
        Me.CulvertsList.ColSel = CType(0, Short)
        Me.CulvertsList.isDelete = False
        Me.CulvertsList.DeleteFormat = ""
        Me.CulvertsList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.CulvertsList.FixedCols = 0
        Me.CulvertsList.FixedRows = 1
        Me.CulvertsList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.CulvertsList.FontWidth = 0!
        Me.CulvertsList.FormatString = "< No. |<St.    |<A [du.]  |<i [mm/hr] |<t [min] "
        Me.CulvertsList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.CulvertsList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.CulvertsList.GridLineWidth = CType(1, Short)
        Me.CulvertsList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.CulvertsList.Language = SDFGrid.SDFlexGrid.LangFormat.VISUAL_BASIC
        Me.CulvertsList.Location = New System.Drawing.Point(5, 89)
        Me.CulvertsList.Margin = New System.Windows.Forms.Padding(4)
        Me.CulvertsList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.CulvertsList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.CulvertsList.Name = "CulvertsList"
        Me.CulvertsList.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.CulvertsList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.CulvertsList.PopupMenuNew = False
        Me.CulvertsList.Redraw = True
        Me.CulvertsList.row = CType(1, Short)
        Me.CulvertsList.RowHeightMin = 0
        Me.CulvertsList.Rows = 2
        Me.CulvertsList.RowSel = CType(1, Short)
        Me.CulvertsList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBoth
        Me.CulvertsList.ScrollTrack = False
        Me.CulvertsList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.CulvertsList.SendTo = False
        Me.CulvertsList.Size = New System.Drawing.Size(224, 129)
        Me.CulvertsList.TabIndex = 1
        Me.CulvertsList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.CulvertsList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.CulvertsList.ToolTipText = ""
        Me.CulvertsList.TopRow = CType(1, Short)
        '
        'DimensionsList
        '
        Me.DimensionsList.AddRow = True
        Me.DimensionsList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.DimensionsList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.DimensionsList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.DimensionsList.CellBackColor = System.Drawing.Color.Black
        Me.DimensionsList.CellForeColor = System.Drawing.Color.Black
        Me.DimensionsList.Change = False
        Me.DimensionsList.col = CType(0, Short)
        Me.DimensionsList.Cols = 2
        Me.DimensionsList.ColSel = CType(0, Short)
        Me.DimensionsList.isDelete = False
        Me.DimensionsList.DeleteFormat = ""
        Me.DimensionsList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.DimensionsList.FixedCols = 0
        Me.DimensionsList.FixedRows = 1
        Me.DimensionsList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.DimensionsList.FontWidth = 0!
        Me.DimensionsList.FormatString = "<                                                                          |"
        Me.DimensionsList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.DimensionsList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.DimensionsList.GridLineWidth = CType(1, Short)
        Me.DimensionsList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.DimensionsList.Language = SDFGrid.SDFlexGrid.LangFormat.VISUAL_BASIC
        Me.DimensionsList.Location = New System.Drawing.Point(5, 345)
        Me.DimensionsList.Margin = New System.Windows.Forms.Padding(4)
        Me.DimensionsList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.DimensionsList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.DimensionsList.Name = "DimensionsList"
        Me.DimensionsList.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.DimensionsList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.DimensionsList.PopupMenuNew = False
        Me.DimensionsList.Redraw = True
        Me.DimensionsList.row = CType(1, Short)
        Me.DimensionsList.RowHeightMin = 0
        Me.DimensionsList.Rows = 2
        Me.DimensionsList.RowSel = CType(1, Short)
        Me.DimensionsList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollNone
        Me.DimensionsList.ScrollTrack = False
        Me.DimensionsList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.DimensionsList.SendTo = False
        Me.DimensionsList.Size = New System.Drawing.Size(225, 110)
        Me.DimensionsList.TabIndex = 13
        Me.DimensionsList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.DimensionsList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.DimensionsList.ToolTipText = ""
        Me.DimensionsList.TopRow = CType(1, Short)
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(11, 320)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(204, 21)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Optional dimensions:"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(11, 59)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(129, 21)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Proposed culverts:"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(117, 256)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(23, 21)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "1:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(117, 236)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 21)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Storm frequency:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(11, 236)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(87, 21)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Runoff Coef.:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(11, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(55, 21)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Road:"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 500)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(235, 1)
        Me.Panel2.TabIndex = 16
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(5, 469)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 1)
        Me.Panel1.TabIndex = 16
        '
        'ToolCulverts
        '
        Me.ToolCulverts.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolCulverts.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolCulverts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolCulverts.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolCulverts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Updateb, Me.report, Me.deleteb})
        Me.ToolCulverts.Location = New System.Drawing.Point(5, 471)
        Me.ToolCulverts.Name = "ToolCulverts"
        Me.ToolCulverts.Size = New System.Drawing.Size(90, 27)
        Me.ToolCulverts.TabIndex = 3
        '
        'Updateb
        '
        Me.Updateb.Image = CType(resources.GetObject("Updateb.Image"), System.Drawing.Image)
        Me.Updateb.Name = "Updateb"
        Me.Updateb.Size = New System.Drawing.Size(29, 24)
        Me.Updateb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Updateb.ToolTipText = "Update culverts"
        '
        'report
        '
        Me.report.Image = CType(resources.GetObject("report.Image"), System.Drawing.Image)
        Me.report.Name = "report"
        Me.report.Size = New System.Drawing.Size(29, 24)
        Me.report.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.report.ToolTipText = "Culverts report"
        '
        'deleteb
        '
        Me.deleteb.Image = CType(resources.GetObject("deleteb.Image"), System.Drawing.Image)
        Me.deleteb.Name = "deleteb"
        Me.deleteb.Size = New System.Drawing.Size(29, 24)
        Me.deleteb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.deleteb.ToolTipText = "Delete all current road's culverts"
        '
        'RoadCulverts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(251, 677)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ComputeFreq)
        Me.Controls.Add(Me.Freq)
        Me.Controls.Add(Me.Coof)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.cmdApplyCulverts)
        Me.Controls.Add(Me.Roadselect)
        Me.Controls.Add(Me.CulvertsList)
        Me.Controls.Add(Me.ToolCulverts)
        Me.Controls.Add(Me.DimensionsList)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "RoadCulverts"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.ToolCulverts.ResumeLayout(False)
        Me.ToolCulverts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region 
End Class

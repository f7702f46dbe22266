<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Pipes_listA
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Combo3 As System.Windows.Forms.ComboBox
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents reportbutton As System.Windows.Forms.Button
	Public WithEvents listpipes1 As SDFGrid.SDFlexGrid
	Public WithEvents Combo2 As System.Windows.Forms.ComboBox
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents listpipes As SDFGrid.SDFlexGrid
    Public WithEvents Newe As System.Windows.Forms.ToolStripButton
    Public WithEvents Delete As System.Windows.Forms.ToolStripButton
    Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
    Public WithEvents Find As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolPipes_list As ExtensionsUI.ToolStripEx
    Public WithEvents DiamGrid As SDFGrid.SDFlexGrid
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Pipes_listA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button
        Me.Combo3 = New System.Windows.Forms.ComboBox
        Me.Exitbutton = New System.Windows.Forms.Button
        Me.reportbutton = New System.Windows.Forms.Button
        Me.listpipes1 = New SDFGrid.SDFlexGrid
        Me.Combo2 = New System.Windows.Forms.ComboBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.listpipes = New SDFGrid.SDFlexGrid
        Me.DiamGrid = New SDFGrid.SDFlexGrid
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolPipes_list = New ExtensionsUI.ToolStripEx
        Me.Newe = New System.Windows.Forms.ToolStripButton
        Me.Delete = New System.Windows.Forms.ToolStripButton
        Me.Erasee = New System.Windows.Forms.ToolStripButton
        Me.Find = New System.Windows.Forms.ToolStripButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolPipes_list.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(137, 605)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(108, 21)
        Me.Command1.TabIndex = 9
        Me.Command1.Text = "shape"
        Me.Command1.UseVisualStyleBackColor = False
        Me.Command1.Visible = False
        '
        'Combo3
        '
        Me.Combo3.BackColor = System.Drawing.SystemColors.Window
        Me.Combo3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo3.Items.AddRange(New Object() {"Round", "Rect."})
        Me.Combo3.Location = New System.Drawing.Point(91, 685)
        Me.Combo3.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo3.Size = New System.Drawing.Size(141, 24)
        Me.Combo3.TabIndex = 13
        Me.Combo3.Visible = False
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
        Me.Exitbutton.TabIndex = 8
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'reportbutton
        '
        Me.reportbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.reportbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.reportbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.reportbutton.ForeColor = System.Drawing.Color.White
        Me.reportbutton.Location = New System.Drawing.Point(15, 540)
        Me.reportbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.reportbutton.Name = "reportbutton"
        Me.reportbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.reportbutton.Size = New System.Drawing.Size(89, 26)
        Me.reportbutton.TabIndex = 0
        Me.reportbutton.Text = "OK"
        Me.reportbutton.UseVisualStyleBackColor = False
        '
        'listpipes1
        '
        Me.listpipes1.AddRow = True
        Me.listpipes1.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listpipes1.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listpipes1.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderSingle
        Me.listpipes1.CellBackColor = System.Drawing.Color.Black
        Me.listpipes1.CellForeColor = System.Drawing.Color.Black
        Me.listpipes1.Change = False
        Me.listpipes1.col = CType(0, Short)
        Me.listpipes1.Cols = 2
        Me.listpipes1.ColSel = CType(0, Short)
        Me.listpipes1.isDelete = False
        Me.listpipes1.DeleteFormat = ""
        Me.listpipes1.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listpipes1.FixedCols = 0
        Me.listpipes1.FixedRows = 1
        Me.listpipes1.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listpipes1.FontWidth = 0
        Me.listpipes1.FormatString = "<  Pipeline's name                                                           "
        Me.listpipes1.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listpipes1.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listpipes1.GridLineWidth = CType(1, Short)
        Me.listpipes1.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listpipes1.Language = SDFGrid.SDFlexGrid.LangFormat.LANG_BEGINCAP
        Me.listpipes1.Location = New System.Drawing.Point(39, 742)
        Me.listpipes1.Margin = New System.Windows.Forms.Padding(4)
        Me.listpipes1.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listpipes1.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listpipes1.Name = "listpipes1"
        Me.listpipes1.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listpipes1.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listpipes1.PopupMenuNew = False
        Me.listpipes1.Redraw = True
        Me.listpipes1.row = CType(1, Short)
        Me.listpipes1.RowHeightMin = 0
        Me.listpipes1.Rows = 2
        Me.listpipes1.RowSel = CType(1, Short)
        Me.listpipes1.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listpipes1.ScrollTrack = False
        Me.listpipes1.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listpipes1.SendTo = False
        Me.listpipes1.Size = New System.Drawing.Size(299, 318)
        Me.listpipes1.TabIndex = 10
        Me.listpipes1.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes1.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes1.ToolTipText = ""
        Me.listpipes1.TopRow = CType(1, Short)
        Me.listpipes1.Visible = False
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Items.AddRange(New Object() {"Mm", "Cm", "Inches"})
        Me.Combo2.Location = New System.Drawing.Point(-33, 653)
        Me.Combo2.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(141, 24)
        Me.Combo2.TabIndex = 14
        Me.Combo2.Visible = False
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Items.AddRange(New Object() {"Drainage", "Sewage", "Water Supply", "Cables"})
        Me.Combo1.Location = New System.Drawing.Point(100, 634)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(141, 24)
        Me.Combo1.TabIndex = 11
        Me.Combo1.Visible = False
        '
        'listpipes
        '
        Me.listpipes.AddRow = True
        Me.listpipes.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listpipes.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listpipes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listpipes.CellBackColor = System.Drawing.Color.Black
        Me.listpipes.CellForeColor = System.Drawing.Color.Black
        Me.listpipes.Change = False
        Me.listpipes.col = CType(0, Short)
        Me.listpipes.Cols = 6
        Me.listpipes.ColSel = CType(0, Short)
        Me.listpipes.isDelete = False
        Me.listpipes.DeleteFormat = ""
        Me.listpipes.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listpipes.FixedCols = 0
        Me.listpipes.FixedRows = 1
        Me.listpipes.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listpipes.FontWidth = 0
        Me.listpipes.FormatString = "<Name         |<Type          ||<Profile     ||"
        Me.listpipes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listpipes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listpipes.GridLineWidth = CType(1, Short)
        Me.listpipes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listpipes.Language = SDFGrid.SDFlexGrid.LangFormat.LANG_BEGINCAP
        Me.listpipes.Location = New System.Drawing.Point(5, 180)
        Me.listpipes.Margin = New System.Windows.Forms.Padding(4)
        Me.listpipes.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listpipes.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listpipes.Name = "listpipes"
        Me.listpipes.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.listpipes.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listpipes.PopupMenuNew = False
        Me.listpipes.Redraw = True
        Me.listpipes.row = CType(1, Short)
        Me.listpipes.RowHeightMin = 0
        Me.listpipes.Rows = 2
        Me.listpipes.RowSel = CType(1, Short)
        Me.listpipes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listpipes.ScrollTrack = False
        Me.listpipes.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listpipes.SendTo = False
        Me.listpipes.Size = New System.Drawing.Size(224, 283)
        Me.listpipes.TabIndex = 4
        Me.listpipes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes.ToolTipText = ""
        Me.listpipes.TopRow = CType(1, Short)
        '
        'DiamGrid
        '
        Me.DiamGrid.AddRow = True
        Me.DiamGrid.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.DiamGrid.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.DiamGrid.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.DiamGrid.CellBackColor = System.Drawing.Color.Black
        Me.DiamGrid.CellForeColor = System.Drawing.Color.Black
        Me.DiamGrid.Change = False
        Me.DiamGrid.col = CType(0, Short)
        Me.DiamGrid.Cols = 2
        Me.DiamGrid.ColSel = CType(0, Short)
        Me.DiamGrid.isDelete = False
        Me.DiamGrid.DeleteFormat = ""
        Me.DiamGrid.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.DiamGrid.FixedCols = 0
        Me.DiamGrid.FixedRows = 1
        Me.DiamGrid.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.DiamGrid.FontWidth = 0
        Me.DiamGrid.FormatString = "<Type                     |<Diam. units      "
        Me.DiamGrid.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.DiamGrid.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.DiamGrid.GridLineWidth = CType(1, Short)
        Me.DiamGrid.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.DiamGrid.Language = SDFGrid.SDFlexGrid.LangFormat.LANG_BEGINCAP
        Me.DiamGrid.Location = New System.Drawing.Point(5, 35)
        Me.DiamGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.DiamGrid.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.DiamGrid.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.DiamGrid.Name = "DiamGrid"
        Me.DiamGrid.OLEDropMode = CType(MSFlexGridLib.OLEDropConstants.flexOLEDropNone, Object)
        Me.DiamGrid.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.DiamGrid.PopupMenuNew = False
        Me.DiamGrid.Redraw = True
        Me.DiamGrid.row = CType(1, Short)
        Me.DiamGrid.RowHeightMin = 0
        Me.DiamGrid.Rows = 2
        Me.DiamGrid.RowSel = CType(1, Short)
        Me.DiamGrid.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.DiamGrid.ScrollTrack = False
        Me.DiamGrid.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.DiamGrid.SendTo = False
        Me.DiamGrid.Size = New System.Drawing.Size(224, 106)
        Me.DiamGrid.TabIndex = 2
        Me.DiamGrid.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.DiamGrid.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.DiamGrid.ToolTipText = ""
        Me.DiamGrid.TopRow = CType(1, Short)
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(5, 155)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 21)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Pipelines list:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(5, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(95, 21)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Diam units:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(7, 594)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(85, 21)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Pipe's type:"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(85, 345)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(76, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "New"
        '
        'ToolPipes_list
        '
        Me.ToolPipes_list.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolPipes_list.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolPipes_list.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolPipes_list.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolPipes_list.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Newe, Me.Delete, Me.Erasee, Me.Find})
        Me.ToolPipes_list.Location = New System.Drawing.Point(5, 471)
        Me.ToolPipes_list.Name = "ToolPipes_list"
        Me.ToolPipes_list.Size = New System.Drawing.Size(119, 27)
        Me.ToolPipes_list.TabIndex = 6
        '
        'Newe
        '
        Me.Newe.Image = CType(resources.GetObject("Newe.Image"), System.Drawing.Image)
        Me.Newe.Name = "Newe"
        Me.Newe.Size = New System.Drawing.Size(29, 24)
        Me.Newe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Newe.ToolTipText = "New Pipeline"
        '
        'Delete
        '
        Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(29, 24)
        Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Delete.ToolTipText = "Erase pipeline"
        '
        'Erasee
        '
        Me.Erasee.Image = CType(resources.GetObject("Erasee.Image"), System.Drawing.Image)
        Me.Erasee.Name = "Erasee"
        Me.Erasee.Size = New System.Drawing.Size(29, 24)
        Me.Erasee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasee.ToolTipText = "Clear all pipelines"
        '
        'Find
        '
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(29, 24)
        Me.Find.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Find.ToolTipText = "Find Pipeline"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 500)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(230, 1)
        Me.Panel2.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 469)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(230, 1)
        Me.Panel1.TabIndex = 19
        '
        'Pipes_listA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(245, 824)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Combo3)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.reportbutton)
        Me.Controls.Add(Me.listpipes1)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.listpipes)
        Me.Controls.Add(Me.ToolPipes_list)
        Me.Controls.Add(Me.DiamGrid)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(337, 0)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pipes_listA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Pipelines list"
        Me.ToolPipes_list.ResumeLayout(False)
        Me.ToolPipes_list.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class PipesList_frm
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
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents btnOk As System.Windows.Forms.Button
	Public WithEvents listpipes As SDFGrid.SDFlexGrid
    Public WithEvents Newe As System.Windows.Forms.ToolStripButton
    Public WithEvents Delete As System.Windows.Forms.ToolStripButton
    Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
    Public WithEvents Find As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolPipes_list As ExtensionsUI.ToolStripEx
    Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PipesList_frm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.listpipes = New SDFGrid.SDFlexGrid()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolPipes_list = New ExtensionsUI.ToolStripEx()
        Me.Newe = New System.Windows.Forms.ToolStripButton()
        Me.Delete = New System.Windows.Forms.ToolStripButton()
        Me.Erasee = New System.Windows.Forms.ToolStripButton()
        Me.Find = New System.Windows.Forms.ToolStripButton()
        Me.UnitsControl = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolPipes_list.SuspendLayout()
        Me.SuspendLayout()
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(179, 810)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(122, 39)
        Me.Exitbutton.TabIndex = 8
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(21, 810)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnOk.Size = New System.Drawing.Size(122, 39)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'listpipes
        '
        Me.listpipes.AddRow = True
        Me.listpipes.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listpipes.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listpipes.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listpipes.CellBackColor = System.Drawing.Color.Black
        Me.listpipes.CellForeColor = System.Drawing.Color.Black
        Me.listpipes.CellFormatCols = ""
        Me.listpipes.CellFormatMask = ""
        Me.listpipes.Change = False
        Me.listpipes.col = CType(0, Short)
        Me.listpipes.Cols = 4
        Me.listpipes.ColSel = CType(0, Short)
        Me.listpipes.DeleteFormat = "*"
        Me.listpipes.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listpipes.FixedCols = 0
        Me.listpipes.FixedRows = 1
        Me.listpipes.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listpipes.FontWidth = 0!
        Me.listpipes.FormatString = "<Name             |<Type            |<Profile        "
        Me.listpipes.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listpipes.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listpipes.GridLineWidth = CType(1, Short)
        Me.listpipes.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listpipes.isDelete = True
        Me.listpipes.isDeleteRowRaiseEvent = True
        Me.listpipes.isInsertRowRaiseEvent = False
        Me.listpipes.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.listpipes.Location = New System.Drawing.Point(7, 50)
        Me.listpipes.Margin = New System.Windows.Forms.Padding(6)
        Me.listpipes.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listpipes.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listpipes.Name = "listpipes"
        Me.listpipes.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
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
        Me.listpipes.Size = New System.Drawing.Size(308, 630)
        Me.listpipes.TabIndex = 4
        Me.listpipes.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listpipes.ToolTipText = ""
        Me.listpipes.TopRow = CType(1, Short)
        Me.listpipes.UserCellFormat = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(7, 15)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(133, 32)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Pipelines list:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(117, 518)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(104, 32)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "New"
        '
        'ToolPipes_list
        '
        Me.ToolPipes_list.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolPipes_list.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolPipes_list.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolPipes_list.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolPipes_list.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Newe, Me.Delete, Me.Erasee, Me.Find, Me.UnitsControl})
        Me.ToolPipes_list.Location = New System.Drawing.Point(7, 706)
        Me.ToolPipes_list.Name = "ToolPipes_list"
        Me.ToolPipes_list.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolPipes_list.Size = New System.Drawing.Size(205, 30)
        Me.ToolPipes_list.TabIndex = 6
        '
        'Newe
        '
        Me.Newe.Image = CType(resources.GetObject("Newe.Image"), System.Drawing.Image)
        Me.Newe.Name = "Newe"
        Me.Newe.Size = New System.Drawing.Size(40, 24)
        Me.Newe.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Newe.ToolTipText = "New Pipeline"
        '
        'Delete
        '
        Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(40, 24)
        Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Delete.ToolTipText = "Erase pipeline"
        '
        'Erasee
        '
        Me.Erasee.Image = CType(resources.GetObject("Erasee.Image"), System.Drawing.Image)
        Me.Erasee.Name = "Erasee"
        Me.Erasee.Size = New System.Drawing.Size(40, 24)
        Me.Erasee.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasee.ToolTipText = "Clear all pipelines"
        '
        'Find
        '
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(40, 24)
        Me.Find.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Find.ToolTipText = "Find Pipeline"
        '
        'UnitsControl
        '
        Me.UnitsControl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UnitsControl.Image = CType(resources.GetObject("UnitsControl.Image"), System.Drawing.Image)
        Me.UnitsControl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UnitsControl.Name = "UnitsControl"
        Me.UnitsControl.Size = New System.Drawing.Size(40, 24)
        Me.UnitsControl.Text = "Units Control"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 750)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(316, 2)
        Me.Panel2.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 704)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(316, 2)
        Me.Panel1.TabIndex = 19
        '
        'PipesList_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(337, 1236)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.listpipes)
        Me.Controls.Add(Me.ToolPipes_list)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(337, 0)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipesList_frm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Pipelines list"
        Me.ToolPipes_list.ResumeLayout(False)
        Me.ToolPipes_list.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents UnitsControl As ToolStripButton
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TbreaklineA
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents Text1 As ExtensionsUI.TextBoxEx
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents lineslist As System.Windows.Forms.ListBox
	Public WithEvents modebox As System.Windows.Forms.ListBox
	Public WithEvents SenderCheck As System.Windows.Forms.CheckBox
	Public WithEvents CoorGrid As SDFGrid.SDFlexGrid
	Public WithEvents Filter As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents Delete As System.Windows.Forms.ToolStripButton
	Public WithEvents Sete As System.Windows.Forms.ToolStripButton
	Public WithEvents GetT As System.Windows.Forms.ToolStripButton
	Public WithEvents GetD As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolTBreakUp As ExtensionsUI.ToolStripEx
	Public WithEvents NewL As System.Windows.Forms.ToolStripButton
	Public WithEvents LoadL As System.Windows.Forms.ToolStripButton
	Public WithEvents SaveL As System.Windows.Forms.ToolStripButton
	Public WithEvents DeleteButtom As System.Windows.Forms.ToolStripButton
	Public WithEvents ShowL As System.Windows.Forms.ToolStripButton
	Public WithEvents dh As System.Windows.Forms.ToolStripButton
	Public WithEvents Report As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolTBreakBottom As ExtensionsUI.ToolStripEx
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TbreaklineA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.Text1 = New ExtensionsUI.TextBoxEx()
        Me.Frame2 = New System.Windows.Forms.Panel()
        Me.lineslist = New System.Windows.Forms.ListBox()
        Me.modebox = New System.Windows.Forms.ListBox()
        Me.SenderCheck = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CoorGrid = New SDFGrid.SDFlexGrid()
        Me.ToolTBreakUp = New ExtensionsUI.ToolStripEx()
        Me.Filter = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.Delete = New System.Windows.Forms.ToolStripButton()
        Me.Sete = New System.Windows.Forms.ToolStripButton()
        Me.GetT = New System.Windows.Forms.ToolStripButton()
        Me.GetD = New System.Windows.Forms.ToolStripButton()
        Me.ToolTBreakBottom = New ExtensionsUI.ToolStripEx()
        Me.NewL = New System.Windows.Forms.ToolStripButton()
        Me.SaveL = New System.Windows.Forms.ToolStripButton()
        Me.DeleteButtom = New System.Windows.Forms.ToolStripButton()
        Me.LoadL = New System.Windows.Forms.ToolStripButton()
        Me.ShowL = New System.Windows.Forms.ToolStripButton()
        Me.dh = New System.Windows.Forms.ToolStripButton()
        Me.Report = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ToolTBreakUp.SuspendLayout()
        Me.ToolTBreakBottom.SuspendLayout()
        Me.SuspendLayout()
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
        Me.Exitbutton.Text = "Close"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Text1.ForeColor = System.Drawing.Color.White
        Me.Text1.Location = New System.Drawing.Point(77, 291)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(70, 15)
        Me.Text1.TabIndex = 4
        Me.Text1.Text = "  Lines list"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame2.Location = New System.Drawing.Point(5, 300)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(225, 1)
        Me.Frame2.TabIndex = 5
        '
        'lineslist
        '
        Me.lineslist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lineslist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lineslist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lineslist.Font = New System.Drawing.Font("Courier New", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lineslist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lineslist.ItemHeight = 16
        Me.lineslist.Location = New System.Drawing.Point(5, 320)
        Me.lineslist.Margin = New System.Windows.Forms.Padding(4)
        Me.lineslist.Name = "lineslist"
        Me.lineslist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lineslist.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lineslist.Size = New System.Drawing.Size(222, 130)
        Me.lineslist.TabIndex = 6
        Me.lineslist.TabStop = False
        '
        'modebox
        '
        Me.modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.modebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.modebox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.modebox.ItemHeight = 16
        Me.modebox.Items.AddRange(New Object() {"Unused", "Locate", "Select", "Find"})
        Me.modebox.Location = New System.Drawing.Point(7, 175)
        Me.modebox.Margin = New System.Windows.Forms.Padding(4)
        Me.modebox.Name = "modebox"
        Me.modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.modebox.Size = New System.Drawing.Size(62, 66)
        Me.modebox.TabIndex = 2
        Me.modebox.TabStop = False
        '
        'SenderCheck
        '
        Me.SenderCheck.BackColor = System.Drawing.SystemColors.Control
        Me.SenderCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.SenderCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SenderCheck.Location = New System.Drawing.Point(-20, 587)
        Me.SenderCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.SenderCheck.Name = "SenderCheck"
        Me.SenderCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SenderCheck.Size = New System.Drawing.Size(77, 21)
        Me.SenderCheck.TabIndex = 9
        Me.SenderCheck.Text = "sender"
        Me.SenderCheck.UseVisualStyleBackColor = False
        Me.SenderCheck.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CoorGrid
        '
        Me.CoorGrid.AddRow = True
        Me.CoorGrid.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeColumns
        Me.CoorGrid.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.CoorGrid.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.CoorGrid.CellBackColor = System.Drawing.Color.Black
        Me.CoorGrid.CellForeColor = System.Drawing.Color.Black
        Me.CoorGrid.Change = False
        Me.CoorGrid.col = CShort(0)
        Me.CoorGrid.Cols = 5
        Me.CoorGrid.ColSel = CShort(0)
        Me.CoorGrid.isDelete = False
        Me.CoorGrid.DeleteFormat = ""
        Me.CoorGrid.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.CoorGrid.FixedCols = 0
        Me.CoorGrid.FixedRows = 1
        Me.CoorGrid.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.CoorGrid.FontWidth = 0.0!
        Me.CoorGrid.FormatString = "<Name        |<2 points+R|< 3 points     "
        Me.CoorGrid.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.CoorGrid.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.CoorGrid.GridLineWidth = CShort(1)
        Me.CoorGrid.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.CoorGrid.Language = SDFGrid.SDFlexGrid.LangFormat.Latin
        Me.CoorGrid.Location = New System.Drawing.Point(5, 15)
        Me.CoorGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.CoorGrid.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.CoorGrid.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.CoorGrid.Name = "CoorGrid"
        Me.CoorGrid.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.CoorGrid.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.CoorGrid.PopupMenuNew = False
        Me.CoorGrid.Redraw = True
        Me.CoorGrid.row = CShort(1)
        Me.CoorGrid.RowHeightMin = 0
        Me.CoorGrid.Rows = 2
        Me.CoorGrid.RowSel = CShort(1)
        Me.CoorGrid.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.CoorGrid.ScrollTrack = False
        Me.CoorGrid.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.CoorGrid.SendTo = False
        Me.CoorGrid.Size = New System.Drawing.Size(223, 146)
        Me.CoorGrid.TabIndex = 1
        Me.CoorGrid.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.CoorGrid.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.CoorGrid.ToolTipText = ""
        Me.CoorGrid.TopRow = CShort(1)
        '
        'ToolTBreakUp
        '
        Me.ToolTBreakUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolTBreakUp.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolTBreakUp.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolTBreakUp.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolTBreakUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Filter, Me.Status, Me.Delete, Me.Sete, Me.GetT, Me.GetD})
        Me.ToolTBreakUp.Location = New System.Drawing.Point(5, 251)
        Me.ToolTBreakUp.Name = "ToolTBreakUp"
        Me.ToolTBreakUp.Size = New System.Drawing.Size(177, 27)
        Me.ToolTBreakUp.TabIndex = 3
        '
        'Filter
        '
        Me.Filter.Image = CType(resources.GetObject("Filter.Image"), System.Drawing.Image)
        Me.Filter.Name = "Filter"
        Me.Filter.Size = New System.Drawing.Size(29, 24)
        Me.Filter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Filter.ToolTipText = "Filter breaklines from dwg file"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(29, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'Delete
        '
        Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
        Me.Delete.Name = "Delete"
        Me.Delete.Size = New System.Drawing.Size(29, 24)
        Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Delete.ToolTipText = "Erase last point"
        '
        'Sete
        '
        Me.Sete.Image = CType(resources.GetObject("Sete.Image"), System.Drawing.Image)
        Me.Sete.Name = "Sete"
        Me.Sete.Size = New System.Drawing.Size(29, 24)
        Me.Sete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Sete.ToolTipText = "Set points list as a line"
        '
        'GetT
        '
        Me.GetT.Image = CType(resources.GetObject("GetT.Image"), System.Drawing.Image)
        Me.GetT.Name = "GetT"
        Me.GetT.Size = New System.Drawing.Size(29, 24)
        Me.GetT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetT.ToolTipText = "Set lines` height by topography"
        '
        'GetD
        '
        Me.GetD.Image = CType(resources.GetObject("GetD.Image"), System.Drawing.Image)
        Me.GetD.Name = "GetD"
        Me.GetD.Size = New System.Drawing.Size(29, 24)
        Me.GetD.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetD.ToolTipText = "Set lines` height by design"
        '
        'ToolTBreakBottom
        '
        Me.ToolTBreakBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolTBreakBottom.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolTBreakBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolTBreakBottom.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolTBreakBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewL, Me.SaveL, Me.DeleteButtom, Me.LoadL, Me.ShowL, Me.dh, Me.Report})
        Me.ToolTBreakBottom.Location = New System.Drawing.Point(5, 471)
        Me.ToolTBreakBottom.Name = "ToolTBreakBottom"
        Me.ToolTBreakBottom.Size = New System.Drawing.Size(206, 27)
        Me.ToolTBreakBottom.TabIndex = 7
        '
        'NewL
        '
        Me.NewL.Image = CType(resources.GetObject("NewL.Image"), System.Drawing.Image)
        Me.NewL.Name = "NewL"
        Me.NewL.Size = New System.Drawing.Size(29, 24)
        Me.NewL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NewL.ToolTipText = "New line"
        '
        'SaveL
        '
        Me.SaveL.Image = CType(resources.GetObject("SaveL.Image"), System.Drawing.Image)
        Me.SaveL.Name = "SaveL"
        Me.SaveL.Size = New System.Drawing.Size(29, 24)
        Me.SaveL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.SaveL.ToolTipText = "Save as Dis file"
        '
        'DeleteButtom
        '
        Me.DeleteButtom.Image = CType(resources.GetObject("DeleteButtom.Image"), System.Drawing.Image)
        Me.DeleteButtom.Name = "DeleteButtom"
        Me.DeleteButtom.Size = New System.Drawing.Size(29, 24)
        Me.DeleteButtom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DeleteButtom.ToolTipText = "Erase lines"
        '
        'LoadL
        '
        Me.LoadL.Image = CType(resources.GetObject("LoadL.Image"), System.Drawing.Image)
        Me.LoadL.Name = "LoadL"
        Me.LoadL.Size = New System.Drawing.Size(29, 24)
        Me.LoadL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.LoadL.ToolTipText = "Read lines from Dis file"
        '
        'ShowL
        '
        Me.ShowL.Image = CType(resources.GetObject("ShowL.Image"), System.Drawing.Image)
        Me.ShowL.Name = "ShowL"
        Me.ShowL.Size = New System.Drawing.Size(29, 24)
        Me.ShowL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ShowL.ToolTipText = "Show line"
        '
        'dh
        '
        Me.dh.Image = CType(resources.GetObject("dh.Image"), System.Drawing.Image)
        Me.dh.Name = "dh"
        Me.dh.Size = New System.Drawing.Size(29, 24)
        Me.dh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.dh.ToolTipText = "Add dH to selected lines"
        '
        'Report
        '
        Me.Report.Image = CType(resources.GetObject("Report.Image"), System.Drawing.Image)
        Me.Report.Name = "Report"
        Me.Report.Size = New System.Drawing.Size(29, 24)
        Me.Report.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Report.ToolTipText = "Report"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 500)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(230, 1)
        Me.Panel2.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 469)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(230, 1)
        Me.Panel1.TabIndex = 10
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Black
        Me.Panel3.ForeColor = System.Drawing.Color.Black
        Me.Panel3.Location = New System.Drawing.Point(5, 249)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(225, 1)
        Me.Panel3.TabIndex = 10
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Black
        Me.Panel4.ForeColor = System.Drawing.Color.Black
        Me.Panel4.Location = New System.Drawing.Point(5, 280)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(225, 1)
        Me.Panel4.TabIndex = 10
        '
        'TbreaklineA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(244, 631)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.lineslist)
        Me.Controls.Add(Me.modebox)
        Me.Controls.Add(Me.SenderCheck)
        Me.Controls.Add(Me.CoorGrid)
        Me.Controls.Add(Me.ToolTBreakUp)
        Me.Controls.Add(Me.ToolTBreakBottom)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(224, 34)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TbreaklineA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Topography lines"
        Me.ToolTBreakUp.ResumeLayout(False)
        Me.ToolTBreakUp.PerformLayout()
        Me.ToolTBreakBottom.ResumeLayout(False)
        Me.ToolTBreakBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pipes_segments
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
    Public WithEvents listseg As SDFGrid.SDFlexGrid
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    Public WithEvents _ToolSegment_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents _ToolSegment_Button2 As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolSegment As ExtensionsUI.ToolStripEx
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pipes_segments))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.listseg = New SDFGrid.SDFlexGrid()
    Me.okbutton = New System.Windows.Forms.Button()
    Me.Exitbutton = New System.Windows.Forms.Button()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.ToolSegment = New ExtensionsUI.ToolStripEx()
    Me._ToolSegment_Button1 = New System.Windows.Forms.ToolStripButton()
    Me._ToolSegment_Button2 = New System.Windows.Forms.ToolStripButton()
    Me.ToolSegment.SuspendLayout()
    Me.SuspendLayout()
    '
    'listseg
    '
    Me.listseg.AddRow = True
    Me.listseg.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
    Me.listseg.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
    Me.listseg.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
    Me.listseg.CellBackColor = System.Drawing.Color.Black
    Me.listseg.CellForeColor = System.Drawing.Color.Black
    Me.listseg.Change = False
    Me.listseg.col = CType(0, Short)
    Me.listseg.Cols = 2
    Me.listseg.ColSel = CType(0, Short)
    Me.listseg.isDelete = False
    Me.listseg.DeleteFormat = ""
    Me.listseg.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
    Me.listseg.FixedCols = 0
    Me.listseg.FixedRows = 1
    Me.listseg.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
    Me.listseg.FontWidth = 0!
    Me.listseg.FormatString = "<Depth segments                                         "
    Me.listseg.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
    Me.listseg.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
    Me.listseg.GridLineWidth = CType(1, Short)
    Me.listseg.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
    Me.listseg.Language = SDFGrid.SDFlexGrid.LangFormat.Normal
    Me.listseg.Location = New System.Drawing.Point(5, 10)
    Me.listseg.Margin = New System.Windows.Forms.Padding(4)
    Me.listseg.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
    Me.listseg.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
    Me.listseg.Name = "listseg"
    Me.listseg.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
    Me.listseg.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
    Me.listseg.PopupMenuNew = False
    Me.listseg.Redraw = True
    Me.listseg.row = CType(1, Short)
    Me.listseg.RowHeightMin = 0
    Me.listseg.Rows = 2
    Me.listseg.RowSel = CType(1, Short)
    Me.listseg.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
    Me.listseg.ScrollTrack = False
    Me.listseg.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
    Me.listseg.SendTo = False
    Me.listseg.Size = New System.Drawing.Size(225, 371)
    Me.listseg.TabIndex = 3
    Me.listseg.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
    Me.listseg.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
    Me.listseg.ToolTipText = ""
    Me.listseg.TopRow = CType(1, Short)
    '
    'okbutton
    '
    Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
    Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
    Me.okbutton.ForeColor = System.Drawing.Color.White
    Me.okbutton.Location = New System.Drawing.Point(25, 450)
    Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
    Me.okbutton.Name = "okbutton"
    Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.okbutton.Size = New System.Drawing.Size(89, 26)
    Me.okbutton.TabIndex = 0
    Me.okbutton.Text = "OK"
    Me.okbutton.UseVisualStyleBackColor = False
    '
    'Exitbutton
    '
    Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
    Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
    Me.Exitbutton.ForeColor = System.Drawing.Color.White
    Me.Exitbutton.Location = New System.Drawing.Point(130, 450)
    Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
    Me.Exitbutton.Name = "Exitbutton"
    Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
    Me.Exitbutton.TabIndex = 1
    Me.Exitbutton.Text = "Cancel"
    Me.Exitbutton.UseVisualStyleBackColor = False
    '
    'Panel2
    '
    Me.Panel2.BackColor = System.Drawing.Color.Black
    Me.Panel2.ForeColor = System.Drawing.Color.Black
    Me.Panel2.Location = New System.Drawing.Point(0, 420)
    Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(260, 1)
    Me.Panel2.TabIndex = 13
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.Black
    Me.Panel1.ForeColor = System.Drawing.Color.Black
    Me.Panel1.Location = New System.Drawing.Point(0, 389)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(260, 1)
    Me.Panel1.TabIndex = 14
    '
    'ToolSegment
    '
    Me.ToolSegment.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
    Me.ToolSegment.Dock = System.Windows.Forms.DockStyle.None
    Me.ToolSegment.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolSegment.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.ToolSegment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._ToolSegment_Button1, Me._ToolSegment_Button2})
    Me.ToolSegment.Location = New System.Drawing.Point(5, 391)
    Me.ToolSegment.Name = "ToolSegment"
    Me.ToolSegment.Size = New System.Drawing.Size(61, 27)
    Me.ToolSegment.TabIndex = 2
    '
    '_ToolSegment_Button1
    '
    Me._ToolSegment_Button1.Image = CType(resources.GetObject("_ToolSegment_Button1.Image"), System.Drawing.Image)
    Me._ToolSegment_Button1.Name = "_ToolSegment_Button1"
    Me._ToolSegment_Button1.Size = New System.Drawing.Size(29, 24)
    Me._ToolSegment_Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me._ToolSegment_Button1.ToolTipText = "Delete one  manhole"
    '
    '_ToolSegment_Button2
    '
    Me._ToolSegment_Button2.Image = CType(resources.GetObject("_ToolSegment_Button2.Image"), System.Drawing.Image)
    Me._ToolSegment_Button2.Name = "_ToolSegment_Button2"
    Me._ToolSegment_Button2.Size = New System.Drawing.Size(29, 24)
    Me._ToolSegment_Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me._ToolSegment_Button2.ToolTipText = "Clear all manholes"
    '
    'pipes_segments
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(239, 503)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.Panel2)
    Me.Controls.Add(Me.listseg)
    Me.Controls.Add(Me.okbutton)
    Me.Controls.Add(Me.Exitbutton)
    Me.Controls.Add(Me.ToolSegment)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(3, 14)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "pipes_segments"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = " Depth segments"
    Me.ToolSegment.ResumeLayout(False)
    Me.ToolSegment.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region 
End Class

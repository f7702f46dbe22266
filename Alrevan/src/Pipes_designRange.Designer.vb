<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Pipes_designRange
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
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents Stlist As SDFGrid.SDFlexGrid
	Public WithEvents del As System.Windows.Forms.ToolStripButton
	Public WithEvents TooldH As ExtensionsUI.ToolStripEx
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Pipes_designRange))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Stlist = New SDFGrid.SDFlexGrid()
        Me.TooldH = New ExtensionsUI.ToolStripEx()
        Me.del = New System.Windows.Forms.ToolStripButton()
        Me.TooldH.SuspendLayout()
        Me.SuspendLayout()
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(171, 308)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 1
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(64, 308)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 0
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Stlist
        '
        Me.Stlist.AddRow = True
        Me.Stlist.AllowUserResizing = CType(3, MSFlexGridLib.AllowUserResizeSettings)
        Me.Stlist.Appearance = CType(0, MSFlexGridLib.AppearanceSettings)
        Me.Stlist.BorderStyle = CType(0, MSFlexGridLib.BorderStyleSettings)
        Me.Stlist.CellBackColor = System.Drawing.Color.Black
        Me.Stlist.CellForeColor = System.Drawing.Color.Black
        Me.Stlist.Change = False
        Me.Stlist.col = CType(1, Short)
        Me.Stlist.Cols = 4
        Me.Stlist.ColSel = CType(1, Short)
        Me.Stlist.isDelete = False
        Me.Stlist.DeleteFormat = ""
        Me.Stlist.FillStyle = CType(0, MSFlexGridLib.FillStyleSettings)
        Me.Stlist.FixedCols = 0
        Me.Stlist.FixedRows = 1
        Me.Stlist.FocusRect = CType(1, MSFlexGridLib.FocusRectSettings)
        Me.Stlist.FontWidth = 0!
        Me.Stlist.FormatString = "<From st.  |<Depth     |<To st.    |<Slope (%) "
        Me.Stlist.GridLines = CType(1, MSFlexGridLib.GridLineSettings)
        Me.Stlist.GridLinesFixed = CType(2, MSFlexGridLib.GridLineSettings)
        Me.Stlist.GridLineWidth = CType(1, Short)
        Me.Stlist.HighLight = CType(1, MSFlexGridLib.HighLightSettings)
        Me.Stlist.Language = CType(0, SDFGrid.SDFlexGrid.LangFormat)
        Me.Stlist.Location = New System.Drawing.Point(10, 10)
        Me.Stlist.Margin = New System.Windows.Forms.Padding(4)
        Me.Stlist.MergeCells = CType(0, MSFlexGridLib.MergeCellsSettings)
        Me.Stlist.MousePointer = CType(0, MSFlexGridLib.MousePointerSettings)
        Me.Stlist.Name = "Stlist"
        Me.Stlist.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
        Me.Stlist.PictureType = CType(0, MSFlexGridLib.PictureTypeSettings)
        Me.Stlist.PopupMenuNew = False
        Me.Stlist.Redraw = True
        Me.Stlist.row = CType(1, Short)
        Me.Stlist.RowHeightMin = 0
        Me.Stlist.Rows = 2
        Me.Stlist.RowSel = CType(1, Short)
        Me.Stlist.ScrollBars = CType(3, MSFlexGridLib.ScrollBarsSettings)
        Me.Stlist.ScrollTrack = False
        Me.Stlist.SelectionMode = CType(0, MSFlexGridLib.SelectionModeSettings)
        Me.Stlist.SendTo = False
        Me.Stlist.Size = New System.Drawing.Size(305, 238)
        Me.Stlist.TabIndex = 2
        Me.Stlist.TextStyle = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.Stlist.TextStyleFixed = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.Stlist.ToolTipText = ""
        Me.Stlist.TopRow = CType(1, Short)
        '
        'TooldH
        '
        Me.TooldH.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TooldH.Dock = System.Windows.Forms.DockStyle.None
        Me.TooldH.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooldH.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TooldH.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.del})
        Me.TooldH.Location = New System.Drawing.Point(11, 268)
        Me.TooldH.Name = "TooldH"
        Me.TooldH.Size = New System.Drawing.Size(32, 27)
        Me.TooldH.TabIndex = 3
        '
        'del
        '
        Me.del.Image = CType(resources.GetObject("del.Image"), System.Drawing.Image)
        Me.del.Name = "del"
        Me.del.Size = New System.Drawing.Size(29, 24)
        Me.del.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.del.ToolTipText = "Clear all stations"
        '
        'Pipes_designRange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(328, 350)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Stlist)
        Me.Controls.Add(Me.TooldH)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 21)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pipes_designRange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pipes stations"
        Me.TooldH.ResumeLayout(False)
        Me.TooldH.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

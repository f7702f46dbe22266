<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Crossings_status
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
    Public WithEvents CrossType As SDFGrid.SDFlexGrid
	Public WithEvents Deletebutton As System.Windows.Forms.ToolStripButton
	Public WithEvents Erasebutton As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolCrossingStatus As ExtensionsUI.ToolStripEx
    Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Crossings_status))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.CrossType = New SDFGrid.SDFlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolCrossingStatus = New ExtensionsUI.ToolStripEx()
        Me.Deletebutton = New System.Windows.Forms.ToolStripButton()
        Me.Erasebutton = New System.Windows.Forms.ToolStripButton()
        Me.ToolCrossingStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(136, 409)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 3
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(29, 409)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 0
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'CrossType
        '
        Me.CrossType.AddRow = True
        Me.CrossType.AllowUserResizing = CType(3, MSFlexGridLib.AllowUserResizeSettings)
        Me.CrossType.Appearance = CType(1, MSFlexGridLib.AppearanceSettings)
        Me.CrossType.BorderStyle = CType(0, MSFlexGridLib.BorderStyleSettings)
        Me.CrossType.CellBackColor = System.Drawing.Color.Black
        Me.CrossType.CellForeColor = System.Drawing.Color.Black
        Me.CrossType.Change = False
        Me.CrossType.col = CType(0, Short)
        Me.CrossType.Cols = 3
        Me.CrossType.ColSel = CType(0, Short)
        Me.CrossType.isDelete = False
        Me.CrossType.DeleteFormat = ""
        Me.CrossType.FillStyle = CType(0, MSFlexGridLib.FillStyleSettings)
        Me.CrossType.FixedCols = 0
        Me.CrossType.FixedRows = 1
        Me.CrossType.FocusRect = CType(1, MSFlexGridLib.FocusRectSettings)
        Me.CrossType.FontWidth = 0.0!
        Me.CrossType.FormatString = "<Type        |<Description           |<Min.(m)         "
        Me.CrossType.GridLines = CType(1, MSFlexGridLib.GridLineSettings)
        Me.CrossType.GridLinesFixed = CType(2, MSFlexGridLib.GridLineSettings)
        Me.CrossType.GridLineWidth = CType(1, Short)
        Me.CrossType.HighLight = CType(1, MSFlexGridLib.HighLightSettings)
        Me.CrossType.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.CrossType.Location = New System.Drawing.Point(5, 35)
        Me.CrossType.Margin = New System.Windows.Forms.Padding(4)
        Me.CrossType.MergeCells = CType(0, MSFlexGridLib.MergeCellsSettings)
        Me.CrossType.MousePointer = CType(0, MSFlexGridLib.MousePointerSettings)
        Me.CrossType.Name = "CrossType"
        Me.CrossType.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
        Me.CrossType.PictureType = CType(0, MSFlexGridLib.PictureTypeSettings)
        Me.CrossType.PopupMenuNew = False
        Me.CrossType.Redraw = True
        Me.CrossType.row = CType(1, Short)
        Me.CrossType.RowHeightMin = 0
        Me.CrossType.Rows = 2
        Me.CrossType.RowSel = CType(1, Short)
        Me.CrossType.ScrollBars = CType(2, MSFlexGridLib.ScrollBarsSettings)
        Me.CrossType.ScrollTrack = False
        Me.CrossType.SelectionMode = CType(0, MSFlexGridLib.SelectionModeSettings)
        Me.CrossType.SendTo = False
        Me.CrossType.Size = New System.Drawing.Size(244, 293)
        Me.CrossType.TabIndex = 0
        Me.CrossType.TextStyle = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.CrossType.TextStyleFixed = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.CrossType.ToolTipText = ""
        Me.CrossType.TopRow = CType(1, Short)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(45, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(178, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Table of crossings type"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 380)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(250, 1)
        Me.Panel2.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 349)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(250, 1)
        Me.Panel1.TabIndex = 12
        '
        'ToolCrossingStatus
        '
        Me.ToolCrossingStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolCrossingStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolCrossingStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolCrossingStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolCrossingStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Deletebutton, Me.Erasebutton})
        Me.ToolCrossingStatus.Location = New System.Drawing.Point(5, 351)
        Me.ToolCrossingStatus.Name = "ToolCrossingStatus"
        Me.ToolCrossingStatus.Size = New System.Drawing.Size(61, 27)
        Me.ToolCrossingStatus.TabIndex = 4
        '
        'Deletebutton
        '
        Me.Deletebutton.Image = CType(resources.GetObject("Deletebutton.Image"), System.Drawing.Image)
        Me.Deletebutton.Name = "Deletebutton"
        Me.Deletebutton.Size = New System.Drawing.Size(29, 24)
        Me.Deletebutton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Deletebutton.ToolTipText = "Delete one  manhole"
        '
        'Erasebutton
        '
        Me.Erasebutton.Image = CType(resources.GetObject("Erasebutton.Image"), System.Drawing.Image)
        Me.Erasebutton.Name = "Erasebutton"
        Me.Erasebutton.Size = New System.Drawing.Size(29, 24)
        Me.Erasebutton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Erasebutton.ToolTipText = "Clear all manholes"
        '
        'Crossings_status
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(255, 459)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.CrossType)
        Me.Controls.Add(Me.ToolCrossingStatus)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Crossings_status"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Options"
        Me.TopMost = True
        Me.ToolCrossingStatus.ResumeLayout(False)
        Me.ToolCrossingStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pipes_float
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
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    Public WithEvents listfloat As SDFGrid.SDFlexGrid
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pipes_float))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.listfloat = New SDFGrid.SDFlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(71, 14)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(179, 24)
        Me.Combo1.TabIndex = 3
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(33, 393)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 2
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(144, 393)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 1
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'listfloat
        '
        Me.listfloat.AddRow = True
        Me.listfloat.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listfloat.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.listfloat.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listfloat.CellBackColor = System.Drawing.Color.Black
        Me.listfloat.CellForeColor = System.Drawing.Color.Black
        Me.listfloat.Change = False
        Me.listfloat.col = CType(0, Short)
        Me.listfloat.Cols = 2
        Me.listfloat.ColSel = CType(0, Short)
        Me.listfloat.isDelete = False
        Me.listfloat.DeleteFormat = ""
        Me.listfloat.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listfloat.FixedCols = 0
        Me.listfloat.FixedRows = 1
        Me.listfloat.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listfloat.FontWidth = 0.0!
        Me.listfloat.FormatString = "<Man.                      |<  Q (lit.\sec.)                      "
        Me.listfloat.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listfloat.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listfloat.GridLineWidth = CType(1, Short)
        Me.listfloat.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listfloat.Language = SDFGrid.SDFlexGrid.LangFormat.Eng
        Me.listfloat.Location = New System.Drawing.Point(11, 48)
        Me.listfloat.Margin = New System.Windows.Forms.Padding(4)
        Me.listfloat.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listfloat.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listfloat.Name = "listfloat"
        Me.listfloat.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.listfloat.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listfloat.PopupMenuNew = False
        Me.listfloat.Redraw = True
        Me.listfloat.row = CType(1, Short)
        Me.listfloat.RowHeightMin = 0
        Me.listfloat.Rows = 2
        Me.listfloat.RowSel = CType(1, Short)
        Me.listfloat.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listfloat.ScrollTrack = False
        Me.listfloat.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listfloat.SendTo = False
        Me.listfloat.Size = New System.Drawing.Size(240, 318)
        Me.listfloat.TabIndex = 0
        Me.listfloat.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listfloat.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listfloat.ToolTipText = ""
        Me.listfloat.TopRow = CType(1, Short)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(11, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(61, 21)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Pipeline:"
        '
        'pipes_float
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(268, 443)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.listfloat)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pipes_float"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = " Discharge input"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

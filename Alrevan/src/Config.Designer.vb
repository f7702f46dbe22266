<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Config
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
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents ScaleList As SDFGrid.SDFlexGrid
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents fromc As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Config))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.ScaleList = New SDFGrid.SDFlexGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(11, 384)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(245, 1)
        Me.Frame1.TabIndex = 4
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
        Me.okbutton.TabIndex = 0
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'ScaleList
        '
        Me.ScaleList.AddRow = True
        Me.ScaleList.AllowUserResizing = CType(3, MSFlexGridLib.AllowUserResizeSettings)
        Me.ScaleList.Appearance = CType(1, MSFlexGridLib.AppearanceSettings)
        Me.ScaleList.BorderStyle = CType(0, MSFlexGridLib.BorderStyleSettings)
        Me.ScaleList.CellBackColor = System.Drawing.Color.Black
        Me.ScaleList.CellForeColor = System.Drawing.Color.Black
        Me.ScaleList.Change = False
        Me.ScaleList.col = CType(1, Short)
        Me.ScaleList.Cols = 2
        Me.ScaleList.ColSel = CType(1, Short)
        Me.ScaleList.isDelete = False
        Me.ScaleList.DeleteFormat = ""
        Me.ScaleList.FillStyle = CType(0, MSFlexGridLib.FillStyleSettings)
        Me.ScaleList.FixedCols = 1
        Me.ScaleList.FixedRows = 1
        Me.ScaleList.FocusRect = CType(1, MSFlexGridLib.FocusRectSettings)
        Me.ScaleList.FontWidth = 0!
        Me.ScaleList.ForeColor = System.Drawing.Color.Black
        Me.ScaleList.FormatString = "<Scale                 |<Text height(m)       "
        Me.ScaleList.GridLines = CType(1, MSFlexGridLib.GridLineSettings)
        Me.ScaleList.GridLinesFixed = CType(2, MSFlexGridLib.GridLineSettings)
        Me.ScaleList.GridLineWidth = CType(1, Short)
        Me.ScaleList.HighLight = CType(1, MSFlexGridLib.HighLightSettings)
        Me.ScaleList.Language = SDFGrid.SDFlexGrid.LangFormat.Etina
        Me.ScaleList.Location = New System.Drawing.Point(11, 33)
        Me.ScaleList.Margin = New System.Windows.Forms.Padding(4)
        Me.ScaleList.MergeCells = CType(0, MSFlexGridLib.MergeCellsSettings)
        Me.ScaleList.MousePointer = CType(0, MSFlexGridLib.MousePointerSettings)
        Me.ScaleList.Name = "ScaleList"
        Me.ScaleList.OLEDropMode = CType(0, MSFlexGridLib.OLEDropConstants)
        Me.ScaleList.PictureType = CType(0, MSFlexGridLib.PictureTypeSettings)
        Me.ScaleList.PopupMenuNew = False
        Me.ScaleList.Redraw = True
        Me.ScaleList.row = CType(1, Short)
        Me.ScaleList.RowHeightMin = CType(0, Short)
        Me.ScaleList.Rows = 2
        Me.ScaleList.RowSel = CType(1, Short)
        Me.ScaleList.ScrollBars = CType(2, MSFlexGridLib.ScrollBarsSettings)
        Me.ScaleList.ScrollTrack = False
        Me.ScaleList.SelectionMode = CType(0, MSFlexGridLib.SelectionModeSettings)
        Me.ScaleList.SendTo = False
        Me.ScaleList.Size = New System.Drawing.Size(240, 305)
        Me.ScaleList.TabIndex = 2
        Me.ScaleList.TextStyle = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.ScaleList.TextStyleFixed = CType(0, MSFlexGridLib.TextStyleSettings)
        Me.ScaleList.ToolTipText = ""
        Me.ScaleList.TopRow = CType(1, Short)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(11, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(193, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Scale:"
        '
        'Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(264, 438)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.ScaleList)
        Me.Controls.Add(Me.Label1)
        Me.Label2 = New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(11, 346), .Size = New System.Drawing.Size(130, 30), .Text = "Last point number (automatic names):"}
        Me.fromc = New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(151, 346), .Name = "fromc", .Size = New System.Drawing.Size(100, 22)}
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.fromc)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Config"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " System scale"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

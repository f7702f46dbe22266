<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipesSectionsManholesSizes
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
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents listsize As SDFGrid.SDFlexGrid
    Public WithEvents Deleteb As System.Windows.Forms.ToolStripButton
    Public WithEvents Eraseb As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolSize As ExtensionsUI.ToolStripEx
    Public WithEvents Label2 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PipesSectionsManholesSizes))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.listsize = New SDFGrid.SDFlexGrid()
        Me.ToolSize = New ExtensionsUI.ToolStripEx()
        Me.Deleteb = New System.Windows.Forms.ToolStripButton()
        Me.Eraseb = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.typelist = New SDFGrid.SDFlexGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(34, 675)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(122, 39)
        Me.okbutton.TabIndex = 6
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(192, 675)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(122, 39)
        Me.Exitbutton.TabIndex = 5
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Items.AddRange(New Object() {"Round", "Square"})
        Me.Combo1.Location = New System.Drawing.Point(87, 22)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(6)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(258, 32)
        Me.Combo1.TabIndex = 2
        '
        'listsize
        '
        Me.listsize.AddRow = True
        Me.listsize.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.listsize.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.listsize.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.listsize.CellBackColor = System.Drawing.Color.Black
        Me.listsize.CellForeColor = System.Drawing.Color.Black
        Me.listsize.CellFormatCols = ""
        Me.listsize.CellFormatMask = ""
        Me.listsize.Change = False
        Me.listsize.col = CType(0, Short)
        Me.listsize.Cols = 2
        Me.listsize.ColSel = CType(0, Short)
        Me.listsize.DeleteFormat = ""
        Me.listsize.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.listsize.FixedCols = 0
        Me.listsize.FixedRows = 1
        Me.listsize.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.listsize.FontWidth = 0!
        Me.listsize.FormatString = "<Up to depth [Cm]          |<Size [Cm]               "
        Me.listsize.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.listsize.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.listsize.GridLineWidth = CType(1, Short)
        Me.listsize.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.listsize.isDelete = False
        Me.listsize.isDeleteRowRaiseEvent = False
        Me.listsize.isInsertRowRaiseEvent = False
        Me.listsize.Language = SDFGrid.SDFlexGrid.LangFormat.Hebrew
        Me.listsize.Location = New System.Drawing.Point(15, 65)
        Me.listsize.Margin = New System.Windows.Forms.Padding(6)
        Me.listsize.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.listsize.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.listsize.Name = "listsize"
        Me.listsize.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.listsize.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.listsize.PopupMenuNew = False
        Me.listsize.Redraw = True
        Me.listsize.row = CType(1, Short)
        Me.listsize.RowHeightMin = 0
        Me.listsize.Rows = 2
        Me.listsize.RowSel = CType(1, Short)
        Me.listsize.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.listsize.ScrollTrack = False
        Me.listsize.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.listsize.SendTo = False
        Me.listsize.Size = New System.Drawing.Size(335, 500)
        Me.listsize.TabIndex = 0
        Me.listsize.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listsize.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.listsize.ToolTipText = ""
        Me.listsize.TopRow = CType(1, Short)
        Me.listsize.UserCellFormat = False
        '
        'ToolSize
        '
        Me.ToolSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolSize.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolSize.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolSize.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolSize.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Deleteb, Me.Eraseb})
        Me.ToolSize.Location = New System.Drawing.Point(7, 586)
        Me.ToolSize.Name = "ToolSize"
        Me.ToolSize.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolSize.Size = New System.Drawing.Size(85, 30)
        Me.ToolSize.TabIndex = 4
        '
        'Deleteb
        '
        Me.Deleteb.Image = CType(resources.GetObject("Deleteb.Image"), System.Drawing.Image)
        Me.Deleteb.Name = "Deleteb"
        Me.Deleteb.Size = New System.Drawing.Size(40, 24)
        Me.Deleteb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Deleteb.ToolTipText = "Delete one  manhole"
        '
        'Eraseb
        '
        Me.Eraseb.Image = CType(resources.GetObject("Eraseb.Image"), System.Drawing.Image)
        Me.Eraseb.Name = "Eraseb"
        Me.Eraseb.Size = New System.Drawing.Size(40, 24)
        Me.Eraseb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Eraseb.ToolTipText = "Clear all manholes"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(15, 26)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(84, 32)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Shape:"
        '
        'typelist
        '
        Me.typelist.AddRow = True
        Me.typelist.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeNone
        Me.typelist.Appearance = MSFlexGridLib.AppearanceSettings.flexFlat
        Me.typelist.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.typelist.CellBackColor = System.Drawing.Color.Black
        Me.typelist.CellForeColor = System.Drawing.Color.Black
        Me.typelist.CellFormatCols = ""
        Me.typelist.CellFormatMask = ""
        Me.typelist.Change = False
        Me.typelist.col = CType(0, Short)
        Me.typelist.Cols = 3
        Me.typelist.ColSel = CType(0, Short)
        Me.typelist.DeleteFormat = ""
        Me.typelist.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.typelist.FixedCols = 0
        Me.typelist.FixedRows = 1
        Me.typelist.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.typelist.FontWidth = 0!
        Me.typelist.FormatString = "<Type              |<Length          |< Width                "
        Me.typelist.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.typelist.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.typelist.GridLineWidth = CType(1, Short)
        Me.typelist.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.typelist.isDelete = False
        Me.typelist.isDeleteRowRaiseEvent = False
        Me.typelist.isInsertRowRaiseEvent = False
        Me.typelist.Language = SDFGrid.SDFlexGrid.LangFormat.Hebrew
        Me.typelist.Location = New System.Drawing.Point(15, 65)
        Me.typelist.Margin = New System.Windows.Forms.Padding(6)
        Me.typelist.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.typelist.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.typelist.Name = "typelist"
        Me.typelist.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.typelist.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.typelist.PopupMenuNew = False
        Me.typelist.Redraw = True
        Me.typelist.row = CType(1, Short)
        Me.typelist.RowHeightMin = 0
        Me.typelist.Rows = 2
        Me.typelist.RowSel = CType(1, Short)
        Me.typelist.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.typelist.ScrollTrack = False
        Me.typelist.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.typelist.SendTo = False
        Me.typelist.Size = New System.Drawing.Size(335, 500)
        Me.typelist.TabIndex = 8
        Me.typelist.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.typelist.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.typelist.ToolTipText = ""
        Me.typelist.TopRow = CType(1, Short)
        Me.typelist.UserCellFormat = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 630)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(364, 2)
        Me.Panel2.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 584)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(364, 2)
        Me.Panel1.TabIndex = 12
        '
        'PipesSectionsManholesSizes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(368, 741)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.typelist)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.listsize)
        Me.Controls.Add(Me.ToolSize)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 21)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipesSectionsManholesSizes"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Manhole's size"
        Me.ToolSize.ResumeLayout(False)
        Me.ToolSize.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents typelist As SDFGrid.SDFlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
End Class

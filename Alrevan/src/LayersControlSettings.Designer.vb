<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayersControlSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents exitbutton As System.Windows.Forms.Button
    Public WithEvents LayersList As SDFGrid.SDFlexGrid
    Public WithEvents openb As System.Windows.Forms.ToolStripButton
    Public WithEvents saveb As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolLayers As ExtensionsUI.ToolStripEx
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayersControlSettings))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.okbutton = New System.Windows.Forms.Button
        Me.exitbutton = New System.Windows.Forms.Button
        Me.LayersList = New SDFGrid.SDFlexGrid
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolLayers = New ExtensionsUI.ToolStripEx
        Me.openb = New System.Windows.Forms.ToolStripButton
        Me.saveb = New System.Windows.Forms.ToolStripButton
        Me.ToolLayers.SuspendLayout()
        Me.SuspendLayout()
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(403, 579)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 5
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'exitbutton
        '
        Me.exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.exitbutton.ForeColor = System.Drawing.Color.White
        Me.exitbutton.Location = New System.Drawing.Point(506, 579)
        Me.exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.exitbutton.Name = "exitbutton"
        Me.exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.exitbutton.TabIndex = 4
        Me.exitbutton.Text = "Cancel"
        Me.exitbutton.UseVisualStyleBackColor = False
        '
        'LayersList
        '
        Me.LayersList.AddRow = True
        Me.LayersList.AllowUserResizing = MSFlexGridLib.AllowUserResizeSettings.flexResizeBoth
        Me.LayersList.Appearance = MSFlexGridLib.AppearanceSettings.flex3D
        Me.LayersList.BorderStyle = MSFlexGridLib.BorderStyleSettings.flexBorderNone
        Me.LayersList.CellBackColor = System.Drawing.Color.Black
        Me.LayersList.CellForeColor = System.Drawing.Color.Black
        Me.LayersList.Change = False
        Me.LayersList.col = CType(1, Short)
        Me.LayersList.Cols = 5
        Me.LayersList.ColSel = CType(1, Short)
        Me.LayersList.isDelete = False
        Me.LayersList.DeleteFormat = ""
        Me.LayersList.FillStyle = MSFlexGridLib.FillStyleSettings.flexFillSingle
        Me.LayersList.FixedCols = 1
        Me.LayersList.FixedRows = 1
        Me.LayersList.FocusRect = MSFlexGridLib.FocusRectSettings.flexFocusLight
        Me.LayersList.FontWidth = 0!
        Me.LayersList.FormatString = "<Layers name                                   |<ACAD layers name                        |<Styles                                                |            "
        Me.LayersList.GridLines = MSFlexGridLib.GridLineSettings.flexGridFlat
        Me.LayersList.GridLinesFixed = MSFlexGridLib.GridLineSettings.flexGridInset
        Me.LayersList.GridLineWidth = CType(1, Short)
        Me.LayersList.HighLight = MSFlexGridLib.HighLightSettings.flexHighlightAlways
        Me.LayersList.Language = SDFGrid.SDFlexGrid.LangFormat.FMT_English
        Me.LayersList.Location = New System.Drawing.Point(10, 10)
        Me.LayersList.Margin = New System.Windows.Forms.Padding(4)
        Me.LayersList.MergeCells = MSFlexGridLib.MergeCellsSettings.flexMergeNever
        Me.LayersList.MousePointer = MSFlexGridLib.MousePointerSettings.flexDefault
        Me.LayersList.Name = "LayersList"
        Me.LayersList.OLEDropMode = MSFlexGridLib.OLEDropConstants.flexOLEDropNone
        Me.LayersList.PictureType = MSFlexGridLib.PictureTypeSettings.flexPictureColor
        Me.LayersList.PopupMenuNew = False
        Me.LayersList.Redraw = True
        Me.LayersList.row = CType(1, Short)
        Me.LayersList.RowHeightMin = 0
        Me.LayersList.Rows = 2
        Me.LayersList.RowSel = CType(1, Short)
        Me.LayersList.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        Me.LayersList.ScrollTrack = False
        Me.LayersList.SelectionMode = MSFlexGridLib.SelectionModeSettings.flexSelectionFree
        Me.LayersList.SendTo = False
        Me.LayersList.Size = New System.Drawing.Size(584, 512)
        Me.LayersList.TabIndex = 1
        Me.LayersList.TextStyle = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.LayersList.TextStyleFixed = MSFlexGridLib.TextStyleSettings.flexTextFlat
        Me.LayersList.ToolTipText = ""
        Me.LayersList.TopRow = CType(1, Short)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 560)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(600, 1)
        Me.Panel2.TabIndex = 21
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 529)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 1)
        Me.Panel1.TabIndex = 21
        '
        'ToolLayers
        '
        Me.ToolLayers.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolLayers.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolLayers.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolLayers.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolLayers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openb, Me.saveb})
        Me.ToolLayers.Location = New System.Drawing.Point(5, 531)
        Me.ToolLayers.Name = "ToolLayers"
        Me.ToolLayers.Size = New System.Drawing.Size(61, 27)
        Me.ToolLayers.TabIndex = 2
        '
        'openb
        '
        Me.openb.Image = CType(resources.GetObject("openb.Image"), System.Drawing.Image)
        Me.openb.Name = "openb"
        Me.openb.Size = New System.Drawing.Size(29, 24)
        Me.openb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.openb.ToolTipText = "Open from text file"
        '
        'saveb
        '
        Me.saveb.Image = CType(resources.GetObject("saveb.Image"), System.Drawing.Image)
        Me.saveb.Name = "saveb"
        Me.saveb.Size = New System.Drawing.Size(29, 24)
        Me.saveb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.saveb.ToolTipText = "Save to text file"
        '
        'LayersControlSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(606, 618)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.exitbutton)
        Me.Controls.Add(Me.LayersList)
        Me.Controls.Add(Me.ToolLayers)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 21)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayersControlSettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Layers settings"
        Me.ToolLayers.ResumeLayout(False)
        Me.ToolLayers.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class

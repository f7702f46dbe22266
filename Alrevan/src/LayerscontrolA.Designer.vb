<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LayerscontrolA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents exitbutton As System.Windows.Forms.Button
    Public WithEvents hidetext As ExtensionsUI.TextBoxEx
    Public WithEvents Llist As System.Windows.Forms.ListBox
    Public WithEvents NewL As System.Windows.Forms.ToolStripButton
    Public WithEvents DeleteL As System.Windows.Forms.ToolStripButton
    Public WithEvents DXF As System.Windows.Forms.ToolStripButton
    Public WithEvents Layersb As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolLayersControl As ExtensionsUI.ToolStripEx
    Public WithEvents hidelabel As System.Windows.Forms.Label
    Public WithEvents Lname As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayerscontrolA))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.exitbutton = New System.Windows.Forms.Button()
        Me.hidetext = New ExtensionsUI.TextBoxEx()
        Me.Llist = New System.Windows.Forms.ListBox()
        Me.hidelabel = New System.Windows.Forms.Label()
        Me.Lname = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolLayersControl = New ExtensionsUI.ToolStripEx()
        Me.NewL = New System.Windows.Forms.ToolStripButton()
        Me.DeleteL = New System.Windows.Forms.ToolStripButton()
        Me.DXF = New System.Windows.Forms.ToolStripButton()
        Me.Layersb = New System.Windows.Forms.ToolStripButton()
        Me.ToolLayersControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'exitbutton
        '
        Me.exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.exitbutton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.exitbutton.Location = New System.Drawing.Point(132, 540)
        Me.exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.exitbutton.Name = "exitbutton"
        Me.exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.exitbutton.TabIndex = 6
        Me.exitbutton.Text = "Close"
        Me.exitbutton.UseVisualStyleBackColor = False
        '
        'hidetext
        '
        Me.hidetext.AcceptsReturn = True
        Me.hidetext.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.hidetext.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.hidetext.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.hidetext.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.hidetext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.hidetext.Location = New System.Drawing.Point(16, 592)
        Me.hidetext.Margin = New System.Windows.Forms.Padding(4)
        Me.hidetext.MaxLength = 0
        Me.hidetext.Name = "hidetext"
        Me.hidetext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hidetext.Size = New System.Drawing.Size(189, 23)
        Me.hidetext.TabIndex = 2
        Me.hidetext.Visible = False
        '
        'Llist
        '
        Me.Llist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Llist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Llist.Cursor = System.Windows.Forms.Cursors.Default
        Me.Llist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Llist.ItemHeight = 16
        Me.Llist.Location = New System.Drawing.Point(5, 30)
        Me.Llist.Margin = New System.Windows.Forms.Padding(4)
        Me.Llist.Name = "Llist"
        Me.Llist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Llist.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Llist.Size = New System.Drawing.Size(230, 450)
        Me.Llist.TabIndex = 4
        Me.Llist.TabStop = False
        '
        'hidelabel
        '
        Me.hidelabel.AutoSize = True
        Me.hidelabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.hidelabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.hidelabel.ForeColor = System.Drawing.Color.White
        Me.hidelabel.Location = New System.Drawing.Point(13, 571)
        Me.hidelabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.hidelabel.Name = "hidelabel"
        Me.hidelabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hidelabel.Size = New System.Drawing.Size(48, 17)
        Me.hidelabel.TabIndex = 3
        Me.hidelabel.Text = "Layer:"
        Me.hidelabel.Visible = False
        '
        'Lname
        '
        Me.Lname.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lname.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Lname.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lname.Location = New System.Drawing.Point(5, 5)
        Me.Lname.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lname.Name = "Lname"
        Me.Lname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lname.Size = New System.Drawing.Size(230, 23)
        Me.Lname.TabIndex = 1
        '
        'SaveFileDialog1
        '
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 520)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(235, 1)
        Me.Panel2.TabIndex = 20
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 489)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 1)
        Me.Panel1.TabIndex = 20
        '
        'ToolLayersControl
        '
        Me.ToolLayersControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolLayersControl.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolLayersControl.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolLayersControl.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolLayersControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewL, Me.DeleteL, Me.DXF, Me.Layersb})
        Me.ToolLayersControl.Location = New System.Drawing.Point(5, 491)
        Me.ToolLayersControl.Name = "ToolLayersControl"
        Me.ToolLayersControl.Size = New System.Drawing.Size(119, 27)
        Me.ToolLayersControl.TabIndex = 5
        '
        'NewL
        '
        Me.NewL.Image = CType(resources.GetObject("NewL.Image"), System.Drawing.Image)
        Me.NewL.Name = "NewL"
        Me.NewL.Size = New System.Drawing.Size(29, 24)
        Me.NewL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.NewL.ToolTipText = "Create a new layer"
        '
        'DeleteL
        '
        Me.DeleteL.Image = CType(resources.GetObject("DeleteL.Image"), System.Drawing.Image)
        Me.DeleteL.Name = "DeleteL"
        Me.DeleteL.Size = New System.Drawing.Size(29, 24)
        Me.DeleteL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DeleteL.ToolTipText = "Erase layers"
        '
        'DXF
        '
        Me.DXF.Image = CType(resources.GetObject("DXF.Image"), System.Drawing.Image)
        Me.DXF.Name = "DXF"
        Me.DXF.Size = New System.Drawing.Size(29, 24)
        Me.DXF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.DXF.ToolTipText = "Export layers DXF"
        '
        'Layersb
        '
        Me.Layersb.Image = CType(resources.GetObject("Layersb.Image"), System.Drawing.Image)
        Me.Layersb.Name = "Layersb"
        Me.Layersb.Size = New System.Drawing.Size(29, 24)
        Me.Layersb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Layersb.ToolTipText = "Layers settings"
        '
        'LayerscontrolA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(244, 662)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.exitbutton)
        Me.Controls.Add(Me.hidetext)
        Me.Controls.Add(Me.Llist)
        Me.Controls.Add(Me.ToolLayersControl)
        Me.Controls.Add(Me.hidelabel)
        Me.Controls.Add(Me.Lname)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayerscontrolA"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Layers control"
        Me.ToolLayersControl.ResumeLayout(False)
        Me.ToolLayersControl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
End Class

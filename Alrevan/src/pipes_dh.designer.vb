<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pipes_dh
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
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Text_dh As ExtensionsUI.TextBoxEx
    Public WithEvents listman As System.Windows.Forms.ListView
    Public WithEvents listground As System.Windows.Forms.ListView
    Public WithEvents All As System.Windows.Forms.ToolStripButton
    Public WithEvents TooldH As ExtensionsUI.ToolStripEx
    Public WithEvents Label_dh As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pipes_dh))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Text_dh = New ExtensionsUI.TextBoxEx()
        Me.listman = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.listground = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label_dh = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TooldH = New ExtensionsUI.ToolStripEx()
        Me.All = New System.Windows.Forms.ToolStripButton()
        Me.TooldH.SuspendLayout()
        Me.SuspendLayout()
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(130, 400)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 7
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(15, 400)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 6
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(11, 17)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(213, 1)
        Me.Frame1.TabIndex = 4
        '
        'Text_dh
        '
        Me.Text_dh.AcceptsReturn = True
        Me.Text_dh.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Text_dh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text_dh.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text_dh.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text_dh.Location = New System.Drawing.Point(152, 314)
        Me.Text_dh.Margin = New System.Windows.Forms.Padding(4)
        Me.Text_dh.MaxLength = 0
        Me.Text_dh.Name = "Text_dh"
        Me.Text_dh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text_dh.Size = New System.Drawing.Size(75, 22)
        Me.Text_dh.TabIndex = 0
        '
        'listman
        '
        Me.listman.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.listman.HideSelection = False
        Me.listman.Location = New System.Drawing.Point(7, 28)
        Me.listman.Margin = New System.Windows.Forms.Padding(4)
        Me.listman.Name = "listman"
        Me.listman.Size = New System.Drawing.Size(220, 276)
        Me.listman.TabIndex = 2
        Me.listman.UseCompatibleStateImageBehavior = False
        Me.listman.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = ""
        Me.ColumnHeader2.Width = 100
        '
        'listground
        '
        Me.listground.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.listground.HideSelection = False
        Me.listground.Location = New System.Drawing.Point(11, 28)
        Me.listground.Margin = New System.Windows.Forms.Padding(4)
        Me.listground.Name = "listground"
        Me.listground.Size = New System.Drawing.Size(216, 277)
        Me.listground.TabIndex = 3
        Me.listground.UseCompatibleStateImageBehavior = False
        Me.listground.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = ""
        Me.ColumnHeader3.Width = 80
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = " "
        Me.ColumnHeader4.Width = 80
        '
        'Label_dh
        '
        Me.Label_dh.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label_dh.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_dh.ForeColor = System.Drawing.Color.White
        Me.Label_dh.Location = New System.Drawing.Point(95, 318)
        Me.Label_dh.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_dh.Name = "Label_dh"
        Me.Label_dh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_dh.Size = New System.Drawing.Size(63, 21)
        Me.Label_dh.TabIndex = 1
        Me.Label_dh.Text = "dH (m/ft):"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(61, 7)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(108, 21)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "  Manholes list"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 380)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(235, 1)
        Me.Panel2.TabIndex = 21
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 349)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(235, 1)
        Me.Panel1.TabIndex = 21
        '
        'TooldH
        '
        Me.TooldH.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.TooldH.Dock = System.Windows.Forms.DockStyle.None
        Me.TooldH.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooldH.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TooldH.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.All})
        Me.TooldH.Location = New System.Drawing.Point(5, 351)
        Me.TooldH.Name = "TooldH"
        Me.TooldH.Size = New System.Drawing.Size(32, 27)
        Me.TooldH.TabIndex = 8
        '
        'All
        '
        Me.All.Image = CType(resources.GetObject("All.Image"), System.Drawing.Image)
        Me.All.Name = "All"
        Me.All.Size = New System.Drawing.Size(29, 24)
        Me.All.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.All.ToolTipText = "Mark all"
        '
        'pipes_dh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(234, 453)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Text_dh)
        Me.Controls.Add(Me.listman)
        Me.Controls.Add(Me.listground)
        Me.Controls.Add(Me.TooldH)
        Me.Controls.Add(Me.Label_dh)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "pipes_dh"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = " Select Man. for dH "
        Me.TooldH.ResumeLayout(False)
        Me.TooldH.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
End Class

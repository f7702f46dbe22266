<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EwgenA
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
	Public WithEvents BordersByAcc As System.Windows.Forms.CheckBox
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents NewSystem As System.Windows.Forms.CheckBox
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents Fullgrid As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents reportbutton As System.Windows.Forms.Button
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents computed As System.Windows.Forms.CheckBox
	Public WithEvents Coorlist As System.Windows.Forms.ListBox
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents Xsteps As ExtensionsUI.TextBoxEx
	Public WithEvents Ysteps As ExtensionsUI.TextBoxEx
	Public WithEvents stcut As ExtensionsUI.TextBoxEx
	Public WithEvents stfill As ExtensionsUI.TextBoxEx
	Public WithEvents dH As ExtensionsUI.TextBoxEx
	Public WithEvents Showg As System.Windows.Forms.ToolStripButton
	Public WithEvents Delete As System.Windows.Forms.ToolStripButton
	Public WithEvents Eraseg As System.Windows.Forms.ToolStripButton
	Public WithEvents Locate As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents Sete As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolEwgeneral As ExtensionsUI.ToolStripEx
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EwgenA))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.BordersByAcc = New System.Windows.Forms.CheckBox
		Me.Frame2 = New System.Windows.Forms.Panel
		Me.NewSystem = New System.Windows.Forms.CheckBox
		Me.Frame3 = New System.Windows.Forms.Panel
		Me.Fullgrid = New System.Windows.Forms.CheckBox
		Me.Frame1 = New System.Windows.Forms.Panel
		Me.reportbutton = New System.Windows.Forms.Button
		Me.Exitbutton = New System.Windows.Forms.Button
		Me.computed = New System.Windows.Forms.CheckBox
		Me.Coorlist = New System.Windows.Forms.ListBox
		Me.Modebox = New System.Windows.Forms.ListBox
		Me.Xsteps = New ExtensionsUI.TextBoxEx()
		Me.Ysteps = New ExtensionsUI.TextBoxEx()
		Me.stcut = New ExtensionsUI.TextBoxEx()
		Me.stfill = New ExtensionsUI.TextBoxEx()
		Me.dH = New ExtensionsUI.TextBoxEx()
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.ToolEwgeneral = New ExtensionsUI.ToolStripEx()
		Me.Showg = New System.Windows.Forms.ToolStripButton
		Me.Delete = New System.Windows.Forms.ToolStripButton
		Me.Eraseg = New System.Windows.Forms.ToolStripButton
		Me.Locate = New System.Windows.Forms.ToolStripButton
		Me.Status = New System.Windows.Forms.ToolStripButton
		Me.Sete = New System.Windows.Forms.ToolStripButton
		Me.ToolEwgeneral.SuspendLayout()
		Me.SuspendLayout()
		Me.BordersByAcc.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.BordersByAcc.Cursor = System.Windows.Forms.Cursors.Default
		Me.BordersByAcc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.BordersByAcc.ForeColor = System.Drawing.Color.White
		Me.BordersByAcc.Location = New System.Drawing.Point(0, 561)
		Me.BordersByAcc.Margin = New System.Windows.Forms.Padding(4)
		Me.BordersByAcc.Name = "BordersByAcc"
		Me.BordersByAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BordersByAcc.Size = New System.Drawing.Size(245, 41)
		Me.BordersByAcc.TabIndex = 22
		Me.BordersByAcc.Text = "Compute bordered cells by accurate system"
		Me.BordersByAcc.UseVisualStyleBackColor = False
		Me.BordersByAcc.Visible = False
		Me.Frame2.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame2.Location = New System.Drawing.Point(11, 334)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(213, 1)
		Me.Frame2.TabIndex = 21
		Me.Frame2.Visible = False
		Me.NewSystem.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.NewSystem.Cursor = System.Windows.Forms.Cursors.Default
		Me.NewSystem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.NewSystem.ForeColor = System.Drawing.Color.White
		Me.NewSystem.Location = New System.Drawing.Point(44, 495)
		Me.NewSystem.Margin = New System.Windows.Forms.Padding(4)
		Me.NewSystem.Name = "NewSystem"
		Me.NewSystem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NewSystem.Size = New System.Drawing.Size(167, 21)
		Me.NewSystem.TabIndex = 18
		Me.NewSystem.Text = "Use accurate system"
		Me.NewSystem.UseVisualStyleBackColor = False
		Me.NewSystem.Visible = False
		Me.Frame3.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame3.Location = New System.Drawing.Point(7, 250)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(213, 1)
		Me.Frame3.TabIndex = 12
		Me.Fullgrid.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Fullgrid.Cursor = System.Windows.Forms.Cursors.Default
		Me.Fullgrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Fullgrid.ForeColor = System.Drawing.Color.White
		Me.Fullgrid.Location = New System.Drawing.Point(8, 210)
		Me.Fullgrid.Margin = New System.Windows.Forms.Padding(4)
		Me.Fullgrid.Name = "Fullgrid"
		Me.Fullgrid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fullgrid.Size = New System.Drawing.Size(215, 21)
		Me.Fullgrid.TabIndex = 11
		Me.Fullgrid.TabStop = False
		Me.Fullgrid.Text = "Create full grid"
		Me.Fullgrid.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame1.Location = New System.Drawing.Point(11, 165)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(213, 1)
		Me.Frame1.TabIndex = 5
		Me.reportbutton.BackColor = System.Drawing.Color.FromArgb(CType(64, Byte), CType(64, Byte), CType(64, Byte))
		Me.reportbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.reportbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.reportbutton.ForeColor = System.Drawing.Color.White
		Me.reportbutton.Location = New System.Drawing.Point(15, 450)
		Me.reportbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.reportbutton.Name = "reportbutton"
		Me.reportbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.reportbutton.Size = New System.Drawing.Size(89, 26)
		Me.reportbutton.TabIndex = 3
		Me.reportbutton.Text = "Apply"
		Me.reportbutton.UseVisualStyleBackColor = False
		Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(64, Byte), CType(64, Byte), CType(64, Byte))
		Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Exitbutton.ForeColor = System.Drawing.Color.White
		Me.Exitbutton.Location = New System.Drawing.Point(130, 450)
		Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.Exitbutton.Name = "Exitbutton"
		Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
		Me.Exitbutton.TabIndex = 4
		Me.Exitbutton.Text = "Close"
		Me.Exitbutton.UseVisualStyleBackColor = False
		Me.computed.BackColor = System.Drawing.SystemColors.Control
		Me.computed.Cursor = System.Windows.Forms.Cursors.Default
		Me.computed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.computed.ForeColor = System.Drawing.SystemColors.WindowText
		Me.computed.Location = New System.Drawing.Point(75, 534)
		Me.computed.Margin = New System.Windows.Forms.Padding(4)
		Me.computed.Name = "computed"
		Me.computed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.computed.Size = New System.Drawing.Size(119, 21)
		Me.computed.TabIndex = 2
		Me.computed.TabStop = False
		Me.computed.Text = "computed"
		Me.computed.UseVisualStyleBackColor = False
		Me.computed.Visible = False
		Me.Coorlist.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.Coorlist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Coorlist.Cursor = System.Windows.Forms.Cursors.Default
		Me.Coorlist.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Coorlist.ItemHeight = 16
		Me.Coorlist.Items.AddRange(New Object() {"Extents"})
		Me.Coorlist.Location = New System.Drawing.Point(7, 10)
		Me.Coorlist.Margin = New System.Windows.Forms.Padding(4)
		Me.Coorlist.Name = "Coorlist"
		Me.Coorlist.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Coorlist.Size = New System.Drawing.Size(223, 82)
		Me.Coorlist.TabIndex = 1
		Me.Coorlist.TabStop = False
		Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
		Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Modebox.ItemHeight = 16
		Me.Modebox.Items.AddRange(New Object() {"Unused", "Pick", "Select"})
		Me.Modebox.Location = New System.Drawing.Point(8, 105)
		Me.Modebox.Margin = New System.Windows.Forms.Padding(4)
		Me.Modebox.Name = "Modebox"
		Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Modebox.Size = New System.Drawing.Size(62, 50)
		Me.Modebox.TabIndex = 0
		Me.Modebox.TabStop = False
		Me.Xsteps.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.Xsteps.Location = New System.Drawing.Point(61, 181)
		Me.Xsteps.Margin = New System.Windows.Forms.Padding(4)
		Me.Xsteps.MaxLength = 16
		Me.Xsteps.Name = "Xsteps"
		Me.Xsteps.Size = New System.Drawing.Size(52, 22)
		Me.Xsteps.TabIndex = 7
		Me.Ysteps.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.Ysteps.Location = New System.Drawing.Point(177, 181)
		Me.Ysteps.Margin = New System.Windows.Forms.Padding(4)
		Me.Ysteps.MaxLength = 16
		Me.Ysteps.Name = "Ysteps"
		Me.Ysteps.Size = New System.Drawing.Size(52, 22)
		Me.Ysteps.TabIndex = 8
		Me.stcut.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.stcut.Location = New System.Drawing.Point(61, 268)
		Me.stcut.Margin = New System.Windows.Forms.Padding(4)
		Me.stcut.MaxLength = 16
		Me.stcut.Name = "stcut"
		Me.stcut.Size = New System.Drawing.Size(52, 22)
		Me.stcut.TabIndex = 14
		Me.stfill.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.stfill.Location = New System.Drawing.Point(177, 268)
		Me.stfill.Margin = New System.Windows.Forms.Padding(4)
		Me.stfill.MaxLength = 16
		Me.stfill.Name = "stfill"
		Me.stfill.Size = New System.Drawing.Size(52, 22)
		Me.stfill.TabIndex = 15
		Me.dH.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
		Me.dH.Location = New System.Drawing.Point(177, 302)
		Me.dH.Margin = New System.Windows.Forms.Padding(4)
		Me.dH.MaxLength = 16
		Me.dH.Name = "dH"
		Me.dH.Size = New System.Drawing.Size(52, 22)
		Me.dH.TabIndex = 19
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.White
		Me.Label2.Location = New System.Drawing.Point(55, 303)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(103, 17)
		Me.Label2.TabIndex = 20
		Me.Label2.Text = "Add to design :"
		Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.White
		Me.Label4.Location = New System.Drawing.Point(3, 271)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(57, 21)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "Cut ar. :"
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(119, 270)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(57, 21)
		Me.Label7.TabIndex = 16
		Me.Label7.Text = "Fill ar. :"
		Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(5, 183)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(52, 21)
		Me.Label1.TabIndex = 10
		Me.Label1.Text = "Step X : "
		Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.White
		Me.Label9.Location = New System.Drawing.Point(123, 183)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(53, 21)
		Me.Label9.TabIndex = 9
		Me.Label9.Text = "Step Y :"
		Me.Panel1.BackColor = System.Drawing.Color.Black
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.Location = New System.Drawing.Point(0, 400)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(230, 1)
		Me.Panel1.TabIndex = 25
		Me.Panel2.BackColor = System.Drawing.Color.Black
		Me.Panel2.ForeColor = System.Drawing.Color.Black
		Me.Panel2.Location = New System.Drawing.Point(0, 369)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(230, 1)
		Me.Panel2.TabIndex = 25
		Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.White
		Me.Label5.Location = New System.Drawing.Point(65, 240)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(112, 21)
		Me.Label5.TabIndex = 44
		Me.Label5.Text = " Stripping depth"
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(72, 155)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(88, 21)
		Me.Label8.TabIndex = 45
		Me.Label8.Text = " Grid's steps"
		Me.ToolEwgeneral.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ToolEwgeneral.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolEwgeneral.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolEwgeneral.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolEwgeneral.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Showg, Me.Delete, Me.Eraseg, Me.Locate, Me.Status, Me.Sete})
		Me.ToolEwgeneral.Location = New System.Drawing.Point(5, 371)
		Me.ToolEwgeneral.Name = "ToolEwgeneral"
		Me.ToolEwgeneral.Size = New System.Drawing.Size(177, 27)
		Me.ToolEwgeneral.TabIndex = 23
		Me.Showg.Image = CType(resources.GetObject("Showg.Image"), System.Drawing.Image)
		Me.Showg.Name = "Showg"
		Me.Showg.Size = New System.Drawing.Size(29, 24)
		Me.Showg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Showg.ToolTipText = "Show border"
		Me.Delete.Image = CType(resources.GetObject("Delete.Image"), System.Drawing.Image)
		Me.Delete.Name = "Delete"
		Me.Delete.Size = New System.Drawing.Size(29, 24)
		Me.Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Delete.ToolTipText = "Erase a border point"
		Me.Eraseg.Image = CType(resources.GetObject("Eraseg.Image"), System.Drawing.Image)
		Me.Eraseg.Name = "Eraseg"
		Me.Eraseg.Size = New System.Drawing.Size(29, 24)
		Me.Eraseg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Eraseg.ToolTipText = "Clear border list"
		Me.Locate.Image = CType(resources.GetObject("Locate.Image"), System.Drawing.Image)
		Me.Locate.Name = "Locate"
		Me.Locate.Size = New System.Drawing.Size(29, 24)
		Me.Locate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Locate.ToolTipText = "Locate table on drawing"
		Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
		Me.Status.Name = "Status"
		Me.Status.Size = New System.Drawing.Size(29, 24)
		Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Status.ToolTipText = "Options"
		Me.Sete.Image = CType(resources.GetObject("Sete.Image"), System.Drawing.Image)
		Me.Sete.Name = "Sete"
		Me.Sete.Size = New System.Drawing.Size(29, 24)
		Me.Sete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Sete.ToolTipText = "Set point list as a border"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(45, Byte), CType(45, Byte), CType(48, Byte))
		Me.ClientSize = New System.Drawing.Size(248, 607)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.BordersByAcc)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.NewSystem)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Fullgrid)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.reportbutton)
		Me.Controls.Add(Me.Exitbutton)
		Me.Controls.Add(Me.computed)
		Me.Controls.Add(Me.Coorlist)
		Me.Controls.Add(Me.Modebox)
		Me.Controls.Add(Me.Xsteps)
		Me.Controls.Add(Me.Ysteps)
		Me.Controls.Add(Me.stcut)
		Me.Controls.Add(Me.stfill)
		Me.Controls.Add(Me.dH)
		Me.Controls.Add(Me.ToolEwgeneral)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label9)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.White
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(443, 24)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "EwgenA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "General earthworks"
		Me.ToolEwgeneral.ResumeLayout(False)
		Me.ToolEwgeneral.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
#End Region 
End Class

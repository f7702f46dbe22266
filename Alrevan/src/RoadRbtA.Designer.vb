<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoadEarthworks_frm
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
	Public WithEvents DitchList As System.Windows.Forms.ListBox
	Public WithEvents Roadssel As System.Windows.Forms.ListBox
	Public WithEvents Selectbut As System.Windows.Forms.Button
	Public WithEvents Roadselect As System.Windows.Forms.ComboBox
	Public WithEvents Frame4 As System.Windows.Forms.Panel
	Public WithEvents block As System.Windows.Forms.CheckBox
	Public WithEvents VolT As System.Windows.Forms.CheckBox
	Public WithEvents STRIP As System.Windows.Forms.CheckBox
	Public WithEvents ExDitch As System.Windows.Forms.CheckBox
    Public WithEvents Text1 As ExtensionsUI.TextBoxEx
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Include1 As System.Windows.Forms.CheckBox
	Public WithEvents stcut As ExtensionsUI.TextBoxEx
	Public WithEvents stfill As ExtensionsUI.TextBoxEx
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents Exitbutton As System.Windows.Forms.Button
	Public WithEvents StripList As System.Windows.Forms.ListBox
	Public WithEvents Reportb As System.Windows.Forms.ToolStripButton
	Public WithEvents Statusb As System.Windows.Forms.ToolStripButton
	Public WithEvents summarize As System.Windows.Forms.ToolStripButton
	Public WithEvents ToolRoadRbt As ExtensionsUI.ToolStripEx
    Public WithEvents MaxWidth As ExtensionsUI.TextBoxEx
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadEarthworks_frm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.block = New System.Windows.Forms.CheckBox
		Me.ExDitch = New System.Windows.Forms.CheckBox
		Me.DitchList = New System.Windows.Forms.ListBox
		Me.Roadssel = New System.Windows.Forms.ListBox
		Me.Selectbut = New System.Windows.Forms.Button
		Me.Roadselect = New System.Windows.Forms.ComboBox
		Me.Frame4 = New System.Windows.Forms.Panel
		Me.VolT = New System.Windows.Forms.CheckBox
		Me.STRIP = New System.Windows.Forms.CheckBox
		Me.Frame3 = New System.Windows.Forms.Panel
        Me.Text1 = New ExtensionsUI.TextBoxEx
		Me.Frame1 = New System.Windows.Forms.Panel
		Me.Include1 = New System.Windows.Forms.CheckBox
        Me.stcut = New ExtensionsUI.TextBoxEx
        Me.stfill = New ExtensionsUI.TextBoxEx
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Frame2 = New System.Windows.Forms.Panel
		Me.okbutton = New System.Windows.Forms.Button
		Me.Exitbutton = New System.Windows.Forms.Button
		Me.StripList = New System.Windows.Forms.ListBox
        Me.MaxWidth = New ExtensionsUI.TextBoxEx
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SectionsList = New System.Windows.Forms.ListView
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
        Me.ToolRoadRbt = New ExtensionsUI.ToolStripEx
		Me.Reportb = New System.Windows.Forms.ToolStripButton
		Me.Statusb = New System.Windows.Forms.ToolStripButton
		Me.summarize = New System.Windows.Forms.ToolStripButton
		Me.Frame3.SuspendLayout()
		Me.ToolRoadRbt.SuspendLayout()
		Me.SuspendLayout()
		Me.block.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.block.Cursor = System.Windows.Forms.Cursors.Default
		Me.block.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.block.ForeColor = System.Drawing.Color.White
		Me.block.Location = New System.Drawing.Point(5, 250)
		Me.block.Margin = New System.Windows.Forms.Padding(4)
		Me.block.Name = "block"
		Me.block.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.block.Size = New System.Drawing.Size(236, 21)
		Me.block.TabIndex = 5
		Me.block.Text = "Block"
		Me.ToolTip1.SetToolTip(Me.block, "Block")
		Me.block.UseVisualStyleBackColor = False
		Me.ExDitch.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ExDitch.Cursor = System.Windows.Forms.Cursors.Default
		Me.ExDitch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.ExDitch.ForeColor = System.Drawing.Color.White
		Me.ExDitch.Location = New System.Drawing.Point(5, 425)
		Me.ExDitch.Margin = New System.Windows.Forms.Padding(4)
		Me.ExDitch.Name = "ExDitch"
		Me.ExDitch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExDitch.Size = New System.Drawing.Size(203, 21)
		Me.ExDitch.TabIndex = 11
		Me.ExDitch.Text = "Exclude ditches"
		Me.ToolTip1.SetToolTip(Me.ExDitch, "Block")
		Me.ExDitch.UseVisualStyleBackColor = False
		Me.DitchList.BackColor = System.Drawing.SystemColors.Window
		Me.DitchList.Cursor = System.Windows.Forms.Cursors.Default
		Me.DitchList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DitchList.ItemHeight = 16
		Me.DitchList.Location = New System.Drawing.Point(-4, 704)
		Me.DitchList.Margin = New System.Windows.Forms.Padding(4)
		Me.DitchList.Name = "DitchList"
		Me.DitchList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DitchList.Size = New System.Drawing.Size(64, 36)
		Me.DitchList.TabIndex = 18
		Me.DitchList.Visible = False
		Me.Roadssel.BackColor = System.Drawing.SystemColors.Window
		Me.Roadssel.Cursor = System.Windows.Forms.Cursors.Default
		Me.Roadssel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Roadssel.ItemHeight = 16
		Me.Roadssel.Location = New System.Drawing.Point(124, 704)
		Me.Roadssel.Margin = New System.Windows.Forms.Padding(4)
		Me.Roadssel.Name = "Roadssel"
		Me.Roadssel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Roadssel.Size = New System.Drawing.Size(107, 84)
		Me.Roadssel.TabIndex = 19
		Me.Roadssel.Visible = False
		Me.Selectbut.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer))
		Me.Selectbut.Cursor = System.Windows.Forms.Cursors.Default
		Me.Selectbut.ForeColor = System.Drawing.Color.White
		Me.Selectbut.Location = New System.Drawing.Point(59, 39)
		Me.Selectbut.Margin = New System.Windows.Forms.Padding(4)
		Me.Selectbut.Name = "Selectbut"
		Me.Selectbut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Selectbut.Size = New System.Drawing.Size(165, 25)
		Me.Selectbut.TabIndex = 3
		Me.Selectbut.Text = "Select"
		Me.Selectbut.UseVisualStyleBackColor = False
		Me.Roadselect.BackColor = System.Drawing.SystemColors.Window
		Me.Roadselect.Cursor = System.Windows.Forms.Cursors.Default
		Me.Roadselect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Roadselect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Roadselect.Location = New System.Drawing.Point(59, 9)
		Me.Roadselect.Margin = New System.Windows.Forms.Padding(4)
		Me.Roadselect.Name = "Roadselect"
		Me.Roadselect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Roadselect.Size = New System.Drawing.Size(165, 24)
		Me.Roadselect.TabIndex = 1
		Me.Frame4.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame4.Location = New System.Drawing.Point(5, 280)
		Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(225, 1)
		Me.Frame4.TabIndex = 6
		Me.VolT.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.VolT.Cursor = System.Windows.Forms.Cursors.Default
		Me.VolT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.VolT.ForeColor = System.Drawing.Color.White
		Me.VolT.Location = New System.Drawing.Point(5, 290)
		Me.VolT.Margin = New System.Windows.Forms.Padding(4)
		Me.VolT.Name = "VolT"
		Me.VolT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.VolT.Size = New System.Drawing.Size(236, 21)
		Me.VolT.TabIndex = 7
		Me.VolT.Text = "Show volumes table"
		Me.VolT.UseVisualStyleBackColor = False
		Me.STRIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.STRIP.Cursor = System.Windows.Forms.Cursors.Default
		Me.STRIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.STRIP.ForeColor = System.Drawing.Color.White
		Me.STRIP.Location = New System.Drawing.Point(5, 315)
		Me.STRIP.Margin = New System.Windows.Forms.Padding(4)
		Me.STRIP.Name = "STRIP"
		Me.STRIP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.STRIP.Size = New System.Drawing.Size(236, 21)
		Me.STRIP.TabIndex = 8
		Me.STRIP.Text = "Show stripping table"
		Me.STRIP.UseVisualStyleBackColor = False
		Me.Frame3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Frame3.Controls.Add(Me.Text1)
		Me.Frame3.Controls.Add(Me.Frame1)
		Me.Frame3.Controls.Add(Me.Include1)
		Me.Frame3.Controls.Add(Me.stcut)
		Me.Frame3.Controls.Add(Me.stfill)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.Controls.Add(Me.Label7)
		Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame3.ForeColor = System.Drawing.Color.White
		Me.Frame3.Location = New System.Drawing.Point(5, 340)
		Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(235, 71)
		Me.Frame3.TabIndex = 9
		Me.Frame3.Text = "Frame3"
		Me.Frame3.Visible = False
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Text1.ForeColor = System.Drawing.Color.White
		Me.Text1.Location = New System.Drawing.Point(43, 0)
		Me.Text1.Margin = New System.Windows.Forms.Padding(4)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(136, 16)
		Me.Text1.TabIndex = 14
		Me.Text1.Text = " Stripping depth (m)"
		Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame1.Location = New System.Drawing.Point(4, 7)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(225, 1)
		Me.Frame1.TabIndex = 9
		Me.Include1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Include1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Include1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.Include1.ForeColor = System.Drawing.Color.White
		Me.Include1.Location = New System.Drawing.Point(0, 46)
		Me.Include1.Margin = New System.Windows.Forms.Padding(4)
		Me.Include1.Name = "Include1"
		Me.Include1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Include1.Size = New System.Drawing.Size(203, 23)
		Me.Include1.TabIndex = 8
		Me.Include1.Text = "Include stripping in volumes"
		Me.Include1.UseVisualStyleBackColor = False
        Me.stcut.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.stcut.Location = New System.Drawing.Point(57, 22)
		Me.stcut.Margin = New System.Windows.Forms.Padding(4)
		Me.stcut.MaxLength = 16
		Me.stcut.Name = "stcut"
		Me.stcut.Size = New System.Drawing.Size(47, 22)
		Me.stcut.TabIndex = 10
        Me.stfill.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.stfill.Location = New System.Drawing.Point(170, 22)
		Me.stfill.Margin = New System.Windows.Forms.Padding(4)
		Me.stfill.MaxLength = 16
		Me.stfill.Name = "stfill"
		Me.stfill.Size = New System.Drawing.Size(47, 22)
		Me.stfill.TabIndex = 11
		Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.White
		Me.Label4.Location = New System.Drawing.Point(0, 23)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(58, 21)
		Me.Label4.TabIndex = 13
		Me.Label4.Text = "Cut ar. :"
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(110, 23)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(55, 21)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "Fill ar. :"
		Me.Frame2.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame2.Location = New System.Drawing.Point(5, 415)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(225, 1)
		Me.Frame2.TabIndex = 10
		Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer))
		Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.okbutton.ForeColor = System.Drawing.Color.White
		Me.okbutton.Location = New System.Drawing.Point(15, 540)
		Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.okbutton.Name = "okbutton"
		Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton.Size = New System.Drawing.Size(89, 26)
		Me.okbutton.TabIndex = 15
		Me.okbutton.Text = "Apply"
		Me.okbutton.UseVisualStyleBackColor = False
		Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(65, Byte), Integer))
		Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Exitbutton.ForeColor = System.Drawing.Color.White
		Me.Exitbutton.Location = New System.Drawing.Point(130, 540)
		Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.Exitbutton.Name = "Exitbutton"
		Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
		Me.Exitbutton.TabIndex = 16
		Me.Exitbutton.Text = "Close"
		Me.Exitbutton.UseVisualStyleBackColor = False
		Me.StripList.BackColor = System.Drawing.SystemColors.Window
		Me.StripList.Cursor = System.Windows.Forms.Cursors.Default
		Me.StripList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StripList.ItemHeight = 16
		Me.StripList.Location = New System.Drawing.Point(0, 663)
		Me.StripList.Margin = New System.Windows.Forms.Padding(4)
		Me.StripList.Name = "StripList"
		Me.StripList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StripList.Size = New System.Drawing.Size(203, 20)
		Me.StripList.TabIndex = 17
		Me.StripList.Visible = False
        Me.MaxWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.MaxWidth.Location = New System.Drawing.Point(90, 453)
		Me.MaxWidth.Margin = New System.Windows.Forms.Padding(4)
		Me.MaxWidth.MaxLength = 16
		Me.MaxWidth.Name = "MaxWidth"
		Me.MaxWidth.Size = New System.Drawing.Size(52, 22)
		Me.MaxWidth.TabIndex = 13
		Me.MaxWidth.Text = "3"
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.White
		Me.Label2.Location = New System.Drawing.Point(5, 455)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(81, 21)
		Me.Label2.TabIndex = 12
		Me.Label2.Text = "Max. width:"
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(5, 11)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(65, 21)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Road:"
        Me.SectionsList.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.SectionsList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.SectionsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
		Me.SectionsList.FullRowSelect = True
		Me.SectionsList.HideSelection = False
		Me.SectionsList.Location = New System.Drawing.Point(5, 70)
		Me.SectionsList.Margin = New System.Windows.Forms.Padding(4)
		Me.SectionsList.Name = "SectionsList"
		Me.SectionsList.Size = New System.Drawing.Size(219, 168)
		Me.SectionsList.TabIndex = 4
		Me.SectionsList.UseCompatibleStateImageBehavior = False
		Me.SectionsList.View = System.Windows.Forms.View.Details
		Me.ColumnHeader1.Text = "Name"
		Me.ColumnHeader1.Width = 80
		Me.ColumnHeader2.Text = "Station"
		Me.ColumnHeader2.Width = 87
		Me.Panel1.BackColor = System.Drawing.Color.Black
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.Location = New System.Drawing.Point(0, 520)
		Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(230, 1)
		Me.Panel1.TabIndex = 20
		Me.Panel2.BackColor = System.Drawing.Color.Black
		Me.Panel2.ForeColor = System.Drawing.Color.Black
		Me.Panel2.Location = New System.Drawing.Point(5, 489)
		Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(230, 1)
		Me.Panel2.TabIndex = 20
        Me.ToolRoadRbt.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ToolRoadRbt.Dock = System.Windows.Forms.DockStyle.None
		Me.ToolRoadRbt.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolRoadRbt.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolRoadRbt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Reportb, Me.Statusb, Me.summarize})
		Me.ToolRoadRbt.Location = New System.Drawing.Point(5, 491)
		Me.ToolRoadRbt.Name = "ToolRoadRbt"
		Me.ToolRoadRbt.Size = New System.Drawing.Size(90, 27)
		Me.ToolRoadRbt.TabIndex = 14
		Me.Reportb.Image = CType(resources.GetObject("Reportb.Image"), System.Drawing.Image)
		Me.Reportb.Name = "Reportb"
		Me.Reportb.Size = New System.Drawing.Size(29, 24)
		Me.Reportb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Reportb.ToolTipText = "Detailed section's report"
		Me.Statusb.Image = CType(resources.GetObject("Statusb.Image"), System.Drawing.Image)
		Me.Statusb.Name = "Statusb"
		Me.Statusb.Size = New System.Drawing.Size(29, 24)
		Me.Statusb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.Statusb.ToolTipText = "Options"
		Me.summarize.Image = CType(resources.GetObject("summarize.Image"), System.Drawing.Image)
		Me.summarize.Name = "summarize"
		Me.summarize.Size = New System.Drawing.Size(29, 24)
		Me.summarize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.summarize.ToolTipText = "Quantity summary report"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(249, 865)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.SectionsList)
		Me.Controls.Add(Me.DitchList)
		Me.Controls.Add(Me.Roadssel)
		Me.Controls.Add(Me.Selectbut)
		Me.Controls.Add(Me.Roadselect)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.block)
		Me.Controls.Add(Me.VolT)
		Me.Controls.Add(Me.STRIP)
		Me.Controls.Add(Me.ExDitch)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.okbutton)
		Me.Controls.Add(Me.Exitbutton)
		Me.Controls.Add(Me.StripList)
		Me.Controls.Add(Me.ToolRoadRbt)
		Me.Controls.Add(Me.MaxWidth)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "RoadRbtA"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "Roads Earthworks"
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.ToolRoadRbt.ResumeLayout(False)
		Me.ToolRoadRbt.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Friend WithEvents SectionsList As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region 
End Class

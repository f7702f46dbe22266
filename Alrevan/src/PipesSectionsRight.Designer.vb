Partial Class PipesSectionsRight
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Alrevan.PipesSectionsRight))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame4 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Exitbutton1 = New System.Windows.Forms.Button()
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Text2 = New ExtensionsUI.TextBoxEx()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Frame5 = New System.Windows.Forms.Panel()
        Me.labeltype = New ExtensionsUI.TextBoxEx()
        Me.Frame3 = New System.Windows.Forms.Panel()
        Me.Modebox = New System.Windows.Forms.ListBox()
        Me.Dist = New ExtensionsUI.TextBoxEx()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Picture2 = New System.Windows.Forms.Panel()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Valvesmanual = New System.Windows.Forms.CheckBox()
        Me.SmoothAll = New System.Windows.Forms.CheckBox()
        Me.To1 = New ExtensionsUI.TextBoxEx()
        Me.From1 = New ExtensionsUI.TextBoxEx()
        Me.Fact = New ExtensionsUI.TextBoxEx()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PipeName_lbl = New System.Windows.Forms.Label()
        Me.CurPipeType_lbl = New System.Windows.Forms.Label()
        Me.label_lasty = New System.Windows.Forms.Label()
        Me.label_lastx = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Tool_VerticalLeft = New ExtensionsUI.ToolStripEx()
        Me.Loadb = New System.Windows.Forms.ToolStripButton()
        Me.Saveb = New System.Windows.Forms.ToolStripButton()
        Me.Dh = New System.Windows.Forms.ToolStripButton()
        Me.GetTAll = New System.Windows.Forms.ToolStripButton()
        Me.GetDAll = New System.Windows.Forms.ToolStripButton()
        Me.Status = New System.Windows.Forms.ToolStripButton()
        Me.polyline = New System.Windows.Forms.ToolStripButton()
        Me.Frame4.SuspendLayout()
        Me.Picture2.SuspendLayout()
        Me.Tool_VerticalLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Frame4.Controls.Add(Me.Panel1)
        Me.Frame4.Controls.Add(Me.Panel2)
        Me.Frame4.Controls.Add(Me.Exitbutton1)
        Me.Frame4.Controls.Add(Me.okbutton)
        Me.Frame4.Controls.Add(Me.Text2)
        Me.Frame4.Controls.Add(Me.Combo1)
        Me.Frame4.Controls.Add(Me.Frame5)
        Me.Frame4.Controls.Add(Me.labeltype)
        Me.Frame4.Controls.Add(Me.Frame3)
        Me.Frame4.Controls.Add(Me.Modebox)
        Me.Frame4.Controls.Add(Me.Dist)
        Me.Frame4.Controls.Add(Me.Frame1)
        Me.Frame4.Controls.Add(Me.Picture2)
        Me.Frame4.Controls.Add(Me.Valvesmanual)
        Me.Frame4.Controls.Add(Me.SmoothAll)
        Me.Frame4.Controls.Add(Me.Tool_VerticalLeft)
        Me.Frame4.Controls.Add(Me.To1)
        Me.Frame4.Controls.Add(Me.From1)
        Me.Frame4.Controls.Add(Me.Fact)
        Me.Frame4.Controls.Add(Me.Label3)
        Me.Frame4.Controls.Add(Me.Label5)
        Me.Frame4.Controls.Add(Me.Label12)
        Me.Frame4.Controls.Add(Me.Label6)
        Me.Frame4.Controls.Add(Me.Label10)
        Me.Frame4.Controls.Add(Me.Label11)
        Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame4.ForeColor = System.Drawing.Color.White
        Me.Frame4.Location = New System.Drawing.Point(0, 6)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(228, 626)
        Me.Frame4.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 469)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(229, 1)
        Me.Panel1.TabIndex = 27
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(0, 500)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(229, 1)
        Me.Panel2.TabIndex = 27
        '
        'Exitbutton1
        '
        Me.Exitbutton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton1.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton1.ForeColor = System.Drawing.Color.White
        Me.Exitbutton1.Location = New System.Drawing.Point(130, 540)
        Me.Exitbutton1.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton1.Name = "Exitbutton1"
        Me.Exitbutton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton1.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton1.TabIndex = 4
        Me.Exitbutton1.Text = "Close"
        Me.Exitbutton1.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(15, 540)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 1
        Me.okbutton.Text = "Apply"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Text2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.Color.White
        Me.Text2.Location = New System.Drawing.Point(80, 143)
        Me.Text2.Margin = New System.Windows.Forms.Padding(4)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.ReadOnly = True
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(51, 15)
        Me.Text2.TabIndex = 8
        Me.Text2.Text = "  View"
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(67, 32)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(155, 24)
        Me.Combo1.TabIndex = 3
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame5.Location = New System.Drawing.Point(7, 150)
        Me.Frame5.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(213, 1)
        Me.Frame5.TabIndex = 9
        '
        'labeltype
        '
        Me.labeltype.AcceptsReturn = True
        Me.labeltype.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.labeltype.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.labeltype.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.labeltype.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.labeltype.ForeColor = System.Drawing.Color.White
        Me.labeltype.Location = New System.Drawing.Point(9, 4)
        Me.labeltype.Margin = New System.Windows.Forms.Padding(4)
        Me.labeltype.MaxLength = 0
        Me.labeltype.Name = "labeltype"
        Me.labeltype.ReadOnly = True
        Me.labeltype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labeltype.Size = New System.Drawing.Size(80, 15)
        Me.labeltype.TabIndex = 5
        Me.labeltype.Text = "Sewage"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame3.Location = New System.Drawing.Point(9, 262)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(213, 1)
        Me.Frame3.TabIndex = 18
        '
        'Modebox
        '
        Me.Modebox.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Modebox.ItemHeight = 16
        Me.Modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick"})
        Me.Modebox.Location = New System.Drawing.Point(5, 330)
        Me.Modebox.Margin = New System.Windows.Forms.Padding(4)
        Me.Modebox.MinimumSize = New System.Drawing.Size(54, 53)
        Me.Modebox.Name = "Modebox"
        Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Modebox.Size = New System.Drawing.Size(54, 50)
        Me.Modebox.TabIndex = 5
        Me.Modebox.TabStop = False
        Me.Modebox.Visible = False
        '
        'Dist
        '
        Me.Dist.AcceptsReturn = True
        Me.Dist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Dist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Dist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dist.Location = New System.Drawing.Point(105, 229)
        Me.Dist.Margin = New System.Windows.Forms.Padding(4)
        Me.Dist.MaxLength = 0
        Me.Dist.Name = "Dist"
        Me.Dist.ReadOnly = True
        Me.Dist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dist.Size = New System.Drawing.Size(114, 22)
        Me.Dist.TabIndex = 17
        Me.Dist.Text = "Text1"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(73, 12)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(147, 1)
        Me.Frame1.TabIndex = 2
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture2.Controls.Add(Me.Option2)
        Me.Picture2.Controls.Add(Me.Option1)
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture2.Location = New System.Drawing.Point(8, 96)
        Me.Picture2.Margin = New System.Windows.Forms.Padding(4)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(215, 21)
        Me.Picture2.TabIndex = 6
        Me.Picture2.TabStop = True
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.Color.White
        Me.Option2.Location = New System.Drawing.Point(125, 0)
        Me.Option2.Margin = New System.Windows.Forms.Padding(4)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(89, 22)
        Me.Option2.TabIndex = 8
        Me.Option2.TabStop = True
        Me.Option2.Text = "Smooth"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.White
        Me.Option1.Location = New System.Drawing.Point(0, -1)
        Me.Option1.Margin = New System.Windows.Forms.Padding(4)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(93, 22)
        Me.Option1.TabIndex = 7
        Me.Option1.TabStop = True
        Me.Option1.Text = "Accurate"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'Valvesmanual
        '
        Me.Valvesmanual.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Valvesmanual.Cursor = System.Windows.Forms.Cursors.Default
        Me.Valvesmanual.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Valvesmanual.ForeColor = System.Drawing.Color.White
        Me.Valvesmanual.Location = New System.Drawing.Point(5, 400)
        Me.Valvesmanual.Margin = New System.Windows.Forms.Padding(4)
        Me.Valvesmanual.Name = "Valvesmanual"
        Me.Valvesmanual.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Valvesmanual.Size = New System.Drawing.Size(161, 21)
        Me.Valvesmanual.TabIndex = 20
        Me.Valvesmanual.Text = "Manual definitions"
        Me.Valvesmanual.UseVisualStyleBackColor = False
        Me.Valvesmanual.Visible = False
        '
        'SmoothAll
        '
        Me.SmoothAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.SmoothAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.SmoothAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SmoothAll.ForeColor = System.Drawing.Color.White
        Me.SmoothAll.Location = New System.Drawing.Point(8, 118)
        Me.SmoothAll.Margin = New System.Windows.Forms.Padding(4)
        Me.SmoothAll.Name = "SmoothAll"
        Me.SmoothAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SmoothAll.Size = New System.Drawing.Size(213, 21)
        Me.SmoothAll.TabIndex = 7
        Me.SmoothAll.Text = "Apply to all sections"
        Me.SmoothAll.UseVisualStyleBackColor = False
        '
        'To1
        '
        Me.To1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.To1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.To1.Location = New System.Drawing.Point(143, 166)
        Me.To1.Margin = New System.Windows.Forms.Padding(4)
        Me.To1.Name = "To1"
        Me.To1.Size = New System.Drawing.Size(77, 22)
        Me.To1.TabIndex = 12
        '
        'From1
        '
        Me.From1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.From1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.From1.Location = New System.Drawing.Point(53, 166)
        Me.From1.Margin = New System.Windows.Forms.Padding(4)
        Me.From1.Name = "From1"
        Me.From1.Size = New System.Drawing.Size(53, 22)
        Me.From1.TabIndex = 11
        Me.From1.Text = "0"
        '
        'Fact
        '
        Me.Fact.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Fact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fact.Location = New System.Drawing.Point(105, 198)
        Me.Fact.Margin = New System.Windows.Forms.Padding(4)
        Me.Fact.Name = "Fact"
        Me.Fact.Size = New System.Drawing.Size(114, 22)
        Me.Fact.TabIndex = 14
        Me.Fact.Text = "10"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(8, 70)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(179, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Topography data:"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(8, 34)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(65, 21)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Pipeline:"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(7, 231)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(97, 21)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Total range:"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(7, 201)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(96, 25)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Height factor:"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(7, 167)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(44, 21)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "From:"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(113, 167)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(31, 21)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "To:"
        '
        'PipeName_lbl
        '
        Me.PipeName_lbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.PipeName_lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.PipeName_lbl.ForeColor = System.Drawing.Color.White
        Me.PipeName_lbl.Location = New System.Drawing.Point(11, 661)
        Me.PipeName_lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.PipeName_lbl.Name = "PipeName_lbl"
        Me.PipeName_lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PipeName_lbl.Size = New System.Drawing.Size(65, 50)
        Me.PipeName_lbl.TabIndex = 30
        Me.PipeName_lbl.Text = "Label1"
        Me.PipeName_lbl.Visible = False
        '
        'CurPipeType_lbl
        '
        Me.CurPipeType_lbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.CurPipeType_lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.CurPipeType_lbl.ForeColor = System.Drawing.Color.White
        Me.CurPipeType_lbl.Location = New System.Drawing.Point(24, 699)
        Me.CurPipeType_lbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CurPipeType_lbl.Name = "CurPipeType_lbl"
        Me.CurPipeType_lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CurPipeType_lbl.Size = New System.Drawing.Size(65, 50)
        Me.CurPipeType_lbl.TabIndex = 29
        Me.CurPipeType_lbl.Text = "Label1"
        Me.CurPipeType_lbl.Visible = False
        '
        'label_lasty
        '
        Me.label_lasty.BackColor = System.Drawing.SystemColors.Control
        Me.label_lasty.Cursor = System.Windows.Forms.Cursors.Default
        Me.label_lasty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label_lasty.Location = New System.Drawing.Point(11, 153)
        Me.label_lasty.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label_lasty.Name = "label_lasty"
        Me.label_lasty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.label_lasty.Size = New System.Drawing.Size(55, 31)
        Me.label_lasty.TabIndex = 28
        Me.label_lasty.Text = "0"
        Me.label_lasty.Visible = False
        '
        'label_lastx
        '
        Me.label_lastx.BackColor = System.Drawing.SystemColors.Control
        Me.label_lastx.Cursor = System.Windows.Forms.Cursors.Default
        Me.label_lastx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label_lastx.Location = New System.Drawing.Point(16, 196)
        Me.label_lastx.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label_lastx.Name = "label_lastx"
        Me.label_lastx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.label_lastx.Size = New System.Drawing.Size(55, 21)
        Me.label_lastx.TabIndex = 27
        Me.label_lastx.Text = "0"
        Me.label_lastx.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Tool_VerticalLeft
        '
        Me.Tool_VerticalLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Tool_VerticalLeft.Dock = System.Windows.Forms.DockStyle.None
        Me.Tool_VerticalLeft.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Tool_VerticalLeft.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Tool_VerticalLeft.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Loadb, Me.Saveb, Me.Dh, Me.GetTAll, Me.GetDAll, Me.Status, Me.polyline})
        Me.Tool_VerticalLeft.Location = New System.Drawing.Point(5, 471)
        Me.Tool_VerticalLeft.Name = "Tool_VerticalLeft"
        Me.Tool_VerticalLeft.Size = New System.Drawing.Size(206, 27)
        Me.Tool_VerticalLeft.TabIndex = 21
        '
        'Loadb
        '
        Me.Loadb.Image = CType(resources.GetObject("Loadb.Image"), System.Drawing.Image)
        Me.Loadb.Name = "Loadb"
        Me.Loadb.Size = New System.Drawing.Size(29, 24)
        Me.Loadb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Loadb.ToolTipText = "Load section from a text file"
        '
        'Saveb
        '
        Me.Saveb.Image = CType(resources.GetObject("Saveb.Image"), System.Drawing.Image)
        Me.Saveb.Name = "Saveb"
        Me.Saveb.Size = New System.Drawing.Size(29, 24)
        Me.Saveb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Saveb.ToolTipText = "Save section to a text file"
        '
        'Dh
        '
        Me.Dh.Image = CType(resources.GetObject("Dh.Image"), System.Drawing.Image)
        Me.Dh.Name = "Dh"
        Me.Dh.Size = New System.Drawing.Size(29, 24)
        Me.Dh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Dh.ToolTipText = "Add dH to Ground for manholes design"
        '
        'GetTAll
        '
        Me.GetTAll.Image = CType(resources.GetObject("GetTAll.Image"), System.Drawing.Image)
        Me.GetTAll.Name = "GetTAll"
        Me.GetTAll.Size = New System.Drawing.Size(29, 24)
        Me.GetTAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetTAll.ToolTipText = "Get topo data for all the pipelines"
        '
        'GetDAll
        '
        Me.GetDAll.Image = CType(resources.GetObject("GetDAll.Image"), System.Drawing.Image)
        Me.GetDAll.Name = "GetDAll"
        Me.GetDAll.Size = New System.Drawing.Size(29, 24)
        Me.GetDAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.GetDAll.ToolTipText = "Get design data for all the pipelines"
        '
        'Status
        '
        Me.Status.Image = CType(resources.GetObject("Status.Image"), System.Drawing.Image)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(29, 24)
        Me.Status.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Status.ToolTipText = "Options"
        '
        'polyline
        '
        Me.polyline.Image = CType(resources.GetObject("polyline.Image"), System.Drawing.Image)
        Me.polyline.Name = "polyline"
        Me.polyline.Size = New System.Drawing.Size(29, 24)
        Me.polyline.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.polyline.ToolTipText = "Select polyline"
        '
        'PipesSectionsRight
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(233, 758)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.PipeName_lbl)
        Me.Controls.Add(Me.CurPipeType_lbl)
        Me.Controls.Add(Me.label_lasty)
        Me.Controls.Add(Me.label_lastx)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "PipesSectionsRight"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.Picture2.ResumeLayout(False)
        Me.Tool_VerticalLeft.ResumeLayout(False)
        Me.Tool_VerticalLeft.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Text2 As ExtensionsUI.TextBoxEx
End Class

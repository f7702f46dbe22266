<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class RoadLayout_frm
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
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Current As System.Windows.Forms.CheckBox
	Public WithEvents ShowJunctions As System.Windows.Forms.CheckBox
	Public WithEvents Triangles As System.Windows.Forms.CheckBox
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents Lay As System.Windows.Forms.CheckBox
	Public WithEvents Con As System.Windows.Forms.CheckBox
	Public WithEvents Add_Renamed As System.Windows.Forms.CheckBox
	Public WithEvents Intval As ExtensionsUI.TextBoxEx
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents co As System.Windows.Forms.Panel
	Public WithEvents Ele1 As ExtensionsUI.TextBoxEx
	Public WithEvents Ele2 As ExtensionsUI.TextBoxEx
	Public WithEvents St5 As ExtensionsUI.TextBoxEx
	Public WithEvents Status As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadLayout_frm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.okbutton = New System.Windows.Forms.Button()
        Me.Exitbutton = New System.Windows.Forms.Button()
        Me.Modebox = New System.Windows.Forms.ListBox()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.Current = New System.Windows.Forms.CheckBox()
        Me.co = New System.Windows.Forms.Panel()
        Me.ShowJunctions = New System.Windows.Forms.CheckBox()
        Me.Triangles = New System.Windows.Forms.CheckBox()
        Me.Frame2 = New System.Windows.Forms.Panel()
        Me.Frame3 = New System.Windows.Forms.Panel()
        Me.Lay = New System.Windows.Forms.CheckBox()
        Me.Con = New System.Windows.Forms.CheckBox()
        Me.Add_Renamed = New System.Windows.Forms.CheckBox()
        Me.Intval = New ExtensionsUI.TextBoxEx()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ele1 = New ExtensionsUI.TextBoxEx()
        Me.Ele2 = New ExtensionsUI.TextBoxEx()
        Me.St5 = New ExtensionsUI.TextBoxEx()
        Me.Status = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.co.SuspendLayout()
        Me.SuspendLayout()
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.okbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.okbutton.ForeColor = System.Drawing.Color.White
        Me.okbutton.Location = New System.Drawing.Point(55, 180)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okbutton.Size = New System.Drawing.Size(89, 26)
        Me.okbutton.TabIndex = 17
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.Exitbutton.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Exitbutton.ForeColor = System.Drawing.Color.White
        Me.Exitbutton.Location = New System.Drawing.Point(170, 180)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(4)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Exitbutton.Size = New System.Drawing.Size(89, 26)
        Me.Exitbutton.TabIndex = 16
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'Modebox
        '
        Me.Modebox.BackColor = System.Drawing.SystemColors.Window
        Me.Modebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Modebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Modebox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Modebox.ItemHeight = 16
        Me.Modebox.Items.AddRange(New Object() {"Unused", "Pick"})
        Me.Modebox.Location = New System.Drawing.Point(13, 128)
        Me.Modebox.Margin = New System.Windows.Forms.Padding(4)
        Me.Modebox.Name = "Modebox"
        Me.Modebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Modebox.Size = New System.Drawing.Size(59, 34)
        Me.Modebox.TabIndex = 14
        Me.Modebox.TabStop = False
        Me.Modebox.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame1.Location = New System.Drawing.Point(-4, 171)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(340, 1)
        Me.Frame1.TabIndex = 7
        '
        'Current
        '
        Me.Current.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Current.Cursor = System.Windows.Forms.Cursors.Default
        Me.Current.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Current.ForeColor = System.Drawing.Color.White
        Me.Current.Location = New System.Drawing.Point(21, 384)
        Me.Current.Margin = New System.Windows.Forms.Padding(4)
        Me.Current.Name = "Current"
        Me.Current.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Current.Size = New System.Drawing.Size(215, 27)
        Me.Current.TabIndex = 6
        Me.Current.Text = "Update current Road only"
        Me.Current.UseVisualStyleBackColor = False
        '
        'co
        '
        Me.co.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.co.Controls.Add(Me.ShowJunctions)
        Me.co.Controls.Add(Me.Triangles)
        Me.co.Controls.Add(Me.Frame2)
        Me.co.Controls.Add(Me.Frame3)
        Me.co.Controls.Add(Me.Lay)
        Me.co.Controls.Add(Me.Con)
        Me.co.Controls.Add(Me.Add_Renamed)
        Me.co.Controls.Add(Me.Intval)
        Me.co.Controls.Add(Me.Label1)
        Me.co.Cursor = System.Windows.Forms.Cursors.Default
        Me.co.ForeColor = System.Drawing.Color.White
        Me.co.Location = New System.Drawing.Point(9, 218)
        Me.co.Margin = New System.Windows.Forms.Padding(4)
        Me.co.Name = "co"
        Me.co.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.co.Size = New System.Drawing.Size(293, 159)
        Me.co.TabIndex = 0
        '
        'ShowJunctions
        '
        Me.ShowJunctions.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ShowJunctions.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShowJunctions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ShowJunctions.ForeColor = System.Drawing.Color.White
        Me.ShowJunctions.Location = New System.Drawing.Point(153, 123)
        Me.ShowJunctions.Margin = New System.Windows.Forms.Padding(4)
        Me.ShowJunctions.Name = "ShowJunctions"
        Me.ShowJunctions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowJunctions.Size = New System.Drawing.Size(133, 21)
        Me.ShowJunctions.TabIndex = 21
        Me.ShowJunctions.Text = "Create junctions"
        Me.ShowJunctions.UseVisualStyleBackColor = False
        '
        'Triangles
        '
        Me.Triangles.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Triangles.Cursor = System.Windows.Forms.Cursors.Default
        Me.Triangles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Triangles.ForeColor = System.Drawing.Color.White
        Me.Triangles.Location = New System.Drawing.Point(153, 95)
        Me.Triangles.Margin = New System.Windows.Forms.Padding(4)
        Me.Triangles.Name = "Triangles"
        Me.Triangles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Triangles.Size = New System.Drawing.Size(129, 21)
        Me.Triangles.TabIndex = 20
        Me.Triangles.Text = "Triangles"
        Me.Triangles.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame2.Location = New System.Drawing.Point(1, 7)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(287, 1)
        Me.Frame2.TabIndex = 15
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame3.Location = New System.Drawing.Point(-1, 151)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(301, 1)
        Me.Frame3.TabIndex = 18
        '
        'Lay
        '
        Me.Lay.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Lay.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lay.ForeColor = System.Drawing.Color.White
        Me.Lay.Location = New System.Drawing.Point(153, 12)
        Me.Lay.Margin = New System.Windows.Forms.Padding(4)
        Me.Lay.Name = "Lay"
        Me.Lay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lay.Size = New System.Drawing.Size(129, 21)
        Me.Lay.TabIndex = 3
        Me.Lay.Text = "Layout"
        Me.Lay.UseVisualStyleBackColor = False
        '
        'Con
        '
        Me.Con.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Con.Cursor = System.Windows.Forms.Cursors.Default
        Me.Con.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Con.ForeColor = System.Drawing.Color.White
        Me.Con.Location = New System.Drawing.Point(153, 39)
        Me.Con.Margin = New System.Windows.Forms.Padding(4)
        Me.Con.Name = "Con"
        Me.Con.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Con.Size = New System.Drawing.Size(119, 21)
        Me.Con.TabIndex = 2
        Me.Con.Text = "Contours"
        Me.Con.UseVisualStyleBackColor = False
        '
        'Add_Renamed
        '
        Me.Add_Renamed.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Add_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Add_Renamed.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Add_Renamed.ForeColor = System.Drawing.Color.White
        Me.Add_Renamed.Location = New System.Drawing.Point(153, 62)
        Me.Add_Renamed.Margin = New System.Windows.Forms.Padding(4)
        Me.Add_Renamed.Name = "Add_Renamed"
        Me.Add_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Add_Renamed.Size = New System.Drawing.Size(129, 31)
        Me.Add_Renamed.TabIndex = 1
        Me.Add_Renamed.Text = "Distances"
        Me.Add_Renamed.UseVisualStyleBackColor = False
        '
        'Intval
        '
        Me.Intval.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Intval.Location = New System.Drawing.Point(72, 17)
        Me.Intval.Margin = New System.Windows.Forms.Padding(4)
        Me.Intval.Name = "Intval"
        Me.Intval.Size = New System.Drawing.Size(59, 22)
        Me.Intval.TabIndex = 4
        Me.Intval.Text = "0.2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(4, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Intervals:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Ele1
        '
        Me.Ele1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Ele1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ele1.Location = New System.Drawing.Point(97, 15)
        Me.Ele1.Margin = New System.Windows.Forms.Padding(4)
        Me.Ele1.Name = "Ele1"
        Me.Ele1.Size = New System.Drawing.Size(79, 22)
        Me.Ele1.TabIndex = 8
        '
        'Ele2
        '
        Me.Ele2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Ele2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ele2.Location = New System.Drawing.Point(96, 55)
        Me.Ele2.Margin = New System.Windows.Forms.Padding(4)
        Me.Ele2.Name = "Ele2"
        Me.Ele2.Size = New System.Drawing.Size(79, 22)
        Me.Ele2.TabIndex = 9
        '
        'St5
        '
        Me.St5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.St5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.St5.Location = New System.Drawing.Point(96, 97)
        Me.St5.Margin = New System.Windows.Forms.Padding(4)
        Me.St5.Name = "St5"
        Me.St5.Size = New System.Drawing.Size(79, 22)
        Me.St5.TabIndex = 10
        '
        'Status
        '
        Me.Status.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Status.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status.ForeColor = System.Drawing.Color.White
        Me.Status.Location = New System.Drawing.Point(96, 148)
        Me.Status.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Status.Name = "Status"
        Me.Status.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status.Size = New System.Drawing.Size(225, 21)
        Me.Status.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(13, 100)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(56, 17)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Station:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(13, 58)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(78, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Elevation2:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(13, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(78, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Elevation1:"
        '
        'RoadLayout_frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(312, 272)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.Modebox)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Current)
        Me.Controls.Add(Me.co)
        Me.Controls.Add(Me.Ele1)
        Me.Controls.Add(Me.Ele2)
        Me.Controls.Add(Me.St5)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RoadLayout_frm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Layout & contours"
        Me.co.ResumeLayout(False)
        Me.co.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

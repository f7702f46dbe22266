<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class secscales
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
	Public WithEvents SysList As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents NewSysPic As System.Windows.Forms.Panel
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents Cancelbutton_Renamed As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents sl As ExtensionsUI.TextBoxEx
	Public WithEvents sh As ExtensionsUI.TextBoxEx
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(secscales))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.NewSysPic = New System.Windows.Forms.Panel()
		Me.SysList = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame2 = New System.Windows.Forms.Panel()
		Me.okbutton = New System.Windows.Forms.Button()
		Me.Cancelbutton_Renamed = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.Panel()
		Me.sl = New ExtensionsUI.TextBoxEx()
		Me.sh = New ExtensionsUI.TextBoxEx()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Name_Renamed = New System.Windows.Forms.Label()
		Me.NewSysPic.SuspendLayout()
		Me.SuspendLayout()
		'
		'NewSysPic
		'
		Me.NewSysPic.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.NewSysPic.Controls.Add(Me.SysList)
		Me.NewSysPic.Controls.Add(Me.Label1)
		Me.NewSysPic.Cursor = System.Windows.Forms.Cursors.Default
		Me.NewSysPic.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NewSysPic.Location = New System.Drawing.Point(20, 13)
		Me.NewSysPic.Margin = New System.Windows.Forms.Padding(4)
		Me.NewSysPic.Name = "NewSysPic"
		Me.NewSysPic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NewSysPic.Size = New System.Drawing.Size(221, 112)
		Me.NewSysPic.TabIndex = 9
		Me.NewSysPic.Text = "Frame3"
		Me.NewSysPic.Visible = False
		'
		'SysList
		'
		Me.SysList.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.SysList.Cursor = System.Windows.Forms.Cursors.Default
		Me.SysList.Enabled = False
		Me.SysList.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SysList.Location = New System.Drawing.Point(0, 30)
		Me.SysList.Margin = New System.Windows.Forms.Padding(4)
		Me.SysList.Name = "SysList"
		Me.SysList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SysList.Size = New System.Drawing.Size(128, 24)
		Me.SysList.TabIndex = 10
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(0, 0)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(215, 21)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "Select name of new system:"
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame2.Location = New System.Drawing.Point(24, 18)
		Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(213, 1)
		Me.Frame2.TabIndex = 5
		'
		'okbutton
		'
		Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.okbutton.Cursor = System.Windows.Forms.Cursors.Default
		Me.okbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.okbutton.ForeColor = System.Drawing.Color.White
		Me.okbutton.Location = New System.Drawing.Point(27, 169)
		Me.okbutton.Margin = New System.Windows.Forms.Padding(4)
		Me.okbutton.Name = "okbutton"
		Me.okbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.okbutton.Size = New System.Drawing.Size(89, 26)
		Me.okbutton.TabIndex = 4
		Me.okbutton.Text = "OK"
		Me.okbutton.UseVisualStyleBackColor = False
		'
		'Cancelbutton_Renamed
		'
		Me.Cancelbutton_Renamed.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Cancelbutton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cancelbutton_Renamed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.Cancelbutton_Renamed.ForeColor = System.Drawing.Color.White
		Me.Cancelbutton_Renamed.Location = New System.Drawing.Point(136, 169)
		Me.Cancelbutton_Renamed.Margin = New System.Windows.Forms.Padding(4)
		Me.Cancelbutton_Renamed.Name = "Cancelbutton_Renamed"
		Me.Cancelbutton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cancelbutton_Renamed.Size = New System.Drawing.Size(89, 26)
		Me.Cancelbutton_Renamed.TabIndex = 3
		Me.Cancelbutton_Renamed.Text = "Cancel"
		Me.Cancelbutton_Renamed.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.AppWorkspace
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame1.Location = New System.Drawing.Point(11, 133)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(240, 1)
		Me.Frame1.TabIndex = 2
		'
		'sl
		'
		Me.sl.AcceptsReturn = True
		Me.sl.BackColor = System.Drawing.SystemColors.Window
		Me.sl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.sl.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.sl.ForeColor = System.Drawing.SystemColors.WindowText
		Me.sl.Location = New System.Drawing.Point(108, 71)
		Me.sl.Margin = New System.Windows.Forms.Padding(4)
		Me.sl.MaxLength = 7
		Me.sl.Name = "sl"
		Me.sl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sl.Size = New System.Drawing.Size(70, 22)
		Me.sl.TabIndex = 1
		Me.sl.Text = "1000"
		'
		'sh
		'
		Me.sh.AcceptsReturn = True
		Me.sh.BackColor = System.Drawing.SystemColors.Window
		Me.sh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.sh.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.sh.ForeColor = System.Drawing.SystemColors.WindowText
		Me.sh.Location = New System.Drawing.Point(108, 42)
		Me.sh.Margin = New System.Windows.Forms.Padding(4)
		Me.sh.MaxLength = 7
		Me.sh.Name = "sh"
		Me.sh.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.sh.Size = New System.Drawing.Size(70, 22)
		Me.sh.TabIndex = 0
		Me.sh.Text = "100"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.White
		Me.Label9.Location = New System.Drawing.Point(37, 44)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(65, 18)
		Me.Label9.TabIndex = 7
		Me.Label9.Text = "Height 1:"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.White
		Me.Label8.Location = New System.Drawing.Point(37, 74)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(68, 19)
		Me.Label8.TabIndex = 6
		Me.Label8.Text = "Length 1:"
		'
		'Name_Renamed
		'
		Me.Name_Renamed.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.Name_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.Name_Renamed.ForeColor = System.Drawing.Color.White
		Me.Name_Renamed.Location = New System.Drawing.Point(92, 9)
		Me.Name_Renamed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Name_Renamed.Name = "Name_Renamed"
		Me.Name_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Name_Renamed.Size = New System.Drawing.Size(65, 18)
		Me.Name_Renamed.TabIndex = 7
		Me.Name_Renamed.Text = "    Scale"
		'
		'secscales
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(261, 220)
		Me.Controls.Add(Me.NewSysPic)
		Me.Controls.Add(Me.Name_Renamed)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.okbutton)
		Me.Controls.Add(Me.Cancelbutton_Renamed)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.sl)
		Me.Controls.Add(Me.sh)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label8)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(334, 225)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "secscales"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = " Section scales"
		Me.NewSysPic.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Name_Renamed As System.Windows.Forms.Label
#End Region 
End Class

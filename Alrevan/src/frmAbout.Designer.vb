<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lbl_Title As System.Windows.Forms.Label
	Public WithEvents lbl_Sub_Version As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents lbl_Web_site As System.Windows.Forms.Label
	Public WithEvents lbl_E_mail As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents lbl_Close As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbl_Title = New System.Windows.Forms.Label
        Me.lbl_Sub_Version = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lbl_Web_site = New System.Windows.Forms.Label
        Me.lbl_E_mail = New System.Windows.Forms.Label
        Me.Picture1 = New System.Windows.Forms.Panel
        Me.lbl_Close = New System.Windows.Forms.Label
        Me.Picture1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(181, 162)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(172, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "This license contains:"
        '
        'lbl_Title
        '
        Me.lbl_Title.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Title.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Title.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbl_Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.lbl_Title.Location = New System.Drawing.Point(181, 192)
        Me.lbl_Title.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Title.Name = "lbl_Title"
        Me.lbl_Title.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Title.Size = New System.Drawing.Size(284, 34)
        Me.lbl_Title.TabIndex = 3
        Me.lbl_Title.Text = "AlreVan XXXX (Trial Version)\Full"
        '
        'lbl_Sub_Version
        '
        Me.lbl_Sub_Version.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Sub_Version.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Sub_Version.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbl_Sub_Version.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.lbl_Sub_Version.Location = New System.Drawing.Point(181, 222)
        Me.lbl_Sub_Version.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Sub_Version.Name = "lbl_Sub_Version"
        Me.lbl_Sub_Version.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Sub_Version.Size = New System.Drawing.Size(207, 16)
        Me.lbl_Sub_Version.TabIndex = 4
        Me.lbl_Sub_Version.Text = "Version #.##"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(181, 281)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(80, 21)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Web site:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(181, 302)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(73, 21)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Support:"
        '
        'lbl_Web_site
        '
        Me.lbl_Web_site.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Web_site.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Web_site.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lbl_Web_site.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.lbl_Web_site.Location = New System.Drawing.Point(267, 281)
        Me.lbl_Web_site.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Web_site.Name = "lbl_Web_site"
        Me.lbl_Web_site.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Web_site.Size = New System.Drawing.Size(172, 21)
        Me.lbl_Web_site.TabIndex = 7
        Me.lbl_Web_site.Text = "www.cadvendor.example"
        '
        'lbl_E_mail
        '
        Me.lbl_E_mail.BackColor = System.Drawing.Color.Transparent
        Me.lbl_E_mail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_E_mail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_E_mail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.lbl_E_mail.Location = New System.Drawing.Point(267, 302)
        Me.lbl_E_mail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_E_mail.Name = "lbl_E_mail"
        Me.lbl_E_mail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_E_mail.Size = New System.Drawing.Size(191, 21)
        Me.lbl_E_mail.TabIndex = 8
        Me.lbl_E_mail.Text = "sales@cadvendor.example"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BackgroundImage = My.Resources.Resources.CC10About
        Me.Picture1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture1.Controls.Add(Me.lbl_E_mail)
        Me.Picture1.Controls.Add(Me.lbl_Web_site)
        Me.Picture1.Controls.Add(Me.Label8)
        Me.Picture1.Controls.Add(Me.Label5)
        Me.Picture1.Controls.Add(Me.lbl_Sub_Version)
        Me.Picture1.Controls.Add(Me.lbl_Title)
        Me.Picture1.Controls.Add(Me.Label2)
        Me.Picture1.Controls.Add(Me.lbl_Close)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(601, 432)
        Me.Picture1.TabIndex = 0
        Me.Picture1.TabStop = True
        '
        'lbl_Close
        '
        Me.lbl_Close.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Close.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Close.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lbl_Close.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Close.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Close.Name = "lbl_Close"
        Me.lbl_Close.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Close.Size = New System.Drawing.Size(601, 432)
        Me.lbl_Close.TabIndex = 1
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(601, 432)
        Me.Controls.Add(Me.Picture1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Picture1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

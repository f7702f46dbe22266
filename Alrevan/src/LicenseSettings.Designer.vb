<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseSettings
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseSettings))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Exitbutton = New System.Windows.Forms.Button
        Me.okbutton = New System.Windows.Forms.Button
        Me.NetPath = New ExtensionsUI.TextBoxEx
        Me.Label1 = New System.Windows.Forms.Label
        Me.Network = New System.Windows.Forms.RadioButton
        Me.Local = New System.Windows.Forms.RadioButton
        Me.ToolStrip1 = New ExtensionsUI.ToolStripEx
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.Find = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip2 = New ExtensionsUI.ToolStripEx
        Me.LicSettings = New System.Windows.Forms.ToolStripButton
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.txbInstallationCode = New ExtensionsUI.TextBoxEx
        Me.lblInstallationCode = New System.Windows.Forms.Label
        Me.ToolStripCopyCode = New ExtensionsUI.ToolStripEx
        Me.btnCopyCode = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStripCopyCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'Exitbutton
        '
        Me.Exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Exitbutton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Exitbutton.Location = New System.Drawing.Point(673, 457)
        Me.Exitbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.Exitbutton.Name = "Exitbutton"
        Me.Exitbutton.Size = New System.Drawing.Size(138, 42)
        Me.Exitbutton.TabIndex = 33
        Me.Exitbutton.Text = "Cancel"
        Me.Exitbutton.UseVisualStyleBackColor = False
        '
        'okbutton
        '
        Me.okbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.okbutton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.okbutton.Location = New System.Drawing.Point(504, 457)
        Me.okbutton.Margin = New System.Windows.Forms.Padding(6)
        Me.okbutton.Name = "okbutton"
        Me.okbutton.Size = New System.Drawing.Size(138, 42)
        Me.okbutton.TabIndex = 32
        Me.okbutton.Text = "OK"
        Me.okbutton.UseVisualStyleBackColor = False
        '
        'NetPath
        '
        Me.NetPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.NetPath.Location = New System.Drawing.Point(121, 370)
        Me.NetPath.Margin = New System.Windows.Forms.Padding(6)
        Me.NetPath.Name = "NetPath"
        Me.NetPath.Size = New System.Drawing.Size(507, 29)
        Me.NetPath.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(59, 373)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 25)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Path:"
        '
        'Network
        '
        Me.Network.AutoSize = True
        Me.Network.Location = New System.Drawing.Point(53, 321)
        Me.Network.Margin = New System.Windows.Forms.Padding(6)
        Me.Network.Name = "Network"
        Me.Network.Size = New System.Drawing.Size(174, 29)
        Me.Network.TabIndex = 28
        Me.Network.Text = "Network license"
        Me.Network.UseVisualStyleBackColor = True
        '
        'Local
        '
        Me.Local.AutoSize = True
        Me.Local.Checked = True
        Me.Local.Location = New System.Drawing.Point(53, 283)
        Me.Local.Margin = New System.Windows.Forms.Padding(6)
        Me.Local.Name = "Local"
        Me.Local.Size = New System.Drawing.Size(150, 29)
        Me.Local.TabIndex = 27
        Me.Local.TabStop = True
        Me.Local.Text = "Local license"
        Me.Local.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripButton, Me.Find})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(672, 365)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(139, 33)
        Me.ToolStrip1.TabIndex = 31
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(40, 27)
        Me.OpenToolStripButton.Text = "&Browse"
        '
        'Find
        '
        Me.Find.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Find.Image = CType(resources.GetObject("Find.Image"), System.Drawing.Image)
        Me.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(40, 27)
        Me.Find.Text = "Find Network License"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LicSettings, Me.HelpToolStripButton})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStrip2.Size = New System.Drawing.Size(1006, 30)
        Me.ToolStrip2.TabIndex = 15
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'LicSettings
        '
        Me.LicSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LicSettings.Image = CType(resources.GetObject("LicSettings.Image"), System.Drawing.Image)
        Me.LicSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LicSettings.Name = "LicSettings"
        Me.LicSettings.Size = New System.Drawing.Size(40, 24)
        Me.LicSettings.Text = "License Viewer"
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(40, 24)
        Me.HelpToolStripButton.Text = "Help"
        '
        'txbInstallationCode
        '
        Me.txbInstallationCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txbInstallationCode.Location = New System.Drawing.Point(200, 68)
        Me.txbInstallationCode.Margin = New System.Windows.Forms.Padding(6)
        Me.txbInstallationCode.Name = "txbInstallationCode"
        Me.txbInstallationCode.Size = New System.Drawing.Size(177, 29)
        Me.txbInstallationCode.TabIndex = 30
        '
        'lblInstallationCode
        '
        Me.lblInstallationCode.AutoSize = True
        Me.lblInstallationCode.Location = New System.Drawing.Point(28, 68)
        Me.lblInstallationCode.Name = "lblInstallationCode"
        Me.lblInstallationCode.Size = New System.Drawing.Size(163, 25)
        Me.lblInstallationCode.TabIndex = 34
        Me.lblInstallationCode.Text = "Installation Code:"
        '
        'ToolStripCopyCode
        '
        Me.ToolStripCopyCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ToolStripCopyCode.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripCopyCode.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripCopyCode.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripCopyCode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCopyCode})
        Me.ToolStripCopyCode.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStripCopyCode.Location = New System.Drawing.Point(406, 68)
        Me.ToolStripCopyCode.Name = "ToolStripCopyCode"
        Me.ToolStripCopyCode.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ToolStripCopyCode.Size = New System.Drawing.Size(45, 30)
        Me.ToolStripCopyCode.TabIndex = 31
        Me.ToolStripCopyCode.Text = "ToolStrip1"
        '
        'btnCopyCode
        '
        Me.btnCopyCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopyCode.Image = CType(resources.GetObject("btnCopyCode.Image"), System.Drawing.Image)
        Me.btnCopyCode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopyCode.Name = "btnCopyCode"
        Me.btnCopyCode.Size = New System.Drawing.Size(40, 24)
        Me.btnCopyCode.Text = "ToolStripButton2"
        Me.btnCopyCode.ToolTipText = "Copy code to clipboard"
        '
        'LicenseSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1006, 564)
        Me.Controls.Add(Me.lblInstallationCode)
        Me.Controls.Add(Me.ToolStripCopyCode)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Local)
        Me.Controls.Add(Me.Exitbutton)
        Me.Controls.Add(Me.Network)
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txbInstallationCode)
        Me.Controls.Add(Me.NetPath)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License settings"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStripCopyCode.ResumeLayout(False)
        Me.ToolStripCopyCode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents LicSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As ExtensionsUI.ToolStripEx
    Friend WithEvents Exitbutton As System.Windows.Forms.Button
    Friend WithEvents okbutton As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As ExtensionsUI.ToolStripEx
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Find As System.Windows.Forms.ToolStripButton
    Friend WithEvents NetPath As ExtensionsUI.TextBoxEx
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Network As System.Windows.Forms.RadioButton
    Friend WithEvents Local As System.Windows.Forms.RadioButton
    Friend WithEvents txbInstallationCode As ExtensionsUI.TextBoxEx
    Friend WithEvents lblInstallationCode As System.Windows.Forms.Label
    Friend WithEvents ToolStripCopyCode As ExtensionsUI.ToolStripEx
    Friend WithEvents btnCopyCode As System.Windows.Forms.ToolStripButton
End Class

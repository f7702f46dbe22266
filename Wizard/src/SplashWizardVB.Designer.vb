<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.checkBoxLaunchWizard = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.panelLine = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pictureSplash = New System.Windows.Forms.PictureBox()
        Me.pictureLabel = New System.Windows.Forms.PictureBox()
        Me.PanelMain.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureSplash, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.LightGray
        Me.btnCancel.Enabled = False
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(856, 677)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(132, 39)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.LightGray
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.btnNext.Location = New System.Drawing.Point(667, 677)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(132, 39)
        Me.btnNext.TabIndex = 6
        Me.btnNext.Text = "Next >"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.Color.LightGray
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.btnBack.Location = New System.Drawing.Point(515, 677)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(132, 39)
        Me.btnBack.TabIndex = 5
        Me.btnBack.Text = "< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.Color.White
        Me.PanelMain.Controls.Add(Me.checkBoxLaunchWizard)
        Me.PanelMain.Controls.Add(Me.Label2)
        Me.PanelMain.Controls.Add(Me.Label4)
        Me.PanelMain.Controls.Add(Me.Label5)
        Me.PanelMain.Location = New System.Drawing.Point(389, 0)
        Me.PanelMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(733, 651)
        Me.PanelMain.TabIndex = 36
        '
        'checkBoxLaunchWizard
        '
        Me.checkBoxLaunchWizard.AutoSize = True
        Me.checkBoxLaunchWizard.BackColor = System.Drawing.Color.White
        Me.checkBoxLaunchWizard.Checked = True
        Me.checkBoxLaunchWizard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxLaunchWizard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.checkBoxLaunchWizard.Font = New System.Drawing.Font("Calibri", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.checkBoxLaunchWizard.Location = New System.Drawing.Point(13, 353)
        Me.checkBoxLaunchWizard.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.checkBoxLaunchWizard.Name = "checkBoxLaunchWizard"
        Me.checkBoxLaunchWizard.Size = New System.Drawing.Size(325, 31)
        Me.checkBoxLaunchWizard.TabIndex = 17
        Me.checkBoxLaunchWizard.Text = "Launch setup completion wizard"
        Me.checkBoxLaunchWizard.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 281)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(427, 27)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Setup can guide in your system configuration."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 244)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(503, 27)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "You can launch the program setup completion wizard."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 187)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(267, 33)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Installation completed"
        '
        'panelLine
        '
        Me.panelLine.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.panelLine.Location = New System.Drawing.Point(389, 651)
        Me.panelLine.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.panelLine.Name = "panelLine"
        Me.panelLine.Size = New System.Drawing.Size(733, 1)
        Me.panelLine.TabIndex = 38
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Zenlevia_Design_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(43, 667)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(190, 55)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'pictureSplash
        '
        Me.pictureSplash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pictureSplash.Image = My.Resources.Resources.CC_New_536х293
        Me.pictureSplash.Location = New System.Drawing.Point(-1, 0)
        Me.pictureSplash.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pictureSplash.Name = "pictureSplash"
        Me.pictureSplash.Size = New System.Drawing.Size(391, 651)
        Me.pictureSplash.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureSplash.TabIndex = 4
        Me.pictureSplash.TabStop = False
        '
        'pictureLabel
        '
        Me.pictureLabel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pictureLabel.Image = My.Resources.Resources.ZWCAD_Logo
        Me.pictureLabel.Location = New System.Drawing.Point(560, 37)
        Me.pictureLabel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pictureLabel.Name = "pictureLabel"
        Me.pictureLabel.Size = New System.Drawing.Size(197, 95)
        Me.pictureLabel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureLabel.TabIndex = 39
        Me.pictureLabel.TabStop = False
        '
        'SplashWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1029, 748)
        Me.Controls.Add(Me.panelLine)
        Me.Controls.Add(Me.pictureLabel)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.pictureSplash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashWizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Splashwizard"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureSplash, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnBack As Button
    Friend WithEvents pictureSplash As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PanelMain As Panel
    Friend WithEvents checkBoxLaunchWizard As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents panelLine As Panel
    Friend WithEvents pictureLabel As PictureBox
End Class

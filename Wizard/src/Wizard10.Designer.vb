<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard10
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PanelStep = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.panelHebrew = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtGeneralHebrew = New System.Windows.Forms.TextBox()
        Me.txtProjectNameHebrew = New System.Windows.Forms.TextBox()
        Me.txtReportHebrew = New System.Windows.Forms.TextBox()
        Me.txtCompanyDetailsHebrew = New System.Windows.Forms.TextBox()
        Me.txtCaptionHebrew = New System.Windows.Forms.TextBox()
        Me.panelEnglish = New System.Windows.Forms.Panel()
        Me.txtGeneralEnglish = New System.Windows.Forms.TextBox()
        Me.txtProjectNameEnglish = New System.Windows.Forms.TextBox()
        Me.txtReportEnglish = New System.Windows.Forms.TextBox()
        Me.txtCompanyDetailsEnglish = New System.Windows.Forms.TextBox()
        Me.txtCaptionEnglish = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.panelHebrew.SuspendLayout()
        Me.panelEnglish.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(2255, 312)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(2, 761)
        Me.Panel1.TabIndex = 27
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(2266, 312)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(2, 761)
        Me.Panel2.TabIndex = 27
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.Label11)
        Me.PanelStep.Controls.Add(Me.panelHebrew)
        Me.PanelStep.Controls.Add(Me.panelEnglish)
        Me.PanelStep.Location = New System.Drawing.Point(18, 4)
        Me.PanelStep.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(1008, 977)
        Me.PanelStep.TabIndex = 41
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label11.Location = New System.Drawing.Point(18, 332)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(733, 79)
        Me.Label11.TabIndex = 30
        Me.Label11.Text = "All reports can be printed with a caption. Please enter report's caption."
        '
        'panelHebrew
        '
        Me.panelHebrew.BackColor = System.Drawing.Color.White
        Me.panelHebrew.Controls.Add(Me.Label10)
        Me.panelHebrew.Controls.Add(Me.Label9)
        Me.panelHebrew.Controls.Add(Me.Label8)
        Me.panelHebrew.Controls.Add(Me.Label7)
        Me.panelHebrew.Controls.Add(Me.Label6)
        Me.panelHebrew.Controls.Add(Me.txtGeneralHebrew)
        Me.panelHebrew.Controls.Add(Me.txtProjectNameHebrew)
        Me.panelHebrew.Controls.Add(Me.txtReportHebrew)
        Me.panelHebrew.Controls.Add(Me.txtCompanyDetailsHebrew)
        Me.panelHebrew.Controls.Add(Me.txtCaptionHebrew)
        Me.panelHebrew.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.panelHebrew.Location = New System.Drawing.Point(18, 425)
        Me.panelHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.panelHebrew.Name = "panelHebrew"
        Me.panelHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.panelHebrew.Size = New System.Drawing.Size(825, 545)
        Me.panelHebrew.TabIndex = 29
        Me.panelHebrew.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label10.Location = New System.Drawing.Point(748, 406)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label10.Size = New System.Drawing.Size(58, 35)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "כללי"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label9.Location = New System.Drawing.Point(658, 314)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label9.Size = New System.Drawing.Size(142, 35)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "שם הפרויקט"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label8.Location = New System.Drawing.Point(664, 222)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label8.Size = New System.Drawing.Size(135, 35)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "מפיק הדו''ח"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label7.Location = New System.Drawing.Point(660, 129)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label7.Size = New System.Drawing.Size(143, 35)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "פרטי החברה"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(737, 30)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label6.Size = New System.Drawing.Size(72, 35)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "חברה"
        '
        'txtGeneralHebrew
        '
        Me.txtGeneralHebrew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGeneralHebrew.Location = New System.Drawing.Point(18, 406)
        Me.txtGeneralHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtGeneralHebrew.Multiline = True
        Me.txtGeneralHebrew.Name = "txtGeneralHebrew"
        Me.txtGeneralHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtGeneralHebrew.Size = New System.Drawing.Size(594, 91)
        Me.txtGeneralHebrew.TabIndex = 16
        '
        'txtProjectNameHebrew
        '
        Me.txtProjectNameHebrew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProjectNameHebrew.Location = New System.Drawing.Point(18, 314)
        Me.txtProjectNameHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtProjectNameHebrew.Name = "txtProjectNameHebrew"
        Me.txtProjectNameHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtProjectNameHebrew.Size = New System.Drawing.Size(594, 42)
        Me.txtProjectNameHebrew.TabIndex = 15
        '
        'txtReportHebrew
        '
        Me.txtReportHebrew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReportHebrew.Location = New System.Drawing.Point(18, 222)
        Me.txtReportHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtReportHebrew.Name = "txtReportHebrew"
        Me.txtReportHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtReportHebrew.Size = New System.Drawing.Size(594, 42)
        Me.txtReportHebrew.TabIndex = 14
        '
        'txtCompanyDetailsHebrew
        '
        Me.txtCompanyDetailsHebrew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompanyDetailsHebrew.Location = New System.Drawing.Point(18, 129)
        Me.txtCompanyDetailsHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCompanyDetailsHebrew.Name = "txtCompanyDetailsHebrew"
        Me.txtCompanyDetailsHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtCompanyDetailsHebrew.Size = New System.Drawing.Size(594, 42)
        Me.txtCompanyDetailsHebrew.TabIndex = 13
        '
        'txtCaptionHebrew
        '
        Me.txtCaptionHebrew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCaptionHebrew.Location = New System.Drawing.Point(18, 37)
        Me.txtCaptionHebrew.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCaptionHebrew.Name = "txtCaptionHebrew"
        Me.txtCaptionHebrew.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtCaptionHebrew.Size = New System.Drawing.Size(594, 42)
        Me.txtCaptionHebrew.TabIndex = 12
        '
        'panelEnglish
        '
        Me.panelEnglish.BackColor = System.Drawing.Color.White
        Me.panelEnglish.Controls.Add(Me.txtGeneralEnglish)
        Me.panelEnglish.Controls.Add(Me.txtProjectNameEnglish)
        Me.panelEnglish.Controls.Add(Me.txtReportEnglish)
        Me.panelEnglish.Controls.Add(Me.txtCompanyDetailsEnglish)
        Me.panelEnglish.Controls.Add(Me.txtCaptionEnglish)
        Me.panelEnglish.Controls.Add(Me.Label5)
        Me.panelEnglish.Controls.Add(Me.Label4)
        Me.panelEnglish.Controls.Add(Me.Label3)
        Me.panelEnglish.Controls.Add(Me.Label2)
        Me.panelEnglish.Controls.Add(Me.Label1)
        Me.panelEnglish.Location = New System.Drawing.Point(18, 425)
        Me.panelEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.panelEnglish.Name = "panelEnglish"
        Me.panelEnglish.Size = New System.Drawing.Size(825, 545)
        Me.panelEnglish.TabIndex = 28
        '
        'txtGeneralEnglish
        '
        Me.txtGeneralEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGeneralEnglish.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.txtGeneralEnglish.Location = New System.Drawing.Point(229, 406)
        Me.txtGeneralEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtGeneralEnglish.Multiline = True
        Me.txtGeneralEnglish.Name = "txtGeneralEnglish"
        Me.txtGeneralEnglish.Size = New System.Drawing.Size(576, 91)
        Me.txtGeneralEnglish.TabIndex = 11
        '
        'txtProjectNameEnglish
        '
        Me.txtProjectNameEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProjectNameEnglish.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.txtProjectNameEnglish.Location = New System.Drawing.Point(229, 314)
        Me.txtProjectNameEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtProjectNameEnglish.Name = "txtProjectNameEnglish"
        Me.txtProjectNameEnglish.Size = New System.Drawing.Size(576, 42)
        Me.txtProjectNameEnglish.TabIndex = 8
        '
        'txtReportEnglish
        '
        Me.txtReportEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReportEnglish.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.txtReportEnglish.Location = New System.Drawing.Point(229, 222)
        Me.txtReportEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtReportEnglish.Name = "txtReportEnglish"
        Me.txtReportEnglish.Size = New System.Drawing.Size(576, 42)
        Me.txtReportEnglish.TabIndex = 7
        '
        'txtCompanyDetailsEnglish
        '
        Me.txtCompanyDetailsEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompanyDetailsEnglish.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.txtCompanyDetailsEnglish.Location = New System.Drawing.Point(229, 129)
        Me.txtCompanyDetailsEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCompanyDetailsEnglish.Name = "txtCompanyDetailsEnglish"
        Me.txtCompanyDetailsEnglish.Size = New System.Drawing.Size(576, 42)
        Me.txtCompanyDetailsEnglish.TabIndex = 6
        '
        'txtCaptionEnglish
        '
        Me.txtCaptionEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCaptionEnglish.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.txtCaptionEnglish.Location = New System.Drawing.Point(229, 37)
        Me.txtCaptionEnglish.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtCaptionEnglish.Name = "txtCaptionEnglish"
        Me.txtCaptionEnglish.Size = New System.Drawing.Size(576, 42)
        Me.txtCaptionEnglish.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label5.Location = New System.Drawing.Point(0, 406)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 35)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "General"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label4.Location = New System.Drawing.Point(0, 314)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(166, 35)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Project name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label3.Location = New System.Drawing.Point(0, 222)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(205, 35)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Report producer"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(0, 129)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(202, 35)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Company details"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 37)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 35)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company"
        '
        'Wizard10
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1148, 1043)
        Me.Controls.Add(Me.PanelStep)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard10"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 12 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.panelHebrew.ResumeLayout(False)
        Me.panelHebrew.PerformLayout()
        Me.panelEnglish.ResumeLayout(False)
        Me.panelEnglish.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PanelStep As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents panelHebrew As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtGeneralHebrew As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectNameHebrew As System.Windows.Forms.TextBox
    Friend WithEvents txtReportHebrew As System.Windows.Forms.TextBox
    Friend WithEvents txtCompanyDetailsHebrew As System.Windows.Forms.TextBox
    Friend WithEvents txtCaptionHebrew As System.Windows.Forms.TextBox
    Friend WithEvents panelEnglish As System.Windows.Forms.Panel
    Friend WithEvents txtGeneralEnglish As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectNameEnglish As System.Windows.Forms.TextBox
    Friend WithEvents txtReportEnglish As System.Windows.Forms.TextBox
    Friend WithEvents txtCompanyDetailsEnglish As System.Windows.Forms.TextBox
    Friend WithEvents txtCaptionEnglish As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

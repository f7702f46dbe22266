<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard08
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
        Me.PanelStep = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.сomboBoxSectionElevation = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.Label7)
        Me.PanelStep.Controls.Add(Me.Label6)
        Me.PanelStep.Controls.Add(Me.Label5)
        Me.PanelStep.Controls.Add(Me.Label4)
        Me.PanelStep.Controls.Add(Me.Label3)
        Me.PanelStep.Controls.Add(Me.сomboBoxSectionElevation)
        Me.PanelStep.Controls.Add(Me.Label2)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(13, 0)
        Me.PanelStep.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(733, 651)
        Me.PanelStep.TabIndex = 41
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label7.Location = New System.Drawing.Point(180, 529)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 24)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Elevation"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(180, 498)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 24)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "dH"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(13, 529)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(155, 24)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "2 - For Surveyors:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(13, 498)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(155, 24)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "1 - For Designers:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(13, 455)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(357, 24)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Tip: the recommended modes to use are:"
        '
        'сomboBoxSectionElevation
        '
        Me.сomboBoxSectionElevation.BackColor = System.Drawing.Color.WhiteSmoke
        Me.сomboBoxSectionElevation.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.сomboBoxSectionElevation.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.сomboBoxSectionElevation.FormattingEnabled = True
        Me.сomboBoxSectionElevation.Items.AddRange(New Object() {"Elevation", "dH"})
        Me.сomboBoxSectionElevation.Location = New System.Drawing.Point(308, 342)
        Me.сomboBoxSectionElevation.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.сomboBoxSectionElevation.Name = "сomboBoxSectionElevation"
        Me.сomboBoxSectionElevation.Size = New System.Drawing.Size(172, 31)
        Me.сomboBoxSectionElevation.TabIndex = 31
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label2.Location = New System.Drawing.Point(13, 345)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(273, 27)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Select your working method:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(13, 222)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(481, 82)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "When designing Cross Sections, the Working method can be either in absolute eleva" &
    "tions or in reference to the Vertical Alignment. "
        '
        'Wizard10
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(789, 697)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard10"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 10 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelStep As Panel
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents сomboBoxSectionElevation As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard01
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
        Me.comboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxLanguage)
        Me.PanelStep.Controls.Add(Me.Label4)
        Me.PanelStep.Controls.Add(Me.Label3)
        Me.PanelStep.Location = New System.Drawing.Point(32, 7)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 37
        '
        'comboBoxLanguage
        '
        Me.comboBoxLanguage.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxLanguage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxLanguage.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.comboBoxLanguage.FormattingEnabled = True
        Me.comboBoxLanguage.Items.AddRange(New Object() {"English", "Hebrew", "Portuguese", "Spanish"})
        Me.comboBoxLanguage.Location = New System.Drawing.Point(215, 243)
        Me.comboBoxLanguage.Name = "comboBoxLanguage"
        Me.comboBoxLanguage.Size = New System.Drawing.Size(130, 26)
        Me.comboBoxLanguage.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label4.Location = New System.Drawing.Point(10, 245)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(205, 21)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Please select your language:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 180)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(435, 21)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "The program can plot reports /drawings in several languages."
        '
        'Wizard01
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(609, 571)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard01"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 1 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelStep As Panel
    Friend WithEvents comboBoxLanguage As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
End Class

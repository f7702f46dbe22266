<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard03
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelStep = New System.Windows.Forms.Panel()
        Me.comboBoxCrossSectionStl = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxCrossSectionStl)
        Me.PanelStep.Controls.Add(Me.Label2)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(12, 0)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 40
        '
        'comboBoxCrossSectionStl
        '
        Me.comboBoxCrossSectionStl.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxCrossSectionStl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxCrossSectionStl.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxCrossSectionStl.FormattingEnabled = True
        Me.comboBoxCrossSectionStl.Items.AddRange(New Object() {"Existing ground", "Structure"})
        Me.comboBoxCrossSectionStl.Location = New System.Drawing.Point(271, 262)
        Me.comboBoxCrossSectionStl.Name = "comboBoxCrossSectionStl"
        Me.comboBoxCrossSectionStl.Size = New System.Drawing.Size(130, 26)
        Me.comboBoxCrossSectionStl.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label2.Location = New System.Drawing.Point(10, 265)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(251, 21)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Close the design section to:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(10, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(425, 66)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Cross sections can close the design automatically either to the existing ground " &
    "(in the layout) or to the structure (in the datum)."
        '
        'Wizard03
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(582, 573)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard03"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 3 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelStep As System.Windows.Forms.Panel
    Friend WithEvents comboBoxCrossSectionStl As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

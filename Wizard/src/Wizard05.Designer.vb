<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard05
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
        Me.comboBoxSystemAnglesUnits = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxSystemAnglesUnits)
        Me.PanelStep.Controls.Add(Me.Label2)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(12, 0)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 40
        '
        'comboBoxSystemAnglesUnits
        '
        Me.comboBoxSystemAnglesUnits.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxSystemAnglesUnits.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxSystemAnglesUnits.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxSystemAnglesUnits.FormattingEnabled = True
        Me.comboBoxSystemAnglesUnits.Items.AddRange(New Object() {"Degrees", "Grads"})
        Me.comboBoxSystemAnglesUnits.Location = New System.Drawing.Point(271, 262)
        Me.comboBoxSystemAnglesUnits.Name = "comboBoxSystemAnglesUnits"
        Me.comboBoxSystemAnglesUnits.Size = New System.Drawing.Size(130, 26)
        Me.comboBoxSystemAnglesUnits.TabIndex = 28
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
        Me.Label2.Text = "Select your system of angles units:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(10, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(425, 47)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "The software can work with two systems of angles units:  Grads or Degrees."
        '
        'Wizard06
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(582, 573)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard06"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 6 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelStep As System.Windows.Forms.Panel
    Friend WithEvents comboBoxSystemAnglesUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

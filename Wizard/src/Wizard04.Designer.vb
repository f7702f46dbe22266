<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard04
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
        Me.comboBoxSystemUnits = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxSystemUnits)
        Me.PanelStep.Controls.Add(Me.Label2)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(10, 1)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 39
        '
        'comboBoxSystemUnits
        '
        Me.comboBoxSystemUnits.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxSystemUnits.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxSystemUnits.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxSystemUnits.FormattingEnabled = True
        Me.comboBoxSystemUnits.Items.AddRange(New Object() {"Metric", "English"})
        Me.comboBoxSystemUnits.Location = New System.Drawing.Point(225, 262)
        Me.comboBoxSystemUnits.Name = "comboBoxSystemUnits"
        Me.comboBoxSystemUnits.Size = New System.Drawing.Size(146, 26)
        Me.comboBoxSystemUnits.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label2.Location = New System.Drawing.Point(10, 265)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(203, 21)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Select your system of units:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(10, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(379, 45)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "The software can work with two systems of units:  Metric or English (feet)."
        '
        'Wizard04
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(593, 567)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard05"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 5 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelStep As Panel
    Friend WithEvents comboBoxSystemUnits As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class

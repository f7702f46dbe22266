<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard02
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
        Me.comboBoxAcadMethod = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxAcadMethod)
        Me.PanelStep.Controls.Add(Me.Label3)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(10, 3)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 38
        '
        'comboBoxAcadMethod
        '
        Me.comboBoxAcadMethod.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxAcadMethod.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxAcadMethod.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxAcadMethod.FormattingEnabled = True
        Me.comboBoxAcadMethod.Location = New System.Drawing.Point(270, 243)
        Me.comboBoxAcadMethod.Name = "comboBoxAcadMethod"
        Me.comboBoxAcadMethod.Size = New System.Drawing.Size(130, 26)
        Me.comboBoxAcadMethod.TabIndex = 29
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label3.Location = New System.Drawing.Point(10, 245)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(258, 21)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Please select your working method:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(10, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(388, 45)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "You can adjust your software to work with various drawing environment."
        '
        'Wizard02
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(630, 565)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard02"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 2 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelStep As Panel
    Friend WithEvents comboBoxAcadMethod As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
End Class

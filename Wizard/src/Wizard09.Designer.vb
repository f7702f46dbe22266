<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard09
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
        Me.comboBoxPlanesMode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxPlanesMode)
        Me.PanelStep.Controls.Add(Me.Label4)
        Me.PanelStep.Controls.Add(Me.Label3)
        Me.PanelStep.Controls.Add(Me.Label2)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(12, 0)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(550, 529)
        Me.PanelStep.TabIndex = 41
        '
        'comboBoxPlanesMode
        '
        Me.comboBoxPlanesMode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxPlanesMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxPlanesMode.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxPlanesMode.FormattingEnabled = True
        Me.comboBoxPlanesMode.Items.AddRange(New Object() {"Standard", "Survey 1", "Survey 2", "Survey 3"})
        Me.comboBoxPlanesMode.Location = New System.Drawing.Point(289, 338)
        Me.comboBoxPlanesMode.Name = "comboBoxPlanesMode"
        Me.comboBoxPlanesMode.Size = New System.Drawing.Size(130, 26)
        Me.comboBoxPlanesMode.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label4.Location = New System.Drawing.Point(10, 340)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(270, 21)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Select your topography plans format:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label3.Location = New System.Drawing.Point(10, 256)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(416, 44)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "'Survey 1' to 'Survey 3' will allow you to create survey plan layouts in differen" &
    "t formats."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label2.Location = New System.Drawing.Point(10, 207)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 43)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "'Standard' format will allow you to add topography planes to your drawings. "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(10, 180)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(277, 21)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Select the desired survey plan format. "
        '
        'Wizard11
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(579, 560)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard11"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 11 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelStep As Panel
    Friend WithEvents comboBoxPlanesMode As ComboBox
    Public WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard08_old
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
        Me.comboBoxPipesMode = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStep.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelStep
        '
        Me.PanelStep.BackColor = System.Drawing.Color.White
        Me.PanelStep.Controls.Add(Me.comboBoxPipesMode)
        Me.PanelStep.Controls.Add(Me.Label3)
        Me.PanelStep.Controls.Add(Me.Label1)
        Me.PanelStep.Location = New System.Drawing.Point(13, 1)
        Me.PanelStep.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelStep.Name = "PanelStep"
        Me.PanelStep.Size = New System.Drawing.Size(733, 651)
        Me.PanelStep.TabIndex = 40
        '
        'comboBoxPipesMode
        '
        Me.comboBoxPipesMode.BackColor = System.Drawing.Color.WhiteSmoke
        Me.comboBoxPipesMode.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.comboBoxPipesMode.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.comboBoxPipesMode.FormattingEnabled = True
        Me.comboBoxPipesMode.Items.AddRange(New Object() {"Drawing environment interface ", "Stand-alone"})
        Me.comboBoxPipesMode.Location = New System.Drawing.Point(13, 369)
        Me.comboBoxPipesMode.Margin = New System.Windows.Forms.Padding(4)
        Me.comboBoxPipesMode.Name = "comboBoxPipesMode"
        Me.comboBoxPipesMode.Size = New System.Drawing.Size(332, 31)
        Me.comboBoxPipesMode.TabIndex = 32
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label3.Location = New System.Drawing.Point(13, 326)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(470, 27)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Select the Pipelines Section drawing environment: "
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
        Me.Label1.Location = New System.Drawing.Point(13, 222)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(585, 86)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "For Roads Vertical Alignment and Pipelines Section the program can use as Stand-a" & _
    "lone or a Drawing environment interface."
        '
        'Wizard08
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(793, 686)
        Me.Controls.Add(Me.PanelStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard08"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "AlreVan 10.4 setup completion wizard – step 8 of 12"
        Me.PanelStep.ResumeLayout(False)
        Me.PanelStep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelStep As System.Windows.Forms.Panel
    Friend WithEvents comboBoxPipesMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

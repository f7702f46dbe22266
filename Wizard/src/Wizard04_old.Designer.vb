<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard04_old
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
		Me.comboBoxHorizontalAlignment = New System.Windows.Forms.ComboBox()
		Me.comboBoxTopoCoordinates = New System.Windows.Forms.ComboBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.PanelStep.SuspendLayout()
		Me.SuspendLayout()
		'
		'PanelStep
		'
		Me.PanelStep.BackColor = System.Drawing.Color.White
		Me.PanelStep.Controls.Add(Me.comboBoxHorizontalAlignment)
		Me.PanelStep.Controls.Add(Me.comboBoxTopoCoordinates)
		Me.PanelStep.Controls.Add(Me.Label9)
		Me.PanelStep.Controls.Add(Me.Label8)
		Me.PanelStep.Controls.Add(Me.Label7)
		Me.PanelStep.Controls.Add(Me.Label6)
		Me.PanelStep.Controls.Add(Me.Label5)
		Me.PanelStep.Controls.Add(Me.Label4)
		Me.PanelStep.Controls.Add(Me.Label3)
		Me.PanelStep.Controls.Add(Me.Label1)
		Me.PanelStep.Location = New System.Drawing.Point(16, 1)
		Me.PanelStep.Margin = New System.Windows.Forms.Padding(4)
		Me.PanelStep.Name = "PanelStep"
		Me.PanelStep.Size = New System.Drawing.Size(733, 651)
		Me.PanelStep.TabIndex = 40
		'
		'comboBoxHorizontalAlignment
		'
		Me.comboBoxHorizontalAlignment.BackColor = System.Drawing.Color.WhiteSmoke
		Me.comboBoxHorizontalAlignment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.comboBoxHorizontalAlignment.Font = New System.Drawing.Font("Calibri", 11.25!)
		Me.comboBoxHorizontalAlignment.FormattingEnabled = True
		Me.comboBoxHorizontalAlignment.Items.AddRange(New Object() {"IPs data in blocks mode", "IPs data in standard mode"})
		Me.comboBoxHorizontalAlignment.Location = New System.Drawing.Point(333, 369)
		Me.comboBoxHorizontalAlignment.Margin = New System.Windows.Forms.Padding(4)
		Me.comboBoxHorizontalAlignment.Name = "comboBoxHorizontalAlignment"
		Me.comboBoxHorizontalAlignment.Size = New System.Drawing.Size(245, 31)
		Me.comboBoxHorizontalAlignment.TabIndex = 40
		'
		'comboBoxTopoCoordinates
		'
		Me.comboBoxTopoCoordinates.BackColor = System.Drawing.Color.WhiteSmoke
		Me.comboBoxTopoCoordinates.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.comboBoxTopoCoordinates.Font = New System.Drawing.Font("Calibri", 11.25!)
		Me.comboBoxTopoCoordinates.FormattingEnabled = True
		Me.comboBoxTopoCoordinates.Items.AddRange(New Object() {"Blocks mode", "Standard"})
		Me.comboBoxTopoCoordinates.Location = New System.Drawing.Point(333, 326)
		Me.comboBoxTopoCoordinates.Margin = New System.Windows.Forms.Padding(4)
		Me.comboBoxTopoCoordinates.Name = "comboBoxTopoCoordinates"
		Me.comboBoxTopoCoordinates.Size = New System.Drawing.Size(245, 31)
		Me.comboBoxTopoCoordinates.TabIndex = 39
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.Color.White
		Me.Label9.Font = New System.Drawing.Font("Calibri", 12.0!)
		Me.Label9.Location = New System.Drawing.Point(155, 582)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(413, 52)
		Me.Label9.TabIndex = 38
		Me.Label9.Text = "Coordinates in blocks mode, Roads IPs data in blocks mode."
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.Color.White
		Me.Label8.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
		Me.Label8.Location = New System.Drawing.Point(13, 582)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(129, 24)
		Me.Label8.TabIndex = 37
		Me.Label8.Text = "For Surveyors:"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.White
		Me.Label7.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Label7.Location = New System.Drawing.Point(155, 527)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(377, 49)
		Me.Label7.TabIndex = 36
		Me.Label7.Text = "Coordinates in standard mode, Road's IPs data in blocks mode."
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.Color.White
		Me.Label6.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
		Me.Label6.Location = New System.Drawing.Point(13, 527)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(129, 24)
		Me.Label6.TabIndex = 35
		Me.Label6.Text = "For Designers:"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.White
		Me.Label5.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.Label5.Location = New System.Drawing.Point(13, 480)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(362, 24)
		Me.Label5.TabIndex = 34
		Me.Label5.Text = "Tip: the recommended modes to use are: "
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.White
		Me.Label4.Font = New System.Drawing.Font("Calibri", 12.75!)
		Me.Label4.Location = New System.Drawing.Point(13, 373)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(295, 27)
		Me.Label4.TabIndex = 33
		Me.Label4.Text = "Roads -> Horizontal Alignment:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.White
		Me.Label3.Font = New System.Drawing.Font("Calibri", 12.75!)
		Me.Label3.Location = New System.Drawing.Point(13, 330)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(239, 27)
		Me.Label3.TabIndex = 32
		Me.Label3.Text = "Topography coordinates:"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.White
		Me.Label1.Font = New System.Drawing.Font("Calibri", 12.75!)
		Me.Label1.Location = New System.Drawing.Point(13, 222)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(533, 78)
		Me.Label1.TabIndex = 30
		Me.Label1.Text = "Some of the data, such as surveyed points and IPs information in roads, can be di" &
	"splayed either as blocks or as plain text."
		'
		'Wizard04
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ClientSize = New System.Drawing.Size(787, 700)
		Me.Controls.Add(Me.PanelStep)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Wizard04"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "AlreVan 10.4 setup completion wizard – step 4 of 12"
		Me.PanelStep.ResumeLayout(False)
		Me.PanelStep.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents PanelStep As Panel
	Friend WithEvents comboBoxHorizontalAlignment As ComboBox
	Friend WithEvents comboBoxTopoCoordinates As ComboBox
	Friend WithEvents Label9 As Label
	Friend WithEvents Label8 As Label
	Friend WithEvents Label7 As Label
	Friend WithEvents Label6 As Label
	Friend WithEvents Label5 As Label
	Friend WithEvents Label4 As Label
	Friend WithEvents Label3 As Label
	Friend WithEvents Label1 As Label
End Class

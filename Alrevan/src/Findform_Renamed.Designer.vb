<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Findform_Renamed
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents HeightMode As System.Windows.Forms.ListBox
    Public WithEvents findwhat As System.Windows.Forms.ListBox
    Public WithEvents Frame4 As System.Windows.Forms.Panel
    Public WithEvents exitbutton As System.Windows.Forms.Button
    Public WithEvents command1 As System.Windows.Forms.Button
    Public WithEvents Findstring As ExtensionsUI.TextBoxEx
    Public WithEvents lookin As System.Windows.Forms.Label


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Findform_Renamed))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button()
        Me.HeightMode = New System.Windows.Forms.ListBox()
        Me.findwhat = New System.Windows.Forms.ListBox()
        Me.Frame4 = New System.Windows.Forms.Panel()
        Me.exitbutton = New System.Windows.Forms.Button()
        Me.command1 = New System.Windows.Forms.Button()
        Me.Findstring = New ExtensionsUI.TextBoxEx()
        Me.lookin = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Command2.ForeColor = System.Drawing.Color.White
        Me.Command2.Location = New System.Drawing.Point(384, 50)
        Me.Command2.Margin = New System.Windows.Forms.Padding(5)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(119, 32)
        Me.Command2.TabIndex = 6
        Me.Command2.Text = "Find All"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'HeightMode
        '
        Me.HeightMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.HeightMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HeightMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.HeightMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.HeightMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.HeightMode.ItemHeight = 17
        Me.HeightMode.Items.AddRange(New Object() {"Accurate", "At least height", "At most height"})
        Me.HeightMode.Location = New System.Drawing.Point(171, 94)
        Me.HeightMode.Margin = New System.Windows.Forms.Padding(5)
        Me.HeightMode.MinimumSize = New System.Drawing.Size(2, 65)
        Me.HeightMode.Name = "HeightMode"
        Me.HeightMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HeightMode.Size = New System.Drawing.Size(102, 53)
        Me.HeightMode.TabIndex = 8
        Me.HeightMode.TabStop = False
        '
        'findwhat
        '
        Me.findwhat.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.findwhat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.findwhat.Cursor = System.Windows.Forms.Cursors.Default
        Me.findwhat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.findwhat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findwhat.ItemHeight = 17
        Me.findwhat.Items.AddRange(New Object() {"Name", "Height", "Code"})
        Me.findwhat.Location = New System.Drawing.Point(36, 94)
        Me.findwhat.Margin = New System.Windows.Forms.Padding(5)
        Me.findwhat.MinimumSize = New System.Drawing.Size(2, 65)
        Me.findwhat.Name = "findwhat"
        Me.findwhat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findwhat.Size = New System.Drawing.Size(71, 53)
        Me.findwhat.TabIndex = 7
        Me.findwhat.TabStop = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Frame4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Frame4.Location = New System.Drawing.Point(15, 69)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(5)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(321, 1)
        Me.Frame4.TabIndex = 5
        '
        'exitbutton
        '
        Me.exitbutton.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.exitbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.exitbutton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.exitbutton.ForeColor = System.Drawing.Color.White
        Me.exitbutton.Location = New System.Drawing.Point(384, 126)
        Me.exitbutton.Margin = New System.Windows.Forms.Padding(5)
        Me.exitbutton.Name = "exitbutton"
        Me.exitbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.exitbutton.Size = New System.Drawing.Size(119, 32)
        Me.exitbutton.TabIndex = 9
        Me.exitbutton.Text = "Cancel"
        Me.exitbutton.UseVisualStyleBackColor = False
        '
        'command1
        '
        Me.command1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.command1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.command1.ForeColor = System.Drawing.Color.White
        Me.command1.Location = New System.Drawing.Point(384, 12)
        Me.command1.Margin = New System.Windows.Forms.Padding(5)
        Me.command1.Name = "command1"
        Me.command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.command1.Size = New System.Drawing.Size(119, 32)
        Me.command1.TabIndex = 2
        Me.command1.Text = "Find Next"
        Me.command1.UseVisualStyleBackColor = False
        '
        'Findstring
        '
        Me.Findstring.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Findstring.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Findstring.Location = New System.Drawing.Point(15, 12)
        Me.Findstring.Margin = New System.Windows.Forms.Padding(5)
        Me.Findstring.Name = "Findstring"
        Me.Findstring.Size = New System.Drawing.Size(319, 23)
        Me.Findstring.TabIndex = 1
        '
        'lookin
        '
        Me.lookin.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.lookin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lookin.ForeColor = System.Drawing.Color.White
        Me.lookin.Location = New System.Drawing.Point(176, 144)
        Me.lookin.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lookin.Name = "lookin"
        Me.lookin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lookin.Size = New System.Drawing.Size(129, 26)
        Me.lookin.TabIndex = 10
        Me.lookin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lookin.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 60)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = " Find what"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 60)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = " Search mode"
        '
        'Findform_Renamed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(523, 188)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.HeightMode)
        Me.Controls.Add(Me.findwhat)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.exitbutton)
        Me.Controls.Add(Me.command1)
        Me.Controls.Add(Me.Findstring)
        Me.Controls.Add(Me.lookin)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 14)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Findform_Renamed"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class

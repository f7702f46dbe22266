Partial Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoadSection))
        '
        'OptAtStR
        '
        Me.OptAtStR.Text = "At Structure level"
        Me.OptAtStR.UseVisualStyleBackColor = False
        '
        'OptAtDesR
        '
        Me.OptAtDesR.AutoSize = True
        Me.OptAtDesR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptAtDesR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAtDesR.ForeColor = System.Drawing.Color.White
        Me.OptAtDesR.Location = New System.Drawing.Point(0, 0)
        Me.OptAtDesR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptAtDesR.Name = "OptAtDesR"
        Me.OptAtDesR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAtDesR.Size = New System.Drawing.Size(163, 29)
        Me.OptAtDesR.TabIndex = 0
        Me.OptAtDesR.TabStop = True
        Me.OptAtDesR.Text = "At Design G.L."
        Me.OptAtDesR.UseVisualStyleBackColor = False
        '
        'Picture5
        '
        Me.Picture5.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture5.Controls.Add(Me.OptFrDesR)
        Me.Picture5.Controls.Add(Me.OptFrStR)
        Me.Picture5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture5.Location = New System.Drawing.Point(104, 258)
        Me.Picture5.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Picture5.Name = "Picture5"
        Me.Picture5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture5.Size = New System.Drawing.Size(419, 38)
        Me.Picture5.TabIndex = 37
        Me.Picture5.TabStop = True
        '
        'OptFrDesR
        '
        Me.OptFrDesR.AutoSize = True
        Me.OptFrDesR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptFrDesR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFrDesR.ForeColor = System.Drawing.Color.White
        Me.OptFrDesR.Location = New System.Drawing.Point(0, 0)
        Me.OptFrDesR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptFrDesR.Name = "OptFrDesR"
        Me.OptFrDesR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrDesR.Size = New System.Drawing.Size(189, 29)
        Me.OptFrDesR.TabIndex = 0
        Me.OptFrDesR.TabStop = True
        Me.OptFrDesR.Text = "From Design G.L."
        Me.OptFrDesR.UseVisualStyleBackColor = False
        '
        'OptFrStR
        '
        Me.OptFrStR.AutoSize = True
        Me.OptFrStR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptFrStR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFrStR.ForeColor = System.Drawing.Color.White
        Me.OptFrStR.Location = New System.Drawing.Point(199, 0)
        Me.OptFrStR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptFrStR.Name = "OptFrStR"
        Me.OptFrStR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrStR.Size = New System.Drawing.Size(211, 29)
        Me.OptFrStR.TabIndex = 1
        Me.OptFrStR.TabStop = True
        Me.OptFrStR.Text = "From Structure level"
        Me.OptFrStR.UseVisualStyleBackColor = False
        '
        'Picture4
        '
        Me.Picture4.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Picture4.Controls.Add(Me.OptEdgeR)
        Me.Picture4.Controls.Add(Me.OptSideR)
        Me.Picture4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture4.ForeColor = System.Drawing.Color.White
        Me.Picture4.Location = New System.Drawing.Point(158, 192)
        Me.Picture4.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Picture4.Name = "Picture4"
        Me.Picture4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture4.Size = New System.Drawing.Size(367, 40)
        Me.Picture4.TabIndex = 30
        Me.Picture4.TabStop = True
        '
        'OptEdgeR
        '
        Me.OptEdgeR.AutoSize = True
        Me.OptEdgeR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptEdgeR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEdgeR.ForeColor = System.Drawing.Color.White
        Me.OptEdgeR.Location = New System.Drawing.Point(182, 0)
        Me.OptEdgeR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptEdgeR.Name = "OptEdgeR"
        Me.OptEdgeR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEdgeR.Size = New System.Drawing.Size(171, 29)
        Me.OptEdgeR.TabIndex = 1
        Me.OptEdgeR.TabStop = True
        Me.OptEdgeR.Text = "From Sec.edge"
        Me.OptEdgeR.UseVisualStyleBackColor = False
        '
        'OptSideR
        '
        Me.OptSideR.AutoSize = True
        Me.OptSideR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptSideR.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSideR.ForeColor = System.Drawing.Color.White
        Me.OptSideR.Location = New System.Drawing.Point(0, 0)
        Me.OptSideR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptSideR.Name = "OptSideR"
        Me.OptSideR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSideR.Size = New System.Drawing.Size(173, 29)
        Me.OptSideR.TabIndex = 0
        Me.OptSideR.TabStop = True
        Me.OptSideR.Text = "From Side-stick"
        Me.OptSideR.UseVisualStyleBackColor = False
        '
        'SrRF
        '
        Me.SrRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SrRF.Location = New System.Drawing.Point(876, 362)
        Me.SrRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SrRF.Name = "SrRF"
        Me.SrRF.ShortcutsEnabled = False
        Me.SrRF.Size = New System.Drawing.Size(60, 29)
        Me.SrRF.TabIndex = 49
        Me.SrRF.Visible = False
        '
        'SlRF
        '
        Me.SlRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SlRF.Location = New System.Drawing.Point(631, 362)
        Me.SlRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SlRF.Name = "SlRF"
        Me.SlRF.ShortcutsEnabled = False
        Me.SlRF.Size = New System.Drawing.Size(60, 29)
        Me.SlRF.TabIndex = 46
        Me.SlRF.Visible = False
        '
        'DRF
        '
        Me.DRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DRF.Location = New System.Drawing.Point(711, 362)
        Me.DRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DRF.Name = "DRF"
        Me.DRF.Size = New System.Drawing.Size(60, 29)
        Me.DRF.TabIndex = 47
        Me.DRF.Visible = False
        '
        'DhR
        '
        Me.DhR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DhR.Location = New System.Drawing.Point(1031, 304)
        Me.DhR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DhR.Name = "DhR"
        Me.DhR.ShortcutsEnabled = False
        Me.DhR.Size = New System.Drawing.Size(54, 29)
        Me.DhR.TabIndex = 45
        '
        'ChGrR
        '
        Me.ChGrR.AutoSize = True
        Me.ChGrR.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChGrR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChGrR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChGrR.ForeColor = System.Drawing.Color.White
        Me.ChGrR.Location = New System.Drawing.Point(557, 304)
        Me.ChGrR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChGrR.Name = "ChGrR"
        Me.ChGrR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChGrR.Size = New System.Drawing.Size(336, 29)
        Me.ChGrR.TabIndex = 42
        Me.ChGrR.Text = "Check existing G.L. slope at offset:"
        Me.ChGrR.UseVisualStyleBackColor = False
        '
        'SrRC
        '
        Me.SrRC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SrRC.Location = New System.Drawing.Point(1031, 108)
        Me.SrRC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SrRC.Name = "SrRC"
        Me.SrRC.ShortcutsEnabled = False
        Me.SrRC.Size = New System.Drawing.Size(54, 29)
        Me.SrRC.TabIndex = 21
        '
        'SlRC
        '
        Me.SlRC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SlRC.Location = New System.Drawing.Point(763, 108)
        Me.SlRC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SlRC.Name = "SlRC"
        Me.SlRC.ShortcutsEnabled = False
        Me.SlRC.Size = New System.Drawing.Size(54, 29)
        Me.SlRC.TabIndex = 15
        '
        'CmbShouldR
        '
        Me.CmbShouldR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CmbShouldR.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbShouldR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbShouldR.Items.AddRange(New Object() {"Shoulders in Cut", "Shoulders in Fill"})
        Me.CmbShouldR.Location = New System.Drawing.Point(557, 56)
        Me.CmbShouldR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CmbShouldR.Name = "CmbShouldR"
        Me.CmbShouldR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbShouldR.Size = New System.Drawing.Size(190, 32)
        Me.CmbShouldR.TabIndex = 11
        Me.CmbShouldR.Text = "Shoulders in Cut"
        '
        'DepthRF
        '
        Me.DepthRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DepthRF.Location = New System.Drawing.Point(69, 190)
        Me.DepthRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DepthRF.Name = "DepthRF"
        Me.DepthRF.ShortcutsEnabled = False
        Me.DepthRF.Size = New System.Drawing.Size(74, 29)
        Me.DepthRF.TabIndex = 29
        '
        'DepthRC
        '
        Me.DepthRC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DepthRC.Location = New System.Drawing.Point(316, 146)
        Me.DepthRC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DepthRC.Name = "DepthRC"
        Me.DepthRC.ShortcutsEnabled = False
        Me.DepthRC.Size = New System.Drawing.Size(184, 29)
        Me.DepthRC.TabIndex = 25
        '
        'FrSecEdR
        '
        Me.FrSecEdR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FrSecEdR.Location = New System.Drawing.Point(69, 146)
        Me.FrSecEdR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrSecEdR.Name = "FrSecEdR"
        Me.FrSecEdR.ShortcutsEnabled = False
        Me.FrSecEdR.Size = New System.Drawing.Size(184, 29)
        Me.FrSecEdR.TabIndex = 24
        '
        'DisR
        '
        Me.DisR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DisR.Location = New System.Drawing.Point(649, 108)
        Me.DisR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisR.Name = "DisR"
        Me.DisR.ShortcutsEnabled = False
        Me.DisR.Size = New System.Drawing.Size(54, 29)
        Me.DisR.TabIndex = 12
        '
        'DisR1
        '
        Me.DisR1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DisR1.Location = New System.Drawing.Point(914, 108)
        Me.DisR1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisR1.Name = "DisR1"
        Me.DisR1.ShortcutsEnabled = False
        Me.DisR1.Size = New System.Drawing.Size(54, 29)
        Me.DisR1.TabIndex = 18
        '
        'DisRF
        '
        Me.DisRF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DisRF.Location = New System.Drawing.Point(788, 362)
        Me.DisRF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisRF.Name = "DisRF"
        Me.DisRF.ShortcutsEnabled = False
        Me.DisRF.Size = New System.Drawing.Size(60, 29)
        Me.DisRF.TabIndex = 48
        Me.DisRF.Visible = False
        '
        'WidR
        '
        Me.WidR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WidR.Location = New System.Drawing.Point(381, 48)
        Me.WidR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.WidR.Name = "WidR"
        Me.WidR.ShortcutsEnabled = False
        Me.WidR.Size = New System.Drawing.Size(120, 29)
        Me.WidR.TabIndex = 10
        '
        'RR
        '
        Me.RR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.RR.Location = New System.Drawing.Point(227, 48)
        Me.RR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RR.Name = "RR"
        Me.RR.ShortcutsEnabled = False
        Me.RR.Size = New System.Drawing.Size(115, 29)
        Me.RR.TabIndex = 9
        '
        'RL
        '
        Me.RL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.RL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RL.Location = New System.Drawing.Point(69, 48)
        Me.RL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.RL.Name = "RL"
        Me.RL.ShortcutsEnabled = False
        Me.RL.Size = New System.Drawing.Size(116, 29)
        Me.RL.TabIndex = 8
        '
        'ThickR
        '
        Me.ThickR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ThickR.Location = New System.Drawing.Point(681, 204)
        Me.ThickR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ThickR.Name = "ThickR"
        Me.ThickR.ShortcutsEnabled = False
        Me.ThickR.Size = New System.Drawing.Size(80, 29)
        Me.ThickR.TabIndex = 32
        '
        'HR
        '
        Me.HR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.HR.Location = New System.Drawing.Point(912, 204)
        Me.HR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.HR.Name = "HR"
        Me.HR.ShortcutsEnabled = False
        Me.HR.Size = New System.Drawing.Size(80, 29)
        Me.HR.TabIndex = 34
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(543, 166)
        Me.Label28.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(147, 27)
        Me.Label28.TabIndex = 26
        Me.Label28.Text = "Wall thickness"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(557, 207)
        Me.Label27.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(110, 27)
        Me.Label27.TabIndex = 31
        Me.Label27.Text = "Thickness:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.White
        Me.Label30.Location = New System.Drawing.Point(839, 207)
        Me.Label30.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(74, 25)
        Me.Label30.TabIndex = 33
        Me.Label30.Text = "Height:"
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label53.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label53.ForeColor = System.Drawing.Color.White
        Me.Label53.Location = New System.Drawing.Point(378, 18)
        Me.Label53.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(133, 24)
        Me.Label53.TabIndex = 2
        Me.Label53.Text = "Bottom width:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.White
        Me.Label33.Location = New System.Drawing.Point(956, 308)
        Me.Label33.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(70, 25)
        Me.Label33.TabIndex = 44
        Me.Label33.Text = "on dH:"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.ForeColor = System.Drawing.Color.White
        Me.Label43.Location = New System.Drawing.Point(976, 111)
        Me.Label43.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(59, 25)
        Me.Label43.TabIndex = 20
        Me.Label43.Text = "Sl.%:"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label50.ForeColor = System.Drawing.Color.White
        Me.Label50.Location = New System.Drawing.Point(832, 111)
        Me.Label50.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(88, 25)
        Me.Label50.TabIndex = 19
        Me.Label50.Text = "R:Width:"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label58.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label58.ForeColor = System.Drawing.Color.White
        Me.Label58.Location = New System.Drawing.Point(708, 111)
        Me.Label58.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label58.Size = New System.Drawing.Size(59, 25)
        Me.Label58.TabIndex = 14
        Me.Label58.Text = "Sl.%:"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label59.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label59.ForeColor = System.Drawing.Color.White
        Me.Label59.Location = New System.Drawing.Point(557, 111)
        Me.Label59.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label59.Size = New System.Drawing.Size(96, 25)
        Me.Label59.TabIndex = 13
        Me.Label59.Text = "L : Width:"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label60.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label60.ForeColor = System.Drawing.Color.White
        Me.Label60.Location = New System.Drawing.Point(0, 304)
        Me.Label60.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label60.Size = New System.Drawing.Size(99, 25)
        Me.Label60.TabIndex = 40
        Me.Label60.Text = "End ditch:"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label61.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label61.ForeColor = System.Drawing.Color.White
        Me.Label61.Location = New System.Drawing.Point(0, 258)
        Me.Label61.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label61.Size = New System.Drawing.Size(105, 25)
        Me.Label61.TabIndex = 36
        Me.Label61.Text = "Start ditch:"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label62.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label62.ForeColor = System.Drawing.Color.White
        Me.Label62.Location = New System.Drawing.Point(0, 194)
        Me.Label62.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label62.Size = New System.Drawing.Size(63, 25)
        Me.Label62.TabIndex = 28
        Me.Label62.Text = "In Fill:"
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label63.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label63.ForeColor = System.Drawing.Color.White
        Me.Label63.Location = New System.Drawing.Point(0, 146)
        Me.Label63.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label63.Size = New System.Drawing.Size(70, 25)
        Me.Label63.TabIndex = 23
        Me.Label63.Text = "In Cut:"
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label64.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label64.ForeColor = System.Drawing.Color.White
        Me.Label64.Location = New System.Drawing.Point(316, 114)
        Me.Label64.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label64.Size = New System.Drawing.Size(179, 32)
        Me.Label64.TabIndex = 16
        Me.Label64.Text = "From Existing G.L.:"
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label65.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label65.ForeColor = System.Drawing.Color.White
        Me.Label65.Location = New System.Drawing.Point(76, 114)
        Me.Label65.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label65.Size = New System.Drawing.Size(213, 32)
        Me.Label65.TabIndex = 22
        Me.Label65.Text = "From section's edge:"
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label66.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label66.ForeColor = System.Drawing.Color.White
        Me.Label66.Location = New System.Drawing.Point(0, 93)
        Me.Label66.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label66.Size = New System.Drawing.Size(73, 32)
        Me.Label66.TabIndex = 4
        Me.Label66.Text = "Depth"
        '
        'BwL
        '
        Me.BwL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.BwL.Controls.Add(Me.Panel15)
        Me.BwL.Controls.Add(Me.Panel14)
        Me.BwL.Controls.Add(Me.Panel18)
        Me.BwL.Controls.Add(Me.Panel22)
        Me.BwL.Controls.Add(Me.Panel20)
        Me.BwL.Controls.Add(Me.Panel13)
        Me.BwL.Controls.Add(Me.Panel12)
        Me.BwL.Controls.Add(Me.OffsL)
        Me.BwL.Controls.Add(Me.ChGrL)
        Me.BwL.Controls.Add(Me.Label77)
        Me.BwL.Controls.Add(Me.Label76)
        Me.BwL.Controls.Add(Me.Panel1)
        Me.BwL.Controls.Add(Me.Panel2)
        Me.BwL.Controls.Add(Me.Panel3)
        Me.BwL.Controls.Add(Me.DhL)
        Me.BwL.Controls.Add(Me.CmbShouldL)
        Me.BwL.Controls.Add(Me.SrLF)
        Me.BwL.Controls.Add(Me.DisLF)
        Me.BwL.Controls.Add(Me.SlLF)
        Me.BwL.Controls.Add(Me.DLF)
        Me.BwL.Controls.Add(Me.SrLC)
        Me.BwL.Controls.Add(Me.DisL1)
        Me.BwL.Controls.Add(Me.SlLC)
        Me.BwL.Controls.Add(Me.DisL)
        Me.BwL.Controls.Add(Me.DepthLF)
        Me.BwL.Controls.Add(Me.DepthLC)
        Me.BwL.Controls.Add(Me.FrSecEdL)
        Me.BwL.Controls.Add(Me.WidL)
        Me.BwL.Controls.Add(Me.LR)
        Me.BwL.Controls.Add(Me.LL)
        Me.BwL.Controls.Add(Me.ThickL)
        Me.BwL.Controls.Add(Me.HL)
        Me.BwL.Controls.Add(Me.Label25)
        Me.BwL.Controls.Add(Me.Label24)
        Me.BwL.Controls.Add(Me.Label14)
        Me.BwL.Controls.Add(Me.Label15)
        Me.BwL.Controls.Add(Me.Label18)
        Me.BwL.Controls.Add(Me.Label17)
        Me.BwL.Controls.Add(Me.Label54)
        Me.BwL.Controls.Add(Me.Label20)
        Me.BwL.Controls.Add(Me.Label29)
        Me.BwL.Controls.Add(Me.Label21)
        Me.BwL.Controls.Add(Me.Label55)
        Me.BwL.Controls.Add(Me.Label56)
        Me.BwL.Controls.Add(Me.Label22)
        Me.BwL.Controls.Add(Me.Label23)
        Me.BwL.Controls.Add(Me.Label26)
        Me.BwL.Controls.Add(Me.Label41)
        Me.BwL.Controls.Add(Me.Label42)
        Me.BwL.Controls.Add(Me.Label57)
        Me.BwL.Cursor = System.Windows.Forms.Cursors.Default
        Me.BwL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BwL.Location = New System.Drawing.Point(50, 1215)
        Me.BwL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.BwL.Name = "BwL"
        Me.BwL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BwL.Size = New System.Drawing.Size(1099, 406)
        Me.BwL.TabIndex = 78
        '
        'Panel15
        '
        Me.Panel15.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel15.Location = New System.Drawing.Point(522, 22)
        Me.Panel15.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel15.Size = New System.Drawing.Size(1, 315)
        Me.Panel15.TabIndex = 30
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel14.Location = New System.Drawing.Point(825, 102)
        Me.Panel14.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel14.Size = New System.Drawing.Size(1, 45)
        Me.Panel14.TabIndex = 15
        '
        'Panel18
        '
        Me.Panel18.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel18.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel18.Location = New System.Drawing.Point(791, 273)
        Me.Panel18.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel18.Size = New System.Drawing.Size(302, 2)
        Me.Panel18.TabIndex = 39
        '
        'Panel22
        '
        Me.Panel22.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel22.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel22.Location = New System.Drawing.Point(3, 243)
        Me.Panel22.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel22.Size = New System.Drawing.Size(516, 2)
        Me.Panel22.TabIndex = 35
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel20.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel20.Location = New System.Drawing.Point(65, 106)
        Me.Panel20.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel20.Size = New System.Drawing.Size(454, 2)
        Me.Panel20.TabIndex = 10
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel13.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel13.Location = New System.Drawing.Point(681, 180)
        Me.Panel13.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel13.Size = New System.Drawing.Size(412, 2)
        Me.Panel13.TabIndex = 26
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel12.Location = New System.Drawing.Point(646, 30)
        Me.Panel12.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel12.Size = New System.Drawing.Size(447, 2)
        Me.Panel12.TabIndex = 4
        '
        'OffsL
        '
        Me.OffsL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.OffsL.Location = New System.Drawing.Point(894, 304)
        Me.OffsL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OffsL.Name = "OffsL"
        Me.OffsL.ShortcutsEnabled = False
        Me.OffsL.Size = New System.Drawing.Size(54, 29)
        Me.OffsL.TabIndex = 43
        '
        'ChGrL
        '
        Me.ChGrL.AutoSize = True
        Me.ChGrL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ChGrL.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChGrL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChGrL.ForeColor = System.Drawing.Color.White
        Me.ChGrL.Location = New System.Drawing.Point(557, 304)
        Me.ChGrL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ChGrL.Name = "ChGrL"
        Me.ChGrL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChGrL.Size = New System.Drawing.Size(336, 29)
        Me.ChGrL.TabIndex = 42
        Me.ChGrL.Text = "Check existing G.L. slope at offset:"
        Me.ChGrL.UseVisualStyleBackColor = False
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label77.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label77.ForeColor = System.Drawing.Color.White
        Me.Label77.Location = New System.Drawing.Point(543, 258)
        Me.Label77.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label77.Size = New System.Drawing.Size(244, 25)
        Me.Label77.TabIndex = 38
        Me.Label77.Text = "Existing G.L. Natural Slope"
        '
        'Label76
        '
        Me.Label76.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label76.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label76.ForeColor = System.Drawing.Color.White
        Me.Label76.Location = New System.Drawing.Point(543, 18)
        Me.Label76.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label76.Size = New System.Drawing.Size(110, 27)
        Me.Label76.TabIndex = 3
        Me.Label76.Text = "Shoulders"
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel1.Controls.Add(Me.OptAtDesL)
        Me.Panel1.Controls.Add(Me.OptAtStL)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(104, 304)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(459, 50)
        Me.Panel1.TabIndex = 41
        Me.Panel1.TabStop = True
        '
        'OptAtDesL
        '
        Me.OptAtDesL.AutoSize = True
        Me.OptAtDesL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptAtDesL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAtDesL.ForeColor = System.Drawing.Color.White
        Me.OptAtDesL.Location = New System.Drawing.Point(0, 0)
        Me.OptAtDesL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptAtDesL.Name = "OptAtDesL"
        Me.OptAtDesL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAtDesL.Size = New System.Drawing.Size(163, 29)
        Me.OptAtDesL.TabIndex = 0
        Me.OptAtDesL.TabStop = True
        Me.OptAtDesL.Text = "At Design G.L."
        Me.OptAtDesL.UseVisualStyleBackColor = False
        '
        'OptAtStL
        '
        Me.OptAtStL.AutoSize = True
        Me.OptAtStL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptAtStL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptAtStL.ForeColor = System.Drawing.Color.White
        Me.OptAtStL.Location = New System.Drawing.Point(199, 0)
        Me.OptAtStL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptAtStL.Name = "OptAtStL"
        Me.OptAtStL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptAtStL.Size = New System.Drawing.Size(185, 29)
        Me.OptAtStL.TabIndex = 1
        Me.OptAtStL.TabStop = True
        Me.OptAtStL.Text = "At Structure level"
        Me.OptAtStL.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel2.Controls.Add(Me.OptFrStL)
        Me.Panel2.Controls.Add(Me.OptFrDesL)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel2.Location = New System.Drawing.Point(104, 258)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel2.Size = New System.Drawing.Size(412, 38)
        Me.Panel2.TabIndex = 37
        Me.Panel2.TabStop = True
        '
        'OptFrStL
        '
        Me.OptFrStL.AutoSize = True
        Me.OptFrStL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptFrStL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFrStL.ForeColor = System.Drawing.Color.White
        Me.OptFrStL.Location = New System.Drawing.Point(199, 0)
        Me.OptFrStL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptFrStL.Name = "OptFrStL"
        Me.OptFrStL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrStL.Size = New System.Drawing.Size(211, 29)
        Me.OptFrStL.TabIndex = 1
        Me.OptFrStL.TabStop = True
        Me.OptFrStL.Text = "From Structure level"
        Me.OptFrStL.UseVisualStyleBackColor = False
        '
        'OptFrDesL
        '
        Me.OptFrDesL.AutoSize = True
        Me.OptFrDesL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptFrDesL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptFrDesL.ForeColor = System.Drawing.Color.White
        Me.OptFrDesL.Location = New System.Drawing.Point(0, 0)
        Me.OptFrDesL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptFrDesL.Name = "OptFrDesL"
        Me.OptFrDesL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptFrDesL.Size = New System.Drawing.Size(189, 29)
        Me.OptFrDesL.TabIndex = 0
        Me.OptFrDesL.TabStop = True
        Me.OptFrDesL.Text = "From Design G.L."
        Me.OptFrDesL.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Panel3.Controls.Add(Me.OptEdgeL)
        Me.Panel3.Controls.Add(Me.OptSideL)
        Me.Panel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel3.Location = New System.Drawing.Point(158, 189)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel3.Size = New System.Drawing.Size(351, 42)
        Me.Panel3.TabIndex = 29
        Me.Panel3.TabStop = True
        '
        'OptEdgeL
        '
        Me.OptEdgeL.AutoSize = True
        Me.OptEdgeL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptEdgeL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptEdgeL.ForeColor = System.Drawing.Color.White
        Me.OptEdgeL.Location = New System.Drawing.Point(179, 0)
        Me.OptEdgeL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptEdgeL.Name = "OptEdgeL"
        Me.OptEdgeL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptEdgeL.Size = New System.Drawing.Size(171, 29)
        Me.OptEdgeL.TabIndex = 1
        Me.OptEdgeL.TabStop = True
        Me.OptEdgeL.Text = "From Sec.edge"
        Me.OptEdgeL.UseVisualStyleBackColor = False
        '
        'OptSideL
        '
        Me.OptSideL.AutoSize = True
        Me.OptSideL.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.OptSideL.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptSideL.ForeColor = System.Drawing.Color.White
        Me.OptSideL.Location = New System.Drawing.Point(0, 0)
        Me.OptSideL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.OptSideL.Name = "OptSideL"
        Me.OptSideL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptSideL.Size = New System.Drawing.Size(173, 29)
        Me.OptSideL.TabIndex = 0
        Me.OptSideL.TabStop = True
        Me.OptSideL.Text = "From Side-stick"
        Me.OptSideL.UseVisualStyleBackColor = False
        '
        'DhL
        '
        Me.DhL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DhL.Location = New System.Drawing.Point(1031, 304)
        Me.DhL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DhL.Name = "DhL"
        Me.DhL.ShortcutsEnabled = False
        Me.DhL.Size = New System.Drawing.Size(54, 29)
        Me.DhL.TabIndex = 45
        '
        'CmbShouldL
        '
        Me.CmbShouldL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CmbShouldL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbShouldL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbShouldL.Items.AddRange(New Object() {"Shoulders in Cut", "Shoulders in Fill"})
        Me.CmbShouldL.Location = New System.Drawing.Point(557, 56)
        Me.CmbShouldL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.CmbShouldL.Name = "CmbShouldL"
        Me.CmbShouldL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbShouldL.Size = New System.Drawing.Size(190, 32)
        Me.CmbShouldL.TabIndex = 8
        Me.CmbShouldL.Text = "Shoulders in Cut"
        '
        'SrLF
        '
        Me.SrLF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SrLF.Location = New System.Drawing.Point(874, 363)
        Me.SrLF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SrLF.Name = "SrLF"
        Me.SrLF.ShortcutsEnabled = False
        Me.SrLF.Size = New System.Drawing.Size(54, 29)
        Me.SrLF.TabIndex = 49
        Me.SrLF.Visible = False
        '
        'DisLF
        '
        Me.DisLF.Location = New System.Drawing.Point(628, 362)
        Me.DisLF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisLF.Name = "DisLF"
        Me.DisLF.Size = New System.Drawing.Size(54, 29)
        Me.DisLF.TabIndex = 46
        Me.DisLF.Visible = False
        '
        'SlLF
        '
        Me.SlLF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SlLF.Location = New System.Drawing.Point(719, 362)
        Me.SlLF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SlLF.Name = "SlLF"
        Me.SlLF.ShortcutsEnabled = False
        Me.SlLF.Size = New System.Drawing.Size(54, 29)
        Me.SlLF.TabIndex = 47
        Me.SlLF.Visible = False
        '
        'DLF
        '
        Me.DLF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DLF.Location = New System.Drawing.Point(796, 362)
        Me.DLF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DLF.Name = "DLF"
        Me.DLF.ShortcutsEnabled = False
        Me.DLF.Size = New System.Drawing.Size(54, 29)
        Me.DLF.TabIndex = 48
        Me.DLF.Visible = False
        '
        'SrLC
        '
        Me.SrLC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SrLC.Location = New System.Drawing.Point(1031, 108)
        Me.SrLC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SrLC.Name = "SrLC"
        Me.SrLC.ShortcutsEnabled = False
        Me.SrLC.Size = New System.Drawing.Size(54, 29)
        Me.SrLC.TabIndex = 19
        '
        'DisL1
        '
        Me.DisL1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DisL1.Location = New System.Drawing.Point(914, 108)
        Me.DisL1.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisL1.Name = "DisL1"
        Me.DisL1.ShortcutsEnabled = False
        Me.DisL1.Size = New System.Drawing.Size(54, 29)
        Me.DisL1.TabIndex = 16
        '
        'SlLC
        '
        Me.SlLC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SlLC.Location = New System.Drawing.Point(763, 108)
        Me.SlLC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.SlLC.Name = "SlLC"
        Me.SlLC.ShortcutsEnabled = False
        Me.SlLC.Size = New System.Drawing.Size(54, 29)
        Me.SlLC.TabIndex = 14
        '
        'DisL
        '
        Me.DisL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DisL.Location = New System.Drawing.Point(649, 108)
        Me.DisL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DisL.Name = "DisL"
        Me.DisL.ShortcutsEnabled = False
        Me.DisL.Size = New System.Drawing.Size(54, 29)
        Me.DisL.TabIndex = 11
        '
        'DepthLF
        '
        Me.DepthLF.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DepthLF.Location = New System.Drawing.Point(69, 190)
        Me.DepthLF.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DepthLF.Name = "DepthLF"
        Me.DepthLF.ShortcutsEnabled = False
        Me.DepthLF.Size = New System.Drawing.Size(74, 29)
        Me.DepthLF.TabIndex = 28
        '
        'DepthLC
        '
        Me.DepthLC.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DepthLC.Location = New System.Drawing.Point(316, 146)
        Me.DepthLC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.DepthLC.Name = "DepthLC"
        Me.DepthLC.ShortcutsEnabled = False
        Me.DepthLC.Size = New System.Drawing.Size(184, 29)
        Me.DepthLC.TabIndex = 24
        '
        'FrSecEdL
        '
        Me.FrSecEdL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.FrSecEdL.Location = New System.Drawing.Point(69, 146)
        Me.FrSecEdL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.FrSecEdL.Name = "FrSecEdL"
        Me.FrSecEdL.ShortcutsEnabled = False
        Me.FrSecEdL.Size = New System.Drawing.Size(184, 29)
        Me.FrSecEdL.TabIndex = 23
        '
        'WidL
        '
        Me.WidL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WidL.Location = New System.Drawing.Point(381, 48)
        Me.WidL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.WidL.Name = "WidL"
        Me.WidL.ShortcutsEnabled = False
        Me.WidL.Size = New System.Drawing.Size(120, 29)
        Me.WidL.TabIndex = 7
        '
        'LR
        '
        Me.LR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LR.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.LR.Location = New System.Drawing.Point(227, 48)
        Me.LR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.LR.Name = "LR"
        Me.LR.ShortcutsEnabled = False
        Me.LR.Size = New System.Drawing.Size(120, 28)
        Me.LR.TabIndex = 6
        '
        'LL
        '
        Me.LL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LL.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.LL.Location = New System.Drawing.Point(69, 48)
        Me.LL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.LL.Name = "LL"
        Me.LL.ShortcutsEnabled = False
        Me.LL.Size = New System.Drawing.Size(120, 28)
        Me.LL.TabIndex = 5
        '
        'ThickL
        '
        Me.ThickL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ThickL.Location = New System.Drawing.Point(681, 204)
        Me.ThickL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ThickL.Name = "ThickL"
        Me.ThickL.ShortcutsEnabled = False
        Me.ThickL.Size = New System.Drawing.Size(80, 29)
        Me.ThickL.TabIndex = 32
        '
        'HL
        '
        Me.HL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.HL.Location = New System.Drawing.Point(912, 204)
        Me.HL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.HL.Name = "HL"
        Me.HL.ShortcutsEnabled = False
        Me.HL.Size = New System.Drawing.Size(80, 29)
        Me.HL.TabIndex = 34
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(839, 207)
        Me.Label25.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(74, 25)
        Me.Label25.TabIndex = 33
        Me.Label25.Text = "Height:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.White
        Me.Label24.Location = New System.Drawing.Point(557, 207)
        Me.Label24.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(108, 25)
        Me.Label24.TabIndex = 31
        Me.Label24.Text = "Thickness:"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(543, 166)
        Me.Label14.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(147, 27)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Wall thickness"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(557, 111)
        Me.Label15.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(96, 25)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "L : Width:"
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label54.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label54.ForeColor = System.Drawing.Color.White
        Me.Label54.Location = New System.Drawing.Point(378, 18)
        Me.Label54.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label54.Size = New System.Drawing.Size(133, 24)
        Me.Label54.TabIndex = 2
        Me.Label54.Text = "Bottom width:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(956, 308)
        Me.Label20.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(70, 25)
        Me.Label20.TabIndex = 44
        Me.Label20.Text = "on dH:"
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.White
        Me.Label29.Location = New System.Drawing.Point(0, 93)
        Me.Label29.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(87, 27)
        Me.Label29.TabIndex = 9
        Me.Label29.Text = "Depth"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(69, 117)
        Me.Label21.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(192, 32)
        Me.Label21.TabIndex = 20
        Me.Label21.Text = "From section's edge:"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label55.ForeColor = System.Drawing.Color.White
        Me.Label55.Location = New System.Drawing.Point(0, 146)
        Me.Label55.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label55.Size = New System.Drawing.Size(70, 25)
        Me.Label55.TabIndex = 22
        Me.Label55.Text = "In Cut:"
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label56.ForeColor = System.Drawing.Color.White
        Me.Label56.Location = New System.Drawing.Point(316, 117)
        Me.Label56.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(177, 32)
        Me.Label56.TabIndex = 21
        Me.Label56.Text = "From Existing G.L.:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(0, 194)
        Me.Label22.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(63, 25)
        Me.Label22.TabIndex = 27
        Me.Label22.Text = "In Fill:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(0, 258)
        Me.Label23.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(105, 25)
        Me.Label23.TabIndex = 36
        Me.Label23.Text = "Start ditch:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(0, 304)
        Me.Label26.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(99, 25)
        Me.Label26.TabIndex = 40
        Me.Label26.Text = "End ditch:"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.Color.White
        Me.Label41.Location = New System.Drawing.Point(708, 111)
        Me.Label41.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(59, 25)
        Me.Label41.TabIndex = 13
        Me.Label41.Text = "Sl.%:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.ForeColor = System.Drawing.Color.White
        Me.Label42.Location = New System.Drawing.Point(832, 111)
        Me.Label42.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(88, 25)
        Me.Label42.TabIndex = 17
        Me.Label42.Text = "R:Width:"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label57.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label57.ForeColor = System.Drawing.Color.White
        Me.Label57.Location = New System.Drawing.Point(976, 111)
        Me.Label57.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label57.Size = New System.Drawing.Size(59, 25)
        Me.Label57.TabIndex = 18
        Me.Label57.Text = "Sl.%:"
        '
        'cmbInsertLayersL
        '
        Me.cmbInsertLayersL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmbInsertLayersL.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbInsertLayersL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInsertLayersL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbInsertLayersL.Location = New System.Drawing.Point(22, 1006)
        Me.cmbInsertLayersL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.cmbInsertLayersL.Name = "cmbInsertLayersL"
        Me.cmbInsertLayersL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbInsertLayersL.Size = New System.Drawing.Size(212, 32)
        Me.cmbInsertLayersL.TabIndex = 66
        Me.cmbInsertLayersL.Visible = False
        '
        'cmbInsertLayersR
        '
        Me.cmbInsertLayersR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmbInsertLayersR.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbInsertLayersR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInsertLayersR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbInsertLayersR.Location = New System.Drawing.Point(22, 1059)
        Me.cmbInsertLayersR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.cmbInsertLayersR.Name = "cmbInsertLayersR"
        Me.cmbInsertLayersR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbInsertLayersR.Size = New System.Drawing.Size(213, 32)
        Me.cmbInsertLayersR.TabIndex = 68
        Me.cmbInsertLayersR.Visible = False
        '
        'ColorLayerL
        '
        Me.ColorLayerL.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ColorLayerL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorLayerL.Cursor = System.Windows.Forms.Cursors.Default
        Me.ColorLayerL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ColorLayerL.Location = New System.Drawing.Point(1116, 950)
        Me.ColorLayerL.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ColorLayerL.Name = "ColorLayerL"
        Me.ColorLayerL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColorLayerL.Size = New System.Drawing.Size(30, 29)
        Me.ColorLayerL.TabIndex = 190
        Me.ColorLayerL.TabStop = False
        '
        'ColorLayerR
        '
        Me.ColorLayerR.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ColorLayerR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ColorLayerR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ColorLayerR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ColorLayerR.Location = New System.Drawing.Point(1232, 933)
        Me.ColorLayerR.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.ColorLayerR.Name = "ColorLayerR"
        Me.ColorLayerR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColorLayerR.Size = New System.Drawing.Size(30, 29)
        Me.ColorLayerR.TabIndex = 191
        Me.ColorLayerR.TabStop = False
        '
        'Left8
        '
        Me.Left8.AutoSize = True
        Me.Left8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Left8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Left8.ForeColor = System.Drawing.Color.White
        Me.Left8.Location = New System.Drawing.Point(500, 584)
        Me.Left8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Left8.Name = "Left8"
        Me.Left8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Left8.Size = New System.Drawing.Size(44, 25)
        Me.Left8.TabIndex = 38
        Me.Left8.Text = "Left"
        '
        'Right8
        '
        Me.Right8.AutoSize = True
        Me.Right8.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Right8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Right8.ForeColor = System.Drawing.Color.White
        Me.Right8.Location = New System.Drawing.Point(491, 627)
        Me.Right8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Right8.Name = "Right8"
        Me.Right8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Right8.Size = New System.Drawing.Size(56, 25)
        Me.Right8.TabIndex = 43
        Me.Right8.Text = "Right"
        '
        'imlToolbarIcons4
        '
        Me.imlToolbarIcons4.Enabled = True
        Me.imlToolbarIcons4.Location = New System.Drawing.Point(1229, 78)
        Me.imlToolbarIcons4.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.imlToolbarIcons4.Name = "imlToolbarIcons4"
        Me.imlToolbarIcons4.OcxState = CType(resources.GetObject("imlToolbarIcons4.OcxState"), System.Windows.Forms.AxHost.State)
        Me.imlToolbarIcons4.Size = New System.Drawing.Size(24, 24)
        Me.imlToolbarIcons4.TabIndex = 4
        '
        'Pavement
        '
        Me.Pavement.AddRow = True
    End Sub
#End Region
End Class

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The designer body: creates the controls the other pieces declare and wire (Handles), placed
    ''' top to bottom at plain positions. Roads view uses the upper part; walls view shows frWallsList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TimerRoadList = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.Text = "Roads Vertical Alignment"
        Me.Name = "VerticalAlignmentListA"
        Me.ClientSize = New System.Drawing.Size(290, 640)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.AutoScroll = True

        ' road, view (Sel3) and slope mode
        Me.Label1 = Lbl(Me, "Label1", "Road", 4, 8, 44)
        Me.Roadselect = Cmb(Me, "Roadselect", 50, 4, 232)
        Me.Sel3 = Cmb(Me, "Sel3", 50, 30, 232)
        Me.Sel3.Items.AddRange(New Object() {"Center Line", "Right Side", "Left Side", "Utilities"})
        Me.Label2 = Lbl(Me, "Label2", "Slopes", 4, 58, 44)
        Me.Acc = Rad(Me, "Acc", "Accurate", 50, 56, 110)
        Me.BySec = Rad(Me, "BySec", "By sections", 165, 56, 115)

        ' alternatives
        Me.FrAlt = Pnl(Me, "FrAlt", 0, 80, 290, 52)
        Me.Label7 = Lbl(Me.FrAlt, "Label7", "Alternatives", 4, 2, 120)
        Me.templist = New System.Windows.Forms.ListBox() With {.Name = "templist", .Visible = False}
        Me.FrAlt.Controls.Add(Me.templist)
        Me.newbutton = Btn("newbutton", "New alternative")
        Me.Autobutton = Btn("Autobutton", "Automatic alternative")
        Me.copybutton = Btn("copybutton", "Copy")
        Me.pastebutton = Btn("pastebutton", "Paste")
        Me.setcenterline = Btn("setcenterline", "Set as center line")
        Me.erasebutton = Btn("erasebutton", "Erase alternative")
        Me.deleteall = Btn("deleteall", "Delete all alternatives")
        Me.ToolAlt = Bar(Me.FrAlt, "ToolAlt", 20, Me.newbutton, Me.Autobutton, Me.copybutton, Me.pastebutton, Me.setcenterline, Me.erasebutton, Me.deleteall)

        ' include ditches (Include1) and the gas frame share the place under FrAlt
        Me.Include1 = Pnl(Me, "Include1", 8, 134, 280, 24)
        Me.IncludeDL = Chk(Me.Include1, "IncludeDL", "Include left ditch", 0, 2, 135)
        Me.IncludeDR = Chk(Me.Include1, "IncludeDR", "Include right ditch", 138, 2, 140)
        Me.GasFrame = Pnl(Me, "GasFrame", 8, 134, 280, 24)
        Me.GasFrame.Visible = False
        Me.Label9 = Lbl(Me.GasFrame, "Label9", "Bends", 0, 4, 50)
        Me.Gas3d = Rad(Me.GasFrame, "Gas3d", "3D", 55, 2, 80)
        Me.GasVert = Rad(Me.GasFrame, "GasVert", "Vertical", 140, 2, 100)

        ' file and profile tools
        Me.Panel1 = Pnl(Me, "Panel1", 0, 160, 290, 30)
        Me.Loadfrom_button = Btn("Loadfrom_button", "Load from")
        Me.Saveas_button = Btn("Saveas_button", "Save as")
        Me.Erase_button = Btn("Erase_button", "Erase edges data")
        Me.GOffset = Btn("GOffset", "Offsets ground lines")
        Me.LocateReport = Btn("LocateReport", "Locate report")
        Me.Statusbutton = Btn("Statusbutton", "Options")
        Me.RoadEdges = Btn("RoadEdges", "Road edges")
        Me.Util = Btn("Util", "Utilities")
        Me.Toolbar1 = Bar(Me.Panel1, "Toolbar1", 0, Me.Loadfrom_button, Me.Saveas_button, Me.Erase_button, Me.GOffset, Me.LocateReport, Me.Statusbutton, Me.RoadEdges, Me.Util)

        ' edge distances (side views)
        Me.Frame1 = Pnl(Me, "Frame1", 0, 192, 290, 26)
        Me.La3 = Lbl(Me.Frame1, "La3", "Left edge", 4, 5, 70)
        Me.LeftE = Txt(Me.Frame1, "LeftE", 76, 2, 60)
        Me.La4 = Lbl(Me.Frame1, "La4", "Right edge", 146, 5, 70)
        Me.RightE = Txt(Me.Frame1, "RightE", 218, 2, 60)

        ' range and factor
        Me.Frame2 = Pnl(Me, "Frame2", 0, 220, 290, 26)
        Me.Label3 = Lbl(Me.Frame2, "Label3", "From", 4, 5, 36)
        Me.From1 = Txt(Me.Frame2, "From1", 40, 2, 60)
        Me.Label4 = Lbl(Me.Frame2, "Label4", "To", 104, 5, 24)
        Me.To1 = Txt(Me.Frame2, "To1", 128, 2, 60)
        Me.Label5 = Lbl(Me.Frame2, "Label5", "Factor", 192, 5, 44)
        Me.Fact = Txt(Me.Frame2, "Fact", 236, 2, 46)

        ' scales and datum
        Me.Frame5 = Pnl(Me, "Frame5", 0, 248, 290, 78)
        Me.Long11 = Lbl(Me.Frame5, "Long11", "Horizontal scale", 4, 5, 110)
        Me.Long1 = Txt(Me.Frame5, "Long1", 118, 2, 60)
        Me.Height55 = Lbl(Me.Frame5, "Height55", "Vertical scale", 4, 29, 110)
        Me.Height5 = Txt(Me.Frame5, "Height5", 118, 26, 60)
        Me.UlockDatum = Chk(Me.Frame5, "UlockDatum", "Datum", 4, 52, 110)
        Me.txtMinDatum = Txt(Me.Frame5, "txtMinDatum", 118, 50, 60)
        Me.Label6 = Lbl(Me.Frame5, "Label6", "Length", 186, 5, 50)
        Me.Dist1 = Lbl(Me.Frame5, "Dist1", "", 186, 29, 96)

        ' offset profiles
        Me.Frame3 = Pnl(Me, "Frame3", 0, 328, 290, 52)
        Me.Check1 = Chk(Me.Frame3, "Check1", "Left offset", 4, 2, 110)
        Me.Lef1 = Txt(Me.Frame3, "Lef1", 118, 2, 60)
        Me.Check2 = Chk(Me.Frame3, "Check2", "Right offset", 4, 27, 110)
        Me.Ret1 = Txt(Me.Frame3, "Ret1", 118, 26, 60)

        ' super elevation minimum slopes
        Me.FrSlopes = Pnl(Me, "FrSlopes", 0, 382, 290, 50)
        Me.SuperElev = Chk(Me.FrSlopes, "SuperElev", "Super elevation", 4, 2, 200)
        Me.left_Renamed = Lbl(Me.FrSlopes, "left_Renamed", "Left", 4, 29, 36)
        Me.LeftSl = Cmb(Me.FrSlopes, "LeftSl", 40, 25, 90)
        Me.Label8 = Lbl(Me.FrSlopes, "Label8", "Right", 140, 29, 40)
        Me.RightSl = Cmb(Me.FrSlopes, "RightSl", 182, 25, 90)
        For i As Integer = 1 To 18
            Me.LeftSl.Items.Add(CStr(i))
            Me.RightSl.Items.Add(CStr(i))
        Next

        ' apply / close
        Me.Panel2 = Pnl(Me, "Panel2", 0, 436, 290, 32)
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "Apply", .Location = New System.Drawing.Point(60, 3), .Size = New System.Drawing.Size(80, 26)}
        Me.exitbutton = New System.Windows.Forms.Button() With {.Name = "exitbutton", .Text = "Close", .Location = New System.Drawing.Point(150, 3), .Size = New System.Drawing.Size(80, 26)}
        Me.Panel2.Controls.Add(Me.okbutton)
        Me.Panel2.Controls.Add(Me.exitbutton)

        ' walls view
        Me.frWallsList = Pnl(Me, "frWallsList", 0, 0, 290, 300)
        Me.frWallsList.Visible = False
        Me.Init = Btn("Init", "Initial wall data")
        Me.Update1 = Btn("Update1", "Update wall")
        Me.PickStation = Btn("PickStation", "Pick station")
        Me.Optionsb = Btn("Options", "Options")
        Me.GetHeight = Btn("GetHeight", "Get height")
        Me.toolbarWallVert = Bar(Me.frWallsList, "toolbarWallVert", 0, Me.Update1, Me.Init, Me.PickStation, Me.Optionsb, Me.GetHeight)
        Me.lblWall = Lbl(Me.frWallsList, "lblWall", "Wall", 4, 36, 60)
        Me.cmbWallSelect = Cmb(Me.frWallsList, "cmbWallSelect", 70, 32, 210)
        Me.Frame4 = Pnl(Me.frWallsList, "Frame4", 0, 58, 290, 150)
        Me.lblTotalRange = Lbl(Me.Frame4, "lblTotalRange", "Wall length", 4, 5, 100)
        Me.lblTotal = Lbl(Me.Frame4, "lblTotal", "", 110, 5, 80)
        Me.lblFrom = Lbl(Me.Frame4, "lblFrom", "From", 4, 29, 100)
        Me.rtxtFrom = Txt(Me.Frame4, "rtxtFrom", 110, 26, 80)
        Me.lblTo = Lbl(Me.Frame4, "lblTo", "To", 4, 53, 100)
        Me.rtxtTo = Txt(Me.Frame4, "rtxtTo", 110, 50, 80)
        Me.lblLength = Lbl(Me.Frame4, "lblLength", "Length scale", 4, 77, 100)
        Me.rtxtLength = Txt(Me.Frame4, "rtxtLength", 110, 74, 80)
        Me.lblHeight = Lbl(Me.Frame4, "lblHeight", "Height scale", 4, 101, 100)
        Me.rtxtHeight = Txt(Me.Frame4, "rtxtHeight", 110, 98, 80)
        Me.chbUnlockWallDatum = Chk(Me.Frame4, "chbUnlockWallDatum", "Datum", 4, 124, 100)
        Me.frView = Pnl(Me.frWallsList, "frView", 0, 210, 290, 26)
        Me.txtView = Txt(Me.frView, "txtView", 4, 2, 276)
        Me.txtView.ReadOnly = True
        Me.btnApplyWall = New System.Windows.Forms.Button() With {.Name = "btnApplyWall", .Text = "Apply", .Location = New System.Drawing.Point(60, 244), .Size = New System.Drawing.Size(80, 26)}
        Me.btnCloseWall = New System.Windows.Forms.Button() With {.Name = "btnCloseWall", .Text = "Close", .Location = New System.Drawing.Point(150, 244), .Size = New System.Drawing.Size(80, 26)}
        Me.frWallsList.Controls.Add(Me.btnApplyWall)
        Me.frWallsList.Controls.Add(Me.btnCloseWall)
        Me.frWallsList.BringToFront()
        Me.ResumeLayout(False)
    End Sub

    Private Shared Function Pnl(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As System.Windows.Forms.Panel
        Pnl = New System.Windows.Forms.Panel() With {.Name = n, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, h)}
        p.Controls.Add(Pnl)
    End Function
    Private Shared Function Lbl(ByVal p As Control, ByVal n As String, ByVal t As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As System.Windows.Forms.Label
        Lbl = New System.Windows.Forms.Label() With {.Name = n, .Text = t, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, 17)}
        p.Controls.Add(Lbl)
    End Function
    Private Shared Function Txt(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As ExtensionsUI.TextBoxEx
        Txt = New ExtensionsUI.TextBoxEx() With {.Name = n, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, 20)}
        p.Controls.Add(Txt)
    End Function
    Private Shared Function Cmb(ByVal p As Control, ByVal n As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As System.Windows.Forms.ComboBox
        Cmb = New System.Windows.Forms.ComboBox() With {.Name = n, .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, 21)}
        p.Controls.Add(Cmb)
    End Function
    Private Shared Function Chk(ByVal p As Control, ByVal n As String, ByVal t As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As System.Windows.Forms.CheckBox
        Chk = New System.Windows.Forms.CheckBox() With {.Name = n, .Text = t, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, 20)}
        p.Controls.Add(Chk)
    End Function
    Private Shared Function Rad(ByVal p As Control, ByVal n As String, ByVal t As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As System.Windows.Forms.RadioButton
        Rad = New System.Windows.Forms.RadioButton() With {.Name = n, .Text = t, .Location = New System.Drawing.Point(x, y), .Size = New System.Drawing.Size(w, 20)}
        p.Controls.Add(Rad)
    End Function
    Private Shared Function Btn(ByVal n As String, ByVal t As String) As System.Windows.Forms.ToolStripButton
        Return New System.Windows.Forms.ToolStripButton() With {.Name = n, .Text = t, .ToolTipText = t, .DisplayStyle = ToolStripItemDisplayStyle.Text}
    End Function
    Private Shared Function Bar(ByVal p As Control, ByVal n As String, ByVal y As Integer, ByVal ParamArray items() As System.Windows.Forms.ToolStripItem) As ExtensionsUI.ToolStripEx
        Bar = New ExtensionsUI.ToolStripEx() With {.Name = n, .Dock = DockStyle.None, .GripStyle = ToolStripGripStyle.Hidden, .Location = New System.Drawing.Point(0, y), .LayoutStyle = ToolStripLayoutStyle.Flow, .Size = New System.Drawing.Size(290, 26)}
        Bar.Items.AddRange(items)
        p.Controls.Add(Bar)
    End Function
End Class

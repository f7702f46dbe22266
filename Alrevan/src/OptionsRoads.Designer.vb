<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsRoads
    Inherits System.Windows.Forms.Form

    Friend frRoadsCoord, frRoadsVertical, frRoadsCrossSections, frRoadsEarthWorks, Picture16, Frame6, Frame8, FramePrecision, FrameAngleDisplay As FlowLayoutPanel
    ' Coordinates computations
    Friend ScalesRoadsCoor As ComboBox
    Friend optFormat1, optFormat2, optFormat3, Acc3, ACC2 As RadioButton
    ' Vertical alignment
    Friend Vertical1, Horz1, Kfactor, mfactor, knone, opscaF1, opscaF2, opscaF3, OpscaF4, OptMinute, OptSecond, OptAbove, OptAllAngles As RadioButton
    Friend WithEvents opt2Ver, opt3Ver As RadioButton
    Friend WithEvents optSRoads As CheckBox
    Friend optSREvelavion, AddCutFill, chbGasShowEdges As CheckBox
    Friend rtxtRangeSR, GasIndexE, GasIndexC, GasIndexH As TextBox
    Friend MaxSlope As ComboBox
    Friend GasTitle, Label2, Label3, Label4, Text7, Text8 As Label
    ' Cross sections
    Friend List1, List2 As CheckedListBox
    Friend RichR1, RichL1, Layer, Mindepth, Maxdepth, MinmAX, txtMinIntervalOffset, Interval20, txtStructureElevationScale, txtStructureDesignElevationScale As TextBox
    Friend Toolbar1, Toolbar2, Toolbar3 As ToolStrip
    Friend Ch, Cl, DesignOnlySegments, ckbAddEarth, ch1, Ch2, Ch3, EnableGuardRails, chbDevoteExist, ckShowLayers, Cmbsub, DisplayAllData, Part1 As CheckBox
    Friend WithEvents Bylayer As CheckBox
    Friend OptElevation, OptdH, OptEarthworks, CloseEx, CloseSt, addto, notadd, Exi, Struc, Estruc As RadioButton
    Friend WithEvents OptDesign, opt2CS, opt3CS As RadioButton
    Friend lstLayers As CheckedListBox
    ' Earthworks
    Friend DesinOp, ExistLayer As RadioButton
    Friend cmbLayerStrip As ComboBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ScalesRoadsCoor = OptScales()
        optFormat1 = OptRadio("Format 1")
        optFormat2 = OptRadio("Format 2")
        optFormat3 = OptRadio("Format 3")
        ACC2 = OptRadio("0.00")
        Acc3 = OptRadio("0.000")
        frRoadsCoord = OptFrame(OptRow("Scale:", ScalesRoadsCoor), OptGroup("Report", optFormat1, optFormat2, optFormat3), OptGroup("Accuracy", ACC2, Acc3))

        Horz1 = OptRadio("Horizontal texts")
        Vertical1 = OptRadio("Vertical texts")
        Kfactor = OptRadio("K factor")
        mfactor = OptRadio("M factor")
        knone = OptRadio("None")
        Picture16 = OptGroup("Curve factor", Kfactor, mfactor, knone)
        opscaF1 = OptRadio("Slope format 1")
        opscaF2 = OptRadio("Slope format 2")
        opscaF3 = OptRadio("Slope format 3")
        OpscaF4 = OptRadio("Slope format 4")
        optSRoads = OptChk("Nearby roads")
        optSREvelavion = OptChk("Nearby roads' elevations")
        rtxtRangeSR = OptTxt()
        MaxSlope = OptCmb("8", "10", "12")
        opt2Ver = OptRadio("0.00")
        opt3Ver = OptRadio("0.000")
        AddCutFill = OptChk("Cut and fill heights")
        GasTitle = OptLbl("Gas")
        Label2 = OptLbl("E:")
        Label3 = OptLbl("C:")
        Label4 = OptLbl("H:")
        GasIndexE = OptTxt()
        GasIndexC = OptTxt()
        GasIndexH = OptTxt()
        Frame6 = OptGroup("", GasTitle, OptRow(Label2, GasIndexE), OptRow(Label3, GasIndexC), OptRow(Label4, GasIndexH))
        chbGasShowEdges = OptChk("Show the edges")
        Text7 = OptLbl("Angle precision")
        OptMinute = OptRadio("Minutes")
        OptSecond = OptRadio("Seconds")
        FramePrecision = OptGroup("", Text7, OptMinute, OptSecond)
        Text8 = OptLbl("Angles shown")
        OptAbove = OptRadio("Above the limit")
        OptAllAngles = OptRadio("All angles")
        FrameAngleDisplay = OptGroup("", Text8, OptAbove, OptAllAngles)
        Frame8 = OptGroup("", chbGasShowEdges, FramePrecision, FrameAngleDisplay)
        frRoadsVertical = OptFrame(OptGroup("", Horz1, Vertical1), Picture16, OptGroup("", opscaF1, opscaF2, opscaF3, OpscaF4), optSRoads, optSREvelavion,
            OptRow("Nearby roads range:", rtxtRangeSR), OptRow("Maximum slope ruler:", MaxSlope), OptGroup("Precision", opt2Ver, opt3Ver), AddCutFill, Frame6, Frame8)

        List1 = New CheckedListBox With {.Height = 200}
        List1.Items.AddRange(New Object() {"Item 1", "Item 2", "Item 3", "Item 4", "Item 5", "Item 6", "Item 7", "Item 8", "Item 9", "Item 10", "Item 11"})
        List2 = New CheckedListBox With {.Height = 180}
        List2.Items.AddRange(New Object() {"Item 1", "Item 2", "Item 3", "Item 4", "Item 5", "Item 6", "Item 7", "Item 8", "Item 9", "Item 10"})
        RichR1 = OptTxt()
        RichL1 = OptTxt()
        Layer = OptTxt()
        ' Each strip is the caption of the field beside it, greyed with it.
        Toolbar1 = New ToolStrip(New ToolStripLabel("Right"), New ToolStripLabel("range:")) With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None}
        Toolbar2 = New ToolStrip(New ToolStripLabel("Left"), New ToolStripLabel("range:")) With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None}
        Toolbar3 = New ToolStrip(New ToolStripLabel("Layer"), New ToolStripLabel("name:")) With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None}
        Ch = OptChk("Edges")
        Cl = OptChk("Center")
        Bylayer = OptChk("By layer")
        Mindepth = OptTxt()
        Maxdepth = OptTxt()
        OptElevation = OptRadio("Elevations")
        OptdH = OptRadio("Height differences")
        MinmAX = OptTxt()
        DesignOnlySegments = OptChk("Design segments only")
        OptDesign = OptRadio("Design")
        OptEarthworks = OptRadio("Earthworks")
        ckbAddEarth = OptChk("Add earthworks to the fill")
        ch1 = OptChk("Table 1")
        Ch2 = OptChk("Table 2")
        Ch3 = OptChk("Table 3")
        CloseEx = OptRadio("Close the design to the existing ground")
        CloseSt = OptRadio("Close the design to the structure")
        EnableGuardRails = OptChk("Guard rails")
        chbDevoteExist = OptChk("Existing ground slope")
        txtMinIntervalOffset = OptTxt()
        ckShowLayers = OptChk("Show layers")
        lstLayers = New CheckedListBox With {.Height = 120}
        Cmbsub = OptChk("Sub layers")
        addto = OptRadio("Add to the layers")
        notadd = OptRadio("Don't add")
        Interval20 = OptTxt()
        Part1 = OptChk("Partial sections")
        DisplayAllData = OptChk("Display all data")
        txtStructureElevationScale = OptTxt()
        txtStructureDesignElevationScale = OptTxt()
        opt2CS = OptRadio("0.00")
        opt3CS = OptRadio("0.000")
        frRoadsCrossSections = OptFrame(OptGroup("Data", List1), OptGroup("Table", List2), OptRow(Toolbar1, RichR1), OptRow(Toolbar2, RichL1), Ch, Cl, Bylayer, OptRow(Toolbar3, Layer),
            OptRow("Minimum depth:", Mindepth), OptRow("Maximum depth:", Maxdepth), OptGroup("", OptElevation, OptdH), OptRow("Relate:", MinmAX),
            DesignOnlySegments, OptGroup("", OptDesign, OptEarthworks), ckbAddEarth, ch1, Ch2, Ch3, OptGroup("", CloseEx, CloseSt), EnableGuardRails,
            chbDevoteExist, OptRow("Minimum interval between offsets:", txtMinIntervalOffset), ckShowLayers, lstLayers, Cmbsub, OptGroup("", addto, notadd),
            OptRow("Sections interval:", Interval20), Part1, DisplayAllData, OptRow("Structure elevations scale:", txtStructureElevationScale),
            OptRow("Structure design elevations scale:", txtStructureDesignElevationScale), OptGroup("Precision", opt2CS, opt3CS))

        DesinOp = OptRadio("Stripping from the design")
        ExistLayer = OptRadio("Stripping from a layer")
        cmbLayerStrip = OptCmb()
        Exi = OptRadio("Existing")
        Struc = OptRadio("Structure")
        Estruc = OptRadio("Existing and structure")
        frRoadsEarthWorks = OptFrame(OptGroup("", DesinOp, ExistLayer), OptRow("Layer:", cmbLayerStrip), OptGroup("Report", Exi, Struc, Estruc))

        Controls.AddRange(New Control() {frRoadsCoord, frRoadsVertical, frRoadsCrossSections, frRoadsEarthWorks})
        Name = "OptionsRoads"
    End Sub
End Class

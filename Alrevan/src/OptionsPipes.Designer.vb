<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsPipes
    Inherits System.Windows.Forms.Form

    Friend FramePipesLayout, FramePipesCrossings, FramePipesSections, PipeDisplayPic, panelManholesProfile, panelSlopePrecision, panelWater As FlowLayoutPanel
    ' Layout
    Friend Pipescombo As ComboBox
    Friend countboxPipes, plwidth As TextBox
    Friend Label61, Label47 As Label
    Friend StandP, optRound1, optPrecisionHoriz1, optPrecisionHoriz2 As RadioButton
    Friend WithEvents BlockP, optRectangle1 As RadioButton
    Friend DisplayAngle, ShowType, chbLayoutForceAllData, chbUsePrefix, chbName, chbTurn, chbCoorX, chbCoorY, chbAngle, chbStation As CheckBox
    ' Crossings
    Friend chbScanLimitaiton As CheckBox
    Friend txtScanLimitaitonValue As TextBox
    ' Sections
    Friend Text1, Text2, Text3, txtMinDistBetValve, txtMaxDistBetValve, txtDisplayBreaksDesignGL As TextBox
    Friend Combo1 As ComboBox
    Friend cbShowCrossStation, cbShowCrossType, cbShowCrossDiameter, cbShowCrossIL, cbCrossingPipe, DisplayExist, chbForceAllData As CheckBox
    Friend chbAirValve, checkFlags, ChRapture, CheckDrop, checkcrossing, chbDisplayBreaksDesignGL As CheckBox
    Friend optPrecision1, optPrecision2 As RadioButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Pipescombo = OptScales()
        countboxPipes = OptTxt()
        Label61 = OptLbl("Pipe data:")
        StandP = OptRadio("Texts")
        BlockP = OptRadio("Block")
        DisplayAngle = OptChk("Angle")
        PipeDisplayPic = OptGroup("", StandP, BlockP, DisplayAngle)
        optRound1 = OptRadio("Round manholes")
        optRectangle1 = OptRadio("Rectangular manholes")
        panelManholesProfile = OptGroup("", optRound1, optRectangle1)
        Label47 = OptLbl("Display:")
        ShowType = OptChk("Pipe type on the layout")
        chbLayoutForceAllData = OptChk("All the data")
        optPrecisionHoriz1 = OptRadio("Slopes 0.001")
        optPrecisionHoriz2 = OptRadio("Slopes 0.0001")
        panelSlopePrecision = OptGroup("", optPrecisionHoriz1, optPrecisionHoriz2)
        plwidth = OptTxt()
        chbUsePrefix = OptChk("Water supply name prefix")
        chbName = OptChk("Name")
        chbTurn = OptChk("Turn number")
        chbCoorX = OptChk("X")
        chbCoorY = OptChk("Y")
        chbAngle = OptChk("Angle")
        chbStation = OptChk("Station")
        FramePipesLayout = OptFrame(OptRow("Scale:", Pipescombo), OptRow("Next turn point:", countboxPipes), Label61, PipeDisplayPic, panelManholesProfile,
            Label47, ShowType, chbLayoutForceAllData, panelSlopePrecision, OptRow("Line width:", plwidth), chbUsePrefix,
            OptGroup("Water supply data", chbName, chbTurn, chbCoorX, chbCoorY, chbAngle, chbStation))

        chbScanLimitaiton = OptChk("Scan limitation")
        txtScanLimitaitonValue = OptTxt()
        FramePipesCrossings = OptFrame(OptRow(chbScanLimitaiton, txtScanLimitaitonValue))

        Text1 = OptTxt()
        Text2 = OptTxt()
        Text3 = OptTxt()
        Combo1 = OptCmb("Manual", "Between manholes", "Every interval", "Manholes and interval")
        cbShowCrossStation = OptChk("No crossing station")
        cbShowCrossType = OptChk("No crossing type")
        cbShowCrossDiameter = OptChk("No crossing diameter")
        cbShowCrossIL = OptChk("No crossing IL")
        cbCrossingPipe = OptChk("No crossing pipe")
        DisplayExist = OptChk("Always the existing ground level")
        optPrecision1 = OptRadio("Slopes 0.001")
        optPrecision2 = OptRadio("Slopes 0.0001")
        chbForceAllData = OptChk("All the data")
        CheckDrop = OptChk("Check the drops")
        checkcrossing = OptChk("Check the crossings")
        chbAirValve = OptChk("Air valves")
        txtMinDistBetValve = OptTxt()
        txtMaxDistBetValve = OptTxt()
        checkFlags = OptChk("Flags")
        ChRapture = OptChk("Check full rupture")
        panelWater = OptGroup("Water supply", chbAirValve, OptRow("Minimum distance between valves:", txtMinDistBetValve),
            OptRow("Maximum distance between valves:", txtMaxDistBetValve), checkFlags, ChRapture)
        chbDisplayBreaksDesignGL = OptChk("Design ground breaks over")
        txtDisplayBreaksDesignGL = OptTxt()
        FramePipesSections = OptFrame(OptRow("Cover:", Text1), OptRow("Pipe cover:", Text2), OptRow("External drop:", Text3), OptRow("Slope calculation:", Combo1),
            cbShowCrossStation, cbShowCrossType, cbShowCrossDiameter, cbShowCrossIL, cbCrossingPipe, DisplayExist, OptGroup("", optPrecision1, optPrecision2),
            chbForceAllData, CheckDrop, checkcrossing, panelWater, OptRow(chbDisplayBreaksDesignGL, txtDisplayBreaksDesignGL))

        Controls.AddRange(New Control() {FramePipesLayout, FramePipesCrossings, FramePipesSections})
        Name = "OptionsPipes"
    End Sub
End Class

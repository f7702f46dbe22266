<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsRoadsHorizontal
    Inherits System.Windows.Forms.Form

    Friend frRoadHorizontal, ToolOption As FlowLayoutPanel
    Friend Label31, Label38, Label39, Label40 As Label
    Friend IPStart, countbox, SegmentLen, maxdist, Road_culv_width As TextBox
    Friend ScalesRoads, XY As ComboBox
    Friend gunits, gunits2, opbClothoid, D2, D3, BlockM, Stand, Horz, Vir, Inside, rbRoadTextPosVar, rbRoadTextPosR, rbRoadTextPosL, opbTrueLength, opbHorizProjection As RadioButton
    Friend WithEvents opbCubicParabola, Outside, opt2Horiz, opt3Horiz As RadioButton
    Friend Comb, CENT, Display, Only1, CutFillZone As CheckBox
    Friend WithEvents culv As CheckBox
    Friend Check1 As Dictionary(Of Short, CheckBox)

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Label38 = OptLbl("First IP number:")
        Label39 = OptLbl("Next IP number:")
        Label40 = OptLbl("IP numbering")
        IPStart = OptTxt()
        countbox = OptTxt()
        ToolOption = OptGroup("", Label40, OptRow(Label38, IPStart), OptRow(Label39, countbox))
        SegmentLen = OptTxt()
        maxdist = OptTxt()
        gunits = OptRadio("Grads")
        gunits2 = OptRadio("Degrees")
        opbClothoid = OptRadio("Clothoid")
        opbCubicParabola = OptRadio("Cubic parabola")
        opbTrueLength = OptRadio("True length")
        opbHorizProjection = OptRadio("Horizontal projection")
        ScalesRoads = OptScales()
        XY = OptCmb("X, Y", "Y, X")
        Comb = OptChk("Slopes")
        CENT = OptChk("Center line slopes")
        Display = OptChk("Tangents")
        D2 = OptRadio("2D")
        D3 = OptRadio("3D")
        BlockM = OptRadio("IP blocks")
        Stand = OptRadio("IP texts")
        Only1 = OptChk("Coordinates only")
        Outside = OptRadio("Data outside the road")
        Inside = OptRadio("Data inside the road")
        Horz = OptRadio("Horizontal texts")
        Vir = OptRadio("Texts along the road")
        Check1 = OptChkArray(1, "Item 1", "Item 2", "Item 3", "Item 4", "Item 5", "Item 6", "Item 7")
        rbRoadTextPosVar = OptRadio("Texts on the longer side")
        rbRoadTextPosR = OptRadio("Texts on the right")
        rbRoadTextPosL = OptRadio("Texts on the left")
        culv = OptChk("Culverts and watersheds")
        Label31 = OptLbl("Culvert width:")
        Road_culv_width = OptTxt()
        CutFillZone = OptChk("Cut and fill zones")
        opt2Horiz = OptRadio("0.00")
        opt3Horiz = OptRadio("0.000")
        frRoadHorizontal = OptFrame(ToolOption, OptRow("Segment length:", SegmentLen), OptRow("Maximum pick distance:", maxdist), OptGroup("Angles", gunits, gunits2),
            OptGroup("Transition", opbClothoid, opbCubicParabola), OptGroup("", opbTrueLength, opbHorizProjection), OptRow("Scale:", ScalesRoads), OptRow("Coordinates order:", XY),
            Comb, CENT, Display, OptGroup("", D2, D3), OptGroup("", BlockM, Stand), Only1, OptGroup("", Outside, Inside), OptGroup("", Horz, Vir),
            OptGroup("Statistics table", OptArrayItems(Check1)), OptGroup("", rbRoadTextPosVar, rbRoadTextPosR, rbRoadTextPosL), culv, OptRow(Label31, Road_culv_width),
            CutFillZone, OptGroup("Precision", opt2Horiz, opt3Horiz))
        Controls.Add(frRoadHorizontal)
        Name = "OptionsRoadsHorizontal"
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsDesign
    Inherits System.Windows.Forms.Form

    Friend FrameDesignContours, FrameDesignLines, FrameDesignPlanes, FrameDesignCoordinates, FrameDesignSection As FlowLayoutPanel
    ' Contours
    Friend DScalesTContours, DBestElev As ComboBox
    Friend WithEvents Dlayerslist As ComboBox
    Friend DElevations, DBarracks, Dnformat, Dinterdef, AddDisplay As CheckBox
    Friend WithEvents LayerUnused, LayerDoubled, LayerDashed, LayerElevations As CheckBox
    Friend WithEvents LayerIntervals As TextBox
    Friend DGridinterval, DintervalContours As TextBox
    ' Lines
    Friend DLinetype, DLinelayer, DLinewidth As ComboBox
    Friend Dclosed, DBreak As CheckBox
    ' Planes
    Friend DScalesTPlanes, Dlocation As ComboBox
    Friend WithEvents DFcolor As Button
    Friend DContours, DNames, DCutvol, DFillvol, DArea, DPerimeter, DDistances, DBearings, Dcoor_names, DCoor_elevations, DCoor_circled, DCoor_border, DCoor_topo, DCoor_Hintervals, DshowContours As CheckBox
    Friend DAreaUnits, DDistanceUnits As Dictionary(Of Short, RadioButton)
    ' Coordinates
    Friend DScaleCoor, DBarracksCoor, Dformat As ComboBox
    Friend WithEvents StMode, BlMode As RadioButton
    Friend DNamesCoor, DElevationsCoor, DCodesin, DCircled, DCrosses, Dmillim, AutoFreeze As CheckBox
    ' Section
    Friend Dibb, turn As CheckBox
    Friend Steps As TextBox
    Friend slopes As ComboBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        DScalesTContours = OptScales()
        DElevations = OptChk("Elevations on the contours")
        DBarracks = OptChk("Contour bands")
        Dnformat = OptChk("Elevation format in the blocks")
        Dinterdef = OptChk("Default grid interval")
        DGridinterval = OptTxt()
        DBestElev = OptCmb("Every crossing", "No crossing near line ends")
        DintervalContours = OptTxt()
        Dlayerslist = OptCmb("Contour 1", "Contour 2", "Contour 3", "Contour 4", "Contour 5")
        LayerUnused = OptChk("Unused")
        LayerDoubled = OptChk("Doubled")
        LayerDashed = OptChk("Dashed")
        LayerElevations = OptChk("Elevations")
        LayerIntervals = OptTxt()
        AddDisplay = OptChk("Keep added heights")
        FrameDesignContours = OptFrame(OptRow("Scale:", DScalesTContours), DElevations, DBarracks, Dnformat, Dinterdef, OptRow("Grid interval:", DGridinterval),
            OptRow("Best elevation:", DBestElev), OptRow("Contour interval:", DintervalContours),
            OptGroup("Contour layers", Dlayerslist, LayerUnused, LayerDoubled, LayerDashed, LayerElevations, OptRow("Intervals:", LayerIntervals)), AddDisplay)

        DLinetype = OptCmb()
        DLinelayer = OptCmb()
        DLinewidth = OptCmb()
        Dclosed = OptChk("Closed")
        DBreak = OptChk("Breakline")
        FrameDesignLines = OptFrame(OptRow("Line type:", DLinetype), OptRow("Layer:", DLinelayer), OptRow("Width:", DLinewidth), Dclosed, DBreak)

        DScalesTPlanes = OptScales()
        DFcolor = New Button With {.Width = 40}
        DContours = OptChk("Contours")
        DNames = OptChk("Names")
        DCutvol = OptChk("Cut volume")
        DFillvol = OptChk("Fill volume")
        DArea = OptChk("Area")
        DPerimeter = OptChk("Perimeter")
        DDistances = OptChk("Distances")
        DBearings = OptChk("Bearings")
        Dcoor_names = OptChk("Point names")
        DCoor_elevations = OptChk("Point elevations")
        DCoor_circled = OptChk("Circled points")
        DCoor_border = OptChk("Border")
        DCoor_topo = OptChk("Topography elevations")
        DCoor_Hintervals = OptChk("Height differences")
        DshowContours = OptChk("Plane contours")
        Dlocation = OptCmb("Above", "Below")
        DAreaUnits = OptArray(0, "Square meters", "Dunams", "Acres", "Square feet", "Square yards", "Hectares")
        DDistanceUnits = OptArray(0, "Meters", "Feet", "Yards")
        FrameDesignPlanes = OptFrame(OptRow("Scale:", DScalesTPlanes), OptRow("Fill color:", DFcolor), DContours, DNames, DCutvol, DFillvol, DArea, DPerimeter,
            DDistances, DBearings, Dcoor_names, DCoor_elevations, DCoor_circled, DCoor_border, DCoor_topo, DCoor_Hintervals, DshowContours,
            OptRow("Data location:", Dlocation), OptGroup("Area units", OptArrayItems(DAreaUnits)), OptGroup("Distance units", OptArrayItems(DDistanceUnits)))

        DScaleCoor = OptScales()
        StMode = OptRadio("Point features")
        BlMode = OptRadio("Blocks")
        DNamesCoor = OptChk("Names")
        DElevationsCoor = OptChk("Elevations")
        DCodesin = OptChk("Codes")
        DCircled = OptChk("Circles")
        DCrosses = OptChk("Crosses")
        DBarracksCoor = OptCmb("None", "( )", "< >", "[ ]")
        Dformat = OptCmb("None", "0,00", "0.00")
        Dmillim = OptChk("Millimeters")
        AutoFreeze = OptChk("Freeze all layers but the points")
        FrameDesignCoordinates = OptFrame(OptRow("Scale:", DScaleCoor), OptGroup("", StMode, BlMode), DNamesCoor, DElevationsCoor, DCodesin, DCircled, DCrosses,
            OptRow("Elevation brackets:", DBarracksCoor), OptRow("Format:", Dformat), Dmillim, AutoFreeze)

        Dibb = OptChk("Slope, bearing and IBB")
        turn = OptChk("Turn the texts")
        Steps = OptTxt()
        slopes = OptCmb("%", "1:n", "n:1")
        FrameDesignSection = OptFrame(Dibb, turn, OptRow("Steps:", Steps), OptRow("Slopes:", slopes))

        Controls.AddRange(New Control() {FrameDesignContours, FrameDesignLines, FrameDesignPlanes, FrameDesignCoordinates, FrameDesignSection})
        Name = "OptionsDesign"
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsTopo
    Inherits System.Windows.Forms.Form

    Friend FrameTopocontours, FrameTopoLines, FrameTopoPlane, FrameTopoCoordinates, Picturesurvey1, PictureSurvey2 As FlowLayoutPanel
    ' Contours
    Friend ScalesTContours, BestElev As ComboBox
    Friend WithEvents layerslist As ComboBox
    Friend Elevations, Barracks, nformat, interdef, chlDirection, Chlstream, Chlpaint, AddDisplay As CheckBox
    Friend WithEvents LayerUnused, LayerDoubled, LayerDashed, LayerElevations As CheckBox
    Friend WithEvents LayerIntervals As TextBox
    Friend Gridinterval As TextBox
    ' Lines
    Friend Linetype, Linelayer, Linewidth As ComboBox
    Friend closed_Renamed, Break As CheckBox
    ' Planes
    Friend ScalesTPlanes, DistState, BearStat1, BearStat2, BorderStat, CircStat, CircRect, LaySca As ComboBox
    Friend WithEvents Fcolor As Button
    Friend Contours, Names, Area, Perimeter, Coor_elevations, Coor_border, ShowPoint, ShowBeacTab As CheckBox
    Friend WithEvents Distances, Bearings, coor_names, Coor_circled, DoubleBorder As CheckBox
    Friend OffsetBorder, OrthoPhotoPath As TextBox
    Friend AreaUnits, DistanceUnits, Ha, HECT As Dictionary(Of Short, RadioButton)
    Friend None_land, RC_land, RG_land, Gov_land, Priv_land, Pres0, Pres00, opDataPrecesionTrue, opDataPrecesionFalse As RadioButton
    ' Coordinates
    Friend ScaleCoor, BarracksCoor, format_Renamed As ComboBox
    Friend NamesCoor, ElevationsCoor, Codesin, Circled, Crosses, millim, cbBlockNames, cbBlockElevations, cbBlockAdditionalData, AutoFreeze, ClipIntersection As CheckBox
    Friend WithEvents StMode, BlMode As RadioButton
    Friend CoorSyslist As SDFGrid.SDFlexGrid

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ScalesTContours = OptScales()
        Elevations = OptChk("Elevations on the contours")
        Barracks = OptChk("Contour bands")
        nformat = OptChk("Elevation format in the blocks")
        interdef = OptChk("Default grid interval")
        Gridinterval = OptTxt()
        BestElev = OptCmb("Every crossing", "No crossing near line ends")
        layerslist = OptCmb("Contour 1", "Contour 2", "Contour 3", "Contour 4", "Contour 5")
        LayerUnused = OptChk("Unused")
        LayerDoubled = OptChk("Doubled")
        LayerDashed = OptChk("Dashed")
        LayerElevations = OptChk("Elevations")
        LayerIntervals = OptTxt()
        chlDirection = OptChk("Direction nodes")
        Chlstream = OptChk("Stream beds")
        Chlpaint = OptChk("Painting")
        AddDisplay = OptChk("Keep added heights")
        FrameTopocontours = OptFrame(OptRow("Scale:", ScalesTContours), Elevations, Barracks, nformat, interdef, OptRow("Grid interval:", Gridinterval),
            OptRow("Best elevation:", BestElev), OptGroup("Contour layers", layerslist, LayerUnused, LayerDoubled, LayerDashed, LayerElevations, OptRow("Intervals:", LayerIntervals)),
            chlDirection, Chlstream, Chlpaint, AddDisplay)

        Linetype = OptCmb()
        Linelayer = OptCmb()
        Linewidth = OptCmb()
        closed_Renamed = OptChk("Closed")
        Break = OptChk("Breakline")
        FrameTopoLines = OptFrame(OptRow("Line type:", Linetype), OptRow("Layer:", Linelayer), OptRow("Width:", Linewidth), closed_Renamed, Break)

        ScalesTPlanes = OptScales()
        Fcolor = New Button With {.Width = 40}
        Contours = OptChk("Contours")
        Names = OptChk("Names")
        Area = OptChk("Area")
        Perimeter = OptChk("Perimeter")
        Distances = OptChk("Distances")
        DistState = OptCmb("Left", "Middle", "Right", "Outside")
        Bearings = OptChk("Bearings")
        BearStat1 = OptCmb("Left", "Right")
        BearStat2 = OptCmb("Polar", "Azimuth")
        coor_names = OptChk("Point names")
        BorderStat = OptCmb("Up left", "Up", "Up right")
        Coor_elevations = OptChk("Point elevations")
        Coor_circled = OptChk("Circled points")
        CircStat = OptCmb("Trimmed", "Whole")
        ShowPoint = OptChk("Point in the circle")
        CircRect = OptCmb("Solid", "Dashed")
        Coor_border = OptChk("Border")
        DoubleBorder = OptChk("Double border lines")
        OffsetBorder = OptTxt()
        LaySca = OptScales()
        AreaUnits = OptArray(0, "Square meters", "Dunams", "Acres", "Square feet", "Square yards", "Hectares")
        ' One pair of buttons answers to both arrays: Ha(11) and HECT(5) are square meters,
        ' HECT(6) hectares.
        HECT = OptArray(5, "Square meters", "Hectares")
        Ha = New Dictionary(Of Short, RadioButton) From {{11, HECT(5)}}
        DistanceUnits = OptArray(0, "Meters", "Feet", "Yards")
        opDataPrecesionTrue = OptRadio("Data precision as measured")
        opDataPrecesionFalse = OptRadio("Data precision as shown")
        OrthoPhotoPath = New TextBox With {.Width = 300}
        ShowBeacTab = OptChk("No beacons' table")
        None_land = OptRadio("None")
        RC_land = OptRadio("RC")
        RG_land = OptRadio("RG")
        Gov_land = OptRadio("State survey")
        Priv_land = OptRadio("Private survey")
        Pres0 = OptRadio("0.0")
        Pres00 = OptRadio("0.00")
        Picturesurvey1 = OptGroup("Land type", None_land, RC_land, RG_land)
        PictureSurvey2 = OptGroup("Survey", Gov_land, Priv_land)
        FrameTopoPlane = OptFrame(OptRow("Scale:", ScalesTPlanes), OptRow("Fill color:", Fcolor), Contours, Names, Area, Perimeter, OptRow(Distances, DistState),
            OptRow(Bearings, BearStat1, BearStat2), OptRow(coor_names, BorderStat), Coor_elevations, OptRow(Coor_circled, CircStat, ShowPoint), OptRow(Coor_border, CircRect),
            OptRow(DoubleBorder, OffsetBorder), OptRow("Layout scale:", LaySca), OptGroup("Area units", OptArrayItems(AreaUnits)), OptGroup("", OptArrayItems(HECT)),
            OptGroup("Distance units", OptArrayItems(DistanceUnits)), OptGroup("", opDataPrecesionTrue, opDataPrecesionFalse), OptRow("Orthophoto:", OrthoPhotoPath), ShowBeacTab,
            Picturesurvey1, PictureSurvey2, OptGroup("Distance precision", Pres0, Pres00))

        ScaleCoor = OptScales()
        NamesCoor = OptChk("Names")
        ElevationsCoor = OptChk("Elevations")
        Codesin = OptChk("Codes")
        Circled = OptChk("Circles")
        Crosses = OptChk("Crosses")
        BarracksCoor = OptCmb("None", "( )", "< >", "[ ]")
        format_Renamed = OptCmb("None", "0,00", "0.00")
        millim = OptChk("Millimeters")
        StMode = OptRadio("Point features")
        BlMode = OptRadio("Blocks")
        cbBlockNames = OptChk("No name attribute")
        cbBlockElevations = OptChk("No elevation attribute")
        cbBlockAdditionalData = OptChk("No additional data attribute")
        AutoFreeze = OptChk("Freeze all layers but the points")
        ClipIntersection = OptChk("Clip intersection area")
        CoorSyslist = New SDFGrid.SDFlexGrid With {.Size = New Size(330, 150), .Cols = 3, .Rows = 2, .FixedRows = 1, .FixedCols = 0, .AddRow = True, .FormatString = "<Name        |<dX          |<dY          "}
        FrameTopoCoordinates = OptFrame(OptRow("Scale:", ScaleCoor), OptGroup("", StMode, BlMode), NamesCoor, ElevationsCoor, Codesin, Circled, Crosses,
            OptRow("Elevation brackets:", BarracksCoor), OptRow("Format:", format_Renamed), millim, cbBlockNames, cbBlockElevations, cbBlockAdditionalData,
            AutoFreeze, ClipIntersection, OptGroup("Coordinate systems", CoorSyslist))

        Controls.AddRange(New Control() {FrameTopocontours, FrameTopoLines, FrameTopoPlane, FrameTopoCoordinates})
        Name = "OptionsTopo"
    End Sub
End Class

''' <summary>
''' The horizontal alignment tools, numbered as the Roads menu passes them to HorzSegments and
''' HorzSegmentsIcad (A8). There is no tool 10.
''' </summary>
Public Enum horzat As Short
    LineSelect = 0
    Lineline = 1                  ' Line_Line_Curve
    LineToReCurve = 2             ' Line_Line_ReCurve
    LineRadiusRecurve = 3         ' Line_Line_Fit Cloto (Rad.)
    LineClothoidLength = 4        ' Line_Line_Fit Cloto (Len.)
    LineReCloto = 5               ' Line_Line_Fit ReCloto
    LineArcline = 6               ' Line_Arc_Line_Fit Cloto
    LinearcReCloto = 7            ' Line_Arc_Line_Fit ReCloto
    ArcToArcToCloto = 8           ' Arc_Arc_Fit Tangent (Clo.)
    ArcToArcRadCloto = 9          ' Arc_Arc_Fit Tangent (Len.)
    LineToPointToCloto = 11       ' Arc_Point_Fit Tangent
    ArcToPointFit = 12            ' LineEdge_Point_Fit Arc
    LineToRadiusFit = 13          ' LineEdge_Radius_Fit Arc
    LineorArcToLineorArcFit = 14  ' LineEdge_Line_Fit Arc
    FilletArcToArc = 15           ' Arc_Arc Fit Cloto
End Enum

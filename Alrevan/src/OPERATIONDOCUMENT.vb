''' <summary>The surface an operation works on, as the sender numbers of the coordinate panels.</summary>
Public Enum OPERATIONDOCUMENT As Short
    TOPOGRAPHY = 0
    DESIGN = 1
End Enum

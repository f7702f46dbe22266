''' <summary>AppVerEnum values as the scales form names them.</summary>
Public Enum enumAppVersion As Short
    ACAD = 0
    ZWCAD = 1
End Enum

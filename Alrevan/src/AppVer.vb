''' <summary>AppVerEnum values as the pipelines range form names them.</summary>
Public Enum AppVer As Short
    Acad = 0
    ZWCAD = 1
End Enum

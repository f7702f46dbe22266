''' <summary>AppVerEnum values as the main window names them.</summary>
Public Enum AppSystem As Short
    Regular = 0
    ZWCAD = 1
End Enum

''' <summary>AppVerEnum values as the splash names them.</summary>
Public Enum AcadAppEnum As Short
    CC10 = 0
    ZWCAD = 1
End Enum

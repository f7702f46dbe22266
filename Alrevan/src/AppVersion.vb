''' <summary>AppVerEnum values as the older forms name them (0 the program's own edition, 1 the ZWCAD one).</summary>
Public Enum AppVersion As Short
    Ver8 = 0
    acadV = 0
    zwcadV = 1
End Enum

''' <summary>The edition that Main1 records in AppVerEnum: 0 is the program's own (AutoCAD-based) edition.</summary>
Public Enum eAutocadNetVer As Short
    AutoCAD2009 = 0
    ZWCAD2019 = 1
End Enum

''' <summary>
''' Menu_Options_Selected codes: the hundreds pick the Options tab, the rest its page (7xx roads:
''' 701 horizontal, 702 coordinates, 703 vertical, 704 cross sections, 705 earthworks).
''' </summary>
Public Enum Options_Selected As Short
    Grid_cross = 704
End Enum

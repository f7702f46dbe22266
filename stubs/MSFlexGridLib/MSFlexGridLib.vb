' Stand-in for the MSFlexGridLib type library of the Microsoft FlexGrid ActiveX control (MSFlxGrd.ocx):
' only the enums that the designers pass to SDFGrid.SDFlexGrid, with the members they name and the
' values of that type library. Not the control itself.
Public Enum AllowUserResizeSettings
    flexResizeNone = 0
    flexResizeColumns = 1
    flexResizeBoth = 3
End Enum

Public Enum AppearanceSettings
    flexFlat = 0
    flex3D = 1
End Enum

Public Enum BorderStyleSettings
    flexBorderNone = 0
    flexBorderSingle = 1
End Enum

Public Enum FillStyleSettings
    flexFillSingle = 0
End Enum

Public Enum FocusRectSettings
    flexFocusLight = 1
End Enum

Public Enum GridLineSettings
    flexGridFlat = 1
    flexGridInset = 2
End Enum

Public Enum HighLightSettings
    flexHighlightAlways = 1
End Enum

Public Enum MergeCellsSettings
    flexMergeNever = 0
End Enum

Public Enum MousePointerSettings
    flexDefault = 0
End Enum

Public Enum OLEDropConstants
    flexOLEDropNone = 0
End Enum

Public Enum PictureTypeSettings
    flexPictureColor = 0
End Enum

Public Enum ScrollBarsSettings
    flexScrollBarNone = 0
    flexScrollNone = 0
    flexScrollBarVertical = 2
    flexScrollBarBoth = 3
    flexScrollBoth = 3
End Enum

Public Enum SelectionModeSettings
    flexSelectionFree = 0
End Enum

Public Enum TextStyleSettings
    flexTextFlat = 0
End Enum

''' <summary>
''' Module members are used unqualified across the namespace, and constant values are copied into
''' callers at compile time.
''' </summary>
Module GlobalConst
    'CAD GLOBAL VARIABLES
    Public Const globalScale As Integer = 300
    Public Const panesBottomWidth As Integer = 200
    Public Const panesRightHeight As Integer = 170
    Public Const gridScaleFactor As Integer = 1440
    Public Const MaxLayersNum As Short = 3000
    'For standard mode
    Public Const MaxPointsCountForStandardMode As Integer = 100000
    'For virtual reality mode
    Public Const MaxPointsCountForVirtualMode As Integer = 500000
    Public Const acAllViewports As Integer = 1
End Module

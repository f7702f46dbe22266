''' <summary>
''' Holds one manhole or pipe record as a set of auto-implemented String properties with no logic.
''' Values such as coordinates, elevations, slopes and diameters are kept as text exactly as
''' assigned. Nothing here parses, validates or checks units. Any property left unset stays Nothing,
''' so consumers must convert values and check for Nothing before computing with them.
''' </summary>
Public Class PipelineManholeItem
    Public Property PipesId As String
    Public Property Id As String
    Public Property Name As String
    Public Property X As String
    Public Property Y As String
    Public Property Station As String
    Public Property Elevation As String
    Public Property InvertLevel As String
    Public Property Drope As String
    Public Property Slope As String
    Public Property Diameter As String
    Public Property Size As String
    Public Property Pop As String
    Public Property Height As String
    Public Property Ip As String
    Public Property CoordinateName As String
    Public Property Ground As String
    Public Property Shape As String
    Public Property InverLevel2 As String
    Public Property Type As String
    Public Property Discharge As String
    Public Property WallThick As String
    Public Property Receptor As String
    Public Property ProfileSize As String
    Public Property Material As String
    Public Property ManholesIl As String
    Public Property Azimut As String
    Public Property AngleRotate As String

End Class

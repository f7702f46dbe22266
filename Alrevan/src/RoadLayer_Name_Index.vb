Option Strict Off
Option Explicit On

''' <summary>A drawing layer of the road layout as GetLayer gives it: its name, index text, number and scale.</summary>
Public Structure RoadLayer_Name_Index
    Dim LayerName As String
    Dim LayerIndex As String
    Dim numLayer As Short
    Dim ScaLayer As Single
End Structure

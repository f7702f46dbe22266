''' <summary>A short line given by its points' x (bx) and y (by), from index 1.</summary>
Public Structure myBreakLine
    Dim bx() As Double
    Dim by() As Double
End Structure

Option Strict Off
Option Explicit On

''' <summary>The point codes of the current label set: the block, layer and colour each code's points get.</summary>
Module PointCodes
    Public myblock() As BlockType
    Public Myblockcount As Short
End Module

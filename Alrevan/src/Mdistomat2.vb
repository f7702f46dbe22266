Option Strict Off
Option Explicit On

''' <summary>The running vertex count of the polyline readers (DXF import, filtering).</summary>
Module Mdistomat2
    Public count As Integer
End Module

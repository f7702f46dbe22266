Option Strict Off
Option Explicit On

''' <summary>
''' The older topography and design coordinates screens. No menu opens them, but the DXF import
''' and the find dialog still add to and read their lists, so one of each is made on first use.
''' </summary>
Module OldCoordinateLists
    Public tcoor As New TcoorA
    Public dcoor As New DcoorA
End Module

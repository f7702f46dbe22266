Option Strict Off
Option Explicit On

''' <summary>
''' The older topography and design coordinates screens. No menu opens them, but the DXF import
''' and the find dialog still add to and read their lists, so one of each is made on first use.
''' </summary>
Module OldCoordinateLists
    Public tcoor As New TcoorA
    Public dcoor As New DcoorA
    ''' <summary>Label offsets and turns of the point name and height in the standard point mode of the older design screen.</summary>
    Public NameX, NameY, NameRot, EleX, EleY, EleRot As Single

    ''' <summary>Which point blocks ScanBlocksInDrawing reads: topography (CIVIL layers) or design (DESIGN-CIVIL).</summary>
    Public Enum BLOCKS_SCAN As Short
        FOR_TOPO_UPDATE = 1
        FOR_DEIGN_UPDATE = 2
    End Enum

    ''' <summary>Takes a point off the older design screen's list.</summary>
    Public Sub removedesignpoint(ByVal index As Integer)
        If index >= 0 And index < dcoor.Coorlist.Items.Count Then dcoor.Coorlist.Items.RemoveAt(index)
    End Sub
End Module

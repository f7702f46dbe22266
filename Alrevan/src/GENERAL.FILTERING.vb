' Checks whether a point lies farther than a minimum distance, read from a text setting, from the
' last point, and accepts every point when the reduction flag is zero.
Imports Alrevan.ctlPanCeo
Imports log4net
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Imports SDFGrid.SDFGrid.SDFGrid
Imports System.Reflection
Imports Alrevan.PANELS.clsLayerProperties
Imports Alrevan.FMRP.FileManagerRecycleBin
Partial Module GeneralFiltering

    Public Function CheckDistance(ByRef curX As Double, ByRef curY As Double, ByRef lastx As Double, ByRef lasty As Double) As Boolean
        ' Any runtime error jumps to the end label, so the function returns its default False.
        On Error GoTo steps

        If chk_ReducePolyPointsSt = 0 Then Return True

        Dim d As Double = dist(curX, curY, lastx, lasty)
        Dim temp_ As String = Trim(txtPolyMinDistanceSt)
        Dim temp As Single = PortVal(Trim(txtPolyMinDistanceSt))
        ' The comparison is strict, so a distance of 2 against a minimum of 2 returns False.
        If d > temp Then Return True Else Return False

steps:
    End Function
End Module

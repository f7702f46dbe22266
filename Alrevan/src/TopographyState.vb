Option Strict Off
Option Explicit On

''' <summary>State shared by the topography and design panels.</summary>
Module TopographyState

    ''' <summary>True until the coordinates pane of that surface has been filled once for the open project.</summary>
    Public isTopoFirstLoad As Boolean = True
    Public isDesignFirstLoad As Boolean = True
    ''' <summary>Points added to the panel font size for the point fields, and the text shift (pixels) of selected rows.</summary>
    Public fontScaleSize As Single = 2
    Public fontShiftFactor As Integer = 2
    ''' <summary>Contour interval of the design contours panel (0: the layers' intervals).</summary>
    Public intensity As Single
    ''' <summary>The BricsCAD application object, when that CAD is the one in use.</summary>
    Public icadApp As Object

    ''' <summary>
    ''' Error end of a panel command: the error goes to the log, the cursor and progress bar are
    ''' reset, and no message is shown.
    ''' </summary>
    Public Sub Err_Secure()
        Logger.LogError("Error " & Err.Number & ": " & Err.Description)
        Cursor.Current = Cursors.Default
        ProgressBarFinish()
    End Sub

    ''' <summary>The last Length characters of Text (all of it when shorter, "" for 0 or less).</summary>
    Public Function GetRight(ByVal Text As String, ByVal Length As Integer) As String
        If Text Is Nothing Or Length <= 0 Then Return ""
        Return Right(Text, Length)
    End Function

End Module

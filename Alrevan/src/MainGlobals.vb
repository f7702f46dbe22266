Option Strict Off
Option Explicit On

''' <summary>
''' State of the main window that its menu handlers reset when a project is opened, created or
''' closed, and small routines they share.
''' </summary>
Module MainGlobals
    Public ShowFormTraverseDiagram As Boolean
    ' The road simulation: its road, how many roads were simulated, whether the roads form was
    ' seen, the road's yellow (edge) line, and whether the last simulation model was built.
    Public SimulateRoad As Object
    Public NumRoadSim As Short
    Public SeenRoadsForm As Boolean
    Public RoadDefYellowLine As Object
    Public SimBuildSucceeded As Boolean
    ' Earthworks package: when False (trial of another package) the main menu bar is hidden.
    Public CivilEW As Boolean
    ' Roads options: set the existing ground as the design where there is no design.
    Public DevoteEXI As Boolean

    ''' <summary>
    ''' The CAD's SECURELOAD level (0 loads the program's own LISP and DXF files without asking).
    ''' </summary>
    Public Sub ChangeSequrityLevel(ByVal Level As Short)
        Try
            If MODULE11.acadapp IsNot Nothing Then MODULE11.acadapp.ActiveDocument.SetVariable("SECURELOAD", CInt(Level))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Logs and shows the current error (Err) of an On Error handler.</summary>
    Public Sub Err_Handle()
        Logger.LogError("Error " & Err.Number & ": " & Err.Description)
        MsgBox(Err.Description, MsgBoxStyle.Information, AppVerName)
    End Sub
End Module

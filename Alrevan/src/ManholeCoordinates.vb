Option Strict Off
Option Explicit On

''' <summary>
''' A design point moved in the drawing carries the manholes laid on it: the manholes (and cable
''' manholes) whose coordinate name is the point's name take its new x and y, in the .pip
''' database and in the manholes grid of the pipelines layout pane.
''' </summary>
Module ManholeCoordinates

    Public Sub UpdateManholeCoordinate(ByVal pointName As String, ByVal x As Double, ByVal y As Double)
        If Trim(pointName) = "" OrElse Dir(project & ".pip") = "" Then Exit Sub
        PipelinesDB.OpenpipesDB(pipes.pipesdb)
        Try
            For Each t As String In {"manholes", "cables"}
                pipes.PipQuery(pipes.pipesdb, "PARAMETERS [p0] Double, [p1] Double, [p2] Text ( 255 ); UPDATE " & t & " SET manholes_x = [p0], manholes_y = [p1] WHERE manholes_coor = [p2]", x, y, Trim(pointName)).Execute()
            Next
        Catch ex As Exception
        End Try
        PipelinesDB.Closepipesdb(pipes.pipesdb)
    End Sub

    ''' <summary>The rows of the manholes grid whose coordinate name (column 0) is the point's take its x (4) and y (5).</summary>
    Public Sub UpdateCurrentPipeManhole(ByVal grid As SDFGrid.SDFlexGrid, ByVal pointName As String, ByVal x As Double, ByVal y As Double)
        For r As Integer = 1 To grid.Rows - 1
            If Trim(pointName) <> "" And Trim(grid.get_TextMatrix(r, 0)) = Trim(pointName) Then
                grid.set_TextMatrix(r, 4, makeC(x))
                grid.set_TextMatrix(r, 5, makeC(y))
            End If
        Next
    End Sub
End Module

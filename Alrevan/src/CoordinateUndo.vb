Option Strict Off
Option Explicit On

''' <summary>
''' Undo files of the older coordinates screens: AppPath\tundo (topography) and AppPath\dundo
''' (design), one record an action; tundoc and dundoc hold the number of the newest record.
''' Actions: 0 line replaced, 1 line erased, 2 line inserted, 3 and 4 open and close a group.
''' The records are GlobalStructures.UndoField, as the older screens read them.
''' </summary>
Module CoordinateUndo

    Private Sub AddUndo(ByVal file As String, ByRef counter As Integer, ByVal Action As Short, ByVal linen As Integer, ByVal strng As String)
        Dim rec As GlobalStructures.UndoField
        rec.Action = Action : rec.linen = linen : rec.strng = strng
        Try
            FileClose(10)
            FileOpen(10, AppPath & "\" & file, OpenMode.Random, , , Len(rec))
            counter += 1
            FilePut(10, rec, counter)
        Catch ex As Exception
            Logger.LogError("undo " & file & ": " & ex.Message)
        End Try
        FileClose(10)
    End Sub

    Public Sub addtundo(ByVal Action As Short, ByVal linen As Integer, Optional ByVal strng As String = "")
        AddUndo("tundo", tundoc, Action, linen, strng)
    End Sub

    Public Sub adddundo(ByVal Action As Short, ByVal linen As Integer, Optional ByVal strng As String = "")
        AddUndo("dundo", dundoc, Action, linen, strng)
    End Sub

End Module

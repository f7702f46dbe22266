' Fills both section structures from the ".tml" template file, and leaves them unchanged when that
' file is absent.
Option Strict Off
Option Explicit On

Partial Module ROADS
    Public Function ReadTemplate(ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2, ByRef fname As String)
        On Error GoTo errLine

        If Dir(fname & ".tml") <> vbNullString Then
            FileClose(31)
            FileOpen(31, fname & ".tml", OpenMode.Random, , , 18290 + Len(newsecdata))
            FileGet(31, SecData, 1)
            FileGet(31, newsecdata, 2)
            FileClose(31)
        End If
Exit Function

errLine:
        ' Closes the file before re-raising, so file number 31 is free for later calls.
        FileClose(31)
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function


End Module

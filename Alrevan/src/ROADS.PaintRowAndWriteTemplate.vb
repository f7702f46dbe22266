' Grid-row highlighting, fixed-column text export of recordset points, binary template saving and
' string token helpers for a module shared elsewhere. PaintROW resets the grid body to gray and
' then marks the current row dark. Work queries point rows matching the caller's current "st"
' value and writes them as 100-character lines to file number 3, which the caller must already
' have open. writetemplate stores two structures as consecutive random-access records.
' ReadUntilSpace advances a caller-held position through whitespace-separated tokens, and Rspace
' pads or truncates text to a fixed width.
Imports System.Math

Partial Module ROADS
    Public Sub PaintROW(ByRef SDGrid As SDFGrid.SDFlexGrid, ByRef cols As Short, Optional ByRef Norm As Short = 0)
        Dim t As Integer, i As Integer, r As Integer, c As Integer
        Try
            ' The current row and column are saved because the painting loops move the cursor, and
            ' both are restored at the end.
            c = SDGrid.row
            t = SDGrid.col
            SDGrid.Redraw = False
            ' With no rows below the header there is nothing to paint, but Redraw must still be
            ' switched back on.
            If SDGrid.Rows <= 1 Then
                SDGrid.Redraw = True
                Exit Sub
            End If
            For i = 1 To SDGrid.Rows - 1
                SDGrid.row = i
                For r = 0 To cols
                    SDGrid.col = r

                    SDGrid.CellBackColor = Color.DarkGray
                    SDGrid.CellForeColor = Color.Black
                Next r
            Next i
            SDGrid.row = c
            ' Unless Norm is 1, the saved row is repainted dark with white text to show it as
            ' selected.
            If Norm <> 1 Then
                For r = 0 To cols
                    SDGrid.col = r
                    SDGrid.CellBackColor = Color.FromArgb(64, 64, 64)
                    SDGrid.CellForeColor = Color.White
                Next r
            End If
            SDGrid.row = c
            SDGrid.col = t
            SDGrid.RowSel = c
            SDGrid.Redraw = True
        Catch ex As Exception
            Logger.LogInfo("PaintROW error= " & c.ToString())
        End Try
    End Sub
    Private Sub Work(Rs As DAO.Recordset, table As String, str2 As String)
        Dim i As Object
        Dim x As Object, lenno As Object, newname As String
        Dim spacex As String, newspace
        On Error GoTo LINE1
        spacex = Space(100)
        Dim Rs2 As DAO.Recordset
        ' MoveLast and then MoveFirst follow so that RecordCount holds the full count for the loop
        ' bound.
        Rs2 = db.OpenRecordset("select distinct * from " & table & " where CDBL(st)='" & Replace(CStr(PortVal(Rs.Fields("st").Value)), "'", "''") & "' order by indexput")
        If Not Rs2.EOF Then
            Rs2.MoveLast()
            Rs2.MoveFirst()
        End If
        For x = 1 To Rs2.RecordCount
            Select Case str2
                Case "exist1"
                   ' The first character codes the kind of line from str2; any other value leaves
                   ' it blank.
                   Mid(spacex, 1, 1) = "1"
                Case "basin1"
                    Mid(spacex, 1, 1) = "2"
                Case "structure1"
                    Mid(spacex, 1, 1) = "3"
            End Select
            newspace = Space(8)
            newspace = LSet(Rs.Fields.Item(1).Value, Len(newspace))
            ' The Mid statement replaces only as many characters as the 8-character value holds,
            ' so this fills positions 4 to 11.
            Mid(spacex, 4, 12) = newspace
            newspace = Space(8)
            newspace = RSet(CDbl(Rs.Fields.Item(0).Value) * 100, Len(newspace))
            Mid(spacex, 13, 8) = newspace
            ' Up to five points fill 13-character slots from position 21, with offset times 100 in
            ' the first six characters and elevation times 1000 in characters 8 to 13. For
            ' example, offset 1.234 becomes "   123".
            For i = 0 To 4
                newspace = Space(6)
                lenno = Space(13)
                newspace = RSet(Round(CDbl(Rs2.Fields("offset").Value) * 100, 0), Len(newspace))
                newname = lenno
                Mid(newname, 1, 6) = newspace
                lenno = newname
                newspace = Space(6)
                newspace = RSet(MODULE11.MyCsng(makestring(Rs2.Fields("Elevation").Value, True)) * 1000, Len(newspace))
                newname = lenno
                Mid(newname, 8, 6) = newspace
                lenno = newname
                Mid(spacex, 21 + (i * 13), 13) = lenno
                Rs2.MoveNext()
                If Rs2.EOF Then Exit For
            Next i
skip:
            ' Adding 4 here plus the loop's own step advances x by 5, matching the five points
            ' taken per line.
            x = x + 4
            If Trim(spacex) <> "" Then
                PrintLine(3, spacex)
                spacex = Space(100)
            End If
            spacex = Space(100)
        Next x
        Rs2.Close()
        Exit Sub
LINE1:
        Resume Next
    End Sub
    Public Function writetemplate(ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2, ByRef fname As String)
        On Error GoTo 100
        FileClose(31)
        ' Record 1 holds SecData and record 2 holds newsecdata, so the record length must fit the
        ' larger of the two.
        FileOpen(31, fname & ".tml", OpenMode.Random, , , 18290 + Len(newsecdata))
        FilePut(31, SecData, 1)
        FilePut(31, newsecdata, 2)
        FileClose(31)
        Exit Function
100:
        Err.Clear()
    End Function


    ''' <summary>
    ''' t is both input and output. For A = "  ab c" and t = 1, the result is "ab" and t ends at 5,
    ''' on the delimiter. Input that is only spaces or tabs leaves the result unassigned.
    ''' </summary>
    Public Function ReadUntilSpace(ByVal A As String, ByRef t As Short) As String
        Dim D As Boolean
        Dim K As String

        For t = t To Len(A)
            If Mid(A, t, 1) <> " " And Asc(Mid(A, t, 1)) <> &H9 Then
                D = True
                Exit For
            End If
        Next t
        If D = True Then
            For t = t To Len(A)
                If Mid(A, t, 1) = " " Or Asc(Mid(A, t, 1)) = &H9 Then Exit For
                K = K & Mid(A, t, 1)
            Next t
            ReadUntilSpace = K
        End If
    End Function
    ''' <summary>
    ''' Always returns exactly num characters, so for example "ab" with 4 gives "ab  ".
    ''' </summary>
    Public Function Rspace(ByVal mystring As String, ByVal num As Short) As String
        If Len(mystring) = num Then
            Rspace = mystring
        ElseIf Len(mystring) > num Then
            Rspace = Left(mystring, num)
        Else
            Rspace = mystring & Space(num - Len(mystring))
        End If
    End Function

End Module

' Imports a road-section text file (.Sel) into one of the longitudinal grids on Longtdu, and
' provides a helper that drops repeated rows from such a grid. LoadFrom asks for a file and an
' overwrite confirmation. The RoadWich dialog then picks the target grid through ROADS.W23, and
' each non-blank line is parsed into that grid's first columns before dependent data is recomputed
' and the OK button is replayed. Each line is split at its first tab or space, and fields are read
' by ReadUntilSpace from that position. Option Compare Text makes the string equality tests here,
' such as the "-5000" check and ClearLike's row comparison, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports SDFGrid
Imports ExtensionsUI

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    Sub LoadFrom()
        Dim tem As String
        Dim i As Short
        Dim pointer As Short
        Dim errorCount As Short
        Dim [variant] As Object
        Dim dispatch As GeneralParameters.Parameters
        ' Any runtime error resumes at the next statement, so one bad line loses only the failing
        ' field instead of aborting the import. The handler counts errors in errorCount and gives up
        ' when it reaches 1000.
        On Error GoTo Oops
        ' The parameters are read first because their lang value translates every caption and
        ' message shown below.
        generalParam.readparameters(dispatch)

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = convertstring("Import Section", dispatch.lang)
        OpenFileDialog1.Filter = "Roads Sections (*.Sel)|*.Sel|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        ' The dialog starts from the last file and folder used; lastFileName only changes once the
        ' user has confirmed the overwrite.
        OpenFileDialog1.FileName = lastFileName
        OpenFileDialog1.InitialDirectory = lastDirect
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Me.Refresh()
        [variant] = MsgBox(convertstring("This will erase previous data in the table you choose", dispatch.lang), vbOKCancel, convertstring("Warnning", dispatch.lang))
        If [variant] = vbCancel Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        lastFileName = OpenFileDialog1.FileName
        Dim filename As String
        filename = lastFileName

        RoadsVAList.To1.Text = ""
        ' Closing channel 3 first frees that number before FileOpen reuses it.
        FileClose(3)

        FileOpen(3, OpenFileDialog1.FileName, OpenMode.Input)
        pointer = 0
        Dim FRoadWich As New RoadWich
        FRoadWich.WhichLong.BringToFront()
        FRoadWich.ShowDialog()
        ' RoadWich reports its choice in ROADS.W23: -55 cancels with the file closed, 0 fills
        ' Topo, 1 fills Design, and 2 or 3 fill Design1; any other value loads nothing but still
        ' runs the updates after the Select.
        If ROADS.W23 = -55 Then
            FileClose(3)
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Select Case ROADS.W23
            Case 0
                With Longtdu.Topo
                    ' Cutting the grid to one row and growing it back to two leaves the header
                    ' plus one blank row, so row 1 is the first data row; each parsed line fills
                    ' the current row and appends another, so the grid ends with an empty row.
                    .Rows = 1
                    .Rows = 2
                    .row = 1
                    Do While Not EOF(3)
                        tem = LineInput(3)
                        If tem <> "" Then
                            .col = 1
                            ' Column 1 is the text before the first tab, or else before the first
                            ' space. With neither separator, InStr returns 0, Left gets a length
                            ' of -1 and raises an error, Resume Next skips that assignment, and
                            ' the cell keeps the first five characters.
                            If InStr(1, Trim(tem), vbTab) <> 0 Then
                                .Text = makestring(Strings.Left(tem, InStr(1, Trim(tem), vbTab) - 1), False)
                            Else
                                .Text = makestring(Strings.Left(tem, 5), False)
                                .Text = makestring(Strings.Left(tem, InStr(1, Trim(tem), Chr(32)) - 1), False)
                            End If
                            pointer = 0
                            .col = 2
                            ' Column 2 starts from a fixed 11-character slice at position 13 and
                            ' is then replaced by the field ReadUntilSpace returns from the
                            ' separator position, which is the first space or else the first tab.
                            If InStr(1, Trim(tem), Chr(32)) <> 0 Then
                                .Text = makestring(Mid(tem, 13, 11), False)
                                pointer = InStr(1, Trim(tem), Chr(32))
                            Else
                                pointer = InStr(1, Trim(tem), vbTab)
                            End If
                            .Text = ReadUntilSpace(tem, pointer)
                            .Rows = .Rows + 1
                            .row = .row + 1
                        End If
                    Loop
                    FileClose(3)
                End With
            Case 1 ''''''''''''''''''''''''''''''' CLEAR DESIGN********************************
                ' For a design import the RT2 parameter is reset to 0 and saved before any row is
                ' loaded.
                Call generalParam.readparameters(dispatch)
                dispatch.RT2 = 0
                generalParam.writeparameters(dispatch)
                With Longtdu.Design
                    .Rows = 1
                    .Rows = 2
                    .row = 1
                    pointer = 1
                    ' The file opened above is closed and reopened here, so reading starts again
                    ' at its first line.
                    FileClose(3)

                    FileOpen(3, OpenFileDialog1.FileName, OpenMode.Input)
                    Do While Not EOF(3)
                        tem = LineInput(3)
                        If tem <> "" Then
                            .col = 1
                            .Text = makestring(Strings.Left(tem, 5), False)
                            .Text = makestring(Strings.Left(tem, InStr(1, Trim(tem), Chr(32)) - 1), False)

                            If InStr(1, Trim(tem), vbTab) <> 0 Then
                                .Text = makestring(Strings.Left(tem, InStr(1, Trim(tem), vbTab) - 1), False)
                            End If
                            .col = 2
                            .Text = makestring(Mid(tem, 13, 11), False)
                            If InStr(1, Trim(tem), Chr(32)) <> 0 Then
                                pointer = InStr(1, Trim(tem), Chr(32))
                            Else
                                pointer = InStr(1, Trim(tem), vbTab)
                            End If
                            .Text = ReadUntilSpace(tem, pointer)

                            ' Column 4 follows the same pattern: a fixed slice at position 25,
                            ' then the value ReadUntilSpace returns for the same pointer.
                            .col = 4
                            .Text = Mid(tem, 25, 11)
                            .Text = ReadUntilSpace(tem, pointer)

                            .Rows = .Rows + 1
                            .row = .row + 1
                        End If
                    Loop

                    FileClose(3)

                End With

                ' Only the design import sets these change flags.
                flagChange = True
                FlagChange3 = 1
                FLAG5 = True

            Case 2, 3 ''''''''' GRADE
                Longtdu.DesClear5()
                With Longtdu.Design1
                    .Rows = 1
                    .Rows = 2
                    .row = 1
                    ' This branch reads through a fresh number from FreeFile, while channel 3
                    ' opened above stays open until the FileClose after the Select.
                    Dim FileN As Short = FreeFile()
                    FileClose(FileN)
                    FileOpen(FileN, OpenFileDialog1.FileName, OpenMode.Input)
                    Do While Not EOF(FileN)
                        tem = LineInput(FileN)
                        If Trim(tem) <> "" Then
                            .col = 1
                            pointer = 1
                            [variant] = ReadUntilSpace(tem, pointer)
                            ' A field that reads "-5000" leaves its cell empty. Otherwise column 1
                            ' holds the first field, replaced by the text before the first tab
                            ' when the line has one.
                            If [variant] = "-5000" Then
                                .Text = ""
                            Else
                                .Text = makestring([variant], False)
                                If InStr(1, Trim(tem), vbTab) <> 0 Then
                                    .Text = makestring(Strings.Left(tem, InStr(1, Trim(tem), vbTab) - 1), False)
                                End If
                            End If
                            If InStr(1, Trim(tem), Chr(32)) <> 0 Then
                                pointer = InStr(1, Trim(tem), Chr(32))
                            Else
                                pointer = InStr(1, Trim(tem), vbTab)
                            End If
                            .col = 2
                            [variant] = ReadUntilSpace(tem, pointer)
                            ' Column 2 is tested the same way; when it isn't "-5000", the pointer
                            ' is recomputed from the first space or tab and the cell is filled by
                            ' a second ReadUntilSpace call.
                            If [variant] = "-5000" Then
                                .Text = ""
                            Else
                                .Text = makestring(Mid(tem, 13, 11), False)
                                If InStr(1, Trim(tem), Chr(32)) <> 0 Then
                                    pointer = InStr(1, Trim(tem), Chr(32))
                                Else
                                    pointer = InStr(1, Trim(tem), vbTab)
                                End If
                                .Text = ReadUntilSpace(tem, pointer)
                            End If
                            .Rows = .Rows + 1
                            .row = .row + 1
                        End If
                    Loop
                    FileClose(FileN)
                End With
        End Select

        FileClose(3)

        UpdateCrossSectionsHeight()
        If ROADS.W23 = 0 Or ROADS.W23 = 1 Then
            ' Topo and Design imports pass -5000 to UpdateLongeTud, while Design1 imports pass the
            ' chosen W23 value of 2 or 3.
            RoadsVAList.UpdateLongeTud(CShort(-5000))
        ElseIf ROADS.W23 = 2 Or ROADS.W23 = 3 Then
            RoadsVAList.UpdateLongeTud(ROADS.W23)
        End If
        UpdateGas()
        ' FromSel3 is True only for the duration of this synthetic click, so okbutton_Click can
        ' tell that the import started it.
        FromSel3 = True
        okbutton_Click(okbutton, New System.EventArgs())
        FromSel3 = False


        Cursor.Current = Cursors.Default
        Exit Sub

Oops:
        Dim CodeError As Short
        CodeError = Err.Number
        errorCount = errorCount + 1
        If errorCount = 1000 Then
            FileClose(3)
            Cursor.Current = Cursors.Default
            Exit Sub
        Else
            Resume Next
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Removes repeated grid rows in two passes. The first pass blanks any row whose columns 1 and
    ''' 2 equal the next row's, with column 1 non-empty; the second deletes rows blank in both
    ''' columns. Of (10, 5), (10, 5), (12, 6), only the second (10, 5) and (12, 6) remain. OB8 is
    ''' late-bound, so any grid exposing these members works.
    ''' </summary>
    Function ClearLike(ByRef OB8 As Object) As Object
        Dim i As Short
        Dim W8 As Short
        Dim W9 As Short
        With OB8
            ' The current cell is saved so it can be put back after rows are removed, and Redraw
            ' is switched off so the grid isn't repainted for each change.
            W8 = .row
            W9 = .Col
            On Error GoTo Oops
            .Redraw = False
            .row = 1
            ' The loop stops at Rows - 2 because each row is compared with the next one; the last
            ' row, Rows - 1, is only ever the comparison partner.
            For i = 1 To .rows - 2
                If .TextMatrix(i, 1) = .TextMatrix(i + 1, 1) And .TextMatrix(i, 2) = .TextMatrix(i + 1, 2) And .TextMatrix(i, 1) <> "" Then
                    .TextMatrix(i, 1) = "" : .TextMatrix(i, 2) = ""
                End If
                .row = .row + 1
            Next i

            ' Rows are removed from the bottom up so that RemoveItem shifting later rows up never
            ' skips an index still to be checked. Rows that were already blank in both columns are
            ' removed as well, while the final row is never examined.
            For i = .rows - 2 To 1 Step -1
                If .TextMatrix(i, 1) = "" And .TextMatrix(i, 2) = "" Then .RemoveItem(i) Else .row = .row - 1
            Next i

            .row = W8
            .Col = W9
            .Redraw = True
Oops:
        End With
    End Function

End Class

' Loads a pipe section from a text file into this form's grids, choosing the reader from labeltype
' and the target section from W23. For Sewage, Drainage and Water Supply it first shows PipesWich
' modally. It then asks for a file and shows an OK/Cancel prompt before the section is replaced.
' After that it reads file number 3 line by line into listtopo, listdesign or listmanholes. Water
' Supply lines are split by position, space or tab, and Sewage and Drainage lines by "::" with a
' fixed part count. Manhole rows also get a station from OnLongp over the pipeline's ground points
' and a grade from the row above. Errors other than 52 resume at the next statement, so a failing
' field leaves its cell unchanged and reading goes on.
Imports intergraph2civil.GlobalParams
Imports System.Math

Partial Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every exit path sets the default cursor before leaving, because the wait cursor stays set
    ''' from the file choice onward.
    ''' </summary>
    Private Sub command_load_Click()
        ' The handler at err_ ends the sub on error 52 and resumes at the next statement on any
        ' other error, so a failing conversion in a reader skips only that one cell assignment.
        On Error GoTo err_
        Dim currentParam As GeneralParameters.Parameters
        ' Only the lang field of currentParam is used below; a lang of 3 switches every dialog
        ' title, filter, prompt and combo text to the other text set.
        generalParam.readparameters(currentParam)
        With Me
            ' i holds the MsgBox result. It stays Nothing when W23 is not 0, 1 or 2, and Nothing
            ' compared with 2 is False, so in that case no prompt is shown and the import goes on.
            Dim i As Object

            ' Only these three types show PipesWich first; Cables and any other labeltype go
            ' straight to the file dialog.
            Select Case .labeltype.Text
                Case "Sewage", "Drainage", "Water Supply"
                    Dim fo As PipesWich
                    fo = New PipesWich()
                    ' ShowDialog is modal, so the import waits here until PipesWich is closed.
                    fo.ShowDialog()
                    ' Once the dialog has closed, a ROADS.W23 of -55 ends the import before any
                    ' file is picked.
                    If ROADS.W23 = -55 Then
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
            End Select

            Dim Pipesid As Integer
            ' Pipesid is looked up from the pipeline chosen in cmbPipelineName; only the Sewage
            ' and Drainage manhole readers use it, to load ground points.
            Pipesid = pipes.GetpipesID(pipes.pipesdb, Me.cmbPipelineName.Text, False)

            With OpenFileDialog1
                .FileName = ""
                ' A lang of 3 gives the other title and filter text; both filters list *.txt
                ' first, which FilterIndex 1 selects.
                If (currentParam.lang = 3) Then
                    .Title = "Importar Seccion"
                    .Filter =
                    "Tuberםas Secciones (*.txt)|*.txt|Toda archivos (*.*)|*.*"
                Else
                    .Title =
                    "Import Section"
                    .Filter = "Pipes Sections (*.txt)|*.txt|All files (*.*)|*.*"
                End If
                .FilterIndex = 1
                ' The dialog opens on the last imported file. lastFileName is replaced only after
                ' both the dialog and the prompt are confirmed, so a cancel keeps the previous
                ' name.
                .FileName = lastFileName
            End With


            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor
            ' Refresh repaints the form before the prompt and the file read, so the wait cursor
            ' shows during a long import.
            .Refresh()
            ' W23 picks the section to be overwritten. Values 0 and 1 target listtopo at the
            ' existing or the design level; 2 targets listdesign for Water Supply and listmanholes
            ' for Sewage and Drainage. Each case asks with an OK/Cancel box (style 1).
            Select Case W23
                Case 0
                    If currentParam.lang = 3 Then
                        i = MsgBox("Esto borrarב todos los datos en el nivel bבsico", _
                       1, "Advertencia")
                    Else

                        i = MsgBox("This will erase all data in the ground level section", _
                       1, "Warnnng")

                    End If
                ' The case 1 prompt names the design level section, the level that case 1 below
                ' refills in listtopo.
                Case 1
                    If currentParam.lang = 3 Then
                        i = MsgBox("Esto borrarב todos los datos en el nivel diseסo ", _
                       1, "Advertencia")
                    Else

                        i = MsgBox("This will erase all data in the design level section", _
                       1, "Warning")

                    End If
                ' The case 2 prompt names the design section, which case 2 below writes into
                ' listdesign or listmanholes.
                Case 2
                    If currentParam.lang = 3 Then
                        i = MsgBox("Esto borrarב todos los datos en el diseסo ", _
                       1, "Advertencia")
                    Else

                        i = MsgBox("This will erase all data in the design section", _
                       1, "Warning")

                    End If

            End Select
            ' MsgBox returns 2 for Cancel on an OK/Cancel box, which ends the import with the
            ' grids untouched and lastFileName unchanged.
            If i = 2 Then
                Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            lastFileName = OpenFileDialog1.FileName

            ' lastDirect keeps lastFileName minus its last GetDir(lastFileName) + 1 characters.
            lastDirect = Strings.Left(lastFileName, Len(lastFileName) - _
                    GetDir(lastFileName) - 1)

            Dim StLine As String
            ' File number 3 is closed first because the error-52 exit can
            ' leave it open from an earlier import.
            FileClose(3)
            ' Every reader below shares file number 3 and closes it after its loop; the close
            ' after the outer Select covers the cases that read nothing.
            FileOpen(3, OpenFileDialog1.FileName, OpenMode.Input)

            ' Same W23 values as the prompt; W23 values outside 0 to 2 and the Cables type open
            ' the file but read no lines.
            Select Case W23

                Case 0
                    Select Case .labeltype.Text
                        Case "Water Supply"
                            ' Setting combo_topo and then calling its handler directly lets the
                            ' handler's work run before listtopo is cleared and filled.
                            If currentParam.lang = 3 Then .combo_topo.Text = "Existente" Else .combo_topo.Text = "Existing"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)

                            With .listtopo
                                ' Setting Rows to 1 drops every data row below the header. Setting
                                ' it to 2 adds one empty row, and Row 1 points at that row. Each
                                ' line then fills the current row and adds the next one, so the
                                ' grid ends with one blank row.
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)
                                    .Col = 0

                                    ' Up to three parses write this cell, and the last one that
                                    ' converts wins: first five characters, then text before the
                                    ' first space, then text before the first tab. A failing CType
                                    ' or a negative length raises an error, and the handler
                                    ' resumes at the next write. For "10 100.25", "10 10" fails,
                                    ' the space parse writes makestring of 10, and with no tab
                                    ' Left gets -1 and fails, so column 0 keeps 10.
                                    .Text = makestring(CType(Strings.Left(StLine, 5), Double), False)

                                    ' InStr searches the trimmed line but the position is applied
                                    ' to the untrimmed one, so lines are expected to start without
                                    ' leading blanks.
                                    .Text = makestring(CType(Strings.Left(StLine, InStr(1, Trim(StLine), " ") - 1), Double), False)

                                    .Text = makestring(CType(Strings.Left(StLine, InStr(1, Trim(StLine), vbTab) - 1), Double), False)

                                    .Col = 2
                                    ' Column 2 follows the same overwrite order. For "10 100.25",
                                    ' Mid from position 6 gives 0.25, then the text after the
                                    ' space gives 100.25. With no tab, Mid from position 1 is the
                                    ' whole line and does not convert, so column 2 keeps 100.25.
                                    .Text = makestring(CType(Mid(StLine, 6, 11), Double), False)

                                    .Text = makestring(CType(Mid(StLine, InStr(1, Trim(StLine), " ") + 1), Double), False)

                                    .Text = makestring(CType(Mid(StLine, InStr(1, Trim(StLine), vbTab) + 1), Double), False)
                                    ' The row is added even when every conversion on this line
                                    ' failed, so a bad line leaves a row with empty or partial
                                    ' cells.
                                    .Rows = .Rows + 1
                                    .Row = .Row + 1
                                End While
                                FileClose(3)
                            End With

                        Case "Sewage"
                            If currentParam.lang = 3 Then .combo_topo.Text = "Existente" Else .combo_topo.Text = "Existing"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)
                            Dim word, words() As String, closeword As String

                            With .listtopo
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)

                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    ' Only lines that split into exactly three "::" parts (UBound
                                    ' 2) become rows; others are skipped without advancing the
                                    ' row. For "A1::101.8::", "A1" is not numeric and goes into
                                    ' column 0 as written, 101.8 goes through makestring into
                                    ' column 2, and the empty third part is ignored.
                                    If UBound(words) = 2 Then
                                        .Col = 0

                                        ' Numeric parts go through makestring, while any other
                                        ' text is written to the cell unchanged.
                                        If IsNumeric(words(0)) Then

                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then

                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If

                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With

                        ' The existing-level Drainage file is read the same way as Sewage: three
                        ' "::" parts per line, the first into column 0 and the second into column
                        ' 2.
                        Case "Drainage"
                            If currentParam.lang = 3 Then .combo_topo.Text = "Existente" Else .combo_topo.Text = "Existing"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)
                            Dim word, words() As String, closeword As String
                            With .listtopo
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)

                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    If UBound(words) = 2 Then
                                        .Col = 0

                                        If IsNumeric(words(0)) Then

                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then

                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If

                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With
                        ' Cables reads nothing at this level; the FileClose after the outer Select
                        ' closes the file.
                        Case "Cables"


                    End Select


                ' Case 1 uses the same readers as case 0, but sets combo_topo to the design text
                ' instead of the existing one before listtopo is refilled.
                Case 1
                    Select Case .labeltype.Text
                        Case "Water Supply"
                            If currentParam.lang = 3 Then .combo_topo.Text = "Diseסo" Else .combo_topo.Text = "Design"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)
                            With .listtopo
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)

                                    .Col = 0

                                    ' As in the existing-level reader, columns 0 and 2 take the
                                    ' last of up to three parses that converts on each line.
                                    .Text = makestring(CType(Strings.Left(StLine, 5), Double), False)

                                    .Text = makestring(CType(Strings.Left(StLine, InStr(1, Trim(StLine), " ") - 1), Double), False)

                                    .Text = makestring(CType(Strings.Left(StLine, InStr(1, Trim(StLine), vbTab) - 1), Double), False)

                                    .Col = 2
                                    .Text = makestring(CType(Mid(StLine, 6, 11), Double), False)

                                    .Text = makestring(CType(Mid(StLine, InStr(1, Trim(StLine), " ") + 1), Double), False)

                                    .Text = makestring(CType(Mid(StLine, InStr(1, Trim(StLine), vbTab) + 1), Double), False)

                                    .Rows = .Rows + 1
                                    .Row = .Row + 1
                                End While
                                FileClose(3)
                            End With

                        Case "Sewage"

                            If currentParam.lang = 3 Then .combo_topo.Text = "Diseסo" Else .combo_topo.Text = "Design"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)
                            Dim word, words() As String, closeword As String
                            With .listtopo
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)

                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    ' Same "::" rule as at the existing level: three parts are
                                    ' required and only the first two are used.
                                    If UBound(words) = 2 Then
                                        .Col = 0

                                        If IsNumeric(words(0)) Then

                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then

                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If

                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With

                        Case "Drainage"
                            If currentParam.lang = 3 Then .combo_topo.Text = "Diseסo" Else .combo_topo.Text = "Design"
                            Call combo_topo_SelectedIndexChanged(.combo_topo, New System.EventArgs)
                            Dim word, words() As String, closeword As String
                            With .listtopo
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)

                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    ' Lines with any other part count are skipped and take no row.
                                    If UBound(words) = 2 Then
                                        .Col = 0

                                        If IsNumeric(words(0)) Then

                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then

                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If

                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With
                        Case "Cables"

                    End Select
                ' Case 2 writes to the design or manhole grids and leaves combo_topo as it is.
                Case 2
                    Select Case .labeltype.Text
                        Case "Water Supply"


                            ' Water Supply design lines go to listdesign columns 1, 3 and 6. There
                            ' is no field-count check, so each line read adds a row, blank lines
                            ' included.
                            With .listdesign
                                Dim word As Object
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                Dim startlocation As Short
                                While Not EOF(3)
                                    StLine = LineInput(3)
                                    ' Tabs become spaces before the fields are taken, so
                                    ' tab-separated and space-separated files give the same text.
                                    StLine = Replace(StLine, vbTab, " ")
                                    ' startlocation is reset to 1 once per line. The same variable
                                    ' is then passed to all three ReadUntilSpace calls, whose
                                    ' results fill columns 1, 3 and 6 in that order.
                                    startlocation = 1
                                    word = ReadUntilSpace(StLine, startlocation)
                                    .Col = 1

                                    .Text = makestring(word, False)
                                    word = ReadUntilSpace(StLine, startlocation)
                                    .Col = 3

                                    .Text = makestring(word, False)
                                    .Col = 6
                                    word = ReadUntilSpace(StLine, startlocation)
                                    .Text = makestring(word, False)

                                    .Rows = .Rows + 1
                                    .Row = .Row + 1
                                End While
                                FileClose(3)
                            End With
                        Case "Sewage"

                            Dim ptX() As Single, ptY() As Single
                            Dim ptName As Short, dist As Single, k As Short
                            ' ptX, ptY and ptName are loaded once from the Topography ground of
                            ' pipeline Pipesid and reused by OnLongp for every manhole row.
                            pipes.GetdatGround(pipes.pipesdb, Pipesid, ptName, ptX, ptY, SurfacesType.Topography)

                            With .listmanholes
                                Dim word, words() As String, closeword As String
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)
                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    ' A manhole line needs exactly eleven "::" parts (UBound 10).
                                    ' The first ten fill columns 1, 2, 4, 5, 6, 8, 9, 12, 13 and
                                    ' 14, and the eleventh is ignored. Lines with other counts are
                                    ' skipped without a new row.
                                    If UBound(words) = 10 Then
                                        .Col = 1
                                        ' Each field follows the same rule: numeric text goes
                                        ' through makestring, and anything else is written as it
                                        ' stands.
                                        If IsNumeric(words(0)) Then
                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then
                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If
                                        .Col = 4
                                        If IsNumeric(words(2)) Then
                                            .Text = makestring(CType(words(2), Double), False)
                                        Else
                                            .Text = words(2)
                                        End If
                                        .Col = 5
                                        If IsNumeric(words(3)) Then
                                            .Text = makestring(CType(words(3), Double), False)
                                        Else
                                            .Text = words(3)
                                        End If
                                        .Col = 6
                                        If IsNumeric(words(4)) Then
                                            ' Column 6 differs: numeric or not, words(4) is
                                            ' written unchanged, without makestring formatting.
                                            .Text = CType(words(4), String)
                                        Else
                                            .Text = words(4)
                                        End If

                                        .Col = 8
                                        If IsNumeric(words(5)) Then
                                            .Text = makestring(CType(words(5), Double), False)
                                        Else
                                            .Text = words(5)
                                        End If
                                        .Col = 9
                                        If IsNumeric(words(6)) Then
                                            .Text = makestring(CType(words(6), Double), False)
                                        Else
                                            .Text = words(6)
                                        End If

                                        .Col = 12
                                        If IsNumeric(words(7)) Then
                                            .Text = makestring(CType(words(7), Double), False)
                                        Else
                                            .Text = words(7)
                                        End If

                                        .Col = 13
                                        If IsNumeric(words(8)) Then
                                            .Text = makestring(CType(words(8), Double), False)
                                        Else
                                            .Text = words(8)

                                        End If


                                        .Col = 14
                                        If IsNumeric(words(9)) Then
                                            .Text = makestring(CType(words(9), Double), False)
                                        Else
                                            .Text = words(9)
                                        End If



                                        ' The station comes from OnLongp, using the ground points
                                        ' loaded before the loop and the value just written to
                                        ' column 2. It goes into column 15 and is read back from
                                        ' there for the grade. A column 2 that is not a number gets
                                        ' neither.
                                        If IsNumeric(.TextMatrix(.Row, 2)) Then
                                        ' dist is a Single, so IsNumeric(dist) is always True and
                                        ' column 15 always gets makestring(dist, True); OnLongp
                                        ' also sets k, which is not used here.
                                        OnLongp(ptX, ptY, ptName, CSng(.TextMatrix(.Row, 2)), dist, k)
                                        .Col = 15
                                        If IsNumeric(dist) = True Then
                                            .Text = makestring(CType(dist, Double), True)
                                        Else
                                            .Text = dist
                                        End If
                                        ' The first data row has no row above it, so its column 16
                                        ' stays empty. From row 2 on, PortVal reads back the
                                        ' values just written to this row and the row above.
                                        If .Row > 1 Then
                                            Dim thisstation, thiselev, lastthiselev As Single, itsdistance As Single
                                            Dim lastminusthis As Single, thispercent As Single
                                            thisstation = PortVal(.TextMatrix(.Row, 15))
                                            thiselev = PortVal(.TextMatrix(.Row, 2))
                                            lastthiselev = PortVal(.TextMatrix(.Row - 1, 2))
                                            itsdistance = PortVal(.TextMatrix(.Row - 1, 15))
                                            lastminusthis = thisstation - itsdistance
                                            ' Ground grade in percent between this manhole and the
                                            ' previous row: the column 15 (ground) difference over
                                            ' the column 2 (station) difference, times 100 (the
                                            ' names above hold the two the other way round). For
                                            ' stations 0 and 50 on grounds 102.3 and 101.8 it is -1.
                                            ' Equal stations divide by zero in Single, which gives
                                            ' infinity or NaN instead of raising an error.
                                            thispercent = (lastminusthis) / (thiselev - lastthiselev)


                                            thispercent = (thispercent) * 100

                                            .Col = 16
                                            .Text = makeC(thispercent)
                                        End If
                                        End If


                                        ' The row advances only for accepted lines, so rows stay
                                        ' contiguous even when lines are skipped.
                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With
                        ' Drainage manholes follow the Sewage manhole reader, but each line needs
                        ' thirteen "::" parts (UBound 12). The first twelve fill columns 1, 2, 4,
                        ' 5, 6, 8, 9, 10, 11, 12, 13 and 14, which adds columns 10 and 11.
                        Case "Drainage"

                            Dim ptX() As Single, ptY() As Single
                            Dim ptName As Short, dist As Single, k As Short
                            ' Ground points come from the same pipeline and the same Topography
                            ' surface as in the Sewage branch.
                            pipes.GetdatGround(pipes.pipesdb, Pipesid, ptName, ptX, ptY, SurfacesType.Topography)

                            With .listmanholes
                                Dim word, words() As String, closeword As String
                                .Rows = 1
                                .Rows = 2
                                .Row = 1
                                While Not EOF(3)
                                    StLine = LineInput(3)
                                    word = StLine
                                    closeword = "::"
                                    words = Split(word, closeword)

                                    If UBound(words) = 12 Then
                                        .Col = 1
                                        If IsNumeric(words(0)) Then
                                            .Text = makestring(CType(words(0), Double), False)
                                        Else
                                            .Text = words(0)
                                        End If
                                        .Col = 2
                                        If IsNumeric(words(1)) Then
                                            .Text = makestring(CType(words(1), Double), False)
                                        Else
                                            .Text = words(1)
                                        End If
                                        .Col = 4
                                        If IsNumeric(words(2)) Then
                                            .Text = makestring(CType(words(2), Double), False)
                                        Else
                                            .Text = words(2)
                                        End If
                                        .Col = 5
                                        If IsNumeric(words(3)) Then
                                            .Text = makestring(CType(words(3), Double), False)
                                        Else
                                            .Text = words(3)
                                        End If
                                        .Col = 6
                                        If IsNumeric(words(4)) Then
                                            ' As in the Sewage reader, column 6 takes words(4)
                                            ' unchanged in both branches.
                                            .Text = CType(words(4), String)
                                        Else
                                            .Text = words(4)
                                        End If

                                        .Col = 8
                                        If IsNumeric(words(5)) Then
                                            .Text = makestring(CType(words(5), Double), False)
                                        Else
                                            .Text = words(5)
                                        End If
                                        .Col = 9
                                        If IsNumeric(words(6)) Then
                                            .Text = makestring(CType(words(6), Double), False)
                                        Else
                                            .Text = words(6)
                                        End If


                                        .Col = 10
                                        If IsNumeric(words(7)) Then
                                            .Text = makestring(CType(words(7), Double), False)
                                        Else
                                            .Text = words(7)
                                        End If

                                        .Col = 11
                                        If IsNumeric(words(8)) Then
                                            .Text = makestring(CType(words(8), Double), False)
                                        Else
                                            .Text = words(8)

                                        End If


                                        .Col = 12
                                        If IsNumeric(words(9)) Then
                                            .Text = makestring(CType(words(9), Double), False)
                                        Else
                                            .Text = words(9)
                                        End If


                                        .Col = 13
                                        If IsNumeric(words(10)) Then
                                            .Text = makestring(CType(words(10), Double), False)
                                        Else
                                            .Text = words(10)
                                        End If

                                        .Col = 14
                                        If IsNumeric(words(11)) Then
                                            .Text = makestring(CType(words(11), Double), False)
                                        Else
                                            .Text = words(11)
                                        End If


                                        ' Station and grade for columns 15 and 16 are derived
                                        ' exactly as in the Sewage reader, from the value just
                                        ' written to column 2.
                                        If IsNumeric(.TextMatrix(.Row, 2)) Then
                                        OnLongp(ptX, ptY, ptName, CSng(.TextMatrix(.Row, 2)), dist, k)
                                        .Col = 15
                                        If IsNumeric(dist) = True Then
                                            .Text = makestring(CType(dist, Double), True)
                                        Else
                                            .Text = dist
                                        End If
                                        If .Row > 1 Then
                                            Dim thisstation, thiselev, lastthiselev As Single, itsdistance As Single
                                            Dim lastminusthis As Single, thispercent As Single

                                            thisstation = PortVal(.TextMatrix(.Row, 15))
                                            thiselev = PortVal(.TextMatrix(.Row, 2))
                                            lastthiselev = PortVal(.TextMatrix(.Row - 1, 2))
                                            itsdistance = PortVal(.TextMatrix(.Row - 1, 15))
                                            lastminusthis = thisstation - itsdistance
                                            ' Same grade rule as the Sewage reader: for stations 0
                                            ' and 50 on grounds 102.3 and 101.8 the result is
                                            ' -1; equal stations give infinity or NaN.
                                            thispercent = (lastminusthis) / (thiselev - lastthiselev)


                                            thispercent = (thispercent) * 100

                                            .Col = 16
                                            .Text = makeC(thispercent)
                                        End If
                                        End If


                                        .Rows = .Rows + 1
                                        .Row = .Row + 1
                                    End If
                                End While
                                FileClose(3)
                            End With

                        ' Cables reads no manhole data; the file is closed below.
                        Case "Cables"

                    End Select

            End Select


            ' This close covers the Cables cases and W23 values outside 0 to 2, which open file 3
            ' without reading from it.
            FileClose(3)
            Cursor.Current = System.Windows.Forms.Cursors.Default

            Exit Sub
        End With
err_:

        Dim errtostr As Object = Err.Number
        ' Error 52 ends the import with the default cursor; the grids keep any rows already
        ' written before it.
        If Err.Number = 52 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        Else
            ' Any other error resumes at the statement after the one that failed, inside whichever
            ' reader raised it, so the loop goes on with the next assignment or line.
            Resume Next
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub

        End If

    End Sub
End Class

' Loads a text file of section data into one of the grids on PipesSectionsBottom, once the user
' has picked a file and confirmed that existing data will be erased. W23 picks the target: 0 and 1
' refill listtopo after switching combo_topo to the existing or design entry, and 2 refills
' listdesign for Water Supply or listmanholes for Sewage and Drainage. labeltype.Text picks the
' line format: fixed positions with space and tab splits for Water Supply, and '::'-separated
' fields for Sewage and Drainage. In case 2, Sewage and Drainage rows also get a ground value from
' OnLongp and a percent slope against the row above. Every branch reads through file number 3, and
' every exit, including the error path, puts the default cursor back.
Imports VB = Microsoft.VisualBasic
Partial Friend Class PipesSectionsRight
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The click runs in this order: the PipesWich choice, the file dialog, the erase warning, then
    ''' one parse branch chosen by W23 and labeltype.Text. Each point where the user can cancel
    ''' restores the default cursor before leaving, so the grids stay untouched.
    ''' </summary>
    Private Sub command_load_Click()
        ' Errors jump to nekscre. Error 52 ends the method, and every other error resumes at the
        ' next statement, so a bad value skips only the assignment that failed.
        On Error GoTo nekscre
Dim oldpipe As Object
        Dim param As GeneralParameters.Parameters
        ' param.lang is read for every text the user sees; the value 3 selects the Spanish title,
        ' filter, warnings and combo entries.
        GlobalParams.generalParam.readparameters(param)
        Dim L As String
        Dim lineatot As String
        Dim  datilinea As String
        Dim partilinea() As String
        Dim  rowcontrol As Short
        ' triplex, igida and igidk are used only in case 2 for Sewage and Drainage. GetdatGround
        ' receives them once and OnLongp reads them for each row.
        Dim  igida() As Single
        Dim  igidk() As Single
        Dim errnum As Object

        Dim  triplex As Short
Dim pipeswhich As PipesWich
' The PipesWich dialog is shown only for these three types; Cables and any other type go straight
' to the file dialog.
If labeltype.Text = "Sewage" Or labeltype.Text = "Drainage" Or _
    labeltype.Text = "Water Supply" Then

    pipeswhich = New PipesWich
    pipeswhich.ShowDialog()
' W23 is tested as soon as the dialog closes; -55 ends the click before any file is chosen.
If W23 =-55 Then 
      Cursor.Current = System.Windows.Forms.Cursors.Default
    Exit Sub

End If
End If

Dim pipesID As Integer
' pipesID comes from the section picked in the PipesSections combo and is needed only by
' GetdatGround in case 2.
pipesID=GetpipesID(pipesdb , (Alrevan.PipesSections.Combo1.Text))


        OpenFileDialog1.FileName = ""
        If param.lang = 3 Then
            OpenFileDialog1.Title = "Importar Seccion"
            OpenFileDialog1.Filter = "Tuberםas Secciones (*.txt)|*.txt|Toda archivos (*.*)|*.*"
        Else
            OpenFileDialog1.Title = "Import Section"
            OpenFileDialog1.Filter = "Pipes Sections (*.txt)|*.txt|All files (*.*)|*.*"
        End If
        OpenFileDialog1.FilterIndex = 1
        ' The dialog reopens on the file and folder used last. lastFileName and lastDirect are
        ' written only after the erase warning is accepted, so a cancelled load keeps the
        ' remembered location.
        OpenFileDialog1.FileName = lastFileName
        OpenFileDialog1.InitialDirectory = lastDirect
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' The wait cursor set here is reset to Default on each later exit.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.Refresh()
        ' The warning text names the grid that W23 will overwrite, and oldpipe keeps the OK or
        ' Cancel answer. For a W23 outside 0 to 2 no warning appears and oldpipe stays Nothing,
        ' which does not equal Cancel, so the method goes on.
        Select Case W23
            Case 0
                If param.lang = 3 Then
                    oldpipe =  MsgBox("Esto borrarב todos los datos en el nivel bבsico", MsgBoxStyle.OkCancel, "Advertencia")
                Else
                    oldpipe =  MsgBox("This will erase all data in the ground level section", MsgBoxStyle.OkCancel, "Warnnng")
                End If
            Case 1
                If param.lang = 3 Then
                    oldpipe =  MsgBox("Esto borrarב todos los datos en el nivel diseסo ", MsgBoxStyle.OkCancel, "Advertencia")
                Else
                    oldpipe =  MsgBox("This will erase all data in the design level section", MsgBoxStyle.OkCancel, "Warning")
                End If
            Case 2
                If param.lang = 3 Then
                    oldpipe =  MsgBox("Esto borrarב todos los datos en el diseסo ", MsgBoxStyle.OkCancel, "Advertencia")
                Else
                    oldpipe =  MsgBox("This will erase all data in the design section", MsgBoxStyle.OkCancel, "Warning")
                End If
        End Select
        ' Cancel on the warning exits before the file is opened or any grid is cleared.
        If oldpipe = MsgBoxResult.Cancel Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        lastFileName = OpenFileDialog1.FileName
        ' lastDirect keeps the leading characters of the chosen path, dropping GetDir's count plus
        ' one more character from the end.
        lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        ' File number 3 is closed first in case an earlier load left it open, then reopened for
        ' sequential text input. Every branch reads it with LineInput until EOF.
        FileClose(3)
        FileOpen(3, OpenFileDialog1.FileName, OpenMode.Input)
        ' Cases 0 and 1 fill the same listtopo grid and differ only in the combo_topo entry
        ' selected first; case 2 fills the design grids.
        Select Case W23
            Case 0
                If labeltype.Text = "Water Supply" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Existente"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Existing"
                    End If

                    ' The selection handler is called directly so the bottom form applies the
                    ' chosen entry before listtopo is cleared and refilled.
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        ' Setting Rows to 1 and then 2 drops all old data and leaves one empty row
                        ' under the header, and row 1 is the first data row. Each line read adds a
                        ' fresh empty row, so the grid always ends with one blank row.
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)
                            .col = 0
                            ' Column 0 is written three times, and each write replaces the one
                            ' before: a fixed 5-character field, then the text before the first
                            ' space, then the text before the first tab. When InStr finds nothing,
                            ' Left is asked for length -1 and raises an error, which Resume Next
                            ' skips, so the last write that succeeds stays. For '12.50<tab>101.3'
                            ' the space write fails and column 0 ends as '12.50'.
                            .Text = makestring(VB.Left(L, 5))

                            .Text = makestring(VB.Left(L, InStr(1, Trim(L), " ") - 1))
                            .Text = makestring(VB.Left(L, InStr(1, Trim(L), vbTab) - 1))
                            .col = 2
                            ' Column 2 follows the same pattern: the 11 characters from position
                            ' 6, then everything after the first space, then everything after the
                            ' first tab. For the same line, the missing space gives InStr 0, so
                            ' Mid from 1 takes the whole line, and the tab at position 6 then
                            ' leaves '101.3'.
                            .Text = makestring(VB.Mid(L, 6, 11))
                            'delta
                            .Text = makestring(VB.Mid(L, InStr(1, Trim(L), " ") + 1))
                            'DH
                            .Text = makestring(VB.Mid(L, InStr(1, Trim(L), vbTab) + 1))
                            .Rows = .Rows + 1
                            .row = .row + 1
                        Loop
                        FileClose(3)
                    End With
                ElseIf labeltype.Text = "Sewage" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Existente"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Existing"
                    End If
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)
                            datilinea = L
                            ' Each line must split on '::' into exactly three parts, for example
                            ' '0::100.25::' with an empty last part. Lines with any other count
                            ' are skipped and do not advance the row. The first part goes to
                            ' column 0 and the second to column 2; the third is not used.
                            partilinea = Split(datilinea, "::")
                            If UBound(partilinea) = 2 Then

                                .col = 0
                                ' Numeric parts pass through makestring, and column 2 uses its
                                ' second argument True. Parts that are not numeric are stored as
                                ' they are.
                                If IsNumeric(partilinea(0)) Then
                                    .Text = makestring(partilinea(0))
                                Else
                                    .Text = partilinea(0)
                                End If

                                .col = 2
                                If IsNumeric(partilinea(1)) Then
                                    .Text = makestring(partilinea(1),True)
                                Else
                                    .Text = partilinea(1)
                                End If


                                .Rows = .Rows + 1
                                .row = .row + 1
                            End If
                        Loop
                        FileClose(3)
                    End With


                ElseIf labeltype.Text = "Drainage" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Existente"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Existing"
                    End If
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)
                            datilinea = L
                            partilinea = Split(datilinea, "::")
                            If UBound(partilinea) = 2 Then

                                .col = 0
                                If IsNumeric(partilinea(0)) Then
                                    .Text = makestring(partilinea(0))
                                Else
                                    .Text = partilinea(0)
                                End If
                                .col = 2
                                If IsNumeric(partilinea(1)) Then
                                    .Text = makestring(partilinea(1),True)
                                Else
                                    .Text = partilinea(1)
                                End If


                                .Rows = .Rows + 1
                                .row = .row + 1
                            End If
                        Loop
                        FileClose(3)
                    End With

                ElseIf labeltype.Text = "Cables" Then

                End If
            Case 1
                ' Same as case 0 except that combo_topo is set to the design entry first, so
                ' listtopo is refilled for the design level.
                If labeltype.Text = "Water Supply" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Diseסo"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Design"
                    End If
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            ' Parsed with the same overlapping fixed-position, space and tab
                            ' writes as the case 0 Water Supply branch, with the same fall-through
                            ' on failed writes.
                            L = LineInput(3)
                            .col = 0
                            .Text = makestring(VB.Left(L, 5))

                            .Text = makestring(VB.Left(L, InStr(1, Trim(L), " ") - 1))
                            .Text = makestring(VB.Left(L, InStr(1, Trim(L), vbTab) - 1))
                            .col = 2
                            .Text = makestring(VB.Mid(L, 6, 11))
                            'delta
                            .Text = makestring(VB.Mid(L, InStr(1, Trim(L), " ") + 1))
                            'DH
                            .Text = makestring(VB.Mid(L, InStr(1, Trim(L), vbTab) + 1))
                            .Rows = .Rows + 1
                            .row = .row + 1
                        Loop
                        FileClose(3)
                    End With
                ElseIf labeltype.Text = "Sewage" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Diseסo"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Design"
                    End If
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)
                            datilinea = L
                            ' Sewage design-level lines keep the three-part '::' rule and columns
                            ' 0 and 2 used at ground level.
                            partilinea = Split(datilinea, "::")
                            If UBound(partilinea) = 2 Then

                                .col = 0
                                If IsNumeric(partilinea(0)) Then
                                    .Text = makestring(partilinea(0))
                                Else
                                    .Text = partilinea(0)
                                End If

                                .col = 2
                                If IsNumeric(partilinea(1)) Then
                                    .Text = makestring(partilinea(1),True)
                                Else
                                    .Text = partilinea(1)
                                End If


                                .Rows = .Rows + 1
                                .row = .row + 1
                            End If
                        Loop
                        FileClose(3)
                    End With


                ElseIf labeltype.Text = "Drainage" Then
                    If param.lang = 3 Then
                        PipesSectionsBottom.combo_topo.Text = "Diseסo"
                    Else
                        PipesSectionsBottom.combo_topo.Text = "Design"
                    End If
                    PipesSectionsBottom.combo_topo_SelectedIndexChanged(Nothing, New System.EventArgs())
                    With PipesSectionsBottom.listtopo
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)
                            datilinea = L
                            ' Drainage design-level lines are read exactly like the Sewage ones
                            ' above.
                            partilinea = Split(datilinea, "::")
                            If UBound(partilinea) = 2 Then

                                .col = 0
                                If IsNumeric(partilinea(0)) Then
                                    .Text = makestring(partilinea(0))
                                Else
                                    .Text = partilinea(0)
                                End If
                                .col = 2
                                If IsNumeric(partilinea(1)) Then
                                    .Text = makestring(partilinea(1),True)
                                Else
                                    .Text = partilinea(1)
                                End If


                                .Rows = .Rows + 1
                                .row = .row + 1
                            End If
                        Loop
                        FileClose(3)
                    End With
                ElseIf labeltype.Text = "Cables" Then

                End If

            Case 2
                If labeltype.Text = "Water Supply" Then
                    ' Water Supply in case 2 fills listdesign instead of listtopo, and combo_topo
                    ' is not changed first.
                    With PipesSectionsBottom.listdesign
                        .Rows = 1
                        .Rows = 2
                        .row = 1
                        Do While Not EOF(3)
                            L = LineInput(3)

                            ' Tabs become spaces so that ReadUntilSpace sees one kind of
                            ' separator.
                            L = Replace(L, vbTab, " ")

                            ' rowcontrol goes back to 1 for each line and is shared by the three
                            ' ReadUntilSpace calls, whose results fill columns 1, 3 and 6 in that
                            ' order. Only three calls are made per line.
                            rowcontrol = 1
                            lineatot = ReadUntilSpace(L, rowcontrol)
                            .col = 1
                            .Text = makestring(lineatot)
                            lineatot = ReadUntilSpace(L, rowcontrol)
                            .col = 3
                            .Text = makestring(lineatot)
                            .col = 6
                            lineatot = ReadUntilSpace(L, rowcontrol)
                            .Text = makestring(lineatot)
                            .Rows = .Rows + 1
                            .row = .row + 1
                        Loop
                        FileClose(3)
                    End With
                ElseIf labeltype.Text = "Sewage" Then
                    ' GetdatGround is called once per load, before any row is read. The triplex,
                    ' igida and igidk passed to it are then reused by OnLongp for each row.
                    GetdatGround(pipesdb, pipesID , triplex, igida, igidk)
                    With PipesSectionsBottom.listmanholes
                        .Rows = 1
                        .Rows = 2
                        .row = 1

                        Do While Not EOF(3)
                            L = LineInput(3)
                            datilinea = L
                            partilinea = Split(datilinea, "::")
                            ' A Sewage design line must have exactly 11 '::' parts (UBound 10).
                            ' Parts 0 to 9 go to columns 1, 2, 4, 5, 6, 8, 9, 12, 13 and 14. Part
                            ' 10 is not read, and columns 3, 7, 10 and 11 are not written.
                            If UBound(partilinea) = 10 Then


                                .col = 1
                                If IsNumeric(partilinea(0)) Then
                                    .Text = makestring(partilinea(0))
                                Else
                                    .Text = partilinea(0)
                                End If

                                .col = 2
                                If IsNumeric(partilinea(1)) Then
                                    .Text = makestring(partilinea(1))
                                Else
                                    .Text = partilinea(1)
                                End If


                                .col = 4
                                If IsNumeric(partilinea(2)) Then
                                    .Text = makestring(partilinea(2), True)
                                Else
                                    .Text = partilinea(2)
                                End If


                                .col = 5
                                If IsNumeric(partilinea(3)) Then
                                    .Text = MakeString(partilinea(3))
                                Else
                                    .Text = partilinea(3)
                                End If


                                .col = 6
                                If IsNumeric(partilinea(4)) Then
                                    .Text = partilinea(4)
                                Else
                                    .Text = partilinea(4)
                                End If

                                .col = 8
                                If IsNumeric(partilinea(5)) Then
                                    .Text = MakeString(partilinea(5))
                                Else
                                    .Text = partilinea(5)
                                End If


                                .col = 9
                                If IsNumeric(partilinea(6)) Then
                                    .Text = MakeString(partilinea(6))
                                Else
                                    .Text = partilinea(6)
                                End If


                                .col = 12
                                If IsNumeric(partilinea(7)) Then
                                    .Text = MakeString(partilinea(7))
                                Else
                                    .Text = partilinea(7)
                                End If

                                .col = 13
                                If IsNumeric(partilinea(8)) Then
                                    .Text = MakeString(partilinea(8))
                                Else
                                    .Text = partilinea(8)
                                End If

                                .col = 14
                                If IsNumeric(partilinea(9)) Then
                                    .Text = makestring(partilinea(9))
                                Else
                                    .Text = partilinea(9)
                                End If

Dim x1, x2, d2, y1, y2 As Single
Dim groundz, groundp As Single
Dim groundi As Short
' A ground value is computed only when column 2 of this row holds a number. That number, converted
' with CSng, is the position handed to OnLongp, and groundz as it stands afterwards is written to
' column 15.
If IsNumeric(.TextMatrix(.row, 2)) Then
OnLongp(igida, igidk, triplex, CSng(.TextMatrix(.row, 2)), groundz, groundp, groundi)
.col=15
If IsNumeric(groundz) Then
         .Text = makestring(groundz,True)

Else
 .Text = groundz
End If

' Row 1 has no row above it, so slopes start at row 2. d2 is the change in column 15 over the
' change in column 2 between the previous row and this one, times 100. With 100.0 at position 0
' above and 101.5 at position 50 here, d2 = 1.5 / 50 * 100 = 3, written to column 16.
If .row > 1 Then
    x2 = PortVal(.TextMatrix(.row, 15))
            x1 = PortVal(.TextMatrix(.row, 2))
            y1 = PortVal(.TextMatrix(.row - 1, 2))
            y2 = PortVal(.TextMatrix(.row - 1, 15))
            d2 = (x2 - y2) / (x1 - y1) * 100
            .col = 16
            If IsNumeric(d2) Then
                .Text = makestring(d2)
            Else
                .Text = d2
            End If

End If
End If
                        ' The grid grows only inside the field-count check, so rejected lines
                        ' leave no blank rows between data rows.
                        .Rows = .Rows + 1
                        .row = .row + 1
                        End If
                    Loop
                    FileClose(3)
                End With
            ElseIf labeltype.Text = "Drainage" Then
                ' Drainage design loading matches Sewage except for the field count and the extra
                ' columns 10 and 11.
                GetdatGround(pipesdb, pipesID, triplex, igida, igidk)
                With PipesSectionsBottom.listmanholes
                    .Rows = 1
                    .Rows = 2
                    .row = 1
                    Do While Not EOF(3)
                        L = LineInput(3)
                        datilinea = L
                        partilinea = Split(datilinea, "::")
                        ' A Drainage design line must have exactly 13 '::' parts (UBound 12).
                        ' Parts 0 to 11 go to columns 1, 2, 4, 5, 6, 8, 9, 10, 11, 12, 13 and 14,
                        ' and part 12 is not read.
                        If UBound(partilinea) = 12 Then
                            .col = 1
                            If IsNumeric(partilinea(0)) Then
                                .Text = makestring(partilinea(0))
                            Else
                                .Text = partilinea(0)
                            End If

                            .col = 2
                            If IsNumeric(partilinea(1)) Then
                                .Text = makestring(partilinea(1))
                            Else
                                .Text = partilinea(1)
                            End If


                            .col = 4
                            If IsNumeric(partilinea(2)) Then
                                .Text = makestring(partilinea(2), True)
                            Else
                                .Text = partilinea(2)
                            End If


                            .col = 5
                            If IsNumeric(partilinea(3)) Then
                                .Text = makestring(partilinea(3))
                            Else
                                .Text = partilinea(3)
                            End If


                            .col = 6
                            If IsNumeric(partilinea(4)) Then
                                .Text = partilinea(4)
                            Else
                                .Text = partilinea(4)
                            End If

                            .col = 8
                            If IsNumeric(partilinea(5)) Then
                                .Text = makestring(partilinea(5))
                            Else
                                .Text = partilinea(5)
                            End If


                            .col = 9
                            If IsNumeric(partilinea(6)) Then
                                .Text = makestring(partilinea(6))
                            Else
                                .Text = partilinea(6)
                            End If


                            .col = 10
                            If IsNumeric(partilinea(7)) Then
                                .Text = makestring(partilinea(7))
                            Else
                                .Text = partilinea(7)
                            End If

                            .col = 11
                            If IsNumeric(partilinea(8)) Then
                                .Text = makestring(partilinea(8))
                            Else
                                .Text = partilinea(8)
                            End If

                            .col = 12
                            If IsNumeric(partilinea(9)) Then
                                .Text = makestring(partilinea(9))
                            Else
                                .Text = partilinea(9)
                            End If

                            .col = 13
                            If IsNumeric(partilinea(10)) Then
                                .Text = makestring(partilinea(10))
                            Else
                                .Text = partilinea(10)
                            End If

                            .col = 14
                            If IsNumeric(partilinea(11)) Then
                                .Text = makestring(partilinea(11))
                            Else
                                .Text = partilinea(11)
                            End If
Dim x1, x2, d2, y1, y2 As Single
Dim groundz, groundp As Single
Dim groundi As Short
' The ground value and slope are found exactly as in the Sewage branch, from columns 2 and 15 of
' this row and the row above.
If IsNumeric(.TextMatrix(.row, 2)) Then
OnLongp(igida, igidk, triplex, CSng(.TextMatrix(.row, 2)), groundz, groundp, groundi)
.col=15
If IsNumeric(groundz) Then
         .Text = makestring(groundz,True)

Else
 .Text = groundz
End If
If .row > 1 Then
    x2 = PortVal(.TextMatrix(.row, 15))
    x1 = PortVal(.TextMatrix(.row, 2))
    y1 = PortVal(.TextMatrix(.row - 1, 2))
    y2 = PortVal(.TextMatrix(.row - 1, 15))
    d2 = (x2 - y2) / (x1 - y1) * 100
    .col = 16
    If IsNumeric(d2) Then
        .Text = makestring(d2)
    Else
        .Text = d2
    End If

End If
End If
                        .Rows = .Rows + 1
                        .row = .row + 1
                        End If
                    Loop
                    FileClose(3)
                End With
            ElseIf labeltype.Text = "Cables" Then

            End If
        End Select
        ' This last close covers paths where no branch closed file 3, such as Cables or a W23
        ' outside 0 to 2.
        FileClose(3)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
nekscre:
        errnum = Err.Number
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Error 52 leaves the method with the cursor already reset. Any other error returns to the
        ' statement after the one that failed, so loading carries on past a single bad value.
        If Err.Number = 52 Then
            Exit Sub
        Else
            Resume Next
        End If
    End Sub
End Class

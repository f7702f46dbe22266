' Saves the form's point list to a file picked in a save dialog, using the text format chosen by
' the dialog's filter index. Saveas_button_Click reads the parameters and warns when block mode
' limits output to the selected rows. It then adjusts the extension for some formats and either
' passes the file name to converter objects or builds the lines itself. Each line it builds
' depends on CoorFindFromList first filling the shared fields findn, findx, findY, findh and gCOD
' for one point. For the Leica GSI and GRE indexes, MakeLeicaFormat turns those fields into one
' record per point.
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Imports Scripting
Imports Microsoft.Win32
Imports Alrevan.GeneralParameters
Imports Alrevan.functions

Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form

    Private Sub Saveas_button_Click()

        Dim l, v As Short
        Dim n, answer As Integer
        Dim d As String

        Dim kappa, files, files2, pippo As String

        Dim param As Parameters

        Dim linesCreated As New List(Of String)

        ' Fills param: param.lang translates every message, param.ASCI picks the default filter
        ' and param.coordinates can override the start folder.
        GlobalParams.generalParam.readparameters(param)

        If IsNothing(lastFileName) Then
            lastFileName = ""
        End If

        ' CheckState 1 means checked. MsgBox returns 2 for Cancel, which ends the save before the
        ' dialog opens; OK continues.
        If (Block_mode.CheckState = 1) Then
            answer = MsgBox(convertstring("Block mode is on", param.lang) & vbLf & convertstring("Saving only block section", param.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", param.lang))
            If (answer = 2) Then
                Exit Sub
            End If

        End If

        ' The handler is set only after the block mode prompt, so errors before this point are not
        ' routed to L1.
        On Error GoTo L1

again1:

        With SaveFileDialog1
            .Title = convertstring("Save as text file", param.lang)
            ' The order of the filters fixes the index v used below: 1 All, 2 Reg, 3 Area/Job, 4
            ' Med, 5 Rw5, 6 Topcon, 7 Reg for mapit, 8 gsi, 9 gre 16bit, 10 gre 8bit, 11 CRD, 12
            ' NTS600, 13 REG names. Reordering the filters changes which Select Case branch runs.
            .Filter = "All Files (*.*)|*.*|Reg Files (*.Reg)|*.reg|Area,Job Files (*.Are,*.Job)|*.are;*.job|Med Files (*.med)|*.med|Topcon700/HP48 Files (*.Rw5)|*.rw5|Topcon700/720/7000 (*.xyz/*.*)|*.xyh;*.*|Reg for mapit (*.Reg)|*.reg|Leica gsi format (*.*)|*.*|Leica gre format 16bit (*.*)|*.*|Leica gre format 8bit (*.*)|*.*|Sokkia CRD (*.crd*)|*.crd|NTS600 (*.dat)|*.dat|REG names (*.Rgn)|;"

            .FileName = lastFileName

            .InitialDirectory = lastDirect
            If param.ASCI = 1 Then
                .FilterIndex = 3
            Else
                .FilterIndex = 1
            End If

            pippo = param.coordinates
            ' A non-empty coordinates folder from the parameters replaces lastDirect as the start
            ' folder.
            If pippo <> "" Then
                .InitialDirectory = pippo
            End If

            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                If (lastFileName) <> "" Then
                    If (Len(lastFileName) - GetDir(lastFileName)) > 2 Then
                        lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
                    End If
                End If

                ' l = 1 tells the handler at L1 that the dialog phase is still active.
                l = 1
                v = .FilterIndex
                d = .FileName

                lastFileName = d

                ' Index 2 rebuilds the name through TSECT1.cut_point and adds a .Reg suffix, and
                ' index 13 does the same with .Rgn.
                If v = 2 Then
                    d = TSECT1.cut_point(d) & ".Reg"
                End If

                If v = 13 Then
                    d = TSECT1.cut_point(d) & ".Rgn"
                End If

                ' The test ignores case, so "pts.GSI" is kept as it is, while "pts" becomes
                ' "pts.gsi".
                If v = 8 And LCase(Strings.Right(d, 4)) <> ".gsi" Then
                    d = d & ".gsi"
                End If

                ' The overwrite check uses d after the Reg/Rgn/gsi extension change. Cancel reopens
                ' the dialog with l still 1.
                If d <> "" And Dir$(d) <> "" Then

                    answer = MsgBox(convertstring("File name already exist!, overwrite?", param.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", param.lang))
                    If answer = 2 Then
                        GoTo again1
                    End If

                End If

            Else

                Exit Sub
            End If

        End With

L0:
        ' FileClose with no arguments closes every file opened with FileOpen, so file number 1 is
        ' free for the cases below.
        FileClose()
        l = 0

        Cursor.Current = Cursors.WaitCursor
        ' Indexes 4, 5, 6, 11 and 12 pass SaveFileDialog1.FileName rather than d. Those indexes
        ' never change d, so both hold the same name.
        Select Case v
            Case 2
                convertCivil.ConvertTxttoReg(d)
            Case 3
                convertCivil.convertciviltogeo(LayersName("Topopointsnames"), d, Block_mode.CheckState)

            Case 4
                convertCivil.ConvertTOMED(SaveFileDialog1.FileName)
            Case 5
                convertCivil.SaveASRw5(SaveFileDialog1.FileName)
            Case 6
                convertCivil.saveasTOPCON700(SaveFileDialog1.FileName, Coorlist, Tpontslist, Block_mode.CheckState)

            ' The GSI and GRE formats write one record per point that is found. coorcount counts
            ' only the written points, so if the second point is skipped, the third point gets
            ' number 2.
            Case 8, 9, 10
                Dim coorcount = 0
                FileOpen(1, d, OpenMode.Output)

                If (Block_mode.CheckState = 1) Then

                    ' In block mode, row n of Coorlist must correspond to Tpontslist(n), because
                    ' the selection is read by the same index.
                    For n = 0 To Tpontslist.Count - 1

                        If Coorlist.Items.Item(n).Selected Then

                            Call CoorFindFromList(Tpontslist(n))

                            ' Points whose findx comes back as -5000.555 are left out of the file.
                            If findx <> -5000.555 Then
                                coorcount += 1
                                kappa = MakeLeicaFormat(coorcount, v)
                                PrintLine(1, kappa)

                            End If

                        End If

                    Next
                Else

                    For n = 0 To Tpontslist.Count - 1

                        Call CoorFindFromList(Tpontslist(n))

                        If findx <> -5000.555 Then
                            coorcount += 1
                            kappa = MakeLeicaFormat(coorcount, v)
                            PrintLine(1, kappa)

                        End If

                    Next

                End If

                FileClose()
            Case 11
                convertCivil.ConvertToCRD(SaveFileDialog1.FileName)
            Case 12
                CovnertFormat.NTS660MeasureSet(SaveFileDialog1.FileName, Block_mode.CheckState)
            Case 13
                ' REG names writes one line per point with the name, x, y and h separated by
                ' single spaces. The Space(50) value is replaced on the next line.
                FileOpen(1, d, OpenMode.Output)

                If (Block_mode.CheckState = 1) Then

                    For n = 0 To Tpontslist.Count - 1

                        If Coorlist.Items.Item(n).Selected Then

                            Call CoorFindFromList(Tpontslist(n))

                            If findx <> -5000.555 Then
                                kappa = Space(50)
                                kappa = findn & " " & makestring(findx) & " " & makestring(findY) & " " & makestring(findh)

                                PrintLine(1, kappa)

                            End If

                        End If

                    Next
                Else

                    For n = 0 To Tpontslist.Count - 1

                        Call CoorFindFromList(Tpontslist(n))

                        If findx <> -5000.555 Then
                            kappa = Space(50)
                            kappa = findn & " " & makestring(findx) & " " & makestring(findY) & " " & makestring(findh)

                            PrintLine(1, kappa)

                        End If

                    Next
                End If

                FileClose()

            ' The indexes not caught by earlier cases end here, which in practice are 1 and 7.
            ' These lines are collected in linesCreated and written in one step at the end.
            Case Else

                If (Block_mode.CheckState = 1) Then
                    For n = 0 To Tpontslist.Count - 1

                        If Coorlist.Items.Item(n).Selected Then

                            If v = 1 Or v = 2 Or v = 7 Then

                                Call CoorFindFromList(Tpontslist(n))

                                If findx <> -5000.555 Then
                                    ' Each record starts as a 50-character blank line. Mid
                                    ' overwrites only the given columns and never changes the
                                    ' length.
                                    kappa = Space(50)
                                    ' Index 7 layout: the first 6 characters of the name go in
                                    ' columns 4-9, with x right-aligned in 11-20, y in 21-30 and h
                                    ' in 31-40. h is left blank when findh is -5000, and the code
                                    ' goes in columns 45-49.
                                    If v = 7 Then
                                        If Len(findn) > 0 Then
                                            Mid(kappa, 4, 6) = Strings.Left(findn, 6)
                                        End If

                                        files = makestring(findx)
                                        files = Space(10 - Len(files)) & files
                                        Mid(kappa, 11, 10) = files

                                        files = makestring(findY)
                                        files = Space(10 - Len(files)) & files
                                        Mid(kappa, 21, 10) = files

                                        If findh <> -5000 Then
                                            files = makestring(findh)
                                        Else : files = ""
                                        End If

                                        files2 = Space(10)
                                        ' RSet right-aligns the height inside the 10-character
                                        ' field, which gives the same padding as the Space prefix
                                        ' used for x and y.
                                        files2 = RSet(files, Len(files2))
                                        Mid(kappa, 31, 10) = files2

                                        If (gCOD <> "") Then

                                            Mid(kappa, 45, 5) = Trim(gCOD)
                                        End If
                                    Else

                                        ' Index 1 layout: a name shorter than 6 characters is
                                        ' right-aligned in columns 1-6, so "P12" becomes "   P12".
                                        ' The coordinates use the same columns as index 7.
                                        If Len(findn) > 0 Then
                                            files = Strings.Left(findn, 6)
                                            If Len(findn) < 6 Then
                                                files = Space(6 - Len(files)) & files
                                            End If
                                            Mid(kappa, 1, 6) = files
                                        End If

                                        files = makestring(findx)
                                        files = Space(10 - Len(files)) & files
                                        Mid(kappa, 11, 10) = files

                                        files = makestring(findY)
                                        files = Space(10 - Len(files)) & files
                                        Mid(kappa, 21, 10) = files

                                        If findh <> -5000 Then
                                            files = makestring(findh)
                                        Else : files = ""
                                        End If

                                        files = Space(10 - Len(files)) & files
                                        Mid(kappa, 31, 10) = files

                                        ' The two-character cut is written back into the shared
                                        ' gCOD, so the shortened code stays in place after this
                                        ' point.
                                        If Len(gCOD) >= 2 Then
                                            gCOD = Strings.Left(gCOD, 2)
                                        End If

                                        If (gCOD <> "") Then

                                            ' The code ends at column 2 and overwrites the start
                                            ' of the name field. Code "AB" with name "   P12"
                                            ' gives "AB P12", and code "A" goes in column 2 only.
                                            Mid(kappa, 3 - Len(gCOD), Len(gCOD)) = Trim(gCOD)

                                        End If
                                    End If

                                    linesCreated.Add(kappa)

                                End If

                            End If
                        End If
                    Next
                Else
                    ' Without block mode, every entry of Tpontslist is looked up, whatever its
                    ' selection state.
                    For n = 0 To Tpontslist.Count - 1

                        If v = 1 Or v = 2 Or v = 7 Then

                            Call CoorFindFromList(Tpontslist(n))

                            If findx <> -5000.555 Then
                                kappa = Space(50)
                                If v = 7 Then
                                    If Len(findn) > 0 Then
                                        Mid(kappa, 4, 6) = Strings.Left(findn, 6)
                                    End If

                                    files = makestring(findx)
                                    files = Space(10 - Len(files)) & files
                                    Mid(kappa, 11, 10) = files

                                    files = makestring(findY)
                                    files = Space(10 - Len(files)) & files
                                    Mid(kappa, 21, 10) = files

                                    If findh <> -5000 Then
                                        files = makestring(findh)
                                    Else : files = ""
                                    End If

                                    files2 = Space(10)
                                    files2 = RSet(files, Len(files2))
                                    Mid(kappa, 31, 10) = files2

                                    If (gCOD <> "") Then

                                        Mid(kappa, 45, 5) = Trim(gCOD)
                                    End If
                                Else

                                    If Len(findn) > 0 Then
                                        files = Strings.Left(findn, 6)
                                        If Len(findn) < 6 Then
                                            files = Space(6 - Len(files)) & files
                                        End If
                                        Mid(kappa, 1, 6) = files
                                    End If

                                    files = makestring(findx)
                                    files = Space(10 - Len(files)) & files
                                    Mid(kappa, 11, 10) = files

                                    files = makestring(findY)
                                    files = Space(10 - Len(files)) & files
                                    Mid(kappa, 21, 10) = files

                                    If findh <> -5000 Then
                                        files = makestring(findh)
                                    Else : files = ""
                                    End If

                                    files = Space(10 - Len(files)) & files
                                    Mid(kappa, 31, 10) = files

                                    If Len(gCOD) >= 2 Then
                                        gCOD = Strings.Left(gCOD, 2)
                                    End If

                                    If (gCOD <> "") Then

                                        Mid(kappa, 3 - Len(gCOD), Len(gCOD)) = Trim(gCOD)

                                    End If
                                End If
                                linesCreated.Add(kappa)
                            End If
                        End If
                    Next

                End If
                ' WriteAllLines creates or replaces d. If no point was found, the result is an
                ' empty file.
                Call IO.File.WriteAllLines(d, linesCreated.ToArray())

        End Select
        GoTo L3

' While l is 1 (after the dialog, before L0), an error jumps straight to writing and skips the
' overwrite question. Once l is 0, every error ends at L3, which restores the cursor; other than
' 32755 the open file is closed and the error is shown, so a partly written file can remain.
L1:
        If l = 1 Then
            Resume L0
        End If

        If Err.Number = 32755 Then
            Resume L3
        End If

        FileClose()
        MsgBox(Err.Description, MsgBoxStyle.Critical, convertstring("Warning!", param.lang))

L3:
        Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Builds one Leica record from the shared find* fields and gCOD. It returns the header word
    ''' followed by the x, y, h and code words, each 24 characters and separated by spaces.
    ''' </summary>
    Function MakeLeicaFormat(ByRef CoorIndex As Object, ByRef mode As Int16) As String
        ' The 8-bit GRE mode is handed to MakeLeicaFormat8Bit before the error handler is set.
        If mode = 10 Then
            Return MakeLeicaFormat8Bit(CoorIndex, mode)
        End If
        On Error GoTo L0

        Dim stringa1, stringa2, stringa3, stringa As String
        Dim val1, valcod As String
        Dim vecvali As String
        Dim xp, yp, hp

        ' Str puts a leading space before a positive number, which Trim removes on the next line.
        val1 = Str(CoorIndex) : stringa = Space(25) : vecvali = Space(24) : stringa1 = Space(24) : stringa2 = Space(24) : valcod = Space(24)

        val1 = Trim(val1)
        Mid(stringa, 1, 25) = "*110000+0000000000000000 "
        ' Mode 9 drops the leading '*', so its header is 24 characters instead of 25. In mode 8,
        ' record 12 gives "*110012+…"; in mode 9 it gives "110012+…".
        If mode = 9 Then : stringa = Mid(stringa, 2, 24) : End If
        If mode = 8 Then
            Mid(stringa, 8 - Len(val1), Len(val1)) = val1
        Else
            Mid(stringa, 7 - Len(val1), Len(val1)) = val1
        End If

        ' The name is right-aligned to end one column before the last, which keeps the trailing
        ' space separator. A name that would start before column 1 raises an error, and L0 then
        ' returns an empty record.
        Mid(stringa, Len(stringa) - Len(findn), Len(findn)) = findn

        xp = makeC(findx)
        ' Keeps everything except the last four characters, then adds back the last three. This
        ' drops the fourth character from the end, so "ABCDEFG" becomes "ABCEFG".
        xp = Strings.Left(xp, Len(xp) - 4) & Strings.Right(xp, 3)

        Mid(vecvali, 1, 24) = "81..10+0000000000000000 "

        ' The value ends at column 23, so column 24 stays a space separator. The same rule applies
        ' to the y and h words.
        Mid(vecvali, 24 - Len(Trim(xp)), Len(Trim(xp))) = Trim(Str(xp))

        yp = makeC(findY)
        yp = Strings.Left(yp, Len(yp) - 4) & Strings.Right(yp, 3)

        Mid(stringa1, 1, 24) = "82..10+0000000000000000 "

        Mid(stringa1, 24 - Len(Trim(yp)), Len(Trim(yp))) = Trim(Str(yp))

        ' A missing height of -5000 is written as 0, and the change is stored in the shared findh.
        If findh = -5000 Then
            findh = 0
        End If

        hp = makeC(findh)
        hp = Strings.Left(hp, Len(hp) - 4) & Strings.Right(hp, 3)

        Mid(stringa2, 1, 24) = "83..10+0000000000000000 "
        Mid(stringa2, 24 - Len(Trim(Str(hp))), Len(Trim(Str(hp)))) = Trim(Str(hp))

        If findh <> -5000 Then
            stringa3 = stringa & vecvali & stringa1 & stringa2
        Else
            stringa3 = stringa & vecvali & stringa1
        End If

        ' In mode 8 an empty code becomes "0", so a code word is always added. The "0" is stored
        ' in gCOD.
        If mode = 8 And gCOD = "" Then : gCOD = "0" : End If

        If (gCOD <> "") Then
            Mid(valcod, 1, 24) = "71..10+0000000000000000 "
            Mid(valcod, 24 - Len(Trim(gCOD)), Len(Trim(gCOD))) = Trim(gCOD)
            stringa3 = stringa3 + valcod
        End If

        ' Removes the trailing space of the last word, so the record does not end with a
        ' separator.
        MakeLeicaFormat = Strings.Left(stringa3, Len(stringa3) - 1)

        Exit Function
' Any error returns an empty string, which the caller still writes to the file as a blank line.
L0:

        MakeLeicaFormat = ""

        Exit Function

    End Function

End Class

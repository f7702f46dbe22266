' Imports a cross-section file picked in the open dialog into the section tables, choosing the
' parser from the dialog's filter index. Tab-delimited text (index 4) and LDD files (index 7) are
' first converted to temporary files. Text, Sec, CS-out and LDD files are then pre-scanned through
' file number 3 to choose among a multi-section load, a single-table load and a layer load.
' Templates, Geopak, coordinate and Roads files branch off at label 508. File number 3 is shared
' by the scan and the loaders, so it is closed and reopened before each pass, and every path
' reaching label 511 except templates reloads the section list and recomputes slopes.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports stdole
Imports System.IO

Partial Module ROADS
    
#Region "Load"
    Public Sub LoadFrom(ByRef lang As Short)
        ' Any runtime error goes to err_. err_ closes file 3, resets the progress bar and cursor,
        ' and shows the error message.
        On Error GoTo err_

        ' SecAll2 and NewSecAll2 are used only by the template branch, where ReadTemplate fills
        ' them and PutSec stores them.
        Dim SecAll2 As New SectAll2
        Dim NewSecAll2 As New NewSectAll2
        NewSecAll2.Initialize()
        SecAll2.Initialize()
        Dim L As Short
        Dim layerType As Object
        Dim SheetData As String
        Dim answer2 As Object
        Dim table As String
        Dim Table1 As String
        Dim answer3 As Single
        Dim grid As Object
        Dim layerGrid As Object
        Dim answer4 As Object
        Dim strline As Object
        Dim acadstr As String
        Dim solo1 As String
        Dim WHICHSECTION As String
        Dim solo As Boolean
        Dim companyFound As Boolean
        Dim tmpFileName As String
        Dim strFileName As String

        ' Senders is set to 0 just before the Select, so Case 0 runs and all eight filters are
        ' offered.
        Senders = 0
        Dim nrow As Short
        ' The selected section row is kept so it can be selected again once the data is reloaded.
        nrow = RoadSection.SectionsList.row

        RoadSection.OpenFileDialog1.FileName = ""
        Select Case Senders
            Case 0
                RoadSection.OpenFileDialog1.Filter = "Roads (*.Pas)|*.Pas|Sec files (*.sec)|*.Sec;*.sec|CS-out files (*.out)|*out|Text (Tab delimited) (*.txt)|*.txt|Roads Template (*.Tml)|*.tml|Geopak sections (*.Xsr)|*.xsr|LDD Sections (*.*)|*.*|Cross Sections coordinates (*.*)|*.*"
                ' FilterIndex is 1-based, so 5 preselects the Roads Template entry.
                RoadSection.OpenFileDialog1.FilterIndex = 5
            Case 1
                RoadSection.OpenFileDialog1.Filter = "Roads Template (*.Tml)|*.tml"
                RoadSection.OpenFileDialog1.FilterIndex = 2
        End Select

        ' This local copy of the chosen filter is read only by the key tests in the scan loop;
        ' every other test reads the dialog again.
        Dim FilterIndex As Short
        RoadSection.OpenFileDialog1.FileName = eworks.lastFileName
        RoadSection.OpenFileDialog1.InitialDirectory = eworks.lastDirect
        If RoadSection.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            FilterIndex = RoadSection.OpenFileDialog1.FilterIndex
        Else : Exit Sub
        End If
        sFileName = RoadSection.OpenFileDialog1.FileName
        strFileName = Right(sFileName, 3)

        eworks.lastFileName = sFileName
        ' lastDirect is the full name shortened by GetDir's result plus one character, and it is
        ' offered as the starting folder next time.
        eworks.lastDirect = Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)

        ' convertExcellTXT_Sec writes a converted copy to temp2.tmp, and its return code steers
        ' the import: 6 and 7 keep the original file, 7 jumps straight to the table choice where
        ' only ditch targets accept it, and any other code switches to the temp file. Later, L = 5
        ' makes keys be read up to the first space, and L = 6 sends the load to LoadTXTAllLevel.
        If RoadSection.OpenFileDialog1.FilterIndex = 4 Then
            tmpFileName = AppPath & "\" & "temp2.tmp"
            L = convertExcellTXT_Sec(eworks.lastFileName, tmpFileName, 0)
            If L = 6 Then
                sFileName = eworks.lastFileName
                RoadSection.OpenFileDialog1.FileName = sFileName
            ElseIf L = 7 Then
                sFileName = eworks.lastFileName
                RoadSection.OpenFileDialog1.FileName = sFileName
                GoTo 500
            Else
                RoadSection.OpenFileDialog1.FileName = tmpFileName
                sFileName = tmpFileName
            End If
        End If
510:    RoadSection.Refresh()

        ' Only Sec (2), CS-out (3), text (4) and LDD (7) files are pre-scanned; every other index
        ' goes to label 508.
        If Not (RoadSection.OpenFileDialog1.FilterIndex = 2 Or _
            RoadSection.OpenFileDialog1.FilterIndex = 3 Or _
            RoadSection.OpenFileDialog1.FilterIndex = 4 Or _
            RoadSection.OpenFileDialog1.FilterIndex = 7) Then GoTo 508

        ' The LDD file is converted into temp6.tmp, and tmpFileName keeps that path so the same
        ' file can be reopened for loading.
        If RoadSection.OpenFileDialog1.FilterIndex = 7 Then
            tmpFileName = AppPath & "\temp6.tmp"
            ConvertSections_LDDtoSEC(tmpFileName, RoadSection.OpenFileDialog1.FileName)
            FileClose(3)
            FileOpen(3, tmpFileName, OpenMode.Input)
        Else
            FileClose(3)
            FileOpen(3, RoadSection.OpenFileDialog1.FileName, OpenMode.Input)
        End If
        ' c only counts the scanned lines here; later it serves as the loop counter when lines are
        ' split.
        Dim c As Object = 0

        ' Each nonblank line's key (its first three characters, or its first space-delimited token
        ' for text files with L = 5) is compared with the previous key in solo1. For keys "1",
        ' "1", "2" solo is set at the third line. If every line shares one key, solo stays False
        ' and control falls through to label 500 as a single-table file.
        Do While EOF(3) = False
            acadstr = LineInput(3)
            If acadstr <> "" Then
                Dim k As Short
                Dim Buff As String
                k = 1

                If FilterIndex = 4 And L = 5 Then
                    Buff = ReadUntilSpace(acadstr, k)
                Else
                    Buff = Left(acadstr, 3)
                End If
                c = c + 1

                ' And binds tighter than Or, so this is (key changed and a previous key exists) Or
                ' (end of file on a Sec file); solo1 starts empty, so the first line never
                ' triggers it.
                If Buff <> solo1 And solo1 <> "" Or (EOF(3) = True And RoadSection.OpenFileDialog1.FilterIndex = 2) Then
                    solo = True
                    solo1 = Buff
                    If RoadSection.OpenFileDialog1.FilterIndex <> 4 Then
                        ' The rest of the file is read: a key of "4" anywhere sets companyFound,
                        ' and a change between consecutive nonblank keys sets FLAG5.
                        If Trim(Left(acadstr, 3)) = "4" Then companyFound = True
                        Do While EOF(3) = False
                            acadstr = LineInput(3)
                            If Trim(Left(acadstr, 3)) = "4" Then companyFound = True

                            ' A blank key resets SheetData to empty, so keys "1", blank, "2" are
                            ' never compared and do not set FLAG5.
                            If SheetData <> "" And Trim(Left(acadstr, 3)) <> "" Then
                                If SheetData <> Trim(Left(acadstr, 3)) Then
                                    FLAG5 = True
                                End If
                            End If
                            SheetData = Trim(Left(acadstr, 3))
                        Loop
                    Else
                        ' For text files a key change alone sets FLAG5.
                        FLAG5 = True
                    End If
                    Exit Do
                Else
                    k = 1
                    If (FilterIndex = 4) And (L = 5) Then
                        solo1 = ReadUntilSpace(acadstr, k)
                    Else
                        solo1 = Left(acadstr, 3)
                    End If
                End If
            End If
        Loop

        FileClose(3)
        ' The file is reopened from the start for loading; for LDD input the temp file becomes
        ' sFileName.
        If solo Then
            If RoadSection.OpenFileDialog1.FilterIndex = 7 Then
                FileClose(3)
                FileOpen(3, tmpFileName, OpenMode.Input)
                sFileName = tmpFileName
            Else
                FileClose(3)
                FileOpen(3, RoadSection.OpenFileDialog1.FileName, OpenMode.Input)
            End If

            acadstr = LineInput(3)

            ' Reaching end of file after a single LineInput means the whole file came back as one
            ' line, so it is split on line feeds into temp5.tmp and scanned again.
            If EOF(3) = True Then
                FileClose(3)
                FileOpen(3, sFileName, OpenMode.Input)
                acadstr = LineInput(3)

                If acadstr <> "" Then
                    FileClose(3)
                    FileOpen(3, AppPath & "\" & "temp5.tmp", OpenMode.Output)
                    solo1 = 0
                    ' solo1 and SheetData hold character positions here. For "ab" & LF & "cd":
                    ' InStr finds 3, so Mid(…, 1, 2) writes "ab" and solo1 becomes 3; no further
                    ' LF gives SheetData = 6, Mid(…, 4, 2) writes "cd", and 6 >= 5 ends the loop.
                    For c = 1 To Len(acadstr)
                        SheetData = InStr(solo1 + 1, acadstr, Chr(10))
                        If SheetData = 0 Then SheetData = Len(acadstr) + 1
                        PrintLine(3, Mid(acadstr, solo1 + 1, SheetData - solo1 - 1))
                        solo1 = SheetData
                        If SheetData >= Len(acadstr) Then Exit For
                    Next c
                    FileClose(3)
                    FileOpen(3, AppPath & "\" & "temp5.tmp", OpenMode.Input)
                    ' This is the same key check as the first scan, run over the split lines;
                    ' SheetData is cleared so the first line is not compared.
                    SheetData = ""
                    Do While EOF(3) = False
                        acadstr = LineInput(3)
                        If Trim(Left(acadstr, 3)) = "4" Then companyFound = True
                        If SheetData <> "" And Trim(Left(acadstr, 3)) <> "" Then
                            If SheetData <> Trim(Left(acadstr, 3)) Then FLAG5 = True
                        End If
                        SheetData = Trim(Left(acadstr, 3))
                    Loop
                    FileClose(3)
                    FileOpen(3, AppPath & "\" & "temp5.tmp", OpenMode.Input)

                    ' From here on the loaders read temp5.tmp instead of the selected file.
                    sFileName = AppPath & "\" & "temp5.tmp"
                End If
            Else
                FileClose(3)
                FileOpen(3, sFileName, OpenMode.Input)
            End If
            ' When FLAG5 is set, the file is loaded as multiple sections by LoadTxtAll or
            ' GetIdanSecNFast; otherwise the user picks one table and GetIdanSec fills it.
            If FLAG5 Then
                If RoadSection.OpenFileDialog1.FilterIndex = 4 Then
                    sFileName = eworks.lastFileName
                    ' LoadTxtAll receives the original text file, not temp2.tmp.
                    RoadSectLayers.LoadTxtAll(sFileName)
                ElseIf RoadSection.OpenFileDialog1.FilterIndex = 3 Or RoadSection.OpenFileDialog1.FilterIndex = 2 Then
                    Dim newt As String
                    Dim FirstStation As String
                    ' Stations are stored multiplied by 100: a first station of "1250" is shown as
                    ' 12.5, and entering 13 gives "1300". An empty answer keeps the first station,
                    ' and the new value is passed only when it differs; otherwise an empty string
                    ' is passed.
                    FirstStation = Trim(ReturnFirstStationFromOut(RoadSection.OpenFileDialog1.FileName))
                    newt = InputBox("You first station is " & CStr(MyCsng(FirstStation) / 100) & "." & vbCr & "Enter new station:", AppVerName, MyCsng(FirstStation) / 100)
                    If newt <> "" Then
                        newt = Trim(Str(MyCsng(newt) * 100))
                    Else
                        newt = FirstStation
                    End If
                    If newt <> FirstStation Then
                        GetIdanSecNFast(sFileName, WHICHSECTION, companyFound, newt)
                    Else
                        GetIdanSecNFast(sFileName, WHICHSECTION, companyFound, "")
                    End If
                Else
                    GetIdanSecNFast(sFileName, WHICHSECTION, companyFound, "")
                End If
                FileClose(3)
            Else

                Dim d As New RoadWich
                d.Which.BringToFront()
                d.ShowDialog()
                ' A W19 of -55 after the dialog ends the import before anything is deleted.
                If W19 = -55 Then FileClose(3) : Exit Sub
                WhichTable19(W19, Table1, table, grid)
                Windows.Forms.Cursor.Current = Cursors.Default
                ' MsgBox style 1 shows OK and Cancel, and a return of 2 is Cancel, so declining
                ' leaves every table untouched.
                answer2 = MsgBox(convertstring("About to erase all old", lang) & "  " & table & " " & convertstring("data", lang), 1, convertstring("Warning", lang))
                Windows.Forms.Cursor.Current = Cursors.Default
                If answer2 = 2 Then Exit Sub
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1
                table = Globalvalue & "names"
                ' The names table and the chosen table, both prefixed with Globalvalue, are
                ' emptied before GetIdanSec refills them.
                db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
                table = Globalvalue & Table1
                db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)

                table = Globalvalue & Table1
                FileClose(3)
                FileOpen(3, sFileName, OpenMode.Input)

                WHICHSECTION = ""
                GetIdanSec(sFileName, Table1, WHICHSECTION, "")
                FileClose(3)
            End If
            ' finish2 only jumps on to 511, so this skips the single-table path below.
            GoTo finish2
        End If
500:    If L <> 6 Then
            ' This point is reached when the scan found a single key, or directly for text files
            ' that convert as ditch files (L = 7).
            RoadSectLayers.WhichType = True
        End If

        Dim d3 As New RoadWich
        d3.Which.BringToFront()
        d3.ShowDialog()
        If W19 = -55 Then Exit Sub
        ' A W191 other than 0 and 100 on a non-ditch file picks one layer by name from AllLayers,
        ' AllDesignLayers or AllStructureLayers for W19 0, 1 or 2, and layerGrid = 1 limits the
        ' later delete to that layer.
        If W191 <> 0 And W191 <> 100 And L <> 7 Then
            Select Case W19
                Case 0
                    strline = RoadSect.AllLayers(W191).LayerName
                    table = strline
                    layerType = 0
                Case 1
                    strline = RoadSect.AllDesignLayers(W191).LayerName
                    table = strline
                    layerType = 1
                Case 2
                    strline = RoadSect.AllStructureLayers(W191).LayerName
                    table = strline
                    layerType = 2
            End Select
            ' layerType is overwritten with W19, so it matches the Case values above only for W19
            ' 0 to 2.
            layerType = W19
            layerGrid = 1
        Else
            ' Targets 3 and 4 accept only ditch files, which LoadDitches loads without any delete;
            ' every other target rejects a ditch file.
            If W19 = 3 Or W19 = 4 Then
                If L <> 7 Then
                    Windows.Forms.Cursor.Current = Cursors.Default
                    answer3 = MsgBox(convertstring("Not a ditch file.", lang) & "    ", 64, convertstring("Error message", lang))
                    Exit Sub
                Else
                    RoadSectLayers.LoadDitches(sFileName, W19)
                    GoTo fine2
                End If
            Else
                If L = 7 Then
                    Windows.Forms.Cursor.Current = Cursors.Default
                    answer3 = MsgBox(convertstring("This a ditch file.", lang) & "    ", 64, convertstring("Error message", lang))
                    Exit Sub
                Else
                    WhichTable19(W19, Table1, table, grid)
                End If
            End If
        End If
501:    Windows.Forms.Cursor.Current = Cursors.Default
        answer2 = MsgBox(convertstring("About to erase all old", lang) & "  " & table & " data", 1, convertstring("Warning", lang))
        Windows.Forms.Cursor.Current = Cursors.Default
        If answer2 = 2 Then Exit Sub
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1
        table = Globalvalue & "names"
        If layerGrid = 1 Then
            table = Globalvalue & "sectLayers"
            Table1 = "sectLayers"
            ' Only rows whose typeL and nameL match are removed. Single quotes in the layer name
            ' are doubled so the SQL literal stays intact, so O'Neil becomes 'O''Neil'.
            db.Execute("delete * from " & table & " " & "where typeL=" & layerType & " " & "and nameL='" & Replace(CStr(strline), "'", "''") & "'  ", System.Reflection.Missing.Value)
        Else
            table = Globalvalue & "names"
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            table = Globalvalue & Table1
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            table = Globalvalue & Table1
        End If
        FileClose(3)
        FileOpen(3, sFileName, OpenMode.Input)

        WHICHSECTION = ""
        ' L = 6 text files go to LoadTXTAllLevel with the chosen target. CS-out and Sec files get
        ' the same first-station prompt as above, and the result is passed to GetIdanSec.
        If L = 6 Then
            RoadSectLayers.LoadTXTAllLevel(sFileName, W19)
        ElseIf RoadSection.OpenFileDialog1.FilterIndex = 3 Or RoadSection.OpenFileDialog1.FilterIndex = 2 Then
            Dim newt As String
            Dim FirstStation As String
            FirstStation = Trim(ReturnFirstStationFromOut(RoadSection.OpenFileDialog1.FileName))
            newt = InputBox(convertstring("Your first station is", lang) & " " & CStr(MyCsng(Trim(FirstStation)) / 100) & "." & vbCr & convertstring("Enter new station:", lang), AppVerName, CSng(MyCsng(Trim(FirstStation)) / 100))
            If newt <> "" Then
                newt = Trim(Str(MyCsng(newt) * 100))
            Else
                newt = Trim(FirstStation)
            End If
            If Trim(newt) <> Trim(FirstStation) Then
                GetIdanSec(sFileName, Table1, WHICHSECTION, newt)
            Else
                GetIdanSec(sFileName, Table1, WHICHSECTION, "")
            End If
        Else
            GetIdanSec(sFileName, Table1, WHICHSECTION, "")
        End If
' Ditch loads jump here so that file 3 is still closed.
fine2:
        FileClose(3)
finish2:
        GoTo 511

508:    If RoadSection.OpenFileDialog1.FilterIndex = 5 Then
            ' For templates, ReadTemplate fills the two section structures from the cut_point
            ' result. While deselev is still 0 it takes element 40 of struct (or Struc) elevations
            ' and then of Dest (or Des), depending on NewFormat, and PutSec then stores the
            ' result.
            Dim CUTSTRING As String
            CUTSTRING = TSECT1.cut_point(sFileName)
            ReadTemplate(SecAll2, NewSecAll2, CUTSTRING)
            If SecAll2.NewFormat Then
                If SecAll2.deselev = 0 Then SecAll2.deselev = SecAll2.struct.Elev(40)
                If SecAll2.deselev = 0 Then SecAll2.deselev = SecAll2.Dest.Elev(40)
            Else
                If SecAll2.deselev = 0 Then SecAll2.deselev = SecAll2.Struc.Elev(40)
                If SecAll2.deselev = 0 Then SecAll2.deselev = SecAll2.Des.Elev(40)
            End If
            PutSec(SecAll2, NewSecAll2, 4)
        ElseIf RoadSection.OpenFileDialog1.FilterIndex = 6 Then
            ' For Geopak files only the chosen table is emptied; the names table is kept.
            WHICHSECTION = ""
            Dim d As New RoadWich
            d.Which.BringToFront()
            d.ShowDialog()
            If W19 = -55 Then Exit Sub
            WhichTable19(W19, Table1, table, grid)
            Windows.Forms.Cursor.Current = Cursors.Default
            answer2 = MsgBox(convertstring("About to erase all old", lang) & "  " & table & " " & convertstring("data", lang), 1, convertstring("Warning", lang))
            Windows.Forms.Cursor.Current = Cursors.Default
            If answer2 = 2 Then Exit Sub
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1
            table = Globalvalue & Table1
            db.Execute("delete * from  " & table, System.Reflection.Missing.Value)
            table = Globalvalue & Table1
            FileClose(3)
            FileOpen(3, sFileName, OpenMode.Input)

            GetGeoPackSec(sFileName, Table1, WHICHSECTION)
            FileClose(3)
            ' Raising the list's click handler shows the newly loaded sections.
            RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())


        ElseIf RoadSection.OpenFileDialog1.FilterIndex = 8 Then
            ' Coordinate files go straight to GetALLFromCoorFile with Maxdist, with no table
            ' prompt or delete here.
            GetALLFromCoorFile(sFileName, Maxdist)
        Else
            ' Only the Roads .Pas entry (index 1) reaches this branch. It empties the names,
            ' exist1, basin1 and structure1 tables before translating the file.
            answer2 = MsgBox(convertstring("About to erase all sections", lang), 1, convertstring("Warning", lang))
            If answer2 = 2 Then Exit Sub
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1
            table = Globalvalue & "names"
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            table = Globalvalue & "exist1"
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            table = Globalvalue & "basin1"
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            table = Globalvalue & "structure1"
            db.Execute("delete * from  " & table & "", System.Reflection.Missing.Value)
            Dim Sectionfile As String
            Sectionfile = TSECT1.cut_point(sFileName)

            answer4 = translateSection(Sectionfile, AppPath & "\" & "translated.sRc", AppPath & "\" & "Dtranslated.sRc")

            ' translateSection writes two .sRc files in AppPath, ReadCivilSECT reads them, and
            ' both are deleted only if Dir finds them.
            ReadCivilSECT(AppPath & "\" & "translated.sRc", AppPath & "\" & "Dtranslated.sRc")
            If Dir(AppPath & "\" & "translated.sRc") <> "" Then Kill(AppPath & "\" & "translated.sRc")
            If Dir(AppPath & "\" & "Dtranslated.sRc") <> "" Then Kill(AppPath & "\" & "Dtranslated.sRc")
        End If
511:
409:    If RoadSection.OpenFileDialog1.FilterIndex <> 5 Then

            ' All non-template loads reach this point. The list is cleared, the saved row is
            ' restored (a saved row of 0 leaves the last row chosen before deleting), the click
            ' and OK handlers are raised, and slopes are recomputed for each grid.
            RoadSection.Clear1()
            If nrow <> 0 Then RoadSection.SectionsList.row = nrow
            RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

            RoadSection.okbutton_Click(Nothing, New System.EventArgs())

            ' grid is an Object that is reused to pass each grid in turn to updateallslopes.
            grid = RoadSection.Basin
            updateallslopes(grid)

            grid = RoadSection.Structure_Renamed
            updateallslopes(grid)

        End If
        ' Redraw is set on both grids, and the progress bar is filled and finished on every path
        ' that completes.
        RoadSection.Basin.Redraw = True
        RoadSection.Structure_Renamed.Redraw = True
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
312:    Cursor.Current = Cursors.Default

        ' When LoadSection is set, the section form is maximized and brought to the front after
        ' loading.
        If RoadSectLayers.LoadSection Then
            RoadSection.WindowState = FormWindowState.Maximized
            RoadSection.Activate()
        End If
        Exit Sub
err_:   ProgressBarFinish()
        FileClose(3)
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description, 16, convertstring("Error message", lang))
    End Sub

#End Region

End Module

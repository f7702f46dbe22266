' These routines work on road section data held in a DAO database and shown on the RoadSection
' form. SaveAs1 writes the current data as a section file, a template or tab-delimited text,
' depending on the chosen filter. dH11 adds a height offset to the elevations of selected
' sections, and interpolate8 interpolates main and layer tables and then recomputes ditches.
' GetSca reads the road's vertical scales. The code reads the globals W19, W191 and W20 right
' after showing the RoadWich dialog, and ROWS3/ROWS4 after the RoadSend dialog, so those dialogs
' must come first; Globalvalue prefixes every per-road table name.
Imports DAO

Partial Module ROADS



    ''' <summary>
    ''' Shows the save dialog, asks for a level where the format needs one, confirms any overwrite
    ''' and then hands off to the writer for the chosen filter index.
    ''' </summary>
    Sub SaveAs1()
        On Error GoTo err_

        Dim xx As New SectAll2, SectAll6 As New NewSectAll2
        Dim strname As String, name2 As String, sectopen As Object

        SectAll6.Initialize()
        xx.Initialize()

        Dim param As New GeneralParameters.Parameters

        generalParam.readparameters(param)

        Cursor.Current = Cursors.Default


        RoadSection.SaveFileDialog1.FileName = ""

        RoadSection.SaveFileDialog1.Title = convertstring("Save table as section or template", param.lang) & " " & convertstring(" file", param.lang) & " "


        RoadSection.SaveFileDialog1.Filter = "Section (*.Sec)|*.Sec|Template (*.Tml)|*.tml|Tab delimited (*.txt)|*.txt"


        ' Index 2 preselects the Template entry of the three filters.
        RoadSection.SaveFileDialog1.FilterIndex = 2

        RoadSection.SaveFileDialog1.FileName = lastFileName


        ' An empty remembered directory falls back to the Templates folder under the application
        ' path.
        If lastDirect = "" Then lastDirect = AppPath + "\Templates"

        RoadSection.SaveFileDialog1.InitialDirectory = lastDirect

' Declining an overwrite jumps back here and shows the dialog again.
TryAgain:
        If RoadSection.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then _
            Exit Sub

        lastFileName = RoadSection.SaveFileDialog1.FileName

        ' Keeps the leading part of the path, dropping GetDir's count plus one separator
        ' character, so the next save opens in the same folder.
        lastDirect = Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)

        If RoadSection.SaveFileDialog1.FilterIndex = 1 Then
            Dim Form As New RoadWich

            Form.Which.Items.Add(convertstring("All levels", param.lang))
            Form.Which.BringToFront()
            Form.ShowDialog()

            ' A W19 of -55 after the level dialog ends the save without writing anything.
            If W19 = -55 Then
                Exit Sub
            End If

            WhichTable19(W19, strname, name2, sectopen)

            ' The table name is the road prefix Globalvalue followed by the table name from
            ' WhichTable19, replacing the name2 that call set.
            name2 = Globalvalue & strname
        End If
        Dim filenameA As String
        filenameA = RoadSection.SaveFileDialog1.FileName

        ' Dir returns a non-empty name only when the file already exists.
        If Dir(filenameA) <> "" Then
            Dim iret1 As Object

            iret1 = MsgBox(convertstring("File name already exist!, overwrite?", param.lang), MsgBoxStyle.YesNo, convertstring("Warning!", param.lang))

            If iret1 = vbNo Then

                GoTo TryAgain

            End If

        End If

        Cursor.Current = Cursors.WaitCursor

        RoadSection.Refresh()

        If RoadSection.SaveFileDialog1.FilterIndex = 1 Then
            Savesect(cut_point(RoadSection.SaveFileDialog1.FileName) & ".Sec", name2, strname, W19)
        ElseIf RoadSection.SaveFileDialog1.FilterIndex = 2 Then

            ' Templates are written only when EleDH is 1 and the Elevation1 control is visible;
            ' otherwise the user is warned and nothing is written.
            If Not (EleDH = 1 And RoadSection.Elevation1.Visible) Then
                Cursor.Current = Cursors.Default

                MsgBox(convertstring("This option is applicable in relative dH mode only.", param.lang), vbOKOnly, convertstring("Warning!", param.lang))

                Exit Sub

            End If

            Dim file1 As String = cut_point(RoadSection.SaveFileDialog1.FileName)

            ' GetSec fills both section structures, and NewFormat is set before writetemplate
            ' reads them.
            GetSec(xx, SectAll6)
            xx.NewFormat = True
            writetemplate(xx, SectAll6, file1)
        ElseIf RoadSection.SaveFileDialog1.FilterIndex = 3 Then
            WhichType = True

            SaveOpenTXT = True
            Dim Form As New RoadWich
            Form.Which.Items.Add("All levels")
            Form.Which.BringToFront()
            Form.ShowDialog()
            ' A W191 of 100 writes every level in one file and jumps to label 12, skipping the
            ' per-level writers.
            If W191 = 100 Then
                SaveTXTAllLevel(cut_point(RoadSection.SaveFileDialog1.FileName) & ".txt", W19)
                GoTo 12
            End If
            ' Levels 3 and 4 go to SaveDitches; any other level is written by SaveTXTLayersSection
            ' with both W19 and W191.
            If W19 = 3 Or W19 = 4 Then
                SaveDitches(cut_point(RoadSection.SaveFileDialog1.FileName) & ".txt", W19)
            Else
                SaveTXTLayersSection(cut_point(RoadSection.SaveFileDialog1.FileName) & ".txt", W19, W191)
            End If
        End If
12:
        Cursor.Current = Cursors.Default

        Exit Sub
err_:
        ' Error 53 (file not found) continues at the next statement. 32755 resets the cursor and
        ' closes open files. Any other error resets the cursor, is reported and ends the sub.
        Select Case Err.Number
            Case 53
                Resume Next
            Case 32755
                Cursor.Current = Cursors.Default

                FileClose()

            Case Else
                Cursor.Current = Cursors.Default
                MsgBox(Err.Description)

        End Select
    End Sub
    ''' <summary>
    ''' Opens the RoadWich dialog modally with only its ramp level selector brought forward and
    ''' shown.
    ''' </summary>
    Sub RampsWhich()
        Dim Form As New RoadWich
        Form.WhichRamps.BringToFront()
        Form.WhichRamps.Visible = True
        Form.Text = "Select level"
        Form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Reads a dH and a level, lets the user pick sections, then adds dH to each elevation row of
    ''' those sections. Rows come either from the level's main table or, when a layer was chosen,
    ''' from the sectLayers table filtered by layer type and name.
    ''' </summary>
    Sub dH11()
        On Error GoTo err_

        Dim param As New GeneralParameters.Parameters
        generalParam.readparameters(param)

        Dim ii As Object

        Dim iret As Object, Diff As Object, count1 As Short

        Dim dhh As String, line As Recordset, strname As String, name2 As String, sectopen As Object

        Dim oldRow As Short = RoadSection.SectionsList.row

        dhh = InputBox(convertstring("Enter dH:", param.lang), convertstring("Add dH to selected sections ", param.lang))

        ' Input that PortVal turns into 0, such as an empty box or Cancel, ends the sub before any
        ' dialog or change.
        If PortVal(dhh) = 0 Then
            Cursor.Current = Cursors.Default

            Exit Sub
        End If
        Dim Form As New RoadWich
        Dim H As Single
        Form.Which.BringToFront()
        Form.ShowDialog()
        Dim strname2 As String, Rw As Recordset
        Dim nameL As String, keyName As Object, typeL As Short, byLayer As Short

        ' A non-zero W191 selects a layer: W19 0, 1 or 2 picks the general, design or structure
        ' layer list, and byLayer switches the loop to the layer table.
        If W191 <> 0 Then

            Select Case W19
                Case 0
                    nameL = RoadSect.AllLayers(W191).LayerName
                Case 1
                    nameL = RoadSect.AllDesignLayers(W191).LayerName
                Case 2
                    nameL = RoadSect.AllStructureLayers(W191).LayerName
            End Select
            typeL = W19
            byLayer = 1
        Else
            WhichTable19(W19, strname, name2, sectopen)

        End If
        If W19 = -55 Then Exit Sub

        Dim Form2 As New RoadSend
        Form2.Text = convertstring("Select sections to be changed in height", param.lang)

        Cursor.Current = Cursors.Default

        Form2.Text = convertstring("Select sections for dH", param.lang)

        Form2.ShowDialog()
        ' NoCancel False means the section dialog was dismissed, so nothing is changed.
        If NoCancel = False Then Exit Sub


        iret = MsgBox(convertstring("About to change all selected", param.lang) & " " + name2 + " " + "data", MsgBoxStyle.OkCancel, convertstring("Warning", param.lang))

        If iret = vbCancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' Moves the list to its last row and raises the click handler before editing; the end of
        ' the sub restores oldRow the same way.
        RoadSection.SectionsList.row = (RoadSection.SectionsList.Rows - 1)

        RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

        name2 = Globalvalue & strname

        strname2 = Globalvalue & "sectLayers"


        keyName = Trim(Globalvalue) & "names"

        ' With no rows in the road's names table, the selection is restored and nothing is edited.
        Rw = db.OpenRecordset("select  * from " & keyName & " order by indexput", RecordsetTypeEnum.dbOpenDynaset)

        If Rw.RecordCount = 0 Then
            RoadSection.SectionsList.row = oldRow
            RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Rw.MoveFirst()

        Dim i As Object

        ' ROWS4(i) = 2 marks a selected section and ROWS3(i) holds its station; Rw advances once
        ' per index whether or not the section is selected.
        For i = 1 To UBound(ROWS4)

            If ROWS4(i) = 2 Then
                If byLayer = 0 Then
                    count1 = count1 + 1
                    ' Language 2 compares the station through CDBL and PortVal; any other setting
                    ' uses Val on both sides.
                    If language = 2 Then
                        Diff = db.OpenRecordset("SELECT  * FROM " & name2 & " WHERE CDBL(st)='" & PortVal(ROWS3(i)) & "' order by indexput ", RecordsetTypeEnum.dbOpenDynaset)
                    Else
                        Diff = db.OpenRecordset("SELECT  * FROM " & name2 & " WHERE val(st)='" & Val(CStr(ROWS3(i))) & "' order by indexput ", RecordsetTypeEnum.dbOpenDynaset)
                    End If

                    ' Moving to the last and back to the first record makes a DAO dynaset report
                    ' its full RecordCount, which sets the loop bound.
                    If Diff.RecordCount > 0 Then
                        Diff.MoveLast()
                        Diff.MoveFirst()
                    End If

                    Dim nms As Short = Diff.RecordCount

                    For iii As Short = 1 To nms

                        Dim elevv As String
                        elevv = Diff.Elevation.value

                        ' For example, an elevation of 100.50 with a dH of 0.25 gives H = 100.75,
                        ' written back through makeC.
                        H = CDbl(ConvertPoint(elevv))

                        H = H + CDbl(ConvertPoint(dhh))

                        elevv = ""

                        ' Rows whose offset is Null keep their elevation, though the cursor still
                        ' moves past them.
                        If Not IsDBNull(Diff.offset.value) Then
                            Diff.Edit()
                            Diff.Elevation.Value = makeC(H)
                            Diff.Update()
                        End If

                        Diff.MoveNext()

                    Next iii

                    Diff.Close()
                Else


                    ' Single quotes in the layer name are doubled so the name stays inside the SQL
                    ' string literal.
                    line = db.OpenRecordset("select * from " & strname2 & " where st='" & ROWS3(i) & "' and typeL=" & typeL & " and nameL='" & Replace(nameL, "'", "''") & "' " & " order by indexput ", RecordsetTypeEnum.dbOpenDynaset)

                    If line.RecordCount > 0 Then
                        line.MoveLast()
                        line.MoveFirst()
                    End If

                    Dim nms As Short = line.RecordCount

                    For iii As Short = 1 To nms

                        Dim elevv As String
                        elevv = line.Fields("Elev").Value

                        H = CDbl(ConvertPoint(elevv))

                        H = H + CDbl(ConvertPoint(dhh))

                        If Not IsDBNull(line.Fields("offset").Value) Then
                            line.Edit()
                            line.Fields("Elev").Value = makeC(H)
                            line.Update(, False)
                        End If

                        line.MoveNext()
                    Next iii

                    line.Close()

                End If

            End If

            Rw.MoveNext()

        Next

        RoadSection.SectionsList.row = oldRow

        RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

        Cursor.Current = Cursors.Default


        Exit Sub
' Each error increments ii and resumes at the next statement; once more than 800 errors have
' occurred, the cursor is reset and the sub ends without restoring the selected row.
err_:
        ii += 1

        If ii > 800 Then

            Cursor.Current = Cursors.Default

        Else

            Resume Next

        End If
    End Sub
    ''' <summary>
    ''' Saves the current section, optionally asks which tables to interpolate, and runs
    ''' InterPolate5 on the main tables and InterPolateLayers on each named layer using the Left5
    ''' and Right5 limits. It then recomputes ditches and reloads the road and the selected row.
    ''' </summary>
    Sub interpolate8()

        On Error GoTo err_
        Dim i As Object, oldrow As Short, tt As Object

        oldrow = RoadSection.SectionsList.row
        writetoDB()
        UpdateDBSections()

        ' When Sender1 is "attachditch" the choice dialog is skipped and the existing W20 and W19
        ' values are used.
        If Sender1 <> "attachditch" Then

            RoadSection.Basin.Redraw = True
            Dim Form As New RoadWich
            Form.WhichInter.BringToFront()
            Form.ShowDialog()
            RoadSection.Refresh()
        End If

        If W20 = -55 Or W19 = -55 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' W20 = 2 interpolates both main tables and then every named design and structure layer;
        ' percent drives the progress display.
        If W20 = 2 Then
            percent = 0

            ' Defaults of -20 and 20 apply to whichever limit is empty.
            If RoadSection.Left5.Text = "" Then
                RoadSection.Left5.Text = "-20"
            End If
            If RoadSection.Right5.Text = "" Then RoadSection.Right5.Text = "20"

            ' CInt raises an error on non-numeric limit text, which sends control to err_.
            InterPolate5(1, 0, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))

            InterPolate5(2, 1, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))
            percent = 40

            ' Layer slots run from 1 to 10, and slots with an empty name are skipped.
            For i = 1 To 10
                If RoadSect.AllDesignLayers(i).LayerName <> "" Then _
                    InterPolateLayers(1, 1, RoadSect.AllDesignLayers(i).LayerName, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))

                If RoadSect.AllStructureLayers(i).LayerName <> "" Then _
                    InterPolateLayers(1, 2, RoadSect.AllStructureLayers(i).LayerName, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))

            Next


        Else
            InterPolate5(0, W20, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))

            Select Case W20
                Case 0

                    For i = 1 To 10
                        If RoadSect.AllDesignLayers(i).LayerName <> "" Then _
                            InterPolateLayers(1, 1, RoadSect.AllDesignLayers(i).LayerName, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))
                    Next

                Case 1
                    For i = 1 To 10
                        If RoadSect.AllStructureLayers(i).LayerName <> "" Then _
                            InterPolateLayers(1, 2, RoadSect.AllStructureLayers(i).LayerName, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))
                    Next

                ' Case 3 interpolates the general layer list with layer type 0.
                Case 3
                    Dim scanned As Object

                    If Not scanned Then

                        For i = 1 To 10

                            If RoadSect.AllLayers(i).LayerName <> "" Then _
                                InterPolateLayers(1, 0, RoadSect.AllLayers(i).LayerName, CInt(RoadSection.Left5.Text), CInt(RoadSection.Right5.Text))
                        Next

                    End If

            End Select


        End If

        ' Both ditch flags are True only while DikurrAllFast runs and are cleared right after it.
        ChangeRDitchInCross = True
        ChangeLDitchInCross = True
        DikurrAllFast()
        FLAG10 = False

        ChangeRDitchInCross = False
        ChangeLDitchInCross = False

        ' Reloads the road's sections before the original row is reselected.
        GetSect4(Globalvalue, 0)

        RoadSection.SectionsList.row = oldrow
        RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

        RoadSection.BringToFront()
        RoadSection.Refresh()
        Cursor.Current = Cursors.Default

        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        percent = 0
        Exit Sub
err_:
        ' Any error resets the ditch flags and cursor, is reported and cleared, and ends the sub
        ' after a refresh, skipping the remaining steps.
        ChangeRDitchInCross = False
        ChangeLDitchInCross = False
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description)
        Err.Clear()

        RoadSection.Refresh()
        tt = 0

    End Sub

    ''' <summary>
    ''' Reads the road's vertical scales from its roadslist row into sca and sch, falling back to
    ''' the general parameters and then to fixed defaults.
    ''' </summary>
    Sub GetSca(ByRef sca As Single, ByRef sch As Single)
        On Error GoTo err_
        Dim ii As Short
        Dim Rw3 As Recordset
        Dim param As New GeneralParameters.Parameters

        generalParam.readparameters(param)

OPENENDL:

        Rw3 = db.OpenRecordset("select distinct * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)

        ' A Null field leaves the caller's value in place, since both arguments are ByRef.
        If Not IsDBNull(Rw3.Fields("ScaVer").Value) Then

            sca = PortVal(Rw3.Fields("ScaVer").Value)

        End If
        If Not IsDBNull(Rw3.Fields("SchVer").Value) Then

            sch = PortVal(Rw3.Fields("SchVer").Value)

        End If

        ' If either scale is 0, both are replaced together; for example, ScaVer 500 with SchVer 0
        ' becomes the parameter pair, and if that pair also holds a 0 the result is 1000 and 100.
        If (sca = 0) Or (sch = 0) Then

            sca = param.LongVerParam

            sch = param.HeightVerParam

        End If

        If (sca = 0) Or (sch = 0) Then

            sca = 1000

            sch = 100

        End If
        Exit Sub

err_:

        Dim err1 As Object = 0

        ' DAO errors 3027 and 3021 call AddTosmooth and reopen the row, retrying while ii is below
        ' 3; the third such error, like any other error, resumes at the next statement.
        If Err.Number = 3027 Or Err.Number = 3021 Then

            ii = ii + 1

            AddTosmooth()

            If ii < 3 Then
                GoTo OPENENDL
            End If

        End If

        Resume Next

    End Sub

End Module

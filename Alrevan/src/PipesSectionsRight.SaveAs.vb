' Exports a pipe's section data as a text file and provides click handlers for two other pipe
' actions. Saveas first shows the PipesWich dialog, then reads ROADS.W23 to choose what to write:
' 0 writes rows from existing_ground, 1 writes rows from designed_ground, and 2 writes rows from
' the PipesSectionsBottom grids. Within each choice, the pipe type in labeltype decides the
' layout, which is either fixed-width columns or fields joined by "::". All output goes through
' file number 3, which both exit paths close. The remaining handlers open pipes_dh or call
' GetVerticaltopo and then complete the shared progress bar.
Imports ACAD_OBJECTS
Imports stdole
Imports GeneralParameters
Imports SpreadsheetService


Imports log4net
Imports log4net.Config

Imports Microsoft.VisualBasic.Compatibility

Partial Class PipesSectionsRight
    Inherits System.Windows.Forms.Form

#Region "Define Variables"


    Private Sub Saveas()


        Dim j As GeneralParameters.Parameters

        ' Any runtime error jumps to the shared cleanup at Err_Renamed/L1000. A missing pipe name
        ' or a failed query therefore ends the export quietly, and any lines already written stay
        ' in the file.
        On Error GoTo Err_Renamed

        Call GlobalParams.generalParam.readparameters(j)


        Dim qdf As DAO.QueryDef
        Dim s As String
        Dim i As Short

        Dim rsSection As DAO.Recordset

        Dim qdfsections As DAO.QueryDef

        Dim idnumber As Integer


        Dim rssection3 As DAO.Recordset

        Dim k As Short
        Dim c As String

        Dim theky As String

        ' The dialog is modal, so ROADS.W23 is read only after it closes. A value of -55 skips the
        ' export, and any value other than 0, 1 or 2 opens and closes an empty file.
        Call PipesWich.ShowDialog()

        If ROADS.W23 = -55 Then GoTo L1000

        ' The loop reopens the save dialog only when the user cancels the overwrite warning. Every
        ' other path leaves through Exit Do or Exit Sub.
        Do
            SaveFileDialog1.FileName = ""
            If j.lang = Parameters.Language.Spanish Then
                SaveFileDialog1.Title = "Guardar tabla como seccion archivo"
                SaveFileDialog1.Filter = "Tuberםas Secciones (*.txt)|*.txt|Toda archivos (*.*)|*.*"
            Else
                SaveFileDialog1.Title = "Save table as section file"
                SaveFileDialog1.Filter = "Pipes Sections (*.txt)|*.txt|All files (*.*)|*.*"
            End If
            SaveFileDialog1.FilterIndex = 1
            ' Preloading the last name and folder makes the dialog reopen where the previous save
            ' was made. This overrides the blank name set at the top of the loop.
            SaveFileDialog1.FileName = eworks.lastFileName
            SaveFileDialog1.InitialDirectory = eworks.lastDirect

            ' Cancelling here exits before file 3 is opened, so only the cursor needs resetting.
            If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Cursor.Current = Windows.Forms.Cursors.Default
                Exit Sub
            End If
            eworks.lastFileName = SaveFileDialog1.FileName
            ' Keeps the leading Len - GetDir(name) - 1 characters of the chosen path as the folder
            ' for the next dialog.
            eworks.lastDirect = Strings.Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)

            ' The .txt extension is added only when the first filter is selected. For example,
            ' "road" becomes "road.txt", while "road.TXT" is left as it is because the comparison
            ' ignores case.
            If Trim(UCase(Strings.Right(SaveFileDialog1.FileName, 3))) <> UCase("txt") And SaveFileDialog1.FilterIndex = 1 Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".txt"
            End If
            ' The existence check runs after the extension is added, so it tests the name that
            ' will actually be written. OK on the warning overwrites the file, and Cancel goes
            ' back to the dialog.
            If Dir(SaveFileDialog1.FileName, FileAttribute.Normal) = "" Then
            Else
                If j.lang = Parameters.Language.Spanish Then
                    k = MsgBox("El nombre del archivo ya existe!", MsgBoxStyle.OkCancel, "Warning!")
                Else
                    k = MsgBox("File name already exist!", MsgBoxStyle.OkCancel, "Warning!")
                End If
                If k = MsgBoxResult.Cancel Then Continue Do
            End If

            Exit Do

        Loop

        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' Closing number 3 first ensures the number is free before FileOpen, in case an earlier
        ' run left it open.
        FileClose(3)
        FileOpen(3, SaveFileDialog1.FileName, OpenMode.Output)
        ' Each fixed-width line is built in a 40-character buffer. LSet places the station at
        ' column 1, padded or cut to 40 characters, and the Mid statement writes the elevation
        ' into columns 13–23 without changing the length. For example, station "1250.00" fills
        ' columns 1–7 and the elevation starts at column 13.
        c = Strings.Space(40)


        Select Case ROADS.W23
            Case 0
                Select Case Strings.Trim(LCase(labeltype.Text))
                    Case "water supply"
                    Case "sewage"
                        theky = Combo1.Text
                        ' The pipe is looked up by the name in Combo1 through a query parameter,
                        ' and the pipes_id of the first matching row is used. If there is no
                        ' match, MoveFirst raises an error and the code jumps to the cleanup.
                        qdf = pipesdb.CreateQueryDef("", "PARAMETERS pname Text; select * from pipes_list WHERE pipes_name=[pname]")
                        qdf.Parameters("pname").Value = theky
                        rssection3 = qdf.OpenRecordset
                        rssection3.MoveFirst()
                        idnumber = rssection3.Fields("pipes_id").Value

                        ' Ordering by ground_station ascending makes the file lines follow station
                        ' order.
                        qdfsections = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & idnumber & " order by ground_station asc")
                        rsSection = qdfsections.OpenRecordset

                        If rsSection.RecordCount = 0 Then GoTo L1000
                        ' DAO may report only the rows visited so far in RecordCount. Moving to
                        ' the last row fills the count so that the For loop covers every row, and
                        ' MoveFirst then rewinds.
                        rsSection.MoveLast(0)
                        rsSection.MoveFirst()

                        For i = 1 To rsSection.RecordCount
                            ' Rows whose elevation equals -5000 are not printed; only the Else
                            ' branch writes a line. The buffer is reset to blanks after each
                            ' printed line.
                            If rsSection.Fields("ground_elevation").Value = -5000 Then
                                c = LSet("", Len(c))
                                Mid(c, 13, 11) = ""
                            Else
                                c = LSet(Makestring(rsSection.Fields("ground_station").Value, False), Len(c))
                                Mid(c, 13, 11) = makeC(rsSection.Fields("ground_elevation").Value)
                                PrintLine(3, c)
                                c = Strings.Space(40)
                            End If
                            rsSection.MoveNext()
                        Next i

                    ' Drainage writes delimited lines in the form "station::elevation::" instead
                    ' of fixed columns, with the same -5000 rows left out.
                    Case "drainage"
                        theky = Combo1.Text
                        qdf = pipesdb.CreateQueryDef("", "PARAMETERS pname Text; select * from pipes_list WHERE pipes_name=[pname]")
                        qdf.Parameters("pname").Value = theky
                        rssection3 = qdf.OpenRecordset
                        rssection3.MoveFirst()
                        idnumber = rssection3.Fields("pipes_id").Value

                        qdfsections = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & idnumber & " order by ground_station asc")
                        rsSection = qdfsections.OpenRecordset

                        If rsSection.RecordCount = 0 Then GoTo L1000
                        rsSection.MoveLast(0)
                        rsSection.MoveFirst()

                        For i = 1 To rsSection.RecordCount
                            s = ""
                            If rsSection.Fields("ground_elevation").Value <> -5000 Then
                                s = s & Makestring(rsSection.Fields("ground_station").Value, False) & "::"
                                s = s & makeC(rsSection.Fields("ground_elevation").Value) & "::"
                                PrintLine(3, s)
                            End If
                            rsSection.MoveNext()
                        Next i

                    Case "cables"
                End Select
            ' This case works the same way as case 0, but it reads designed_ground and uses its
            ' station and elevation columns.
            Case 1
                Select Case Strings.Trim(LCase(labeltype.Text))
                    Case "water supply"
                    Case "sewage"
                        theky = Combo1.Text
                        qdf = pipesdb.CreateQueryDef("", "PARAMETERS pname Text; select * from pipes_list WHERE pipes_name=[pname]")
                        qdf.Parameters("pname").Value = theky
                        rssection3 = qdf.OpenRecordset
                        rssection3.MoveFirst()
                        idnumber = rssection3.Fields("pipes_id").Value

                        qdfsections = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & idnumber & " order by station asc")
                        rsSection = qdfsections.OpenRecordset

                        If rsSection.RecordCount = 0 Then GoTo L1000
                        rsSection.MoveLast(0)
                        rsSection.MoveFirst()

                        For i = 1 To rsSection.RecordCount
                            If rsSection.Fields("elevation").Value = -5000 Then
                                c = LSet("", Len(c))
                                Mid(c, 13, 11) = ""
                            Else
                                c = LSet(Makestring(rsSection.Fields("station").Value, False), Len(c))
                                Mid(c, 13, 11) = makeC(rsSection.Fields("elevation").Value)
                                PrintLine(3, c)
                                c = Strings.Space(40)
                            End If
                            rsSection.MoveNext()
                        Next i
                    Case "drainage"
                        theky = Combo1.Text
                        qdf = pipesdb.CreateQueryDef("", "PARAMETERS pname Text; select * from pipes_list WHERE pipes_name=[pname]")
                        qdf.Parameters("pname").Value = theky
                        rssection3 = qdf.OpenRecordset
                        rssection3.MoveFirst()
                        idnumber = rssection3.Fields("pipes_id").Value

                        qdfsections = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & idnumber & " order by station asc")
                        rsSection = qdfsections.OpenRecordset

                        If rsSection.RecordCount = 0 Then GoTo L1000
                        rsSection.MoveLast(0)
                        rsSection.MoveFirst()

                        For i = 1 To rsSection.RecordCount
                            s = ""
                            If rsSection.Fields("elevation").Value <> -5000 Then
                                s = s & Makestring(rsSection.Fields("station").Value, False) & "::"
                                s = s & makeC(rsSection.Fields("elevation").Value) & "::"
                                PrintLine(3, s)
                            End If
                            rsSection.MoveNext()
                        Next i

                    Case "cables"
                End Select

            ' In this case the data comes from the grids of PipesSectionsBottom instead of the
            ' database. Rows 1 to Rows-2 are written, so row 0 and the last grid row are excluded.
            Case 2
                Select Case Strings.Trim(LCase(labeltype.Text))
                    Case "water supply"

                        ' Each grid cell is read by setting row and col and then reading text from
                        ' that current cell. Column 1 goes to column 1 of the line, column 3 to
                        ' column 13, and column 6 to column 25.
                        For i = 1 To PipesSectionsBottom.listdesign.Rows - 2
                            PipesSectionsBottom.listdesign.row = i
                            PipesSectionsBottom.listdesign.col = 1
                            c = LSet(Makestring(PortVal(PipesSectionsBottom.listdesign.Text), False), Len(c))
                            PipesSectionsBottom.listdesign.col = 3
                            Mid(c, 13, 11) = Makestring(PortVal((PipesSectionsBottom.listdesign.Text)), False)
                            PipesSectionsBottom.listdesign.col = 6
                            If PipesSectionsBottom.listdesign.text <> "" Then
                                ' The Mid statement never lengthens the buffer, so column 6 is cut
                                ' to the 16 characters left in columns 25–40.
                                Mid(c, 25, Integer.MaxValue) = Makestring(PortVal(PipesSectionsBottom.listdesign.text), False)
                            End If
                            PrintLine(3, c)
                            c = Strings.Space(40)
                        Next i

                    ' Each sewage line lists the grid text of columns 1–6, 8, 9 and 12–14 without
                    ' conversion, with "::" after each value. Column 7 is not written.
                    Case "sewage"

                        For i = 1 To PipesSectionsBottom.listmanholes.Rows - 2
                            s = ""
                            PipesSectionsBottom.listmanholes.row = i
                            PipesSectionsBottom.listmanholes.col = 1
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 2
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 3
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 4
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 5
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 6
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 8
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 9
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 12
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 13
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 14
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PrintLine(3, s)
                        Next i

                    ' Drainage lines hold the same fields as sewage plus columns 10 and 11, which
                    ' gives every column from 1 to 14 except 7.
                    Case "drainage"

                        For i = 1 To PipesSectionsBottom.listmanholes.Rows - 2
                            s = ""
                            PipesSectionsBottom.listmanholes.row = i
                            PipesSectionsBottom.listmanholes.col = 1
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 2
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 3
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 4
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 5
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 6
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 8
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 9
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 10
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 11
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 12
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 13
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PipesSectionsBottom.listmanholes.col = 14
                            s = s & PipesSectionsBottom.listmanholes.text & "::"
                            PrintLine(3, s)
                        Next i

                    Case "cables"
                End Select
        End Select

        FileClose(3)
        Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub
' The error path and the early exit for -55 or an empty recordset share this cleanup, which closes
' file 3 and restores the cursor.
Err_Renamed:
L1000:
        FileClose(3)
        Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub SSCommand2_Click()

        ' Both dh controls are hidden before the form is shown, so this call opens pipes_dh
        ' without its dh label and text box.
        pipes_dh.Label_dh.Visible = False
        pipes_dh.Text_dh.Visible = False
        ' A modal value of 0 shows the form modeless with Me as its owner, so this handler returns
        ' right away.
        Call VB6.ShowForm(pipes_dh, 0, Me)

    End Sub


    Private Sub commandgetdall_Click()
        ' If GetVerticaltopo raises an error, the progress-bar reset below is skipped and the
        ' handler ends at err_.
        On Error GoTo err_
        Call GetVerticaltopo( _
        pipesdb, "Design", "all", False)

        ' After a successful call, percent is reset and the bar is set to full before
        ' ProgressBarFinish runs.
        percent = 0

        ew.ProgressBar.Value = 100

        Call MODULE11.ProgressBarFinish()
err_:
    End Sub
    ''' <summary>
    ''' This handler does the same as commandgetdall_Click, but it passes "Existing" instead of
    ''' "Design" to GetVerticaltopo.
    ''' </summary>
    Private Sub commandgettall_Click()
        On Error GoTo err_
        Call GetVerticaltopo(pipesdb, _
        "Existing", "all", False)


        percent = 0

        ew.ProgressBar.Value = 100

        Call MODULE11.ProgressBarFinish()
err_:
    End Sub

#End Region

End Class

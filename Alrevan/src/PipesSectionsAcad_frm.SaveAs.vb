' Exports one pipeline's section data from the form to a text file the user picks, and holds the
' click handlers for the form's size, delete and import buttons. Saveas first shows the PipesWich
' dialog and reads the shared value W23 afterward to choose the data source: existing ground or
' designed ground rows from the pipes database, or the cells of a form grid. The pipeline type
' shown in labeltype picks the output layout. Water Supply writes fixed-width lines, Sewage and
' Drainage write fields that each end in "::", and Cables writes nothing. File number 3 is shared
' by every write, so it is closed before it is opened and again on both exit paths.
Option Strict Off
Option Explicit On

Imports SDFGrid
Imports DAO
Imports System.Math
Imports Alrevan.GlobalParams

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the chosen table to a text file; a W23 of 0, 1 or 2 after the chooser dialog picks
    ''' existing ground, designed ground or grid data, and any other value leaves the new file
    ''' empty.
    ''' </summary>
    Private Sub Saveas()
        On Error GoTo errors
        Dim p As New GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim rs As Object
        Dim i As Short
        Dim ff, ik As Object
        Dim t As String
        Dim sel_str_type As String
        Dim pipe_name As String
        Dim pipe_id As Integer
        Dim str As String
        Dim rs1 As Recordset
        Dim rs10 As Object
        Dim iii As Object
        Dim wichForm As New PipesWich
        wichForm.ShowDialog()
        ' A W23 of -55 after the dialog closes ends the export before any file dialog appears.
        If W23 = -55 Then
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
' This label is the target of the overwrite-refusal jump below, so cancelling that warning reopens
' the save dialog instead of ending the export.
checkif:
        SaveFileDialog1.FileName = ""
        If p.lang = 3 Then
            SaveFileDialog1.Title = "Guardar tabla como seccion archivo"
            SaveFileDialog1.Filter = "Tuberםas Secciones (*.txt)|*.txt|Toda archivos (*.*)|*.*"
        Else
            SaveFileDialog1.Title = "Save table as section file"
            SaveFileDialog1.Filter = "Pipes Sections (*.txt)|*.txt|All files (*.*)|*.*"
        End If
        SaveFileDialog1.FilterIndex = 1
        ' The dialog is seeded with the last name used, so after a refused overwrite it reopens on
        ' the same name.
        SaveFileDialog1.FileName = eworks.lastFileName
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            eworks.lastFileName = SaveFileDialog1.FileName
            ' Keeps the leading part of the path, dropping as many trailing characters as GetDir
            ' returns plus one.
            eworks.lastDirect = Strings.Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)
            ' The extension is added only while the first (txt) filter is selected and the last
            ' three characters are not "txt" in any case: "sect" becomes "sect.txt", while
            ' "sect.TXT" stays unchanged.
            If Trim(UCase(Strings.Right(SaveFileDialog1.FileName, 3))) <> UCase("txt") And SaveFileDialog1.FilterIndex = 1 Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".txt"
            End If
            ' Dir returns a non-empty name when the file exists; OK goes on and overwrites it,
            ' Cancel goes back to the dialog.
            If Dir(SaveFileDialog1.FileName) <> "" Then
                If p.lang = 3 Then
                    ik = MsgBox("El nombre del archivo ya existe!", MsgBoxStyle.OkCancel, "Warning!")
                Else
                    ik = MsgBox("File name already exist!", MsgBoxStyle.OkCancel, "Warning!")
                End If
                If ik = vbCancel Then
                    GoTo checkif
                End If
            End If
            Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Closing number 3 first keeps FileOpen from failing if an earlier export left that
            ' file number open; Output mode then creates or truncates the file.
            FileClose(3)
            FileOpen(3, SaveFileDialog1.FileName, OpenMode.Output)
            ' The fixed-width layout is built in a 40-character buffer: the station is
            ' left-aligned at column 1, the elevation is written from column 13 and a third grid
            ' value from column 25.
            t = Space(40)
            sel_str_type = labeltype.Text
            Select Case W23
                Case 0
                    Select Case sel_str_type
                        Case "Water Supply"
                            pipe_name = cmbPipelineName.Text
                            ' The pipeline name goes in as a query parameter to look up its
                            ' pipes_id; if no row matches, MoveFirst raises an error and the
                            ' handler below ends the export.
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            ' Rows are ordered by ground_station, so the file lists stations in
                            ' ascending order.
                            rs = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & pipe_id & " order by ground_station asc")
                            rs1 = rs.OpenRecordset
                            ' With no rows, Exit Select leaves only this inner Select, so control
                            ' reaches FileClose and the file is left empty.
                            If rs1.RecordCount = 0 Then Exit Select
                            ' DAO gives an exact RecordCount only after moving to the last record,
                            ' and the loop below runs exactly RecordCount times, so this
                            ' MoveLast/MoveFirst pair must come before it.
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                ' A row whose elevation is -5000 produces no line; the buffer is
                                ' blanked and the Mid$ with an empty string changes nothing.
                                If rs1.Fields("ground_elevation").Value = -5000 Then
                                    t = LSet("", Len(t))
                                    Mid$(t, 13, 11) = ""
                                Else
                                    ' Example: station "125.50" fills columns 1 to 6, and
                                    ' elevation "310.25" is placed from column 13, giving "125.50"
                                    ' followed by six spaces, then "310.25" and blank padding to
                                    ' 40 characters. A station longer than 12 characters would be
                                    ' partly overwritten by the elevation.
                                    t = LSet(makestring(rs1.Fields("ground_station").Value, False), Len(t))
                                    Mid$(t, 13, 11) = makeC(rs1.Fields("ground_elevation"))
                                    PrintLine(3, t)
                                    ' The buffer is reset after each printed line so no characters
                                    ' from a longer previous row carry over.
                                    t = Space(40)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Sewage"
                            pipe_name = cmbPipelineName.Text
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            rs = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & pipe_id & " order by ground_station asc")
                            rs1 = rs.OpenRecordset
                            If rs1.RecordCount = 0 Then Exit Select
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                str = ""
                                ' Each written field ends with "::", so a row prints as, for
                                ' example, "125.50::310.25::"; rows with elevation -5000 are
                                ' skipped.
                                If rs1.Fields("ground_elevation").Value <> -5000 Then
                                    str = str & makestring(rs1.Fields("ground_station").Value, False) & "::"
                                    str = str & makeC(rs1.Fields("ground_elevation")) & "::"
                                    PrintLine(3, str)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Drainage"
                            pipe_name = cmbPipelineName.Text
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            rs = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & pipe_id & " order by ground_station asc")
                            rs1 = rs.OpenRecordset
                            If rs1.RecordCount = 0 Then Exit Select
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                str = ""
                                If rs1.Fields("ground_elevation").Value <> -5000 Then
                                    str = str & makestring(rs1.Fields("ground_station").Value, False) & "::"
                                    str = str & makeC(rs1.Fields("ground_elevation")) & "::"
                                    PrintLine(3, str)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Cables"
                    End Select
                Case 1
                    Select Case sel_str_type
                        Case "Water Supply"
                            pipe_name = cmbPipelineName.Text
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            ' Same steps as the existing-ground export, but reading
                            ' designed_ground and its station and elevation columns.
                            rs = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & pipe_id & " order by station asc")
                            rs1 = rs.OpenRecordset
                            If rs1.RecordCount = 0 Then Exit Select
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                If rs1.Fields("elevation").Value = -5000 Then
                                    t = LSet("", Len(t))
                                    Mid$(t, 13, 11) = ""
                                Else
                                    t = LSet(makestring(rs1.Fields("station").Value, False), Len(t))
                                    Mid$(t, 13, 11) = makeC(rs1.Fields("elevation"))
                                    PrintLine(3, t)
                                    t = Space(40)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Sewage"
                            pipe_name = cmbPipelineName.Text
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            rs = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & pipe_id & " order by station asc")
                            rs1 = rs.OpenRecordset
                            If rs1.RecordCount = 0 Then Exit Select
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                str = ""
                                If rs1.Fields("elevation").Value <> -5000 Then
                                    str = str & makestring(rs1.Fields("station").Value, False) & "::"
                                    str = str & makeC(rs1.Fields("elevation")) & "::"
                                    PrintLine(3, str)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Drainage"
                            pipe_name = cmbPipelineName.Text
                            rs10 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pname]")
                            rs10.Parameters("pname").Value = pipe_name
                            ff = rs10.OpenRecordset
                            ff.MoveFirst()
                            pipe_id = ff.Fields("pipes_id")
                            rs = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & pipe_id & " order by station asc")
                            rs1 = rs.OpenRecordset
                            If rs1.RecordCount = 0 Then Exit Select
                            rs1.MoveLast()
                            rs1.MoveFirst()
                            For iii = 1 To rs1.RecordCount
                                str = ""
                                If rs1.Fields("elevation").Value <> -5000 Then
                                    str = str & makestring(rs1.Fields("station").Value, False) & "::"
                                    str = str & makeC(rs1.Fields("elevation")) & "::"
                                    PrintLine(3, str)
                                End If
                                rs1.MoveNext()
                            Next
                        Case "Cables"
                    End Select
                Case 2 'Manholes
                    Select Case sel_str_type
                        Case "Water Supply"
                            With listdesign
                                ' Rows 1 to Rows-2 are exported, which skips header row 0 and the
                                ' grid's last row.
                                For i = 1 To .Rows - 2
                                    .row = i
                                    .col = 1
                                    t = LSet(makestring(PortVal(.Text), False), Len(t))
                                    .col = 3
                                    ' Mid$ with a length of 11 replaces at most columns 13 to 23,
                                    ' so a longer value is cut off rather than moving later
                                    ' columns.
                                    Mid$(t, 13, 11) = makestring(PortVal(.Text), False)
                                    .col = 6
                                    ' Mid$ without a length fills from column 25 up to the
                                    ' 40-character buffer end, so at most 16 characters are kept;
                                    ' an empty column-6 cell leaves those columns blank.
                                    If .Text <> "" Then Mid$(t, 25) = makestring(PortVal(.Text), False)
                                    PrintLine(3, t)
                                    t = Space(40)
                                Next i
                            End With
                        Case "Sewage"
                            With listmanholes
                                ' Sewage rows take the raw text of columns 1, 2, 4, 5, 6, 8, 9,
                                ' 12, 13 and 14, ten fields each ending in "::", with no number
                                ' formatting.
                                For i = 1 To .Rows - 2
                                    str = ""
                                    .row = i
                                    .col = 1
                                    str = str & .Text & "::"
                                    .col = 2
                                    str = str & .Text & "::"
                                    .col = 4
                                    str = str & .Text & "::"
                                    .col = 5
                                    str = str & .Text & "::"
                                    .col = 6
                                    str = str & .Text & "::"
                                    .col = 8
                                    str = str & .Text & "::"
                                    .col = 9
                                    str = str & .Text & "::"
                                    .col = 12
                                    str = str & .Text & "::"
                                    .col = 13
                                    str = str & .Text & "::"
                                    .col = 14
                                    str = str & .Text & "::"
                                    PrintLine(3, str)
                                Next i
                            End With
                        Case "Drainage"
                            With listmanholes
                                ' Drainage rows use the same columns as Sewage plus columns 10 and
                                ' 11, so each line holds twelve "::"-ended fields.
                                For i = 1 To .Rows - 2
                                    str = ""
                                    .row = i
                                    .col = 1
                                    str = str & .Text & "::"
                                    .col = 2
                                    str = str & .Text & "::"
                                    .col = 4
                                    str = str & .Text & "::"
                                    .col = 5
                                    str = str & .Text & "::"
                                    .col = 6
                                    str = str & .Text & "::"
                                    .col = 8
                                    str = str & .Text & "::"
                                    .col = 9
                                    str = str & .Text & "::"
                                    .col = 10
                                    str = str & .Text & "::"
                                    .col = 11
                                    str = str & .Text & "::"
                                    .col = 12
                                    str = str & .Text & "::"
                                    .col = 13
                                    str = str & .Text & "::"
                                    .col = 14
                                    str = str & .Text & "::"
                                    PrintLine(3, str)
                                Next i
                            End With
                        ' A Cables selection writes nothing, so the created file stays empty.
                        Case "Cables"
                    End Select
            End Select
            FileClose(3)
        End If
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Any failure shows the error and closes the file, so the file may hold only the lines written so
' far.
errors:
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Err.Description holds the message of whatever call failed, for example the MoveFirst
        ' above when no pipeline has the selected name.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Warning!")
        FileClose(3)
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs Fill_Sizes, then UpdatemanholesDetails for the selected pipeline name, then
    ''' fill_man_size, in that order; an error in any step jumps to L and skips the remaining steps
    ''' with no message.
    ''' </summary>
    Private Sub command_size_Click()
        On Error GoTo L
        pipes.Fill_Sizes(pipesdb)
        Dim FlName As String
        FlName = cmbPipelineName.Text
        PipesSections.UpdatemanholesDetails(pipesdb, FlName, True)
        pipes.fill_man_size(pipesdb, True)
L:
    End Sub
    ''' <summary>
    ''' Deletes the current row from the grid that matches CurPipeType: 3 uses the cables grid, 2
    ''' the design grid and any other value the manholes grid.
    ''' </summary>
    Private Sub commanddelete_Click()
        Dim p As New GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        ' The change flag is set before the deletion runs, so it is raised even when only an
        ' already empty row is cleared.
        FlagVerChanged = True
        If CurPipeType = 3 Then
            ' When Rows is 2 the grid holds a header and one data row; that row's cells are
            ' blanked instead of removed, so the grid always keeps one editable data row.
            If listcables.Rows = 2 Then
                listcables.set_TextMatrix(1, 0, "")
                listcables.set_TextMatrix(1, 1, "")
                listcables.set_TextMatrix(1, 2, "")
                listcables.set_TextMatrix(1, 3, "")
                listcables.set_TextMatrix(1, 4, "")
                listcables.set_TextMatrix(1, 5, "")
                listcables.set_TextMatrix(1, 6, "")
                listcables.set_TextMatrix(1, 7, "")
                listcables.set_TextMatrix(1, 8, "")
                listcables.set_TextMatrix(1, 9, "")
                listcables.set_TextMatrix(1, 10, "")
                listcables.set_TextMatrix(1, 11, "")
            Else
                ' Removes the row under the grid's current row position, which can differ from a
                ' highlighted selection range.
                listcables.RemoveItem(listcables.row)
            End If
        ElseIf CurPipeType <> 2 Then
            If listmanholes.Rows = 2 Then
                ' Columns 0 to 21 are cleared here, 22 cells in all, compared with 12 for the
                ' cables grid and 7 for the design grid.
                listmanholes.set_TextMatrix(1, 0, "")
                listmanholes.set_TextMatrix(1, 1, "")
                listmanholes.set_TextMatrix(1, 2, "")
                listmanholes.set_TextMatrix(1, 3, "")
                listmanholes.set_TextMatrix(1, 4, "")
                listmanholes.set_TextMatrix(1, 5, "")
                listmanholes.set_TextMatrix(1, 6, "")
                listmanholes.set_TextMatrix(1, 7, "")
                listmanholes.set_TextMatrix(1, 8, "")
                listmanholes.set_TextMatrix(1, 9, "")
                listmanholes.set_TextMatrix(1, 10, "")
                listmanholes.set_TextMatrix(1, 11, "")
                listmanholes.set_TextMatrix(1, 12, "")
                listmanholes.set_TextMatrix(1, 13, "")
                listmanholes.set_TextMatrix(1, 14, "")
                listmanholes.set_TextMatrix(1, 15, "")
                listmanholes.set_TextMatrix(1, 16, "")
                listmanholes.set_TextMatrix(1, 17, "")
                listmanholes.set_TextMatrix(1, 18, "")
                listmanholes.set_TextMatrix(1, 19, "")
                listmanholes.set_TextMatrix(1, 20, "")
                listmanholes.set_TextMatrix(1, 21, "")
            Else
                listmanholes.RemoveItem(listmanholes.row)
            End If
        Else
            If listdesign.Rows = 2 Then
                listdesign.set_TextMatrix(1, 0, "")
                listdesign.set_TextMatrix(1, 1, "")
                listdesign.set_TextMatrix(1, 2, "")
                listdesign.set_TextMatrix(1, 3, "")
                listdesign.set_TextMatrix(1, 4, "")
                listdesign.set_TextMatrix(1, 5, "")
                listdesign.set_TextMatrix(1, 6, "")
            Else
                listdesign.RemoveItem(listdesign.row)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Imports designed vertical data for all entries, then resets percent and fills the progress
    ''' bar to 100 before ProgressBarFinish; an error jumps to L and skips the progress reset too.
    ''' </summary>
    Private Sub commandgetdall_Click()
        On Error GoTo L
        PipesSections.GetVerticaltopo(pipesdb, "Design", "all", True)
        percent = 0
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
L:
    End Sub
    ''' <summary>
    ''' Same sequence as the design import, but passes "Existing" to GetVerticaltopo; an error
    ''' likewise skips the progress bar update.
    ''' </summary>
    Private Sub commandgettall_Click()
        On Error GoTo L
        PipesSections.GetVerticaltopo(pipesdb, "Existing", "all", True)
        percent = 0
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
L:
    End Sub
End Class

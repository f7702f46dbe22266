' Closes the vertical-section bottom form and runs the commands that edit its ground, manhole,
' cable and design grids. On closing, the form saves the manhole and ground data and writes the
' manhole count back into the general parameters. It then closes extra AutoCAD drawings, removes
' the bottom pane and closes the pipes database. Most grid commands first read the pipe type and
' pipe name from labels on PipesSectionsRight, and that type picks the grid they work on: 3 for
' cables, 2 for design, any other value for manholes. In every grid, row 0 is skipped and data
' starts at row 1.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any failure jumps to FormCloseError, which shows the message, closes the database and
    ''' resumes at the statement after the one that failed, so the rest of the cleanup still runs.
    ''' </summary>
    Private Sub Pipes_VerticalBottom_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim Result As Short
        Dim Parameters As GeneralParameters.Parameters
        On Error GoTo FormCloseError
        pipesname = PipesSectionsRight.PipeName_lbl.Text
        ew.CtlAutoCAD1.Visible = True
        Name5 = ""
        ' Rows > 1 means the manhole grid holds at least one data row, so an empty grid writes no
        ' ground or manhole details.
        If listmanholes.Rows > 1 Then
            UpdateGround(pipesdb, pipesname, combo_topo.SelectedIndex, True)
            Result = UpdatemanholesDetails(pipesdb, pipesname, True)
        End If

        ' The whole parameter record is read and written back, so MNcount is the only field this
        ' step changes.
        generalParam.readparameters(Parameters)
        Parameters.MNcount = MNcount
        generalParam.writeparameters(Parameters)
        If AcadVersion Then
            If acadapp.Application.Documents.count > 1 Then
                If Not AcadVersion Then
                    ' Chr(13) acts as Enter after each AutoCAD prompt, so "erase", "all" and an
                    ' empty Enter erase every entity in the active drawing.
                    acadapp.ActiveDocument.SendCommand("erase" & Chr(13) & "all" & Chr(13) & Chr(13) & "regen" & Chr(13) & Chr(27))
                Else
                    acadapp.ActiveDocument.SendCommand("erase" & Chr(13) & "all" & Chr(13) & Chr(13))
                End If

                ' The active drawing is erased and the first document in the collection is closed,
                ' but only while more than one drawing is open.
                acadapp.Application.Documents(1).Close()
            End If

            ' If a second drawing is still open, Doc1 is closed too, and then single-document mode
            ' is switched back on.
            If acadapp.Application.Documents.count > 1 Then Doc1.Close()
            PipeFileName = ""
            acadapp.Preferences.System.SingleDocumentMode = True
        End If


        If Not PanesBottom Is Nothing Then
            ' The pane is closed and its Id set to 0, and RecalcLayout then lays out the main
            ' command bars again without it.
            PanesBottom.Close()
            PanesBottom.Id = 0
            ew.CommandBarsMain.RecalcLayout()
        End If
        System.Windows.Forms.Form.ActiveForm.Refresh()
        Closepipesdb(pipesdb)
        Exit Sub

FormCloseError:
        MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxSetForeground)
        Closepipesdb(pipesdb)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies ground stations and levels (ground columns 0 and 1) into the grid for the current
    ''' pipe type, then applies the result through PipesSectionsRight.okbutton_Click. It refuses if
    ''' the target grid already holds any numeric station, and any error ends the routine silently.
    ''' </summary>
    Private Sub copy_st_Click()
        Dim Parameters As GeneralParameters.Parameters
        On Error GoTo Errhandle
        generalParam.readparameters(Parameters)
        CurPipeType = PipesSectionsRight.CurPipeType_lbl.Text
        pipesname = PipesSectionsRight.PipeName_lbl.Text

        Dim j As Short
        If CurPipeType = 3 Then
            ' The target station column is 2 for cables and manholes and 1 for design, so the
            ' check and the copy use different columns for each type.
            For j = 1 To listcables.Rows - 1
                If listcables.get_TextMatrix(j, 2) <> "" And IsNumeric(listcables.get_TextMatrix(j, 2)) Then
                    MsgBox(convertstring("Copy occurs only when there are no stations in manholes table", Parameters.lang), MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                    Exit Sub
                End If
            Next j

            For j = 1 To listtopo.Rows - 1
                If listtopo.get_TextMatrix(j, 0) <> "" Then
                    ' Target rows are added as needed and ground rows with no station leave their
                    ' target row unchanged. Example: 4 ground data rows (Rows 5) and a target with
                    ' Rows 2 end with the target at Rows 5.
                    If listcables.Rows - 1 < j Then listcables.AddItem("")
                    listcables.set_TextMatrix(j, 2, listtopo.get_TextMatrix(j, 0))
                    listcables.set_TextMatrix(j, 3, listtopo.get_TextMatrix(j, 1))
                End If
            Next j


            ' After the loop, j equals listtopo.Rows, so one trailing row is added when the target
            ' has exactly one row fewer than the ground grid.
            If listcables.Rows = j - 1 Then listcables.AddItem("")


        ElseIf CurPipeType = 2 Then
            For j = 1 To listdesign.Rows - 1
                If listdesign.get_TextMatrix(j, 1) <> "" And IsNumeric(listdesign.get_TextMatrix(j, 1)) Then
                    ' Language 3 gets a fixed Spanish message here, while the cable and manhole
                    ' branches pass their English text through convertstring.
                    If Parameters.lang = 3 Then
                        MsgBox("La copia se producirá solamente en caso de no existir una estación en la tabla de diseño ", MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                    Else
                        MsgBox("Copy occurs only when there are no stations in design table", MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                    End If
                    Exit Sub
                End If
            Next j

            For j = 1 To listtopo.Rows - 1
                If listtopo.get_TextMatrix(j, 0) <> "" Then
                    If listdesign.Rows - 1 < j Then listdesign.AddItem("")
                    listdesign.set_TextMatrix(j, 1, listtopo.get_TextMatrix(j, 0))
                    listdesign.set_TextMatrix(j, 2, listtopo.get_TextMatrix(j, 1))
                End If
            Next j

            If listdesign.Rows = j - 1 Then listdesign.AddItem("")

        Else
            For j = 1 To listmanholes.Rows - 1
                If listmanholes.get_TextMatrix(j, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(j, 2)) Then
                    MsgBox(convertstring("Copy occurs only when there are no stations in manholes table", Parameters.lang), MsgBoxStyle.Information + MsgBoxStyle.MsgBoxSetForeground)
                    Exit Sub
                End If
            Next j

            For j = 1 To listtopo.Rows - 1
                If listtopo.get_TextMatrix(j, 0) <> "" Then
                    If listmanholes.Rows - 1 < j Then listmanholes.AddItem("")
                    listmanholes.set_TextMatrix(j, 2, listtopo.get_TextMatrix(j, 0))
                    listmanholes.set_TextMatrix(j, 3, listtopo.get_TextMatrix(j, 1))
                End If
            Next j

            If listmanholes.Rows = j - 1 Then listmanholes.AddItem("")
        End If
        ' Sends a Nothing sender, so okbutton_Click sees this call as coming from no control.
        PipesSectionsRight.okbutton_Click(Nothing, New System.EventArgs())
        Exit Sub
Errhandle:

    End Sub

    ''' <summary>
    ''' Refreshes the manhole details, then loads the "Existing" vertical ground for the pipe chosen
    ''' in Combo1, and ends by filling and finishing the progress bar.
    ''' </summary>
    Private Sub gett_Click()
        Dim Result As Short
        On Error GoTo Errhandle

        Result = UpdatemanholesDetails(pipesdb, PipesSectionsRight.Combo1.Text, True)

        Result = GetVerticaltopo(pipesdb, "Existing", PipesSectionsRight.Combo1.Text, True)
        percent = 0.0 ' indica que esta actualizada la tabla de pozos
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        Exit Sub

Errhandle:
        ' The progress bar is also finished after an error, so it does not stay half full.
        MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxSetForeground)
        ProgressBarFinish()
    End Sub
    Private Sub getd_Click()
        Dim Result As Short
        On Error GoTo Errhandle
        ' Loads the "Design" vertical data for the pipe in Combo1 without refreshing the manhole
        ' details first, and any error ends the routine with no message.
        Result = GetVerticaltopo(pipesdb, "Design", PipesSectionsRight.Combo1.Text, True)
        percent = 0.0 ' indica que esta actualizada la tabla de pozos


        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        Exit Sub

Errhandle:

    End Sub
    Private Sub SSCommand1_Click()
        Dim llave As Short
        Dim parameters As GeneralParameters.Parameters
        generalParam.readparameters(parameters)
        If parameters.lang = 3 Then
            ' DefaultButton2 makes "No" the default button, so pressing Enter keeps the data.
            If MsgBoxResult.Yes = MsgBox(" Respecto de borrar todos los datos del nivel básico" & vbCrLf & vbCrLf & "Están usted seguro  ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground, "Advertencia") Then
                ' VB fixes the loop bound once at the start, so the loop removes row 2 exactly
                ' Rows-2 times. Example: Rows 6 gives 4 removals and leaves Rows 2, with row 1
                ' then cleared in columns 0 to 2.
                For llave = 2 To listtopo.Rows - 1
                    listtopo.RemoveItem(2)
                Next llave
                listtopo.set_TextMatrix(1, 0, "")
                listtopo.set_TextMatrix(1, 1, "")
                listtopo.set_TextMatrix(1, 2, "")
            End If
        Else
            If MsgBoxResult.Yes = MsgBox("About to erase all Ground Level's data !" & vbCrLf & vbCrLf & "Are you sure ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground, "Warning") Then
                For llave = 2 To listtopo.Rows - 1
                    listtopo.RemoveItem(2)
                Next llave
                listtopo.set_TextMatrix(1, 0, "")
                listtopo.set_TextMatrix(1, 1, "")
                listtopo.set_TextMatrix(1, 2, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps ground column 0 (cumulative station) and column 1 (interval from the station above)
    ''' consistent after either one is edited, and also corrects the interval of the row below.
    ''' </summary>
    Private Sub listtopo_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listtopo.LeaveCell
        Dim i As Short
        Dim j As Short

        ' At least three columns are needed because row 1 column 2 is read next.
        If listtopo.Cols < 3 Then Exit Sub
        If Trim(listtopo.get_TextMatrix(1, 0)) = "" And (Trim(listtopo.get_TextMatrix(1, 1)) <> "" Or Trim(listtopo.get_TextMatrix(1, 2)) <> "") Then
            ' A first row with a level or interval but no station is given station 0, so later
            ' rows have a base to add to.
            listtopo.set_TextMatrix(1, 0, "0")
        End If
        If CDbl(listtopo.row) > 0 And (IsNumeric(listtopo.get_TextMatrix(listtopo.row - 1, 0)) Or Trim(listtopo.get_TextMatrix(listtopo.row - 1, 0)) = "") Then
            If listtopo.col = 1 And listtopo.get_TextMatrix(listtopo.row, 1) <> "" And IsNumeric(listtopo.get_TextMatrix(CDbl(listtopo.row), 1)) Then
                ' Editing an interval sets this row's station to the station above plus the
                ' interval. Example: station above 100 and interval 25 give station 125.
                listtopo.set_TextMatrix(listtopo.row, 1, makestring(CDbl(listtopo.get_TextMatrix(listtopo.row, 1)), False))
                If listtopo.get_TextMatrix(listtopo.row - 1, 0) <> "" Then
                    listtopo.set_TextMatrix(listtopo.row, 0, makestring(PortVal(listtopo.get_TextMatrix(listtopo.row - 1, 0)) + PortVal(listtopo.get_TextMatrix(listtopo.row, 1)), False))
                End If
                If listtopo.row <> CDbl(listtopo.Rows - 1) Then
                    ' The next row's interval is recalculated from its own station. Example: with
                    ' this row at 125 and the next at 160, the next interval becomes 35.
                    j = listtopo.row + 1
                    If listtopo.get_TextMatrix(j, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(j, 0)) And listtopo.get_TextMatrix(j - 1, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(j - 1, 0)) Then
                        listtopo.set_TextMatrix(j, 1, makestring(PortVal(listtopo.get_TextMatrix(j, 0)) - PortVal((listtopo.get_TextMatrix(j - 1, 0))), False))
                    End If
                End If
            ElseIf listtopo.col = 0 And listtopo.get_TextMatrix(listtopo.row, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(listtopo.row, 0)) Then
                ' Editing a station sets this row's interval to the station minus the nearest
                ' non-empty station above it.
                listtopo.set_TextMatrix(listtopo.row, 0, makestring(CDbl(listtopo.get_TextMatrix(listtopo.row, 0)), False))
                If listtopo.get_TextMatrix(listtopo.row - 1, 0) = "" Then   ' in case more than one empty row
                    i = listtopo.row - 1
                    ' Walks up past blank station cells. Example: row 2 at 50, rows 3 and 4 blank,
                    ' and row 5 at 80 give row 5 an interval of 30.
                    While listtopo.get_TextMatrix(i, 0) = "" : i = i - 1 : End While
                    listtopo.set_TextMatrix(listtopo.row, 1, makestring(PortVal((listtopo.get_TextMatrix(listtopo.row, 0))) - PortVal((listtopo.get_TextMatrix(i, 0))), False))
                Else
                    listtopo.set_TextMatrix(listtopo.row, 1, makestring(PortVal((listtopo.get_TextMatrix(listtopo.row, 0))) - PortVal((listtopo.get_TextMatrix(listtopo.row - 1, 0))), False))
                End If

                If listtopo.row <> CDbl(listtopo.Rows - 1) Then
                    j = listtopo.row + 1
                    If listtopo.get_TextMatrix(j, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(j, 0)) And listtopo.get_TextMatrix(j - 1, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(j - 1, 0)) Then
                        listtopo.set_TextMatrix(j, 1, makestring(PortVal(listtopo.get_TextMatrix(j, 0)) - PortVal((listtopo.get_TextMatrix(j - 1, 0))), False))
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub Command_d_Click()
        ' Opens the pipes_design form through ShowForm, passing this form as the last argument.
        ShowForm(pipes_design, 0, Me)
    End Sub
    Private Sub command_size_Click()
        Dim Result As Short
        On Error GoTo Errhandle

        'asigna a cada pozo un diametro other con la diferencia de nivel
        Result = Fill_Sizes(pipesdb)
        ' Sizes are filled first, then the manhole details for the Combo1 pipe are refreshed, then
        ' manhole sizes are filled. The first error shows its message and stops the remaining
        ' calls.
        Result = UpdatemanholesDetails(pipesdb, PipesSectionsRight.Combo1.Text, True)
        Result = fill_man_size(pipesdb, True)
        Exit Sub
Errhandle:
        MsgBox(Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxSetForeground)
    End Sub
    ''' <summary>
    ''' Fills manhole drops (column 5) or the difference in column 6 row by row, and any error ends
    ''' the pass with no message.
    ''' </summary>
    Private Sub command_KeelSlopeMH()
        Dim Drop_ As Single
        Dim Dh_ As String
        Dim j As Integer
        Dim empty_Drops As Boolean
        Dim Delet_cond As Integer
        Dim Msg As MsgBoxResult
        On Error GoTo Errhandle
        empty_Drops = True
        ' Drops count as present as soon as one column-5 cell is not empty. If none are present,
        ' Delet_cond stays 0, and since every drop is empty every row is still calculated.
        For j = 1 To listmanholes.Rows - 1
            If listmanholes.get_TextMatrix(j, 5) <> "" Then
                empty_Drops = False
                Exit For
            End If
        Next
        If Not empty_Drops Then
            ' Yes sets Delet_cond to 1 and recalculates every drop, No keeps existing drops and
            ' fills only the empty ones, and Cancel stops here.
            Msg = MsgBox("Drops exist in the table. Overwrite?" & Chr(13) & "By pressing 'Yes' all drops will be re-calculated." & Chr(13) & "By pressing 'No', only empty drops will be calculate.", MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, AppVerName)
            If Msg = MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf Msg = MsgBoxResult.Yes Then
                Delet_cond = 1
            ElseIf Msg = MsgBoxResult.No Then
                Delet_cond = 0
            End If
        End If
        ' Row 1 is skipped, and calculation starts at row 2.
        For j = 2 To listmanholes.Rows - 1
            If Delet_cond = 1 Or PortVal(listmanholes.get_TextMatrix(j, 5)) = 0 Then
                Dh_ = listmanholes.get_TextMatrix(j, 13)
                ' InStr returns a position, and any non-zero position counts as True, so Mid(Dh_,
                ' 2) then drops the first character.
                If InStr(1, Dh_, "*") Then Dh_ = Mid(Dh_, 2)
                ' Runs when column 5 is empty or zero, or when all drops are re-calculated. The asterisk prefix is stripped from
                ' column 13 first. Example: column 7 = 200 and column 13 = 50 give 200 * 50 * 0.01
                ' / 100 = 1. An empty or non-numeric column 7 raises in CDbl and ends the pass at
                ' that row.
                Drop_ = PortVal(CDbl(listmanholes.get_TextMatrix(j, 7)) * PortVal(Dh_) * 0.01) / 100
            Else
                Drop_ = PortVal(listmanholes.get_TextMatrix(j, 5))
            End If
            ' A row is written only when both column 4 and column 15 hold numbers.
            If listmanholes.get_TextMatrix(j, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(j, 4)) And _
                listmanholes.get_TextMatrix(j, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(j, 15)) Then
                If Drop_ >= 0 Then
                    ' A drop of zero or more writes column 15 minus column 4 into column 6 and
                    ' leaves column 5 as it is.
                    listmanholes.set_TextMatrix(j, 6, makeC(CSng(listmanholes.get_TextMatrix(j, 15)) - CSng(listmanholes.get_TextMatrix(j, 4))))
                Else
                    ' A negative drop is written to column 5 when recalculating all drops, or when
                    ' that cell is empty in fill-empty mode.
                    If Delet_cond = 1 Then
                        listmanholes.set_TextMatrix(j, 5, Drop_)
                    ElseIf Delet_cond = 0 And listmanholes.get_TextMatrix(j, 5) = "" Then
                        listmanholes.set_TextMatrix(j, 5, Drop_)
                    End If
                End If
            End If
        Next
        Exit Sub
Errhandle:

    End Sub

    Private Sub DhCMD_Click()
        ' The pipes_dh label and text box are made visible before the form is shown.
        pipes_dh.Label_dh.Visible = True
        pipes_dh.Text_dh.Visible = True
        ShowForm(pipes_dh, 0, Me)
    End Sub

    Private Sub commanddelete_Click()
        Dim Parameters As GeneralParameters.Parameters
        generalParam.readparameters(Parameters)
        CurPipeType = PipesSectionsRight.CurPipeType_lbl.Text
        pipesname = PipesSectionsRight.PipeName_lbl.Text

        ' The change flag is set before the edit, whichever grid is used.
        FlagVerChanged = True
        If CurPipeType = 3 Then
            ' A grid with one data row (Rows 2) has that row's cells cleared instead of the row
            ' being removed, so an empty, editable row stays.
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
                ' Otherwise the row holding the current cell is removed.
                listcables.RemoveItem(CDbl(listcables.row))
            End If
        ElseIf CurPipeType <> 2 Then
            If listmanholes.Rows = 2 Then
                ' In the manhole grid, columns 3 and 6 are not cleared, so their text stays in the
                ' single remaining row.
                listmanholes.set_TextMatrix(1, 0, "")
                listmanholes.set_TextMatrix(1, 1, "")
                listmanholes.set_TextMatrix(1, 2, "")
                listmanholes.set_TextMatrix(1, 4, "")
                listmanholes.set_TextMatrix(1, 5, "")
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
                listmanholes.RemoveItem(CDbl(listmanholes.row))
            End If
        Else            'Design
            If listdesign.Rows = 2 Then
                ' The design grid clears columns 0 to 6, while the cable grid clears columns 0 to
                ' 11.
                listdesign.set_TextMatrix(1, 0, "")
                listdesign.set_TextMatrix(1, 1, "")
                listdesign.set_TextMatrix(1, 2, "")
                listdesign.set_TextMatrix(1, 3, "")
                listdesign.set_TextMatrix(1, 4, "")
                listdesign.set_TextMatrix(1, 5, "")
                listdesign.set_TextMatrix(1, 6, "")
            Else
                listdesign.RemoveItem(CDbl(listdesign.row))
            End If
        End If

    End Sub
End Class

' Keeps the cells of the listcables grid consistent with each other after an edit, and handles
' mouse and keyboard input on the listdesign grid. When a listcables cell is left, or the grid
' loses focus, column 3 is kept as the difference between consecutive column 2 values and column 5
' as column 6 minus column 4. Column 4 is also linearly interpolated across rows that have no
' value, and a final pass fills any empty column 5. On listdesign, a click toggles columns 13/14
' and may record the selected cell, a double click overlays a combo box on column 7 or 9, and
' Enter moves the cursor or inserts a row. Every handler swallows its errors, so grid events never
' raise.
Imports VB = Microsoft.VisualBasic
Partial Friend Class PipesSectionsAcad_frm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Forwards focus loss to the LeaveCell logic, so an edit is recalculated even when the user
    ''' leaves the grid rather than moving to another cell. The Try rarely fires, because LeaveCell
    ''' traps its own errors with On Error.
    ''' </summary>
    Private Sub listcables_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listcables.Leave
        Try
            listcables_LeaveCell(Me.listcables, New System.EventArgs())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works only on the current cell (.row, .col) and the selected rows .row to .RowSel. It
    ''' rewrites the derived columns and then runs the fill pass over the whole grid.
    ''' </summary>
    Private Sub listcables_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listcables.LeaveCell
        With Me.listcables

            ' With two rows or fewer there is no data row that has a previous row to relate to, so
            ' nothing is recalculated.
            If .Rows <= 2 Then Exit Sub
            Err.Clear()
            ' From here on, any runtime error jumps to L1, which simply ends the method. This
            ' includes implicit string-to-number conversions below that meet non-numeric text.
            ' Rows updated before the error keep their new values.
            On Error GoTo L1

            Dim maxRow2 As Integer
            Dim valgs As Double
            Dim j, h As Integer
            Dim inclin, inclin0, inclinx, valgn, valgn0, valgnx As Double
            Dim ii, iii As Integer
            Dim fff As Double
            Dim penultima As Double
            Dim maxRow As Integer
            Dim r, i As Integer
            For r = .Rows - 1 To 1 Step -1
                If .TextMatrix(r, 2) <> "" And IsNumeric(.TextMatrix(1, 2)) Then maxRow = r : Exit For
            Next

            ' Column 2 holds running values and column 3 holds the step from the previous row.
            ' Editing either column recomputes the other, and also recomputes the next row's step,
            ' because that step depends on this row's column 2.
            If .row > 0 And IsNumeric(.TextMatrix(.row - 1, 2)) Then
                ' Example: previous column 2 is 100 and column 3 is typed as 25, so column 2
                ' becomes 125. If the next row's column 2 is 160, that row's column 3 becomes 35.
                If .col = 3 And .TextMatrix(.row, 3) <> "" And IsNumeric(.TextMatrix(.row, 3)) Then
                    .TextMatrix(.row, 3) = GlobalStringFunctions.makestring(.TextMatrix(.row, 3), False)
                    .TextMatrix(.row, 2) = GlobalStringFunctions.makestring(ROADS.PortVal(.TextMatrix(.row - 1, 2)) + ROADS.PortVal(.TextMatrix(.row, 3)), False)
                    If .row <> .Rows - 1 Then
                        i = .row + 1
                        If .TextMatrix(i, 2) <> "" And IsNumeric(.TextMatrix(i, 2)) And .TextMatrix(i - 1, 2) <> "" And IsNumeric(.TextMatrix(i - 1, 2)) Then .TextMatrix(i, 3) = GlobalStringFunctions.makestring(ROADS.PortVal(.TextMatrix(i, 2)) - ROADS.PortVal(.TextMatrix(i - 1, 2)), False)
                    End If
                ' The reverse case: typing column 2 as 125 under a previous 100 sets column 3 to
                ' 25, and the following row's step is refreshed the same way.
                ElseIf .col = 2 And .TextMatrix(.row, 2) <> "" And IsNumeric(.TextMatrix(.row, 2)) And IsNumeric(.TextMatrix(.row - 1, 2)) Then
                    .TextMatrix(.row, 2) = GlobalStringFunctions.makestring(.TextMatrix(.row, 2), False)
                    .TextMatrix(.row, 3) = GlobalStringFunctions.makestring(ROADS.PortVal(.TextMatrix(.row, 2)) - ROADS.PortVal(.TextMatrix(.row - 1, 2)), False)
                    If .row <> .Rows - 1 Then
                        i = .row + 1
                        If .TextMatrix(i, 2) <> "" And IsNumeric(.TextMatrix(i, 2)) And .TextMatrix(i - 1, 2) <> "" And IsNumeric(.TextMatrix(i - 1, 2)) Then .TextMatrix(i, 3) = GlobalStringFunctions.makestring((ROADS.PortVal(.TextMatrix(i, 2)) - ROADS.PortVal(.TextMatrix(i - 1, 2))), False)
                    End If
                End If
            End If
            For i = .row To .RowSel
                If .col = 5 Then
                    ' A column 5 entry whose row above has no column 5 sets column 4 to column 6
                    ' minus column 5. It then jumps straight to the fill pass at L0, skipping the
                    ' remaining selected rows and the interpolation below.
                    If .TextMatrix(.RowSel, 5) <> "" And .TextMatrix(.RowSel - 1, 5) = "" Then
                        .TextMatrix(.RowSel, 5) = GlobalStringFunctions.makeC(.TextMatrix(.RowSel, 5))
                        .TextMatrix(.RowSel, 4) = GlobalStringFunctions.makeC(.TextMatrix(.RowSel, 6) - .TextMatrix(.RowSel, 5))
                        GoTo L0
                    ElseIf .TextMatrix(i, 5) <> "" And IsNumeric(.TextMatrix(i, 5)) And .TextMatrix(i, 6) <> "" And IsNumeric(.TextMatrix(i, 6)) Then
                        .TextMatrix(i, 5) = GlobalStringFunctions.makeC(.TextMatrix(i, 5))
                        .TextMatrix(i, 4) = GlobalStringFunctions.makeC(.TextMatrix(i, 6) - .TextMatrix(i, 5))
                        ' Ground is not declared in this method, so the value assigned here stays
                        ' visible outside this handler. Column 4 is written again from the same
                        ' difference, this time computed through PortVal.
                        Ground = ROADS.PortVal(.TextMatrix(i, 6))
                        penultima = ROADS.PortVal(.TextMatrix(i, 5))
                        valgs = Ground - penultima
                        .TextMatrix(i, 4) = GlobalStringFunctions.makeC(valgs)
                    Else
                        If .TextMatrix(i, 5) = "" And IsNumeric(.TextMatrix(i, 6)) And .TextMatrix(i, 6) <> "" And IsNumeric(.TextMatrix(i, 4)) And .TextMatrix(i, 4) <> "" Then
                            .TextMatrix(i, 5) = GlobalStringFunctions.makeC(.TextMatrix(i, 6) - .TextMatrix(i, 4))

                        Else
                            .TextMatrix(i, 5) = GlobalStringFunctions.makeC(.TextMatrix(i, 5))
                        End If
                    End If
                End If
                ' For column 4, the rule column 5 = column 6 - column 4 is kept: whichever of
                ' columns 4 and 5 is missing is derived from the other two.
                If .col = 4 Then
                    If .TextMatrix(i, 4) = "" And IsNumeric(.TextMatrix(i, 5)) And .TextMatrix(i, 5) <> "" And IsNumeric(.TextMatrix(i, 6)) And .TextMatrix(i, 6) <> "" Then
                        .TextMatrix(i, 4) = GlobalStringFunctions.makeC(.TextMatrix(i, 6) - .TextMatrix(i, 5))
                    Else
                        If .TextMatrix(i, 4) <> "" And IsNumeric(.TextMatrix(i, 4)) And .TextMatrix(i, 6) <> "" And IsNumeric(.TextMatrix(i, 6)) Then
                            .TextMatrix(i, 4) = GlobalStringFunctions.makeC(.TextMatrix(i, 4))
                            .TextMatrix(i, 5) = GlobalStringFunctions.makeC(.TextMatrix(i, 6) - .TextMatrix(i, 4))
                            Ground = ROADS.PortVal(.TextMatrix(i, 6))
                            penultima = ROADS.PortVal(.TextMatrix(i, 5))
                            valgs = Ground - penultima
                        Else
                            If .TextMatrix(i, 5) = "" And IsNumeric(.TextMatrix(i, 4)) And .TextMatrix(i, 4) <> "" And IsNumeric(.TextMatrix(i, 6)) And .TextMatrix(i, 6) <> "" Then
                                .TextMatrix(i, 5) = GlobalStringFunctions.makeC(.TextMatrix(i, 6) - .TextMatrix(i, 4))
                            End If
                        End If
                    End If
                End If
                ' Columns 3 and 2 are only filled here when they were left empty, from the
                ' previous row's column 2 and this row's other value.
                If .col = 3 Then
                    If .TextMatrix(i, 3) = "" And IsNumeric(.TextMatrix(i, 2)) And .TextMatrix(i, 2) <> "" And IsNumeric(.TextMatrix(i - 1, 2)) And .TextMatrix(i - 1, 2) <> "" Then
                        .TextMatrix(i, 3) = GlobalStringFunctions.makestring(.TextMatrix(i, 2) - .TextMatrix(i - 1, 2), False)
                    End If
                End If
                If .col = 2 Then
                    If .TextMatrix(i, 2) = "" And IsNumeric(.TextMatrix(i, 3)) And .TextMatrix(i, 3) <> "" And IsNumeric(.TextMatrix(i - 1, 2)) And .TextMatrix(i - 1, 2) <> "" Then
                        .TextMatrix(i, 2) = GlobalStringFunctions.makestring(ROADS.PortVal(.TextMatrix(i - 1, 2)) + ROADS.PortVal(.TextMatrix(i, 3)), False)
                    End If
                End If
                Dim j2, k2 As Integer

                ' When column 4 is entered on row 3 or later, the code searches upward for the
                ' nearest row that has both column 4 and column 2 as numbers. If that anchor row
                ' is not directly above, column 4 is interpolated on a straight line for every row
                ' in between.
                If (.col = 4) And .TextMatrix(i, 4) <> "" And IsNumeric(.TextMatrix(i, 4)) Then
                    If (i - 1) > 1 Then
                        maxRow2 = -1
                        For j = i - 1 To 1 Step -1
                            If (.TextMatrix(j, 4) = "") Then j2 = j
                            If (.TextMatrix(j, 4) <> "" And IsNumeric(.TextMatrix(j, 4)) And .TextMatrix(j, 2) <> "" And _
                                IsNumeric(.TextMatrix(j, 2))) Then maxRow2 = j : Exit For
                        Next
                        ' maxRow2 stays -1 when no anchor row is found, and equals i - 1 when
                        ' there is no gap. In both cases nothing is interpolated.
                        If maxRow2 <> i - 1 And maxRow2 <> -1 Then
                            valgn0 = ROADS.PortVal(.TextMatrix(i, 4))
                            valgnx = ROADS.PortVal(.TextMatrix(i, 2))
                            inclin0 = ROADS.PortVal(.TextMatrix(maxRow2, 4))
                            inclinx = ROADS.PortVal(.TextMatrix(maxRow2, 2))
                            ' The slope is a percentage of column 4 change per column 2 change.
                            ' Example: the anchor has column 2 = 100 and column 4 = 50, and row i
                            ' has 200 and 52, so inclin = 2 / 100 * 100 = 2. A row at column 2 =
                            ' 150 then gets 0.02 * 50 + 50 = 51.
                            inclin = (((valgn0 - inclin0) / (valgnx - inclinx)) * 100)
                            ' The loop includes row i itself, so its column 4 is rewritten through
                            ' makeC. Each filled row's column 5 is refreshed from column 6.
                            For k2 = maxRow2 + 1 To i
                                If .TextMatrix(k2, 2) <> "" And IsNumeric(.TextMatrix(k2, 2)) Then
                                    valgnx = ROADS.PortVal(.TextMatrix(k2, 2))
                                    valgn = (inclin / 100) * (valgnx - inclinx) + inclin0
                                    .TextMatrix(k2, 4) = GlobalStringFunctions.makeC(valgn)
                                    If .TextMatrix(k2, 4) <> "" And IsNumeric(.TextMatrix(k2, 4)) And .TextMatrix(k2, 6) <> "" And IsNumeric(.TextMatrix(k2, 6)) Then
                                        .TextMatrix(k2, 5) = GlobalStringFunctions.makestring(ROADS.PortVal(.TextMatrix(k2, 6)) - ROADS.PortVal(.TextMatrix(k2, 4)), False)
                                    End If
                                    ' The base point moves to the row just filled. Because the
                                    ' slope is unchanged, later rows still lie on the same line
                                    ' from the anchor.
                                    inclin0 = valgn
                                    inclinx = ROADS.PortVal(.TextMatrix(k2, 2))
                                End If
                            Next k2
                        End If
                    End If
                End If
            Next
            ' Fills every row below row 1 that has a column 6 value but no column 5 value. Column 5 is then
            ' kept equal to column 6 minus column 4.
            For h = 2 To .Rows - 1
                ' Rows are visited top-down, so the row above h may itself have just been filled
                ' in this pass and then serve as its start point.
                If .TextMatrix(h, 5) = "" And .TextMatrix(h, 6) <> "" Then
                    ii = h + 1
                    iii = h
                    ' Scans down to the next row whose column 5 is filled. That row's column 2 and
                    ' column 4 form the far end of the interpolation. Scanning past the last row
                    ' raises an error that ends the method through L1.
                    Do While .TextMatrix(ii, 5) = ""
                        ii = ii + 1
                    Loop
                    ' The result of polate is multiplied by the column 2 distance from the row
                    ' above and added to that row's column 4. It therefore acts as a rate of
                    ' column 4 per unit of column 2 between the two end rows.
                    fff = mTPlanes.polate(.TextMatrix(iii - 1, 4), .TextMatrix(ii, 4), .TextMatrix(iii - 1, 2), .TextMatrix(ii, 2))
                    .TextMatrix(h, 4) = GlobalStringFunctions.makeC(.TextMatrix(iii - 1, 4) + (fff * (.TextMatrix(h, 2) - .TextMatrix(iii - 1, 2))))
                    .TextMatrix(h, 5) = GlobalStringFunctions.makeC(.TextMatrix(h, 6) - .TextMatrix(h, 4))

                End If
            Next

            Exit Sub
' Reached only from the column 5 branch above. It repeats the fill pass exactly, so a change to
' one copy must be made to both.
L0:
            For h = 2 To .Rows - 1
                If .TextMatrix(h, 5) = "" And .TextMatrix(h, 6) <> "" Then
                    ii = h + 1
                    iii = h
                    Do While .TextMatrix(ii, 5) = ""
                        ii = ii + 1
                    Loop
                    fff = mTPlanes.polate(.TextMatrix(iii - 1, 4), .TextMatrix(ii, 4), .TextMatrix(iii - 1, 2), .TextMatrix(ii, 2))
                    .TextMatrix(h, 4) = GlobalStringFunctions.makeC(.TextMatrix(iii - 1, 4) + (fff * (.TextMatrix(h, 2) - .TextMatrix(iii - 1, 2))))
                    .TextMatrix(h, 5) = GlobalStringFunctions.makeC(.TextMatrix(h, 6) - .TextMatrix(h, 4))

                End If
            Next
            Exit Sub
        End With
L1:
    End Sub

    ''' <summary>
    ''' Inserts a blank row through AddItem. On the last row it passes index 0 and then moves .row
    ''' down by one, and elsewhere it passes the current row as the index. Errors end the method
    ''' silently.
    ''' </summary>
    Private Sub listcables_mnuIns()
        On Error GoTo L0
        With Me.listcables
            If .row = .Rows - 1 Then
                .AddItem("", 0)
                .row = .row + 1
            Else
                .AddItem("", .row)
            End If
        End With
        Exit Sub
L0:
    End Sub

    Private Sub listdesign_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listdesign.ClickEvent
        Dim par11 As GeneralParameters.Parameters
        Try

            ' par11 is passed to readparameters, and its KeepW flag then decides whether the
            ' clicked cell is remembered.
            GlobalParams.generalParam.readparameters(par11)
            Me.FlagVerChanged = True
            With Me.listdesign
                ' Row 1 of columns 13 and 14 works as a switch: one of the two columns is shown at
                ' width 1050 and the other is hidden at width 0. Example: if column 13 is hidden,
                ' it is shown and column 14 is hidden.
                If (.row = 1 And (.col = 13 Or .col = 14)) Then
                    If .ColWidth(13) = 0 Then
                        .ColWidth(13) = 1050
                        .ColWidth(14) = 0
                    Else
                        .ColWidth(13) = 0
                        .ColWidth(14) = 1050
                    End If
                End If
            End With
            ' When KeepW is set, clicking column 4 or 5 stores the selected row and that cell's
            ' text in cellselect and cellSelectedValue, for other code on the form. The two checks
            ' cannot both match, because .col has only one value.
            If par11.KeepW Then
                If Me.listdesign.col = 4 Then
                    Me.cellselect = Me.listdesign.RowSel
                    Me.cellSelectedValue = Me.listdesign.TextMatrix(Me.cellselect, 4)
                End If
            End If
            If par11.KeepW Then
                If Me.listdesign.col = 5 Then
                    Me.cellselect = Me.listdesign.RowSel
                    Me.cellSelectedValue = Me.listdesign.TextMatrix(Me.cellselect, 5)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub listdesign_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listdesign.DblClick
        On Error GoTo L0
        With Me.listdesign
            ' Rows with an empty column 1 get no combo box.
            If (.TextMatrix(.row, 1) = "") Then Exit Sub
            Dim scale_Renamed As Single
            Select Case .col
                Case 7
                    Me.cmbDevice.Visible = False
                    ' Cell positions are in twips, 1440 per inch, so dividing by 1440 / DeviceDpi
                    ' turns them into pixels. Example: at 96 DPI the scale is 15, so a CellTop of
                    ' 300 becomes 20 pixels.
                    scale_Renamed = CSng(1440 / CType(Me.listdesign, System.Windows.Forms.Control).DeviceDpi)
                    ' The combo box is placed over the clicked cell by adding panelBottom.Top and
                    ' the grid's own Top to the cell offset, moved up 3 pixels. The other combo
                    ' box is hidden first, so at most one is visible.
                    Me.cmbMaterials.Top = CInt(Me.panelBottom.Top + CType(Me.listdesign, System.Windows.Forms.Control).Top + ((.CellTop) / scale_Renamed) - 3)
                    Me.cmbMaterials.Left = CInt(CType(Me.listdesign, System.Windows.Forms.Control).Left + ((.CellLeft) / scale_Renamed))
                    Me.cmbMaterials.Width = CInt(((.CellWidth) / scale_Renamed))
                    Me.cmbMaterials.SelectedIndex = 0
                    Me.cmbMaterials.Visible = True
                    ' The grid cursor is moved to column 1, off the column that the combo box now
                    ' covers.
                    .col = 1
                    Me.cmbMaterials.BringToFront()
                    Exit Select
                Case 9
                    Me.cmbMaterials.Visible = False
                    scale_Renamed = CSng(1440 / CType(Me.listdesign, System.Windows.Forms.Control).DeviceDpi)
                    Me.cmbDevice.Top = CInt(Me.panelBottom.Top + CType(Me.listdesign, System.Windows.Forms.Control).Top + ((.CellTop) / scale_Renamed) - 3)
                    Me.cmbDevice.Left = CInt(CType(Me.listdesign, System.Windows.Forms.Control).Left + ((.CellLeft) / scale_Renamed))
                    Me.cmbDevice.Width = CInt(((.CellWidth) / scale_Renamed))
                    Me.cmbDevice.SelectedIndex = 0
                    Me.cmbDevice.Visible = True
                    .col = 1
                    Me.cmbDevice.BringToFront()
                    Exit Select
                Case Else
                    ' Double-clicking any other column hides both combo boxes and gives focus back
                    ' to the grid.
                    Me.cmbDevice.Visible = False
                    Me.cmbMaterials.Visible = False
                    CType(Me.listdesign, System.Windows.Forms.Control).Focus()
                    Exit Select
            End Select
        End With
        Exit Sub
L0:
    End Sub

    Private Sub listdesign_KeyPressEvent(ByVal sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listdesign.KeyPressEvent
        Try
            FlagVerChanged = True
            ' Keys.Enter has the value 13, which matches the carriage-return code reported in
            ' KeyAscii.
            Select Case e.KeyAscii
                Case System.Windows.Forms.Keys.Enter
                    If listdesign.col <> 0 Then
                        ' Enter moves one column to the right up to column 12. From column 12 it
                        ' wraps to column 1 of the next row. Example: column 12 on row 3 of 5 rows
                        ' goes to column 1 of row 4, and on the last row the cursor stays where it
                        ' is.
                        If listdesign.col < 12 Then
                            listdesign.col = listdesign.col + 1
                        Else
                            If listdesign.row + 1 < listdesign.Rows Then
                                listdesign.col = 1
                                listdesign.row = listdesign.row + 1
                            End If
                        End If
                    Else
                        ' Enter in column 0 inserts a blank row in the same way as
                        ' listcables_mnuIns does on the other grid.
                        If (listdesign.col = 0) Then
                            If listdesign.row = listdesign.Rows - 1 Then
                                listdesign.AddItem("", 0)
                                listdesign.row = listdesign.row + 1
                            Else
                                listdesign.AddItem("", listdesign.row)
                            End If
                        End If
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
End Class

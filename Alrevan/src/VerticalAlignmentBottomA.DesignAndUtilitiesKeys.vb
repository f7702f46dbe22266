' Event handlers for the vertical-alignment form's grids, which keep their cells, the shared
' change flags and a persisted display parameter consistent as the user clicks and types. A click
' on the Design grid's header at row 1, column 4 toggles parameter RT2 and converts every interior
' value in column 4 between the "R" and "2T" headings. It uses the slope change at each row: T
' equals R times the absolute difference of the incoming and outgoing slopes. Design1 key handlers
' delete or insert rows, move the cursor on Enter and call updateallslopesLong or
' updatebyslopeLong. They also set FlagChange3, FLAG5 and a ditch flag chosen by RoadsVAList.Sel3.
' FLAG5 is later consumed by Design1_LeaveCell. Utilities handlers interpolate an elevation from
' the ObT profile with OnLong and fill column 3 or 4 as that elevation minus the other column,
' while the Topo handlers only move the cursor and grow the grid.
Partial Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    Private Sub Design_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Design.MouseDownEvent
        ' Error 13 (type mismatch, for example a blank or non-numeric cell read into a Single)
        ' resumes at the next statement so one bad row does not stop the conversion. Any other
        ' error ends the handler without restoring Redraw or the row.
        On Error GoTo trap
        If GlobalGas = 1 Then Exit Sub
        If e.Button = 2 Then Exit Sub 'it is a right click
        ' The conversion runs only for a left click while Sel3 has index 0, and only when the
        ' current cell is row 1, column 4.
        If RoadsVAList.Sel3.SelectedIndex <> 0 Then Exit Sub
        Dim y As Object
        If Design.CellHeight > e.Y Then y = 0 Else y = e.Y - Design.CellHeight
        Dim x1 As Object
        Dim r, t, i, h As Single
        With Design
            Dim r0 As Short
            r0 = .row
            If Design.col = 4 And Design.row = 1 Then
                If Design.CellHeight > e.Y Then
                End If

                .Redraw = False
                Dim parameter As GeneralParameters.Parameters
                ' RT2 = 0 means column 4 currently holds T values, so this branch switches to R.
                ' Unlike the other branch, it does not test whether the click fell inside the
                ' header band.
                GlobalParams.generalParam.readparameters(parameter)
                If parameter.RT2 = 0 Then
                    parameter.RT2 = 1
                    .FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<R                 ", parameter.lang)
                    LongdesT()
                    If .Rows > 1 Then
                        .TextMatrix(1, 4) = ""
                        ' Rows 1 and .Rows - 1 are skipped because an end point has a slope on one
                        ' side only; both are blanked. S1 is the slope from the previous row and
                        ' S2 the slope to the next row, each as column 2 difference over column 1
                        ' difference, and a zero column 1 difference leaves the earlier slope
                        ' value in place.
                        For x1 = 2 To .Rows - 2
                            Dim Y21, y22, x21, x22 As Single
                            Dim S1, S2 As Single

                            Y21 = .TextMatrix(x1 - 1, 2)
                            x21 = .TextMatrix(x1 - 1, 1)

                            x22 = .TextMatrix(x1, 2)
                            y22 = .TextMatrix(x1, 1)
                            If y22 - x21 <> 0 Then S1 = CDbl(x22 - Y21) / CDbl(y22 - x21)
                            .row = x1
                            Y21 = .TextMatrix(x1, 2)
                            x21 = .TextMatrix(x1, 1)

                            x22 = .TextMatrix(x1 + 1, 2)
                            y22 = .TextMatrix(x1 + 1, 1)

                            If y22 - x21 <> 0 Then S2 = CDbl(x22 - Y21) / CDbl(y22 - x21)

                            ' Column 6 holds the raw T value written by the opposite conversion,
                            ' so when present it is preferred over the formatted text in column 4,
                            ' which avoids compounding rounding on each toggle.
                            If .TextMatrix(x1, 4) <> "" Then
                                t = .TextMatrix(x1, 4)
                            Else
                                t = 0
                            End If
                            If .TextMatrix(x1, 6) <> "" Then
                                t = .TextMatrix(x1, 6)
                            End If
                            .col = 4
                            r = 0
                            ' Example: rows (0, 100), (100, 102), (200, 101) give S1 = 0.02 and S2
                            ' = -0.01, so |S2 - S1| = 0.03, and T = 0.6 becomes R = 0.6 / 0.03 =
                            ' 20. A zero slope change leaves r at 0 and the cell is blanked.
                            If Math.Abs(S2 - S1) > 0 Then
                                r = t / Math.Abs(S2 - S1)
                            End If
                            If r = 0 Then
                                .TextMatrix(x1, 4) = ""
                            Else
                                .TextMatrix(x1, 4) = makestring(CStr(r), False)
                            End If
                        Next x1
                        .TextMatrix(.Rows - 1, .col) = ""
                    End If
                Else
                    ' Switching back to T happens only when the click Y lies within the first
                    ' cell's height, that is, on the header row.
                    If Design.CellHeight > e.Y Then
                        parameter.RT2 = 0
                        .FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<2T                ", parameter.lang)
                        LongdesT()
                        .Redraw = False
                        If .Rows > 1 Then
                            .TextMatrix(1, 4) = ""
                            For x1 = 2 To .Rows - 2
                                Dim Y21, y22, x21, x22 As Single
                                Dim S1, S2 As Single
                                Y21 = .TextMatrix(x1 - 1, 2)
                                x21 = .TextMatrix(x1 - 1, 1)

                                x22 = .TextMatrix(x1, 2)
                                y22 = .TextMatrix(x1, 1)
                                If y22 - x21 <> 0 Then S1 = CDbl(x22 - Y21) / CDbl(y22 - x21)


                                Y21 = .TextMatrix(x1, 2)
                                x21 = .TextMatrix(x1, 1)

                                x22 = .TextMatrix(x1 + 1, 2)
                                y22 = .TextMatrix(x1 + 1, 1)
                                If y22 - x21 <> 0 Then S2 = CDbl(x22 - Y21) / CDbl(y22 - x21)


                                If .TextMatrix(x1, 4) <> "" Then
                                    r = .TextMatrix(x1, 4)
                                Else
                                    r = 0
                                End If
                                ' Reverse of the R branch: with R = 20 and |S2 - S1| = 0.03, T =
                                ' 0.6 is shown formatted in column 4 and stored unformatted in
                                ' column 6 for the next toggle.
                                t = r * Math.Abs(S2 - S1)
                                If t = 0 Then
                                    .TextMatrix(x1, 4) = ""
                                    .TextMatrix(x1, 6) = ""
                                Else
                                    .TextMatrix(x1, 4) = makestring(CStr(t), False)
                                    .TextMatrix(x1, 6) = t
                                End If
                            Next x1
                            .TextMatrix(.Rows - 1, .col) = ""
                        End If
                    End If
                End If
                .Redraw = True
                ' Writing the parameters back persists the new RT2 so later reads see the heading
                ' state that is now shown.
                GlobalParams.generalParam.writeparameters(parameter)

            End If
            ' The grid row is restored because the loop moves .row while writing cells.
            .row = r0
        End With
        Exit Sub
trap:
        If Err.Number = 13 Then Resume Next
    End Sub

    ''' <summary>
    ''' Any pending change in the grid raises both change flags; the Cancel value is passed back
    ''' unchanged, so validation never blocks leaving the grid.
    ''' </summary>
    Private Sub Design_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Design.Validating
        Dim cancel As Boolean = e.Cancel
        If Design.Change Then
            flagChange = True
            FlagChange3 = 1
        End If
        e.Cancel = cancel
    End Sub

    ''' <summary>
    ''' Clicking the Topo1 grid brings it above overlapping controls and gives it focus.
    ''' </summary>
    Private Sub Topo1_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Topo1.MouseDownEvent
        Topo1.Refresh()
        Topo1.BringToFront()
        Topo1.Focus()
    End Sub

    ''' <summary>
    ''' Key 46 (Delete) removes or clears rows, key 8 (Backspace) only marks the edit, and other
    ''' typing keys mark the edit and repaint through PaintROW. Every path that changes data sets
    ''' FlagChange3 to 2 and, for Sel3 index 1 or 2, the matching ditch flag.
    ''' </summary>
    Private Sub Design1_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Design1.KeyDownEvent
        Dim r, c As Short, t As String
        r = Design1.row
        c = Design1.col
        Select Case EventArgs.KeyCode
            Case 46
                Dim h As Single
                Design1.Redraw = False
                t = Design1.Text 'saves it in order to restore it
                ' On row 1 with more than one data row, or on any middle row, Delete in column 0
                ' removes the row and renumbers it with Fillnum10. When row 1 is the only data
                ' row, or on the last row, columns 1 to 4 are cleared instead so the grid never
                ' loses its final entry row. In other columns only the current cell is cleared.
                If Design1.row = 1 Then
                    If Design1.Rows > 2 Then
                        If Design1.col = 0 Then
                            Design1.RemoveItem(Design1.row)
                            Fillnum10(Design1)
                            FlagChange3 = 2
                        Else
                            Design1.Text = ""
                            FlagChange3 = 2
                        End If
                    Else
                        If Design1.col = 0 Then
                            Design1.col = 1
                            Design1.Text = ""
                            Design1.col = 2
                            Design1.row = 1
                            Design1.Text = ""
                            Design1.col = 3
                            Design1.Text = ""
                            Design1.col = 4
                            Design1.Text = ""
                            FlagChange3 = 2
                        Else
                            Design1.Text = ""
                        End If
                    End If
                Else
                    If Design1.row = Design1.Rows - 1 Then
                        If Design1.col = 0 Then
                            Design1.col = 1
                            Design1.Text = ""
                            Design1.col = 2
                            Design1.Text = ""
                            Design1.col = 3
                            Design1.Text = ""
                            Design1.col = 4
                            Design1.Text = ""
                        Else
                            Design1.Text = ""
                        End If
                        FlagChange3 = 2
                    Else
                        If Design1.col = 0 Then
                            FlagChange3 = 2
                            Design1.RemoveItem(Design1.row)
                            Fillnum10(Design1)
                        Else
                            FlagChange3 = 2
                            Design1.Text = ""
                        End If
                        LastVal()
                    End If
                End If
                Design1.row = r
                ' After the delete, the mode box is reset and, if the profile picture is shown,
                ' its mode handler is run again. The zoom function is 4 for mode indices 1 to 3
                ' and 1 otherwise, and the picture is then refreshed.
                Modebox.SelectedIndex = 0
                LastVal()
                If VerticalAlignmentPic.Visible Then
                    Call Modebox_SelectedIndexChanged(Modebox, New System.EventArgs())
                    If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then
                        VerticalAlignmentPic.Pic.ZoomFunction = CType(4, DXFINPro51.ZoomFunctionEnum)
                    Else
                        VerticalAlignmentPic.Pic.ZoomFunction = CType(1, DXFINPro51.ZoomFunctionEnum)
                    End If
                    VerticalAlignmentPic.Pic.Refresh("strErr")
                End If
                ' Outside insert mode, a non-empty last row gets a blank row added so there is
                ' always an empty row for new input.
                If Not Insert5 Then
                    Design1.row = Design1.Rows - 1
                    If Design1.Text <> "" Then
                        Design1.AddItem("", 0)
                    End If
                End If
                Design1.col = 1
                Fillnum10(Design1)
                Modebox.SelectedIndex = 0
                If VerticalAlignmentPic.Visible Then
                    VerticalAlignmentPic.Pic.ZoomFunction = CType(1, DXFINPro51.ZoomFunctionEnum)
                End If
                Exchange = False
                Design1.col = 1
                Design1.row = 1
                ' A delete made in column 3 does not trigger a recalculation of all slopes;
                ' deletes in other columns do.
                If c <> 3 Then
                    updateallslopesLong(Design1)
                End If
                Insert5 = False

                Select Case RoadsVAList.Sel3.SelectedIndex
                    Case 1
                        ChangeRDitchInVer = True
                    Case 2
                        ChangeLDitchInVer = True
                End Select

            ' Backspace only marks the edit and sets FLAG5, so the slopes are recalculated in
            ' Design1_LeaveCell. It returns at once, leaving Redraw, row and column as they were.
            Case 8
                FlagChange3 = 2
                FLAG5 = True
                Select Case RoadsVAList.Sel3.SelectedIndex
                    Case 1
                        ChangeRDitchInVer = True
                    Case 2
                        ChangeLDitchInVer = True
                End Select
                Exit Sub
            Case Else '- 0..9, A..Z, a..z
                ' And binds tighter than Or, so this accepts codes 45 to 57, 65 to 95 and 96 to
                ' 122, or any code of 37 or more while in column 2. For example, key 40 counts in
                ' column 2 but not in column 1.
                If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 Or EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 95 Or EventArgs.KeyCode >= 96 And EventArgs.KeyCode <= 122 Or EventArgs.KeyCode >= 37 And Design1.col = 2 Then
                    Call PaintROW(ObD, 2, 1)
                    FlagChange3 = 2
                    FLAG5 = True
                    Select Case RoadsVAList.Sel3.SelectedIndex
                        Case 1
                            ChangeRDitchInVer = True
                        Case 2
                            ChangeLDitchInVer = True
                    End Select
                End If
        End Select
        ' The cursor saved on entry is put back, since the delete path moves row and column while
        ' clearing cells.
        Design1.row = r
        Design1.col = c
        Design1.Redraw = True
    End Sub

    ''' <summary>
    ''' Enter in column 0 inserts a blank row, at the end when on the last row and otherwise at the
    ''' current row, then returns to the saved row. In other columns the cursor steps 1 to 2 to 3
    ''' and from 4 back to 1. Leaving column 2 recalculates all slopes, and Enter in column 3
    ''' recalculates from the typed slope. Other columns exit.
    ''' </summary>
    Private Sub Design1_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Design1.KeyPressEvent
        Dim r As Short, ch As Short
        r = Design1.row
        ch = EventArgs.KeyAscii
        Select Case ch
            Case 13 'aspix
                If Design1.col = 0 Then
                    Design1.col = 1
                    If Design1.row = Design1.Rows - 1 Then
                        Design1.AddItem("", 0)
                        Design1.row = Design1.row + 1
                        Fillnum10(Design1)
                        FlagChange3 = 2
                    Else
                        Design1.AddItem("", Design1.row)
                        FlagChange3 = 2
                        Fillnum10(Design1)
                    End If
                    Design1.row = r
                Else
                    If Design1.col = 4 Then
                        Design1.col = 1
                    Else
                        If Design1.col = 3 Then
                            ' The row is kept in yy and restored afterwards so the cursor stays on
                            ' the edited row and column.
                            yy = Design1.row
                            updatebyslopeLong(Design1)
                            Design1.row = yy
                            Design1.col = 3
                        Else
                            If Design1.col = 2 Then
                                yy = Design1.row
                                updateallslopesLong(Design1)
                                Design1.row = yy
                                Design1.col = 3
                            Else
                                If Design1.col = 1 Then Design1.col = 2 Else Exit Sub
                            End If
                        End If
                    End If
                End If
                With Design1
                    ' Scroll rule for interior rows: with row 8 and TopRow 4, |8 - 5| = 3 is less
                    ' than 4, so TopRow becomes 5.
                    If .row < .Rows - 1 And .row > 1 Then
                        If .TopRow > Math.Abs(.row - 5) Then .TopRow = .TopRow + 1
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' FLAG5 is set by the key handlers; the recalculation runs only once per edit because the flag
    ''' is cleared first.
    ''' </summary>
    Private Sub Design1_LeaveCell(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Design1.LeaveCell
        'change in long.slope -update ...updateallslopes
        If FLAG5 Then
            FLAG5 = False
            If Design1.col = 3 Then
                ' Leaving column 3 on the last row first appends a blank row, so a slope typed
                ' there has a following row to act on before all slopes are recalculated and the
                ' rows are renumbered.
                If Design1.row = Design1.Rows - 1 Then
                    Design1.AddItem("", 0)
                    updateallslopesLong(Design1)
                    Fillnum10(Design1)
                Else
                    updateallslopesLong(Design1)
                End If
            Else
                If Design1.col = 2 Or Design1.col = 1 Then
                    updateallslopesLong(Design1)
                Else
                End If
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Enter walks columns 1 to 2 to 3 to 4, renumbering when reaching column 4. From column 4 it
    ''' moves to column 1 of the next row, if there is one, and scrolls by one row once the cursor
    ''' is seven or more rows below TopRow.
    ''' </summary>
    Private Sub Utilities_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Utilities.KeyPressEvent
        With Utilities
            Select Case e.KeyAscii
                Case 13 'aspix
                    If .col = 4 Then
                        If Utilities.col = 4 Then
                            If Utilities.row < Utilities.Rows - 1 Then
                                Utilities.row = Utilities.row + 1
                                Utilities.col = 1
                                If Utilities.row >= Utilities.TopRow + 7 Then
                                    Utilities.TopRow = Utilities.TopRow + 1
                                    Utilities.Refresh()
                                End If
                            End If
                        Else
                            Utilities.col = 1
                            If Utilities.row <> Utilities.Rows - 1 Then Utilities.row = Utilities.row + 1
                            Fillnum10(Utilities)
                        End If
                        Exit Sub
                    Else

                        If .col = 3 Then
                            .col = 4
                            Fillnum10(Utilities)
                        Else
                            If .col = 2 Then
                                .col = 3
                            Else
                                If .col = 1 Then .col = 2
                            End If
                        End If
                    End If
                    ' In column 0, Enter on the second-to-last row adds a row and moves down one;
                    ' on other rows it inserts a blank row at the current row. Rows are renumbered
                    ' in both cases.
                    If Utilities.row = Utilities.Rows - 2 And .col = 0 Then
                        Utilities.AddItem("", 0)
                        Utilities.row = Utilities.row + 1
                    Else
                        If Utilities.col = 0 Then
                            Utilities.AddItem("", Utilities.row)
                        End If
                    End If

                    Fillnum10(Utilities)
                    Utilities.Redraw = True 'the Row Change Insert may normally refresh grid

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Delete sets both change flags and, in column 0, removes the row and renumbers. When it is
    ''' the only data row or the last row, columns 1 to 6 are cleared instead; in other columns only
    ''' the current cell is cleared. Any error jumps to the trap and ends the handler.
    ''' </summary>
    Private Sub Utilities_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Utilities.KeyDownEvent
        On Error GoTo trap
        Dim t As String
        Select Case e.KeyCode

            Case 46

                Utilities.Redraw = False
                FlagChange3 = 1
                flagChange = True
                t = Utilities.Text 'saves it in order to restore it
                If Utilities.col = 0 Then
                    If Utilities.row = 1 Then
                        If Utilities.Rows > 2 Then
                            Utilities.RemoveItem(Utilities.row)
                            Fillnum10(Utilities)
                        Else
                            Utilities.col = 1
                            Utilities.Text = ""
                            Utilities.col = 2
                            Utilities.Text = ""
                            Utilities.col = 3
                            Utilities.Text = ""
                            Utilities.col = 4
                            Utilities.Text = ""
                            Utilities.col = 5
                            Utilities.Text = ""
                            Utilities.col = 6
                            Utilities.Text = ""
                        End If
                    Else
                        ' At the last row, the current cells are cleared instead of removing
                        ' the row.
                        If Utilities.row = Utilities.Rows - 1 Then
                            Utilities.col = 1
                            Utilities.Text = ""
                            Utilities.col = 2
                            Utilities.Text = ""
                            Utilities.col = 3
                            Utilities.Text = ""
                            Utilities.col = 4
                            Utilities.Text = ""
                            Utilities.col = 5
                            Utilities.Text = ""
                            Utilities.col = 6
                            Utilities.Text = ""
                        Else
                            Utilities.RemoveItem(Utilities.row)
                            Fillnum10(Utilities)
                        End If
                    End If
                Else
                    Utilities.Text = ""
                End If
        End Select
        Utilities.Redraw = True
        Exit Sub
trap:
    End Sub

    ''' <summary>
    ''' ObT columns 1 and 2 supply the profile: column 1 values go to Py and column 2 values to Px,
    ''' with a count kept in DATAPOINTS. For each Utilities row, OnLong is given column 1 as x and
    ''' returns the profile value Y.
    ''' </summary>
    Private Sub Utilities_LeaveCell(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Utilities.LeaveCell
        On Error GoTo trap
        Dim r As Short, DATAPOINTS As Short
        Dim Y, x As Single
        Dim ST, Chlong, Elevation As Single
        Dim Px(), Py() As Single
        If Utilities.col = 4 Then
            DATAPOINTS = 0
            ObT.row = 1
            ' Rows with a blank column 1 are skipped; the filled rows reach Px and Py.
            ' Both arrays are 1-based and index 0 is unused.
            For r = 1 To ObT.rows
                ObT.Col = 1
                If ObT.Text <> "" Then
                    DATAPOINTS = DATAPOINTS + 1
                    ReDim Preserve Py(DATAPOINTS)
                    Py(DATAPOINTS) = ObT.Text
                    ObT.Col = 2
                    ReDim Preserve Px(DATAPOINTS)
                    Px(DATAPOINTS) = ObT.Text
                End If
                If ObT.row + 1 < ObT.rows Then ObT.row = ObT.row + 1
            Next r
            ' Leaving column 4 writes column 3 = Y - column 4. For example, Y = 102.5 and column 4
            ' = 1.5 give 101. A blank or unparsable column 4 parses to 0 and leaves column 3
            ' untouched.
            For r = 1 To Utilities.Rows - 1
                Single.TryParse(Utilities.TextMatrix(r, 4), ST)
                Single.TryParse(Utilities.TextMatrix(r, 1), x)
                OnLong(Py, Px, DATAPOINTS, x, Y)
                If ST <> 0 Then Utilities.TextMatrix(r, 3) = makestring(Y - ST, False)
            Next r
        Else
            ' Leaving column 3 does the reverse: column 4 = Y - column 3, so Y = 102.5 with column
            ' 3 = 101 gives 1.5. A zero elevation skips the row.
            If Utilities.col = 3 Then
                DATAPOINTS = 0
                ObT.row = 1
                For r = 1 To ObT.rows
                    ObT.Col = 1
                    If ObT.Text <> "" Then
                        DATAPOINTS = DATAPOINTS + 1
                        ReDim Preserve Py(DATAPOINTS)
                        Py(DATAPOINTS) = ObT.Text
                        ObT.Col = 2
                        ReDim Preserve Px(DATAPOINTS)
                        Px(DATAPOINTS) = ObT.Text
                    End If
                    If ObT.row + 1 < ObT.rows Then ObT.row = ObT.row + 1
                Next r
                For r = 1 To Utilities.Rows - 1
                    Single.TryParse(Utilities.TextMatrix(r, 3), Elevation)
                    Single.TryParse(Utilities.TextMatrix(r, 1), x)
                    OnLong(Py, Px, DATAPOINTS, x, Y)
                    If Elevation <> 0 Then Utilities.TextMatrix(r, 4) = makestring(Y - Elevation, False)
                Next r
            End If

        End If
        Exit Sub
' Error 9 (subscript out of range) has an empty branch, so this and any other error end the
' handler with the rows processed so far kept.
trap:
        If Err.Number = 9 Then
        End If
    End Sub

    ''' <summary>
    ''' Enter in column 0 inserts a blank row, at the end when on the last row and otherwise at the
    ''' current row, then renumbers. Otherwise column 1 moves to column 2, and column 2 moves to
    ''' column 1 of the next row; the row does not advance past the last row.
    ''' </summary>
    Private Sub Topo_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Topo.KeyPressEvent
        Select Case e.KeyAscii
            Case 13 'aspix
                If Topo.col = 0 Then
                    Topo.col = 1
                    If Topo.row = Topo.Rows - 1 Then
                        Topo.AddItem("", 0)
                        Topo.row = Topo.row + 1
                        Fillnum10(Topo)
                    Else
                        Topo.AddItem("", Topo.row)
                        Fillnum10(Topo)
                    End If
                Else
                    If Topo.row = Topo.Rows - 2 And Topo.col = 2 Then
                        Topo.col = 1
                        Topo.row = Topo.row + 1
                    Else
                        If Topo.row = Topo.Rows - 2 And Topo.col = 1 Then
                            Topo.col = 2
                        Else
                            If Topo.col = 1 Then
                                Topo.col = 2
                            Else
                                If Topo.row <> Topo.Rows - 1 Then
                                    Topo.row = Topo.row + 1
                                End If
                                Topo.col = 1
                            End If
                        End If
                    End If
                End If
                ' When the cursor is exactly seven rows below TopRow, the grid scrolls by one row
                ' so the current row stays in view.
                With Topo
                    If .row <= .Rows - 1 And .row > 1 Then
                        If .TopRow = .row - 7 Then .TopRow = .TopRow + 1
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Clicking the Topo grid brings it above overlapping controls and gives it focus, as for
    ''' Topo1.
    ''' </summary>
    Private Sub Topo_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Topo.MouseDownEvent
        Topo.Refresh()
        Topo.BringToFront()
        Topo.Focus()
    End Sub
End Class

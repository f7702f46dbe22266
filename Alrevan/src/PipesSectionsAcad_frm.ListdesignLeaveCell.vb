' Keeps the columns of a pipeline profile grid consistent after the user edits a cell. Column 1 is
' a position along the line and column 2 its gap from the previous row. Column 3 is a level,
' column 4 is a ground value minus that level, and column 5 is the percent slope between
' consecutive levels. When a cell is left, the edited column drives the others for every selected
' row, using ground data loaded for the chosen pipeline, and fills rows lying between two known
' levels by linear interpolation. An optional KeepW mode then shifts later rows and hands off to
' pipes.Recalc. A Leave handler replays the same processing, and a helper inserts blank rows.
Option Strict Off
Option Explicit On
Imports SDFGrid
Imports XtremeSuiteControls

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counter decremented at the end of every LeaveCell run that finishes without error; the error
    ''' path skips the decrement.
    ''' </summary>
    Private bz As Integer

#Region "Grid listdesign"
    ''' <summary>
    ''' Runs once per selected row from row to RowSel; if RowSel is above row, the loop body never
    ''' executes. Blocks run in a fixed order. Column 3 is read or written first, then slopes, then
    ''' the conversion between column 3 and column 4, then gap interpolation, so later blocks rely
    ''' on difference, deltaz, pendo and pendn left by earlier ones. Those variables carry over
    ''' between rows and start at zero.
    ''' </summary>
    Private Sub listdesign_LeaveCell(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles listdesign.LeaveCell
        Dim i As Integer
        Dim ix As Integer
        Dim Almost0 As Boolean
        Dim arrt As Single
        Dim pendn As Double
        Dim pendo As Double
        Dim quoteslope As Single
        Dim cellvalue As Single
        Dim deltaz As Double
        Dim difference As Double
        Dim newquote As Double
        Dim rise As Double
        Dim listencoder As Integer
        Dim radtopoencoder As Single
        Dim pipeID As Integer
        Dim parameters As GeneralParameters.Parameters
        Dim TXY() As Single
        Dim TZ() As Single
        Dim ZXY() As Single
        Dim ZZ() As Single
        Dim nz As Short
        Dim nt As Short
        Dim col As Short

        ' Any runtime error jumps to the label and ends the sub silently. This includes reading
        ' row i-1 when i is 0, or CDbl on non-numeric text. All remaining steps are skipped,
        ' including the KeepW handling and the bz update.
        On Error GoTo error_Renamed

        ' At least three rows are required, since every row processed also reads row i-1 and
        ' sometimes row i+1.
        If listdesign.Rows <= 2 Then Exit Sub
        ' Loads two ground profiles for the pipeline named in the combo: the design surface (count
        ' nz) and topography (count nt). ZZ and TZ are compared against column 1 positions, with
        ' ZZ(nz) and TZ(nt) used as the last point of each.
        pipeID = pipes.GetpipesID(pipes.pipesdb, Me.cmbPipelineName.Text)
        pipes.GetdatGround(pipes.pipesdb, pipeID, nz, ZZ, ZXY, GlobalEnums.SurfacesType.Design)
        pipes.GetdatGround(pipes.pipesdb, pipeID, nt, TZ, TXY, GlobalEnums.SurfacesType.Topography)
        Dim startrow As Integer
        startrow = listdesign.row
        Dim endrow As Integer
        endrow = listdesign.RowSel
        For i = startrow To endrow
            If listdesign.col = 3 Then
                If listdesign.TextMatrix(i, 3) <> "" Then
                    ' arrt still holds whatever an earlier row left in it (zero on the first row),
                    ' so it decides which branch runs. Every branch ends by putting this row's
                    ' column 3 value into difference, which the slope steps below use as the new
                    ' level.
                    If (nz > 0) And (arrt <= ZZ(nz)) Then
                        arrt = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                        If arrt > CSng(ZZ(nz)) Then arrt = arrt - 0.01
                        arrt = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                        If arrt > CSng(ZZ(nz)) Then arrt = ROADS.PortVal(GlobalStringFunctions.makestring(arrt, False)) - 0.01
                        difference = ROADS.PortVal(listdesign.TextMatrix(i, 3))
                    Else
                        If nt > 0 Then
                            arrt = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                            If arrt > CSng(TZ(nt)) Then arrt = arrt - 0.01
                            arrt = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                            If arrt > CSng(TZ(nt)) Then arrt = ROADS.PortVal(GlobalStringFunctions.makestring(arrt, False)) - 0.01
                            difference = ROADS.PortVal(listdesign.TextMatrix(i, 3))
                        Else
                            difference = ROADS.PortVal(listdesign.TextMatrix(i, 3))
                        End If
                    End If
                End If
            End If
            ' deltaz becomes the previous row's level; if that cell is blank or non-numeric, the
            ' value from an earlier row is kept.
            If listdesign.TextMatrix(i - 1, 3) <> "" And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then deltaz = ROADS.PortVal(listdesign.TextMatrix(i - 1, 3))
            If (listdesign.col = 3) Then
                If (listdesign.TextMatrix(i, 3) <> "") And IsNumeric(listdesign.TextMatrix(i, 3)) Then listdesign.TextMatrix(i, 3) = GlobalStringFunctions.makeC4(listdesign.TextMatrix(i, 3))
                ' Column 3 edit: the slope of the segment ending at row i is (level change /
                ' position change) * 100. For example, positions 100 to 150 with levels 10 to 11
                ' give 2. Row 1 never receives a slope.
                If (listdesign.TextMatrix(i, 3) <> "") And IsNumeric(listdesign.TextMatrix(i, 3)) And (listdesign.TextMatrix(i, 1) <> "") And IsNumeric(listdesign.TextMatrix(i, 1)) And (listdesign.TextMatrix(i - 1, 3) <> "") And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then
                    listdesign.TextMatrix(i, 3) = listdesign.TextMatrix(i, 3)
                    If (i > 0) Then
                        pendo = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                    End If
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                    If (pendn - pendo) <> 0 Then
                        quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                        If i > 1 Then
                            listdesign.TextMatrix(i, 5) = CStr(quoteslope)
                        End If
                    End If
                End If
                ' Changing row i's level also changes the segment to the next row, so that row's
                ' slope is recomputed with row i's level as the start. The last row has no next
                ' row.
                If i < listdesign.Rows - 1 Then
                    If (listdesign.TextMatrix(i + 1, 1) <> "") And IsNumeric(listdesign.TextMatrix(i + 1, 1)) And (listdesign.TextMatrix(i + 1, 3) <> "") And IsNumeric(listdesign.TextMatrix(i + 1, 3)) Then
                        pendo = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                        pendn = ROADS.PortVal(listdesign.TextMatrix(i + 1, 1))
                        deltaz = difference
                        difference = ROADS.PortVal(listdesign.TextMatrix(i + 1, 3))
                        If listdesign.TextMatrix(i, 3) <> "" Then
                            If (pendn - pendo) <> 0 Then
                                quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                                listdesign.TextMatrix(i + 1, 5) = CStr(quoteslope)
                            End If
                        Else
                        End If
                    End If
                End If
            ElseIf (listdesign.col = 5) Then
                ' Column 5 edit, inverse of the slope formula: the new level is the previous level
                ' plus slope * run / 100. For example, slope 2 over a run of 50 gives a rise of 1.
                ' Row 1 is left unchanged.
                If (i = 1) Then
                ElseIf (listdesign.TextMatrix(i, 5) <> "") And IsNumeric(listdesign.TextMatrix(i, 5)) And (listdesign.TextMatrix(i, 1) <> "") And IsNumeric(listdesign.TextMatrix(i, 1)) And (listdesign.TextMatrix(i - 1, 3) <> "") And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then
                    listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(CDbl(listdesign.TextMatrix(i, 5)), False)
                    pendo = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                    quoteslope = CSng(ROADS.PortVal(listdesign.TextMatrix(i, 5)))
                    rise = quoteslope * (pendn - pendo) / 100
                    newquote = rise + deltaz
                    listdesign.TextMatrix(i, 3) = CStr(newquote)
                End If
            End If
            ' Column 4 edit: the level is derived as ground minus the entered value. Ground comes
            ' from column 11, or from CalcGround at that position when column 11 reads as zero.
            If listdesign.col = 4 Then
                If listdesign.TextMatrix(i, 4) <> "" And IsNumeric(listdesign.TextMatrix(i, 4)) And listdesign.TextMatrix(i, 1) <> "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
                    cellvalue = CSng(listdesign.TextMatrix(i, 4))
                    arrt = CSng(listdesign.TextMatrix(i, 1))
                    ' Positions beyond the last design point ZZ(nz) are reduced by 0.01 before the
                    ' ground lookup.
                    If Not IsNothing(ZZ) Then If arrt > ZZ(nz) Then arrt = arrt - 0.01
                    radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(i, 11))
                    If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                    listdesign.TextMatrix(i, 3) = CStr(radtopoencoder - cellvalue)
                    difference = radtopoencoder - ROADS.PortVal(listdesign.TextMatrix(i, 4))
                End If
                If (listdesign.TextMatrix(i, 4) <> "") And IsNumeric(listdesign.TextMatrix(i, 4)) Then
                    listdesign.TextMatrix(i, 4) = GlobalStringFunctions.makeC4(listdesign.TextMatrix(i, 4))
                End If
                ' The previous row's column 4 must be numeric, but deltaz still holds the previous
                ' row's column 3 level, so the slope compares levels and not column 4 values.
                If (listdesign.TextMatrix(i, 4) <> "") And IsNumeric(listdesign.TextMatrix(i, 4)) And (listdesign.TextMatrix(i, 1) <> "") And IsNumeric(listdesign.TextMatrix(i, 1)) And (listdesign.TextMatrix(i - 1, 4) <> "") And IsNumeric(listdesign.TextMatrix(i - 1, 4)) Then

                    If (i > 0) Then
                        pendo = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                    End If
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                    If (pendn - pendo) <> 0 Then
                        quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                        If i > 1 Then
                            listdesign.TextMatrix(i, 5) = CStr(quoteslope)
                        End If
                    End If
                    ' Same next-row slope refresh as the column 3 path, using the level just
                    ' derived from column 4.
                    If i < listdesign.Rows - 1 Then
                        If (listdesign.TextMatrix(i + 1, 1) <> "") And IsNumeric(listdesign.TextMatrix(i + 1, 1)) And (listdesign.TextMatrix(i + 1, 3) <> "") And IsNumeric(listdesign.TextMatrix(i + 1, 3)) Then
                            pendo = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                            pendn = ROADS.PortVal(listdesign.TextMatrix(i + 1, 1))
                            deltaz = difference
                            difference = ROADS.PortVal(listdesign.TextMatrix(i + 1, 3))
                            If (pendn - pendo) <> 0 Then
                                quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                                listdesign.TextMatrix(i + 1, 5) = CStr(quoteslope)
                            End If
                        End If
                    End If
                End If
            ElseIf (listdesign.col = 5) Then
                If (i = 1) Then
                ElseIf (listdesign.TextMatrix(i, 5) <> "") And IsNumeric(listdesign.TextMatrix(i, 5)) And (listdesign.TextMatrix(i, 1) <> "") And IsNumeric(listdesign.TextMatrix(i, 1)) And (listdesign.TextMatrix(i - 1, 3) <> "") And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then
                    listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(CDbl(listdesign.TextMatrix(i, 5)), False)
                    pendo = ROADS.PortVal(listdesign.TextMatrix(i - 1, 1))
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                    quoteslope = CSng(ROADS.PortVal(listdesign.TextMatrix(i, 5)))
                    rise = quoteslope * (pendn - pendo) / 100
                    newquote = rise + deltaz
                    arrt = CSng(ROADS.PortVal(listdesign.TextMatrix(i, 1)))
                    radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(i, 11))
                    If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                    listdesign.TextMatrix(i, 4) = CStr(radtopoencoder - newquote)
                End If
            End If
            ' Column 3 edit: column 4 becomes ground minus the level. Inside the design range,
            ' ground comes from column 11 or CalcGround. Past it, but with topography loaded,
            ' ground comes from column 11 or RoadLongt.OnLong interpolating TZ/TXY. With neither
            ' surface loaded, column 4 is not touched.
            If (listdesign.col = 3) Then
                If (listdesign.TextMatrix(i, 3) <> "") And IsNumeric(listdesign.TextMatrix(i, 3)) Then listdesign.TextMatrix(i, 3) = GlobalStringFunctions.makeC4(listdesign.TextMatrix(i, 3))
                If (listdesign.TextMatrix(i, 3) <> "") And IsNumeric(listdesign.TextMatrix(i, 3)) And (listdesign.TextMatrix(i, 1) <> "") And IsNumeric(listdesign.TextMatrix(i, 1)) Then
                    cellvalue = CSng(listdesign.TextMatrix(i, 3))
                    arrt = CSng(listdesign.TextMatrix(i, 1))
                    If (nz > 0) And (arrt <= ZZ(nz)) Then
                        If arrt > CSng(ZZ(nz)) Then arrt = arrt - 0.01
                        radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(i, 11))
                        If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                        listdesign.TextMatrix(i, 4) = CStr(radtopoencoder - cellvalue)
                    ElseIf (nt > 0) Then
                        If arrt > CSng(TZ(nt)) Then arrt = arrt - 0.01
                        radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(i, 11))
                        If radtopoencoder = 0 Then RoadLongt.OnLong(TZ, TXY, nt, arrt, radtopoencoder)
                        listdesign.TextMatrix(i, 4) = CStr(radtopoencoder - cellvalue)
                    End If
                End If
            End If
            ' Gap filling for a column 3 edit on row 3 or later. The search walks upward for the
            ' nearest row with numeric level and position, stopping at row 1.
            If (listdesign.col = 3 And listdesign.TextMatrix(i, 3) <> "" And IsNumeric(listdesign.TextMatrix(i, 3))) And i - 1 > 1 Then
                listencoder = -1
                For ix = (i - 1) To 1 Step -1
                    If ((listdesign.TextMatrix(ix, 3) <> "") And IsNumeric(listdesign.TextMatrix(ix, 3)) And (listdesign.TextMatrix(ix, 1) <> "") And IsNumeric(listdesign.TextMatrix(ix, 1))) Then
                        listencoder = ix
                        Exit For
                    End If
                Next
                ' When the anchor is not the row directly above, difference and pendn are
                ' refreshed from row i. When it is, the values from the steps above are reused.
                If (listencoder <> i - 1 And listencoder <> -1) Then
                    difference = ROADS.PortVal(listdesign.TextMatrix(i, 3))
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                End If
                If listencoder <> -1 Then
                    deltaz = ROADS.PortVal(listdesign.TextMatrix(listencoder, 3))
                    pendo = ROADS.PortVal(listdesign.TextMatrix(listencoder, 1))
                    ' One slope is taken from the anchor to row i and applied to every row in
                    ' between. For example, an anchor at position 100 with level 10 and row i at
                    ' 200 with level 12 give 2 percent, so a row at 150 gets level 11.
                    If (pendn - pendo) <> 0 Then quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                    If Not listencoder + 1 = i Then
                        ' Each intermediate row gets the shared slope first. Rows with a numeric
                        ' position then get an interpolated level, column 4 as ground minus level,
                        ' and a per-segment slope recomputed from the formatted level. The current
                        ' row becomes the start of the next segment.
                        For ix = listencoder + 1 To i
                            listdesign.TextMatrix(ix, 5) = CStr(quoteslope)
                            If ((listdesign.TextMatrix(ix, 1) <> "") And IsNumeric(listdesign.TextMatrix(ix, 1))) Then
                                pendn = ROADS.PortVal(listdesign.TextMatrix(ix, 1))
                                newquote = ((quoteslope / 100) * (pendn - pendo)) + deltaz
                                listdesign.TextMatrix(ix, 3) = CStr(newquote) : cellvalue = CSng(listdesign.TextMatrix(ix, 3))
                                arrt = CSng(listdesign.TextMatrix(ix, 1))
                                radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(ix, 11))
                                If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                                listdesign.TextMatrix(ix, 4) = CStr(radtopoencoder - cellvalue)
                                listdesign.TextMatrix(ix, 5) = GlobalStringFunctions.makestring((((newquote - deltaz) / (pendn - pendo)) * 100), False)
                                deltaz = newquote
                                pendo = ROADS.PortVal(listdesign.TextMatrix(ix, 1))
                            End If
                        Next
                    End If
                End If
            End If
            ' Same gap filling for a column 4 edit. The anchor must have a numeric column 4, but
            ' its column 3 level is used as the start. The target level at row i is ground minus
            ' the entered column 4.
            If ((listdesign.col = 4) And (listdesign.TextMatrix(i, 4) <> "") And IsNumeric(listdesign.TextMatrix(i, 4))) And (i - 1 > 1) Then
                listencoder = -1
                For ix = (i - 1) To 1 Step -1
                    If ((listdesign.TextMatrix(ix, 4) <> "") And IsNumeric(listdesign.TextMatrix(ix, 4)) And (listdesign.TextMatrix(ix, 1) <> "") And IsNumeric(listdesign.TextMatrix(ix, 1))) Then
                        listencoder = ix
                        Exit For
                    End If
                Next
                If Not listencoder = i - 1 And Not listencoder = -1 Then
                    arrt = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                    If (nz > 0) And (arrt <= ZZ(nz)) Then
                        If arrt > CSng(ZZ(nz)) Then arrt = arrt - 0.01
                    Else
                        If arrt > CSng(TZ(nt)) Then arrt = arrt - 0.01
                    End If
                    radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(i, 11))
                    If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                    difference = radtopoencoder - ROADS.PortVal(listdesign.TextMatrix(i, 4))
                    pendn = ROADS.PortVal(listdesign.TextMatrix(i, 1))
                End If
                If listencoder <> -1 Then
                    deltaz = ROADS.PortVal(listdesign.TextMatrix(listencoder, 3))
                    pendo = ROADS.PortVal(listdesign.TextMatrix(listencoder, 1))
                    If (pendn - pendo) <> 0 Then quoteslope = ((difference - deltaz) / (pendn - pendo)) * 100
                    If Not listencoder + 1 = i Then
                        ' For each intermediate row with a numeric position, the level is
                        ' interpolated, column 4 is written as ground minus that level, and column
                        ' 3 is written back as ground minus column 4, so both columns describe the
                        ' same level.
                        For ix = listencoder + 1 To i
                            listdesign.TextMatrix(ix, 5) = CStr(quoteslope)
                            If ((listdesign.TextMatrix(ix, 1) <> "") And IsNumeric(listdesign.TextMatrix(ix, 1))) Then
                                pendn = (ROADS.PortVal(listdesign.TextMatrix(ix, 1)))
                                newquote = ((quoteslope / 100) * (pendn - pendo)) + deltaz
                                arrt = CSng(ROADS.PortVal(listdesign.TextMatrix(ix, 1)))
                                radtopoencoder = ROADS.PortVal(listdesign.TextMatrix(ix, 11))
                                If radtopoencoder = 0 Then radtopoencoder = CSng(CalcGround(pipeID, arrt))
                                listdesign.TextMatrix(ix, 4) = CStr(radtopoencoder - newquote)
                                cellvalue = CSng(listdesign.TextMatrix(ix, 4))
                                arrt = CSng(listdesign.TextMatrix(ix, 1))
                                If (nz > 0) And (arrt <= ZZ(nz)) Then
                                    If arrt > CSng(ZZ(nz)) Then arrt = arrt - 0.01
                                Else
                                    If arrt > CSng(TZ(nt)) Then arrt = arrt - 0.01
                                End If
                                listdesign.TextMatrix(ix, 3) = CStr(radtopoencoder - cellvalue)
                                listdesign.TextMatrix(ix, 5) = GlobalStringFunctions.makestring((((newquote - deltaz) / (pendn - pendo)) * 100), False)
                                deltaz = newquote
                                pendo = ROADS.PortVal(listdesign.TextMatrix(ix, 1))
                            End If
                        Next
                    End If
                End If
            End If
            ' Column 6 is only reformatted; non-numeric text makes CDbl fail and ends the sub
            ' through the error handler.
            If ((listdesign.col = 6) And (listdesign.TextMatrix(i, 6) <> "")) Then
                listdesign.TextMatrix(i, 6) = GlobalStringFunctions.makestring(CDbl(listdesign.TextMatrix(i, 6)), False)
            End If
        Next

        ' Verify if the cell in progetto Is Checked
        GlobalParams.generalParam.readparameters(parameters)
        ' KeepW mode with a remembered row in cellselect: if that row's column 4 differs from
        ' cellSelectedValue after a column 4 edit, the same change is added to every later
        ' non-empty column 4. For example, 1.50 changed to 1.80 adds 0.30 to each. The loop stops
        ' at Rows-2 so i+1 stays inside the grid.
        If (parameters.KeepW) And (cellselect <> 0) And (listdesign.TextMatrix(cellselect, 4) <> "") Then
            If ((CDbl(listdesign.TextMatrix(cellselect, 4)) <> cellSelectedValue) And (listdesign.TextMatrix(cellselect, 5) <> GlobalStringFunctions.makestring(cellSelectedValue, False))) Then
                If listdesign.col = 4 Then
                    For i = cellselect To listdesign.Rows - 2
                        If listdesign.TextMatrix(i + 1, 4) <> "" Then
                            listdesign.TextMatrix(i + 1, 4) = CStr(Extensions.ToSingle(listdesign.TextMatrix(i + 1, 4)) + (Extensions.ToSingle(listdesign.TextMatrix(cellselect, 4)) - cellSelectedValue))
                        End If
                    Next
                    ' The row is saved in col and cellselect is cleared, so the shift is applied
                    ' only once per remembered edit.
                    Almost0 = True
                    col = cellselect
                    cellselect = 0
                End If
            End If
        End If
        If ((parameters.KeepW) And Almost0) Then
            ' Propagates from the remembered row using column 4 as the driver.
            pipes.Recalc(col, CShort(listdesign.Rows), 4, 2)
        End If

        ' Column 5 counterpart: when the remembered row's slope changed, recalculation is driven
        ' from column 5 instead.
        If (parameters.KeepW) And (cellselect <> 0) And (listdesign.TextMatrix(cellselect, 5) <> "") Then
            If ((CDbl(listdesign.TextMatrix(cellselect, 5)) <> cellSelectedValue) And (CDbl(listdesign.TextMatrix(cellselect, 4)) <> cellSelectedValue)) Then
                If (listdesign.col = 5) Then
                    Almost0 = True
                    col = cellselect
                    cellselect = 0
                    ' Recalculatation from reference row
                    pipes.Recalc(col, CShort(listdesign.Rows), 5, 2)
                End If
            End If
        End If
        ' Control if the reference row has been modified
        If (listdesign.row > 0) And IsNumeric(listdesign.TextMatrix(listdesign.row - 1, 1)) Then
            ' Column 2 edit: the position becomes the previous position plus the gap, for example
            ' 100 + 25 = 125. The next row's gap is then rewritten from positions, for example 140
            ' - 125 = 15, so column 2 keeps matching column 1.
            If (listdesign.col = 2) And (listdesign.TextMatrix(listdesign.row, 2) <> "") And (IsNumeric(listdesign.TextMatrix(listdesign.row, 2))) Then
                listdesign.TextMatrix(listdesign.row, 2) = GlobalStringFunctions.makestring(CDbl(listdesign.TextMatrix(listdesign.row, 2)), False)
                listdesign.TextMatrix(listdesign.row, 1) = GlobalStringFunctions.makestring(ROADS.PortVal(listdesign.TextMatrix(listdesign.row - 1, 1)) + ROADS.PortVal(listdesign.TextMatrix(listdesign.row, 2)), False)
                If listdesign.row <> listdesign.Rows - 1 Then
                    i = listdesign.row + 1
                    If (listdesign.TextMatrix(i, 1) <> "" And IsNumeric(listdesign.TextMatrix(i, 1))) And (listdesign.TextMatrix(i - 1, 1) <> "" And IsNumeric(listdesign.TextMatrix(i - 1, 1))) Then
                        listdesign.TextMatrix(i, 2) = GlobalStringFunctions.makestring(ROADS.PortVal(listdesign.TextMatrix(i, 1)) - ROADS.PortVal(listdesign.TextMatrix(i - 1, 1)), False)
                    End If
                End If
            ElseIf (listdesign.col = 1) And (listdesign.TextMatrix(listdesign.row, 1) <> "") And (IsNumeric(listdesign.TextMatrix(listdesign.row, 1))) Then
                ' Column 1 edit: this row's gap is recomputed from the previous position, then the
                ' next row's gap, unless this is the last row.
                If (IsNumeric(listdesign.TextMatrix(listdesign.row - 1, 1))) Then
                    listdesign.TextMatrix(listdesign.row, 1) = GlobalStringFunctions.makestring(CDbl(listdesign.TextMatrix(listdesign.row, 1)), False)
                    listdesign.TextMatrix(listdesign.row, 2) = GlobalStringFunctions.makestring(ROADS.PortVal(listdesign.TextMatrix(listdesign.row, 1)) - ROADS.PortVal(listdesign.TextMatrix(listdesign.row - 1, 1)), False)
                    If listdesign.row <> listdesign.Rows - 1 Then
                        i = listdesign.row + 1
                        If (listdesign.TextMatrix(i, 1) <> "" And IsNumeric(listdesign.TextMatrix(i, 1))) And (listdesign.TextMatrix(i - 1, 1) <> "" And IsNumeric(listdesign.TextMatrix(i - 1, 1))) Then
                            listdesign.TextMatrix(i, 2) = GlobalStringFunctions.makestring(ROADS.PortVal(listdesign.TextMatrix(i, 1)) - ROADS.PortVal(listdesign.TextMatrix(i - 1, 1)), False)
                        End If
                    End If
                End If
            End If
        End If
        ' Reached only when every step above completed without error.
        bz = bz - 1
        Exit Sub
error_Renamed:
    End Sub
    ''' <summary>
    ''' Replays LeaveCell for the current selection when focus leaves the grid, so a pending edit is
    ''' processed. Any error from it is discarded.
    ''' </summary>
    Private Sub listdesign_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles listdesign.Leave
        On Error GoTo err

        listdesign_LeaveCell(CType(listdesign, Object), New System.EventArgs())
        Exit Sub
err:
        Return
    End Sub
    ''' <summary>
    ''' On the last row, calls AddItem with index 0 and moves the selection down one row. Otherwise
    ''' it inserts a blank row at the current row index. Errors end the sub silently.
    ''' </summary>
    Private Sub listdesign_mnuIns()
        On Error GoTo error_Renamed
        If listdesign.row = listdesign.Rows - 1 Then
            listdesign.AddItem("", 0)
            listdesign.row = listdesign.row + 1
        Else
            listdesign.AddItem("", (listdesign.row))
        End If
        Exit Sub
error_Renamed:
    End Sub
#End Region
End Class

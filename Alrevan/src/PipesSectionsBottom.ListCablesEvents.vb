' Handles keyboard navigation and cell recalculation for the listcables grid on this form. Enter
' moves across the data columns or, in column 0, inserts a blank row. Leaving a cell keeps the row
' values consistent: column 2 is the running total of the column 3 steps, and column 5 equals
' column 6 minus column 4. Gaps in column 4 are filled by linear interpolation. Leaving the whole
' grid reruns the cell logic so the last edit is also processed, and every handler ends silently
' on a runtime error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class PipesSectionsBottom
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Any keystroke sets the FlagVerChanged field, even one that is not Enter.
    ''' </summary>
    Private Sub listcables_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listcables.KeyPressEvent
        On Error GoTo l0
        FlagVerChanged = True
        Select Case eventArgs.KeyAscii
            Case 13
                ' In columns 1 to 6, Enter moves one column right. In column 7 it wraps to column
                ' 1 of the next row, and it stays put on the last row.
                If listcables.col <> 0 Then
                    If listcables.col < 7 Then
                        listcables.col = listcables.col + 1
                    Else
                        If listcables.row + 1 < listcables.Rows Then
                            listcables.col = 1
                            listcables.row = listcables.row + 1
                        End If
                    End If
                    Exit Sub
                End If
                ' Enter in column 0 inserts an empty row instead of moving.
                If listcables.col = 0 Then
                    If listcables.row = listcables.Rows - 1 Then
                        ' On the last row the new row is added at index 0, and the current row
                        ' index is increased by one. On any other row the new row is inserted at
                        ' the current row's index.
                        listcables.AddItem("", 0)
                        listcables.row = listcables.row + 1
                    Else
                        listcables.AddItem("", listcables.row)
                    End If
                    Exit Sub
                End If
        End Select
        Exit Sub
' Errors from the grid calls are ignored and the handler simply returns.
l0:
    End Sub
    ''' <summary>
    ''' Recalculates the columns that depend on the cell being left. Every pass reads and writes
    ''' TextMatrix directly, so the grid text is the only state the passes share.
    ''' </summary>
    Private Sub listcables_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listcables.LeaveCell
        Dim Counter As Short
        Dim foundearlier As Short
        Dim foundbefore As Short
        Dim foundbefore1 As Short
        Dim foundearlier1 As Short
        Dim CounterF As Short
        Dim counterFE As Short
        Dim aaa As Double
        Dim bbb As Double
        Dim mm As Single
        Dim bbc As Single
        Dim abc As Single
        Dim aca As Single
        Dim aad As Double
        Dim aba As Single
        ' Row 0 is never recalculated. This keeps row - 1, used below as the predecessor row, a
        ' valid index.
        If listcables.row < 1 Then Exit Sub
        Err.Clear()
        ' Any runtime error, such as CDbl on non-numeric text or a read past the last row, jumps
        ' to l1 and leaves whatever was already written in place.
        On Error GoTo l1
        CounterF = listcables.Rows - 1
        For Counter = CounterF To 1 Step -1
            If (listcables.TextMatrix(Counter, 2) <> "" And IsNumeric(listcables.TextMatrix(1, 2))) Then
                counterFE = Counter
                Exit For
            End If
        Next
        ' Keeps column 2 and column 3 in step when the row above has a numeric column 2 value.
        If (listcables.row > 0 And IsNumeric(listcables.TextMatrix(listcables.row - 1, 2))) Then
            If (listcables.col = 3 And listcables.TextMatrix(listcables.row, 3) <> "" And IsNumeric(listcables.TextMatrix(listcables.row, 3))) Then
                listcables.TextMatrix(listcables.row, 3) = makestring(CDbl(listcables.TextMatrix(listcables.row, 3)), False)
                ' Example: the row above has 100 in column 2 and 25 is entered in column 3, so
                ' column 2 becomes 125.
                listcables.TextMatrix(listcables.row, 2) = makestring(PortVal(listcables.TextMatrix(listcables.row - 1, 2)) + PortVal(listcables.TextMatrix(listcables.row, 3)), False)
                ' The next row's step is recomputed from its own column 2 so that it still matches
                ' the new total. If the next row holds 150, its column 3 becomes 25.
                If (listcables.row <> listcables.Rows - 1) Then
                    Counter = listcables.row + 1
                    If (listcables.TextMatrix(Counter, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter, 2)) And listcables.TextMatrix(Counter - 1, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter - 1, 2))) Then
                        listcables.TextMatrix(Counter, 3) = makestring(PortVal(listcables.TextMatrix(Counter, 2)) - PortVal(listcables.TextMatrix(Counter - 1, 2)), False)
                    End If
                End If
            ElseIf (listcables.col = 2 And listcables.TextMatrix(listcables.row, 2) <> "" And IsNumeric(listcables.TextMatrix(listcables.row, 2)) And IsNumeric(listcables.TextMatrix(listcables.row - 1, 2))) Then
                ' Leaving column 2 works the other way round: the step in column 3 becomes this
                ' total minus the previous total, and the next row's step is then refreshed.
                listcables.TextMatrix(listcables.row, 2) = makestring(CDbl(listcables.TextMatrix(listcables.row, 2)), False)
                listcables.TextMatrix(listcables.row, 3) = makestring(PortVal(listcables.TextMatrix(listcables.row, 2)) - PortVal(listcables.TextMatrix(listcables.row - 1, 2)), False)
                If (listcables.row <> listcables.Rows - 1) Then
                    Counter = listcables.row + 1
                    If (listcables.TextMatrix(Counter, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter, 2)) And listcables.TextMatrix(Counter - 1, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter - 1, 2))) Then
                        listcables.TextMatrix(Counter, 3) = makestring(PortVal(listcables.TextMatrix(Counter, 2)) - PortVal(listcables.TextMatrix(Counter - 1, 2)), False)
                    End If
                End If
            End If
        End If
        ' Each row from the current row down to RowSel is processed, so a multi-row selection is
        ' recalculated together.
        For Counter = listcables.row To listcables.RowSel
            If (listcables.col = 5) Then
                ' When RowSel has a column 5 value and the row above it has none, only RowSel's
                ' column 4 is set to column 6 minus column 5. Control then jumps to the fill pass
                ' at l0, skipping the rest of the loop.
                If (listcables.TextMatrix(listcables.RowSel, 5) <> "" And listcables.TextMatrix(listcables.RowSel - 1, 5) = "") Then
                    listcables.TextMatrix(listcables.RowSel, 5) = makeC(listcables.TextMatrix(listcables.RowSel, 5))
                    listcables.TextMatrix(listcables.RowSel, 4) = makeC(CDbl(listcables.TextMatrix(listcables.RowSel, 6)) - CDbl(listcables.TextMatrix(listcables.RowSel, 5)))
                    GoTo l0
                ElseIf (listcables.TextMatrix(Counter, 5) <> "" And IsNumeric(listcables.TextMatrix(Counter, 5)) And listcables.TextMatrix(Counter, 6) <> "" And IsNumeric(listcables.TextMatrix(Counter, 6))) Then
                    ' With numeric values in both column 5 and column 6, column 4 is set to column
                    ' 6 minus column 5. The difference is then recomputed through the Ground
                    ' field, and the same cell is written again.
                    listcables.TextMatrix(Counter, 5) = makeC(listcables.TextMatrix(Counter, 5))
                    listcables.TextMatrix(Counter, 4) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 5)))
                    Ground = CStr(PortVal(listcables.TextMatrix(Counter, 6)))
                    aba = PortVal(listcables.TextMatrix(Counter, 5))
                    aaa = CDbl(Ground) - aba
                    listcables.TextMatrix(Counter, 4) = makeC(aaa)
                Else
                    ' If column 5 is empty, it is derived as column 6 minus column 4. Otherwise
                    ' the entered value is only reformatted by makeC.
                    If (listcables.TextMatrix(Counter, 5) = "" And IsNumeric(listcables.TextMatrix(Counter, 6)) And listcables.TextMatrix(Counter, 6) <> "" And IsNumeric(listcables.TextMatrix(Counter, 4)) And listcables.TextMatrix(Counter, 4) <> "") Then
                        listcables.TextMatrix(Counter, 5) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 4)))
                    Else
                        listcables.TextMatrix(Counter, 5) = makeC(listcables.TextMatrix(Counter, 5))
                    End If
                End If
            End If
            If (listcables.col = 4) Then
                ' Leaving column 4 empty derives it from columns 5 and 6.
                If (listcables.TextMatrix(Counter, 4) = "" And IsNumeric(listcables.TextMatrix(Counter, 5)) And listcables.TextMatrix(Counter, 5) <> "" And IsNumeric(listcables.TextMatrix(Counter, 6)) And listcables.TextMatrix(Counter, 6) <> "") Then
                    listcables.TextMatrix(Counter, 4) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 5)))
                Else
                    ' An entered column 4 value drives column 5 as column 6 minus column 4, and
                    ' Ground is updated to this row's column 6 value.
                    If (listcables.TextMatrix(Counter, 4) <> "" And IsNumeric(listcables.TextMatrix(Counter, 4)) And listcables.TextMatrix(Counter, 6) <> "" And IsNumeric(listcables.TextMatrix(Counter, 6))) Then
                        listcables.TextMatrix(Counter, 4) = makeC(listcables.TextMatrix(Counter, 4))
                        listcables.TextMatrix(Counter, 5) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 4)))
                        Ground = CStr(PortVal(listcables.TextMatrix(Counter, 6)))
                        aba = PortVal(listcables.TextMatrix(Counter, 5))
                        aaa = CDbl(Ground) - aba
                    Else
                        If (listcables.TextMatrix(Counter, 5) = "" And IsNumeric(listcables.TextMatrix(Counter, 4)) And listcables.TextMatrix(Counter, 4) <> "" And IsNumeric(listcables.TextMatrix(Counter, 6)) And listcables.TextMatrix(Counter, 6) <> "") Then
                            listcables.TextMatrix(Counter, 5) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 4)))
                        End If
                    End If
                End If
            End If
            If (listcables.col = 3) Then
                ' An empty step in column 3 is filled with this row's column 2 minus the previous
                ' row's column 2.
                If (listcables.TextMatrix(Counter, 3) = "" And IsNumeric(listcables.TextMatrix(Counter, 2)) And listcables.TextMatrix(Counter, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter - 1, 2)) And listcables.TextMatrix(Counter - 1, 2) <> "") Then
                    listcables.TextMatrix(Counter, 3) = makestring(CDbl(listcables.TextMatrix(Counter, 2)) - CDbl(listcables.TextMatrix(Counter - 1, 2)), False)
                End If
            End If
            If (listcables.col = 2) Then
                ' An empty column 2 is filled with the previous row's column 2 plus this row's
                ' column 3.
                If (listcables.TextMatrix(Counter, 2) = "" And IsNumeric(listcables.TextMatrix(Counter, 3)) And listcables.TextMatrix(Counter, 3) <> "" And IsNumeric(listcables.TextMatrix(Counter - 1, 2)) And listcables.TextMatrix(Counter - 1, 2) <> "") Then
                    listcables.TextMatrix(Counter, 2) = makestring(PortVal(listcables.TextMatrix(Counter - 1, 2)) + PortVal(listcables.TextMatrix(Counter, 3)), False)
                End If
            End If
            ' An entered column 4 value is also spread back over any rows between it and the
            ' nearest earlier row holding both column 4 and column 2. This only happens from row 3
            ' onward.
            If (listcables.col = 4 And listcables.TextMatrix(Counter, 4) <> "" And IsNumeric(listcables.TextMatrix(Counter, 4))) Then
                If (Counter - 1 > 1) Then
                    foundearlier = -1
                    ' Scans upward for that earlier row. foundearlier stays -1 when none exists,
                    ' and then nothing is interpolated.
                    For Counter2 As Short = Counter - 1 To 1 Step -1
                        If (listcables.TextMatrix(Counter2, 4) = "") Then foundbefore = Counter2
                        If (listcables.TextMatrix(Counter2, 4) <> "" And IsNumeric(listcables.TextMatrix(Counter2, 4)) And listcables.TextMatrix(Counter2, 2) <> "" And IsNumeric(listcables.TextMatrix(Counter2, 2))) Then
                            foundearlier = Counter2
                            Exit For
                        End If
                    Next
                    ' Interpolation runs only when the earlier row is not directly above, so that
                    ' at least one row lies between them.
                    If (foundearlier <> Counter - 1 And foundearlier <> -1) Then
                        aaa = PortVal(listcables.TextMatrix(Counter, 4))
                        bbb = PortVal(listcables.TextMatrix(Counter, 2))
                        mm = PortVal(listcables.TextMatrix(foundearlier, 4))
                        bbc = PortVal(listcables.TextMatrix(foundearlier, 2))
                        ' abc is the slope in percent. Example: the earlier row has column 2 = 0
                        ' and column 4 = 10, and this row has column 2 = 100 and column 4 = 8, so
                        ' abc = -2.
                        abc = (aaa - mm) / (bbb - bbc) * 100
                        ' Each row with a numeric column 2 steps from the previous filled row's
                        ' column 4. A middle row at 50 gets 10 + (-0.02 × 50) = 9, and this row
                        ' then gets 9 + (-0.02 × 50) = 8 again. Rows with no column 2 value are
                        ' skipped.
                        For counterFE = foundearlier + 1 To Counter
                            If (listcables.TextMatrix(counterFE, 2) <> "" And IsNumeric(listcables.TextMatrix(counterFE, 2))) Then
                                bbb = PortVal(listcables.TextMatrix(counterFE, 2))
                                aca = abc / 100 * (bbb - bbc) + mm
                                listcables.TextMatrix(counterFE, 4) = makeC(aca)
                                If (listcables.TextMatrix(counterFE, 4) <> "" And IsNumeric(listcables.TextMatrix(counterFE, 4)) And listcables.TextMatrix(counterFE, 6) <> "" And IsNumeric(listcables.TextMatrix(counterFE, 6))) Then
                                    ' Where column 6 is numeric, column 5 follows the new column 4
                                    ' value.
                                    listcables.TextMatrix(counterFE, 5) = makestring(PortVal(listcables.TextMatrix(counterFE, 6)) - PortVal(listcables.TextMatrix(counterFE, 4)), False)
                                End If
                                mm = aca
                                bbc = PortVal(listcables.TextMatrix(counterFE, 2))
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Rows below row 1 with a ground level but no depth get their invert by interpolation between the row
        ' above and the next row that has a depth.
        For Counter = 2 To listcables.Rows - 1
            If (listcables.TextMatrix(Counter, 5) = "" And listcables.TextMatrix(Counter, 6) <> "") Then
                foundearlier1 = Counter + 1
                foundbefore1 = Counter
                ' Finds the next row below that has column 5 filled. If no such row exists, the
                ' index runs past the grid, the read raises an error, and the handler ends via l1.
                While (listcables.TextMatrix(foundearlier1, 5) = "")
                    foundearlier1 = foundearlier1 + 1
                End While
                ' polate receives the column 4 and column 2 values of the row above and of that
                ' later row. Its result is used as the change in column 4 per unit of column 2.
                aad = polate(listcables.TextMatrix(foundbefore1 - 1, 4), listcables.TextMatrix(foundearlier1, 4), listcables.TextMatrix(foundbefore1 - 1, 2), listcables.TextMatrix(foundearlier1, 2))
                ' The pass runs top-down, so a row filled here serves as the row above for the
                ' next empty row.
                listcables.TextMatrix(Counter, 4) = makeC(CDbl(listcables.TextMatrix(foundbefore1 - 1, 4)) + aad * (CDbl(listcables.TextMatrix(Counter, 2)) - CDbl(listcables.TextMatrix(foundbefore1 - 1, 2))))
                listcables.TextMatrix(Counter, 5) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 4)))
            End If
        Next
        Exit Sub
l0:
        ' Reached by GoTo l0 from the column 5 branch. It runs the same fill pass as above, so the
        ' interpolation still happens after that early exit.
        For Counter = 2 To listcables.Rows - 1
            If (listcables.TextMatrix(Counter, 5) = "" And listcables.TextMatrix(Counter, 6) <> "") Then
                foundearlier1 = Counter + 1
                foundbefore1 = Counter
                While (listcables.TextMatrix(foundearlier1, 5) = "")
                    foundearlier1 = foundearlier1 + 1
                End While
                aad = polate(listcables.TextMatrix(foundbefore1 - 1, 4), listcables.TextMatrix(foundearlier1, 4), listcables.TextMatrix(foundbefore1 - 1, 2), listcables.TextMatrix(foundearlier1, 2))
                listcables.TextMatrix(Counter, 4) = makeC(CDbl(listcables.TextMatrix(foundbefore1 - 1, 4)) + aad * (CDbl(listcables.TextMatrix(Counter, 2)) - CDbl(listcables.TextMatrix(foundbefore1 - 1, 2))))
                listcables.TextMatrix(Counter, 5) = makeC(CDbl(listcables.TextMatrix(Counter, 6)) - CDbl(listcables.TextMatrix(Counter, 4)))
            End If
        Next
        Exit Sub
' Error exit; no recovery or message.
l1:
    End Sub
	''' <summary>
	''' Losing focus can skip LeaveCell for the last edited cell, so the same recalculation is run
	''' here. Any error it raises is ignored.
	''' </summary>
	Private Sub listcables_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listcables.Leave
		
		On Error GoTo diag0
		listcables_LeaveCell(listcables, New System.EventArgs())
diag0: 
	End Sub
    ''' <summary>
    ''' Inserts a blank row the same way Enter does in column 0, but it does not set FlagVerChanged.
    ''' Errors are ignored.
    ''' </summary>
    Private Sub listcables_mnuIns()
        On Error GoTo l0
        If listcables.row = listcables.Rows - 1 Then
            listcables.AddItem("", 0)
            listcables.row = listcables.row + 1
        Else
            listcables.AddItem("", listcables.row)
        End If
        Exit Sub
l0:
    End Sub
End Class

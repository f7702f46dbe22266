' Handles keys, context menus and form-level buttons for a road-section editing form. Its three
' insert grids (DesInsert, DesInsertR, ExistInsert) hold two row blocks separated by row 41:
' Delete or Enter in column 0 removes one row and adds a blank one inside the same block, so each
' block keeps its size and row 41 never moves. Editing keys flag the current section as changed by
' setting FLAG10, calling UpdateSectionUpdateField and writing True into column 15 of the current
' SectionsList row. The Sendto handlers set the shared nameLayer/typeLayer (EdgeSlopes fills
' EdgeSlopes5) before SendForAll, then reset them. Option Compare Text makes string comparisons
' such as ModeboxEx.Text = "Select" case-insensitive.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns redraw off while rows are moved and always turns it back on at the end, because no
    ''' branch leaves the method early.
    ''' </summary>
    Private Sub DesInsert_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles DesInsert.KeyDownEvent
        DesInsert.Redraw = False
        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete
                Dim row As Short
                ' The section is marked as changed before anything is deleted, so pressing Delete
                ' on a cell that is already blank still marks it.
                FLAG10 = True
                UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True
                FLAG5 = True
                row = DesInsert.row
                If DesInsert.col <> 0 Then
                    DesInsert.Text = ""
                Else
                    ' Rows 1–40 form the lower block. Removing the row and adding a blank at row 1
                    ' moves only the rows above it. For example, deleting row 10 moves old rows
                    ' 1–9 to rows 2–10, rows 11–40 stay where they were, and row 1 becomes empty.
                    If DesInsert.row <= 40 Then
                        DesInsert.RemoveItem(DesInsert.row)
                        DesInsert.AddItem("", 1)
                        Fillnums()
                    ElseIf DesInsert.row >= 42 Then
                        DesInsert.RemoveItem(DesInsert.row)
                        DesInsert.AddItem("", 81)
                        Fillnums()
                    ElseIf DesInsert.row = 41 Then
                        Dim lc As Integer
                        For lc = 1 To DesInsert.Cols - 1
                            DesInsert.TextMatrix(41, lc) = ""
                        Next lc
                        DesInsert.TextMatrix(41, 0) = "0"
                    End If
                End If
                ' RemoveItem and AddItem can move the current cell, so the row the user was on is
                ' put back.
                DesInsert.row = row
                DesInsert.row = row
            Case Else
                ' This is a KeyDown code, so 45–57 covers Keys.Insert, Keys.Delete, Keys.Help and
                ' the top-row digit keys D0–D9. Keypad digits (96–105) and letters do not mark the
                ' section as changed here.
                If DesInsert.col <> 0 Then
                    If (EventArgs.KeyCode >= 45) And (EventArgs.KeyCode <= 57) Then
                        FLAG10 = True
                        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                        SectionsList.TextMatrix(SectionsList.row, 15) = True
                        FLAG5 = True
                    End If
                Else
                    ' In the numbering column, a digit or letter (A–Z are 65–90) sends the cursor
                    ' to column 3, so the text is not typed into column 0.
                    If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then
                        DesInsert.col = 3
                    End If
                End If
        End Select
        DesInsert.Redraw = True
    End Sub

    ''' <summary>
    ''' The row is kept in the shared field yy rather than in a local variable, and the cursor is
    ''' returned to that row after column 0 is reshuffled.
    ''' </summary>
    Private Sub DesInsert_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles DesInsert.KeyPressEvent
        Dim pol As Object
        DesInsert.Redraw = False
        Select Case EventArgs.KeyAscii
            Case System.Windows.Forms.Keys.Enter
                yy = DesInsert.row
                ' After the last column, the slopes are recalculated and the cursor goes back to
                ' column 1 of another row. It only moves when the current row is between 2 and
                ' Rows−2. In the lower block with EleDH = 1 it moves up, otherwise down.
                If DesInsert.col = 3 Then
                    updatebyslope(DesInsert, False)
                    updateallslopes(DesInsert)
                    DesInsert.col = 1
                    If DesInsert.row < DesInsert.Rows - 1 And DesInsert.row > 1 Then
                        If DesInsert.row < 41 And EleDH = 1 Then
                            DesInsert.row = DesInsert.row - 1
                            ' Scrolls up by one when the new row lands just above the top visible
                            ' row.
                            If DesInsert.TopRow = DesInsert.row + 1 Then
                                DesInsert.TopRow = DesInsert.TopRow - 1
                            End If
                        Else
                            DesInsert.row = DesInsert.row + 1
                            ' Scrolls down by one when the new row is seven rows below TopRow. For
                            ' example, with TopRow 10, moving from row 16 to row 17 gives 17−7 =
                            ' 10, so TopRow becomes 11.
                            If DesInsert.TopRow = DesInsert.row - 7 Then
                                DesInsert.TopRow = DesInsert.TopRow + 1
                            End If
                        End If
                    End If
                    ' The exit below skips the Redraw at the end of the method, so redraw is
                    ' turned back on here.
                    DesInsert.Redraw = True
                    Exit Sub
                End If
                ' Enter steps across columns 1→2→3. Leaving column 1 calls updateallslopes and
                ' then updatebyslope; leaving column 2 only calls updateallslopes.
                If DesInsert.col = 2 Then
                    DesInsert.col = 3
                    updateallslopes(DesInsert)
                ElseIf DesInsert.col = 1 Then
                    updateallslopes(DesInsert)
                    updatebyslope(DesInsert, False)
                    DesInsert.col = 2
                ElseIf DesInsert.col = 0 Then
                    ' Enter in column 0 inserts a blank at the current row and drops the block's
                    ' first row. For example, at row 10, RemoveItem(1) and AddItem at 10 move old
                    ' rows 2–10 to rows 1–9, and row 10 becomes empty. Row 41 is left unchanged.
                    If DesInsert.row <= 40 Then
                        pol = DesInsert.row
                        DesInsert.RemoveItem(1)
                        DesInsert.AddItem("", pol)
                        Fillnums()
                    ElseIf DesInsert.row >= 42 Then
                        pol = DesInsert.row
                        DesInsert.RemoveItem(81)
                        DesInsert.AddItem("", pol)
                        Fillnums()
                    End If
                End If
                DesInsert.row = yy
            Case Else
        End Select
        DesInsert.Redraw = True
    End Sub

    ''' <summary>
    ''' The layer name is taken only when the left tab at index 1 is active and an entry past the
    ''' first is selected. typeLayer is 1 for design grids and 0 for ExistInsert. Both values are
    ''' reset after SendForAll, so they only apply during that call.
    ''' </summary>
    Private Sub DesInsert_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DesInsert.mnuSendto
        If LeftT.SelectedIndex = 1 Then
            If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> - 1 Then
                nameLayer = VB6.GetItemString((cmbInsertLayersL), cmbInsertLayersL.SelectedIndex)
            End If
        End If
        typeLayer = 1
        SendForAll(DesInsert)
        nameLayer = ""
        typeLayer = -1
        DesInsert.Redraw = True
    End Sub

    ''' <summary>
    ''' Only rows 2, 3, 5 and 6 of this grid can be edited. Delete in column 0 blanks columns 1–3 of
    ''' that row and leaves the cursor in column 3. Unlike the insert grids, FLAG5 is not set here.
    ''' </summary>
    Private Sub EdgeSlopes_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles EdgeSlopes.KeyDownEvent
        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete
                Dim row As Short
                FLAG10 = True
                UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True
                EdgeSlopes.Redraw = False
                row = EdgeSlopes.row
                If EdgeSlopes.col <> 0 And (EdgeSlopes.row = 2 Or EdgeSlopes.row = 3 Or EdgeSlopes.row = 5 Or EdgeSlopes.row = 6) Then
                    EdgeSlopes.Text = ""
                ElseIf EdgeSlopes.col = 0 And (EdgeSlopes.row = 2 Or EdgeSlopes.row = 3 Or EdgeSlopes.row = 5 Or EdgeSlopes.row = 6) Then
                    EdgeSlopes.col = 1
                    EdgeSlopes.Text = ""
                    EdgeSlopes.col = 2
                    EdgeSlopes.Text = ""
                    EdgeSlopes.col = 3
                    EdgeSlopes.Text = ""
                End If
                EdgeSlopes.row = row
                EdgeSlopes.Redraw = True
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Enter moves from column 1 to 2 to 3. From column 3 it goes to column 1 of the next row if
    ''' there is one. Enter in column 0 does nothing.
    ''' </summary>
    Private Sub EdgeSlopes_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles EdgeSlopes.KeyPressEvent
        Dim row As Short
        EdgeSlopes.Redraw = False
        Select Case EventArgs.KeyAscii
            Case System.Windows.Forms.Keys.Enter
                row = EdgeSlopes.row
                If EdgeSlopes.col = 3 Then
                    If EdgeSlopes.row + 1 < EdgeSlopes.Rows Then EdgeSlopes.row = EdgeSlopes.row + 1
                    EdgeSlopes.col = 1
                ElseIf EdgeSlopes.col = 2 Then
                    EdgeSlopes.col = 3
                ElseIf EdgeSlopes.col = 1 Then
                    EdgeSlopes.col = 2
                End If
            ' Backspace marks the section as changed no matter which cell is current.
            Case System.Windows.Forms.Keys.Back
                FLAG10 = True
                UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True
                FLAG5 = True
            Case Else
                ' KeyAscii holds character codes, so 45–57 here means '-', '.', '/' and the digits
                ' '0'–'9'. The same numbers in KeyDown mean different keys.
                If EdgeSlopes.col <> 0 And (EdgeSlopes.row = 2 Or EdgeSlopes.row = 3 Or EdgeSlopes.row = 5 Or EdgeSlopes.row = 6) Then
                    If (EventArgs.KeyAscii >= 45) And (EventArgs.KeyAscii <= 57) Then
                        FLAG10 = True
                        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                        SectionsList.TextMatrix(SectionsList.row, 15) = True
                        FLAG5 = True
                    End If
                End If
        End Select
        EdgeSlopes.Redraw = True
    End Sub

    ''' <summary>
    ''' Copies the twelve editable cells, row by row, into EdgeSlopes5(1..12): rows 2, 3, 5, 6 each
    ''' give columns 1–3. For example, row 5 column 2 goes to index 8. The cursor ends on row 6
    ''' column 3 and is not moved back.
    ''' </summary>
    Private Sub EdgeSlopes_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EdgeSlopes.mnuSendto
        With EdgeSlopes
            .row = 2
            .col = 1
            EdgeSlopes5(1) = .Text
            .row = 2
            .col = 2
            EdgeSlopes5(2) = .Text
            .row = 2
            .col = 3
            EdgeSlopes5(3) = .Text
            .row = 3
            .col = 1
            EdgeSlopes5(4) = .Text
            .row = 3
            .col = 2
            EdgeSlopes5(5) = .Text
            .row = 3
            .col = 3
            EdgeSlopes5(6) = .Text
            .row = 5
            .col = 1
            EdgeSlopes5(7) = .Text
            .row = 5
            .col = 2
            EdgeSlopes5(8) = .Text
            .row = 5
            .col = 3
            EdgeSlopes5(9) = .Text
            .row = 6
            .col = 1
            EdgeSlopes5(10) = .Text
            .row = 6
            .col = 2
            EdgeSlopes5(11) = .Text
            .row = 6
            .col = 3
            EdgeSlopes5(12) = .Text
        End With
        SendForAll(EdgeSlopes)
    End Sub

    ''' <summary>
    ''' Same row handling as DesInsert, except that changes set FLAG10 and the section flags but not
    ''' FLAG5.
    ''' </summary>
    Private Sub ExistInsert_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles ExistInsert.KeyDownEvent
        ExistInsert.Redraw = False
        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete
                Dim row As Short
                FLAG10 = True
                UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True
                row = ExistInsert.row
                If ExistInsert.col <> 0 Then
                    ExistInsert.Text = ""
                Else
                    If ExistInsert.row <= 40 Then
                        ExistInsert.RemoveItem(ExistInsert.row)
                        ExistInsert.AddItem("", 1)
                        Fillnums()
                    ElseIf ExistInsert.row >= 42 Then
                        ExistInsert.RemoveItem(ExistInsert.row)
                        ExistInsert.AddItem("", 81)
                        Fillnums()
                    ElseIf ExistInsert.row = 41 Then
                        Dim lc As Integer
                        For lc = 1 To ExistInsert.Cols - 1
                            ExistInsert.TextMatrix(41, lc) = ""
                        Next lc
                        ExistInsert.TextMatrix(41, 0) = "0"
                    End If
                End If
                ExistInsert.row = row
            Case Else
                If ExistInsert.col <> 0 Then
                    If (EventArgs.KeyCode >= 45) And (EventArgs.KeyCode <= 57) Then
                        FLAG10 = True
                        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                        SectionsList.TextMatrix(SectionsList.row, 15) = True
                    End If
                Else
                    If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then
                        ExistInsert.col = 3
                    End If
                End If
        End Select
        ExistInsert.Redraw = True
    End Sub

    ''' <summary>
    ''' This grid has two data columns. Enter in column 2 wraps to column 1 of the next row and only
    ''' scrolls downward, and no slope recalculation is done.
    ''' </summary>
    Private Sub ExistInsert_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles ExistInsert.KeyPressEvent
        Dim pol As Short
        Dim row As Short
        ExistInsert.Redraw = False
        Select Case EventArgs.KeyAscii
            Case System.Windows.Forms.Keys.Enter
                row = ExistInsert.row
                If ExistInsert.col = 2 Then
                    ExistInsert.col = 1
                    If ExistInsert.row < ExistInsert.Rows - 1 Then
                        ExistInsert.row = ExistInsert.row + 1
                        If ExistInsert.TopRow = ExistInsert.row - 7 Then
                            ExistInsert.TopRow = ExistInsert.TopRow + 1
                        End If
                    End If
                    ExistInsert.Redraw = True
                    Exit Sub
                ElseIf ExistInsert.col = 1 Then
                    ExistInsert.col = 2
                ElseIf ExistInsert.col = 0 Then
                    If ExistInsert.row <= 40 Then
                        pol = ExistInsert.row
                        ExistInsert.RemoveItem(1)
                        ExistInsert.AddItem("", pol)
                        Fillnums()
                    ElseIf ExistInsert.row >= 42 Then
                        pol = ExistInsert.row
                        ExistInsert.RemoveItem(81)
                        ExistInsert.AddItem("", pol)
                        Fillnums()
                    End If
                End If
                ExistInsert.row = row
            Case Else
        End Select
        ExistInsert.Redraw = True
    End Sub

    ''' <summary>
    ''' Same as the design Sendto handler, but it reads the layer only when the left tab at index 0
    ''' is active, and it sends typeLayer 0.
    ''' </summary>
    Private Sub ExistInsert_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExistInsert.mnuSendto
        If LeftT.SelectedIndex = 0 Then
            If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> - 1 Then
                nameLayer = VB6.GetItemString((cmbInsertLayersL), cmbInsertLayersL.SelectedIndex)
            End If
        End If
        typeLayer = 0
        SendForAll(ExistInsert)
        nameLayer = ""
        typeLayer = -1
    End Sub

    ''' <summary>
    ''' Right-side copy of the DesInsert Delete and typing handling, using the same row blocks and
    ''' change flags.
    ''' </summary>
    Private Sub DesInsertR_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles DesInsertR.KeyDownEvent
        DesInsertR.Redraw = False
        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete
                Dim row As Short
                FLAG10 = True
                UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True
                FLAG5 = True
                row = DesInsertR.row
                If DesInsertR.col <> 0 Then
                    DesInsertR.Text = ""
                Else
                    If DesInsertR.row <= 40 Then
                        DesInsertR.RemoveItem(DesInsertR.row)
                        DesInsertR.AddItem("", 1)
                        Fillnums()
                    ElseIf DesInsertR.row >= 42 Then
                        DesInsertR.RemoveItem(DesInsertR.row)
                        DesInsertR.AddItem("", 81)
                        Fillnums()
                    ElseIf DesInsertR.row = 41 Then
                        Dim lc As Integer
                        For lc = 1 To DesInsertR.Cols - 1
                            DesInsertR.TextMatrix(41, lc) = ""
                        Next lc
                        DesInsertR.TextMatrix(41, 0) = "0"
                    End If
                End If
                DesInsertR.row = row
                DesInsertR.row = row
            Case Else
                If DesInsertR.col <> 0 Then
                    If (EventArgs.KeyCode >= 45) And (EventArgs.KeyCode <= 57) Then
                        FLAG10 = True
                        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                        SectionsList.TextMatrix(SectionsList.row, 15) = True
                        FLAG5 = True
                    End If
                Else
                    If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then
                        DesInsertR.col = 3
                    End If
                End If
        End Select
        DesInsertR.Redraw = True
    End Sub

    ''' <summary>
    ''' Right-side copy of the DesInsert Enter handling, including the EleDH upward move in the
    ''' lower block.
    ''' </summary>
    Private Sub DesInsertR_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles DesInsertR.KeyPressEvent
        Dim pol As Short
        DesInsertR.Redraw = False
        Select Case EventArgs.KeyAscii
            Case System.Windows.Forms.Keys.Enter
                yy = DesInsertR.row
                If DesInsertR.col = 3 Then
                    updatebyslope(DesInsertR, False)
                    updateallslopes(DesInsertR)
                    DesInsertR.col = 1
                    If DesInsertR.row < DesInsertR.Rows - 1 And DesInsertR.row > 1 Then
                        If DesInsertR.row < 41 And EleDH = 1 Then
                            DesInsertR.row = DesInsertR.row - 1
                            If DesInsertR.TopRow = DesInsertR.row + 1 Then DesInsertR.TopRow = DesInsertR.TopRow - 1
                        Else
                            DesInsertR.row = DesInsertR.row + 1
                            If DesInsertR.TopRow = DesInsertR.row - 7 Then DesInsertR.TopRow = DesInsertR.TopRow + 1
                        End If
                    End If
                    DesInsertR.Redraw = True
                    Exit Sub
                End If
                If DesInsertR.col = 2 Then
                    DesInsertR.col = 3
                    updateallslopes(DesInsertR)
                ElseIf DesInsertR.col = 1 Then
                    updateallslopes(DesInsertR)
                    updatebyslope(DesInsertR, False)
                    DesInsertR.col = 2
                ElseIf DesInsertR.col = 0 Then
                    If DesInsertR.row <= 40 Then
                        pol = DesInsertR.row
                        DesInsertR.RemoveItem(1)
                        DesInsertR.AddItem("", pol)
                        Fillnums()
                    ElseIf DesInsertR.row >= 42 Then
                        pol = DesInsertR.row
                        DesInsertR.RemoveItem(81)
                        DesInsertR.AddItem("", pol)
                        Fillnums()
                    End If
                End If
                DesInsertR.row = yy
            Case Else
        End Select
        DesInsertR.Redraw = True
    End Sub

    ''' <summary>
    ''' Reads the layer from cmbInsertLayersR when the right tab at index 1 is active, then sends
    ''' with typeLayer 1.
    ''' </summary>
    Private Sub DesInsertR_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DesInsertR.mnuSendto
        If RightT.SelectedIndex = 1 Then
            If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> - 1 Then
                nameLayer = VB6.GetItemString((cmbInsertLayersR), cmbInsertLayersR.SelectedIndex)
            End If
        End If
        typeLayer = 1
        SendForAll(DesInsertR)
        nameLayer = ""
        typeLayer = -1
        DesInsertR.Redraw = True
    End Sub

    ''' <summary>
    ''' A typical row with no id in column 11 gets "r" plus the stored counter plus one, and the new
    ''' counter is saved so ids are not reused. For example, TypicIndex 7 gives "r8" and saves 8. If
    ''' any step fails, control jumps to runerr, and the save and close are skipped without a
    ''' message.
    ''' </summary>
    Private Sub Exitbutton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton1.Click
        Dim r As Object
        Dim Parameters As GeneralParameters.Parameters
        On Error GoTo runerr
        generalParam.readparameters(Parameters)
        INDEX6 = Parameters.TypicIndex
        If TypicalList.TextMatrix(TypicalList.row, 11) = "" Then
            INDEX6 = INDEX6 + 1
            TypicalList.TextMatrix(TypicalList.row, 11) = "r" & CStr(INDEX6)
            Parameters.TypicIndex = CShort(INDEX6)
            generalParam.writeparameters(Parameters)
        End If
        station3.Text = TypicalList.TextMatrix(TypicalList.row, 11)
        writetoDB2()
        UpdateDBTPSections()
        Me.Close()
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
runerr:
        r = 0
    End Sub

    ''' <summary>
    ''' Only runs when SenderOfCross is 2. It refills the layer list and then resets the mode and
    ''' layer selections to their first entries.
    ''' </summary>
    Private Sub RoadSection_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        Dim Modes As Object
        Dim Typical As Object
        Dim index As Short
        Select Case SenderOfCross
            Case 2
                On Error GoTo rerror
                lc.Items.Clear()
                If Typical IsNot Nothing Then Typical.Clear()
                If Modes IsNot Nothing Then Modes.Clear()
                ' From here on errors are ignored, and execution still reaches rerror, which
                ' resets the cursor.
                On Error Resume Next
                Err.Clear()
                ' The BricsCAD layer collection is read from 1 to count, and the AutoCAD
                ' collection from 0 to count−1.
                If BricscadVersion Then
                    For index = 1 To icadDoc.Layers.count
                        lc.Items.Add(icadDoc.Layers.Item(index).Name)
                    Next
                Else
                    For index = 0 To acadapp.ActiveDocument.Layers.count - 1
                        lc.Items.Add(acadapp.ActiveDocument.Layers(index).Name)
                    Next
                End If
                ModeboxEx.SetSelected(0, True)
                lc.SelectedIndex = 0

                RefreshForm()
        End Select
rerror:
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' When the form first returns to Normal, it is sized from ew. For example, ew.Width 1600 with
    ''' panesRightWidth 200 gives a width of 1600 − 900 = 700. Maximizing clears the flag, so the
    ''' next restore sizes the form again.
    ''' </summary>
    Public Sub RoadSection_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Normal And isNormalState = False Then
            isNormalState = True
            Me.Width = CInt(ew.Width - panesRightWidth * 4.5)
            Me.Height = CInt((ew.Height - panesBottomHeight * 0.5))
        ElseIf WindowState = FormWindowState.Maximized And isNormalState Then
            isNormalState = False
        End If
        ' The tool frame stays 200 pixels narrower than the client area, and is resized only when
        ' the client area is wider than 100.
        If Me.ClientRectangle.Width > 100 Then
            ToolFrame.Width = Me.ClientRectangle.Width - 200
        End If
    End Sub

    Private Sub ModeboxEx_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ModeboxEx.SelectedIndexChanged

        Dim index As Short
        Dim Parameters As GeneralParameters.Parameters
        On Error GoTo rerr
        ' The parameters are read before the "Select" check, so INDEX6 is refreshed even when the
        ' method returns early.
        generalParam.readparameters(Parameters)
        INDEX6 = Parameters.TypicIndex
        If ModeboxEx.Text = "Select" Then Exit Sub
        ' Index 1 minimizes the form and then asks for a point on the centerline.
        If ModeboxEx.SelectedIndex = 1 Then
            On Error GoTo rerr

            Me.WindowState = FormWindowState.Minimized
            ' Scans upward for the last row with an end value in column 2. If there is none, the
            ' loop ends with index 0.
            For index = TypicalList.Rows - 1 To 1 Step -1
                If (TypicalList.TextMatrix(index, 2) <> "") Then Exit For
            Next index
            If index <> 0 Then
                ' If that end is below dist2, a new row is added from the old end to dist2. For
                ' example, an end of 120 with dist2 = 200 adds a row 120 → 200 with a new "r" id.
                If (MyCsng(TypicalList.TextMatrix(index, 2)) < CType(makestring(MyCsng(dist2.Text), False), Double)) Then
                    TypicalList.AddItem("", CShort(index + 1))  'εισαγωγή στον πίνακα
                    If TypicalList.TextMatrix(index + 1, 11) = "" Then
                        INDEX6 = INDEX6 + 1
                        TypicalList.TextMatrix(index + 1, 11) = "r" & CStr(INDEX6)
                        Parameters.TypicIndex = CShort(INDEX6)
                        generalParam.writeparameters(Parameters)
                    End If
                    TypicalList.TextMatrix(index + 1, 1) = TypicalList.TextMatrix(index, 2)
                    TypicalList.TextMatrix(index + 1, 2) = makestring(MyCsng(dist2.Text), False)
                End If
            End If
            ' Removes rows from the bottom whose column 2 is empty. Row 1 is never removed.
            For index = TypicalList.Rows - 1 To 2 Step -1
                If (TypicalList.TextMatrix(index, 2) = "") Then
                    TypicalList.RemoveItem(index)
                End If
            Next index
            Dim locLine2 As String = "Click the location of the typical section on the centerline " & "or press <Enter> to finish:"
            AcadCommands.AcadCommnadsMode.CommandPickPoint(AcadCommands.ParentControlType.roadExtractPick, locLine2)
        End If
        Exit Sub
' Error 91 (object variable not set) resets the mode list to its first entry. Any other error
' resumes at the statement after the one that failed.
rerr:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        If Err.Number = 91 Then
            ModeboxEx.SelectedIndex = 0
        Else
            Resume Next
        End If
        Err.Clear()
        ModeboxEx.SelectedIndex = 0
        ModeboxEx.SetSelected(0, True)
        ModeboxEx.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The grid's column and row are saved here and restored at the end, because the steps below
    ''' move the cursor.
    ''' </summary>
    Private Sub okbutton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Okbutton1.Click
        Dim i As Object
        Dim q2 As Short
        Dim val1 As Short
        Dim F As Object
        val1 = TypicalList.col
        q2 = TypicalList.row
        TypicalList.Redraw = False
        FILLcODE()
        Dim tbl As Object
        Dim shta As String 'η ονομασια του πινακα αριθμομετρησης τομων
        Fillnum10(TypicalList)
        ' Column 0 is made current so TypicalList.Text reads the section number. That number feeds
        ' the station, the name and the window title.
        TypicalList.col = 0
        station3.Text = TypicalList.TextMatrix(TypicalList.row, 11)
        station2.Text = CStr(MyCsng(ConvertPoint(TypicalList.Text)))
        F = TypicalList.Text
        Name2.Text = F
        i = TypicalList.row
        ' The current section is written to the database before Clear1 and the table reloads
        ' replace the form's contents.
        writetoDB2()
        UpdateDBTPSections()
        TypicalList.row = i
        Clear1()
        [Text] = "Typical sections - Section's number : " & F
        CurrentRow.Text = CStr(TypicalList.row)
        ' tbl is reused. Tbasin1 is loaded into TpDes and Tstructure1 into TpStruc, each redrawn
        ' after it is filled.
        shta = "Tbasin1"
        tbl = TpDes
        FillAllTbls2(db, shta, tbl)
        FillSidesTYP()
        tbl.Redraw = True
        shta = "Tstructure1"
        tbl = TpStruc
        FillAllTbls2(db, shta, tbl)
        ShowTypical()
        tbl.Redraw = True
        TypicalList.col = val1
        TypicalList.row = q2
        TypicalList.Redraw = True
        ' Errors in the drawing refresh below are ignored: color, scroll reset, zoom to extents
        ' and regeneration of the visible layers.
        On Error Resume Next
        SetColor1(Pic)
        VScroll1.Value = 0
        HScroll1.Value = 0
        Call Pic.ZoomExtents()
        Call Pic.Regen(DXFINPro51.MergeEnum.VISIBLE_LAYERS)
    End Sub
End Class

' Handles keyboard, context-menu and list-selection events for the Basin, Berma1, Beside1 and
' Structure_Renamed grids and the slope boxes of the road section form. Edits are recorded against
' the current section through ROADS.FLAG10, ROADS.UpdateSectionUpdateField and column 15 of the
' SectionsList row. The Co, Cost, CostT and CoSt1 lists are placed over a grid cell and share
' three pieces of state: GlRow is the grid row to write back to, FLG1 = 1 skips one
' SelectedIndexChanged when code sets the index itself, and DontSort keeps Basin_Leave from
' sorting while a list has focus. Choosing an entry whose text starts with 6 prompts for a DWG
' file, and its path goes into column 5. Option Compare Text makes string comparisons
' case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the current Basin row from the context menu and keeps both row blocks the same size.
    ''' Rows 1–40 and rows 42 onward sit on either side of row 41. A delete in the upper block
    ''' inserts a blank at row 1, and a delete in the lower block inserts one at row 80, so row 41
    ''' keeps its index. Example: deleting row 10 shifts rows 11–40 up, then the blank at row 1
    ''' pushes rows 1–39 back down. Row 41 itself is only cleared from column 1 on. Any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub Basin_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Basin.mnuDeleteRowEvent
        Try

            ' Marks the current section as changed: it sets ROADS.FLAG10, writes True to the
            ' section's update field through ROADS.UpdateSectionUpdateField (passing ROADS.db),
            ' and sets column 15 of the selected SectionsList row. FLAG5 is also set below.
            ROADS.FLAG10 = True
            ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True


            ROADS.FLAG5 = True

            With Basin
                yy = .row
                If .row <= 40 Then
                    Dim x As Short = .row
                    .RemoveItem((x))
                    .AddItem("", 1)
                    ROADS.Fillnums()
                ElseIf .row >= 42 Then
                    Dim x As Short = .row
                    .RemoveItem((x))
                    .AddItem("", 80)
                    ROADS.Fillnums()
                ElseIf .row = 41 Then
                    With Basin
                        For i As Integer = 1 To .Cols - 1
                            .TextMatrix(41, i) = ""
                        Next
                    End With
                End If

                ' yy holds the row index from before the delete, so the cursor returns to the same
                ' position.
                .row = yy

            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles keys in Basin. Delete removes or clears as the delete-row menu does, Escape hides
    ''' Co, editing keys mark the section changed, and typing in column 0 jumps to column 7.
    ''' </summary>
    Private Sub Basin_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Basin.KeyDownEvent
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Delete

                ROADS.FLAG10 = True

                ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True


                ROADS.FLAG5 = True

                With Basin
                    Dim yy As Short
                    yy = .row

                    ' In column 0, Delete acts on the whole row; in any other column it only
                    ' empties the current cell.
                    If .col = 0 Then

                        If .row <= 40 Then
                            Dim x As Short = .row
                            .RemoveItem((x))
                            .AddItem("", 1)
                            ROADS.Fillnums()
                        ElseIf .row >= 42 Then
                            Dim x As Short = .row
                            .RemoveItem((x))
                            .AddItem("", 80)
                            ROADS.Fillnums()
                        ElseIf .row = 41 Then

                            For i As Integer = 1 To .Cols - 1
                                .TextMatrix(41, i) = ""
                            Next
                            ' On this key path, column 0 of row 41 is also reset to "0".
                            .TextMatrix(41, 0) = "0"
                        End If

                    Else

                        .Text = ""

                    End If

                    .row = yy

                End With
            Case System.Windows.Forms.Keys.Escape
                Co.Visible = False
                Basin.Focus()
            ' Back is 8, ShiftKey is 16 and 189 is the minus key on the main keyboard; these keys
            ' only mark the section changed.
            Case System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys.ShiftKey, 189
                ROADS.FLAG5 = True

                ROADS.FLAG10 = True
                ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True


            Case Else

                If Basin.col <> 0 Then
                    ' KeyCode values 45–57 are Insert, Delete, Help and the top-row digits 0–9.
                    ' Typing a digit in a data column counts as an edit.
                    If e.KeyCode >= 45 And e.KeyCode <= 57 Then
                        ROADS.FLAG10 = True
                        ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                        SectionsList.TextMatrix(SectionsList.row, 15) = True
                        ROADS.FLAG5 = True
                    End If
                Else
                    ' Values 65–90 are the letters A–Z. A digit or letter typed in the label
                    ' column moves the cursor to column 7 instead of editing column 0.
                    If (e.KeyCode >= 45 And e.KeyCode <= 57) Or (e.KeyCode >= 65 And e.KeyCode <= 90) Then
                        Basin.col = 7
                    End If
                End If
        End Select

        Basin.Redraw = True

    End Sub

    ''' <summary>
    ''' Enter moves through the Basin columns 1 → 2 → 3 and recalculates slopes on the way. From
    ''' column 3 it moves to another row, in column 0 it inserts a blank row, and in column 4 it
    ''' opens Co over the cell.
    ''' </summary>
    Sub Basin_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Basin.KeyPressEvent
        With Basin
            Select Case e.KeyAscii
                'Handles "Enter"
                Case 13
                    Dim SavedRow As Short
                    SavedRow = .row

                    ' In column 3 the code recalculates with updatebyslope and then
                    ' updateallslopes, returns to column 1 and steps the row. With ROADS.EleDH = 1
                    ' in the upper block it steps up; otherwise it steps down. Row 1 and the last
                    ' row do not move. Exit Sub skips the SavedRow restore, so the step stays.
                    If .col = 3 Then

                        ROADS.updatebyslope(Basin, False)
                        ROADS.updateallslopes(Basin)

                        .col = 1
                        If (.row < .Rows - 1) And (.row > 1) Then
                            If (.row < 41) And (ROADS.EleDH = 1) Then
                                .row = .row - 1
                                ' Scrolls up one row when the cursor moves just above the first
                                ' visible row.
                                If .TopRow = (.row + 1) Then .TopRow = .TopRow - 1
                            Else
                                .row = .row + 1
                                ' Scrolls down one row when the cursor reaches seven rows below
                                ' the top visible row. Example: with TopRow 10, row 16 steps to
                                ' 17, and 17 − 7 = 10, so TopRow becomes 11.
                                If .TopRow = (.row - 7) Then .TopRow = .TopRow + 1
                            End If
                        End If


                        Basin.Redraw = True

                        Exit Sub

                    ElseIf .col = 2 Then
                        .col = 3
                        ROADS.updateallslopes((Basin))
                    ElseIf .col = 1 Then
                        ROADS.updateallslopes(Basin)
                        ROADS.updatebyslope(Basin, False)
                        .col = 2
                    ' In column 0, Enter inserts a blank row at the current index and keeps each
                    ' block the same size: the upper block drops row 1 and the lower block drops
                    ' row 81. Example: at row 20, removing row 1 moves old row 20 to 19, and the
                    ' blank goes in at 20, ahead of old row 21.
                    ElseIf .col = 0 Then
                        If .row <= 40 Then
                            Dim X As Short = .row
                            .RemoveItem((1))
                            .AddItem("", (X))
                            ROADS.Fillnums()
                        ElseIf .row >= 42 Then
                            Dim X As Short = .row
                            .RemoveItem((81))
                            .AddItem("", (X))
                            ROADS.Fillnums()
                        End If
                    ' In column 4, except on row 41, Enter shows Co on top of the cell. DontSort
                    ' keeps Basin_Leave from sorting when focus moves to Co.
                    ElseIf .col = 4 And Basin.row <> 41 Then
                        Basin.row = GlRow
                        Co.Visible = True
                        DontSort = True
                        Dim GridScale As Single
                        ' The cell position and size are in twips, and 1440 divided by DeviceDpi
                        ' gives twips per pixel. At 96 DPI that is 15, so a CellTop of 1500 places
                        ' Co 100 pixels below the grid's top, less 3.
                        GridScale = (1440 / Basin.DeviceDpi)
                        Co.Top = Basin.Top + Basin.CellTop / GridScale - 3
                        Co.Left = Basin.Left + Basin.CellLeft / GridScale
                        Co.Width = (Basin.CellWidth / GridScale) - 19
                        SendKeys.Send("{Tab}")
                        Co.BringToFront()
                    End If
                    ' The other Enter branches restore the starting row, so only the column
                    ' changes.
                    .row = SavedRow
            End Select
            .Redraw = True

        End With
    End Sub

    ''' <summary>
    ''' When Basin loses focus and no list is open, the code sorts the rows with ROADS.SORTMAIN,
    ''' runs ROADS.UpdateBasin and puts the cursor back on the same row index. Redraw stays off
    ''' during the sort. Errors jump to L0 and end the handler silently.
    ''' </summary>
    Private Sub Basin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.Leave
        On Error GoTo L0

        If DontSort = False Then
            Dim yy, X As Short

            yy = Basin.row
            X = Basin.TopRow
            Basin.Redraw = False
            ROADS.SORTMAIN(Basin)
            ROADS.UpdateBasin()
            Basin.row = yy
            Basin.Redraw = True
        End If
L0:
    End Sub

    Private Sub Basin_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.mnuSendto
        ROADS.SendForAll(Basin)
    End Sub

    ''' <summary>
    ''' Keeps GlRow on the current Basin row, because the list handlers write back to GlRow after
    ''' focus has moved. GetAsyncKeyState is negative while a key is held, so the Co handling below
    ''' runs only when an arrow key brings the cursor into column 4.
    ''' </summary>
    Private Sub Basin_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.RowColChange

        GlRow = Basin.row

        If ((GetAsyncKeyState(Keys.Up) < 0) Or (GetAsyncKeyState(Keys.Down) < 0) Or (GetAsyncKeyState(Keys.Right) < 0) Or (GetAsyncKeyState(Keys.Left) < 0)) And Basin.col = 4 Then Co.Visible = False
        ' Outside row 41, the code preselects Co from the cell text and lines Co up with the cell,
        ' widened by a quarter of its width and shifted left by that quarter. FLG1 = 1 before each
        ' SelectedIndex change makes Co_SelectedIndexChanged skip its write-back once.
        If ((GetAsyncKeyState(Keys.Up) < 0) Or (GetAsyncKeyState(Keys.Down) < 0) Or (GetAsyncKeyState(Keys.Right) < 0) Or (GetAsyncKeyState(Keys.Left) < 0)) And Basin.col = 4 And Basin.row <> 41 Then
            DontSort = True
            FLG1 = 1
            ' The first character of the cell is read as the list index, so a cell starting with
            ' "3" selects entry 3.
            If Basin.Text <> "" Then Co.SelectedIndex = MyCsng(VB.Left(Basin.Text, 1))

            If Basin.col = 4 Then
                Co.Top = Basin.Top + Basin.CellTop
                FLG1 = 1

                If Basin.Text <> "" Then Co.SelectedIndex = MyCsng(VB.Left(Basin.Text, 1))
                FLG1 = 0
                Co.Left = Basin.Left + Basin.CellLeft - Co.Width / 4
                Co.Width = Basin.CellWidth + Co.Width / 4
                Co.BringToFront()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Delete in Berma1 acts only on rows 2, 3, 5 and 6. In columns 1–3 it empties the cell. In
    ''' column 0 it empties columns 1–3 of that row and leaves the cursor in column 3.
    ''' </summary>
    Private Sub Berma1_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Berma1.KeyDownEvent
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Delete
                ROADS.FLAG10 = True
                ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                SectionsList.TextMatrix(SectionsList.row, 15) = True

                With Berma1
                    Dim yy As Short
                    .Redraw = False
                    yy = .row
                    If .col <> 0 And (.row = 2 Or .row = 3 Or .row = 5 Or .row = 6) Then
                        .Text = ""
                    ElseIf .col = 0 And (.row = 2 Or .row = 3 Or .row = 5 Or .row = 6) Then
                        .col = 1
                        .Text = ""
                        .col = 2
                        .Text = ""
                        .col = 3
                        .Text = ""
                    End If

                    .row = yy
                    .Redraw = True

                End With
        End Select
    End Sub

    ''' <summary>
    ''' Enter walks columns 1 → 2 → 3 and then to column 1 of the next row, if there is one.
    ''' Backspace (8) marks the section changed. Redraw is off while the cursor moves.
    ''' </summary>
    Private Sub Berma1_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Berma1.KeyPressEvent
        With Berma1
            .Redraw = False
            Dim yy As Short

            Select Case e.KeyAscii

                Case 13
                    yy = .row

                    If .col = 3 Then
                        If .row + 1 < .Rows Then .row = .row + 1
                        .col = 1
                    ElseIf .col = 2 Then
                        .col = 3
                    ElseIf .col = 1 Then
                        .col = 2
                    End If
                Case 8
                    ROADS.FLAG10 = True
                    ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                    SectionsList.TextMatrix(SectionsList.row, 15) = True

                    ROADS.FLAG5 = True

                Case Else

                    If .col <> 0 And (.row = 2 Or .row = 3 Or .row = 5 Or .row = 6) Then
                        ' KeyAscii 45–57 are the characters '-', '.', '/' and '0'–'9', so typing a
                        ' number into a value cell marks the section changed.
                        If e.KeyAscii >= 45 And e.KeyAscii <= 57 Then
                            ROADS.FLAG10 = True
                            ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
                            SectionsList.TextMatrix(SectionsList.row, 15) = True
                            ROADS.FLAG5 = True
                        End If
                    End If
            End Select
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' Copies the twelve value cells of Berma1 into ROADS.Berma5, then calls ROADS.SendForAll. Rows
    ''' 2, 3, 5 and 6 give bases 0, 3, 6 and 9, and the column adds 1–3; for example, row 5 column 2
    ''' goes to Berma5(8). The current row is saved in ROADS.roww first because reading the cells
    ''' moves the cursor. It is not restored here.
    ''' </summary>
    Private Sub Berma1_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Berma1.mnuSendto
        With Berma1
            ROADS.roww = .row
            .row = 2
            .col = 1
            ROADS.Berma5(1) = .Text
            .row = 2
            .col = 2
            ROADS.Berma5(2) = .Text
            .row = 2
            .col = 3
            ROADS.Berma5(3) = .Text

            .row = 3
            .col = 1
            ROADS.Berma5(4) = .Text
            .row = 3
            .col = 2
            ROADS.Berma5(5) = .Text
            .row = 3
            .col = 3
            ROADS.Berma5(6) = .Text

            .row = 5
            .col = 1
            ROADS.Berma5(7) = .Text
            .row = 5
            .col = 2
            ROADS.Berma5(8) = .Text
            .row = 5
            .col = 3
            ROADS.Berma5(9) = .Text

            .row = 6
            .col = 1
            ROADS.Berma5(10) = .Text
            .row = 6
            .col = 2
            ROADS.Berma5(11) = .Text
            .row = 6
            .col = 3
            ROADS.Berma5(12) = .Text
        End With

        ROADS.SendForAll(Berma1)

    End Sub

    ''' <summary>
    ''' Refills ROADS.Be2 from rows 2, 3, 5 and 6 of Beside1 as entries 1–4, with columns 1–4 going
    ''' to Bdist, Bwidth, Bheight and Bslope, then calls ROADS.SendForAll. Be2.Initialize runs
    ''' before any entry is written.
    ''' </summary>
    Private Sub Beside1_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Beside1.mnuSendto
        ROADS.Be2.Initialize()
        With Beside1

            .row = 2
            .col = 1
            ROADS.Be2.Bdist(1) = .Text
            .col = 2
            ROADS.Be2.Bwidth(1) = .Text
            .col = 3
            ROADS.Be2.Bheight(1) = .Text
            .col = 4
            ROADS.Be2.Bslope(1) = .Text

            .row = 3
            .col = 1
            ROADS.Be2.Bdist(2) = .Text
            .col = 2
            ROADS.Be2.Bwidth(2) = .Text
            .col = 3
            ROADS.Be2.Bheight(2) = .Text
            .col = 4
            ROADS.Be2.Bslope(2) = .Text

            .row = 5
            .col = 1
            ROADS.Be2.Bdist(3) = .Text
            .col = 2
            ROADS.Be2.Bwidth(3) = .Text
            .col = 3
            ROADS.Be2.Bheight(3) = .Text
            .col = 4
            ROADS.Be2.Bslope(3) = .Text

            .row = 6
            .col = 1
            ROADS.Be2.Bdist(4) = .Text
            .col = 2
            ROADS.Be2.Bwidth(4) = .Text
            .col = 3
            ROADS.Be2.Bheight(4) = .Text
            .col = 4
            ROADS.Be2.Bslope(4) = .Text
        End With

        ROADS.SendForAll(Beside1)
    End Sub

    ''' <summary>
    ''' Writes the Co choice into column 4 of row GlRow in Basin. FLG1 = 1 means code set the index
    ''' (see Basin_RowColChange), so the flag is reset and nothing is written.
    ''' </summary>
    Private Sub Co_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Co.SelectedIndexChanged
        Try

            If FLG1 = 1 Then : FLG1 = 0 : Exit Sub : End If
            Basin.col = 4
            Basin.row = GlRow
            Basin.Text = Co.Text

            ' The first character is compared as a number. An entry starting with 6 needs a DWG
            ' file, and its full path goes into column 5. If the first character isn't numeric,
            ' the conversion throws and the empty Catch ends the handler.
            If VB.Left(Co.Text, 1) = 6 Then

                Basin.col = 5

                Dim TabDir As String
                Dim s As String
                s = Basin.Text
                ' A stored path of "/" starts the dialog in eworks.LastDirect; any other path
                ' starts it in that path's folder.
                If s = "/" Then
                    TabDir = eworks.LastDirect
                Else

                    TabDir = GlobalFunctions.GetDirectortFromPath(s)
                End If

                OpenFileDialog1.FileName = ""
                OpenFileDialog1.Title = "Import DWG"
                OpenFileDialog1.Filter = "DWG (*.dwg)|*.DWG"
                OpenFileDialog1.FilterIndex = 1
                OpenFileDialog1.InitialDirectory = TabDir
                OpenFileDialog1.ShowDialog()
                ' Exitbutton_Click sets ROADS.Can5 to True; when it is True, no path is written.
                ' FileName is cleared before the dialog opens, so cancelling writes an empty path
                ' into column 5.
                If ROADS.Can5 = True Then Exit Sub

                Basin.col = 5

                Basin.Text = (OpenFileDialog1.FileName)

            Else
                ' Row 41 keeps only type-6 entries; any other choice empties its column 4 cell.
                If Basin.row = 41 Then Basin.Text = ""
            End If
            Basin.Focus()
            ' DontSort = False lets the next Basin_Leave sort again.
            DontSort = False
            Basin.row = GlRow
            Co.Visible = False

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Co_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Co.Enter
        Co.Visible = True
    End Sub

    ''' <summary>
    ''' Enter commits the Co text through co_MouseDown, and Escape closes Co without writing.
    ''' Keys.Enter and Keys.Escape equal ASCII 13 and 27, so comparing them with the typed character
    ''' works.
    ''' </summary>
    Private Sub Co_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Co.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Enter
                co_MouseDown(0, 0, 0, 0)

                Basin.row = GlRow
            Case System.Windows.Forms.Keys.Escape
                Co.Visible = False
                Basin.Focus()
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes Co.Text into column 4 of row GlRow without the DWG prompt. It then allows sorting
    ''' again, leaves the cursor in column 3 and hides Co. The arguments are not read.
    ''' </summary>
    Private Sub co_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)


        Basin.col = 4
        Basin.row = GlRow
        Basin.Text = Co.Text

        Basin.Focus()
        DontSort = False
        Basin.col = 3
        Basin.row = GlRow
        Co.Visible = False


    End Sub

    Private Sub Co1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Co1.SelectedIndexChanged
        Dim i As Object
        i = 0
    End Sub

    ''' <summary>
    ''' Closes this form, RoadScale and LayersManager, each one unless dosntload returns True for
    ''' its name. ROADS.Can5 stays True, which makes the list handlers stop right after their DWG
    ''' dialog. ROADS.Unload1 is True only while the forms close.
    ''' </summary>
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Cursor.Current = Cursors.WaitCursor
        ROADS.Can5 = True

        ROADS.Unload1 = True
        If Not dosntload("RoadSection") Then Me.Close()
        If Not dosntload("RoadScale") Then RoadScale.Close()
        If Not dosntload("Layers") Then LayersManager.Close()
        ROADS.Unload1 = False
        ROADS.flagex2 = False
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Follows the same flow as Co_SelectedIndexChanged, but writes the Cost choice into
    ''' Structure_Renamed instead of Basin.
    ''' </summary>
    Private Sub Cost_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cost.SelectedIndexChanged
        Try

            If FLG1 = 1 Then : FLG1 = 0 : Exit Sub : End If
            Structure_Renamed.col = 4
            Structure_Renamed.row = GlRow
            Structure_Renamed.Text = Cost.Text

            If VB.Left(Cost.Text, 1) = 6 Then

                Structure_Renamed.col = 5

                Dim TabDir As String
                Dim s As String
                s = Structure_Renamed.Text
                If s = "/" Then
                    TabDir = eworks.LastDirect
                Else

                    TabDir = GlobalFunctions.GetDirectortFromPath(s)
                End If

                OpenFileDialog1.FileName = ""
                OpenFileDialog1.Title = "Import DWG"
                OpenFileDialog1.Filter = "DWG (*.dwg)|*.DWG"
                OpenFileDialog1.FilterIndex = 1
                OpenFileDialog1.InitialDirectory = TabDir
                OpenFileDialog1.ShowDialog()
                If ROADS.Can5 = True Then Exit Sub

                Structure_Renamed.col = 5

                Structure_Renamed.Text = (OpenFileDialog1.FileName)

            Else
                If Structure_Renamed.row = 41 Then Structure_Renamed.Text = ""
            End If
            Structure_Renamed.Focus()
            DontSort = False
            Cost.Visible = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Enter commits through CoSt_MouseDown and Escape closes Cost, as Co_KeyPress does for Basin.
    ''' </summary>
    Private Sub CoSt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cost.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Enter
                CoSt_MouseDown(0, 0, 0, 0)

                Structure_Renamed.row = GlRow
            Case System.Windows.Forms.Keys.Escape
                Cost.Visible = False
                Structure_Renamed.Focus()
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CoSt_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)

        'When using keyboard to select structure
        Structure_Renamed.col = 4
        Structure_Renamed.row = GlRow
        Structure_Renamed.Text = Cost.Text

        Structure_Renamed.Focus()

        Structure_Renamed.row = GlRow
        Cost.Visible = False

        Structure_Renamed.col = 3

    End Sub

    ''' <summary>
    ''' Writes the CoSt1 choice into column 4 of row GlRow in Basin and honours the FLG1 skip. There
    ''' is no DWG prompt, and the list is not hidden here.
    ''' </summary>
    Private Sub CoSt1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CoSt1.SelectedIndexChanged
        If FLG1 = 1 Then
            FLG1 = 0
            Exit Sub
        End If

        Basin.col = 4
        Basin.row = GlRow
        Basin.Text = CoSt1.Text

        Basin.row = GlRow

    End Sub

    ''' <summary>
    ''' ROADS.SenderOfCross picks the target grid: 1 for Structure_Renamed and 2 for Sender11; any
    ''' other value does nothing. Sender1 is typed Object, so .Col and .SetFocus are resolved late.
    ''' On Error GoTo L0 ends the handler on any failure.
    ''' </summary>
    Private Sub CostT_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CostT.SelectedIndexChanged
        Dim Sender1 As Object = Structure_Renamed

        On Error GoTo L0

        Select Case ROADS.SenderOfCross
            Case 1
                With Sender1
                    If FLG1 = 1 Then : FLG1 = 0 : Exit Sub : End If

                    .Col = 4
                    Structure_Renamed.row = GlRow

                    .Text = CostT.Text

                    .SetFocus()
                    DontSort = False
                    CostT.Visible = False
                End With
            Case 2
                With Sender11
                    If FLG1 = 1 Then : FLG1 = 0 : Exit Sub : End If

                    .Col = 4
                    .row = GlRow
                    ' Row 41 accepts only entries whose text starts with 6; any other entry is
                    ' cleared.
                    If GlRow = 41 Then
                        If VB.Left(CostT.Text, 1) = 6 Then
                            .Text = CostT.Text
                        Else
                            .Text = ""
                        End If
                    Else
                        .Text = CostT.Text
                    End If

                    If VB.Left(CostT.Text, 1) = 6 Then

                        If IsNothing(eworks.LastFileName) Then
                            eworks.LastFileName = ""
                        End If


                        OpenFileDialog1.FileName = ""
                        OpenFileDialog1.Title = "Import DWG"
                        OpenFileDialog1.Filter = "DWG (*.dwg)|*.DWG"
                        OpenFileDialog1.FilterIndex = 1
                        OpenFileDialog1.InitialDirectory = eworks.LastDirect
                        OpenFileDialog1.ShowDialog()
                        If ROADS.Can5 = True Then Exit Sub

                        Sender11.Col = 5

                        Sender11.Text = (OpenFileDialog1.FileName)
                        eworks.LastFileName = (OpenFileDialog1.FileName)
                        ' LastDirect becomes the chosen file name with GetDir(name) + 1 characters
                        ' cut from the end, and the next prompt starts there.
                        If eworks.LastFileName <> "" Then eworks.LastDirect = Microsoft.VisualBasic.Left(eworks.LastFileName, Len(eworks.LastFileName) - GetDir(eworks.LastFileName) - 1)

                    Else
                        ' Choices that don't start with 6 clear CostT.Text.
                        CostT.Text = ""

                    End If

                    DontSort = False
                    CostT.Visible = False
                End With
        End Select
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Sends Enter and Escape from CostT to the grid picked by ROADS.SenderOfCross. Enter moves the
    ''' row back to GlRow; Escape hides CostT and gives focus back to the grid.
    ''' </summary>
    Private Sub CostT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CostT.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Sender1 As Object = Structure_Renamed
        Select Case ROADS.SenderOfCross
            Case 1
                With Sender1
                    Select Case KeyAscii
                        Case System.Windows.Forms.Keys.Enter
                            .row = GlRow
                        Case System.Windows.Forms.Keys.Escape
                            CostT.Visible = False
                            .SetFocus()
                    End Select
                End With
            Case 2
                With Sender11
                    Select Case KeyAscii
                        Case System.Windows.Forms.Keys.Enter
                            .row = GlRow
                        Case System.Windows.Forms.Keys.Escape
                            CostT.Visible = False
                            .SetFocus()
                    End Select
                End With
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to FillLeft1. Any other key marks the section changed, whether or not it
    ''' edits the text.
    ''' </summary>
    Private Sub CutLeft1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CutLeft1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            FillLeft1.Focus()
        Else


            ROADS.FLAG10 = True

            ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' eventArgs.Button divided by &amp;H100000 gives 1 for the left button and 2 for the right. A
    ''' right click clears ROADS.Tab1 and passes this slope box to ROADS.SendForAllSlop.
    ''' </summary>
    Private Sub CutLeft1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CutLeft1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            ROADS.Tab1 = ""
            ROADS.SendForAllSlop(CutLeft1)
        End If
    End Sub

    ''' <summary>
    ''' Works like CutLeft1_KeyPress, except that Enter moves to FillLeft2.
    ''' </summary>
    Private Sub CutLeft2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CutLeft2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            FillLeft2.Focus()
        Else


            ROADS.FLAG10 = True

            ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A right click passes CutLeft2 to ROADS.SendForAllSlop, as for CutLeft1.
    ''' </summary>
    Private Sub CutLeft2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CutLeft2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            ROADS.Tab1 = ""
            ROADS.SendForAllSlop(CutLeft2)
        End If
    End Sub

    ''' <summary>
    ''' Works like CutLeft1_KeyPress, except that Enter moves to FillRight1.
    ''' </summary>
    Private Sub CutRight1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CutRight1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            FillRight1.Focus()
        Else


            ROADS.FLAG10 = True

            ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class

' Handles events for a road cross-section form: a drawing control (Pic) for zooming and an
' offset/elevation readout, several editable grids, a set of cut/fill text boxes and the
' TypicalList grid of typical sections. The editable grids treat row 41 as a divider between an
' upper block (rows 1–40) and a lower block (rows 42 onward). Enter or Delete in column 0 inserts
' or removes a blank row inside a block so the block keeps its length. Column 4 is edited through
' a floating combo (Cost or CostT) placed over the cell, and the form fields DontSort, FLG1 and
' GlRow pass state between these handlers. Clicking TypicalList reloads TpDes and TpStruc from the
' "Tbasin1" and "Tstructure1" tables; entering it saves pending data first and then replays that
' click.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports GeneralParameters
Imports SDFGrid
Imports ExtensionsUI

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no Handles clause, so it runs only when other code calls it; it passes the new scroll
    ''' position straight to the drawing control.
    ''' </summary>
    Private Sub HScroll1_Change(ByVal newScrollValue As Integer)
        Pic.HorizontalScroll(newScrollValue)
    End Sub
    Private Sub Pic_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic.Leave
        ' Stores the drawing's current zoom window in Left1, top1, Right1 and bottom1, so whatever
        ' reads those fields sees the view as it was when focus left the drawing.
        Pic.GetCurrentZoom(Left1, top1, Right1, bottom1)
    End Sub

    Private Sub pic_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseDownEvent) Handles Pic.MouseDownEvent
        Try
            ' Zooms around the clicked point, with the button choosing the zoom behaviour; any
            ' exception is swallowed, so a failed zoom just leaves the view unchanged.
            Pic.OnTheSpotZoom(eventArgs.x, eventArgs.y, eventArgs.Button)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Pic_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseMoveEvent) Handles Pic.MouseMoveEvent
        Try
            ' Converts the mouse pixel position to drawing units and adds ROADS.Gmin to Y, so the
            ' drawing's Y origin is that minimum elevation; e.g. a drawing Y of 2.5 with Gmin 100
            ' shows "Elevation: 102.5". On an error the previous text stays.
            Me.CoordCross.Text = "Offset: " & makestring(Pic.IntToRealX(eventArgs.x), False) & ", Elevation: " & makestring(Pic.IntToRealY(eventArgs.y) + ROADS.Gmin, False)
        Catch EX As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only Enter (13) changes anything: it moves from column 1 to column 2, and from column 2 back
    ''' to column 1 of the next row. In column 0 it inserts a blank row. Redraw is off while this
    ''' runs and is turned back on at each exit.
    ''' </summary>
    Public Sub Exist_KeyPressEvent(ByVal sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Exist.KeyPressEvent
        Dim ROW2 As Short
        Dim row1 As Short
        With Exist
            .Redraw = False
            Select Case e.KeyAscii
                Case 13
                    row1 = .Row
                    If .Col = 2 Then
                        .Col = 1
                        If .Row < .Rows - 1 Then
                            .Row = .Row + 1
                            ' Scrolls one row when the new row lands seven rows below the top;
                            ' e.g. TopRow 10 with the cursor moving to 17 gives TopRow 11.
                            If .TopRow = .Row - 7 Then .TopRow = .TopRow + 1
                        End If
                        .Redraw = True
                        Exit Sub
                    End If

                    If .Col = 1 Then
                        .Col = 2
                    ElseIf .Col = 0 Then
                        'ADD OR DELETE
                        If .Row <= 40 Then
                            ' Upper block: removing row 1 and then inserting a blank at the
                            ' current row moves rows 2..n up by one and puts the blank at n. E.g.
                            ' on row 5, old rows 2–5 become 1–4, row 5 is empty and row 6 stays
                            ' put. The content of row 1 is dropped, so the block stays the same
                            ' length.
                            ROW2 = .Row
                            .RemoveItem(1)
                            .AddItem("", ROW2)
                            ROADS.Fillnums()
                        ElseIf .Row >= 42 Then
                            ' Lower block: removing row 81 and inserting a blank at the current
                            ' row pushes the rows below the cursor down by one, and the last lower
                            ' row is discarded. Row 41 falls into neither branch and is never
                            ' changed here.
                            ROW2 = .Row
                            .RemoveItem(81)
                            .AddItem("", ROW2)
                            ROADS.Fillnums()
                        End If
                    End If
                    ' Puts the cursor back on the row it was on, since the remove and insert calls
                    ' shift rows around it.
                    .Row = row1
            End Select
            .Redraw = True
        End With
    End Sub
    Private Sub Structure_Renamed_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.Leave
        ' DontSort is set while the column-4 combo is open, so leaving the grid to use that combo
        ' does not re-sort the rows beneath it.
        If DontSort = True Then Exit Sub
        Dim rr As Short
        rr = Me.Structure_Renamed.Row
        Me.Structure_Renamed.Redraw = False
        ' Sorting can reorder the rows, so the restored row index points to whatever row now sits
        ' at the same position.
        ROADS.SORTMAIN(Me.Structure_Renamed)
        Me.Structure_Renamed.Row = rr
        Me.Structure_Renamed.Redraw = True
    End Sub

    Private Sub Structure_Renamed_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.mnuSendto
        ROADS.SendForAll(Me.Structure_Renamed)
    End Sub

    Private Sub Structure_Renamed_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.RowColChange
        ' GlRow records the active row for the combo handlers, which write back to that row.
        GlRow = Structure_Renamed.Row

        ' GetAsyncKeyState returns a negative value while a key is held down, so only arrow-key
        ' navigation into column 4 hides the combos; a mouse click does not.
        If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And Structure_Renamed.Col = 4 Then
            Cost.Visible = False
            Strlay.Visible = False
        End If

        ' Row 41, the divider, never gets a combo.
        If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And Structure_Renamed.Col = 4 And Structure_Renamed.Row <> 41 Then
            DontSort = True
            If Structure_Renamed.Col = 4 Then
                Cost.Top = Structure_Renamed.Top + Structure_Renamed.CellTop
                ' FLG1 is 1 only while the selection is set from code and is reset right after,
                ' which marks that change as programmatic.
                FLG1 = 1
                ' The cell's first character is read as the list index; e.g. "3 Asphalt" selects
                ' item 3. An empty cell leaves the selection as it is.
                If Structure_Renamed.Text <> "" Then Cost.SelectedIndex = CInt(MyCsng(VB.Left(Structure_Renamed.Text, 1)))
                FLG1 = 0
                ' The combo's left edge moves left by a quarter of its old width, and its width
                ' grows by that same quarter plus the cell width, so its right edge lines up with
                ' the cell's right edge. These values are used without the twips-to-pixels scaling
                ' the double-click handlers apply.
                Cost.Left = Structure_Renamed.Left + Structure_Renamed.CellLeft - Cost.Width / 4
                Cost.Width = CInt(Structure_Renamed.CellWidth + Cost.Width / 4)
                Cost.BringToFront()
            End If
        End If
    End Sub
    Public Sub QuickSectionsView()

        On Error GoTo L0

        ' The dialog opens only when SectionsList has more than three rows; any error is cleared
        ' silently.
        If SectionsList.Rows > 3 Then My.Forms.RoadQuickSections.ShowDialog()


        Exit Sub
L0: Err.Clear()
    End Sub

    ''' <summary>
    ''' Fetches the sections for ROADS.Globalvalue and stops with a message when there are none or
    ''' when no sub layers exist. It then shows RoadSend, asks for confirmation, gathers the chosen
    ''' structure codes from ROADS.ROWS2 and passes them with ROADS.ROWS8 to
    ''' UpdateDesignGLSubStructure. Errors jump to L0 and are cleared without any message.
    ''' </summary>
    Public Sub UpdateDesignByStructureSublayers()
        'Sub Layers GL Table Data
        On Error GoTo L0
        Dim i As Object
        Dim colarray3() As Single
        Dim Count As Short
        Dim SectName() As String
        Dim StructureCodeSublayerColArray() As String
        Dim StructureCodeSublayerCount As Short

        Dim ff As Boolean
        ROADS.SectArray(ROADS.Globalvalue, SectName, colarray3, Count, ff)
        If Count = 0 Then
            MsgBox("There are no sections in the list!", , AppVerName)
            Exit Sub
        End If

        Dim bExist As Boolean = RoadEarthworks.SubLAyersExist(ROADS.Globalvalue, Count, colarray3)

        If Not bExist Then
            MsgBox("Sub layers were not found", , AppVerName)
            Exit Sub
        End If
        Dim frmS As New RoadSend
        frmS.ShowDialog()
        ' ROADS.NoCancel is False when the RoadSend dialog was cancelled, and in that case nothing
        ' is updated.
        If Not ROADS.NoCancel Then Exit Sub

        Dim msg1 As Short = MsgBox("About to update all Design G.L. data of selected sections!", MsgBoxStyle.OkCancel, AppVerName)
        If msg1 = MsgBoxResult.Cancel Then Exit Sub

        ' Only non-empty entries of ROWS2 are copied, starting from index 1, into a 1-based array
        ' whose slot 0 stays unused; e.g. {"", "A", "", "B"} gives (1)="A" and (2)="B". When every
        ' entry is empty the array is never allocated.
        For i = 1 To UBound(ROADS.ROWS2)
            If ROADS.ROWS2(i) <> "" Then
                StructureCodeSublayerCount += 1
                ReDim Preserve StructureCodeSublayerColArray(StructureCodeSublayerCount)
                StructureCodeSublayerColArray(StructureCodeSublayerCount) = ROADS.ROWS2(i)
            End If
        Next i
        ROADS.UpdateDesignGLSubStructure(ROADS.Globalvalue, UBound(ROADS.ROWS8), ROADS.ROWS8, StructureCodeSublayerColArray)

        Exit Sub
L0: Err.Clear()
    End Sub
    Private Sub TpDes_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpDes.ClickEvent
        Dim a As Object
        With Me.TpDes
            If .Row <> 0 Then
                a = True
            Else
                a = False
            End If
            ' When the column-4 code starts with 5 or 6, the tooltip shows the same row's column-5
            ' text. The column is switched only long enough to read that text and is then set back
            ' to 4.
            If (VB.Left(.Text, 1) = "5" Or VB.Left(.Text, 1) = "6") And .Col = 4 Then
                .Col = 5
                ToolTip1.SetToolTip(TpDes, .Text)
                .Col = 4
            Else
                ToolTip1.SetToolTip(TpDes, "")
            End If
        End With
    End Sub
    Private Sub TpDes_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpDes.DblClick
        ' Sender11 records which grid owns CostT, so code that handles the combo's choice knows
        ' where to write it.
        Sender11 = TpDes
        Dim ScaleX1 As Single
        Try
            If Me.TpDes.Col = 4 Then
                ' 1440 twips per inch divided by the DPI gives twips per pixel; e.g. at 96 DPI
                ' that is 15, so a CellTop of 300 twips places the combo 20 pixels below the
                ' grid's top. The -3 and -19 pixel offsets trim the combo to fit inside the cell.
                ScaleX1 = 1440 / Me.TpDes.DeviceDpi
                GlRow = TpDes.Row
                CostT.Visible = True
                DontSort = True
                CostT.Top = CInt(TpDes.Top + TpDes.CellTop / ScaleX1 - 3)
                CostT.Left = CInt(TpDes.Left + TpDes.CellLeft / ScaleX1)
                CostT.SelectedIndex = CInt(MyCsng(VB.Left(TpDes.Text, 1)))
                CostT.Width = CInt(TpDes.CellWidth / ScaleX1 - 19)

                CostT.Visible = True
                ' Moving the grid to column 1 takes it off column 4 while the combo sits over that
                ' cell.
                TpDes.Col = 1

                CostT.BringToFront()
            Else
                ' Double-clicking any other column closes the combo and clears DontSort, so
                ' sorting when focus leaves works again. Exceptions such as a non-numeric code are
                ' swallowed.
                Me.TpDes.Focus()
                FLG1 = 1
                CostT.Visible = False 'Hide Combo
                DontSort = False
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub TpDes_KeyDownEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles TpDes.KeyDownEvent
        Dim ROW2 As Short
        Dim row1 As Short
        Select Case e.KeyCode
            ' Delete in column 0 removes the current row and adds a blank row inside the same
            ' block: at row 1 for the upper block, at row 80 for the lower block. E.g. deleting
            ' row 10 moves rows 1–9 down to 2–10 and leaves row 1 empty. Row 41 is cleared
            ' instead, with its id set back to "0". In any other column Delete clears only that
            ' cell.
            Case Keys.Delete

                With TpDes
                    .Redraw = False
                    row1 = .Row
                    If .Col = 0 Then 'id
                        If .Row <= 40 Then
                            ROW2 = .Row
                            .RemoveItem(ROW2)
                            .AddItem("", 1)
                            FillNums1()
                        ElseIf .Row >= 42 Then
                            ROW2 = .Row
                            .RemoveItem(ROW2)
                            .AddItem("", 80)
                            FillNums1()
                        ElseIf .Row = 41 Then
                            For i As Integer = 1 To .Cols - 1
                                .set_TextMatrix(41, i, "")
                            Next
                            .set_TextMatrix(41, 0, "0")
                        End If
                    Else
                        .Text = ""
                    End If
                    .Row = row1
                    .Redraw = True
                End With
        End Select
    End Sub
    Private Sub TpDes_KeyPressEvent(ByVal sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles TpDes.KeyPressEvent
        Dim ROW2 As Short
        Dim row1 As Short
        With TpDes
            .Redraw = False
            ' tpdeskey records that a key went through this grid.
            tpdeskey = True
            Select Case e.KeyAscii
                Case 13
                    row1 = .Row
                    If .Col = 3 Then
                        .Col = 1
                        ' Enter in column 3 returns to column 1 and steps toward the divider: up
                        ' in the upper block, down in the lower block. It does not move off row 1
                        ' or off the last row, and TopRow scrolls by one when the cursor leaves
                        ' the visible window.
                        If .Row < .Rows - 1 And .Row > 1 Then
                            If .Row < 41 Then
                                .Row = .Row - 1
                                If .TopRow = .Row + 1 Then .TopRow = .TopRow - 1
                            Else
                                .Row = .Row + 1
                                If .TopRow = .Row - 7 Then .TopRow = .TopRow + 1
                            End If
                        End If
                        .Redraw = True
                        Exit Sub
                    End If

                    If .Col = 2 Then
                        .Col = 3
                    ElseIf .Col = 1 Then
                        .Col = 2
                    ElseIf .Col = 0 Then
                        'ADD OR DELETE
                        If .Row <= 40 Then
                            ROW2 = .Row
                            ' Same insertion as in the Exist grid: the upper block drops row 1 and
                            ' the lower block drops row 81, and the blank row goes in at the
                            ' cursor.
                            .RemoveItem(1)
                            .AddItem("", ROW2)
                            FillNums1()
                        ElseIf .Row >= 42 Then
                            ROW2 = .Row
                            .RemoveItem(81)
                            .AddItem("", ROW2)
                            FillNums1()
                        End If
                    ElseIf .Col = 4 Then
                        ' GlRow is restored as the active row before CostT is placed over the
                        ' column-4 cell, using the same twips-to-pixels scaling as the
                        ' double-click handler.
                        .Row = GlRow
                        CostT.Visible = True
                        DontSort = True
                        CostT.Top = CInt(.Top + .CellTop / (1440 / .DeviceDpi) - 3)
                        CostT.Left = CInt(.Left + .CellLeft / (1440 / .DeviceDpi))
                        CostT.Width = CInt(.CellWidth / (1440 / .DeviceDpi) - 19)
                        ' Queues a Tab keystroke for whichever control has focus when it is
                        ' processed.
                        SendKeys.Send("{Tab}")
                        CostT.BringToFront()

                    End If

                    ' The row is set back to the one saved at the start, even after the column-4
                    ' branch moved it to GlRow.
                    .Row = row1
                Case 27
                    CostT.Visible = False
                    .Focus()

                Case 8
                    ' FLAG5 marks the cell as edited; backspace sets it whatever column is active.
                    FLAG5 = True
                Case Else
                    If .Col <> 0 Then
                        ' Codes 45 to 57 cover '-', '.', '/' and the digits 0–9, so only
                        ' numeric-style typing outside the id column sets FLAG5.
                        If e.KeyAscii >= 45 And e.KeyAscii <= 57 Then FLAG5 = True
                    End If
            End Select
            .Redraw = True
        End With
    End Sub
    ''' <summary>
    ''' Same arrow-key combo handling as Structure_Renamed, using CostT. Unlike that handler, it
    ''' reads the code without first checking whether the cell is empty.
    ''' </summary>
    Private Sub TpDes_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpDes.RowColChange
        With TpDes
            GlRow = TpDes.Row
            If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And .Col = 4 Then
                CostT.Visible = False
            End If
            If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And .Col = 4 And .Row <> 41 Then
                DontSort = True
                If .Col = 4 Then
                    CostT.Top = .Top + .CellTop
                    FLG1 = 1
                    CostT.SelectedIndex = CInt(MyCsng(VB.Left(.Text, 1)))
                    FLG1 = 0
                    CostT.Left = .Left + .CellLeft - CostT.Width / 4
                    CostT.Width = .CellWidth + CostT.Width / 4
                    CostT.BringToFront()
                End If
            End If
        End With
    End Sub

    Private Sub TpStruc_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpStruc.ClickEvent
        Dim a As Object
        With TpStruc
            If TpStruc.Row <> 0 Then
                a = True
            Else
                a = False
            End If
            ' Same tooltip rule as TpDes: codes starting with 5 or 6 show the column-5 text of
            ' that row.
            If (VB.Left(TpStruc.Text, 1) = "5" Or VB.Left(.Text, 1) = "6") And TpStruc.Col = 4 Then
                TpStruc.Col = 5
                ToolTip1.SetToolTip(TpStruc, TpStruc.Text)
                TpStruc.Col = 4
            Else
                ToolTip1.SetToolTip(TpStruc, "")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Column 4 opens CostT as in TpDes, but it does not set DontSort and does not trim the width.
    ''' Column 8 opens cmbLayersName over the cell instead and hides Cost. Any other column hides
    ''' the layer combo and clears DontSort.
    ''' </summary>
    Private Sub TpStruc_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpStruc.DblClick
        Dim ScaleX1 As Single
        Sender11 = TpStruc
        Try

            ScaleX1 = 1440 / Me.TpStruc.DeviceDpi
            If Me.TpStruc.Col = 4 Then
                CostT.Visible = True
                CostT.Top = CInt(TpStruc.Top + TpStruc.CellTop / ScaleX1 - 3)
                CostT.Left = CInt(TpStruc.Left + TpStruc.CellLeft / ScaleX1)
                ' CShort of the first character selects the item, and an empty cell keeps the
                ' current selection. A non-numeric character throws, and the Catch below ignores
                ' it.
                If TpStruc.Text <> "" Then CostT.SelectedIndex = CShort(VB.Left(TpStruc.Text, 1))
                CostT.Width = CInt(TpStruc.CellWidth / ScaleX1)
                CostT.Visible = True
                CostT.BringToFront()
                TpStruc.Col = 1
            ElseIf Me.TpStruc.Col = 8 Then
                Dim Row As Short
                Row = Me.TpStruc.Row
                cmbLayersName.Top = CInt(TpStruc.Top + TpStruc.CellTop / ScaleX1 - 3)
                cmbLayersName.Left = CInt(TpStruc.Left + TpStruc.CellLeft / ScaleX1)
                cmbLayersName.Width = CInt(TpStruc.CellWidth / ScaleX1 - 19)
                cmbLayersName.Visible = True
                ' The layer combo's text is loaded from the cell only when the row differs from
                ' prevrow, so on the same row it keeps the text it already shows.
                If Row <> prevrow Then
                    If TpStruc.Text = "" Then cmbLayersName.Text = "" Else cmbLayersName.Text = TpStruc.Text
                End If
                cmbLayersName.BringToFront()
                Cost.Visible = False
                TpStruc.Col = 1

            Else
                TpStruc.Focus()
                cmbLayersName.Visible = False
                DontSort = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TpStruc_KeyDownEvent(ByVal Sender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles TpStruc.KeyDownEvent
        Dim ROW2 As Short
        Dim row1 As Short
        Select Case eventArgs.KeyCode
            ' Same Delete rules as TpDes: rows are removed and refilled within their block, row 41
            ' is cleared to id "0", and other columns clear only the cell.
            Case Keys.Delete

                With TpStruc
                    .Redraw = False
                    row1 = .Row
                    If .Col = 0 Then

                        'ADD OR DELETE
                        If .Row <= 40 Then
                            ROW2 = .Row
                            .RemoveItem(ROW2)
                            .AddItem("", 1)
                            FillNums1()
                        ElseIf .Row >= 42 Then
                            ROW2 = .Row
                            .RemoveItem(ROW2)
                            .AddItem("", 80)
                            FillNums1()
                        ElseIf .Row = 41 Then
                            For i As Integer = 1 To .Cols - 1
                                .set_TextMatrix(41, i, "")
                            Next
                            .set_TextMatrix(41, 0, "0")
                        End If
                    Else

                        .Text = ""
                    End If
                    .Row = row1
                    .Redraw = True
                End With
        End Select

    End Sub
    Private Sub TpStruc_KeyPressEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles TpStruc.KeyPressEvent
        Dim ROW2 As Short
        Dim row1 As Short
        With TpStruc
            .Redraw = False
            ' tpstruckey records that a key went through this grid.
            tpstruckey = True
            Select Case EventArgs.KeyAscii
                Case 13
                    row1 = .Row
                    ' Enter navigation and column-0 row insertion follow the same block rules as
                    ' TpDes.
                    If .Col = 3 Then
                        .Col = 1
                        If .Row < .Rows - 1 And .Row > 1 Then
                            If .Row < 41 Then
                                .Row = .Row - 1
                                If .TopRow = .Row + 1 Then .TopRow = .TopRow - 1
                            Else
                                .Row = .Row + 1
                                If .TopRow = .Row - 7 Then .TopRow = .TopRow + 1
                            End If
                        End If
                        .Redraw = True
                        Exit Sub
                    End If

                    If .Col = 2 Then
                        .Col = 3
                    ElseIf .Col = 1 Then
                        .Col = 2
                    ElseIf .Col = 0 Then
                        'ADD OR DELETE
                        If .Row <= 40 Then
                            ROW2 = .Row
                            .RemoveItem(1)
                            .AddItem("", ROW2)
                            FillNums1()
                        ElseIf .Row >= 42 Then
                            ROW2 = .Row
                            .RemoveItem(81)
                            .AddItem("", ROW2)
                            FillNums1()
                        End If
                    ' Unlike TpDes, no Tab is sent and the combo width is not reduced by 19
                    ' pixels.
                    ElseIf .Col = 4 Then
                        .Row = GlRow
                        CostT.Visible = True
                        DontSort = True
                        CostT.Top = CInt(.Top + .CellTop / (1440 / .DeviceDpi) - 3)
                        CostT.Left = CInt(.Left + .CellLeft / (1440 / .DeviceDpi))
                        CostT.Width = CInt(.CellWidth / (1440 / .DeviceDpi))
                        CostT.BringToFront()
                    End If

                    .Row = row1
                Case 27
                    CostT.Visible = False
                    .Focus()
                Case 8
                    ' Backspace removes the last character of the trimmed text, measured from the
                    ' left of the raw text; e.g. "12.5 " trims to length 4, so the result is
                    ' "12.". It has no effect in the id column or on blank cells.
                    If .Col <> 0 Then
                        If Trim(.Text) <> "" Then
                            .Text = VB.Left(.Text, Len(Trim(.Text)) - 1)
                            FLAG5 = True
                        End If
                    End If
                Case Else
                    If .Col <> 0 Then
                        If EventArgs.KeyAscii >= 45 And EventArgs.KeyAscii <= 57 Then FLAG5 = True
                    End If
            End Select
            .Redraw = True
        End With
    End Sub
    ''' <summary>
    ''' Mirrors the TpDes handler: arrow keys into column 4 hide CostT, then place it over that cell
    ''' on any row except 41.
    ''' </summary>
    Private Sub TpStruc_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpStruc.RowColChange
        With TpStruc
            GlRow = TpStruc.Row
            If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And .Col = 4 Then
                CostT.Visible = False
                CostT.Visible = False
            End If
            If (GetAsyncKeyState(Keys.Up) < 0 Or GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Right) < 0 Or GetAsyncKeyState(Keys.Left) < 0) And .Col = 4 And .Row <> 41 Then
                DontSort = True
                If .Col = 4 Then
                    CostT.Top = .Top + .CellTop
                    FLG1 = 1
                    CostT.SelectedIndex = CInt(MyCsng(VB.Left(.Text, 1)))
                    FLG1 = 0
                    CostT.Left = .Left + .CellLeft - CostT.Width / 4
                    CostT.Width = .CellWidth + CostT.Width / 4
                    CostT.BringToFront()
                Else
                    TpStruc.Col = 8
                    cmbLayersName.Top = .Top + .CellTop
                    cmbLayersName.SelectedIndex = CInt(MyCsng(VB.Left(.Text, 1)))
                    cmbLayersName.Left = .Left + .CellLeft - cmbLayersName.Width / 4
                    cmbLayersName.Width = .CellWidth + cmbLayersName.Width / 4
                    cmbLayersName.BringToFront()

                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Enter passes focus along the chain TYLCUT, TYLFIL, TYRCUT. Any other key sets FLAG10, flags
    ''' the current section as updated in the database and sets column 15 of its SectionsList row to
    ''' True.
    ''' </summary>
    Private Sub TYLCUT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYLCUT.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            TYLFIL.Focus()
        Else
            FLAG10 = True
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            Me.SectionsList.set_TextMatrix(SectionsList.Row, 15, True)

        End If
        ' The character is written back unchanged, and Handled is set only for code 0, so typed
        ' keys still reach the text box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Same rules as TYLCUT, for the second set of boxes; Enter moves to TYLFIL1.
    ''' </summary>
    Private Sub TYLCUT1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYLCUT1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            TYLFIL1.Focus()
        Else
            FLAG10 = True
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            Me.SectionsList.set_TextMatrix(SectionsList.Row, 15, True)

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves to TYRCUT; any other key marks the section as changed, as in TYLCUT.
    ''' </summary>
    Private Sub TYLFIL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYLFIL.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            TYRCUT.Focus()
        Else
            FLAG10 = True
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            Me.SectionsList.set_TextMatrix(SectionsList.Row, 15, True)

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves to TYRCUT1; any other key marks the section as changed, as in TYLCUT.
    ''' </summary>
    Private Sub TYLFIL1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYLFIL1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            TYRCUT1.Focus()
        Else
            FLAG10 = True
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            Me.SectionsList.set_TextMatrix(SectionsList.Row, 15, True)

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Loads one typical section. It reads the shared parameters, highlights and renumbers the
    ''' list, then copies the section number from column 0 and the column-11 value into the station
    ''' boxes and the form title. It saves the selected road back into the parameters and fills
    ''' TpDes from "Tbasin1" and TpStruc from "Tstructure1". Any error shows its description and
    ''' turns redraw back on.
    ''' </summary>
    Private Sub TypicalList_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.ClickEvent

        Dim myParam As New GeneralParameters.Parameters
        On Error GoTo L0
        generalParam.readparameters(myParam)

        Dim ErrFlag As Object
        Dim tblName As String
        Dim tblGrid As Object

        ROADS.PaintROW(TypicalList, 2, 0)

        Dim col22, Row4 As Short
        col22 = TypicalList.Col
        Row4 = TypicalList.Row
        TypicalList.Redraw = False
        Call ROADS.Fillnum10(TypicalList)
        ' Column 0 is selected so that .Text returns the section number; the saved column is
        ' restored at the end.
        TypicalList.Col = 0
        station3.Text = TypicalList.get_TextMatrix(TypicalList.Row, 11)
        station2.Text = TypicalList.Text
        Dim huhu As Object
        huhu = TypicalList.Text
        Me.Name2.Text = huhu
        Clear1()
        Me.Text = "Typical sections - Section's number : " & huhu
        Me.CurrentRow.Text = CType(TypicalList.Row, String)
        CurrentRoad = Roadselect1.SelectedIndex
        currentroadname = VB6.GetItemString(Roadselect1, CurrentRoad)
        myParam.currentroadname = currentroadname
        myParam.CurrentRoad1 = CurrentRoad
        generalParam.writeparameters(myParam)
        'Populate Tbasin table
        tblName = "Tbasin1"
        tblGrid = TpDes
        ROADS.FillAllTbls2(db, tblName, tblGrid)
        'Must call FillSidesTYP after table Tbasin1 is filled
        ROADS.FillSidesTYP()
        tblGrid.Redraw = True

        tblName = "Tstructure1"
        tblGrid = TpStruc
        ROADS.FillAllTbls2(db, tblName, tblGrid)
        ' ShowTypical and FILLcODE run only after both grids have been filled.
        ShowTypical()
        FILLcODE()

        tblGrid.Redraw = True

        TypicalList.Col = col22
        TypicalList.Row = Row4
        TypicalList.Redraw = True

        Exit Sub
L0:
        ErrFlag = 0
        ' Redraw is turned back on so the list does not stay frozen after a failure.
        TypicalList.Redraw = True
        MsgBox(Err.Description, , AppVerName)

    End Sub

    Private Sub TypicalList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.Enter
        Dim n1 As Short = TypicalList.Row

        ' Pending typical-section data is saved through UpdateDBTPSections, writetoDB2 and
        ' UpdateDBTPSections again before anything is reloaded.
        UpdateDBTPSections()
        writetoDB2()
        UpdateDBTPSections()

        TypicalList.Row = n1

        ' Replaying the click reloads both grids for the restored row, so they match what was just
        ' saved.
        TypicalList_ClickEvent(TypicalList, New System.EventArgs())

        TypicalList.Col = 1


    End Sub

End Class

' Handles keyboard and context-menu events for the grids on this vertical-alignment form. Across
' Design, Design1, AlternativeDes, sdflexWallData, sdflexExist and Utilities, the handlers clear,
' remove or insert rows and call Fillnum10 after each structural change. They also set shared
' change flags such as flagChange, FlagChange3, FLAG5, FLAG10 and Insert5. The Design and Design1
' delete paths then run a fixed tail: restore the cursor row, reset Modebox to 0, call LastVal and
' Modebox_SelectedIndexChanged, and keep a blank bottom row. After that they run Fillnum10 again,
' recompute slopes unless the edit was in column 3, and refresh the picture on
' VerticalAlignmentPic. Redraw is switched off around these cursor-heavy edits and back on at the
' end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports log4net
Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any mouse-down on Design1 calls ROADS.Arranget with mode 1 and option 0 for Longtdu's Topo1
    ''' and Design1. This is the same pair the Activated handler arranges when Ta1 is 1 or 2.
    ''' </summary>
    Private Sub Design1_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Design1.MouseDownEvent
        Dim gridMode, gridOption As Short
        gridMode = 1
        gridOption = 0
        ROADS.Arranget(gridMode, gridOption, Longtdu.Topo1, Longtdu.Design1)
    End Sub

    ''' <summary>
    ''' Delete clears or removes rows in Design, while Backspace and typed keys only set change
    ''' flags. Any error jumps to the empty L0 label, so the handler just returns.
    ''' </summary>
    Private Sub Design_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Design.KeyDownEvent

        On Error GoTo L0

        Dim cell As String
        Dim cr As Short
        Dim cc As Short


        ' The starting cell is saved because the delete logic moves row and col many times, and
        ' the cursor is put back on this cell at the end.
        cr = Design.row
        cc = Design.col
        Select Case EventArgs.KeyCode
            Case SDFGrid.KeyDownConstants.vbKeyDelete
                ' Redraw stays off through the cell-by-cell clearing below and is switched back on
                ' at the end of the Delete branch.
                Design.Redraw = False
                FlagChange3 = 1
                flagChange = True
                cell = Design.Text
                ' Row 1 is the first row this code treats as data. When it is the only row after
                ' row 0 (Rows = 2), it is cleared instead of removed, so the grid keeps one data
                ' row.
                If Design.row = 1 Then
                    If Design.Rows > 2 Then
                        ' Column 0 acts as the row selector: Delete there removes the whole row,
                        ' while in any other column it empties only the current cell.
                        If Design.col = 0 Then
                            Design.RemoveItem(Design.row)
                            Fillnum10(Design)
                        Else
                            Design.Text = ""
                        End If
                    Else
                        ' With a single data row, a column-0 delete blanks columns 1, 2, 3, 4 and
                        ' 6 of row 1 and leaves column 5 as it was.
                        If Design.col = 0 Then
                            Design.col = 1
                            Design.Text = ""
                            Design.col = 2
                            Design.row = 1
                            Design.Text = ""
                            Design.col = 3
                            Design.Text = ""
                            Design.col = 4
                            Design.Text = ""
                            Design.col = 6
                            Design.Text = ""
                        Else
                            Design.Text = ""
                            ' Emptying column 4 also empties column 6 of the same row before the
                            ' cursor returns to column 4. The Backspace and typed-key branches
                            ' keep the same pairing.
                            If Design.col = 4 Then
                                Design.col = 6
                                Design.Text = ""
                                Design.col = 4
                            End If
                        End If
                    End If
                Else
                    ' The last row is cleared, never removed. If its column 1 holds text, an empty
                    ' row is first inserted at index Rows - 1 before the clearing steps run.
                    If Design.row = Design.Rows - 1 Then
                        If Design.get_TextMatrix(Design.Rows - 1, 1) <> "" Then
                            Design.AddItem("", Design.Rows - 1)
                        End If
                        If Design.col = 0 Then
                            Design.col = 1
                            Design.Text = ""
                            Design.col = 2
                            Design.Text = ""
                            Design.col = 3
                            Design.Text = ""
                            Design.col = 4
                            Design.Text = ""
                            Design.col = 6
                            Design.Text = ""
                        Else
                            Design.Text = ""
                            If Design.col = 4 Then
                                Design.col = 6
                                Design.Text = ""
                                Design.col = 4
                            End If
                        End If
                    Else
                        ' A row between the first and the last is removed from column 0, or has
                        ' just its cell cleared from other columns, and LastVal runs straight
                        ' after.
                        If Design.col = 0 Then
                            Design.RemoveItem(Design.row)
                            Fillnum10(Design)
                        Else
                            Design.Text = ""
                            If Design.col = 4 Then
                                Design.col = 6
                                Design.Text = ""
                                Design.col = 4
                            End If
                        End If
                        LastVal()
                    End If
                End If
                ' The cursor goes back to its original row and Modebox to index 0. Then LastVal
                ' and the Modebox change handler are called directly, so the profile is rebuilt
                ' from the edited table.
                Design.row = cr
                Modebox.SelectedIndex = 0

                LastVal()
                Modebox_SelectedIndexChanged(Modebox, New System.EventArgs())
                ' Because Modebox was just set to 0, this picks ZoomFunction 1 unless
                ' Modebox_SelectedIndexChanged changed the selection.
                If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then
                    VerticalAlignmentPic.Pic.ZoomFunction = 4
                Else
                    VerticalAlignmentPic.Pic.ZoomFunction = 1
                End If
                ' While Insert5 is False, the last row is checked in whatever column the cursor is
                ' in. If that cell has text, an empty row is appended so the table keeps a blank
                ' row at the bottom.
                If Not Insert5 Then
                    Design.row = Design.Rows - 1
                    If Design.Text <> "" Then
                        Design.AddItem("")
                    End If
                Else
                End If
                ' Fillnum10 runs again to cover a row that may just have been appended. Modebox
                ' and ZoomFunction are then reset once more and Exchange is cleared.
                Design.col = 1
                Fillnum10(Design)
                Modebox.SelectedIndex = 0
                VerticalAlignmentPic.Pic.ZoomFunction = 1
                Exchange = False
                Design.col = 1
                Design.row = 1
                ' Slopes for the whole table are recomputed with the cursor parked at row 1,
                ' column 1. This is skipped when the edit was in column 3, the column whose Enter
                ' handling calls updatebyslopeLong instead.
                If cc <> 3 Then
                    updateallslopesLong(Design)
                End If
                ' Insert5 is cleared here, so the next delete runs the trailing-blank-row check
                ' again.
                Insert5 = False
                Design.row = cr
                Design.col = cc
                Design.Redraw = True
            ' Backspace marks the table changed and, in column 4, also empties column 6 of the
            ' row. FLAG5 is set whatever the column.
            Case SDFGrid.KeyDownConstants.vbKeyBack
                flagChange = True
                FlagChange3 = 1
                If Design.col = 4 Then
                    Design.col = 6
                    Design.Text = ""
                    Design.col = 4
                End If
                FLAG5 = True
            ' A typed key marks the table changed only when it lands in column 2 or 4. Keys in other
            ' columns set no flags here.
            Case 45 To 57, 65 To 95, 96 To 122, 37
                If cc = 2 Or cc = 4 Then
                    flagChange = True
                    ' Unlike the Delete path, this writes column 6 through TextMatrix, so the
                    ' cursor never leaves column 4.
                    If Design.col = 4 Then Design.set_TextMatrix(Design.row, 6, "")
                    FlagChange3 = 1
                    FLAG5 = True
                End If
        End Select
        Lastx1 = -5000.55
        Lasty1 = -5000.55
        If Lastx1 <> -5000.55 Then
            VerticalAlignmentPic.Pic.ZoomInitiate(Lastx1, Lasty1)
        End If
        ' Every key that reaches this point, including keys matched by no case above, resets the
        ' picture to ZoomFunction 1 and refreshes it.
        VerticalAlignmentPic.Pic.ZoomFunction = 1
        VerticalAlignmentPic.Pic.Refresh("strErr")
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Enter moves the cursor across columns 1, 2, 3 and 4, then to column 1 of the next row,
    ''' recomputing slopes on the way. Enter in column 0 inserts a row.
    ''' </summary>
    Private Sub Design_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Design.KeyPressEvent

        On Error GoTo L0


        Dim cr As Short
        Dim intKeyascii As Short

        cr = Design.row
        intKeyascii = e.KeyAscii
        If intKeyascii = SDFGrid.KeyPressConstants.vbKeyReturn Then
            ' Only Enter in columns 1 to 3 sets FlagChange3 to 1. Column 4 moves on without
            ' marking a change.
            If Design.col > 0 And Design.col < 4 Then
                FlagChange3 = 1
            End If
            ' From column 0 on the last row, an empty row is appended and the cursor steps onto
            ' it. On any other row an empty row is inserted at the current index. In both cases
            ' the cursor lands in column 1.
            If Design.col = 0 Then
                Design.col = 1
                If Design.row = Design.Rows - 1 Then
                    Design.AddItem("")
                    Design.row = Design.row + 1
                    Fillnum10(Design)
                Else
                    Design.AddItem("", Design.row)
                    Fillnum10(Design)
                End If
            Else
                ' Column 4 ends a row, so the cursor goes to column 1 of the next row. On the last
                ' row it stays where it is.
                If Design.col = 4 Then
                    Design.col = 1
                    If Design.row <> Design.Rows - 1 Then
                        Design.row = Design.row + 1
                    End If
                Else
                    ' updatebyslopeLong can move the cursor, so the row is kept in the shared yy
                    ' and restored afterwards. For example, Enter at row 7, column 3 ends at row
                    ' 7, column 4.
                    If Design.col = 3 Then
                        yy = Design.row
                        updatebyslopeLong(Design)
                        Design.row = CDbl(yy)
                        Design.col = 4
                    Else
                        ' Column 2 recomputes every slope, puts the row back from yy and moves the
                        ' cursor to column 3.
                        If Design.col = 2 Then
                            yy = Design.row
                            updateallslopesLong(Design)
                            Design.row = CDbl(yy)
                            Design.col = 3
                        Else
                            If Design.col = 1 Then
                                Design.col = 2
                            Else
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            ' For a row strictly between 1 and the last, TopRow moves down one when it exceeds
            ' |row - 5|. For row 8 with TopRow 4, |8 - 5| = 3 and 4 > 3, so TopRow becomes 5. For
            ' row 3 with TopRow 3, |3 - 5| = 2, so TopRow becomes 4.
            With Design
                If .row < .Rows - 1 And .row > 1 Then
                    If .TopRow > Math.Abs(.row - 5) Then .TopRow = .TopRow + 1
                End If
            End With
        End If
        Exit Sub

L0:
    End Sub

    ''' <summary>
    ''' On activation the handler sets the Modebox font and runs the resize handler. It then
    ''' arranges the grids according to Ta1 and lays out the controls one of two ways depending on
    ''' AcadVersion.
    ''' </summary>
    Private Sub longtduA_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Modebox.Font = VB6.FontChangeName(Modebox.Font, "MS Sans Serif")
        longtduA_Resize(Me, New System.EventArgs())
        Dim arrangeMode As Short
        ' Ta1 chooses the mode and grid pair: 0 gives mode 0 with Topo and Design, 1 or 2 gives
        ' mode 1 with Topo1 and Design1, and 3 gives mode 3 with Topo and Utilities. Any other Ta1
        ' leaves arrangeMode at 0.
        Select Case Ta1
            Case 0
                arrangeMode = 0
                ROADS.Arranget(arrangeMode, 0, Longtdu.Topo, Longtdu.Design)
            Case 1, 2
                arrangeMode = 1
                ROADS.Arranget(arrangeMode, 0, Longtdu.Topo1, Longtdu.Design1)
            Case 3
                arrangeMode = 3
                ROADS.Arranget(arrangeMode, 0, Longtdu.Topo, Longtdu.Utilities)
        End Select


        ' Whatever Ta1 was, Arranget is then also called for Topo and Design using the mode chosen
        ' above.
        ROADS.Arranget(arrangeMode, 0, Longtdu.Topo, Longtdu.Design)
        Label2.Left = Design.Left
        Label1.Left = Topo.Left

        ' Bframe is right-aligned to Design using Design's position before the branch below moves
        ' Design.
        Bframe.Left = (Design.Left + Design.Width) - Bframe.Width

        ' With AcadVersion set, Modebox is hidden and toolbar items 1 and 4 are shown. Design is
        ' placed 3 pixels past Buttons2's right edge, and AlternativeDes sits exactly at that
        ' edge.
        If AcadVersion Then
            Modebox.Visible = False
            ToolbarDES.Items(1).Visible = True
            ToolbarDES.Items(4).Visible = True
            Design.Left = Buttons2.Left + Buttons2.Width + 3
            AlternativeDes.Left = Buttons2.Left + Buttons2.Width
            Design1.Left = Design.Left
            Utilities.Left = Design.Left
            Bframe.Visible = True
        Else

            ToolbarDES.Items(0).Visible = False
            ToolbarDES.Items(1).Visible = False

            Design.Left = Buttons2.Left + Modebox.Width
            AlternativeDes.Left = Buttons2.Left + Modebox.Width
            Design1.Left = Buttons2.Left + Modebox.Width
            Utilities.Left = Design.Left
            Buttons1.Top = Topo.Top - 1
            Buttons2.Top = Modebox.Top + Modebox.Height + 8
            Bframe.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' When the form gets focus, it hands focus to okbutton on RoadsVAList. Any error drops to L0
    ''' and is ignored.
    ''' </summary>
    Private Sub longtduA_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        On Error GoTo L0

        RoadsVAList.okbutton.Focus()
        Exit Sub
L0:
        Dim X As Object
        X = 0
    End Sub

    ''' <summary>
    ''' When the cursor is in column 4 and that cell starts with "5" or "6", the text of column 5 in
    ''' the same row is set as sdflexBasin's tooltip. In every other case the tooltip is cleared.
    ''' </summary>
    Private Sub sdflexBasin_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles sdflexBasin.KeyDownEvent
        Dim hasRow
        If sdflexBasin.row Then hasRow = True Else hasRow = False
        If (VB.Left(sdflexBasin.Text, 1) = "5" Or VB.Left(sdflexBasin.Text, 1) = "6") And sdflexBasin.col = 4 Then
            ' The column is switched to 5 only to read its Text, then set back to 4 so the cursor
            ' does not move.
            sdflexBasin.col = 5
            ToolTip1.SetToolTip(sdflexBasin, sdflexBasin.Text)
            sdflexBasin.col = 4
        Else
            ToolTip1.SetToolTip(sdflexBasin, "")
        End If
    End Sub


    ''' <summary>
    ''' Context-menu delete for Design works like the Delete key but ignores the column in most
    ''' cases. The single row is cleared in any column, the last row is cleared in any column, and a
    ''' middle row is removed in any column. Only row 1 with more rows below still checks for column
    ''' 0. Any exception ends the handler.
    ''' </summary>
    Private Sub Design_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Design.mnuDeleteRowEvent
        Try

            Dim cell As String
            Dim cr As Short
            Dim cc As Short
            cr = Design.row
            cc = Design.col

            Design.Redraw = False
            FlagChange3 = 1
            flagChange = True
            cell = Design.Text
            If Design.row = 1 Then
                If Design.Rows > 2 Then
                    If Design.col = 0 Then
                        Design.RemoveItem(Design.row)
                        Fillnum10(Design)
                    Else
                        Design.Text = ""
                    End If
                Else
                    ' Unlike the Delete key, the single remaining row is blanked in columns 1, 2,
                    ' 3, 4 and 6 whichever column was selected.
                    Design.col = 1
                    Design.Text = ""
                    Design.col = 2
                    Design.row = 1
                    Design.Text = ""
                    Design.col = 3
                    Design.Text = ""
                    Design.col = 4
                    Design.Text = ""
                    Design.col = 6
                    Design.Text = ""
                End If
            Else
                If Design.row = Design.Rows - 1 Then
                    If Design.get_TextMatrix(Design.Rows - 1, 1) <> "" Then
                        Design.AddItem("", Design.Rows - 1)
                    End If
                    Design.col = 1
                    Design.Text = ""
                    Design.col = 2
                    Design.Text = ""
                    Design.col = 3
                    Design.Text = ""
                    Design.col = 4
                    Design.Text = ""
                    Design.col = 6
                    Design.Text = ""
                Else
                    ' A middle row is removed whichever column the cursor is in. This differs from
                    ' the Delete key, which only clears the cell outside column 0.
                    Design.RemoveItem(Design.row)
                    Fillnum10(Design)
                    LastVal()
                End If
            End If
            ' From here the steps match the Delete-key tail: row restore, Modebox reset, LastVal,
            ' the mode handler, the trailing blank row, Fillnum10, slopes unless column 3, cursor
            ' restore, and picture refresh.
            Design.row = cr
            Modebox.SelectedIndex = 0
            LastVal()
            Modebox_SelectedIndexChanged(Modebox, New System.EventArgs())
            If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then
                VerticalAlignmentPic.Pic.ZoomFunction = 4
            Else
                VerticalAlignmentPic.Pic.ZoomFunction = 1
            End If
            If Not Insert5 Then
                Design.row = Design.Rows - 1
                If Design.Text <> "" Then
                    Design.AddItem("")
                End If
            Else
            End If
            Design.col = 1
            Fillnum10(Design)
            Modebox.SelectedIndex = 0
            VerticalAlignmentPic.Pic.ZoomFunction = 1
            Exchange = False
            Design.col = 1
            Design.row = 1
            If cc <> 3 Then
                updateallslopesLong(Design)
            End If
            Insert5 = False
            Design.row = cr
            Design.col = cc
            Design.Redraw = True
            Lastx1 = -5000.55
            Lasty1 = -5000.55
            If Lastx1 <> -5000.55 Then
                VerticalAlignmentPic.Pic.ZoomInitiate(Lastx1, Lasty1)
            End If
            VerticalAlignmentPic.Pic.ZoomFunction = 1
            VerticalAlignmentPic.Pic.Refresh("strErr")
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Context-menu insert for Design always works from column 1 whatever column was selected. It
    ''' appends and moves down on the last row, otherwise it inserts an empty row at the current
    ''' index. It sets no change flags, and the scroll rule matches the Enter handler.
    ''' </summary>
    Private Sub Design_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Design.mnuInsertRowEvent
        Try

            Dim currow As Short

            currow = Design.row
            Design.col = 1
            If Design.row = Design.Rows - 1 Then
                Design.AddItem("")
                Design.row = Design.row + 1
                Fillnum10(Design)
            Else
                Design.AddItem("", Design.row)
                Fillnum10(Design)
            End If
            With Design
                If .row < .Rows - 1 And .row > 1 Then
                    If .TopRow > Math.Abs(.row - 5) Then .TopRow = .TopRow + 1
                End If
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Design1's insert matches Design's but sets FlagChange3 to 2. It also puts the cursor back on
    ''' the original row before the scroll check, even after appending at the end.
    ''' </summary>
    Private Sub Design1_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Design1.mnuInsertRowEvent
        Try

            Dim currow As Short

            currow = Design1.row
            Design1.col = 1
            If Design1.row = Design1.Rows - 1 Then
                Design1.AddItem("")
                Design1.row = Design1.row + 1
                Fillnum10(Design1)
                FlagChange3 = 2
            Else
                Design1.AddItem("", Design1.row)
                FlagChange3 = 2
                Fillnum10(Design1)
            End If
            Design1.row = currow
            With Design1
                If .row < .Rows - 1 And .row > 1 Then
                    If .TopRow > Math.Abs(.row - 5) Then .TopRow = .TopRow + 1
                End If
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Design1's delete ignores the column in every branch. Row 1 is removed when more rows exist,
    ''' and a lone or last row is cleared in columns 1 to 4 only, with no column 6. Each branch sets
    ''' FlagChange3 to 2, while flagChange is not touched.
    ''' </summary>
    Private Sub Design1_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Design1.mnuDeleteRowEvent
        Try

            Dim cell As String
            Dim cr As Short
            Dim cc As Short
            cr = Design1.row
            cc = Design1.col
            Design1.Redraw = False
            cell = Design1.Text
            If Design1.row = 1 Then
                If Design1.Rows > 2 Then
                    Design1.RemoveItem(Design1.row)
                    Fillnum10(Design1)
                    FlagChange3 = 2
                Else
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
                End If
            Else
                ' Unlike Design, the last row of Design1 is cleared without first inserting an
                ' empty row ahead of it.
                If Design1.row = Design1.Rows - 1 Then
                    Design1.col = 1
                    Design1.Text = ""
                    Design1.col = 2
                    Design1.Text = ""
                    Design1.col = 3
                    Design1.Text = ""
                    Design1.col = 4
                    Design1.Text = ""
                    FlagChange3 = 2
                Else
                    FlagChange3 = 2
                    Design1.RemoveItem(Design1.row)
                    Fillnum10(Design1)
                    LastVal()
                End If
            End If
            Design1.row = cr
            Modebox.SelectedIndex = 0
            LastVal()
            ' The mode handler, zoom choice and refresh run only while VerticalAlignmentPic is
            ' visible, so Design1 can be edited with the picture hidden.
            If VerticalAlignmentPic.Visible = True Then
                Modebox_SelectedIndexChanged(Modebox, New System.EventArgs())
                If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then
                    VerticalAlignmentPic.Pic.ZoomFunction = 4
                Else
                    VerticalAlignmentPic.Pic.ZoomFunction = 1
                End If
                VerticalAlignmentPic.Pic.Refresh("strErr")
            End If
            If Insert5 = False Then
                Design1.row = Design1.Rows - 1
                If Design1.Text <> "" Then
                    Design1.AddItem("")
                End If
            Else
            End If
            Design1.col = 1
            Fillnum10(Design1)
            Modebox.SelectedIndex = 0
            If VerticalAlignmentPic.Visible = True Then
                VerticalAlignmentPic.Pic.ZoomFunction = 1
            End If
            Exchange = False
            Design1.col = 1
            Design1.row = 1
            If cc <> 3 Then
                updateallslopesLong(Design1)
            End If
            Insert5 = False
            ' After the slope update, Sel3 index 1 marks the right ditch and index 2 the left
            ' ditch as changed in RoadSectLayers. Other indices mark neither.
            Select Case RoadsVAList.Sel3.SelectedIndex
                Case 1
                    RoadSectLayers.ChangeRDitchInVer = True
                Case 2
                    RoadSectLayers.ChangeLDitchInVer = True
            End Select
            Design1.row = cr
            Design1.col = cc
            Design1.Redraw = True
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' AlternativeDes delete follows the Design menu-delete branching without column checks. On
    ''' Error Resume Next skips a failing step and carries on.
    ''' </summary>
    Private Sub AlternativeDes_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles AlternativeDes.mnuDeleteRowEvent
        On Error Resume Next
        Dim cell As String
        Dim cr As Short
        Dim cc As Short

        cr = AlternativeDes.row
        cc = AlternativeDes.col

        AlternativeDes.Redraw = False
        FlagChange3 = 1
        flagChange = True
        cell = AlternativeDes.Text
        If AlternativeDes.row = 1 Then
            If AlternativeDes.Rows > 2 Then
                AlternativeDes.RemoveItem(AlternativeDes.row)
                Fillnum10(AlternativeDes)
            Else
                AlternativeDes.col = 1
                AlternativeDes.Text = ""
                AlternativeDes.col = 2
                AlternativeDes.row = 1
                AlternativeDes.Text = ""
                AlternativeDes.col = 3
                AlternativeDes.Text = ""
                AlternativeDes.col = 4
                AlternativeDes.Text = ""
                AlternativeDes.col = 6
                AlternativeDes.Text = ""
            End If
        Else
            If AlternativeDes.row = AlternativeDes.Rows - 1 Then
                If AlternativeDes.get_TextMatrix(AlternativeDes.Rows - 1, 1) <> "" Then
                    AlternativeDes.AddItem("", AlternativeDes.Rows - 1)
                End If
                AlternativeDes.col = 1
                AlternativeDes.Text = ""
                AlternativeDes.col = 2
                AlternativeDes.Text = ""
                AlternativeDes.col = 3
                AlternativeDes.Text = ""
                AlternativeDes.col = 4
                AlternativeDes.Text = ""
                AlternativeDes.col = 6
                AlternativeDes.Text = ""
            Else
                AlternativeDes.RemoveItem(AlternativeDes.row)
                Fillnum10(AlternativeDes)
            End If
        End If
        ' Only the row, Modebox and Lastx1/Lasty1 are reset here. There is no LastVal, slope
        ' update, trailing blank row or picture refresh as in the Design handlers.
        AlternativeDes.row = cr
        Modebox.SelectedIndex = 0
        Lastx1 = -5000.55
        Lasty1 = -5000.55
        AlternativeDes.Redraw = True
    End Sub

    ''' <summary>
    ''' AlternativeDes insert repeats Design's insert: column 1, append or insert at the current
    ''' index, then the same scroll rule.
    ''' </summary>
    Private Sub AlternativeDes_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles AlternativeDes.mnuInsertRowEvent
        Try

            Dim currow As Short

            currow = AlternativeDes.row
            AlternativeDes.col = 1
            If AlternativeDes.row = AlternativeDes.Rows - 1 Then
                AlternativeDes.AddItem("")
                AlternativeDes.row = AlternativeDes.row + 1
                Fillnum10(AlternativeDes)
            Else
                AlternativeDes.AddItem("", AlternativeDes.row)
                Fillnum10(AlternativeDes)
            End If

            With AlternativeDes
                If .row < .Rows - 1 And .row > 1 Then
                    If .TopRow > Math.Abs(.row - 5) Then .TopRow = .TopRow + 1
                End If
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' A row is inserted into sdflexWallData only from column 0 on a row other than 0, and that
    ''' path marks Change.
    ''' </summary>
    Private Sub sdflexWallData_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles sdflexWallData.mnuInsertRowEvent
        Try

            Dim vCurRow As Short
            With sdflexWallData
                If sdflexWallData.col = 0 And .row <> 0 Then
                    .Redraw = False
                    .AddItem("", .row)
                    .Change = True
                    Fillnum10(sdflexWallData)
                End If
                ' The cursor then moves down one row unless it is on the last row, even when
                ' nothing was inserted. TopRow advances when it sits exactly 7 rows above the new
                ' row. For example, moving to row 11 with TopRow 4 makes TopRow 5.
                vCurRow = .row
                If vCurRow < .Rows - 1 Then
                    .row = .row + 1
                    If .TopRow = .row - 7 Then .TopRow = .TopRow + 1
                End If
                .Redraw = True
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' The wall-data delete makes no RemoveItem call here. It sets FLAG10, the grid's Change and
    ''' RoadsVAList.MyChange, and runs Fillnum10 with redraw suspended.
    ''' </summary>
    Private Sub sdflexWallData_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles sdflexWallData.mnuDeleteRowEvent
        Try

            With sdflexWallData
                FLAG10 = True
                .Redraw = False
                sdflexWallData.Change = True
                Fillnum10(sdflexWallData)
                RoadsVAList.MyChange = True
                .Redraw = True
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Like the wall-data delete, this calls no RemoveItem. It marks sdflexExist changed, sets
    ''' FLAG10 and runs Fillnum10.
    ''' </summary>
    Private Sub sdflexExist_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles sdflexExist.mnuDeleteRowEvent
        Dim cur_Rows As Short
        Try

            Dim vCurRow As Short
            With sdflexExist
                sdflexExist.Change = True
                FLAG10 = True
                .Redraw = False
                Fillnum10(sdflexExist)
                vCurRow = .row
                .row = vCurRow
                .Redraw = True
            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Inserts an empty row at the current index in any column, runs Fillnum10, and returns the
    ''' cursor to the same index, which now holds the new row.
    ''' </summary>
    Private Sub sdflexExist_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles sdflexExist.mnuInsertRowEvent
        Try
            Dim insertRow, vCurRow As Short
            With sdflexExist
                .Redraw = False

                vCurRow = .row
                insertRow = .row
                .AddItem("", insertRow)
                Fillnum10(sdflexExist)
                .row = vCurRow

                .Redraw = True
            End With

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Utilities insert acts only from column 0. From other columns nothing is added, but Fillnum10
    ''' still runs and Redraw is set True.
    ''' </summary>
    Private Sub Utilities_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Utilities.mnuInsertRowEvent
        Try
            With Utilities
                ' From the last row, a column-0 insert appends at the end and moves down to
                ' it. Elsewhere the row is inserted at the current index.
                If Utilities.row = Utilities.Rows - 1 And .col = 0 Then
                    Utilities.AddItem("")
                    Utilities.row = Utilities.row + 1
                ElseIf Utilities.col = 0 Then
                    Utilities.AddItem("", Utilities.row)

                End If
                ' Fillnum10 and the Redraw reset run on every path, whether or not a row was
                ' added.
                Fillnum10(Utilities)
                Utilities.Redraw = True

            End With
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

End Class

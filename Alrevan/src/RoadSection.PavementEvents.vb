' Handles the road section form's pavement grid and its companions: labels for the Berma1 grid, a
' check on the left table choice against the right one, Delete and Enter keys that clear, drop or
' insert rows, and a sort when focus leaves the grid. Row 41 splits the grid into an upper block
' (rows 1 to 40) and a lower block (rows 42 on). Row edits keep the row count fixed, and
' ROADS.Fillnums runs after each shift. WhatTable1 holds the last accepted left choice, and
' ROADS.FLAG5 and ROADS.EleDH steer the cell handlers.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports SDFGrid

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the column-0 labels of Berma1: rows 1 to 3 are the L group and rows 4 to 6 the R
    ''' group, each with a cut and a fill entry.
    ''' </summary>
    Private Sub SetBermaCaption()
        ' Any error is swallowed and the routine exits, leaving the labels written up to the
        ' failing line.
        On Error GoTo ErroHandler
        Berma1.set_TextMatrix(1, 0, "L")
        Berma1.set_TextMatrix(2, 0, "Cut_zone")
        Berma1.set_TextMatrix(3, 0, "Fill_zone")
        Berma1.set_TextMatrix(4, 0, "R")
        Berma1.set_TextMatrix(5, 0, "Cut_zone")
        Berma1.set_TextMatrix(6, 0, "Fill_zone")
Ende:
        Exit Sub

ErroHandler:
        Resume Ende
    End Sub

    Sub LeftT_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles LeftT.Validating
        Dim Cancel As Boolean = eventArgs.Cancel

        Dim indx1 As Short = LeftT.SelectedIndex
        If indx1 = -1 Then Exit Sub
        Dim indx2 As Integer = RightT.SelectedIndex
        ' Left and right may name the same index only when ExistLayersRoad gives a nonzero result
        ' for it; otherwise the previous left choice is restored and validation is cancelled.
        If indx2 = indx1 Then
            If RoadSectLayers.ExistLayersRoad(ROADS.Globalvalue, indx1) = 0 Then
                LeftT.SelectedIndex = WhatTable1
                Cancel = True
            End If
        End If
        ' Runs after any revert, so WhatTable1 keeps the last accepted left index; an empty
        ' selection exits earlier and leaves it unchanged.
        WhatTable1 = LeftT.SelectedIndex

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub Pavement_KeyDownEvent(ByVal Sender As System.Object, ByVal e As SDFlexGrid.KeyDownEventArgs) Handles Pavement.KeyDownEvent
        Dim c As Object
        Dim RowPos, KeyCode As Short

        KeyCode = e.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Delete 'Delete

                With Pavement
                    RowPos = .row
                    If .col = 0 Then
                        ' Removing row r and inserting a blank at row 1 moves rows 1 to r-1 down
                        ' by one, so the upper block keeps its size and row 41 stays in place.
                        If .row <= 40 Then
                            c = .row
                            .RemoveItem(CInt(c))
                            .AddItem("", 1)
                            ROADS.Fillnums()
                        ' Here the blank goes in at row 80, so the rows below r move up and the
                        ' lower block keeps its length.
                        ElseIf .row >= 42 Then
                            c = .row
                            .RemoveItem(CInt(c))
                            .AddItem("", 80)
                            ROADS.Fillnums()

                        ' Row 41 is never removed; it is blanked and its column 0 is reset to 0.
                        ElseIf .row = 41 Then
                            For i As Integer = 1 To .Cols - 1
                                .set_TextMatrix(41, i, "")
                            Next
                            .set_TextMatrix(41, 0, "0")

                        End If
                    Else
                        .Text = ""
                    End If
                    .row = RowPos
                End With
        End Select
    End Sub

    Sub Pavement_KeyPressEvent(ByVal Sender As System.Object, ByVal e As SDFlexGrid.KeyPressEventArgs) Handles Pavement.KeyPressEvent
        Dim b, c As Short
        Const COL1 As Short = 4
        With Pavement
            Select Case e.KeyAscii
                Case System.Windows.Forms.Keys.Enter 'ENTER
                    c = .row
                    ' In column 4, Enter wraps to column 1 and moves one row. In the upper block
                    ' with EleDH = 1 the move is upward, otherwise downward, and TopRow scrolls by
                    ' one when the new row reaches the view's edge.
                    If .col = COL1 Then
                        .col = 1
                        If .row < .Rows - 1 And .row > 1 Then
                            If .row < 41 And ROADS.EleDH = 1 Then
                                .row = .row - 1
                                If .TopRow = .row + 1 Then .TopRow = .TopRow - 1
                            Else
                                .row = .row + 1
                                If .TopRow = .row - 7 Then .TopRow = .TopRow + 1
                            End If
                        End If

                    ElseIf .col = 2 Then
                        .col = 3
                    ElseIf .col = 1 Then
                        .col = 2
                    ' In column 0, Enter inserts a blank at the current row. Upper block, row 5:
                    ' row 1 is dropped, old rows 2 to 5 move to 1 to 4, and row 5 becomes blank.
                    ' Lower block: row 81 is dropped and the rows from b down shift by one.
                    ElseIf .col = 0 Then
                        If .row <= 40 Then
                            b = .row
                            .RemoveItem(1)
                            .AddItem("", (b))
                            ROADS.Fillnums()
                        ElseIf .row >= 42 Then
                            b = .row
                            .RemoveItem(81)
                            .AddItem("", (b))
                            ROADS.Fillnums()

                        End If
                        .row = c
                    End If
            End Select
        End With
    End Sub

    Private Sub Pavement_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pavement.LeaveCell

        Dim sCaption As Object
        Dim CUR_R As Short
        Dim CUR_C As Short
        Dim i As Object
        ' FLAG5 is cleared here, so the walk below runs once for each time it is set.
        If ROADS.FLAG5 Then

            sCaption = Pavement
            ROADS.FLAG5 = False

            With Pavement
                If .col = 1 Or Pavement.col = 2 Then
                    CUR_R = .row
                    CUR_C = .col
                    .row = .Rows - 1
                    ' Steps the current row through every data row and then restores the saved
                    ' position; in column 3 only the row is restored.
                    For i = 1 To .Rows - 1
                        .row = i
                    Next i
                    .row = CUR_R
                    .col = CUR_C
                ElseIf .col = 3 Then
                    CUR_R = .row
                    .row = .Rows - 1
                    For i = 1 To .Rows - 1
                        .row = i
                    Next i
                    .row = CUR_R
                    Exit Sub
                End If

            End With
        End If
    End Sub

    Private Sub Pavement_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pavement.Leave

        ' Redraw stays off during SORTMAIN, so the grid repaints once, after the rows are
        ' reordered.
        Pavement.Redraw = False

        ROADS.SORTMAIN(Pavement)
        Pavement.Redraw = True
    End Sub

End Class

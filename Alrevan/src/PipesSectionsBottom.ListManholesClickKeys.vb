' Handles clicks and key presses on the manhole grid. A click saves the chosen cell of columns 5,
' 6 or 7 when the Keep setting is on, and sends the row's column 2 and column 4 values to the
' right-hand section form as lastx and lasty. Any key press or key down sets FlagVerChanged. In
' both handlers an error jumps to a label at the end, so the handler just exits.
Partial Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    Private Sub listmanholes_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmanholes.ClickEvent
        locate = True
        On Error GoTo locklistClick
            Dim general As GeneralParameters.Parameters
            GlobalParams.generalParam.readparameters(general)
            If general.Keep = True Then
                If listmanholes.Col = 6 Then
                    cellselect = listmanholes.RowSel
                    cellselectvalue = listmanholes.get_TextMatrix(cellselect, 6)
                End If
            End If

            If general.Keep = True Then
                If listmanholes.Col = 7 Then
                    cellselect = listmanholes.RowSel
                    cellselectvalue = listmanholes.get_TextMatrix(cellselect, 7)
                End If
            End If

            If general.Keep = True Then
                If listmanholes.Col = 5 Then
                    cellselect = listmanholes.RowSel
                    cellselectvalue = listmanholes.get_TextMatrix(cellselect, 5)
                End If
            End If
            ' Both column 4 and column 2 must be non-empty and numeric. Otherwise lastx, lasty and
            ' Recentrow keep their previous values.
            If listmanholes.get_TextMatrix(listmanholes.row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 4)) = True And listmanholes.get_TextMatrix(listmanholes.row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 2)) = True Then
                Dim yt As Single
                Dim AY As Single = listmanholes.get_TextMatrix(listmanholes.row, 4)
                ' For example, column 4 = 12.5 and pipesbas = 100 give (12.5 - 10) * 10 = 25.
                yt = (AY - (pipes.pipesbas / 10)) * 10
                lastx = listmanholes.get_TextMatrix(listmanholes.row, 2)

                PipesSectionsRight.label_lastx.Text = lastx
                lasty = yt
                PipesSectionsRight.label_lasty.Text = lasty
                Recentrow = 0
            End If
' Any runtime error in the click jumps here, so the rest of the update is skipped without a
' message.
locklistClick:
    End Sub

    Private Sub listmanholes_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listmanholes.KeyDownEvent
        FlagVerChanged = True

    End Sub

    Private Sub listmanholes_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listmanholes.KeyPressEvent
        On Error GoTo listmanholesenter
        Dim KeyAscii As Short = eventArgs.KeyAscii
        FlagVerChanged = True
        Select Case KeyAscii
            Case 13
                If listmanholes.Col <> 0 Then
                    ' Enter in columns 1 to 10 moves one column right. At column 11 or beyond it
                    ' wraps to column 1 of the next row, if there is one.
                    If listmanholes.col < 11 Then
                        listmanholes.col = listmanholes.col + 1
                    Else
                        If (listmanholes.row + 1) < listmanholes.Rows Then
                            listmanholes.col = 1
                            listmanholes.row = listmanholes.row + 1
                        End If
                    End If
                Else
                    ' Enter in column 0 on the second-to-last row appends a blank row and moves
                    ' down. On any other row it inserts a blank row at the current row.
                    If listmanholes.row = listmanholes.Rows - 2 Then
                        listmanholes.AddItem("")
                        listmanholes.row = listmanholes.row + 1
                    Else

                        listmanholes.AddItem("", listmanholes.row)

                    End If
                End If
        End Select
listmanholesenter:
    End Sub


End Class

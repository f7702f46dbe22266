' Routes toolbar clicks, grid key presses and mouse events for the road section form's
' typical-list and guardrail panels, inserts a station picked on the drawing into the typical
' list, and lays out the form when the command bars resize. ROADS.SenderOfCross picks which of two
' handler sets or layouts applies, and any other value does nothing in those branches. Guardrail
' edits set the shared ChangeGuardrails flag, and the send paths first copy the on-screen
' guardrail data into GuardRailCopy at the station in station2. ResizeEvent computes Butto1 and
' Butto2, which ResizeClient reads in mode 2.
Option Compare Text
Imports XtremeCommandBars.COMMANDBARS_FLAGS
Imports SDFGrid
Imports System.Windows.Forms.AxHost
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    '/////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////
    '///////////////////// T Y P I C A L  L I S T/////////////////////////////////////
    Private Sub Toolbar2_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles Toolbar2.ItemClicked
        ' Option Compare Text makes these name matches case-insensitive. A name with no Case here
        ' is ignored.
        Select Case e.ClickedItem.Name
            Case "DesClear"
                Select Case ROADS.SenderOfCross
                    Case 1
                        DesClear1()
                    Case 2
                        DeleteDesEx()
                End Select
            Case "Get3"
                Get31()
            Case "Get4"
                Get41()
            Case "Copy_button2"
                Select Case ROADS.SenderOfCross
                    Case 1
                        Copy_Button22()
                    Case 2
                        CopyExDes()
                End Select
            Case "Paste_button2"
                Select Case ROADS.SenderOfCross
                    Case 1
                        Past_Button22()
                    Case 2
                        PastExDes()
                End Select
            Case "Slopes2"
                ' SlopeSender changes only for RightT tabs 1 and 2; on any other tab it keeps its
                ' previous value, yet the slopes form is still shown.
                Select Case RightT.SelectedIndex
                    Case 1
                        SlopeSender = 1
                    Case 2
                        SlopeSender = 2
                End Select
                SlopesStrDes.Show()

        End Select
    End Sub

    Private Sub ToolbarGuardrails_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolbarGuardrails.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Eraseg"
                Call EraseGuradrail()
            Case "Openg"
                Call LoadGuardRailsFile()
            Case "Saveg"
                Call SaveGuardrailsfile()
            Case "Copyg"
                Call CopyGuardrail()
            Case "Pasteg"
                Call PasteGuardRail()
            Case "Defaultg"

                Call ROADS.FillBarrier("", 0)
        End Select
    End Sub

    ''' <summary>
    ''' Marks guardrails changed, captures the screen values at the current station, then pushes
    ''' them out through SendForAll. CSng on non-numeric station text throws, and nothing here
    ''' catches it.
    ''' </summary>
    Private Sub Wwidth_mnuSendto(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Wwidth.mnuSendto
        ChangeGuardrails = True

        GetGuardRailScreen(GuardRailCopy, CSng(station2.Text))
        SendForAll(FrBarrier)
    End Sub


    Private Sub Wwidth_KeyPressEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Wwidth.KeyPressEvent
        ' Any error during the Enter handling jumps to L and is cleared, so the grid can be left
        ' partly updated with no message.
        On Error GoTo L
        ChangeGuardrails = True
        With Wwidth
            ' Enter cycles the cursor through columns 1, 2 and 3. Leaving column 1 or 3 also
            ' recalculates through updatebyslopeGuardRail, but column 1 updates all slopes first,
            ' while column 3 does so afterwards.
            If e.KeyAscii = System.Windows.Forms.Keys.Enter Then
                If .col = 3 Then
                    ROADS.updatebyslopeGuardRail(Wwidth, False)
                    UpdateAllGuradrailslope(Wwidth)
                    .col = 1
                    .Redraw = True
                Else
                    If .col = 2 Then
                        .col = 3
                        UpdateAllGuradrailslope(Wwidth)
                    Else
                        If .col = 1 Then
                            UpdateAllGuradrailslope(Wwidth)
                            Call ROADS.updatebyslopeGuardRail(Wwidth, False)
                            .col = 2
                        End If
                    End If
                End If
                .Redraw = True
            End If
        End With
        Exit Sub
L:
        Err.Clear()
    End Sub

    Private Sub SdFlexGrid1_mnuSendto(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles SdFlexGrid1.mnuSendto
        ChangeGuardrails = True

        GetGuardRailScreen(GuardRailCopy, CSng(station2.Text))
        SendForAll(FrBarrier)
    End Sub

    ''' <summary>
    ''' ChangeGuardrails is set on release of any button, but the data is sent only on a
    ''' right-button release.
    ''' </summary>
    Private Sub Always_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Always.MouseUp
        ChangeGuardrails = True

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            GetGuardRailScreen(GuardRailCopy, CSng(station2.Text))
            SendForAll(FrBarrier)
        End If
    End Sub

    Private Sub According_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles According.MouseUp
        ChangeGuardrails = True

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            GetGuardRailScreen(GuardRailCopy, CSng(station2.Text))
            SendForAll(FrBarrier)
        End If
    End Sub

    ''' <summary>
    ''' Every key press marks the guardrails as changed, whatever the key.
    ''' </summary>
    Private Sub SdFlexGrid1_KeyPressEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles SdFlexGrid1.KeyPressEvent

        ChangeGuardrails = True
    End Sub

    ''' <summary>
    ''' pn(0) and pn(1) are the picked point's coordinates. The road geometry is read, FindStation2
    ''' turns the point into a distance along the road, and that distance is inserted into
    ''' TypicalList so that column 1 stays in ascending station order.
    ''' </summary>
    Public Sub UpdatePickPointMode(ByVal pn() As Double)
        Dim p1 As Double
        Dim p2 As Double
        Dim index5 As Short
        Dim StationString As String
        Dim Station As Double
        Dim rowIndex As Short
        Dim IND As Boolean
        Dim x() As Double, y() As Double
        Dim Direc() As Single
        Dim radi() As Single
        Dim INDEX0 As Short
        Dim Distance As Single
        Dim sectionNames() As String
        Dim tmppar As New GeneralParameters.Parameters
        generalParam.readparameters(tmppar)
        ' InDex7 is refreshed from the stored parameters on every pick, even when nothing is
        ' inserted.
        InDex7 = tmppar.WallIndex
        Try
            p1 = pn(0)
            p2 = pn(1)
            'UPDATE COORDS LIST
            Call GEtRoadData(sectionNames, x, y, Direc, radi, Nothing, INDEX0, Globalvalue, False, "")
            Call FindStation2(x, y, radi, INDEX0, p1, p2, Distance, index5)

            StationString = Globalvalue
            Station = CSng(Distance)
            ' A row is inserted only when FindStation2 returns index5 = 1.
            If index5 = 1 And StationString = Globalvalue Then

                ' Row 0 is skipped. The loop finds the first row whose station is larger and
                ' inserts a blank row there. Example: rows 1 to 3 hold 0, 100 and 200, and the
                ' pick is 150, so a new row 3 gets 150 and 200 moves to row 4.
                For rowIndex = 1 To TypicalList.Rows - 1
                    If CSng(ConvertPoint(TypicalList.get_TextMatrix(rowIndex, 1))) > CSng(ConvertPoint(Station)) Then
                        TypicalList.AddItem("", rowIndex)
                        ' When a row has no tag in column 11, it gets "r" plus the next INDEX6.
                        ' The counter is saved as TypicIndex at once, so later tags continue the
                        ' numbering.
                        If TypicalList.get_TextMatrix(rowIndex, 11) = "" Then
                            INDEX6 = INDEX6 + 1
                            TypicalList.set_TextMatrix(rowIndex, 11, "r" & CStr(INDEX6))
                            tmppar.TypicIndex = INDEX6
                            generalParam.writeparameters(tmppar)
                        End If

                        TypicalList.set_TextMatrix(rowIndex, 1, makestring(Station, False))
                        Call InsertRow(rowIndex, Station)
                        IND = True
                        Exit For
                    End If
                Next
                ' Nothing larger was found. After the loop, rowIndex is one past the last row, so
                ' trailing blank rows are reused first. With two blank rows, one is removed and
                ' the station goes into the remaining one. With one blank row, it is filled
                ' directly. Only a full last row causes a new row to be added.
                If IND = False Then
                    If TypicalList.get_TextMatrix(rowIndex - 1, 1) = "" Then
                        If TypicalList.get_TextMatrix(rowIndex - 2, 1) = "" Then
                            TypicalList.RemoveItem(rowIndex - 2)
                            TypicalList.set_TextMatrix(rowIndex - 2, 1, makestring(Station, False))
                            Call InsertRow(rowIndex - 2, Station)


                        Else
                            TypicalList.set_TextMatrix(rowIndex - 1, 1, makestring(Station, False))
                            Call InsertRow(rowIndex - 1, Station)

                        End If
                    Else
                        If TypicalList.Rows - 1 < rowIndex Then
                            TypicalList.AddItem("", 0)
                            If TypicalList.get_TextMatrix(TypicalList.row, 11) = "" Then
                                INDEX6 = INDEX6 + 1
                                TypicalList.set_TextMatrix(TypicalList.row, 11, "r" & CStr(INDEX6))
                                tmppar.TypicIndex = INDEX6
                                generalParam.writeparameters(tmppar)
                            End If

                            TypicalList.set_TextMatrix(rowIndex, 1, makestring(Station, False))
                            Call InsertRow(rowIndex, Station)

                        End If

                    End If


                End If
                ' The list is kept ending in a blank, tagged row, ready for the next entry.
                If TypicalList.get_TextMatrix(TypicalList.Rows - 1, 1) <> "" Then

                    TypicalList.AddItem("", 0)
                    If TypicalList.get_TextMatrix(TypicalList.row, 11) = "" Then
                        INDEX6 = INDEX6 + 1
                        TypicalList.set_TextMatrix(TypicalList.row, 11, "r" & CStr(INDEX6))
                        tmppar.TypicIndex = INDEX6
                        generalParam.writeparameters(tmppar)
                    End If
                End If
            End If

        Catch e As Exception


        End Try
    End Sub
    ''' <summary>
    ''' Returns the form to its normal state after the pick mode box closes: it maximizes the form,
    ''' selects the first mode and renumbers TypicalList through Fillnum10. Errors are ignored.
    ''' </summary>
    Public Sub ModeBoxClose()
        Try
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

            ModeboxEx.SelectedIndex = 0
            Fillnum10(TypicalList)

        Catch e As Exception


        End Try
    End Sub

    ''' <summary>
    ''' In mode 1 the left tab layout is rerun unless PressOk is set. In mode 2 the panels are
    ''' aligned 10*swidth to the right of the button strip edges that ResizeEvent stored.
    ''' </summary>
    Private Sub CommandBars1_ResizeClient(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ResizeClientEvent) Handles CommandBars1.ResizeClient
        Try

            Select Case ROADS.SenderOfCross
                Case 1
                    If PressOk = False Then
                        LeftT_SelectedIndexChanged(sender, New System.EventArgs)
                    End If
                Case 2
                    TpStruc.Left = Butto1 + 10 * swidth
                    TpDes.Left = Butto2 + 10 * swidth
                    TYLEFT1.Left = TpStruc.Left
                    TYRIGHT1.Left = TpStruc.Left
                    TYLEFT.Left = TpDes.Left
                    TYRIGHT.Left = TpDes.Left

                    Ti5.Left = TpStruc.Left
                    Ti3.Left = TpDes.Left
            End Select

        Catch ex As System.Exception


        End Try
    End Sub

    ''' <summary>
    ''' GetClientRect returns the area the command bars leave free, and every control is placed
    ''' relative to it.
    ''' </summary>
    Public Sub CommandBars1_ResizeEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CommandBars1.ResizeEvent
        Dim nBottom As Integer
        Dim nLeft As Integer
        Dim nRight As Integer
        Dim nTop As Integer

        CommandBars1.GetClientRect(nLeft, nTop, nRight, nBottom)

        Pic.Left = nLeft + 6
        CoordCrossFrame.Left = nLeft + 7

        HScroll1.Left = nLeft + 6.6
        Select Case ROADS.SenderOfCross
            Case 1
                ' The width is assigned only when the result is positive, so a very narrow form
                ' keeps the previous width.
                If RoadSectionsList1.Left - VScroll1.Width - 13.3 - nLeft > 0 Then HScroll1.Width = RoadSectionsList1.Left - VScroll1.Width - 13.3 - nLeft
            Case 2
                HScroll1.Width = Extract1.Left - VScroll1.Width - 13.3 - nLeft
        End Select

        ' The divider sits halfway across the width left of RoadSectionsList1, and the second
        ' button strip starts just right of it.
        Line4.X1 = (Me.Width - RoadSectionsList1.Width) / 2
        Line4.X2 = Line4.X1


        Buttons1.Left = 6.6 + nLeft
        Buttons2.Left = Line4.X1 + 6.6 + swidth * 3.3

        ' Butto1 and Butto2 are the right edges of the two button strips. Example: nLeft = 0 and
        ' Buttons1.Width = 100 give 106.6. With swidth = 10, LeftT.Left becomes CInt(118.6) = 119.
        Butto1 = Buttons1.Width + 6.6 + nLeft
        Butto2 = Buttons2.Width + Line4.X1 + swidth * 3.3 + 6.6

        LeftT.Left = CInt(Butto1 + 1.2 * swidth)
        RightT.Left = CInt(Butto2 + 1.2 * swidth)
        Dim scy As Integer
        ' The branches differ in how Pic's height is chosen. The first always uses 54% of the
        ' client height, and the second picks a fraction from scy and nBottom.
        If nTop > 24 Then

            Pic.Top = nTop
            RoadSectionsList1.Top = nTop
            Extract1.Top = nTop
            VScroll1.Top = nTop - 0.3
            If CornerBoxPicture.Top - nTop > 0 Then VScroll1.Height = CornerBoxPicture.Top - nTop
            scy = GetSystemMetrics(16)
            Pic.Height = Me.ClientRectangle.Height * 0.54
            Call ArrangeRest()
        Else
            Pic.Top = nTop
            RoadSectionsList1.Top = nTop
            VScroll1.Top = nTop
            Extract1.Top = nTop
            scy = GetSystemMetrics(16)
            ' 46% is used only for this exact pair of values, 54% when scy is above 800, and 50%
            ' otherwise. Example: client height 1000 with scy 1024 gives 540.
            If scy = 800 And nBottom = 7800 Then
                Pic.Height = Me.ClientRectangle.Height * 0.46
            Else
                If scy > 800 Then
                    Pic.Height = Me.ClientRectangle.Height * 0.54
                Else
                    Pic.Height = Me.ClientRectangle.Height * 0.5
                End If

            End If
            ' A height of 2 is treated as collapsed and recomputed. When the client height is
            ' zero, that gives 2 again, so the fixed 359 applies.
            If Pic.Height = 2 Then
                If scy > 800 Then
                    Pic.Height = Me.ClientRectangle.Height * 0.54
                Else
                    Pic.Height = Me.ClientRectangle.Height * 0.5
                End If
            End If
            If Me.ClientRectangle.Height = 0 Then
                If Pic.Height = 2 Then
                    Pic.Height = 359
                End If
            End If
            Call ArrangeRest()
        End If

        ' Pic fills the width left of the right-hand panel, less the vertical scrollbar and a 13.3
        ' margin. The scrollbars and the corner box then follow Pic's right edge.
        Select Case ROADS.SenderOfCross
            Case 1
                RoadSectionsList1.Left = Me.ClientRectangle.Width - RoadSectionsList1.Width
                If RoadSectionsList1.Left - VScroll1.Width - 13.3 - nLeft > 0 = True Then Pic.Width = RoadSectionsList1.Left - VScroll1.Width - 13.3 - nLeft
                VScroll1.Left = Pic.Width + Pic.Left
                CornerBoxPicture.Left = Pic.Width + Pic.Left
                HScroll1.Width = Pic.Width
            Case 2
                ' The panel follows the client width. With a client width of 1000, Width = 300,
                ' swidth = 10 it gives 706.6, stored as 707.
                Extract1.Left = Me.ClientRectangle.Width - Extract1.Width + 0.66 * swidth
                Pic.Width = Extract1.Left - VScroll1.Width - 13.33 - nLeft
                VScroll1.Left = Pic.Width + Pic.Left
                CornerBoxPicture.Left = Pic.Width + Pic.Left
                HScroll1.Width = Pic.Width

        End Select

        ' The coordinate frame spans the horizontal scrollbar plus the corner box. The progress
        ' bar is 190 narrower than the coordinate control inside it.
        CoordCrossFrame.Width = HScroll1.Width + CornerBoxPicture.Width - 1

        CoordCross.Width = CoordCrossFrame.Width - 2
        ProgressBarRoadSections.Width = CoordCross.Width - 190
        ' The drawing is refit to the new picture size once all sizes are final.
        Call Pic.ZoomExtents()

        Ti5.Top = Ti3.Top

        Exit Sub

    End Sub


End Class

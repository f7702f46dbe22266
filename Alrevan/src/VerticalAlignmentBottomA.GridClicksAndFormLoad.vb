' Handles the mouse, selection and lifecycle events of a form that edits a vertical alignment in
' grids and shows it in a picture control. A header click on AlternativeDes converts its column 4
' between two representations, using the grade change at each interior point, and saves the chosen
' mode in the shared parameters. Clicks on Design and Design1 set Insert5, refresh the last point
' through LastVal and zoom the picture there. Load, Resize and FormClosed branch on vmViewMode
' between the walls layout and the roads layout. Get11 fills Topo1 from a source chosen in
' RoadsVAList, and Modebox sets the pick/locate flags that the picture interaction reads.
Option Strict Off
Option Explicit On

Partial Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles pp.RT2 and rewrites column 4 for interior rows. Column 1 is read as station and
    ''' column 2 as elevation. Example: stations 0, 100, 200 with elevations 10, 12, 11 give an
    ''' incoming grade h1 of 0.02 and an outgoing grade h of -0.01, so Abs(h - h1) is 0.03.
    ''' Switching RT2 to 1 turns 60 into 60 / 0.03 = 2000, and switching back turns 2000 into 2000 *
    ''' 0.03 = 60.
    ''' </summary>
    Private Sub AlternativeDes_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles AlternativeDes.MouseDownEvent
        Dim cellValue As Object
        Dim pp As GeneralParameters.Parameters

        ' Type mismatch (error 13), such as CSng on an empty cell, resumes at the next statement
        ' so the loop continues. Any other error ends the handler without a message.
        On Error GoTo lop
        If GlobalGas = 1 Then
            Exit Sub
        End If
        If eventArgs.Button = 2 Then
            Exit Sub
        End If

        Dim currentRow As Short
        If AlternativeDes.CellHeight > eventArgs.Y Then
            cellValue = 0
        End If


        With AlternativeDes
            ' The loops below move the grid cursor, so the clicked row is saved here and restored
            ' after the With block.
            currentRow = .row
            ' Acts only when the press lies within the first cell height, i.e. the header band,
            ' while the cursor is at column 4, row 1.
            If .col = 4 And .row = 1 And AlternativeDes.CellHeight > eventArgs.Y Then

                Dim h1, h, h2, v, vt, vs, sl As Single
                Dim i As Object
                .Redraw = False
                ' RT2 read here decides the conversion direction, and the toggled value is written
                ' back after the loops.
                Call generalParam.readparameters(pp)
                If pp.RT2 = 0 Then
                    pp.RT2 = 1
                    ' Relabels the header for the mode being switched to, translated through
                    ' convertstring for pp.lang.
                    .FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<R                 ", pp.lang)

                    .col = 4
                    If .Rows > 1 Then
                        ' Row 1 and the last row are blanked because they lack a neighbour on one
                        ' side; only rows 2 to Rows-2 are recomputed.
                        .row = 1
                        .Text = ""
                        For i = 2 To .Rows - 2
                            .row = i - 1
                            .col = 2
                            v = CSng(.Text)
                            .col = 1
                            sl = CSng(.Text)
                            .row = i
                            .col = 2
                            vt = CSng(.Text)
                            .col = 1
                            vs = CSng(.Text)
                            ' Incoming grade from row i-1 to row i. When two stations coincide the
                            ' division is skipped and the previous value of h1 is kept.
                            If (vs - sl) <> 0 Then h1 = (vt - v) / (vs - sl)

                            .row = i
                            .col = 2
                            v = CSng(.Text)
                            .col = 1
                            sl = CSng(.Text)
                            .row = i + 1
                            .col = 2
                            vt = CSng(.Text)
                            .col = 1
                            vs = CSng(.Text)
                            ' Outgoing grade from row i to row i+1, with the same rule for
                            ' coincident stations.
                            If (vs - sl) <> 0 Then h = (vt - v) / (vs - sl)
                            .row = i
                            .col = 4
                            ' When column 6 holds a value it overrides column 4, so the conversion
                            ' starts from the number stored there rather than from the displayed
                            ' text.
                            If .Text <> "" Then h2 = CSng(.Text) Else h2 = 0
                            .col = 6
                            If .Text <> "" Then h2 = CSng(.Text)
                            .col = 4
                            ' When the two grades are equal the cell is left unchanged, which
                            ' avoids dividing by zero.
                            If (Math.Abs(h - h1)) > 0 Then
                                h2 = h2 / Math.Abs(h - h1)
                                If h2 = 0 Then
                                    .Text = ""
                                Else
                                    .Text = makestring(h2)
                                End If
                            End If
                        Next
                        .row = .Rows - 1
                        .Text = ""
                    End If
                Else
                    If AlternativeDes.CellHeight > eventArgs.Y Then

                        pp.RT2 = 0
                        .FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<2T                ", pp.lang)

                        .Redraw = False
                        .col = 4
                        If .Rows > 1 Then
                            .row = 1
                            .Text = ""
                            For i = 2 To .Rows - 2
                                .row = i - 1
                                .col = 2
                                v = CSng(.Text)
                                .col = 1
                                sl = CSng(.Text)
                                .row = i
                                .col = 2
                                vt = CSng(.Text)
                                .col = 1
                                vs = CSng(.Text)
                                If (vs - sl) <> 0 Then h1 = (vt - v) / (vs - sl)
                                .row = i
                                .col = 2
                                v = CSng(.Text)
                                .col = 1
                                sl = CSng(.Text)
                                .row = i + 1
                                .col = 2
                                vt = CSng(.Text)
                                .col = 1
                                vs = CSng(.Text)
                                If (vs - sl) <> 0 Then h = (vt - v) / (vs - sl)
                                .row = i
                                .col = 4
                                If .Text <> "" Then h2 = CSng(.Text) Else h2 = 0
                                ' Inverse of the division in the other branch: the value is
                                ' multiplied by the grade change.
                                h2 = h2 * Math.Abs(h - h1)
                                If h2 = 0 Then
                                    .Text = ""
                                    .col = 6
                                    .Text = ""
                                Else
                                    .Text = makestring(h2)
                                    .col = 6
                                    ' The product is also kept in column 6, and the reverse
                                    ' conversion prefers it over column 4.
                                    .Text = h2
                                End If
                            Next
                            .row = .Rows - 1
                            .Text = ""
                        End If
                    End If
                End If
                .Redraw = True
                Call generalParam.writeparameters(pp)
            End If
            .row = currentRow

        End With
        Exit Sub
lop:
        If Err.Number = 13 Then
            Resume Next
        End If
    End Sub

    Private Sub Choose_Renamed_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Choose_Renamed.SelectedIndexChanged
        Dim obluecur As Object
        Select Case Choose_Renamed.SelectedIndex
            Case 0
                Bframe.BringToFront()
            Case 1
                If obluecur IsNot Nothing Then obluecur.ZOrder()
            Case 2
                ArcFrame.BringToFront()
        End Select
    End Sub
    Private Sub cmbTopo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTopo.SelectedIndexChanged
        Select Case cmbTopo.SelectedIndex
            Case 0
                sdflexExist.BringToFront()
            Case 1
                sdflexBasin.BringToFront()
            Case 2
                sdflexElevations.BringToFront()
        End Select
    End Sub
    ''' <summary>
    ''' Highlights the clicked row and zooms the picture to the last point that LastVal finds.
    ''' </summary>
    Private Sub Design_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Design.ClickEvent
        On Error GoTo lop
        Dim notvalid As Object
        With obd
            Dim currentCol As Short
            Dim currentRow As Short
            currentRow = .row
            currentCol = .Col

            If Design.col = 5 And GlobalGas = 1 Then
                Exit Sub
            End If
            .row = currentRow
            .Col = currentCol

            ' Insert5 is True for any data row and False on the final row of the grid. In Modebox
            ' mode 3 the clicked row is also saved in Row55.
            PaintROW(obd, 7)
            If Design.row <> Design.Rows - 1 Then
                If Modebox.SelectedIndex = 3 Then
                    Row55 = Design.row
                End If
                Insert5 = True
            Else
                Insert5 = False
            End If
            LastVal()
            ' -5000.55 is the value of Lastx1 that means there is no point to zoom to.
            If Lastx1 <> -5000.55 Then
                xx = VerticalAlignmentPic.Pic.CvtX(Lastx1)
                ' The elevation is shifted by Gmin and scaled by Scale_fact before conversion,
                ' which matches how the picture plots heights.
                yy = VerticalAlignmentPic.Pic.CvtY(CSng((Lasty1 - Gmin) * Scale_fact))
                ' A zoom is started only when the picture is not already in zoom-in mode.
                ' Modebox_Leave sets that mode.
                If xx > -5000 And VerticalAlignmentPic.Pic.ZoomFunction <> DXFINPro51.ZoomFunctionEnum.dxfZoomIn Then
                    VerticalAlignmentPic.Pic.Refresh("strErr")
                    VerticalAlignmentPic.Pic.ZoomInitiate(xx, yy)
                End If
            End If
            ' Column 6 text can exceed the cell width, so it is also shown as a tooltip.
            If Design.col = 6 Then
                Me.ToolTip1.SetToolTip(Design, Design.Text)
            Else
                Me.ToolTip1.SetToolTip(Design, "")
            End If
        End With
        Exit Sub
' Any error is ignored.
lop:
        notvalid = 0
    End Sub

    Private Sub Design_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Design.DblClick

        ' flagChange is set for every column; the column cases do nothing.
        flagChange = True
        Select Case Design.col
            Case 1
            Case 2
            Case 3
        End Select
    End Sub

    Private Sub Design_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Design.LeaveCell
        ' Runs once per setting of FLAG5 and clears it, so a leave without a preceding edit does
        ' nothing.
        If FLAG5 = True Then FLAG5 = False Else Exit Sub
        Design.Redraw = False
        If Design.col = 3 Then
            ' yy is a shared field that the click handlers also use for picture coordinates. Here
            ' it holds the row only long enough to restore the cursor after the update calls.
            yy = Design.row
            Call updatebyslopeLong(Design)
            Design.row = yy
            Call Fillnum10(Design)

        ElseIf Design.col = 2 Then
            yy = Design.row
            Call updateallslopesLong(Design)
            Design.row = yy
            ' After an elevation edit the cursor moves to the slope column.
            Design.col = 3
        End If

        Design.Redraw = True
    End Sub

    ''' <summary>
    ''' Same row highlight and zoom as Design_ClickEvent, for Design1, with a message box on any
    ''' error.
    ''' </summary>
    Private Sub Design1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Design1.ClickEvent
        On Error GoTo lop
        Dim notvalid As Object
        PaintROW(obd, 2)
        If Design1.row <> Design1.Rows - 1 Then
            Insert5 = True
        Else
            Insert5 = False
        End If

        LastVal()
        xx = VerticalAlignmentPic.Pic.CvtX(Lastx1)
        yy = VerticalAlignmentPic.Pic.CvtY(CSng((Lasty1 - Gmin) * Scale_fact))
        ' Zooms only if the converted X exceeds -5000 and the picture is not in zoom-in mode.
        If xx > -5000 And VerticalAlignmentPic.Pic.ZoomFunction <> DXFINPro51.ZoomFunctionEnum.dxfZoomIn Then
            VerticalAlignmentPic.Pic.Refresh("strErr")
            VerticalAlignmentPic.Pic.ZoomInitiate(xx, yy)
        End If
        Exit Sub
lop:
        notvalid = 0
        MsgBox("Error in a value", 62, "Contoso Engineering")
    End Sub

    Private Sub longtduA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim pp As GeneralParameters.Parameters
        Call generalParam.readparameters(pp)

        ' AutoSize is switched off and back on around the image size change so each tool strip
        ' resizes to the new images.
        ToolbarDES.AutoSize = False
        toolbarTopo.AutoSize = False
        Toolbar1.AutoSize = False
        toolbarWallData.AutoSize = False

        ToolbarDES.ImageScalingSize = imageScalingSize
        toolbarTopo.ImageScalingSize = imageScalingSize
        Toolbar1.ImageScalingSize = imageScalingSize
        toolbarWallData.ImageScalingSize = imageScalingSize

        ToolbarDES.AutoSize = True
        toolbarTopo.AutoSize = True
        Toolbar1.AutoSize = True
        toolbarWallData.AutoSize = True

        Modebox.Font = fontModeBox

        ToolbarDES.Renderer = New ToolStripOverride()
        toolbarTopo.Renderer = New ToolStripOverride()
        Toolbar1.Renderer = New ToolStripOverride()
        toolbarWallData.Renderer = New ToolStripOverride()

        ' The view mode decides which set of frames is shown and loaded.
        Select Case vmViewMode
            Case FormViewMode.vmWallsVertical
                SetRoadsVisible(False)
                frWallsVert.Visible = True
                LoadWallsVertFrame()
            Case FormViewMode.vmRoadsVertical
                SetRoadsVisible(True)
                frWallsVert.Visible = False
                LoadRoadsView()
        End Select

    End Sub
    Public Sub longtduA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        Select Case vmViewMode
            Case FormViewMode.vmWallsVertical
                ArrangeWallsVertFrame()
            Case FormViewMode.vmRoadsVertical
                ResizeRoadsView()
        End Select
    End Sub
    ''' <summary>
    ''' Each cleanup step runs even if an earlier one fails, because errors resume at the next
    ''' statement.
    ''' </summary>
    Private Sub longtduA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo lop
        ew.CtlAutoCAD1.Visible = True

        Name5 = ""
        If AcadVersion Then
            ' Closes extra open documents only while more than one is open, then restores
            ' single-document mode.
            If acadapp.Application.Documents.count > 1 Then acadapp.Application.Documents(1).Close()
            If acadapp.Application.Documents.count > 1 Then Doc1.Close()
            If vmViewMode = FormViewMode.vmWallsVertical Then Doc1 = Nothing
            acadapp.Preferences.System.SingleDocumentMode = True
        End If
        ' Closes the bottom pane, resets its Id and recalculates the main command bar layout.
        If PanesBottom IsNot Nothing Then
            PanesBottom.Close()
            PanesBottom.Id = 0
            ew.CommandBarsMain.RecalcLayout()
        End If

        Form.ActiveForm.Refresh()
        Exit Sub
lop:
        Dim notvalid As Object
        notvalid = 0 : Resume Next
    End Sub
    ''' <summary>
    ''' Index 0 of Sel3 delegates entirely to getsub with the project's .g, .cor and .tri files and
    ''' returns. Indices 1 and 2 call LongDitchDat2 with gFlag +1 or -1 to get 1-based arrays gx, gy
    ''' and a count N.
    ''' </summary>
    Public Sub Get11()
        Dim j As Object
        On Error GoTo lop
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim gx(), gy() As Single
        Dim N As Short
        Dim gFlag As Short
        Select Case RoadsVAList.Sel3.SelectedIndex
            Case 0
                Call getsub(project & ".g", project & ".cor", project & ".tri")
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            Case 1
                gFlag = 1
                Call LongDitchDat2(gFlag, gx, gy, N)
            Case 2
                gFlag = -1
                Call LongDitchDat2(gFlag, gx, gy, N)
        End Select
        With Topo1
            ' Setting Rows to 1 and then 2 empties the grid, leaving the header and one blank
            ' entry row.
            .Rows = 1
            .Rows = 2
            For j = 1 To N
                ' Points with zero elevation are skipped. Every other point fills the current row,
                ' and a new blank row is appended after it.
                If gy(j) = 0 Then GoTo kk
                .col = 1
                .Text = makestring(gx(j))
                .col = 2
                .Text = makestring(gy(j))
                .Rows = .Rows + 1
                .row = .row + 1
kk:
            Next
        End With
        ' Fillnum10 is called after the fill, and flagChange marks the data as changed.
        Call Fillnum10(Topo1)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        flagChange = True
        Exit Sub
lop:
        ' Type mismatches resume at the next statement; other errors end the routine.
        If Err.Number = 13 Then
            Resume Next
        End If
    End Sub
    Public Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.SelectedIndexChanged
        ' Index 2 enables picking, index 1 enables locating and every other index clears both.
        ' Pick5 is set only for index 2 and is left unchanged otherwise.
        new1 = False
        VASorted = False
        LastVal()
        If Modebox.SelectedIndex = 2 Then
            Pick5 = True
            Pick8 = True
            LoCate5 = False
            LoCate8 = False
        ElseIf Modebox.SelectedIndex = 1 Then
            LoCate5 = False
            LoCate8 = True
            Pick8 = False
        Else
            LoCate5 = False
            LoCate8 = False
            Pick8 = False
        End If
    End Sub


    Private Sub Modebox_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.Enter
        VerticalAlignmentPic.Pic.Refresh("strErr")
    End Sub
    Private Sub Modebox_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.Leave
        ' Indices 1 to 3 switch the picture to automatic unzoom, so the click handlers can start a
        ' zoom; any other index sets zoom-in, which those handlers skip.
        If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then VerticalAlignmentPic.Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.dxfUnzoomAuto Else VerticalAlignmentPic.Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.dxfZoomIn
    End Sub

End Class

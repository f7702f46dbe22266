' Handles the keyboard, mouse and lifecycle events of the RoadSection form. Right-clicks on the
' cut and fill slope boxes hand that box to ROADS.SendForAllSlop. Typing in those boxes marks the
' current section as updated in the database, and Enter moves focus along a fixed chain of boxes.
' Form-level key handling blocks typing in column 0 of several grids. When the form closes, the
' mode in ROADS.SenderOfCross decides what is saved: mode 2 saves the extracted typical section,
' while mode 1 saves utilities, land, slope layers and ditch data, and both then close db and ws.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    Private Sub CutRight1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CutRight1.MouseDown
        ' MouseButtons.Right is &H200000, so dividing it by &H100000 gives 2, while a left click
        ' (&H100000) gives 1. The test below therefore reacts only to the right button.
        Dim Button As Short = eventArgs.Button \ &H100000
        ' The modifier flags Shift, Control and Alt (&H10000, &H20000, &H40000) divide down to 1,
        ' 2 and 4, the values of VB6's Shift argument.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        ' Pixel positions are converted to twips, the unit that VB6 mouse handlers received.
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            ' Every slope-box right-click handler here empties Tab1 before handing its box to
            ' SendForAllSlop.
            Tab1 = ""
            ROADS.SendForAllSlop(Me.CutRight1)
        End If
    End Sub

    Private Sub CutRight2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CutRight2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Keys.Return is 13, the same number as the carriage-return character, so comparing
        ' KeyAscii with the enum detects Enter. Any other key counts as an edit: the flag and the
        ' section's update field are set before the key reaches the box.
        If KeyAscii <> System.Windows.Forms.Keys.Return Then
            ROADS.FLAG10 = True
            Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            ' This is the only cut/fill box handler that also records the change in column 15 of
            ' the current SectionsList row.
            SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
        Else
            ' Enter moves from the second right cut box to the second right fill box.
            FillRight2.Focus()
        End If
        ' KeyChar is written back from KeyAscii so that a zeroed KeyAscii would suppress the key.
        ' This handler does not change KeyAscii, so only a typed NUL character ends up marked
        ' Handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CutRight2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CutRight2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' As with the first right cut box, only a right-click sends this box on.
        If Button = 2 Then
            Tab1 = ""
            ROADS.SendForAllSlop(Me.CutRight2)
        End If
    End Sub

    Private Sub Exist_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exist.Leave
        ' Drawing of the Exist grid is suspended while SORTMAIN reorders it as focus leaves, and
        ' restored afterwards.
        Exist.Redraw = False
        ROADS.SORTMAIN(Exist)
        Exist.Redraw = True
    End Sub

    Private Sub Exist_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exist.mnuSendto
        ' The Exist grid's send-to menu passes the whole grid to ROADS.SendForAll.
        ROADS.SendForAll(Exist)
    End Sub

    Private Sub FillLeft1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FillLeft1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii <> System.Windows.Forms.Keys.Return Then
            ROADS.FLAG10 = True
            ' Unlike the CutRight2 handler, this one leaves the SectionsList grid untouched.
            Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        Else
            ' Enter chains focus: FillLeft1 to CutRight1, FillLeft2 to CutRight2, FillRight1 to
            ' CutLeft1, FillRight2 to CutLeft2, and CutRight2 to FillRight2.
            CutRight1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FillLeft1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FillLeft1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' A right-click hands this fill box to SendForAllSlop, after Tab1 is cleared.
        If Button = 2 Then
            Tab1 = ""
            ROADS.SendForAllSlop(Me.FillLeft1)
        End If
    End Sub

    Private Sub FillLeft2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FillLeft2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii <> System.Windows.Forms.Keys.Return Then
            ROADS.FLAG10 = True
            Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        Else
            CutRight2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FillLeft2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FillLeft2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            Tab1 = ""
            ROADS.SendForAllSlop(Me.FillLeft2)
        End If
    End Sub

    Private Sub FillRight1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FillRight1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii <> System.Windows.Forms.Keys.Return Then
            ROADS.FLAG10 = True
            Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        Else
            ' Enter jumps across from the right fill box to the left cut box.
            CutLeft1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FillRight1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FillRight1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            Tab1 = ""
            ROADS.SendForAllSlop(Me.FillRight1)
        End If
    End Sub

    Public Sub FillRight2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FillRight2.Click
        Dim index As Object = 0
    End Sub

    Private Sub FillRight2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FillRight2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii <> System.Windows.Forms.Keys.Return Then
            ROADS.FLAG10 = True
            Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        Else
            ' Enter leads from the second right fill box to the second left cut box.
            CutLeft2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FillRight2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FillRight2.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        If Button = 2 Then
            Tab1 = ""
            ROADS.SendForAllSlop(Me.FillRight2)
        End If
    End Sub

    Public Sub RoadSection_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Failures of ZoomExtents are swallowed so that activation still goes on to raise
        ' RoadSuper.
        Try
            Pic.ZoomExtents()
        Catch ex As Exception
        End Try
        ' RoadSuper is raised only when dosntload reports False for it.
        If (dosntload("RoadSuper")) = False Then RoadSuper.BringToFront()
    End Sub

    Private Sub RoadSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Click


        ' A click on the form surface raises RoadUtil when dosntload reports False for it;
        ' otherwise it raises this form.
        If (dosntload("RoadUtil")) = False Then
            RoadUtil.BringToFront()
        Else
            Me.BringToFront()
        End If
    End Sub

    Private Sub RoadSection_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData carries the modifier flags in its high bits, so dividing by &H10000 gives 1, 2
        ' or 4 for Shift, Control or Alt.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim ignoredKey As Object

        ' Mode 2 checks only TypicalList. Every other mode checks the six grids below, clearing
        ' KeyCode when the active grid is on column 0, which are the same conditions the KeyPress
        ' handler uses.
        Select Case ROADS.SenderOfCross
            Case 2
                Select Case KeyCode
                    ' Return and Delete bypass the column-0 check.
                    Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Delete
                        ignoredKey = 0
                    Case Else
                        If Me.ActiveControl.Name = "TypicalList" And TypicalList.col = 0 Then KeyCode = 0
                End Select
            Case Else
                Select Case KeyCode
                    Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Delete
                        ignoredKey = 0
                    Case Else
                        If Me.ActiveControl.Name = "Basin" And Basin.col = 0 Then KeyCode = 0
                        If Me.ActiveControl.Name = "Structure_Renamed" And Structure_Renamed.col = 0 Then KeyCode = 0
                        If Me.ActiveControl.Name = "Exist" And Exist.col = 0 Then KeyCode = 0
                        If Me.ActiveControl.Name = "Util" And Util.col = 0 Then KeyCode = 0
                        If Me.ActiveControl.Name = "TpDes" And TpDes.col = 0 Then KeyCode = 0
                        If Me.ActiveControl.Name = "TpStruc" And TpStruc.col = 0 Then KeyCode = 0
                End Select
        End Select
    End Sub


    Private Sub RoadSection_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ignoredKey As Object

        ' In mode 2 only column 0 of TypicalList rejects typing. Other modes guard six grids plus
        ' SectionsList.
        Select Case ROADS.SenderOfCross
            Case 2
                Select Case KeyAscii
                    ' Keys.Return is 13 and Keys.Delete is 46, so as KeyAscii values they match
                    ' Enter and the "." character, and both of these bypass the column-0 check.
                    Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Delete
                        ignoredKey = 0
                    Case Else
                        If Me.ActiveControl.Name = "TypicalList" And TypicalList.col = 0 Then KeyAscii = 0
                End Select
            Case Else
                Select Case KeyAscii
                    Case System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Delete
                        ignoredKey = 0
                    Case Else
                        ' Example: typing "5" (KeyAscii 53) while Basin is active on column 0 sets
                        ' KeyAscii to 0, and the key is then marked Handled below.
                        If Me.ActiveControl.Name = "Basin" And Basin.col = 0 Then KeyAscii = 0
                        If Me.ActiveControl.Name = "Structure_Renamed" And Structure_Renamed.col = 0 Then KeyAscii = 0
                        If Me.ActiveControl.Name = "Exist" And Exist.col = 0 Then KeyAscii = 0
                        If Me.ActiveControl.Name = "Util" And Util.col = 0 Then KeyAscii = 0
                        If Me.ActiveControl.Name = "TpDes" And TpDes.col = 0 Then KeyAscii = 0
                        If Me.ActiveControl.Name = "TpStruc" And TpStruc.col = 0 Then KeyAscii = 0
                End Select
                ' Column 0 of SectionsList accepts only Enter. This check does not exempt 46, so a
                ' "." is rejected there.
                If KeyAscii = System.Windows.Forms.Keys.Return Then
                Else
                    If Me.ActiveControl.Name = "SectionsList" And SectionsList.col = 0 Then KeyAscii = 0
                End If
        End Select
        ' A KeyAscii of 0 becomes a NUL KeyChar and is marked Handled, so the grid never receives
        ' the key.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub RoadSection_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        Dim Utilityy As Utilit
        Dim LandData As RoadLayout.Develop
        Dim Param As GeneralParameters.Parameters
        Dim StaL() As Single, StaR() As Single, InvL() As Single, InvR() As Single
        Dim NumL As Short, NumR As Short

        Dim Rs1 As DAO.Recordset
        Dim Rs2 As DAO.Recordset, Rs3 As DAO.Recordset, Rs4 As DAO.Recordset
        Dim RDitc As String, LDitc As String

        ' Any error in the close sequence stores Err.Number at DoAddClause and resumes at the next
        ' statement, so one failing step does not stop the remaining saves and closes.
        On Error GoTo DoAddClause
        ' LoadSection is cleared in every mode.
        LoadSection = False
        Select Case ROADS.SenderOfCross
            Case 2 ' Extract section
                ' Saving happens only when the project's ".rod" file exists; otherwise nothing is
                ' written and db and ws are left as they are.
                If Dir(project & ".rod", vbNormal) <> "" Then
                    ' Column 11 of the selected TypicalList row goes into station3 first. Both
                    ' saves run before db is closed and the ROADS open flags are reset.
                    station3.Text = TypicalList.TextMatrix(TypicalList.row, 11)
                    writetoDB2()
                    UpdateDBTPSections()
                    db.Close()
                    db = Nothing
                    ROADS.DbOpen = False
                    ROADS.FLAG1 = False
                    ws.Close()
                    ws = Nothing
                End If
                If (dosntload("RoadExtractSTAT")) = False Then RoadExtractSTAT.Close()
                Cursor.Current = System.Windows.Forms.Cursors.Default
            Case 1
                ' Mode 1 first closes the dependent RoadSuper and greport forms, and refreshes
                ' this form twice after RoadSuper closes.
                If (dosntload("RoadSuper")) = False Then
                    RoadSuper.Close()
                    Me.Refresh()
                    Me.Refresh()
                End If
                If (dosntload("greport")) = False Then
                    greport.Close()
                End If
                If Dir(project & ".rod", vbNormal) <> "" Then
                    ' Fillnum10 runs on the Util grid before GetUtilSCREEN reads it. The utility
                    ' and land screens are then stored under the station in station2, converted
                    ' through ConvertPoint and MyCsng.
                    Call Fillnum10(Util)
                    Call GetUtilSCREEN(Utilityy)
                    Call PutUtil(Globalvalue, MyCsng(ConvertPoint(station2.Text)), Utilityy)
                    Call GetlandSCREEN(LandData)
                    Call PutLand(Globalvalue, MyCsng(ConvertPoint(station2.Text)), LandData)
                    ' A side's slope layer is saved only while that side's tab is on page 0 and a
                    ' combo entry past the first is chosen. One SlopeExistL buffer carries the
                    ' left side (0) and then the right side (1): it is read from the screen,
                    ' stored under the combo text, then written back to the screen.
                    If LeftT.SelectedIndex = 0 Then
                        If cmbInsertLayersL.SelectedIndex > 0 Then
                            Call getSlopeLayerScreen(SlopeExistL, 0)
                            Call PutSlopeLayerE(SlopeExistL, MyCsng(ConvertPoint(station2.Text)), cmbInsertLayersL.Text)
                            Call PutSlopeLayerScreen(SlopeExistL, 0)
                        End If
                    End If
                    If RightT.SelectedIndex = 0 Then
                        If cmbInsertLayersR.SelectedIndex > 0 Then
                            Call getSlopeLayerScreen(SlopeExistL, 1)
                            Call PutSlopeLayerE(SlopeExistL, MyCsng(ConvertPoint(station2.Text)), cmbInsertLayersR.Text)
                            Call PutSlopeLayerScreen(SlopeExistL, 1)
                        End If
                    End If
                    writetoDB()
                    ' UpdateDBSections runs only when flagupd is set.
                    If flagupd = True Then
                        UpdateDBSections()
                    End If

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' A minimized form is restored, shown and activated before the ditch work,
                    ' with drawing of Basin switched back on.
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                        Basin.Redraw = True
                        MyBase.Show()
                        Me.Refresh()
                        Me.Activate()
                    End If
                    ' The ditch table names are Globalvalue followed by DITCHL1 or DITCHR1. Each
                    ' side is opened twice, once filtered on INVERT and once unfiltered.
                    LDitc = Globalvalue & "DITCHL1"
                    RDitc = Globalvalue & "DITCHR1"

                    Rs3 = db.OpenRecordset("select distinct * from " & LDitc & " WHERE INVERT<>'""' ;")
                    Rs4 = db.OpenRecordset("select distinct * from " & RDitc & " WHERE INVERT <> '""'")
                    Rs1 = db.OpenRecordset("select distinct * from " & LDitc)
                    Rs2 = db.OpenRecordset("select distinct * from " & RDitc)

                    ' When FLAG10 is set, DikurrAllFast runs with ChangeRDitch and ChangeLDitch
                    ' both ending False, whatever the InCross flags held, and FLAG10 is cleared
                    ' afterwards.
                    If FLAG10 Then
                        If ChangeRDitchInCross Then ChangeRDitch = True
                        If ChangeLDitchInCross Then ChangeLDitch = True

                        ChangeRDitch = False
                        ChangeLDitch = False


                        DikurrAllFast()
                        FLAG10 = False

                    End If
                    If ChangeRDitchInCross Or ChangeLDitchInCross Then
                        ' GetRS3 fills station and invert arrays for each side, along with their
                        ' counts. A side with points and a pending InCross change is written to
                        ' LongDESR or LongDESL. A side with zero points has its flag cleared
                        ' without any write.
                        Call GetRS3(StaL, StaR, InvL, InvR, NumL, NumR)
                        If NumR > 0 And ChangeRDitchInCross Then
                            Call PutLongFromCross(InvR, StaR, NumR, "LongDESR", False)
                            ChangeRDitchInCross = False
                        ElseIf NumR = 0 Then
                            ChangeRDitchInCross = False
                        End If
                        If NumL > 0 And ChangeLDitchInCross Then
                            Call PutLongFromCross(InvL, StaL, NumL, "LongDESL", False)
                            ChangeLDitchInCross = False
                        ElseIf NumL = 0 Then
                            ChangeLDitchInCross = False
                        End If
                    End If
                    ' db and ws are closed and the ROADS flags are reset only after all the reads
                    ' and writes above.
                    db.Close()
                    db = Nothing
                    ROADS.DbOpen = False
                    ROADS.FLAG1 = False
                    ws.Close()
                    ws = Nothing
                End If
                ' The parameter record is read, given the current road number and name from ROADS,
                ' and written back whole, so its other fields keep their stored values.
                GlobalParams.generalParam.readparameters(Param)
                Param.CurrentRoad1 = ROADS.CurrentRoad
                Param.currentroadname = ROADS.currentroadname
                GlobalParams.generalParam.writeparameters(Param)
                ' The progress bar is forced to 100 before ProgressBarFinish.
                ew.ProgressBar.Value = 100
                ProgressBarFinish()
        End Select
        ' In every mode, including values other than 1 and 2 that skip both branches, the layout
        ' form is closed when dosntload reports False for RoadsL.
        If (dosntload("RoadsL")) = False Then RoadLayout_frm.Close()
        Exit Sub
DoAddClause:
        ' The error number is kept in setNumare, and Resume Next continues at the statement after
        ' the one that failed.
        Dim setNumare As Object = 0 : setNumare = Err.Number
        Resume Next
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub RoadSection_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim ind As Object

        ' Any error jumps to EndSub, which ends the handler without the remaining cleanup.
        On Error GoTo EndSub

        Dim ParamNe As GeneralParameters.Parameters


        ' Unload1 and Can5 are raised around the self-close call. Unload1 is lowered again
        ' straight after, while Can5 stays True.
        Unload1 = True
        Can5 = True
        If (dosntload("RoadSection")) = False Then
            Me.Close()
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Unload1 = False
        If (dosntload("messegeform")) = False Then MessageForm.Close()
        ' The progress state is completed and percent is reset to 0 for the next run.
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        percent = 0

        Select Case ROADS.SenderOfCross
            Case 2 ' Extract section
                ' The command-bar layout is saved under the "extract" key in mode 2 and under
                ' "cross" in all other modes.
                CommandBars1.SaveCommandBars("AlreVan", "AlreVan2004", "extract")
                GlobalParams.generalParam.readparameters(ParamNe)

                ' INDEX6 is stored as TypicIndex through a read-modify-write of the parameter
                ' record.
                ParamNe.TypicIndex = INDEX6
                GlobalParams.generalParam.writeparameters(ParamNe)
                If (dosntload("RoadSection")) = False Then Me.Close()
            Case Else
                CommandBars1.SaveCommandBars("AlreVan", "AlreVan2004", "cross")

        End Select
        ' RoadUtil is closed if dosntload reports it as loaded, and the cursor is reset.
        If (dosntload("RoadUtil")) = False Then RoadUtil.Close()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

EndSub:
        ind = 0
    End Sub

    Private Sub Land_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Land.mnuSendto
        ' The land grid's screen values are read into CopyDev before the grid is passed to
        ' ROADS.SendForAll.
        GetlandSCREEN(CopyDev)
        If Land.col <> 3 Then
            Dim index As Object = 0
        End If

        ROADS.SendForAll(Land)
    End Sub

End Class

' Applies the pipe-section settings and redraws the selected pipe run when OK is pressed, and
' stores the smoothing and manual-valve options as they change. okbutton_Click first tidies the
' rows of the design, cable or manhole grid on PipesSectionsBottom, depending on CurPipeType, and
' saves the general parameters. It then writes manhole and ground data to the database, reads back
' two point sets and works out the section range. Last, it draws through DrawpipeCad. The range
' kept in RangeFrom, RangeTo and RangeChange carries from one click to the next, and the progress
' bar is reset on both the normal and the error path.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class PipesSectionsRight
    Inherits System.Windows.Forms.Form

    'this procedure will draw the new section of existing pipes session
    Public Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click

        ' num1 and num2 receive the point counts of the two ground sets, read with flags 0 and 1;
        ' x/y and x1/y1 receive their coordinates.
        Dim num1, j As Short
        Dim num2 As Short
        Dim pipesID As Integer
        Dim x(), y() As Single
        Dim x1(), y1() As Single
        Dim rfrom, rto As Single

        Dim obj As GeneralParameters.Parameters
        Dim obj1 As GeneralParameters.Parameters
        Dim v() As PipesDorot.Valve
        Dim countvals As Short


        ' Any runtime error from here on jumps to ErrHand, which logs it and resets the progress
        ' bar without raising it again.
        On Error GoTo ErrHand

        generalParam.readparameters(obj)


        g_AppLogger.Log("okbutton click 1", 2)
        With PipesSectionsBottom
            If CurPipeType = 2 Then
                ' Rows 1 to Rows-2 are checked; with Rows = 5, j runs 0..2 and visits rows 1-3,
                ' while row 0 and the last row are never touched.
                For j = 0 To .listdesign.Rows - 3
                    ' A row counts as incomplete when column 3 or 4 is empty. From the second
                    ' checked row on, it also counts when row 1 column 1 is filled and the row's
                    ' column 5 is empty.
                    If .listdesign.get_TextMatrix(j + 1, 3) = "" Or .listdesign.get_TextMatrix(j + 1, 4) = "" Or (j >= 1 And .listdesign.get_TextMatrix(1, 1) <> "" And .listdesign.get_TextMatrix(j + 1, 5) = "") Then
                        ' For an incomplete row, the current cell is moved onto that row and
                        ' stepped through other columns, ending on the column it started from
                        ' (5→3→5→4→5, 4→3→4, 3→4→3). No cell text is changed here.
                        If .listdesign.col = 5 Then 'delete point
                            .listdesign.row = j + 1
                            .listdesign.col = 3
                            .listdesign.col = 5
                            .listdesign.col = 4
                            .listdesign.col = 5
                        Else
                            If .listdesign.col = 4 Then
                                .listdesign.row = j + 1
                                .listdesign.col = 3
                                .listdesign.col = 4
                            Else
                                If .listdesign.col = 3 Then
                                    .listdesign.row = j + 1
                                    .listdesign.col = 4
                                    .listdesign.col = 3
                                End If
                            End If
                        End If
                    End If
                Next j
                ' Spacing defaults are filled only when the maximum is 0. In one unit mode the
                ' minimum is a third of the new maximum; in the other both are fixed (2000 and
                ' 670).
                If obj.MetricSystem = 0 Then
                    If obj.pipesMaxDistanceBetweenValve = 0 Then
                        obj.pipesMaxDistanceBetweenValve = makestring(600, False)
                        obj.pipesMinDistanceBetweenValve = makestring(obj.pipesMaxDistanceBetweenValve / 3, False)
                    End If
                Else
                    If obj.pipesMaxDistanceBetweenValve = 0 Then
                        obj.pipesMaxDistanceBetweenValve = makestring(2000, False)
                        obj.pipesMinDistanceBetweenValve = makestring(670, False)
                    End If
                End If
            Else
                If CurPipeType = 3 Then
                    For j = 0 To .listcables.Rows - 3 'delete if necessary the last point
                        ' A cable row with an empty column 3 is visited by moving from column 3 to
                        ' 2. A row with an empty column 5 is revisited only if column 5 is already
                        ' current.
                        If .listcables.get_TextMatrix(j + 1, 3) = "" Then
                            .listcables.row = j + 1
                            .listcables.col = 3
                            .listcables.col = 2
                        Else
                            If .listcables.get_TextMatrix(j + 1, 5) = "" Then
                                If .listcables.col = 5 Then
                                    .listcables.row = j + 1
                                    .listcables.col = 4
                                    .listcables.col = 5
                                End If
                            End If
                        End If
                    Next j
                Else
                    For j = 0 To .listmanholes.Rows - 3
                        ' The manhole check mirrors the design one on columns 4, 6 and 7. The
                        ' current cell ends on column 4 if it started there, and on 6 otherwise.
                        If (.listmanholes.get_TextMatrix(j + 1, 4) = "") Or (.listmanholes.get_TextMatrix(j + 1, 6) = "") Or (j >= 1 And .listmanholes.get_TextMatrix(1, 1) <> "" And .listmanholes.get_TextMatrix(j + 1, 7) = "") Then
                            If .listmanholes.col = 4 Then 'delete point
                                .listmanholes.row = j + 1
                                .listmanholes.col = 6
                                .listmanholes.col = 4
                            Else
                                .listmanholes.row = j + 1
                                .listmanholes.col = 4
                                .listmanholes.col = 6
                            End If
                        End If
                    Next j

                End If
            End If
            generalParam.writeparameters(obj)

            g_AppLogger.Log("okbutton click 2", 2)
            ' With no selection in Combo1, the handler stops after saving parameters and before
            ' any database work, leaving the progress bar as it is.
            If Combo1.Text = "" Then Exit Sub
            g_AppLogger.Log("okbutton click 3", 2)
            pipesID = GetpipesID(pipesdb, pipesname, False)
            SetSmoothMode(pipesID, Option2.Checked)
            UpdatemanholesDetails(pipesdb, pipesname, True) 'Update the manholes data in the database

            UpdateGround(pipesdb, pipesname, .combo_topo.SelectedIndex, True)

            g_AppLogger.Log("okbutton click 4", 2)
            GetdatGroundNum(pipesdb, pipesID, num1, 0)
            GetdatGroundNum(pipesdb, pipesID, num2, 1)

            ' obj1 is read after the database updates, so the range and valve decisions below use
            ' the parameters as stored now, not the obj copy.
            generalParam.readparameters(obj1)

            g_AppLogger.Log("okbutton click 5", 2)
            ' When the first set is empty and the second has fewer than two points,
            ' GetVerticaltopo is called before the coordinates are loaded.
            If num1 = 0 And num2 < 2 Then GetVerticaltopo(pipesdb, "Existing", Combo1.Text, True)

            GetdatGround(pipesdb, pipesID, num1, y, x, 0)
            GetdatGround(pipesdb, pipesID, num2, y1, x1, 1)

            g_AppLogger.Log("okbutton click 6", 2)
            ' The range is recalculated when no end value is set yet or RangeChange is on.
            ' Otherwise the values the user typed are checked further down.
            If To1.Text = "" Or RangeChange Then
                If num1 <> 0 Or num2 <> 0 Then
                    ' find_range always receives a non-empty set first; when the first set is
                    ' empty, the two sets are passed in swapped order.
                    If num1 = 0 Then
                        find_range(y1, x1, num2, y, x, num1, rfrom, rto)
                    Else
                        find_range(y, x, num1, y1, x1, num2, rfrom, rto)
                    End If
                    RangeFrom = rfrom
                    ' The end is rounded through a two-decimal string, so an rto of 123.456
                    ' becomes 123.46.
                    RangeTo = CSng(Format(rto, "0.00"))
                    From1.Text = CStr(RangeFrom)
                    To1.Text = CStr(RangeTo)
                    Dist.Text = CStr(RangeTo)
                    ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)
                Else
                    If obj1.pipesCompupeAirValve = 1 Then
                        If num1 = 0 Then
                            ' With no ground points at all, the end of the range comes from column
                            ' 1 of row Rows-2 of the design grid, the last row the cleanup loop
                            ' checks.
                            RangeTo = MyCsng(.listdesign.get_TextMatrix(.listdesign.Rows - 2, 1))
                            To1.Text = CStr(RangeTo)
                            Dist.Text = CStr(RangeTo)
                            ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)
                        End If
                    Else
                        To1.Text = ""
                        Dist.Text = ""
                        ToolTip1.SetToolTip(To1, "")
                    End If
                End If
            Else
                If obj1.pipesCompupeAirValve = 1 Then
                    If num1 = 0 Then
                        RangeFrom = MyCsng(From1.Text)
                        RangeTo = MyCsng(.listdesign.get_TextMatrix(.listdesign.Rows - 2, 1))
                        To1.Text = CStr(RangeTo)
                        Dist.Text = CStr(RangeTo)
                        ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)
                    Else
                        RangeFrom = PortVal(From1.Text)
                        From1.Text = CStr(RangeFrom)
                        RangeTo = PortVal(To1.Text)
                        hfactor = PortVal(Fact.Text)
                    End If
                Else
                    If num1 = 0 Then
                        find_range(y1, x1, num2, y, x, num1, rfrom, rto)
                        To1.Text = ""
                        From1.Text = ""
                    Else
                        find_range(y, x, num1, y1, x1, num2, rfrom, rto)
                    End If
                    RangeFrom = rfrom
                    RangeTo = CSng(Format(rto, "0.00"))
                    Dist.Text = CStr(RangeTo)
                    ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)
                    ' A typed range is kept only if From is not above To and To is nonzero. From
                    ' 50 with To 30, or any To of 0, is replaced by the computed range.
                    If PortVal(From1.Text) > PortVal(To1.Text) Or PortVal(To1.Text) = 0 Then
                        From1.Text = CStr(RangeFrom)
                        To1.Text = CStr(RangeTo)
                    Else
                        RangeFrom = PortVal(From1.Text)
                        From1.Text = CStr(RangeFrom)
                        RangeTo = PortVal(To1.Text)
                        hfactor = PortVal(Fact.Text)
                    End If
                End If
            End If
        End With
        ' Cleared so the next click keeps the user's From/To unless the range is marked as changed
        ' again.
        RangeChange = False

        percent = 99
        ew.ProgressBar.Value = percent
        g_AppLogger.Log("okbutton click 7", 2)
        g_AppLogger.Log("okbutton click 7 num1  = " & num1 & "num2 = " & num2, 2)
        ' Drawing happens when either set has more than one point. Otherwise it happens only when
        ' pipesCompupeAirValve is 1 and an end of range is known.
        If num1 > 1 Or num2 > 1 Then
            If CurPipeType = 2 And obj1.pipesCompupeAirValve = 1 Then
                ' For pipe type 2, valves are rebuilt from the design list and written to the
                ' database before the run is drawn.
                ValvesFromListDesign(v, countvals, True)
                UpdateValvesInDB(v, countvals, pipesID, True)
            End If
            g_AppLogger.Log("before drawpipecad = " & VB.Now, 1)
            DrawpipeCad(CurPipeType, pipesID)
            g_AppLogger.Log("after drawpipecad = " & VB.Now, 1)
            If CurPipeType = 2 Then
                ' After drawing, the design table's valves are refreshed only when manual valves
                ' are off (PipesManualValves = 0).
                If obj.PipesManualValves = 0 Then
                    PipesSectionsBottom.UpdateValvesInDesignTable(pipesID)
                End If
            End If
        Else
            If (obj1.pipesCompupeAirValve = 1 And RangeTo <> 0) Then
                If CurPipeType = 2 Then
                    ValvesFromListDesign(v, countvals, True)
                    UpdateValvesInDB(v, countvals, pipesID, True)
                End If
                DrawpipeCad(CurPipeType, pipesID)
                If CurPipeType = 2 And obj.PipesManualValves = 0 Then
                    PipesSectionsBottom.UpdateValvesInDesignTable(pipesID)
                End If
            Else
            End If
        End If

        ' This runs for pipe type 2 whether or not anything was drawn.
        If CurPipeType = 2 Then fill_water_ground(pipesdb, True)

        label_lastx.Text = "0"
        label_lasty.Text = "0"
        percent = 0
        ew.ProgressBar.Value = 100
        ProgressBarFinish()


        Exit Sub

ErrHand:
        percent = 0
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        g_AppLogger.Log("okbutton click error = " & Err.Description, 2)
    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        Dim pipesID As Integer

        ' Only the button that becomes checked acts, so switching options triggers a single
        ' update, not two.
        If eventSender.Checked Then
            On Error GoTo ErrHand
            If SmoothAll.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Both option handlers pass Option2's state, so the value sent is the same
                ' whichever button raised the event.
                UpdateSmoothToAllPipes(Option2.Checked)
            Else
                pipesID = GetpipesID(pipesdb, pipesname, False)
                SetSmoothMode(pipesID, Option2.Checked)
            End If
            Exit Sub
ErrHand:
            ' Errors while saving the smoothing mode are cleared silently and the option stays as
            ' chosen.
            Err.Clear()
        End If
    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        Dim pipesID As Integer

        If eventSender.Checked Then
            On Error GoTo ErrHand
            If SmoothAll.CheckState = System.Windows.Forms.CheckState.Checked Then
                UpdateSmoothToAllPipes(Option2.Checked)
            Else
                pipesID = GetpipesID(pipesdb, pipesname, False)
                SetSmoothMode(pipesID, Option2.Checked)
            End If
            Exit Sub
ErrHand:
            Err.Clear()
        End If
    End Sub

    Private Sub SmoothAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SmoothAll.CheckStateChanged
        On Error GoTo ErrHand
        ' Unchecking SmoothAll changes nothing already stored; only checking it pushes the current
        ' mode to every pipe.
        If SmoothAll.CheckState = System.Windows.Forms.CheckState.Checked Then
            UpdateSmoothToAllPipes(Option2.Checked)
        End If
        Exit Sub
ErrHand:
        Err.Clear()
    End Sub

    Private Sub Valvesmanual_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Valvesmanual.CheckStateChanged
        Dim obj As GeneralParameters.Parameters

        On Error GoTo ErrHand
        generalParam.readparameters(obj)
        ' The raw CheckState is stored (0 unchecked, 1 checked, 2 indeterminate). okbutton_Click
        ' treats only 0 as "not manual".
        obj.PipesManualValves = Valvesmanual.CheckState
        generalParam.writeparameters(obj)
        Exit Sub
ErrHand:
        Err.Clear()
    End Sub

    Private Sub Tool_VerticalLeft_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Tool_VerticalLeft.ItemClicked
        ' Errors from any toolbar action are ignored, and names not listed below do nothing.
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "Status"
                Statusbutton_Click()
            Case "Load"
                command_load_Click()
            Case "Save"
                Saveas()
            Case "Dh"
                SSCommand2_Click()
            Case "GetDAll"
                commandgetdall_Click()
            Case "GetTAll"
                commandgettall_Click()
            Case "polyline"
                PipesSectionsSelectLine.Show()
        End Select
    End Sub
End Class

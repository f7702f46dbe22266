' Handles the toolbar commands and grid cell events of a pipe sections form, and fills the design
' grid with stations for a pipeline. The toolbar handlers pick an action by command Id or item
' name and hand it to routines of the form or open dialogs for the pipeline named in
' cmbPipelineName. PipesWSDivision loads the pipeline's design, line and topography data, then
' either rebuilds the design grid or, in add mode, merges new stations into it through
' AddDivisionEveryIP and AddDivisionEveryMeters. Most edits set the form-level FlagVerChanged.
' AcadControlLoad starts the embedded AutoCAD control.
Imports System.Runtime.InteropServices
Imports AutoCADControl
Imports SDFGrid
Imports SDFGrid.SDFlexGrid
Imports XtremeCommandBars
Partial Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    Private Sub listdesign_MouseMoveEvent(ByVal Sender As Object, ByVal e As MouseMoveEventArgs) Handles listdesign.MouseMoveEvent
        ' The popup fr2 stays visible only while the mouse grid column is 7, 9 or 10; any other
        ' column hides it.
        If listdesign.Col <> 7 And listdesign.Col <> 9 And listdesign.Col <> 10 Then fr2.Visible = False
    End Sub

    Private Sub CommandBarsPipes_Execute(ByVal sender As System.Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBarsPipes.Execute
        ' Any error from a command jumps to L0, which shows the error before the handler returns.
        On Error GoTo L0
        With e
            ' An Id other than 1301, 1302 or 1303 falls through and does nothing.
            Select Case .control.Id
                Case 1301 : Call SaveProject()
                Case 1302 : Call Print_button_Click()
                Case 1303 : Call DXF_button_Click()
            End Select
        End With
L0:
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
        End If
    End Sub

    Private Sub Toolbar_Vertical_Right_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar_Vertical_Right.ItemClicked
        ' With Resume Next, an error in this handler, or one that a called routine leaves
        ' unhandled, is skipped without any message.
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "D" : Call Command_d_Click()
            Case "S" : Call command_size_Click()
            Case "KeepSlopeMH" : Call command_KeelSlopeMH()
            Case "DhBottom" : Call DhCMD_Click()
            Case "btnSleeves"
                ' The sleeves dialog is modal and receives the pipeline name currently shown in
                ' the combo box.
                Dim f As New PipesSectionsSleeves(cmbPipelineName.Text)
                f.ShowDialog()
            Case "EraseRight" : Call DesClear_Click()
        End Select
    End Sub
    Private Sub command_KeelSlopeMH()
        On Error GoTo L0
        Dim Y As String
        Dim i As Integer
        Dim MyAns As MsgBoxResult
        Dim Empt As Boolean
        Dim Dh As Single
        Dim prm As GeneralParameters.Parameters
        Dim DELEMTIES As Integer
        ' The parameters are read first because their Keep and KeepDrainage flags decide, per pipe
        ' type, whether drops carry into the next row and which column RecalcManholes gets.
        generalParam.readparameters(prm)
        Empt = True
        Dim DhTotal As Single = 0
        ' Any text in column 5 of a row counts as an existing drop. If none is found, DELEMTIES
        ' keeps its default of 0, which fills every empty cell, so all drops get computed.
        For i = 1 To listmanholes.Rows - 1
            If listmanholes.TextMatrix(i, 5) <> "" Then Empt = False : Exit For
        Next
        If Empt = False Then
            MyAns = MsgBox("Drops exist in the table. Overwrite?" & Chr(13) & "By pressing 'Yes' all drops will be re-calculated." & Chr(13) & _
                             "By pressing 'No', only empty drops will be calculate.", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical, AppVerName)
            If MyAns = MsgBoxResult.Cancel Then Exit Sub
            If MyAns = MsgBoxResult.Yes Then DELEMTIES = 1
            If MyAns = MsgBoxResult.No Then DELEMTIES = 0
        End If
        ' The first two rows and the last two are left out, so row i + 1, written below, stays
        ' inside the grid.
        For i = 2 To listmanholes.Rows - 3
            If listmanholes.TextMatrix(i, 13) <> "" Then
                Y = listmanholes.TextMatrix(i, 13)
                ' A value beginning with "*" keeps everything after the star, and any other value
                ' keeps the text before the first "/". A value with neither makes Substring fail,
                ' and control goes to L0.
                If Y(0) = "*" Then Y = Y.Substring(1, Y.Length - 1) Else Y = Y.Substring(0, Y.IndexOf("/"))
                'bug on load manholes without material
                Dh = CSng(listmanholes.TextMatrix(i, 7).ToSingle3 * Y.ToSingle3 * 0.01 / 100)
                ' A drop is written only when columns 4 and 15 both hold numbers. Other rows leave
                ' column 5 and DhTotal unchanged.
                If listmanholes.TextMatrix(i, 4) <> "" And IsNumeric(listmanholes.TextMatrix(i, 4)) And _
                                listmanholes.TextMatrix(i, 15) <> "" And IsNumeric(listmanholes.TextMatrix(i, 15)) Then
                    If DELEMTIES = 1 Then
                        listmanholes.TextMatrix(i, 5) = Dh
                    ElseIf DELEMTIES = 0 And listmanholes.TextMatrix(i, 5) = "" Then
                        listmanholes.TextMatrix(i, 5) = Dh
                    End If

                    ' DhTotal grows by the drop now in column 5, whether computed here or kept
                    ' when No was chosen.
                    DhTotal += listmanholes.TextMatrix(i, 5).ToSingle
                    FlagVerChanged = True

                    ' Because DhTotal is cumulative, each following row's column 4 grows by the
                    ' sum of all drops so far. For example, drops 0.02 and 0.03 add 0.02 to the
                    ' third row and 0.05 to the fourth.
                    If (CurPipeType = 1 And prm.KeepDrainage) Or _
                    (CurPipeType = 0 And prm.Keep) Then
                        listmanholes.TextMatrix(i + 1, 4) = listmanholes.TextMatrix(i + 1, 4) + DhTotal
                    End If
                End If
            End If
        Next

        ' The same parameter test picks the column passed to RecalcManholes: 7 when drops are
        ' carried forward, 5 otherwise.
        If (CurPipeType = 1 And prm.KeepDrainage) Or _
               (CurPipeType = 0 And prm.Keep) Then
            Call pipes.RecalcManholes(2, listmanholes.Rows, 7, 0, pipes.Currentpipe)
        Else
            Call pipes.RecalcManholes(2, listmanholes.Rows, 5, 0, pipes.Currentpipe)
        End If

L0:
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
    End Sub

    Private Sub listtopo_LeaveCell(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listtopo.LeaveCell
        ' L0 has no handler, so any error here ends the event without a message.
        On Error GoTo L0
        If listtopo.Rows <= 2 Then Exit Sub
        FlagVerChanged = True
        ' When the first data row has a distance or column 2 value but no station, its station is
        ' set to 0 so the rows below have a base to add to.
        If Trim(listtopo.TextMatrix(1, 0)) = "" And (Trim(listtopo.TextMatrix(1, 1)) <> "" Or Trim(listtopo.TextMatrix(1, 2)) <> "") Then listtopo.TextMatrix(1, 0) = "0"
        If listtopo.Row > 0 Then
            If IsNumeric(listtopo.TextMatrix(listtopo.Row - 1, 0)) Or Trim(listtopo.TextMatrix(listtopo.Row - 1, 0)) = "" Then
                Dim R As Short
                ' Column 0 holds a running station and column 1 the distance from the row above.
                ' Entering a distance sets this row's station to the previous station plus that
                ' distance. For example, 100 and 25 give 125.
                If listtopo.Col = 1 And listtopo.TextMatrix(listtopo.Row, 1) <> "" And IsNumeric(listtopo.TextMatrix(listtopo.Row, 1)) Then
                    listtopo.TextMatrix(listtopo.Row, 1) = makestring(listtopo.TextMatrix(listtopo.Row, 1))
                    If listtopo.TextMatrix(listtopo.Row - 1, 0) <> "" Then listtopo.TextMatrix(listtopo.Row, 0) = makestring(PortVal(listtopo.TextMatrix(listtopo.Row - 1, 0)) + PortVal(listtopo.TextMatrix(listtopo.Row, 1)))
                    If listtopo.Row <> listtopo.Rows - 1 Then
                        R = listtopo.Row + 1
                        ' The next row's station is kept, and its distance is recomputed against
                        ' the new station. For example, a next station of 160 after 125 gives 35.
                        If listtopo.TextMatrix(R, 0) <> "" And IsNumeric(listtopo.TextMatrix(R, 0)) And _
                        listtopo.TextMatrix(R - 1, 0) <> "" And IsNumeric(listtopo.TextMatrix(R - 1, 0)) Then _
                        listtopo.TextMatrix(R, 1) = makestring(PortVal(listtopo.TextMatrix(R, 0)) - PortVal(listtopo.TextMatrix(R - 1, 0)))
                    End If
                ElseIf listtopo.Col = 0 And listtopo.TextMatrix(listtopo.Row, 0) <> "" And IsNumeric(listtopo.TextMatrix(listtopo.Row, 0)) Then
                    listtopo.TextMatrix(listtopo.Row, 0) = makestring(listtopo.TextMatrix(listtopo.Row, 0))
                    ' When the row above has no station, the loop walks up to the nearest row that
                    ' has one and measures the distance from there.
                    If listtopo.TextMatrix(listtopo.Row - 1, 0) = "" Then
                        Dim i As Short
                        i = listtopo.Row - 1
                        Do While listtopo.TextMatrix(i, 0) = ""
                            i -= 1
                        Loop
                        listtopo.TextMatrix(listtopo.Row, 1) = makestring(PortVal(listtopo.TextMatrix(listtopo.Row, 0)) - PortVal(listtopo.TextMatrix(i, 0)))
                    Else
                        listtopo.TextMatrix(listtopo.Row, 1) = makestring(PortVal(listtopo.TextMatrix(listtopo.Row, 0)) - PortVal(listtopo.TextMatrix(listtopo.Row - 1, 0)))
                    End If
                    If listtopo.Row <> listtopo.Rows - 1 Then
                        R = listtopo.Row + 1
                        If listtopo.TextMatrix(R, 0) <> "" And IsNumeric(listtopo.TextMatrix(R, 0)) And _
                        listtopo.TextMatrix(R - 1, 0) <> "" And IsNumeric(listtopo.TextMatrix(R - 1, 0)) Then _
                            listtopo.TextMatrix(R, 1) = makestring(PortVal(listtopo.TextMatrix(R, 0)) - PortVal(listtopo.TextMatrix(R - 1, 0)))
                    End If
                End If
            End If
        End If
L0:
    End Sub

    Private Sub listmanholes_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listmanholes.mnuInsertRowEvent
        Try
            Dim lstMaterialName As New List(Of String)
            Dim MatDataCable As pipeAir.MaterialData
            Dim MaterCount As Short
            ' On the second-to-last row, the new row goes in through AddItem with index 0 and the
            ' cursor moves down. Elsewhere, a row is inserted at the cursor and column 12 of the
            ' last row gets a combo list of material names.
            If listmanholes.row = listmanholes.Rows - 2 Then
                listmanholes.AddItem("", 0)
                listmanholes.row = listmanholes.row + 1
            Else
                listmanholes.AddItem("", listmanholes.row)
                ' Materials are read from the pipes database with argument 1, and their names are
                ' taken from indexes 1 through MaterCount.
                Call pipeAir.GetDataMaterials(pipes.pipesdb, MatDataCable, MaterCount, 1)
                lstMaterialName.Clear()
                listmanholes.SetComboList(12, CShort(listmanholes.Rows - 1), True)
                For i As Integer = 1 To MaterCount
                    lstMaterialName.Add(MatDataCable.materialName(i))
                Next
                listmanholes.ComboAddItem(12, lstMaterialName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppVerName)
        End Try

    End Sub

    Private Sub toolbarVerticalLeft_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolbarVerticalLeft.ItemClicked
        Try
            Select Case e.ClickedItem.Name
                ' FlagVerChanged is set only after the called routine returns, so a command that
                ' throws leaves the flag as it was, and the Catch ends the handler quietly.
                Case "ToD" : Call copy_st_Click() : FlagVerChanged = True
                Case "GetT" : Call gett_Click() : FlagVerChanged = True
                Case "GetD" : Call getd_Click() : FlagVerChanged = True
                Case "EraseLeft" : Call SSCommand1_Click() : RangeChange = True : FlagVerChanged = True
            End Select
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub


    Private Sub Tool_VerticalLeft_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Tool_VerticalLeft.ItemClicked
        ' Nothing here catches errors, so an exception from a called routine reaches the caller of
        ' the event.
        Select Case e.ClickedItem.Name
            Case "Status" : Call Statusbutton_Click()
            Case "Load" : Call command_load_Click()
            Case "Save" : Call Saveas()
            Case "Dh" : Call SSCommand2_Click()
            Case "GetDAll" : Call commandgetdall_Click()
            Case "GetTAll" : Call commandgettall_Click()
            ' PipesSectionsSelectLine opens non-modally through its default instance, unlike the
            ' division dialog, which is modal.
            Case "polyline" : PipesSectionsSelectLine.Show()
            Case "btnPipeDivision" : ShowPipesDivisionDlg()
        End Select
    End Sub
    Private Sub ShowPipesDivisionDlg()
        Dim pipeWSDivision As New PipesDivisionDlg(Me.cmbPipelineName.Text)
        pipeWSDivision.ShowDialog()
    End Sub
    Public Sub PipesWSDivision(ByVal pipeDivisionState As GlobalEnums.PipesDivisionState, ByVal EveryDist As Single, isAddMode As Boolean)
        Dim i As Short, j As Short
        Dim t1 As Double
        Dim k As Short
        Dim iPStationsTmp() As Double
        Dim AllStations() As Double
        Try
            Dim CurntPipeID As Integer
            ' All three data sets below are read for the pipeline whose name is in
            ' cmbPipelineName, looked up by its Id.
            CurntPipeID = pipes.GetpipesID(pipes.pipesdb, cmbPipelineName.Text, False)

            Dim DesignPointCount As Short
            Dim DesignLevels() As Double
            Dim Diameters() As Single
            Dim DesignMaterial As String
            Dim DesignSlopes() As Single

            ' getdat3 fills iPStationsTmp, but the combined mode later overwrites that array with
            ' its own intermediate stations.
            pipes.getdat3(pipes.pipesdb, CurntPipeID, iPStationsTmp, DesignLevels, Diameters, DesignMaterial, DesignSlopes, DesignPointCount)

            Dim EveryIPCount As Short
            Dim LineStations() As Double
            Dim PointNames() As String
            Dim LineX() As Double
            Dim LineY() As Double
            Dim PointCodes() As String
            Dim LineLevels() As Single
            Dim PointNotes() As String
            pipes.GetDat1(pipes.pipesdb, CurntPipeID, PointNames, LineStations, Diameters, LineX, LineY, EveryIPCount, PointCodes, LineLevels, PointNotes)

            Dim GroundPointCount As Short
            Dim GroundStations() As Single
            Dim GroundLevels() As Single
            pipes.GetdatGround(pipes.pipesdb, CurntPipeID, GroundPointCount, GroundStations, GroundLevels, GlobalEnums.SurfacesType.Topography)

            ' Outside add mode the design count is forced to 0, so the grid is always rebuilt. In
            ' add mode the grid is rebuilt only when the pipeline has no design points yet, and
            ' then the Add routines run over the rebuilt rows.
            If Not isAddMode Then DesignPointCount = 0
            If DesignPointCount = 0 Then

                If pipeDivisionState = GlobalEnums.PipesDivisionState.EveryIp Then
                    If EveryIPCount > 0 Then
                        ' Each line point gets a row with its station in column 1. Column 2 holds
                        ' the distance from the previous point, so row 1 has no distance.
                        listdesign.Rows = EveryIPCount + 1
                        For i = 0 To EveryIPCount - 1
                            listdesign.TextMatrix(i + 1, 1) = makestring(LineStations(i), False)
                            If i > 0 Then listdesign.TextMatrix(i + 1, 2) = makestring(LineStations(i) - LineStations(i - 1), False)
                        Next
                        ' After the loop i equals EveryIPCount, which is one less than i + 1, so
                        ' this AddItem always runs.
                        If listdesign.Rows - 1 < i + 1 Then listdesign.AddItem("", 0)
                    End If
                ElseIf pipeDivisionState = GlobalEnums.PipesDivisionState.EveryDistance Then
                    Dim Step1 As Single
                    Step1 = EveryDist

                    If GroundPointCount <> 0 Then
                        ' GroundStations is read from index 1, so GroundPointCount indexes the
                        ' last station. The row count rounds end / step + 2. For example, an end
                        ' of 95 with step 10 gives 11.5, which becomes 12.
                        listdesign.Rows = CInt(GroundStations(GroundPointCount) / Step1 + 2)
                        listdesign.col = 2
                        ' st is a Single, so the step and the end value keep their fractions:
                        ' an EveryDist of 2.5 steps by 2.5.
                        Dim st As Single
                        For st = 0 To GroundStations(GroundPointCount) Step (Step1)
                            j = j + 1
                            listdesign.TextMatrix(j, 1) = makestring(st, False)
                            If j > 1 Then listdesign.TextMatrix(j, 2) = makestring(Step1, False)
                        Next
                        ' After the loop st is one step past the last station written, so st - Step1
                        ' is that station. For example, an end of 95 with step 10 writes 0 to 90,
                        ' then this adds 95 with distance 5.
                        If st - Step1 <> GroundStations(GroundPointCount) Then
                            ' With the 12 rows from the earlier example, the 10 written rows end
                            ' at row 10, so row 11 already exists and no row is added before
                            ' writing the end station.
                            If listdesign.Rows <= j + 1 Then listdesign.AddItem("", 0)
                            listdesign.TextMatrix(j + 1, 1) = makestring(GroundStations(GroundPointCount), False)
                            If j > 0 Then listdesign.TextMatrix(j + 1, 2) = makestring(GroundStations(GroundPointCount) - PortVal(listdesign.TextMatrix(j, 1)), False)
                            listdesign.AddItem("", 0)
                        End If
                    End If
                ElseIf pipeDivisionState = GlobalEnums.PipesDivisionState.EveryIpAndEveryDist Then
                    Dim Step1 As Single
                    Dim FirstDist As Double
                    Dim LastDist As Double

                    Step1 = EveryDist
                    If EveryIPCount > 0 Then
                        FirstDist = LineStations(0)
                        LastDist = LineStations(EveryIPCount - 1)
                        k = 0

                        ' The intermediate stations run from the first point plus one step up to
                        ' the last point, ending there inclusive. Each point is then followed by
                        ' the intermediate stations that lie strictly between it and the next
                        ' point.
                        For t1 = FirstDist + Step1 To LastDist Step Step1
                            k = k + 1
                            ReDim Preserve iPStationsTmp(k)
                            iPStationsTmp(k) = t1
                        Next
                        For i = 0 To EveryIPCount - 1
                            j = j + 1
                            ReDim Preserve AllStations(j)
                            AllStations(j) = LineStations(i)
                            For m As Integer = 1 To k
                                If i < EveryIPCount Then
                                    ' The strict comparisons keep an intermediate station that
                                    ' lands exactly on a point from being written twice. For
                                    ' example, points 0, 25 and 40 with step 10 merge into 0, 10,
                                    ' 20, 25, 30, 40.
                                    If iPStationsTmp(m) > LineStations(i) And iPStationsTmp(m) < LineStations(i + 1) Then
                                        j = j + 1
                                        ReDim Preserve AllStations(j)
                                        AllStations(j) = iPStationsTmp(m)
                                    End If
                                End If
                            Next
                        Next

                        For i = 1 To j
                            listdesign.Rows = j + 1
                            listdesign.TextMatrix(i, 1) = makestring(AllStations(i), False)
                            If i - 1 > 0 Then listdesign.TextMatrix(i, 2) = makestring(AllStations(i) - AllStations(i - 1), False)
                        Next
                        listdesign.AddItem("", 0)
                    End If
                End If
            End If
            If isAddMode Then
                If pipeDivisionState = GlobalEnums.PipesDivisionState.EveryIp Then
                    ' In the combined mode, distance stations are merged first, and then the line
                    ' points are inserted among them.
                    AddDivisionEveryIP(EveryIPCount, LineStations)
                ElseIf pipeDivisionState = GlobalEnums.PipesDivisionState.EveryDistance Then
                    AddDivisionEveryMeters(GroundPointCount, GroundStations, EveryDist)
                ElseIf pipeDivisionState = GlobalEnums.PipesDivisionState.EveryIpAndEveryDist Then
                    AddDivisionEveryMeters(GroundPointCount, GroundStations, EveryDist)
                    AddDivisionEveryIP(EveryIPCount, LineStations)
                End If
            End If
            FlagVerChanged = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppVerName)
        End Try
    End Sub
    Private Sub AddDivisionEveryIP(iPCount As Short, iPStations() As Double)
        ' Scanning starts at row 2 and the first line point is skipped, so row 1 is taken to hold
        ' the first point already.
        Dim t As Short = 2
        Dim iIP As Integer
        Try
            If iPCount > 0 Then
                For iIP = 1 To iPCount - 1 ''for each iP station
                    ' Rows more than 0.01 below the point are passed over, with their distances
                    ' refreshed. A row within 0.01 of the point counts as the point itself and
                    ' gets no new row.
                    Do While (iPStations(iIP) - listdesign.TextMatrix(t, 1).ToSingle) > 0.01
                        listdesign.TextMatrix(t, 2) = (listdesign.TextMatrix(t, 1).ToSingle - listdesign.TextMatrix(t - 1, 1).ToSingle).ToString
                        t += 1
                    Loop
                    If (iPStations(iIP) - listdesign.TextMatrix(t, 1).ToSingle) < -0.01 Then
                        ' For example, grid stations 0, 10, 20, 30 with points 0, 15, 30 insert 15
                        ' before 20, with distance 5. The 20 row's distance then becomes 5 as the
                        ' scan moves past it.
                        listdesign.AddItem("", t)
                        listdesign.TextMatrix(t, 1) = iPStations(iIP).ToString
                        listdesign.TextMatrix(t, 2) = (iPStations(iIP) - listdesign.TextMatrix(t - 1, 1).ToSingle).ToString
                    End If
                    t += 1
                Next
                ' The upper bound is evaluated once, so all rows from t down to the end are
                ' removed, dropping stations past the last point. One blank row is then added.
                For iRow As Integer = t To listdesign.Rows - 1
                    listdesign.RemoveItem(listdesign.Rows - 1)
                Next
                listdesign.AddItem("")
            End If
            ' An exception, such as reading past the last grid row, is caught and ignored, leaving
            ' the grid partly updated.
            Exit Sub
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The grid is walked from row 2 against marks at multiples of EveryDist, up to the last
    ''' topography station. A mark between two rows is inserted, a mark equal to a row is rewritten,
    ''' and any other row only gets its distance refreshed.
    ''' </summary>
    Private Sub AddDivisionEveryMeters(surfacePointsCount As Short, surfaceStations() As Single, EveryDist As Single)
        Dim i As Short
        Dim NextMeterStation As Single
        Try
            Dim dist As Single
            dist = EveryDist
            NextMeterStation = dist
            i = 1
            Dim LastInsterted As Short = 1
            If surfacePointsCount <> 0 Then
                Do While NextMeterStation < surfaceStations(surfacePointsCount)
                    i += 1
                    ' For example, rows 0, 7, 30, step 10 and end 30 give 0, 7, 10, 20, 30. The 7
                    ' row is refreshed, 10 and 20 are inserted, and 30 is written as the end
                    ' station after the loop.
                    If listdesign.TextMatrix(i - 1, 1).ToSingle < NextMeterStation And listdesign.TextMatrix(i, 1).ToSingle > NextMeterStation Then 'if next row is a station of topography
                        listdesign.AddItem("", i)
                        listdesign.TextMatrix(i, 1) = NextMeterStation.ToString
                        listdesign.TextMatrix(i, 2) = (listdesign.TextMatrix(i, 1).ToSingle - listdesign.TextMatrix(i - 1, 1).ToSingle).ToString
                        NextMeterStation = NextMeterStation + dist
                    ElseIf listdesign.TextMatrix(i, 1).ToSingle = NextMeterStation Then
                        listdesign.TextMatrix(i, 1) = NextMeterStation.ToString
                        listdesign.TextMatrix(i, 2) = (listdesign.TextMatrix(i, 1).ToSingle - listdesign.TextMatrix(i - 1, 1).ToSingle).ToString
                        NextMeterStation = NextMeterStation + dist
                    Else
                        listdesign.TextMatrix(i, 2) = (listdesign.TextMatrix(i, 1).ToSingle - listdesign.TextMatrix(i - 1, 1).ToSingle).ToString
                    End If
                Loop
                ' When the last mark passed did not land on the final topography station, that
                ' station is written into the row after i, with its distance from row i.
                If NextMeterStation - dist <> surfaceStations(surfacePointsCount) Then
                    listdesign.TextMatrix(i + 1, 1) = surfaceStations(surfacePointsCount).ToString
                    listdesign.TextMatrix(i + 1, 2) = (surfaceStations(surfacePointsCount) - PortVal(listdesign.TextMatrix(i, 1))).ToString
                End If
                ' The rows kept end at the row after i, and all later rows are removed before one
                ' blank row is appended.
                For iRow As Integer = i + 1 To listdesign.Rows - 2
                    listdesign.RemoveItem(listdesign.Rows - 1)
                Next
                listdesign.AddItem("")
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub AcadControlLoad()
        Try
            ' When there is no AutoCAD application object, startup is requested with the launch
            ' version string and AcadHandler. The returned task is stored but not awaited, so the
            ' method can return before startup finishes. The load timer is enabled in both
            ' branches.
            If IsNothing(acadAppPS) Then
                AutocadLoadTimer.Enabled = True
                acadapp.Preferences.System.SingleDocumentMode = False
                Dim isStarted As System.Threading.Tasks.Task(Of Boolean)
                isStarted = Me.CtlAutoCAD1.StartAutoCADPipelines(acadLaunchVersion.ToString, AcadHandler)
            Else
                AutocadLoadTimer.Enabled = True
            End If
        Catch ex As Exception
            ' Failures are only logged, and the form gets no message.
            Logger.LogError("Error AcadControlLoad  = " & ex.Message)
        End Try
    End Sub

End Class

' Drives interactive point entry for horizontal pipe layout. A mode combo chooses picking points,
' locating points or selecting an existing polyline in the drawing, and the results go into one of
' three grids: GridRoad, listmanholes or Cablemanholes. InitPickLocateModeGrid runs before each
' drawing command to seed ip_lastx2/ip_lasty2 and MNcount from the grid. UpdatePickLocateModeGrid
' writes a named point either after the current row or before the trailing blank row, depending on
' Insertion. ModeBoxClose ends a session by recomputing stations, either directly or through
' FillStation, and restores the combo and Insertion. The userflag values 0, 1 and 2 select the
' grid and its X/Y column pair: 3/4, 4/5 or 5/6.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Windows.Forms
Imports Alrevan.ProjMngmt
Imports Alrevan.MyTopo
Imports Alrevan.dsviluppo
Imports Alrevan.GeneralParameters

Partial Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When Combo2 is at index 0 this works on GridRoad with userflag 0 and returns; otherwise it
    ''' works on listmanholes with userflag 1. Index 1 starts locate mode, 2 starts pick mode and 3
    ''' selects a polyline; index 0 matches no Case, so setting the combo back to 0 starts nothing.
    ''' Runtime errors jump to errHand, which the normal path also falls through to, so errors are
    ''' cleared silently.
    ''' </summary>
    Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modebox.SelectedIndexChanged
        Dim pipesCounter As Short
        Dim str As String
        Dim akUniName As String
        Dim stay As Boolean
        Dim param As GeneralParameters.Parameters
        Dim TREG(0 To 7) As Short
        Dim TREV(0 To 7) As Object
        On Error GoTo errHand
        ' Read here so that param.lang is ready for the message shown when no pipeline is named.
        Call generalParam.readparameters(param)

        If Combo2.SelectedIndex = 0 Then
            If a14 Then
                Call RestoreACADWindow(100)
                Select Case modebox.SelectedIndex
                    Case 2
                        ' Must run before the command call, because it sets ip_lastx2, ip_lasty2
                        ' and MNcount, and the first two are passed to the command.
                        InitPickLocateModeGrid(GridRoad, 0, True)
                        Call AcadCommands.AcadCommnadsMode.CommandPickModeGrid(AcadCommands.ParentControlType.pipesHorizontal, ip_lastx2, ip_lasty2, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", stay, False, 0)
                        stay = True
                    Case 1
                        InitPickLocateModeGrid(GridRoad, 0, False)
                        Call AcadCommands.AcadCommnadsMode.CommandLocateModeGrid(AcadCommands.ParentControlType.pipesHorizontal, ip_lastx2, ip_lasty2, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", 0)
                        stay = True
                    Case 3
                        rtPref_Leave(rtPref, New System.EventArgs())
                        Call RestoreACADWindow(1)
                        ' Each TREG group code pairs with the TREV value at the same index. The -4
                        ' entries open and close the <or and <and groupings, and the code 0
                        ' entries name entity types, so the filter accepts LWPOLYLINE or POLYLINE.
                        TREG(0) = -4 : TREV(0) = "<or" : TREG(1) = -4 : TREV(1) = "<and" : TREG(2) = 0 : TREV(2) = "LWPOLYLINE" : TREG(3) = -4 : TREV(3) = "and>" : TREG(4) = -4 : TREV(4) = "<and" : TREG(5) = 0 : TREV(5) = "POLYLINE" : TREG(6) = -4 : TREV(6) = "and>" : TREG(7) = -4 : TREV(7) = "or>"
                        ' The counter is reread, incremented and written back before the
                        ' selection, so each selection gets a new persisted number; a stored 7
                        ' becomes 8, and 8 is passed on.
                        Call generalParam.readparameters(param)
                        param.Pipescounter = param.Pipescounter + 1
                        pipesCounter = param.Pipescounter
                        Call generalParam.writeparameters(param)
                        stay = AcadFunctions.a14selectmodegrid(GridRoad, pipesCounter, ip_lastx2, ip_lasty2, TREG, TREV, 0, 1)
                        ' The selection call has already returned with its result, so the combo
                        ' goes straight back to index 0.
                        modebox.SelectedIndex = 0
                End Select
            End If
            Return
        End If
        If Combo1.Text = "" Then
            ' Only a non-zero choice shows the message; choosing 0 with no pipeline is silent.
            If modebox.SelectedIndex <> 0 Then VB.MsgBox(convertstring("You should add a pipeline to pipeline's list first", param.lang))
            modebox.SelectedIndex = 0
            Exit Sub
        End If
        ' If the current manhole row lacks an X or a Y, Insertion is unchecked, so new points are
        ' appended at the end. InitPickLocateModeGrid then seeds from the last data row instead of
        ' that incomplete row.
        If listmanholes.get_TextMatrix(CInt(listmanholes.row), 4) = "" Or listmanholes.get_TextMatrix(CInt(listmanholes.row), 5) = "" Then Insertion.CheckState = System.Windows.Forms.CheckState.Unchecked
        If a14 Then
            Call RestoreACADWindow(100)
            Select Case modebox.SelectedIndex
                Case 2
                    Call RestoreACADWindow(1)
                    InitPickLocateModeGrid(listmanholes, 1, True)
                    Call AcadCommands.AcadCommnadsMode.CommandPickModeGrid(AcadCommands.ParentControlType.pipesHorizontal, ip_lastx2, ip_lasty2, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", stay, False, 1)
                    stay = True
                    cil(LayersName("Designpointsnames")) = True
                Case 1
                    Call RestoreACADWindow(1)
                    InitPickLocateModeGrid(listmanholes, 1, False)
                    Call AcadCommands.AcadCommnadsMode.CommandLocateModeGrid(AcadCommands.ParentControlType.pipesHorizontal, ip_lastx2, ip_lasty2, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", 1)
                    stay = True
                    cil(LayersName("Designpointsnames")) = True
                Case 3
                    rtPref_Leave(rtPref, New System.EventArgs())
                    Call RestoreACADWindow(1)
                    TREG(0) = -4 : TREV(0) = "<or" : TREG(1) = -4 : TREV(1) = "<and" : TREG(2) = 0 : TREV(2) = "LWPOLYLINE" : TREG(3) = -4 : TREV(3) = "and>" : TREG(4) = -4 : TREV(4) = "<and" : TREG(5) = 0 : TREV(5) = "POLYLINE" : TREG(6) = -4 : TREV(6) = "and>" : TREG(7) = -4 : TREV(7) = "or>"
                    cil(LayersName("Designpointsnames")) = True
                    Call generalParam.readparameters(param)
                    param.Pipescounter = param.Pipescounter + 1
                    str = Combo1.Text
                    ' Single quotes in the pipeline name are doubled so the name stays inside the
                    ' SQL string literal. Field 7 is read only when a row matches and the value is
                    ' not null.
                    Rs = pipesdb.OpenRecordset("select * from pipes_list where pipes_name = '" & Replace(str, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Rs.RecordCount > 0 Then
                        If Not IsDBNull(Rs.Fields(7).Value) Then akUniName = Rs.Fields(7).Value
                    End If
                    pipesCounter = param.Pipescounter
                    Rs.Close()
                    Call generalParam.writeparameters(param)
                    stay = AcadFunctions.a14selectmodegrid(listmanholes, pipesCounter, ip_lastx2, ip_lasty2, TREG, TREV, 1, 1)
                    modebox.SelectedIndex = 0
            End Select
        End If
' Reached both after an error and at the end of normal processing.
errHand:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Sets ip_lastx2/ip_lasty2 from a grid row and MNcount, the next manhole number. Append mode
    ''' reads the row above the trailing row, and insert mode reads the current row. Any exception
    ''' is swallowed, which leaves the earlier values in place.
    ''' </summary>
    Private Sub InitPickLocateModeGrid(ByVal mygrid As SDFGrid.SDFlexGrid, ByVal userflag As Short, ByVal isPickMode As Boolean)
        Try
            If Insertion.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' At least three rows are needed; a shorter grid leaves ip_lastx2/ip_lasty2
                ' unchanged.
                If mygrid.Rows - 2 > 0 Then
                    mygrid.row = mygrid.Rows - 2
                    Select Case userflag
                        Case 0
                            mygrid.col = 3
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 4
                            ip_lasty2 = PortVal(mygrid.Text)
                        Case 1
                            mygrid.col = 4
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 5
                            ip_lasty2 = PortVal(mygrid.Text)
                        Case 2
                            mygrid.col = 5
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 6
                            ip_lasty2 = PortVal(mygrid.Text)
                    End Select
                End If
            Else
                Dim actualrow As Short
                actualrow = mygrid.row
                ' Row 0 or an out-of-range row leaves the previous reference point unchanged.
                If actualrow > 0 And actualrow < mygrid.Rows Then
                    Select Case userflag
                        Case 0
                            mygrid.col = 3
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 4
                            ip_lasty2 = PortVal(mygrid.Text)
                        Case 1
                            mygrid.col = 4
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 5
                            ip_lasty2 = PortVal(mygrid.Text)
                        Case 2
                            mygrid.col = 5
                            ip_lastx2 = PortVal(mygrid.Text)
                            mygrid.col = 6
                            ip_lasty2 = PortVal(mygrid.Text)
                    End Select
                End If
            End If
            Dim strname As String
            Dim mystr As String
            Dim mnindex As Short
            Dim mnmaxIndex As Short
            ' Only pick mode scans names in column 0. Names beginning with "mn" in any case and
            ' followed by a number count toward the maximum; for MN3, mn12 and MNx the maximum is
            ' 12.
            If isPickMode Then
                For i As Integer = 1 To mygrid.Rows - 1
                    strname = mygrid.get_TextMatrix(i, 0)
                    If LCase(Mid(strname, 1, 2)) = "mn" Then
                        mystr = Mid(strname, 3)
                        If IsNumeric(mystr) Then
                            ' A suffix too large for Short throws, and the Catch then leaves
                            ' MNcount as it was.
                            mnindex = CShort(mystr)
                            If mnmaxIndex < mnindex Then
                                mnmaxIndex = mnindex
                            End If
                        End If
                    End If
                Next
            End If
            Dim indexDB As Short
            indexDB = pipes.MaxManholeIndex
            ' Numbering continues past both the grid and the stored maximum. With grid maximum 12
            ' and MaxManholeIndex 8, MNcount becomes 13; in locate mode the scan is skipped, so it
            ' becomes 9.
            MNcount = 1 + System.Math.Max(mnmaxIndex, indexDB)
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' userFlag 2 finishes a cable-manhole session through FillStation. Any other value finishes a
    ''' pipeline session on listmanholes and recomputes cumulative stations there.
    ''' </summary>
    Public Sub ModeBoxClose(ByVal userFlag As Short)
        If userFlag = 2 Then
            modeboxcab.SelectedIndex = 0
            Call FillStation()
        Else
            If modebox.SelectedIndex <> 0 Then
                ' The loop stops before row Rows-1, so the trailing row is never marked.
                For r As Integer = 1 To listmanholes.Rows - 2
                    listmanholes.set_TextMatrix(r, 6, "True")
                Next r
            End If
            ' The first row gets station 0 only when it has a name and both coordinates.
            If listmanholes.get_TextMatrix(1, 0) <> "" And listmanholes.get_TextMatrix(1, 4) <> "" And listmanholes.get_TextMatrix(1, 5) <> "" Then listmanholes.set_TextMatrix(1, 2, makestring(0#, False))
            Dim station As Double
            Dim x, y As Double
            station = 0
            Dim i As Integer
            ' Each station adds the plan distance from the previous row, provided that row already
            ' has a numeric station. For points (0,0), (3,4) and (3,10) the stations are 0, 5 and
            ' 11. A row that fails the test keeps its old text, and the running total skips that
            ' segment.
            For i = 2 To listmanholes.Rows - 2
                If listmanholes.get_TextMatrix(i - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(i - 1, 2)) And IsNumeric(listmanholes.get_TextMatrix(i - 1, 4)) And IsNumeric(listmanholes.get_TextMatrix(i - 1, 5)) And IsNumeric(listmanholes.get_TextMatrix(i, 4)) And IsNumeric(listmanholes.get_TextMatrix(i, 5)) Then
                    ' lastx and lasty are fields of the form, so their earlier values are
                    ' overwritten here.
                    lastx = listmanholes.get_TextMatrix(i - 1, 4)
                    lasty = listmanholes.get_TextMatrix(i - 1, 5)
                    x = listmanholes.get_TextMatrix(i, 4)
                    y = listmanholes.get_TextMatrix(i, 5)
                    station = station + dist(lastx, lasty, x, y)
                    listmanholes.set_TextMatrix(i, 2, makestring(station, False))
                End If
            Next i
        End If
        ' If the index was not already 0, this re-enters Modebox_SelectedIndexChanged, which may
        ' uncheck Insertion. Setting Checked afterwards makes insert mode the final state.
        Me.modebox.SelectedIndex = 0
        Insertion.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub
    ''' <summary>
    ''' userflag picks the grid. Insert mode adds the point after the current row, and append mode
    ''' adds it before the trailing row. Coordinates are written with makestring into the flag's
    ''' column pair.
    ''' </summary>
    Public Sub UpdatePickLocateModeGrid(ByVal userflag As Short, ByVal Pname As String, ByVal pn() As Double, ByVal isPick As Boolean)
        Try
            ' A userflag outside 0 to 2 leaves mygrid as Nothing, so the With block throws and the
            ' empty Catch drops the point.
            Dim mygrid As SDFGrid.SDFlexGrid
            Select Case userflag
                Case 0
                    mygrid = GridRoad
                Case 1
                    mygrid = listmanholes
                Case 2
                    mygrid = Cablemanholes
            End Select
            With mygrid
                If Insertion.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Dim actualrow As Short
                    actualrow = .row
                    If actualrow > 0 And actualrow < .Rows Then
                        ' With the current row at 3, the new row becomes 4 and is selected, so the
                        ' next insert follows it.
                        .AddItem(Pname, actualrow + 1)
                        .row = actualrow + 1
                        ' Scrolls by one row once the selection is more than six rows below the
                        ' top visible row.
                        If .row - .TopRow > 6 Then .TopRow = .TopRow + 1
                        Select Case userflag
                            Case 0
                                .col = 3 : .Text = makestring(pn(0), False)
                                .col = 4 : .Text = makestring(pn(1), False)
                                .col = 0
                            Case 1
                                .col = 4 : .Text = makestring(pn(0), False)
                                .col = 5 : .Text = makestring(pn(1), False)
                                .col = 0
                            Case 2
                                .col = 5 : .Text = makestring(pn(0), False)
                                .col = 6 : .Text = makestring(pn(1), False)
                                .col = 0
                        End Select
                    End If
                Else
                    ' With 5 rows the item goes in at index 4, and the grid then has 6 rows. The
                    ' row is set to 4 to fill in the coordinates, then moves back to the trailing
                    ' row 5, so the next append again lands before it.
                    .AddItem(Pname, .Rows - 1)
                    .row = .Rows - 2
                    If .row - .TopRow > 6 Then .TopRow = .TopRow + 1
                    Select Case userflag
                        Case 0
                            .col = 3 : .Text = makestring(pn(0), False)
                            .col = 4 : .Text = makestring(pn(1), False)
                            .col = 0
                        Case 1
                            .col = 4 : .Text = makestring(pn(0), False)
                            .col = 5 : .Text = makestring(pn(1), False)
                            .col = 0
                        Case 2
                            .col = 5 : .Text = makestring(pn(0), False)
                            .col = 6 : .Text = makestring(pn(1), False)
                            .col = 0
                    End Select
                    .row = .Rows - 1
                End If
            End With
            If isPick Then
                ' Cable manholes are skipped here; FillStation adds them to surfaceFrm's list
                ' after the stations are computed.
                If userflag <> 2 Then surfaceFrm.AddRowToList(Pname, pn(0), pn(1), -999.0F, "")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any non-zero choice starts pick mode on Cablemanholes. An exception resets the combo to 0.
    ''' </summary>
    Private Sub modeboxcab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modeboxcab.SelectedIndexChanged
        Dim stay As Boolean
        Try
            If modeboxcab.SelectedIndex <> 0 Then
                Call RestoreACADWindow(1)
                InitPickLocateModeGrid(Cablemanholes, 2, True)
                Call AcadCommands.AcadCommnadsMode.CommandPickModeGrid(AcadCommands.ParentControlType.pipesHorizontal, ip_lastx2, ip_lasty2, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", stay, False, 2)
                stay = True
            End If
        Catch ex As System.Exception
            modeboxcab.SelectedIndex = 0
        End Try
    End Sub
    ''' <summary>
    ''' Computes a station for each cable manhole along the pipeline named by pipesname. It then
    ''' removes rows without a station, sorts the rest on column 2, and rebuilds the matching
    ''' entries in surfaceFrm's point list.
    ''' </summary>
    Public Sub FillStation()
        cil(LayersName("Designpointsnames")) = True
        With pipesdb
            Dim id As Integer
            id = GetpipesID(pipesdb, pipesname, False)
            Dim p() As Double, s() As Double, st() As Single, index As Short
            ' CalcStation fills p, s, st and index for this pipeline id, and FindStation2 uses
            ' them for every manhole row below.
            CalcStation(id, p, s, st, index)
            Dim i As Object
            For i = 1 To Cablemanholes.Rows - 2
                If Cablemanholes.get_TextMatrix(i, 5) <> "" And IsNumeric(Cablemanholes.get_TextMatrix(i, 5)) And IsNumeric(Cablemanholes.get_TextMatrix(i, 6)) Then
                    Dim x As Double, y As Double
                    x = Cablemanholes.get_TextMatrix(i, 5)
                    y = Cablemanholes.get_TextMatrix(i, 6)
                    Dim ctMin As Single, pp As Short
                    FindStation2(p, s, st, index, x, y, ctMin, pp)
                    ' Only rows where pp is 1 get a station in column 2, formatted with makeC2,
                    ' and have x and y written back; other rows keep column 2 as it was.
                    If pp = 1 Then
                        Cablemanholes.set_TextMatrix(i, 2, makeC2(ctMin))
                        Cablemanholes.set_TextMatrix(i, 5, CStr(x))
                        Cablemanholes.set_TextMatrix(i, 6, CStr(y))
                    End If
                End If
            Next i
            Dim lastRow As Object
            lastRow = Cablemanholes.Rows - 1
            i = 1
            Do While i <= lastRow
                ' And binds tighter than Or, so the test reads: name present, or both coordinates
                ' present, or numeric column 2. A row that passes this test but has an empty
                ' column 2 is removed, while fully blank rows stay.
                If Cablemanholes.get_TextMatrix(i, 0) <> "" Or Trim(Cablemanholes.get_TextMatrix(i, 5)) <> "" And Trim(Cablemanholes.get_TextMatrix(i, 6)) <> "" Or IsNumeric(Cablemanholes.get_TextMatrix(i, 2)) Then
                    If Cablemanholes.get_TextMatrix(i, 2) = "" Then
                        Cablemanholes.RemoveItem(i)
                        ' Stepping i and lastRow back keeps the loop on the row that moved up into
                        ' the removed row's place.
                        i = i - 1
                        lastRow = lastRow - 1
                    End If
                End If
                i = i + 1
            Loop
            ' The last row is removed before sorting on column 2, and a blank row is then added at
            ' index 0.
            Cablemanholes.RemoveItem(Cablemanholes.Rows - 1)
            Cablemanholes.col = 2 : Cablemanholes.Sort = 3
            Cablemanholes.AddItem("", 0)
            ' del is shared state and must start at 0 for the index shifting below.
            del = 0
            Dim NomiPunti() As String
            Dim ln As Integer
            Call AcadFunctions.fillPointsName(Dpontslist, NomiPunti, ln)
            ' Each point name's first four characters, trimmed and compared without case, are
            ' matched against the grid names. Each removal shifts later list indices down by one,
            ' so j - del targets the right entry; matches at j = 2 and j = 5 remove indices 2 and
            ' then 4.
            For j = 0 To ln - 1
                For i = 1 To Cablemanholes.Rows - 2
                    If UCase(Trim(VB.Left(NomiPunti(j), 4))) = UCase(Trim(Cablemanholes.get_TextMatrix(i, 0))) Then
                        surfaceFrm.RemovePointFromList(j - del)
                        del = del + 1
                        ' Exit For leaves only the inner loop, so each point name is removed at
                        ' most once.
                        Exit For
                    End If
                Next i
            Next j
            ' The cable manholes are re-added with their current coordinates after any old entries
            ' are removed. A row with no numeric X or Y is skipped.
            For i = 1 To Cablemanholes.Rows - 2
                If IsNumeric(Cablemanholes.get_TextMatrix(i, 5)) And IsNumeric(Cablemanholes.get_TextMatrix(i, 6)) Then
                    surfaceFrm.AddRowToList(Cablemanholes.get_TextMatrix(i, 0), CDbl(Cablemanholes.get_TextMatrix(i, 5)), CDbl(Cablemanholes.get_TextMatrix(i, 6)), -999.0F, "")
                End If
            Next i
        End With
    End Sub
End Class

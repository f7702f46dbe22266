' Drives a pipe-editing pane that switches between three grid views, deletes grid rows, computes
' station coordinates for a pipe and stores its state in the pipes database. The pane's grids
' share one rule: pipes.Combo2State records which view was last shown, so a switch can first save
' the grid being left and only then lay out the new one. On load the pane opens the database,
' fills Combo1 with pipe names and measures grid widths that later layouts divide up. On close it
' saves the active grid and closes the database. Coordinates come from manhole records and the
' design profile and are sent to surfaceFrm.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports log4net
Imports SDFGrid

Partial Friend Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Text is passed to every Updatemanholes call in this pane.
    ''' </summary>
    Public WithEvents StartCount As ExtensionsUI.TextBoxEx
    ''' <summary>
    ''' Exitbutton_Click runs rtPref_Leave on this box before the pane closes.
    ''' </summary>
    Public WithEvents rtPref As ExtensionsUI.TextBoxEx

    ''' <summary>
    ''' Before laying out the view chosen in Combo2, saves the grid of the view recorded in
    ''' pipes.Combo2State, then sets Combo2State to the new view. Index 1 gives state 1, index 0
    ''' gives state 0 and index 2 gives state 2.
    ''' </summary>
    Private Sub combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        If Combo2.SelectedIndex = 1 Then
            isNeedUpdate = 0
            ' Saves the view being left: the road view is saved through UpdateCablesIP and the
            ' ManholesGrid view through Updatemanholes. If the state is already 1, nothing is
            ' saved.
            If pipes.Combo2State = 0 Then
                UpdateCablesIP((Combo1.Text))
            ElseIf pipes.Combo2State = 2 Then
                Call Updatemanholes(ManholesGrid, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
            End If
            ' Reruns the Combo1 selection handler after the save.
            Combo1_SelectedIndexChanged(Combo1, New System.EventArgs())
            modeboxcab.Visible = True
            modebox.Visible = False
            ' Worked example: with formWidth 400 and formScaleFactorW 1, the left edge is 6 -
            ' 6/400*40 = 5.4. formWidth is set from panesRightWidth on load.
            modeboxcab.Left = 6 - 6 / formWidth * 40 * formScaleFactorW
            ' formHeight is fixed at 550 on load, so with a scale factor of 1 the top is 300 -
            ' 300/550*40, about 278.2.
            modeboxcab.Top = 300 - 300 / formHeight * 40 * formScaleFactorH
            Cablemanholes.Left = modeboxcab.Left
            modeboxcab.SelectedIndex = 0
            GridRoad.Visible = False
            ManholesGrid.Visible = False
            listmanholes.Visible = False
            ' The five shares add up to 1.0 (four times 0.22 plus 0.12), so the columns fill
            ' cableManholesColsWidth, which is measured in twips on load.
            Cablemanholes.ColWidth(0) = cableManholesColsWidth * 0.22
            Cablemanholes.ColWidth(1) = cableManholesColsWidth * 0.22
            Cablemanholes.ColWidth(2) = cableManholesColsWidth * 0.22
            Cablemanholes.ColWidth(3) = cableManholesColsWidth * 0.12
            Cablemanholes.ColWidth(4) = cableManholesColsWidth * 0.22
            Cablemanholes.Visible = True
            modeboxcab.Focus()
            ' Set last, so the next switch knows this grid must be saved.
            pipes.Combo2State = 1
            ToolPipes_Horizontal.Items(3).Visible = True
        ElseIf Combo2.SelectedIndex = 0 Then
            isNeedUpdate = 0
            ' When Flag is True, the grids are only restored and nothing is saved. When Flag is
            ' False and the state is already 0, neither branch runs, so RestorecablesIP is not
            ' called.
            If Flag = False Then
                If pipes.Combo2State = 1 Then
                    Call Updatemanholes(Cablemanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
                    RestorecablesIP((pipesname))
                ElseIf pipes.Combo2State = 2 Then
                    Call Updatemanholes(ManholesGrid, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
                    RestorecablesIP((pipesname))
                End If
            Else
                RestorecablesIP((pipesname))
            End If
            modebox.Visible = True
            modeboxcab.Visible = False
            GridRoad.Visible = True
            GridRoad.Left = 6 - 6 / formWidth * 40 * formScaleFactorW
            ' A width of 0 hides column 2, and the shares 0.4 and 0.6 split the whole width
            ' between columns 0 and 1.
            GridRoad.ColWidth(2) = 0
            GridRoad.ColWidth(0) = gridRoadColsWidth * 0.4
            GridRoad.ColWidth(1) = gridRoadColsWidth * 0.6
            listmanholes.Visible = False
            Cablemanholes.Visible = False
            ManholesGrid.Visible = False
            ToolPipes_Horizontal.Items(3).Visible = True
            ' Focus moves only while MODULE11.Pipes_horizontal is visible.
            If MODULE11.Pipes_horizontal.Visible = True Then
                modebox.Focus()
            End If
            pipes.Combo2State = 0
        ElseIf Combo2.SelectedIndex = 2 Then
            isNeedUpdate = 0
            If pipes.Combo2State = 0 Then
                ' Takes the name from SelectedItem rather than Text, so a pipe must be selected in
                ' Combo1.
                UpdateCablesIP(Combo1.SelectedItem.ToString)
            ElseIf pipes.Combo2State = 1 Then
                Call Updatemanholes(Cablemanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
            End If
            Combo1_SelectedIndexChanged(Combo1, New System.EventArgs())
            modeboxcab.Visible = False
            modebox.Visible = False
            GridRoad.Visible = False
            Cablemanholes.Visible = False
            listmanholes.Visible = False
            ManholesGrid.Visible = True
            ManholesGrid.Left = 6 - 6 / formWidth * 40 * formScaleFactorW
            ' Sized as shares of gridRoadColsWidth, which is measured from GridRoad on load.
            ManholesGrid.ColWidth(0) = gridRoadColsWidth * 0.24
            ManholesGrid.ColWidth(1) = gridRoadColsWidth * 0.24
            ManholesGrid.ColWidth(2) = gridRoadColsWidth * 0.24
            ManholesGrid.ColWidth(3) = gridRoadColsWidth * 0.29
            pipes.Combo2State = 2
            ' Toolbar item 3 is shown in views 0 and 1 and hidden in view 2.
            ToolPipes_Horizontal.Items(3).Visible = False
            ManholesGrid.Focus()
            ManholesGrid.col = 0
        End If
        ' Runs after every change, including an index outside 0 to 2.
        Insertion.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub
    ''' <summary>
    ''' Deletes the current row of the grid for the active view, or blanks it in place. The first
    ''' test exits when the current row of listmanholes, GridRoad or Cablemanholes is 0, whichever
    ''' view is active.
    ''' </summary>
    Private Sub commanddelete_Click()
        If listmanholes.row = 0 Or GridRoad.row = 0 Or Cablemanholes.row = 0 Then Exit Sub
        If Combo2.SelectedIndex = 0 Then
            ' Worked example: with Rows 3 and row 1, 3 > 2 and 1 < 2, so the row is removed. With
            ' Rows 2 and row 1 it is blanked. The last row (Rows - 1) is always blanked and never
            ' removed.
            If GridRoad.Rows > 2 And GridRoad.row < GridRoad.Rows - 1 Then
                GridRoad.RemoveItem(GridRoad.row)
            ElseIf GridRoad.row = 1 Or GridRoad.row = GridRoad.Rows - 1 Then
                GridRoad.TextMatrix(GridRoad.row, 0) = ""
                GridRoad.TextMatrix(GridRoad.row, 1) = ""
                GridRoad.TextMatrix(GridRoad.row, 2) = ""
                GridRoad.TextMatrix(GridRoad.row, 3) = ""
                GridRoad.TextMatrix(GridRoad.row, 4) = ""
                GridRoad.TextMatrix(GridRoad.row, 5) = ""
            End If
        ElseIf Combo2.SelectedIndex = 1 Then
            If Cablemanholes.Rows > 2 And Cablemanholes.row < Cablemanholes.Rows - 1 Then
                Cablemanholes.RemoveItem(Cablemanholes.row)
            ElseIf Cablemanholes.row = 1 Or Cablemanholes.row = Cablemanholes.Rows - 1 Then
                Cablemanholes.TextMatrix(Cablemanholes.row, 0) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 1) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 2) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 3) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 4) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 5) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 6) = ""
                Cablemanholes.TextMatrix(Cablemanholes.row, 7) = ""
            End If
        ElseIf Combo2.SelectedIndex = 2 Then
            If ManholesGrid.Rows > 2 And ManholesGrid.row < ManholesGrid.Rows - 1 Then
                ManholesGrid.RemoveItem(ManholesGrid.row)
            ElseIf ManholesGrid.row = 1 Or ManholesGrid.row = ManholesGrid.Rows - 1 Then
                ManholesGrid.TextMatrix(ManholesGrid.row, 0) = ""
                ManholesGrid.TextMatrix(ManholesGrid.row, 1) = ""
                ManholesGrid.TextMatrix(ManholesGrid.row, 2) = ""
                ManholesGrid.TextMatrix(ManholesGrid.row, 3) = ""
            End If
        Else
            ' Reached for any Combo2 index other than 0 to 2. Columns 14 to 16 are left as they
            ' are.
            If listmanholes.Rows > 2 And listmanholes.row < listmanholes.Rows - 1 Then
                listmanholes.RemoveItem(listmanholes.row)
            ElseIf listmanholes.row = 1 Or listmanholes.row = listmanholes.Rows - 1 Then
                listmanholes.TextMatrix(listmanholes.row, 0) = ""
                listmanholes.TextMatrix(listmanholes.row, 1) = ""
                listmanholes.TextMatrix(listmanholes.row, 2) = ""
                listmanholes.TextMatrix(listmanholes.row, 3) = ""
                listmanholes.TextMatrix(listmanholes.row, 4) = ""
                listmanholes.TextMatrix(listmanholes.row, 5) = ""
                listmanholes.TextMatrix(listmanholes.row, 6) = ""
                listmanholes.TextMatrix(listmanholes.row, 7) = ""
                listmanholes.TextMatrix(listmanholes.row, 8) = ""
                listmanholes.TextMatrix(listmanholes.row, 9) = ""
                listmanholes.TextMatrix(listmanholes.row, 10) = ""
                listmanholes.TextMatrix(listmanholes.row, 11) = ""
                listmanholes.TextMatrix(listmanholes.row, 12) = ""
                listmanholes.TextMatrix(listmanholes.row, 13) = ""
                listmanholes.TextMatrix(listmanholes.row, 17) = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the pipe named in Combo1 and reads its manholes in station order. It walks the
    ''' stations from 0 to the last manhole station in steps of the configured distance, placing
    ''' each point on the centre line. Each point gets an elevation from the design profile. The
    ''' points are then sent as numbered rows to surfaceFrm.
    ''' </summary>
    Private Sub ComputeCoords_Click()
        ' Any runtime error in this routine goes to errortrap, which shows the error and leaves. Any
        ' rows already sent to surfaceFrm stay there.
        On Error GoTo errortrap
        Dim coord_s As Integer
        Dim porom As String
        Dim pomp As Integer
        Dim q2 As DAO.QueryDef
        Dim rs As DAO.Recordset
        Dim rsDES As DAO.Recordset
        Dim qDES As DAO.QueryDef
        Dim Pormap() As Single
        Dim Long1() As Single
        Dim pp1 As Short
        Dim pormap2() As Single
        Dim l As Object
        Dim X As Double
        Dim Y As Double
        Dim Flagdb As Boolean = True
        Dim deiktis As Short
        Dim tmpString As String
        Dim z As Short
        Dim name As String
        Dim longitude() As Single
        Dim elevation() As Single
        Dim c As Short
        Dim startMN As Single
        Dim stationFromDB As Single
        Dim stDisplay As GlobalStructures.StationsDisplayParams
        Dim elevationSETGRDC As Single
        Dim Filelang As GeneralParameters.Parameters
        porom = Trim(Combo1.Text)
        On Error GoTo errortrap
        'UPGRADE_WARNING: Couldn't resolve default property of object generalParam.readparameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Call generalParam.readparameters(Filelang)
        ' Doubling apostrophes keeps a name that contains a quote inside the SQL string literal.
        q2 = pipes.pipesdb.CreateQueryDef("", "select first_number,pipes_id FROM pipes_list WHERE pipes_name='" & Replace(porom, "'", "''") & "'")
        rs = q2.OpenRecordset
        rs.MoveFirst()
        ' If no pipe matches, the routine returns without any message.
        If rs.RecordCount = 0 Then
            Exit Sub
        Else
            pomp = rs("pipes_id").Value
        End If
        rs.Close()
        ' stationFromDB is both the step of the station loop and the divisor for the point count.
        PipelinesDB.GetStationDisplayParams(porom, stDisplay) : stationFromDB = stDisplay.DistBetweenStation
        l = pipes.pipesdb.CreateQueryDef("", "select pipes_id,manholes_name,manholes_st,diameter,manholes_x,manholes_y,manholes_ele FROM manholes WHERE pipes_id=" & pomp & " ORDER BY manholes_st ASC")
        rs = l.OpenRecordset
        If rs.RecordCount = 0 Then
            rs.Close()
            Exit Sub
        End If
        ' A DAO recordset reports its full RecordCount only after moving to the last record, so
        ' this move must come before the count is read.
        rs.MoveLast()
        coord_s = rs.RecordCount
        ' An array declared with bound coord_s holds coord_s + 1 elements. Slot 0 stays 0 and the
        ' loop fills slots 1 to coord_s; three manholes, for example, use slots 1 to 3.
        Dim coordX(coord_s) As Double
        Dim coordY(coord_s) As Double
        ReDim Pormap(coord_s)
        ReDim Long1(coord_s)
        Dim coordLongit() As Single
        Dim coordLatit() As Single
        'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE6-BB1A-4BDE-8CF9-7DC3A230D243"'
        ReDim pormap2(coord_s)
        ReDim coordLongit(coord_s)
        ReDim coordLatit(coord_s)
        rs.MoveFirst()
        For pp1 = 1 To coord_s
            ' A null field leaves its slot at 0.
            If Not IsDBNull(rs.Fields("manholes_x").Value) Then coordX(pp1) = rs.Fields("manholes_x").Value
            If Not IsDBNull(rs.Fields("manholes_y").Value) Then coordY(pp1) = rs.Fields("manholes_y").Value
            If Not IsDBNull(rs.Fields("manholes_ele").Value) Then Pormap(pp1) = rs.Fields("manholes_ele").Value
            If Not IsDBNull(rs.Fields("manholes_st").Value) Then
                Long1(pp1) = rs.Fields("manholes_st").Value
                ' Overwritten on every row with a non-null station. Because of the ascending order
                ' it ends as the largest station, which is where the coordinate walk stops.
                startMN = rs.Fields("manholes_st").Value
            End If
            rs.MoveNext()
        Next pp1
        rs.Close()
        qDES = pipes.pipesdb.CreateQueryDef("", "select * FROM design WHERE pipes_id=" & pomp & " ORDER BY station ASC")
        rsDES = qDES.OpenRecordset
        ' With no design rows, the recordset is closed here and Flagdb becomes False, so later
        ' code neither reads it nor closes it again.
        If (rsDES.RecordCount = 0) Then
            rsDES.Close()
            Flagdb = False
        End If
        Dim answerMsgBox As MsgBoxResult
        ' The user is asked only after both tables are read. On No, the design recordset is closed
        ' if it is still open.
        answerMsgBox = MsgBox(convertstring("About to make changes in designed coordinates", Filelang.lang) & vbCrLf & convertstring("do you want to continue?", Filelang.lang), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, AppVerName)
        If answerMsgBox = MsgBoxResult.No Then
            If Flagdb Then rsDES.Close()
            Exit Sub
        End If
        If Flagdb = True Then
            ' MoveLast again, so RecordCount covers every design row.
            rsDES.MoveLast()
            c = rsDES.RecordCount
            rsDES.MoveFirst()
            ReDim longitude(c)
            ReDim elevation(c)
            For pp1 = 1 To c
                If Not IsDBNull(rsDES.Fields("station").Value) Then longitude(pp1) = rsDES.Fields("station").Value
                If Not IsDBNull(rsDES.Fields("elevation").Value) Then elevation(pp1) = rsDES.Fields("elevation").Value
                rsDES.MoveNext()
            Next pp1
            rsDES.Close()
        End If
        Dim pormapcoun As Short
        Dim diaf As Short
        ' Worked example: startMN 95 with step 20 gives 4.75, which CShort rounds to 5, so
        ' Roadcoord has slots 0 to 5. The loop visits 0, 20, 40, 60 and 80, so diaf ends at 5. A
        ' zero step makes the division infinite, CShort throws, and control goes to errortrap.
        pormapcoun = CShort(startMN / stationFromDB)
        diaf = 0
        Dim Roadcoord(pormapcoun) As Coordinate
        ' pp1 is a Short, so the stations are walked as whole numbers.
        For pp1 = 0 To startMN Step stationFromDB
            ' Gets X and Y for station pp1 from the manhole coordinate arrays, using coord_s as
            ' the count and startMN as the end station.
            OnCenterLine(coordX, coordY, coordLongit, pormap2, coordLatit, CShort(coord_s), pp1, 0, X, Y, startMN)
            Roadcoord(diaf).X = X
            Roadcoord(diaf).Y = Y
            ' Reset for every station before any profile lookup.
            elevationSETGRDC = 0
            If Flagdb Then
                ' Looks up the elevation at station pp1 in the design profile, with c as the
                ' number of profile points.
                OnLongp(longitude, elevation, Int(c), pp1, elevationSETGRDC, deiktis)
            Else
                elevationSETGRDC = 0
            End If
            Roadcoord(diaf).h = elevationSETGRDC
            diaf = diaf + 1
        Next pp1
        ' A header row goes to surfaceFrm before the points.
        tmpString = "//Pipe-" & porom & " coordinates"
        'UPGRADE_WARNING: Couldn't resolve default property of object surfaceFrm.AddRowToList(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        surfaceFrm.AddRowToList(tmpString)
        Dim i As Short
        For i = 0 To diaf - 1
            ' Rows are numbered as PortVal(name) plus the row index, so consecutive points get
            ' consecutive numbers.
            z = CShort(PortVal(name) + i)
            Dim elev As Single
            If Flagdb = True Then
                elev = Roadcoord(i).h
            Else
                ' When the pipe has no design rows, every point is sent with elevation -999.
                elev = -999
            End If
            'UPGRADE_WARNING: Couldn't resolve default property of object surfaceFrm.AddRowToList(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            surfaceFrm.AddRowToList(CStr(z), Roadcoord(i).X, Roadcoord(i).Y, elev, "")
        Next i
        ' Keeps the normal path from falling into errortrap.
        Exit Sub
errortrap:
        MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
        Exit Sub
    End Sub
    ''' <summary>
    ''' rtPref_Leave runs first, as if focus had left the box, then the pane is closed, which raises
    ''' FormClosed.
    ''' </summary>
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        rtPref_Leave(rtPref, New System.EventArgs())

        'UPGRADE_WARNING: Couldn't resolve default property of object Close_Pane(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Call Close_Pane()
        Close()
    End Sub
    ''' <summary>
    ''' Resets the pane's state and opens the pipes database, then fills Combo1 and selects the
    ''' current pipe. Any exception is shown in a message box.
    ''' </summary>
    Private Sub Pipes_horizontalA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' The six ip_last values all start at the same fixed value.
            ip_lastx = -5000.55
            ip_lasty = -5000.55
            ip_lastx2 = -5000.55
            ip_lasty2 = -5000.55
            ip_lastx3 = -5000.55
            ip_lasty3 = -5000.55

            Dim tempParam As GeneralParameters.Parameters
            ' If You need to get data from general parameters
            Call generalParam.readparameters(tempParam)
            ' MNcount is read from the general parameters here and written back when the pane
            ' closes.
            MNcount = tempParam.MnCount

            ' AutoSize is turned off while the image size changes and on again afterwards, so the
            ' toolbar resizes to the new images.
            ToolPipes_Horizontal.AutoSize = False
            ToolPipes_Horizontal.ImageScalingSize = imageScalingSize
            ToolPipes_Horizontal.AutoSize = True

            modebox.Font = fontModeBox
            ToolPipes_Horizontal.Renderer = New ToolStripOverride

            ' Dividing pixels by DPI gives inches, and multiplying by 1440 gives twips. Worked
            ' example: 400 pixels at 96 DPI give about 4.17 inches, or 6000 twips. The view
            ' layouts divide these widths among their columns.
            listmanholesColsWidth = (listmanholes.Width / listmanholes.DeviceDpi) * 1440
            gridRoadColsWidth = (GridRoad.Width / GridRoad.DeviceDpi) * 1440
            cableManholesColsWidth = (Cablemanholes.Width / Cablemanholes.DeviceDpi) * 1440

            ' These are the divisors in the position formulas of the Combo2 handler.
            formHeight = 550
            formWidth = panesRightWidth

            FlagFirst = False
            Call OpenpipesDB(pipes.pipesdb)
            Call Check_pipesDB(pipes.pipesdb)

            Dim rs As Object
            Dim i As Short

            rs = pipes.pipesdb.OpenRecordset("pipes_list", DAO.RecordsetTypeEnum.dbOpenTable)
            If rs.RecordCount <> 0 Then
                rs.MoveFirst()

                Do While Not rs.EOF
                    ' Listing stops at the first empty name, so later pipes are not added.
                    If rs("pipes_name").value = "" Then Exit Do
                    i = i + 1
                    Combo1.Items.Add(rs("pipes_name").value)
                    rs.MoveNext()
                Loop

                ' The record count is already known to be nonzero here, so the choice rests on
                ' pipes.Currentpipe being set.
                If rs.RecordCount <> 0 And pipes.Currentpipe <> 0 Then
                    Dim q2 As DAO.QueryDef
                    Dim rs2 As DAO.Recordset
                    Dim i2 As Short

                    q2 = pipes.pipesdb.CreateQueryDef("", "select * from pipes_list where pipes_id =" & pipes.Currentpipe)
                    rs2 = q2.OpenRecordset
                    If rs2.RecordCount = 0 Then
                        ' If the current pipe's id is missing, the first pipe is selected. If the
                        ' id is found but its name is not in Combo1, the selection is left
                        ' unchanged.
                        Combo1.SelectedIndex = 0
                    Else
                        rs2.MoveFirst()
                        For i2 = 0 To Combo1.Items.Count - 1
                            If Combo1.Items(i2) = rs2("pipes_name").value Then
                                Combo1.SelectedIndex = i2
                                Exit For
                            End If
                        Next i2
                    End If
                    rs2.Close()
                Else
                    Combo1.SelectedIndex = 0
                End If
            End If
            rs.Close()
            ' This line runs only if nothing above threw, because the Catch block reports every
            ' exception and skips it.
            modebox.SelectedIndex = 0
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppVerName)
        End Try

    End Sub
    ''' <summary>
    ''' Writes MNcount back to the general parameters, saves the grid of the active view, then
    ''' closes the database. Every path, including errors, ends at errortrap, which closes the
    ''' database.
    ''' </summary>
    Private Sub Pipes_horizontalA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim file_lang As GeneralParameters.Parameters
        Dim pomprof As Short
        Dim pomp As Object

        On Error GoTo errortrap
        'UPGRADE_WARNING: Couldn't resolve default property of object generalParam.readparameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Call generalParam.readparameters(file_lang)
        'UPGRADE_WARNING: Couldn't resolve default property of object file_lang.mncount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: Couldn't resolve default property of object generalParam.writeparameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        file_lang.MNcount = CShort(MNcount)
        Call generalParam.writeparameters(file_lang)

        ' If listmanholes or Cablemanholes has only one row, saving is skipped and the code goes
        ' straight to closing the database.
        If listmanholes.Rows = 1 Or Cablemanholes.Rows = 1 Then GoTo errortrap
        If Combo2.SelectedIndex = 0 Then
            UpdateCablesIP(Combo1.SelectedItem.ToString)
        ElseIf Combo2.SelectedIndex = 1 Then
            pomprof = Updatemanholes(Cablemanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
        ElseIf Combo2.SelectedIndex = 2 Then
            pomprof = Updatemanholes(ManholesGrid, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
        Else
            ' An index outside 0 to 2 saves listmanholes as a drainage pipeline. The other views
            ' save as cables.
            pomprof = Updatemanholes(listmanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Drainage, StartCount.Text)
        End If
        ew.ProgressBar.Visible = False
        isNeedUpdate = 0
' Normal flow also falls through to this label, so the database is closed on every path.
errortrap:
        pomp = 1
        Call Closepipesdb(pipes.pipesdb)
    End Sub

    ''' <summary>
    ''' Handles only Enter. In column 1, Enter moves to column 0 of the next row, unless the current
    ''' row is the last, and never inserts a row.
    ''' </summary>
    Private Sub GridRoad_KeyPressEvent(ByVal sender As Object, ByVal e As SDFlexGrid.KeyPressEventArgs) Handles GridRoad.KeyPressEvent
        'UPGRADE_WARNING: Event GridRoad.KeyPress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
        Dim KeyAscii As Short = e.keyAscii
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If GridRoad.col = 1 Then
                If GridRoad.row < GridRoad.Rows - 1 Then
                    GridRoad.row = GridRoad.row + 1
                    GridRoad.col = 0
                End If
                Exit Sub
            End If

            ' On the second-to-last row, calls AddItem with index 0 and moves the current row down
            ' one. On any other row, it inserts with the current row as the index.
            If GridRoad.row = GridRoad.Rows - 2 Then
                GridRoad.AddItem("", 0)
                GridRoad.row = GridRoad.row + 1
            Else
                GridRoad.AddItem("", GridRoad.row)
            End If
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen shape index in column 13 of the current listmanholes row; picking the
    ''' third entry, for example, writes 2. The list is then hidden. commanddelete_Click also clears
    ''' this column.
    ''' </summary>
    Private Sub List_shape_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List_shape.SelectedIndexChanged
        listmanholes.TextMatrix(listmanholes.row, 13) = List_shape.SelectedIndex
        List_shape.Visible = False
    End Sub

    ''' <summary>
    ''' On the last row, Enter calls AddItem with index 0 and moves down one row. On any other row,
    ''' it inserts at the current row. This grid tests the last row, where GridRoad tests the
    ''' second-to-last.
    ''' </summary>
    Private Sub listmanholes_KeyPressEvent(ByVal sender As Object, ByVal e As SDFlexGrid.KeyPressEventArgs) Handles listmanholes.KeyPressEvent
        'UPGRADE_WARNING: Event listmanholes.KeyPress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
        Dim KeyAscii As Short = e.keyAscii
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If listmanholes.row = listmanholes.Rows - 1 Then
                listmanholes.AddItem("", 0)
                listmanholes.row = listmanholes.row + 1
            Else
                listmanholes.AddItem("", listmanholes.row)
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' In column 0, Enter inserts a row at the current index, and on the second-to-last row it also
    ''' moves down. In other columns it moves right, and from the last column it wraps to column 1
    ''' of the next row.
    ''' </summary>
    Private Sub ManholesGrid_KeyPressEvent(ByVal sender As Object, ByVal e As SDFlexGrid.KeyPressEventArgs) Handles ManholesGrid.KeyPressEvent
        'UPGRADE_WARNING: Event ManholesGrid.KeyPress may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
        Dim KeyAscii As Short = e.keyAscii
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If ManholesGrid.col = 0 Then
                If ManholesGrid.row = ManholesGrid.Rows - 2 Then
                    ManholesGrid.AddItem("", ManholesGrid.row)
                    ManholesGrid.row = ManholesGrid.row + 1
                Else
                    ManholesGrid.AddItem("", ManholesGrid.row)
                End If
            Else
                If ManholesGrid.col + 1 < ManholesGrid.Cols Then
                    ManholesGrid.col = ManholesGrid.col + 1
                ElseIf ManholesGrid.row + 2 < ManholesGrid.Rows Then
                    ManholesGrid.col = 1
                    ManholesGrid.row = ManholesGrid.row + 1
                End If
            End If
            Exit Sub
        End If
    End Sub
End Class

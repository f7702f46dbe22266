' Computes ground elevations at pipe stations from the design or topography surface and writes
' elevations into the manholes grid by station, either by interpolating onto existing rows or by
' inserting new ones. It also lays out the form around the AutoCAD control and turns a close into
' a hide that saves its state first. In the grid, column 2 holds stations, column 3 holds the
' distance from the previous row and column 4 holds elevations. FindStationRow and FindStationRow2
' return lastRow by reference, so a caller feeding rising stations can resume each scan where the
' last one stopped. HideForm writes ground, manhole details and scale parameters back, then erases
' and saves the drawing and closes the pipes database.
Imports DAO
Imports System.Linq.Enumerable
Imports System.Runtime.InteropServices
Imports Alrevan.AcadApiUtilsLib
Imports Alrevan.Excel

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads both surfaces for the pipe and reads the elevation at the station through
    ''' RoadLongt.OnLong. It prefers the design surface and falls back to topography. The arrays are
    ''' read up to index Rows, so that index is each surface's last station.
    ''' </summary>
    Private Function CalcGround(pipesid As Integer, station As Single)

        Dim iscalcE As Single = -5000
        Dim RowsDesign As Short
        Dim RowsTopo As Short

        Try
            Dim StationsDes() As Single = Nothing
            Dim ElevationDes() As Single = Nothing
            Dim StationsTop() As Single = Nothing
            Dim ElevationTop() As Single = Nothing
            pipes.GetdatGround(pipes.pipesdb, pipesid, RowsDesign, StationsDes, ElevationDes, GlobalEnums.SurfacesType.Design)
            pipes.GetdatGround(pipes.pipesdb, pipesid, RowsTopo, StationsTop, ElevationTop, GlobalEnums.SurfacesType.Topography)
            ' The design surface is used only when it has rows and the station does not lie past
            ' its last station.
            If (RowsDesign > 0) AndAlso station <= StationsDes(RowsDesign) Then 'תוכנית קיימת
                RoadLongt.OnLong(StationsDes, ElevationDes, RowsDesign, station, iscalcE)
                ' A design result of zero or below counts as no value, so the topography surface
                ' is tried instead.
                If (iscalcE <= 0) Then
                    ' Past the last topography station, the station is pulled back by 0.01 before
                    ' the lookup.
                    If station > StationsTop(RowsTopo) Then
                        station -= 0.01
                        RoadLongt.OnLong(StationsTop, ElevationTop, RowsTopo, station, iscalcE)
                    Else
                        RoadLongt.OnLong(StationsTop, ElevationTop, RowsTopo, station, iscalcE)
                    End If
                End If
            Else
                If RowsTopo > 0 Then
                    RoadLongt.OnLong(StationsTop, ElevationTop, RowsTopo, station, iscalcE)
                End If
            End If
        Catch ex As Exception
        End Try

        ' The value stays at -5000 when no surface gave a value or any step threw, so callers can
        ' test for that sentinel.
        Return iscalcE
    End Function

    ''' <summary>
    ''' Adds one row when CurrRow is the second-to-last index. For example, with 10 rows and CurrRow
    ''' 8, the object grows to 11 rows, so the row after the current one always exists.
    ''' </summary>
    Public Sub AddRow3(ByRef CurrRow As Short, ByRef Ob As Object)
        If CurrRow = Ob.rows - 2 Then
            Ob.rows = Ob.rows + 1
        End If
    End Sub
    ''' <summary>
    ''' One-shot tick: it sends "_commandline" to the active document and then disables the timer.
    ''' If SendCommand throws, the disable line is skipped and the timer fires again.
    ''' </summary>
    Private Sub AutocadSendMessageTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutocadSendMessageTimer.Tick
        Try
            If Not IsNothing(acadAppPS) AndAlso Not IsNothing(acadAppPS.ActiveDocument) Then
                acadAppPS.ActiveDocument.SendCommand("_commandline" & vbCr)
            End If
            AutocadSendMessageTimer.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) _
     Handles btnExit.Click
        HideForm()
    End Sub

    Private Sub HideForm()
        Try
            isPipesSectionsFormLoad = False
            currentPipeNameDWG = ""
            ' Data is written back only when the grid has rows beyond header row 0.
            If listmanholes.Rows > 1 Then
                Call pipes.UpdateGround(pipes.pipesdb, pipesname, combo_topo.SelectedIndex, True)
                Dim lastRw As Short
                lastRw = UpdatemanholesDetails(pipes.pipesdb, pipesname, True)
            End If

            ' The parameters are read and then written back, so every other saved parameter is
            ' kept and only the manhole count and the two scale texts change.
            Dim Param As GeneralParameters.Parameters
            generalParam.readparameters(Param)
            Param.MNcount = pipes.MNcount
            Param.SchPip = txbScaleHeight.Text
            Param.ScaPip = txbScaleLength.Text
            generalParam.writeparameters(Param)

            acadAppPS.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & _
                                                  vbCr)
            acadAppPS.ActiveDocument.Save()
            Closepipesdb(pipes.pipesdb)
            Me.Hide()
        Catch ex As Exception
            ' The database is closed and the form hidden even when an earlier step failed, so a
            ' failure never leaves the form open.
            Closepipesdb(pipes.pipesdb)
            Me.Hide()
        End Try

    End Sub

    ''' <summary>
    ''' Fits the AutoCAD control into the space left of the right panel and above the bottom panel.
    ''' For example, form width 1200 with a 250-wide panelRight gives a control width of 925 and a
    ''' panel left of 930.
    ''' </summary>
    Private Sub PipesSectionsAcad_frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        CtlAutoCAD1.Width = Me.Width - panelRight.Width - 25
        CtlAutoCAD1.Height = Me.Height - panelBottom.Height - 60
        panelRight.Left = CtlAutoCAD1.Width + 5
        panelRight.Top = CtlAutoCAD1.Top
        ProgressBarPanel.Left = 0
        ProgressBarPanel.Width = CtlAutoCAD1.Width
        ProgressBarPanel.Top = CtlAutoCAD1.Height + 17
        panelBottom.Left = 0
        panelBottom.Top = CtlAutoCAD1.Height + 50
    End Sub

    Private Sub Fact_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets FlagVerChanged.
        FlagVerChanged = True
    End Sub

    ''' <summary>
    ''' Clamps the station to the range 0 to pipes.RangeTo, then scans from lastRow. An exact match
    ''' writes the elevation into that row. When the next row's station lies below the given
    ''' station, that row's elevation is interpolated on the line from row i to the given point. For
    ''' example, row i at 10/100, next row at 20 and input 30/104 give slope 20 and write 102 at
    ''' station 20.
    ''' </summary>
    Private Sub FindStationRow(ByVal station As Single, ByRef lastRow As Short, ByVal elevation _
                     As Single, ByVal baseElevation As Single)
        Dim i As Short
        Dim slope As Single
        Dim ElePrevStation As Single
        Dim StationPrevVal As Single
        Dim StationValMove As Single
        Dim LastSta As Single
        ' Any conversion error on a grid cell ends the scan silently, and elevations already
        ' written stay in the grid.
        On Error GoTo Err_Renamed

        ' A negative station also overwrites row 1's station cell with 0.
        If station < 0 Then
            station = 0
            listmanholes.set_TextMatrix(1, 2, makeC2(station))
        End If

        If station > pipes.RangeTo Then
            station = pipes.RangeTo
        End If

        With listmanholes
            StationPrevVal = 0
            For i = lastRow To .rows - 1
                ' The station rounded to one decimal is compared, so 9.96 counts as having reached
                ' a row at 10.
                If Math.Round(station, 1) >= _
                    CDbl(listmanholes.get_TextMatrix(i, 2)) Then
                    If Math.Round(station, 3) = Math.Round(CDbl(listmanholes.get_TextMatrix(i, 2)), 3) Then
                        listmanholes.set_TextMatrix(i, 4, CStr(elevation))
                        lastRow = i
                        listmanholes.col = 4 : listmanholes.col = 8
                        Exit For
                    ElseIf Not listmanholes.get_TextMatrix(i + 1, 2) = "" Then
                        If Math.Round(station, 3) > Math.Round(CSng(listmanholes.get_TextMatrix(i + 1, 2)), 3) Then
                            ElePrevStation = ToSingle(listmanholes.get_TextMatrix(i, 4))
                            StationValMove = ToSingle(listmanholes.get_TextMatrix(i, 2))
                            StationPrevVal = ToSingle(listmanholes.get_TextMatrix(i + 1, 2))
                            slope = (elevation - ElePrevStation) / (station - StationValMove) * 100
                            LastSta = slope / 100 * (StationPrevVal - StationValMove) + ElePrevStation
                            ' lastRow then moves to the interpolated row while the loop goes on,
                            ' so several rows below the station can be filled in one call.
                            listmanholes.set_TextMatrix(i + 1, 4, makeC2(LastSta))
                            lastRow = i + 1
                            listmanholes.col = 4 : listmanholes.col = 8
                        Else
                            StationPrevVal = station
                        End If
                    Else
                        If (i = listmanholes.Rows - 1) Then
                            If (station > CSng(listmanholes.get_TextMatrix(i, 2))) Then
                            End If
                        End If
                    End If
                End If
            Next i
        End With
        Exit Sub
Err_Renamed:

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Uses the same clamping and scan as FindStationRow, but inserts a row when the station falls
    ''' between two rows instead of interpolating. For example, rows at 10 and 20 with station 15
    ''' add a row holding 15, a distance of 5 and the given elevation.
    ''' </summary>
    Private Sub FindStationRow2(ByVal Station As Single, ByRef lastrow As Short, _
                    ByVal Elev As Single)
        On Error GoTo Err_Renamed
        Dim i As Short

        If Station < 0 Then
            Station = 0
            listmanholes.set_TextMatrix(1, 2, makeC(Station))
        End If

        If Station > pipes.RangeTo Then
            Station = pipes.RangeTo
        End If

        With listmanholes
            For i = lastrow To .rows - 1
                If Math.Round(Station, 1) >= _
                    CSng(listmanholes.get_TextMatrix(i, 2)) Then
                    If Math.Round(Station, 3) = Math.Round(CSng(listmanholes.get_TextMatrix(i, 2)), 3) Then
                        listmanholes.set_TextMatrix(i, 4, makeC(Elev))
                        lastrow = i
                        listmanholes.col = 4 : listmanholes.col = 8
                        Exit For
                    ElseIf Not listmanholes.get_TextMatrix(i + 1, 2) = "" Then
                        ' The station lies strictly between row i and row i+1, so the new row goes
                        ' in at i+1 to keep stations in ascending order.
                        If Math.Round(Station, 3) < Math.Round(CSng(listmanholes.get_TextMatrix(i + 1, 2)), 3) Then
                            listmanholes.row = i + 1
                            listmanholes.AddItem("", listmanholes.row)
                            listmanholes.set_TextMatrix(listmanholes.row, 2, makeC(Station))
                            ' Column 3 holds the distance from the preceding row, taken after the
                            ' station cell is formatted.
                            listmanholes.set_TextMatrix(listmanholes.row, 3, CStr(CDbl(listmanholes.get_TextMatrix(listmanholes.row, 2)) - CDbl(listmanholes.get_TextMatrix(listmanholes.row - 1, 2))))
                            listmanholes.set_TextMatrix(listmanholes.row, 4, makeC(Elev))
                            lastrow = .row
                            listmanholes.col = 4 : listmanholes.col = 8
                            Exit For
                        ElseIf Math.Round(Station, 3) = Math.Round(CSng(listmanholes.get_TextMatrix(i + 1, 2)), 3) Then
                            listmanholes.set_TextMatrix(i + 1, 4, makeC(Elev))
                            lastrow = i + 1
                            listmanholes.row = i + 1
                            listmanholes.col = 4 : listmanholes.col = 8
                            Exit For
                        End If
                    Else
                        If (i = listmanholes.Rows - 1) Then
                            If (Station > CSng(listmanholes.get_TextMatrix(i, 2))) Then
                            End If
                        End If
                    End If
                End If
            Next i
        End With
        Exit Sub
Err_Renamed:

        Err.Clear()
    End Sub

    Private Sub PipesSectionsAcad_frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Unless isFormClosed is set, the close is cancelled and the form hidden, so the instance
        ' and its data are kept for reuse.
        If Not isFormClosed Then 'Cancel close
            e.Cancel = True
            'Hide instead
            Me.HideForm()
        End If
    End Sub

    Private Sub txbHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txbScaleHeight.TextChanged
        FlagVerChanged = True
    End Sub

    Private Sub txbLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txbScaleLength.TextChanged
        FlagVerChanged = True
    End Sub

    ''' <summary>
    ''' For the design grid, copies diam into column 6 and matName into column 7 for each grid row
    ''' whose column 1 station matches a design record. LastJ only moves forward, so each record is
    ''' matched at most once, and both the grid and the query must be in ascending station order.
    ''' </summary>
    Private Sub GetDropAndRadiusFromDBforExistStations(grid As SDFGrid.SDFlexGrid, PipeId As Integer)
        Try
            If grid.Name = "listdesign" Then

                Dim myTable = pipes.pipesdb.OpenRecordset("select station, diam, matName from design where pipes_id = " & PipeId & " order by station")

                Dim myRows As Object
                Try
                    With myTable
                        ' Moving to the last record first makes DAO's RecordCount cover every row.
                        ' An empty recordset throws here, which ends the method through the outer
                        ' Catch after Finally closes the table.
                        .MoveLast()
                        .MoveFirst()
                        ' GetRows returns an array indexed as (field, record): field 0 is station,
                        ' 1 is diam and 2 is matName.
                        myRows = .GetRows(.RecordCount)
                    End With
                Finally
                    myTable.Close()
                End Try
                myTable = Nothing

                If IsNothing(myRows) Then
                    Exit Sub
                End If

                Dim LastJ As Integer = 0
                For i As Short = 1 To grid.Rows - 1
                    For j As Short = LastJ To myRows.GetLength(1) - 1
                        ' Both values are formatted to three decimals, so small float differences
                        ' between the grid text and the stored station still match.
                        If Format(grid.get_TextMatrix(i, 1), "0.000") = Format(myRows(0, j), "0.000") Then
                            ' A null field leaves the grid cell unchanged.
                            If Not IsDBNull(myRows(1, j)) Then
                                grid.set_TextMatrix(i, 6, myRows(1, j))
                            End If
                            If Not IsDBNull(myRows(2, j)) Then
                                grid.set_TextMatrix(i, 7, myRows(2, j))
                            End If

                            LastJ = j + 1
                            Exit For
                        End If
                    Next
                Next
            ElseIf grid.Name = "listmanholes" Then

            End If


        Catch ex As Exception

        End Try
    End Sub

End Class

' Hosts the AutoCAD side of the pipe sections form. A timer polls the embedded AutoCAD control
' until it exposes an application object, then stores that application and its handle and
' re-enables the form. Key presses in the grids mark the vertical data as changed. SelectLine
' reads polylines drawn on the VerEdit layer and writes their vertices back into either the
' manholes grid or the design grid. Each vertex's X is taken as a station, and its Y, divided by
' hfactor and offset by ROADS.Gmin, as an elevation. SelectLine works through acadAppPS, which the
' timer assigns once AutoCAD is available.
Imports System.Runtime.InteropServices

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every timer tick while AutoCAD starts. The bar advances by 3 and is clamped at 100,
    ''' so it is full after 34 ticks and stays there until the control reports either an application
    ''' or a failure. If AcadApp is still Nothing while result is True, neither branch runs and the
    ''' timer keeps ticking.
    ''' </summary>
    Private Sub AutocadLoadTimer_Tick(sender As Object, e As System.EventArgs) Handles AutocadLoadTimer.Tick
        Try
            progressBarValue = progressBarValue + 3
            If progressBarValue >= 100 Then
                progressBarValue = 100
            End If
            ProgressBarPipesSections.Value = CInt(progressBarValue)
            ' Failure case: there is no application object and the control's result flag is False.
            ' The timer is disabled before the modal dialog opens, so further ticks cannot open
            ' more error dialogs while it is showing.
            If IsNothing(CtlAutoCAD1.AcadApp) And Not CtlAutoCAD1.result Then
                ProgressBarPanel.Visible = False
                Me.Enabled = True
                AutocadLoadTimer.Enabled = False
                Dim newerrmessage As New AcadErrorMessage
                newerrmessage.ShowDialog()
            End If
            If Not IsNothing(CtlAutoCAD1.AcadApp) Then
                ProgressBarPipesSections.Value = 100
                AcadPipelinesHandler = CtlAutoCAD1.Acad_Handle
                acadAppPS = CtlAutoCAD1.AcadApp
                ProgressBarPanel.Visible = False
                Me.Enabled = True
                ' The pipeline combo index is set only after acadAppPS is assigned and the form is
                ' enabled, so any selection-change handler it fires can already reach AutoCAD.
                cmbPipelineName.SelectedIndex = currentPipelineIndex
                AutocadLoadTimer.Enabled = False
                ' Sizes the AutoCAD control to fill the form, minus the right and bottom panels
                ' and fixed pixel margins of 26 and 60.
                CtlAutoCAD1.Width = Me.Width - panelRight.Width - 26
                CtlAutoCAD1.Height = Me.Height - panelBottom.Height - 60
                acadapp.Preferences.System.SingleDocumentMode = True
            End If
        Catch ex As Exception
            Logger.LogError("Error AutocadLoadTimer_Tick = " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any key press in a grid flags the vertical data as changed, whether or not a cell value
    ''' actually changes.
    ''' </summary>
    Private Sub listdesign_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listdesign.KeyDownEvent
        FlagVerChanged = True
    End Sub

    Private Sub listmanholes_KeyDownEvent(Sender As Object, e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listmanholes.KeyDownEvent
        FlagVerChanged = True
    End Sub

    Private Sub listcables_KeyDownEvent(Sender As Object, e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listcables.KeyDownEvent
        FlagVerChanged = True
    End Sub

    ''' <summary>
    ''' Reads every entity on layer VerEdit and applies its vertices to listmanholes when typePipe
    ''' is 1 or to listdesign when typePipe is 2. nry returns the grid's final row count, or 0 if
    ''' the function ends early. The result is True only when some entity's vertex count matched the
    ''' counted grid rows; rows updated or inserted from a different vertex count leave it False. An
    ''' existing station with no matching vertex shows a message and returns False.
    ''' </summary>
    Function SelectLine(ByRef nry As Short, ByVal typePipe As Short, ByVal PipeId As Integer, ByVal RangeTo As Single) As Boolean
        Dim GP As GeneralParameters.Parameters
        Dim i, j, mintype, index As Short
        Dim range0 As Single
        Dim points As Object
        Dim selSet, en, coords As Object
        Dim ftype(4) As Short, fdata(4) As Object
        Dim pt As Object
        Dim pts(2), point(2) As Double
        Dim st As String
        Dim gridP As SDFGrid.SDFlexGrid
        Dim p, nry1 As Short
        Dim GndStn, GndZ As Single()
        Dim GndStn1, GndZ1 As Single()
        Dim flag As Boolean
        Dim dStn, zGnd, dept As Single
        Dim zd As Single
        Dim dxf As Double
        Dim Polyline2DVertices As List(Of PolylineEntity)
        Dim pidx As Short
        Dim flagModified As Boolean = False
        Dim deltaDif As Single
        Dim nn, IndexNew As Short
        Dim zGnd1 As Single
        Dim IsFound As Boolean
        Dim num_z As Short
        Dim formerZ As Single

        nry = 0
        'find current entries in AutoCAD
        ReDim ftype(4), fdata(4)
        ReDim pts(2), point(2)
        GlobalParams.generalParam.readparameters(GP)
        ' This topography profile comes from the PipeId argument. It is loaded again further down
        ' for the pipeline named in the combo once entities are found.
        Call GetdatGround(pipesdb, PipeId, num_z, GndStn, GndZ, GlobalEnums.SurfacesType.Topography) 'get ground elevation

        ' Any other typePipe value leaves gridP as Nothing.
        If typePipe = 1 Then
            gridP = listmanholes
        ElseIf typePipe = 2 Then
            gridP = listdesign
        End If
        ' dxf scales ROADS.Gmin into range0. At 1, drawing units and model units are the same.
        dxf = 1 'equation since first selected object comp. model = autocad rel. coord sys.
        pts(0) = 0 : pts(1) = 0 : pts(2) = 0
        point(0) = 0 : point(1) = 0 : point(2) = 0
        ArrayCopy(pts, pt)
        ArrayCopy(point, points)
        st = "VerEdit"
        ' The filter is a list of DXF code pairs. Code -4 opens and closes the grouping operators
        ' and code 8 matches the layer name, so only entities on layer VerEdit are selected.
        ftype(0) = -4 : fdata(0) = "<or"
        ftype(1) = -4 : fdata(1) = "<and"
        ftype(2) = 8 : fdata(2) = st
        ftype(3) = -4 : fdata(3) = "and>"
        ftype(4) = -4 : fdata(4) = "or>"

        Dim usedNamedSet As Boolean = False
        ' The document's active selection set is used first. If it cannot be obtained, a named set
        ' is created; if Add throws because that name already exists, the existing named set is
        ' fetched instead.
        Try
            selSet = acadAppPS.ActiveDocument.ActiveSelectionSet
        Catch ex As Exception
            usedNamedSet = True
            Try
                selSet = acadAppPS.ActiveDocument.SelectionSets.Add("currentselectionset")
            Catch
                selSet = acadAppPS.ActiveDocument.SelectionSets.Item("currentselectionset")
            End Try
        End Try

        selSet.Clear()
        ' Mode 5 is acSelectionSetAll, so the filter is applied to the whole drawing and the zero
        ' points in pt and points do not act as a window.
        Call selSet.Select(5, pt, points, ftype, fdata)
        ' When the active set is used, it is read again after Select so the count and items
        ' below reflect the filtered result.
        If Not usedNamedSet Then
            selSet = acadAppPS.ActiveDocument.ActiveSelectionSet
        End If

        ' Range means the edge of Manhole by its station
        range0 = ROADS.Gmin * dxf

        ' The design grid needs at least one data row under the header before row 1 can be made
        ' current.
        If typePipe = 2 Then
            If (gridP.Rows = 1) Then
                gridP.Rows = 2
            End If
            gridP.row = 1
        End If
        mintype = 1
        ' When AcadVersion is False, no entity is read and nry stays 0, but the drop and radius
        ' lookup at the end still runs.
        If AcadVersion Then
            dept = -1
            dept = selSet.count - 1
            If dept >= 0 Then
                ' The first entity's Length is read only as a check: a NaN length ends the call
                ' before any grid is touched.
                zd = selSet.Item(0).Length
                If Single.IsNaN(zd) Then
                    Return False
                End If
                Dim er As Boolean = False
                ' The ground profiles are reloaded by the pipeline name in the combo rather than
                ' by PipeId. GndStn1 and GndZ1 receive the design surface.
                Dim pipelineID As Short = CShort(GetpipesID(pipesdb, cmbPipelineName.Text, er))
                GetdatGround(pipesdb, pipelineID, nry1, GndStn1, GndZ1, GlobalEnums.SurfacesType.Design) 'get design elevation
                GetdatGround(pipesdb, pipelineID, num_z, GndStn, GndZ, GlobalEnums.SurfacesType.Topography) 'get datum ground
            Else
                ' There are no entities on VerEdit, so nothing is changed and nry stays 0.
                Return False
            End If
            index = 1
            For i = 0 To dept
                flag = True
                en = selSet.Item(i)
                coords = en.coordinates
                j = 0
                ' Sets the stride over the entity's flat coordinate array: 3 values per vertex for
                ' 2D and 3D heavy polylines, 2 for lightweight polylines, and 1 otherwise. For
                ' example, a 3D polyline with 9 coordinates is read at indexes 0, 3 and 6, giving
                ' three vertices.
                Dim intEntCode = 1
                Select Case UCase(selSet.Item(i).EntityName)
                    Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
                        intEntCode = 3
                    Case UCase("ACDBPOLYLINE")
                        intEntCode = 2
                End Select
                If (coords.length > 0) Then
                    'Create entity
                    Polyline2DVertices = New List(Of PolylineEntity)
                    pidx = 0
                    For pidx = 0 To coords.length - 1 Step intEntCode
                        Polyline2DVertices.Add(New PolylineEntity With {.X = coords(pidx), .Y = coords(pidx + 1)})
                    Next
                End If
                Select Case typePipe
                    Case 1 ' Manhole
                        ' Counts rows whose station in column 2 is numeric; this is the number of
                        ' existing manholes that the vertex count is compared with.
                        Dim cntRowNotEmpty = 0
                        For p = 1 To gridP.Rows - 1
                            If gridP.get_TextMatrix(p, 2) <> "" AndAlso IsNumeric(gridP.TextMatrix(p, 2)) Then
                                cntRowNotEmpty = cntRowNotEmpty + 1
                            End If
                        Next
                        ' With equal counts, vertex p is paired with row p+1 in order. Every
                        ' station is checked first, so a single horizontal move of more than 0.01
                        ' rejects the whole edit before any row is written.
                        If cntRowNotEmpty = Polyline2DVertices.Count Then
                            For p = 0 To gridP.Rows - 2
                                If gridP.get_TextMatrix(p + 1, 2) <> "" Then
                                    If Math.Abs(Extensions.ToSingle(gridP.TextMatrix(p + 1, 2)) - Polyline2DVertices(p).X) > 0.01 Then
                                        MsgBox(convertstring("Supports vertical shift of existing manhole only. Horizontally moved manhole will remain in place.", GP.lang), MsgBoxStyle.Information, AppVerName)
                                        Return False
                                    End If
                                End If
                            Next
                            For p = 0 To gridP.Rows - 2
                                If gridP.get_TextMatrix(p + 1, 2) <> "" Then
                                    ' Update manholes station
                                    dStn = CheckBorderStation(Polyline2DVertices(p).X, RangeTo)
                                    'Update manhole invert elevation
                                    zGnd1 = (Polyline2DVertices(p).Y) / hfactor + range0
                                    ' The new elevation is Y / hfactor + range0; for example, Y
                                    ' 50, hfactor 10 and range0 95 give 100. When the keep option
                                    ' for the current pipe type is on (KeepDrainage for type 1,
                                    ' Keep for type 0), deltaDif accumulates across rows. Rows at
                                    ' 99 and 98 dragged to 100 and 98.5 therefore get shifts of 1
                                    ' and then 1.5, becoming 100 and 99.5.
                                    If (CurPipeType = 1 And GP.KeepDrainage) Or (CurPipeType = 0 And GP.Keep) Then
                                        deltaDif = deltaDif + zGnd1 - Extensions.ToSingle(gridP.TextMatrix(p + 1, 4))
                                        gridP.set_TextMatrix(p + 1, 4, Extensions.ToSingle(gridP.TextMatrix(p + 1, 4)) + deltaDif)
                                    Else
                                        gridP.set_TextMatrix(p + 1, 4, zGnd1)
                                    End If
                                End If
                            Next
                            ' Only this path and the matching design path set the result to True.
                            flagModified = True
                        Else
                            ' Modified manholes end ?
                            For p = 1 To gridP.Rows - 2
                                IsFound = False
                                For pidx = 0 To Polyline2DVertices.Count - 1
                                    If gridP.get_TextMatrix(p, 2) <> "" Then
                                        If Math.Abs(Extensions.ToSingle(gridP.get_TextMatrix(p, 2)) - Polyline2DVertices(pidx).X) < 0.01 Then
                                            IsFound = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Not IsFound And Polyline2DVertices.Count > cntRowNotEmpty Then
                                    ' Not found
                                    MsgBox(convertstring("Supports vertical shift of existing manhole only. Horizontally moved manhole will remain in place.", GP.lang), MsgBoxStyle.Information, AppVerName)
                                    Return False
                                End If
                            Next
                            ' Found new manholes
                            nn = 1
                            ' Each vertex either updates the row whose station it matches or is
                            ' inserted between the two rows that bracket it by more than 0.01.
                            ' Only rows 1 to Rows-2 are tested for a match, and a vertex before
                            ' row 1 or beyond the last row is neither matched nor added.
                            For pidx = 0 To Polyline2DVertices.Count - 1
                                'Update manholes station
                                dStn = CheckBorderStation(Polyline2DVertices(pidx).X, RangeTo)
                                'Update manhole invert elevation
                                zGnd1 = (Polyline2DVertices(pidx).Y) / hfactor + range0
                                IndexNew = 0
                                For p = 1 To gridP.Rows - 2
                                    If Math.Abs(Extensions.ToSingle(gridP.get_TextMatrix(p, 2)) - dStn) < 0.01 Then
                                        ' On a match, the station snaps to the vertex. Column 3
                                        ' becomes the distance from the previous row (0 for row
                                        ' 1), column 4 the elevation, and column 6 the depth,
                                        ' which is ground from CalcGround minus elevation; for
                                        ' example, ground 102 and elevation 100 give a depth of 2.
                                        gridP.set_TextMatrix(p, 2, dStn)
                                        If p <> 1 Then
                                            gridP.set_TextMatrix(p, 3, Extensions.ToSingle(gridP.get_TextMatrix(p, 2)) - Extensions.ToSingle(gridP.get_TextMatrix(p - 1, 2)))
                                        Else
                                            gridP.set_TextMatrix(p, 3, 0.0)
                                        End If
                                        gridP.set_TextMatrix(p, 4, zGnd1)
                                        zGnd = CalcGround(PipeId, dStn)
                                        gridP.set_TextMatrix(p, 6, zGnd - Extensions.ToSingle(gridP.get_TextMatrix(p, 4))) 'update depth
                                        Exit For
                                    ElseIf (dStn - Extensions.ToSingle(gridP.get_TextMatrix(p, 2))) > 0.01 And (Extensions.ToSingle(gridP.get_TextMatrix(p + 1, 2)) - dStn) > 0.01 Then
                                        IndexNew = p
                                        Exit For
                                    End If
                                Next

                                If IndexNew > 0 Then
                                    ' Add
                                    gridP.AddItem("", IndexNew + 1)
                                    gridP.set_TextMatrix(IndexNew + 1, 2, dStn) 'update manhole station
                                    gridP.set_TextMatrix(IndexNew + 1, 3, Extensions.ToSingle(gridP.get_TextMatrix(p + 1, 2)) - Extensions.ToSingle(gridP.get_TextMatrix(p, 2)))
                                    gridP.set_TextMatrix(IndexNew + 1, 4, zGnd1)
                                    zGnd = CalcGround(PipeId, dStn)
                                    gridP.set_TextMatrix(p + 1, 6, zGnd - Extensions.ToSingle(gridP.get_TextMatrix(p + 1, 4))) 'update depth
                                End If
                            Next
                        End If
                    Case 2

                        ' In the design grid, column 1 is chainage, column 2 the distance from the
                        ' previous row, column 3 the elevation and column 4 the depth.
                        Dim cntRowNotEmpty = 0
                        For p = 1 To gridP.Rows - 1
                            ' special handling if vertex at chainage 0
                            If gridP.get_TextMatrix(p, 1) <> "" AndAlso _
                                 Math.Abs(CheckBorderStation(CSng(gridP.TextMatrix(p, 1)), ROADS.Gmin)) > 0.01 Then
                                cntRowNotEmpty = cntRowNotEmpty + 1
                            End If
                        Next
                        ' Vertex p pairs with row p+1 as in the manholes case. Rows with an empty
                        ' column 2 or column 1 are skipped but still use up a vertex index. Column
                        ' 2 is recomputed from consecutive chainages, so 30 after 10 gives 20.
                        If cntRowNotEmpty = Polyline2DVertices.Count Then
                            For p = 0 To gridP.Rows - 2
                                If gridP.get_TextMatrix(p + 1, 2) <> "" Then
                                    ' Update coordinates station
                                    dStn = CheckBorderStation(Polyline2DVertices(p).X, RangeTo)
                                    'Update elevation
                                    zGnd1 = (Polyline2DVertices(p).Y) / hfactor + range0
                                    ' Update chainage
                                    If gridP.get_TextMatrix(p + 1, 1) <> "" Then
                                        gridP.set_TextMatrix(p + 1, 1, CheckBorderStation(Polyline2DVertices(p).X, RangeTo))
                                        gridP.set_TextMatrix(p + 1, 2, Extensions.ToSingle(gridP.TextMatrix(p + 1, 1)) - Extensions.ToSingle(gridP.TextMatrix(p, 1)))
                                        ' KeepW applies the same running shift described for the
                                        ' manholes grid.
                                        If GP.KeepW Then
                                            deltaDif = deltaDif + zGnd1 - Extensions.ToSingle(gridP.TextMatrix(p + 1, 3))
                                            gridP.set_TextMatrix(p + 1, 3, Extensions.ToSingle(gridP.TextMatrix(p + 1, 3)) + deltaDif)
                                        Else
                                            gridP.set_TextMatrix(p + 1, 3, zGnd1)
                                        End If
                                        'Calculate d/s elevation
                                        zGnd = CalcGround(PipeId, dStn)
                                        gridP.set_TextMatrix(p + 1, 4, zGnd - Extensions.ToSingle(gridP.TextMatrix(p + 1, 3)))
                                    End If
                                End If
                            Next
                            gridP.col = 4
                            gridP.col = 6
                            flagModified = True
                        Else
                            ' Modified manholes end ?
                            For p = 1 To gridP.Rows - 1
                                IsFound = False
                                ' special handling if vertex at chainage 0
                                If gridP.get_TextMatrix(p, 1) <> "" AndAlso _
                                Math.Abs(CheckBorderStation(CSng(gridP.TextMatrix(p, 1)), ROADS.Gmin)) > 0.01 Then
                                    For pidx = 0 To Polyline2DVertices.Count - 1
                                        If Math.Abs(gridP.get_TextMatrix(p, 1) - Polyline2DVertices(pidx).X) < 0.01 Then
                                            IsFound = True
                                            Exit For
                                        End If
                                    Next
                                    If Not IsFound And Polyline2DVertices.Count > cntRowNotEmpty Then
                                        ' Not found
                                        MsgBox(convertstring("Supports vertical shift of existing manhole only. Horizontally moved manhole will remain in place.", GP.lang), MsgBoxStyle.Information, AppVerName)
                                        Return False
                                    End If
                                End If
                            Next

                            'For labels
                            ' for first manhole, set it as 0
                            formerZ = Nothing
                            ' Finds the first row that has an elevation or a distance and
                            ' extrapolates an elevation at chainage 0 as its elevation minus its
                            ' distance times GP.Slope1; for example, 100 - 20 * 0.01 = 99.8. If
                            ' that row's chainage text is not exactly "0.00", a row carrying that
                            ' elevation is inserted above it, and the old row's distance is set to
                            ' its full chainage.
                            If gridP.Rows > 2 AndAlso gridP.TextMatrix(1, 3) <> "" Then
                                ' find first line
                                Dim j1 = 1
                                While gridP.TextMatrix(j1, 3) Is Nothing AndAlso gridP.get_TextMatrix(j1, 2) = ""
                                    j1 = j1 + 1
                                End While
                                formerZ = gridP.TextMatrix(j1, 3) - gridP.TextMatrix(j1, 2) * GP.Slope1
                                ' add a new line
                                If gridP.TextMatrix(j1, 1) <> "0.00" Then
                                    gridP.AddItem("", j1)
                                    gridP.TextMatrix(j1, 1) = "0.00"
                                    gridP.TextMatrix(j1 + 1, 2) = gridP.TextMatrix(j1 + 1, 1)
                                    gridP.TextMatrix(j1, 3) = formerZ
                                End If
                            End If

                            ' Found new coords 
                            nn = 1
                            ' Updates or inserts rows exactly as in the manholes case, but uses
                            ' columns 1 to 4 instead of 2, 3, 4 and 6.
                            For pidx = 0 To Polyline2DVertices.Count - 1
                                'Update station
                                dStn = CheckBorderStation(Polyline2DVertices(pidx).X, RangeTo)
                                'Update invert elevation
                                zGnd1 = Polyline2DVertices(pidx).Y / hfactor + range0
                                IndexNew = 0
                                For p = 1 To gridP.Rows - 2
                                    If Math.Abs(Extensions.ToSingle(gridP.get_TextMatrix(p, 1)) - dStn) < 0.01 Then
                                        gridP.set_TextMatrix(p, 1, dStn)
                                        If p <> 1 Then
                                            gridP.set_TextMatrix(p, 2, Extensions.ToSingle(gridP.get_TextMatrix(p, 1)) - Extensions.ToSingle(gridP.get_TextMatrix(p - 1, 1)))
                                        Else
                                            gridP.set_TextMatrix(p, 2, 0.0)
                                        End If
                                        gridP.set_TextMatrix(p, 3, zGnd1)
                                        zGnd = CalcGround(PipeId, dStn)
                                        gridP.set_TextMatrix(p, 4, zGnd - Extensions.ToSingle(gridP.get_TextMatrix(p, 3))) 'update depth
                                        Exit For
                                    ElseIf (dStn - Extensions.ToSingle(gridP.get_TextMatrix(p, 1))) > 0.01 And (Extensions.ToSingle(gridP.get_TextMatrix(p + 1, 1)) - dStn) > 0.01 Then
                                        IndexNew = p
                                        Exit For
                                    End If
                                Next
                                If IndexNew > 0 Then
                                    ' Add
                                    gridP.AddItem("", IndexNew + 1)
                                    gridP.set_TextMatrix(IndexNew + 1, 1, dStn) 'update manhole chainage
                                    ' The new row's distance is its chainage minus the chainage of
                                    ' row p, the row it was inserted after.
                                    gridP.set_TextMatrix(IndexNew + 1, 2, Extensions.ToSingle(gridP.get_TextMatrix(IndexNew + 1, 1)) - Extensions.ToSingle(gridP.get_TextMatrix(p, 1)))
                                    gridP.set_TextMatrix(IndexNew + 1, 3, zGnd1)
                                    zGnd = CalcGround(PipeId, dStn)
                                    gridP.set_TextMatrix(p + 1, 4, zGnd - Extensions.ToSingle(gridP.get_TextMatrix(p + 1, 3))) 'update depth
                                End If
                            Next
                        End If
                End Select
            Next

            ' After all entities are processed, selects row 1 column 4 through the last row and
            ' calls the grid's LeaveCell handler directly, as if the user had left a cell.
            gridP.row = 1
            gridP.col = 4
            gridP.RowSel = gridP.Rows - 1
            Select Case typePipe
                Case 1
                    listmanholes_LeaveCell(gridP, New EventArgs)
                Case 2
                    listdesign_LeaveCell(gridP, New EventArgs)
            End Select
            ' Reports the final row count, including the header row and any inserted rows.
            nry = gridP.Rows
        End If
        ' This call runs on every path that reaches here, including when AcadVersion is False.
        GetDropAndRadiusFromDBforExistStations(gridP, PipeId)
        gridP.col = 0
        SelectLine = flagModified
    End Function

End Class

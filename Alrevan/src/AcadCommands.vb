' Runs interactive CAD operations on one shared BackgroundWorker and sends their results back to
' the form that asked for them. Each Command method in AcadCommnadsMode packs its inputs into an
' AcadWorkerArgumentType and starts AcadBackgroundWorker only if it is idle. DoWork picks an
' AcadFunctions routine from operationType and returns an AcadWorkerReturnArgument. Progress
' reports go, by parentControl and then operationType, to form-specific update routines, including
' the Generic helpers in this module; completion calls the matching ModeBoxClose. The worker field
' stays Nothing until InitAcadBackgroundWorker creates it, and every command method and
' ResetAcadCommand dereference it. UpdateSelectModeGeneric separately turns a selected polyline
' into 1-based coordinate arrays and expands bulged segments into points.
Imports System.ComponentModel

Module AcadCommands
    ''' <summary>
    ''' Shared by every command: only one operation can run at a time, because each Command method
    ''' checks IsBusy and silently drops its request while a run is in progress.
    ''' </summary>
    Public AcadBackgroundWorker As BackgroundWorker
    ''' <summary>
    ''' Names the form or panel that started an operation; the ProgressChanged and
    ''' RunWorkerCompleted handlers branch on it first to choose which update and close routines
    ''' receive the result.
    ''' </summary>
    Public Enum ParentControlType
        topographyContours
        topographyPlanes
        topographyBreaklines
        topographyDesignCoordinates
        designContours
        designPlanes
        designPlanesSlope
        earthworksGeneral
        earthworksGrid
        generalCoordinatesFrame
        generalReservoir
        roadsHorizontal
        pipesHorizontal
        mainToolBarPick
        wallDimensionsPick
        roadExtractPick
    End Enum
    ''' <summary>
    ''' Selects the AcadFunctions routine that DoWork calls, and the inner branch in the progress
    ''' handler; acadMoveModeItemFocusedCoordinates has no DoWork case and appears only in progress
    ''' reports.
    ''' </summary>
    Public Enum AcadOperationType
        a14pickmode
        a14pickmodegrid
        a14pickpoint
        acadPickModeCoordinates
        acadLocateFreezeEraseModeCoordinates
        acadMoveModeCoordinates
        acadMoveModeItemFocusedCoordinates
        a14locatemode
        a14locatemodegrid
        a14locatemodeGridBreak
        a14selectmode
    End Enum
    ''' <summary>
    ''' Input handed to RunWorkerAsync as a boxed copy; array fields still point at the caller's
    ''' arrays, while scalar fields are copies taken when the command was issued.
    ''' </summary>
    Public Structure AcadWorkerArgumentType
        Friend operationType As AcadOperationType
        Friend parentControl As ParentControlType
        Friend coorListSelectedItemsCount As Int16
        ''' <summary>
        ''' First selected index of the caller's list box, or -1 when nothing is selected; filled
        ''' only by CommandPickMode and CommandLocateMode.
        ''' </summary>
        Friend coorListSelectedIndices0 As Int16
        Friend coorListItemsCount As Int16
        Friend x() As Double
        Friend y() As Double
        Friend h() As Single
        Friend point() As Double
        Friend names() As String
        Friend lastx As Double
        Friend lasty As Double
        Friend insertion As Int16
        Friend prompt1 As String
        Friend prompt2 As String
        Friend closePoly As Boolean
        Friend nonameFlag As Boolean
        ''' <summary>
        ''' For CommandLocateModeGridBreak this holds CShort of a Boolean, so True arrives as -1 and
        ''' False as 0.
        ''' </summary>
        Friend userFlag As Int16
        ''' <summary>
        ''' Declared as Object; CommandPickMode stores its String argument here, and DoWork forwards
        ''' it unchanged to a14pickmode.
        ''' </summary>
        Friend witchList As Object
        Friend selectedIndex As Int16
        Friend gpcode() As Int16
        Friend dataValue() As Object
        Friend sender As Int16
        Friend selectedMode As Int16
        Friend userInput As String
        Friend result As Boolean
    End Structure
    ''' <summary>
    ''' Carries results in two ways: AcadFunctions routines pass one through ReportProgress as
    ''' UserState, and DoWork builds one as e.Result for the completion handler; the progress
    ''' handler unboxes UserState as this type, so every report must carry one.
    ''' </summary>
    Public Structure AcadWorkerReturnArgument
        Friend parentControl As ParentControlType
        Friend operationType As AcadOperationType
        Friend pointName As String
        Friend selectedIndex As Integer
        Friend closePoly As Boolean
        Friend x() As Double
        Friend y() As Double
        Friend h() As Single
        Friend point() As Double
        Friend names() As String
        Friend lastx As Double
        Friend lasty As Double
        Friend updateBottom As Boolean
        Friend updateUp As Boolean
        Friend pn() As Double
        Friend userFlag As Int16
        Friend findPointIndex As Integer
        Friend pselection As Object
        Friend sender As Int16
        Friend selectedMode As Int16
        Friend modeBoxSelect As Int16
        Friend userInput As String
        Friend dx As Double
        Friend dy As Double
    End Structure
    ''' <summary>
    ''' Requires the worker to exist. CancelAsync only raises CancellationPending; the DoWork shown
    ''' here reads that flag once, before dispatching, so an operation already running inside
    ''' AcadFunctions ends only if that routine checks the flag itself.
    ''' </summary>
    Sub ResetAcadCommand()
        If AcadBackgroundWorker.IsBusy Then
            RestoreACADWindow(200)
            AcadBackgroundWorker.CancelAsync()
        End If
    End Sub
    ''' <summary>
    ''' Fills newx, newy and newh from index 1 with the vertices of the first selected entity, and
    ''' sets count to the number of points written. Coordinates are rounded to two decimals and
    ''' elevations are not. The loops end through the error trap rather than by bounds, so the kod1
    ''' and kod3 markers must be set correctly around each array access.
    ''' </summary>
    Sub UpdateSelectModeGeneric(pselection As Object, closepoly As Boolean, ByRef newx() As Double, ByRef newy() As Double, ByRef newh() As Single, ByRef count As Int16)
        Dim TsType As Int16
        Dim ts As Int16
        Dim pline As Object
        Dim j As Int16
        Dim index As Object
        Dim segIndex As Object
        Dim ri As Int16
        Dim inc As Int16
        Dim bulge_IP_radius As Single
        Dim bulge_IP_cx As Double
        Dim bulge_IP_cy As Double
        Dim bulge_IP_aperture As Double
        Dim bulge_IP_Perimeter As Double
        Dim bulge_IP_Area As Double
        Dim bulge_IP_vx As Double
        Dim bulge_IP_vy As Double
        Dim arcLength As Single
        Dim arcHeight As Single
        Dim arcAngle As Single
        Dim ca As Double
        Dim c2x As Double
        Dim c2y As Double
        Dim c4x As Double
        Dim c4y As Double
        Dim t1x As Double
        Dim t1y As Double
        Dim onarc_seglen As Double
        Dim loopStart As Object
        Dim loopEnd As Object
        Dim loopStep As Object
        Dim arcStep As Object
        Dim arcDialogShown As Boolean
        Dim join_i As Int16
        Dim join_dwgh() As Double
        Dim join_dapertura() As Double
        Dim join_x() As Double
        Dim join_y() As Double
        Dim StraightSegmentParameters As GeneralParameters.Parameters
        Dim kod1 As Int16
        ' kod3 stays 1 while extraction runs and is set to 0 after a normal finish; the trap only
        ' repairs or resumes while it is 1.
        Dim kod3 As Int16 = 1
        On Error GoTo TrapErr
        ' Loads the parameter set whose PlaneSegmentArcDelta sets the spacing of the points
        ' generated along arcs.
        generalParam.readparameters(StraightSegmentParameters)
        count = 0
        ' Entity kind comes from EntityName in this branch and from the numeric EntityType in the
        ' other; only the other branch reads bulges, so here arcs are reduced to their end
        ' vertices.
        If BricscadVersion Then
            If pselection.Item(0).EntityName = "AcDb3dPolyline" Then
                TsType = 2
                inc = 3
                'EXTRACT COORDINATE FROM PLINE CASE BRICSCAD
            ElseIf pselection.Item(0).EntityName = "AcDbPolyline" Then
                TsType = 24
                inc = 2
            End If
            pline = pselection.Item(0).coordinates
            ts = UBound(pline)
            ' Steps one vertex at a time through the flat coordinate array: 2 values per vertex
            ' for a 2D polyline, 3 for a 3D one.
            For j = 0 To ts Step inc
                Err.Clear()
                ' kod1 = 1 marks the phase where an out-of-range index means the output arrays are
                ' too small, so the trap grows them and retries.
                kod1 = 1
                count = count + 1
                newx(count) = 0
                newy(count) = 0
                newh(count) = 0
                ' kod1 = 2 marks the phase where an out-of-range index means pline is exhausted,
                ' so the trap jumps to the closing step instead of growing anything.
                kod1 = 2
                newx(count) = Math.Round(pline(j), 2)
                newy(count) = Math.Round(pline(j + 1), 2)
                Select Case TsType
                    Case Is = 22
                    Case Is = 2
                        newh(count) = pline(j + 2)
                End Select
            Next
            ' Brings count to one past the last vertex, the same state the other branch reaches
            ' when its read past the end of pline fails, so the closing step can treat both
            ' branches alike.
            count += 1
        Else
            'EXTRACT COORDINATE FROM PLINE CASE AUTOCAD
            TsType = pselection.Item(0).EntityType
            pline = pselection.Item(0).coordinates
            Select Case TsType
                Case Is = 24  '24=pline 2D with bulge else coord x,y sequence
                    inc = 2
                Case Is = 2 '2=pline 3D
                    inc = 3
                Case Is = 23 '23=old pline 3D
                    inc = 3
            End Select
            ' The bound 10000 is only a ceiling: with count already advanced, reading pline(j)
            ' past its end raises error 9 while kod1 = 2, and the trap resumes at OkNondefinito,
            ' which ends the loop.
            For j = 0 To 10000 Step inc
                index = CObj(0)
                join_i = 0
                join_x = Nothing
                join_y = Nothing
                Err.Clear()
                kod1 = 1
                count = count + 1
                ' Grows the outputs by one slot at a time whenever count passes their upper bound,
                ' so callers may pass arrays of any size.
                If UBound(newx) < count Then
                    ReDim Preserve newx(count)
                    ReDim Preserve newy(count)
                    ReDim Preserve newh(count)
                    ReDim Preserve join_dwgh(count)
                End If
                newx(count) = 0
                newy(count) = 0
                newh(count) = 0
                kod1 = 2
                newx(count) = Math.Round(pline(j), 2)
                newy(count) = Math.Round(pline(j + 1), 2)
                Select Case TsType
                    Case Is = 24
                    Case Is = 2
                        newh(count) = pline(j + 2)
                End Select
                On Error Resume Next
                ' j / inc converts the array offset to a vertex number, for example j = 4 with inc
                ' = 2 gives vertex 2. A failure here is ignored, and the slot keeps whatever value
                ' it already held.
                join_dwgh(count) = pselection.Item(0).GetBulge(j / inc)
                On Error GoTo TrapErr
                'CODE FOR JOIN PLINE COORDINATES LINE ARC LINE
                bulge_IP_aperture = join_dwgh(count)
                ' Any nonzero bulge marks an arc segment from this vertex to the next one; a zero
                ' bulge adds nothing beyond the vertex itself.
                If System.Math.Abs(bulge_IP_aperture) > 0 Then
                    ' The DPlanesArcSeg dialog opens at most once per call, on the first arc
                    ' found, with SegmentFrom set to 1 beforehand.
                    If Not arcDialogShown Then
                        AcadFunctions.SegmentFrom = 1
                        Dim FormCircularSegment = New DPlanesArcSeg
                        FormCircularSegment.ShowDialog()
                        arcDialogShown = True
                    End If
                    ' Picks the arc's far end: the next vertex while one follows, otherwise the
                    ' first vertex. For a 2D polyline with 4 vertices UBound is 7, so j = 4 gives
                    ' 4 < 6 and uses vertex 4, while j = 6 gives 6 < 6 false and wraps to vertex
                    ' 1.
                    If j < UBound(pline) - 1 Then
                        c2x = pline(j + inc)
                        c2y = pline(j + inc + 1)
                        c4x = newx(count)
                        c4y = newy(count)
                    Else
                        c2x = newx(1)
                        c2y = newy(1)
                        c4x = newx(count)
                        c4y = newy(count)
                    End If
                    ' bulge_IP fills bulge_IP_radius from the two endpoints and the bulge; that
                    ' radius is what arcsegment and onarc use next.
                    bulge_IP(c4x, c4y, c2x, c2y, bulge_IP_aperture, bulge_IP_cx, bulge_IP_cy, bulge_IP_radius, bulge_IP_vx, bulge_IP_vy, bulge_IP_Area, bulge_IP_Perimeter)
                    kod1 = 1
                    ' arcsegment supplies arcLength, which together with PlaneSegmentArcDelta
                    ' fixes how many points the loop below adds.
                    arcsegment(segIndex, c4x, c4y, c2x, c2y, bulge_IP_radius, arcLength, arcHeight, arcAngle, 0, 0)
                    generalParam.readparameters(StraightSegmentParameters)
                    ' The sign of the bulge chooses the loop direction, but both ranges give the
                    ' same number of steps. With arcLength 10 and delta 2 the loop runs 5 times,
                    ' over 8,6,4,2,0 or 0,2,4,6,8.
                    If bulge_IP_aperture > 0 Then
                        loopStart = arcLength - StraightSegmentParameters.PlaneSegmentArcDelta
                        loopEnd = 0
                        loopStep = -StraightSegmentParameters.PlaneSegmentArcDelta
                    Else
                        loopStart = 0
                        loopEnd = arcLength - StraightSegmentParameters.PlaneSegmentArcDelta
                        loopStep = StraightSegmentParameters.PlaneSegmentArcDelta
                    End If
                    ' arcStep only counts the iterations; the distance given to onarc is index,
                    ' which was reset to 0 for this vertex and rises by delta each pass, so with
                    ' delta 2 it takes the values 2, 4, 6, 8, 10.
                    For arcStep = loopStart To loopEnd Step loopStep
                        If bulge_IP_aperture < 0 Then
                            'anticlockwise starts from c4x and c4y
                            index += StraightSegmentParameters.PlaneSegmentArcDelta
                            ' Points for a negative bulge are computed from c4 toward c2 and are
                            ' appended straight after the current vertex.
                            onarc(c4x, c4y, c2x, c2y, bulge_IP_radius, index, t1x, t1y, onarc_seglen, ca)
                            count = count + 1
                            If UBound(newx) < count Then
                                ReDim Preserve newx(count)
                                ReDim Preserve newy(count)
                            End If
                            newx(count) = t1x
                            newy(count) = t1y
                        Else
                            'clockwise starts from c2x and c2y
                            index += StraightSegmentParameters.PlaneSegmentArcDelta
                            t1x = 0
                            t1y = 0
                            ' Points for a positive bulge are computed from c2, so they are
                            ' collected in join_x and join_y first rather than appended directly.
                            onarc(c2x, c2y, c4x, c4y, bulge_IP_radius, index, t1x, t1y, onarc_seglen, ca)
                            join_i += 1
                            ReDim Preserve join_x(join_i)
                            ReDim Preserve join_y(join_i)
                            join_x(join_i) = t1x
                            join_y(join_i) = t1y
                        End If
                    Next
                    ' Appends the collected points from last to first, which reverses the order in
                    ' which they were computed from c2.
                    If join_i > 0 Then
                        For ri = join_i To 1 Step -1
                            count = count + 1
                            If UBound(newx) < count Then
                                ReDim Preserve newx(count)
                                ReDim Preserve newy(count)
                                ReDim Preserve join_dwgh(count)
                            End If
                            newx(count) = join_x(ri)
                            newy(count) = join_y(ri)
                        Next ri
                    End If
                End If
            Next
        End If
' Reached with count one past the last point written, either from the end of the Bricscad loop or
' from the trap after a read ran off the end of pline.
OkNondefinito:
        kod1 = 1
        If closepoly Then
            ' Compares the last real point, at count - 1, with point 1. If they differ, the slot
            ' at count receives a copy of point 1 as the closing vertex; if they match, the
            ' surplus slot is dropped.
            If newx(count - 1) <> newx(1) Or newy(count - 1) <> newy(1) Then
                newx(count) = newx(1)
                newy(count) = newy(1)
                newh(count) = newh(1)
            Else
                count = count - 1
            End If
        Else
            ' For an open polyline the surplus slot is dropped; a 4-vertex line ends with count =
            ' 4.
            count = count - 1
        End If
        kod3 = 0
        kod1 = 0
        Exit Sub
' Handles only error 9 (index out of range) and error 91 (object not set). Any other error number
' falls through the Select and leaves the sub with count as it stood at the failure.
TrapErr:
        Select Case Err.Number
            Case 9, 91 'Array dinamico gestione errore
                ' Once kod3 is 0 the extraction has already finished, so a late error simply
                ' exits.
                If kod3 <> 1 Then Exit Sub
                Select Case kod1
                    Case Is = 1
                        ' Grows every working array to j + 10 entries, then Resume re-executes the
                        ' statement that failed.
                        ReDim Preserve newx(j + 10)
                        ReDim Preserve newy(j + 10)
                        ReDim Preserve newh(j + 10)
                        ReDim Preserve join_dwgh(j + 10)
                        ReDim Preserve join_dapertura(j + 10)
                        Resume
                    Case Is = 2
                        ' Treats the failed read as the end of the vertex data and goes on to the
                        ' closing step.
                        Resume OkNondefinito
                End Select
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Progress handler for locate, freeze or erase on a coordinates list: the surface form applies
    ''' the mode to the picked points in pnset, and when modeBoxSelect is 4 the same points are also
    ''' passed to EraseBreaklines. Any exception is swallowed.
    ''' </summary>
    Sub UpdateLocateFreezeEraseModeCoordinatesGeneric(sender As Int16, selectedMode As Int16,
                                                      modeBoxSelect As Int16, pnset() As Double, userInput As String)
        Dim layerName As String
        Dim lastCoordinateSystem As Object
        Dim oldLayer As Object
        Dim cutresult As Object
        Dim layarr(0) As Int16
        Dim objarr(0) As Object
        Dim cutoentset As Object
        Dim oldNameLayer As Object
        Dim pointsView As ListView
        Dim points As List(Of MyTopo.TDpoints)
        Dim ii As Integer, jj As Integer
        Try
            MODULE11.surfaceFrm.UpdateLocateFreezeEraseMode(selectedMode, modeBoxSelect, pnset, userInput)
            If modeBoxSelect = 4 Then TopographyGeometry.EraseBreaklines(pnset, sender, userInput)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Forwards the focused list index to the surface form so that it can update its move actions.
    ''' </summary>
    Sub UpdateMoveModeItemFocusedCoordinatesGeneric(sender As Int16, selectedIndex As Int16)
        Call MODULE11.surfaceFrm.UpdateMoveActionItems(selectedIndex)
    End Sub
    ''' <summary>
    ''' Shifts points by dx and dy and redraws them. With selectedMode 0 it tests every point
    ''' against pselection; with any other value it moves only the point at selectedIndex. sender 0
    ''' works on Tpontslist and 1 on Dpontslist. With any other sender targetList stays Nothing, so
    ''' its first use throws and the Catch ends the method without a message.
    ''' </summary>
    Sub UpdateMoveModeCoordinatesGeneric(sender As Int16, selectedMode As Int16, selectedIndex As Integer,
                                         pselection As Object, dx As Double, dy As Double, userInput As String)
        Dim fi As Single
        Dim oldlayer As Object
        Dim p1() As Double = New Double(2) {}
        Dim p2() As Double = New Double(2) {}
        Dim p3() As Double = New Double(2) {}
        Dim p4() As Double = New Double(2) {}
        Dim ssetc As Object
        Dim tt As Object
        Dim name As String = String.Empty
        Dim targetList As List(Of MyTopo.TDpoints)
        Try
            Select Case sender
                Case Is = 0
                    ' Sets the cil entry for the point-names layer that matches the list being
                    ' edited: Topopointsnames for sender 0, Designpointsnames for sender 1.
                    MODULE11.cil(MODULE11.LayersName("Topopointsnames")) = True
                    targetList = MyTopo.Tpontslist
                Case Is = 1
                    MODULE11.cil(MODULE11.LayersName("Designpointsnames")) = True
                    targetList = MyTopo.Dpontslist
            End Select
            MODULE11.surfaceFrm.ClearSelectedItems()
            If selectedMode = 0 Then
                Dim moltiplicatore As Single
                For index As Integer = 0 To targetList.Count - 1
                    ' A negative GetAsyncKeyState value means Escape is held down; the scan stops
                    ' at once and leaves the points already moved in their new place.
                    If GetAsyncKeyState(Keys.Escape) < 0 Then
                        somefunc.printstatus("", 0)
                        Exit Sub
                    End If
                    ' CoorFindFromList loads findx, findY, findh and findn for this point; every
                    ' later step reads those shared values.
                    CoorFindFromList(targetList.Item(index))
                    ' A point is processed only when neither findx nor findY equals -5000.555.
                    If findx <> -5000.555 And findY <> -5000.555 Then
                        ' Compared case-insensitively: "O" moves the points for which SelectPoint
                        ' returns True; any other input moves the points for which it returns
                        ' False.
                        Select Case UCase(userInput)
                            Case Is = "O"
                                If AcadFunctions.SelectPoint(findx, findY, pselection) Then
                                    findx += dx
                                    findY += dy
                                    ' An elevation of -5000 is stored as -999 in the lists; any
                                    ' other value is converted to text and back into the Single
                                    ' fi.
                                    If findh = -5000 Then
                                        fi = -999
                                    Else
                                        fi = Str(findh).Trim
                                    End If
                                    MODULE11.surfaceFrm.UpdatePointsListAndCoorList(index, findn, findx, findY, fi, "")
                                    If BricscadVersion Then
                                        oldlayer = icadDoc.activelayer
                                        moltiplicatore = 0.6
                                        p1(0) = findx - moltiplicatore
                                        p1(1) = findY
                                        p2(0) = findx + moltiplicatore
                                        p2(1) = findY
                                        p3(0) = findx
                                        p3(1) = findY + moltiplicatore
                                        p4(0) = findx
                                        p4(1) = findY - moltiplicatore
                                        ssetc = icadDoc.ModelSpace.AddLine(p1, p2)
                                        ssetc = icadDoc.ModelSpace.AddLine(p3, p4)
                                        icadDoc.Regen(0S)
                                        icadDoc.activelayer = oldlayer
                                    Else
                                        'autocad
                                        oldlayer = acadapp.ActiveDocument.activelayer
                                        moltiplicatore = 0.6
                                        p1(0) = findx - moltiplicatore
                                        p1(1) = findY
                                        p2(0) = findx + moltiplicatore
                                        p2(1) = findY
                                        p3(0) = findx
                                        p3(1) = findY + moltiplicatore
                                        p4(0) = findx
                                        p4(1) = findY - moltiplicatore
                                        tt = acadapp.ActiveDocument.ModelSpace.AddLine(p1, p2)
                                        tt = acadapp.ActiveDocument.ModelSpace.AddLine(p3, p4)
                                        Ew.CtlAutoCAD1.SetActiveLayer(oldlayer.name, oldlayer.color)
                                    End If
                                End If
                            Case Else
                                If Not AcadFunctions.SelectPoint(findx, findY, pselection) Then
                                    findx += dx
                                    findY += dy
                                    ' Same elevation rule as the "O" branch, except that findh is
                                    ' assigned directly without a round trip through text.
                                    If findh = -5000 Then
                                        fi = -999
                                    Else
                                        fi = findh
                                    End If
                                    MODULE11.surfaceFrm.UpdatePointsListAndCoorList(index, findn, findx, findY, fi, "")
                                    If BricscadVersion Then
                                        oldlayer = icadDoc.activelayer
                                        moltiplicatore = 0.6
                                        p1(0) = findx - moltiplicatore
                                        p1(1) = findY
                                        p2(0) = findx + moltiplicatore
                                        p2(1) = findY
                                        p3(0) = findx
                                        p3(1) = findY + moltiplicatore
                                        p4(0) = findx
                                        p4(1) = findY - moltiplicatore
                                        ssetc = icadDoc.ModelSpace.AddLine(p1, p2)
                                        ssetc = icadDoc.ModelSpace.AddLine(p3, p4)
                                        icadDoc.Regen(0S)
                                        icadDoc.activelayer = oldlayer
                                    Else
                                        oldlayer = acadapp.ActiveDocument.activelayer
                                        moltiplicatore = 0.6
                                        p1(0) = findx - moltiplicatore
                                        p1(1) = findY
                                        p2(0) = findx + moltiplicatore
                                        p2(1) = findY
                                        p3(0) = findx
                                        p3(1) = findY + moltiplicatore
                                        p4(0) = findx
                                        p4(1) = findY - moltiplicatore
                                        tt = acadapp.ActiveDocument.ModelSpace.AddLine(p1, p2)
                                        tt = acadapp.ActiveDocument.ModelSpace.AddLine(p3, p4)
                                        Ew.CtlAutoCAD1.SetActiveLayer(oldlayer.name, oldlayer.color)
                                    End If
                                End If
                        End Select
                    End If
                Next
            Else 'selectedmode=1 only selected
                ' Moves only the point at selectedIndex, without the selection test and without
                ' drawing a marker.
                CoorFindFromList(targetList.Item(selectedIndex))
                MODULE11.surfaceFrm.ClearSelectedItems()
                findx += dx
                findY += dy
                ' Tests the elevation through its text form; "-5000" maps to -999 just as in the
                ' scan above.
                If CStr(findh) = "-5000" Then
                    fi = -999
                Else
                    fi = findh
                End If
                ' Design points (sender 1) also move the manhole of the same name, and update the
                ' current pipe's manhole list unless dosntload reports "pipes_horizontala".
                If sender = 1 Then
                    UpdateManholeCoordinate(findn, findx, findY)
                    If Not dosntload("pipes_horizontala") Then Call UpdateCurrentPipeManhole(Pipes_horizontal.listmanholes, findn, findx, findY)
                End If
                MODULE11.surfaceFrm.UpdatePointsListAndCoorList(selectedIndex, findn, findx, findY, fi, "")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Completion step for the coordinates panel: putting the mode box back to index 0 leaves the
    ''' pick, locate, freeze, erase or move mode.
    ''' </summary>
    Sub PickLocateFreezeEraseMoveModeBoxClose()
        MODULE11.surfaceFrm.ModeBox.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' point holds x, y and elevation in elements 0 to 2. An elevation of -5000 becomes an empty
    ''' string before ToSingle, and any other value becomes its text. The new row is added to the
    ''' surface form's list.
    ''' </summary>
    Sub UpdatePickModeCoordinatesGeneric(sender As Int16, pointName As String, point As Double())
        Try
            Dim x = point(0)
            Dim y = point(1)
            Dim n As Single = point(2)
            Dim h As String
            If n = -5000 Then
                h = ""
            Else
                h = n
            End If
            Select Case sender
                Case Is = 0
                    MODULE11.cil(MODULE11.LayersName("Topopointsnames")) = True
                Case Is = 1
                    MODULE11.cil(MODULE11.LayersName("Designpointsnames")) = True
            End Select
            MODULE11.surfaceFrm.AddRowToList(pointName, x, y, h.ToSingle(), "")
        Catch ex As Exception
        End Try
    End Sub
    Public Class AcadCommnadsMode
        ''' <summary>
        ''' Creates the shared worker on the first call only, with progress reporting and
        ''' cancellation enabled. AddHandler runs on every call, even when the worker already
        ''' existed, so each call adds one more subscription per event.
        ''' </summary>
        Shared Sub InitAcadBackgroundWorker()
            If IsNothing(AcadBackgroundWorker) Then
                AcadBackgroundWorker = New BackgroundWorker
            End If
            With AcadBackgroundWorker
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True
            End With
            AddHandler AcadBackgroundWorker.DoWork, AddressOf AcadBackgroundWorker_DoWork
            AddHandler AcadBackgroundWorker.ProgressChanged, AddressOf AcadBackgroundWorker_ProgressChanged
            AddHandler AcadBackgroundWorker.RunWorkerCompleted, AddressOf AcadBackgroundWorker_RunWorkerCompleted
        End Sub
        ''' <summary>
        ''' Runs on the worker thread. It checks for cancellation once, calls one AcadFunctions
        ''' routine that matches operationType, and returns a summary. If it exits after setting
        ''' e.Cancel, e.Result is never assigned; reading Result on a cancelled run throws, and the
        ''' completion handler's Try absorbs that.
        ''' </summary>
        Private Shared Sub AcadBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
            Dim acadWorkerArg As AcadWorkerArgumentType
            Dim acadWorkerReturnArg As New AcadWorkerReturnArgument
            acadWorkerArg = CType(e.Argument, AcadWorkerArgumentType)
            ' Only a cancel requested before the worker thread reaches this point skips the
            ' operation; after this line the flag is not checked again here.
            If AcadBackgroundWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            Select Case acadWorkerArg.operationType
                Case Is = AcadOperationType.a14pickmode
                        AcadFunctions.a14pickmode(acadWorkerArg.parentControl, acadWorkerArg.coorListSelectedItemsCount, acadWorkerArg.coorListSelectedIndices0, acadWorkerArg.coorListItemsCount, acadWorkerArg.x,
                                             acadWorkerArg.y, acadWorkerArg.h, acadWorkerArg.names, acadWorkerArg.lastx, acadWorkerArg.lasty,
                                             acadWorkerArg.prompt1, acadWorkerArg.prompt2, acadWorkerArg.closePoly, acadWorkerArg.nonameFlag, acadWorkerArg.witchList, 0)
                Case Is = AcadOperationType.a14pickmodegrid
                        AcadFunctions.a14pickmodegrid(acadWorkerArg.parentControl, acadWorkerArg.lastx, acadWorkerArg.lasty, acadWorkerArg.prompt1, acadWorkerArg.prompt2,
                                                acadWorkerArg.closePoly, acadWorkerArg.nonameFlag, acadWorkerArg.userFlag)
                Case Is = AcadOperationType.a14pickpoint
                        ' The result field is passed in here, but it is not copied into the return
                        ' argument below.
                        AcadFunctions.AcadPickPoint(acadWorkerArg.parentControl, acadWorkerArg.prompt1, acadWorkerArg.result)
                Case Is = AcadOperationType.a14locatemode
                        AcadFunctions.a14locatemode(acadWorkerArg.parentControl, acadWorkerArg.coorListSelectedItemsCount, acadWorkerArg.coorListSelectedIndices0, acadWorkerArg.coorListItemsCount, acadWorkerArg.x,
                                                acadWorkerArg.y, acadWorkerArg.h, acadWorkerArg.names, acadWorkerArg.lastx, acadWorkerArg.lasty, acadWorkerArg.closePoly,
                                                acadWorkerArg.prompt1, acadWorkerArg.prompt2, acadWorkerArg.nonameFlag)
                Case Is = AcadOperationType.a14locatemodegrid
                        AcadFunctions.a14locatemodegrid(acadWorkerArg.parentControl, acadWorkerArg.lastx, acadWorkerArg.lasty, acadWorkerArg.prompt1,
                                                acadWorkerArg.prompt2, acadWorkerArg.userFlag)
                Case Is = AcadOperationType.a14locatemodeGridBreak
                        AcadFunctions.a14locatemodeGridBreak(acadWorkerArg.parentControl, acadWorkerArg.selectedIndex, acadWorkerArg.lastx, acadWorkerArg.lasty, acadWorkerArg.closePoly,
                                                acadWorkerArg.prompt1, acadWorkerArg.prompt2, acadWorkerArg.userFlag)
                Case Is = AcadOperationType.a14selectmode
                        AcadFunctions.a14selectmode(acadWorkerArg.parentControl, acadWorkerArg.closePoly, acadWorkerArg.gpcode, acadWorkerArg.dataValue)
                Case AcadOperationType.acadPickModeCoordinates
                    AcadFunctions.AcadPickModeCoordinates(acadWorkerArg.parentControl, acadWorkerArg.sender)
                Case AcadOperationType.acadLocateFreezeEraseModeCoordinates
                    AcadFunctions.AcadLocateFreezeEraseModeCoordinates(acadWorkerArg.parentControl, acadWorkerArg.sender, acadWorkerArg.selectedMode)
                Case AcadOperationType.acadMoveModeCoordinates
                    AcadFunctions.AcadMoveModeCoordinates(acadWorkerArg.parentControl, acadWorkerArg.sender, acadWorkerArg.selectedMode)
            End Select
            ' Copies x, y, lastx, lasty, names, userFlag, closePoly, sender and the two type
            ' fields after the call, so whatever the called routine leaves in acadWorkerArg
            ' reaches RunWorkerCompleted. No other field is carried over.
            acadWorkerReturnArg.parentControl = acadWorkerArg.parentControl
            acadWorkerReturnArg.operationType = acadWorkerArg.operationType
            acadWorkerReturnArg.closePoly = acadWorkerArg.closePoly
            acadWorkerReturnArg.x = acadWorkerArg.x
            acadWorkerReturnArg.y = acadWorkerArg.y
            acadWorkerReturnArg.lastx = acadWorkerArg.lastx
            acadWorkerReturnArg.lasty = acadWorkerArg.lasty
            acadWorkerReturnArg.sender = acadWorkerArg.sender
            acadWorkerReturnArg.names = acadWorkerArg.names
            acadWorkerReturnArg.userFlag = acadWorkerArg.userFlag
            e.Result = acadWorkerReturnArg
        End Sub
        ''' <summary>
        ''' Routes each intermediate report by the form that started the operation and then by
        ''' operation type. designPlanesSlope, generalReservoir, roadExtractPick and
        ''' wallDimensionsPick ignore operationType, and topographyPlanes does nothing. Exceptions
        ''' from any update routine are swallowed, so a failed update leaves the operation running.
        ''' </summary>
        Public Shared Sub AcadBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
            Dim cmdReturnArg As AcadWorkerReturnArgument = e.UserState
            Try
                Select Case cmdReturnArg.parentControl
                    Case Is = ParentControlType.mainToolBarPick
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickpoint
                                    Ew.UpdatePickPointMode(cmdReturnArg.pn)
                        End Select
                    Case Is = ParentControlType.topographyContours
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                                    Tcontours.UpadatePickMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex)
                            Case Is = AcadOperationType.a14locatemode
                                    Tcontours.UpadateLocateMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex, cmdReturnArg.findPointIndex)
                            Case Is = AcadOperationType.a14selectmode
                                    Tcontours.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.topographyPlanes
                    Case Is = ParentControlType.topographyBreaklines
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14locatemodeGridBreak
                                    Tbreakline.UpdateLocateModeGridBreak(cmdReturnArg.selectedIndex, cmdReturnArg.pointName, cmdReturnArg.pn)
                        End Select
                    Case Is = ParentControlType.topographyDesignCoordinates
                        Select Case cmdReturnArg.operationType
                            ' Pick, locate and move reports for the coordinates panel go to the
                            ' Generic helpers in this module, with sender choosing between
                            ' topography and design points.
                            Case AcadOperationType.acadPickModeCoordinates
                                AcadCommands.UpdatePickModeCoordinatesGeneric(cmdReturnArg.sender, cmdReturnArg.pointName, cmdReturnArg.point)
                            Case AcadOperationType.acadLocateFreezeEraseModeCoordinates
                                AcadCommands.UpdateLocateFreezeEraseModeCoordinatesGeneric(cmdReturnArg.sender, cmdReturnArg.selectedMode, cmdReturnArg.modeBoxSelect, cmdReturnArg.pn, cmdReturnArg.userInput)
                            Case AcadOperationType.acadMoveModeItemFocusedCoordinates
                                AcadCommands.UpdateMoveModeItemFocusedCoordinatesGeneric(cmdReturnArg.sender, cmdReturnArg.selectedIndex)
                            Case AcadOperationType.acadMoveModeCoordinates
                                AcadCommands.UpdateMoveModeCoordinatesGeneric(cmdReturnArg.sender, cmdReturnArg.selectedMode,
                                                                         cmdReturnArg.selectedIndex, cmdReturnArg.pselection, cmdReturnArg.dx, cmdReturnArg.dy, cmdReturnArg.userInput)
                        End Select
                    Case Is = ParentControlType.designContours
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                                    DContours.UpadatePickMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex)
                            Case Is = AcadOperationType.a14locatemode
                                    DContours.UpadateLocateMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex, cmdReturnArg.findPointIndex)
                            Case Is = AcadOperationType.a14selectmode
                                    DContours.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.designPlanes
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                                dplanes.UpdatePickMode(cmdReturnArg.updateUp, cmdReturnArg.updateBottom, cmdReturnArg.x, cmdReturnArg.y, cmdReturnArg.pointName, cmdReturnArg.selectedIndex, cmdReturnArg.findPointIndex)
                            Case Is = AcadOperationType.a14locatemode
                                dplanes.UpdateLocateMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex, cmdReturnArg.findPointIndex)
                            Case Is = AcadOperationType.a14selectmode
                                dplanes.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.designPlanesSlope
                        DplanesSlope.UpdateLocateMode(cmdReturnArg.pointName, cmdReturnArg.selectedIndex, cmdReturnArg.findPointIndex)
                    Case Is = ParentControlType.earthworksGeneral
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                                    ' Adds the reported point name to Ewgen's list directly and
                                    ' selects the reported index; no update routine is called.
                                    Ewgen.Coorlist.Items.Add(cmdReturnArg.pointName)
                                    Ewgen.Coorlist.SelectedIndex = cmdReturnArg.selectedIndex
                            Case Is = AcadOperationType.a14selectmode
                                    Ewgen.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.earthworksGrid
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14selectmode
                                    Ewgrid.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.generalCoordinatesFrame
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14selectmode
                                    Bordcora.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                        End Select
                    Case Is = ParentControlType.generalReservoir
                            Capa.UpdateSelectMode(cmdReturnArg.pselection, cmdReturnArg.closePoly)
                    Case Is = ParentControlType.roadsHorizontal
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmodegrid
                                    ' Both grid modes share one routine; the last argument is True
                                    ' for pick and False for locate.
                                    center.UpdatePickLocateModeGrid(cmdReturnArg.userFlag, cmdReturnArg.pointName, cmdReturnArg.pn, True)
                            Case Is = AcadOperationType.a14locatemodegrid
                                    center.UpdatePickLocateModeGrid(cmdReturnArg.userFlag, cmdReturnArg.pointName, cmdReturnArg.pn, False)
                        End Select
                    Case Is = ParentControlType.roadExtractPick
                            RoadSection.UpdatePickPointMode(cmdReturnArg.pn)
                    Case Is = ParentControlType.wallDimensionsPick
                            Dimensions_frm.UpdatePickPointMode(cmdReturnArg.pn)
                    Case Is = ParentControlType.pipesHorizontal
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmodegrid
                                    Pipes_horizontal.UpdatePickLocateModeGrid(cmdReturnArg.userFlag, cmdReturnArg.pointName, cmdReturnArg.pn, True)
                            Case Is = AcadOperationType.a14locatemodegrid
                                    Pipes_horizontal.UpdatePickLocateModeGrid(cmdReturnArg.userFlag, cmdReturnArg.pointName, cmdReturnArg.pn, False)
                        End Select
                End Select

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Runs once the operation ends and calls the matching ModeBoxClose routine so that the
        ''' originating form leaves its interactive mode. earthworksGrid and topographyPlanes do
        ''' nothing, earthworksGeneral closes only after a14pickmode, and roadsHorizontal only after
        ''' the two grid modes. A cancelled run throws when Result is read, and the Catch absorbs
        ''' it.
        ''' </summary>
        Private Shared Sub AcadBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
            Try
                Dim cmdReturnArg As AcadWorkerReturnArgument = CType(e.Result, AcadWorkerReturnArgument)
                Select Case cmdReturnArg.parentControl
                    Case Is = ParentControlType.topographyContours
                            Tcontours.ModeBoxClose(cmdReturnArg.closePoly, cmdReturnArg.x, cmdReturnArg.y, cmdReturnArg.lastx, cmdReturnArg.lasty)
                    Case Is = ParentControlType.topographyDesignCoordinates
                            AcadCommands.PickLocateFreezeEraseMoveModeBoxClose()
                    Case Is = ParentControlType.topographyPlanes
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                        End Select
                    Case Is = ParentControlType.topographyBreaklines
                            Tbreakline.ModeBoxClose()
                    Case Is = ParentControlType.designContours
                            DContours.ModeBoxClose(cmdReturnArg.closePoly, cmdReturnArg.x, cmdReturnArg.y, cmdReturnArg.lastx, cmdReturnArg.lasty)
                    Case Is = ParentControlType.designPlanes
                            dplanes.ModeBoxClose(cmdReturnArg.closePoly, cmdReturnArg.lastx, cmdReturnArg.lasty)
                    Case Is = ParentControlType.designPlanesSlope
                            DplanesSlope.ModeBoxClose()
                    Case Is = ParentControlType.earthworksGeneral
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmode
                                    Ewgen.ModeBoxClose(cmdReturnArg.closePoly, cmdReturnArg.names, cmdReturnArg.x, cmdReturnArg.y, cmdReturnArg.lastx, cmdReturnArg.lasty)
                        End Select
                    Case Is = ParentControlType.earthworksGrid
                    Case Is = ParentControlType.roadsHorizontal
                        Select Case cmdReturnArg.operationType
                            Case Is = AcadOperationType.a14pickmodegrid, AcadOperationType.a14locatemodegrid
                                    center.ModeBoxClose(cmdReturnArg.userFlag)
                        End Select
                    Case Is = ParentControlType.roadExtractPick
                            RoadSection.ModeBoxClose()
                    Case Is = ParentControlType.wallDimensionsPick
                            Dimensions_frm.ModeBoxClose()
                    Case Is = ParentControlType.pipesHorizontal
                            Pipes_horizontal.ModeBoxClose(cmdReturnArg.userFlag)
                End Select
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Records the list box's selected count, first selected index (or -1) and item count as
        ''' plain numbers before the worker starts, so the worker receives no control. These go into
        ''' Int16 fields, so a list with more than 32767 items throws here and the Try absorbs it.
        ''' If the worker is busy, nothing starts and there is no report.
        ''' </summary>
        Public Shared Sub CommandPickMode(parentControl As ParentControlType, Coorlist As ListBox, x() As Double, y() As Double, h() As Single, names() As String,
                                        lastx As Double, lasty As Double, prompt1 As String, prompt2 As String, closePoly As Boolean, nonameFlag As Boolean, witchList As String)
            Dim acadWorkerArg As AcadWorkerArgumentType
            Try
                acadWorkerArg.operationType = AcadOperationType.a14pickmode
                acadWorkerArg.parentControl = parentControl
                acadWorkerArg.x = x
                acadWorkerArg.y = y
                acadWorkerArg.h = h
                acadWorkerArg.names = names
                acadWorkerArg.lastx = lastx
                acadWorkerArg.lasty = lasty
                acadWorkerArg.prompt1 = prompt1
                acadWorkerArg.prompt2 = prompt2
                acadWorkerArg.closePoly = closePoly
                acadWorkerArg.nonameFlag = nonameFlag
                acadWorkerArg.witchList = witchList
                acadWorkerArg.coorListSelectedItemsCount = Coorlist.SelectedItems.Count
                If acadWorkerArg.coorListSelectedItemsCount > 0 Then
                    acadWorkerArg.coorListSelectedIndices0 = Coorlist.SelectedIndices(0)
                Else
                    acadWorkerArg.coorListSelectedIndices0 = -1
                End If
                acadWorkerArg.coorListItemsCount = Coorlist.Items.Count
                ' SetUnused runs before the busy check, so it runs even when the request is then
                ' dropped.
                Call SetUnused()
                If Not AcadBackgroundWorker.IsBusy Then
                    AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Stores Insertion in the argument, but DoWork passes only lastx, lasty, the prompts,
        ''' closePoly, nonameFlag and userFlag to a14pickmodegrid.
        ''' </summary>
        Public Shared Sub CommandPickModeGrid(parentControl As ParentControlType, lastx As Double, lasty As Double, Insertion As Int16, prompt1 As String, prompt2 As String, closePoly As Boolean, nonameFlag As Boolean, userFlag As Int16)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14pickmodegrid
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.lastx = lastx
            acadWorkerArg.lasty = lasty
            acadWorkerArg.insertion = Insertion
            acadWorkerArg.prompt1 = prompt1
            acadWorkerArg.prompt2 = prompt2
            acadWorkerArg.closePoly = closePoly
            acadWorkerArg.nonameFlag = nonameFlag
            acadWorkerArg.userFlag = userFlag
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        ''' <summary>
        ''' Asks for a single point; the answer comes back through a progress report
        ''' (mainToolBarPick goes to Ew.UpdatePickPointMode), and the completion handler has no
        ''' branch for that parent.
        ''' </summary>
        Public Shared Sub CommandPickPoint(parentControl As ParentControlType, prompt1 As String)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14pickpoint
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.prompt1 = prompt1
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        ''' <summary>
        ''' Same list snapshot as CommandPickMode, but without a Try, so a conversion failure on the
        ''' Int16 counts propagates to the caller. TDFlag is stored in nonameFlag.
        ''' </summary>
        Public Shared Sub CommandLocateMode(parentControl As ParentControlType, Coorlist As ListBox, x() As Double, y() As Double, h() As Single, names() As String, lastx As Double,
                                            lasty As Double, closePoly As Boolean, prompt1 As String, prompt2 As String, TDFlag As Boolean)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14locatemode
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.x = x
            acadWorkerArg.y = y
            acadWorkerArg.h = h
            acadWorkerArg.names = names
            acadWorkerArg.lastx = lastx
            acadWorkerArg.lasty = lasty
            acadWorkerArg.prompt1 = prompt1
            acadWorkerArg.prompt2 = prompt2
            acadWorkerArg.closePoly = closePoly
            acadWorkerArg.nonameFlag = TDFlag
            acadWorkerArg.coorListSelectedItemsCount = Coorlist.SelectedItems.Count
            If acadWorkerArg.coorListSelectedItemsCount > 0 Then
                acadWorkerArg.coorListSelectedIndices0 = Coorlist.SelectedIndices(0)
            Else
                acadWorkerArg.coorListSelectedIndices0 = -1
            End If
            acadWorkerArg.coorListItemsCount = Coorlist.Items.Count
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        ''' <summary>
        ''' As in CommandPickModeGrid, Insertion is stored but not forwarded by DoWork.
        ''' </summary>
        Public Shared Sub CommandLocateModeGrid(parentControl As ParentControlType, lastx As Double, lasty As Double,
                                                Insertion As Int16, prompt1 As String, prompt2 As String, userFlag As Int16)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14locatemodegrid
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.lastx = lastx
            acadWorkerArg.lasty = lasty
            acadWorkerArg.insertion = Insertion
            acadWorkerArg.prompt1 = prompt1
            acadWorkerArg.prompt2 = prompt2
            acadWorkerArg.userFlag = userFlag
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        ''' <summary>
        ''' The Boolean TDFlag is carried in userFlag through CShort, giving -1 for True and 0 for
        ''' False; indx travels as selectedIndex.
        ''' </summary>
        Public Shared Sub CommandLocateModeGridBreak(parentControl As ParentControlType, indx As Int16, lastx As Double, lasty As Double, closepoly As Boolean, prompt1 As String, prompt2 As String, TDFlag As Boolean)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14locatemodeGridBreak
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.lastx = lastx
            acadWorkerArg.lasty = lasty
            acadWorkerArg.closePoly = closepoly
            acadWorkerArg.prompt1 = prompt1
            acadWorkerArg.prompt2 = prompt2
            acadWorkerArg.selectedIndex = indx
            acadWorkerArg.userFlag = CShort(TDFlag)
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub

        ''' <summary>
        ''' Only closePoly, gpcode and dataValue reach a14selectmode. X, Y, lastx and lasty return
        ''' only through the copy at the end of DoWork; h is stored and not read again. The selected
        ''' entity arrives through progress reports as pselection.
        ''' </summary>
        Public Shared Sub CommandSelectMode(parentControl As ParentControlType, X() As Double, Y() As Double, h() As Single, lastx As Double, lasty As Double, closepoly As Boolean, gpcode() As Int16, dataValue() As Object)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.a14selectmode
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.x = X
            acadWorkerArg.y = Y
            acadWorkerArg.h = h
            acadWorkerArg.lastx = lastx
            acadWorkerArg.lasty = lasty
            acadWorkerArg.closePoly = closepoly
            acadWorkerArg.gpcode = gpcode
            acadWorkerArg.dataValue = dataValue
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub

        ''' <summary>
        ''' sender is passed through DoWork and returns in the progress reports, where it picks the
        ''' topography or design point list.
        ''' </summary>
        Public Shared Sub CommandPickModeCoordinates(parentControl As ParentControlType, sender As Int16)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.acadPickModeCoordinates
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.sender = sender
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub


        ''' <summary>
        ''' selectedMode travels to AcadLocateFreezeEraseModeCoordinates; the progress reports echo
        ''' it back to UpdateLocateFreezeEraseModeCoordinatesGeneric together with modeBoxSelect and
        ''' the picked points.
        ''' </summary>
        Public Shared Sub CommandAcadLocateFreezeEraseModeCoordinates(parentControl As ParentControlType, sender As Int16, selectedMode As Int16)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.acadLocateFreezeEraseModeCoordinates
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.sender = sender
            acadWorkerArg.selectedMode = selectedMode
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        ''' <summary>
        ''' selectedMode is not set here, so the worker passes the field's default of 0 to
        ''' AcadMoveModeCoordinates.
        ''' </summary>
        Public Shared Sub CommandAcadMoveModeCoordinates(parentControl As ParentControlType, sender As Int16)
            Dim acadWorkerArg As AcadWorkerArgumentType
            acadWorkerArg.operationType = AcadOperationType.acadMoveModeCoordinates
            acadWorkerArg.parentControl = parentControl
            acadWorkerArg.sender = sender
            Call SetUnused()
            If Not AcadBackgroundWorker.IsBusy Then
                AcadBackgroundWorker.RunWorkerAsync(acadWorkerArg)
            End If
        End Sub
        End Class
End Module

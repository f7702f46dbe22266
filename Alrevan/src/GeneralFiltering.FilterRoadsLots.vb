' Turns a CAD selection of polylines into closed lot boundaries held in the shared FilteredLots
' array, then lists their ids in the RoadsLots.Planeslist list box. Filter_Roads_Lots_Polyline
' decides whether to replace or extend the list, and for each matching entity hands its raw
' coordinates to AddRoadsLots with a mode that tells it how the coordinates are laid out.
' AddRoadsLots fills 1-based BorderCoord arrays, closes each ring on its first point and reverses
' the ring when the first three points give a negative dalfa result. Once every lot is built,
' FindClosedRoad is called on each new border to record up to two road names.
Partial Module GeneralFiltering
    Public Function Filter_Roads_Lots_Polyline(ByVal SEL1 As Object, ByVal entitiesSelected As GlobalStructures.FilteringEntitiesSelected, ByVal t As MsgBoxResult)
        Dim i As Short, j As Integer
        Dim k, StartLoop2 As Short
        Dim p1 As Object
        Dim RLotsFNum, startfilter As Short
        Dim RR1, RR2 As String
        Dim Found As Boolean
        Dim bou, xPoint, PointX As Object
        Dim tempEL As Double
        On Error GoTo err_

        ' The lot buffer and its counter are always rebuilt from scratch, even when the list box
        ' is being extended, so FilteredLots only ever holds the lots from this call, from index
        ' 1.
        RLotsFilteringCount = 0
        Erase FilteredLots
        ' Yes empties the list and numbers new lots from 1. No keeps the existing items and
        ' continues numbering after them. Any other answer leaves startfilter at 0, so the list
        ' items are kept but numbering restarts at 1.
        If t = MsgBoxResult.Yes Then
            startfilter = RoadsLots.Planeslist.Items.Count - 1
            For k = 0 To startfilter
                RoadsLots.Planeslist.Items.RemoveAt(0)
            Next
            startfilter = 0
        ElseIf t = MsgBoxResult.No Then
            startfilter = RoadsLots.Planeslist.Items.Count
        End If
        ' RLotsFNum keeps the list count from before this run. The loop below compares against it
        ' to tell whether an entity added a lot.
        RLotsFNum = startfilter
        If BricscadVersion Then
            ' In the BricsCAD branch selection items are 1-based, and coordinates come back as a
            ' collection of point objects, which is why mode 3 is used.
            For i = 0 To SEL1.count - 1
                If (SEL1.Item(i + 1).EntityName = "3dPoly" And entitiesSelected.Polylines = True) Or (SEL1.Item(i + 1).EntityName = "LightWeightPolyline" And entitiesSelected.LWPolyline = True) Then
                    bou = SEL1.Item(i + 1).coordinates
                    RLotsFilteringCount = RLotsFilteringCount + 1
                    ReDim Preserve FilteredLots(RLotsFilteringCount)
                    ' j is passed by reference and never reset, so vertex names lp1, lp2, ... keep
                    ' counting across every lot in this call.
                    AddRoadsLots(3, RLotsFilteringCount, bou, j, 0)
                    startfilter = startfilter + 1
                    FilteredLots(RLotsFilteringCount).LotId = startfilter
                End If
            Next
        Else
            For i = 0 To SEL1.count - 1
                k = 1
select1:
                ' In the other branch the selection is indexed from 0 and matched on the
                ' upper-cased DXF class name.
                Select Case UCase(SEL1(i).EntityName)
                    Case "ACDB3DPOLYLINE"

                        If entitiesSelected.Polylines = True Then
                            p1 = SEL1.Item(i)
                            bou = p1.coordinates
                            RLotsFilteringCount = RLotsFilteringCount + 1
                            ReDim Preserve FilteredLots(RLotsFilteringCount)
                            AddRoadsLots(2, RLotsFilteringCount, bou, j)
                        End If

                    Case "ACDBPOLYLINE"
                        If entitiesSelected.LWPolyline = True Then
                            p1 = SEL1.Item(i)
                            ' A lightweight polyline's coordinates carry only X and Y. It is
                            ' exploded so the Z of the first segment's start point can serve as
                            ' the elevation, and the temporary pieces are erased at once.
                            xPoint = SEL1(i).Explode
                            PointX = xPoint(0).startpoint
                            tempEL = PointX(2)
                            For k = 0 To UBound(xPoint)
                                xPoint(k).Erase()
                            Next
                            bou = SEL1(i).coordinates
                            RLotsFilteringCount = RLotsFilteringCount + 1
                            ReDim Preserve FilteredLots(RLotsFilteringCount)
                            AddRoadsLots(1, RLotsFilteringCount, bou, j, tempEL)
                        End If

                    Case "ACDB2DPOLYLINE"
                        If entitiesSelected.Polylines = True Then
                            p1 = SEL1.Item(i)
                            bou = p1.coordinates
                            RLotsFilteringCount = RLotsFilteringCount + 1
                            ReDim Preserve FilteredLots(RLotsFilteringCount)
                            AddRoadsLots(2, RLotsFilteringCount, bou, j)
                        End If

                End Select
                ' A lot was added in this pass only if the count grew past the last assigned id.
                ' For example, with 3 existing items and the first match, 3 + 1 > 3 gives LotId 4.
                ' A following non-polyline gives 3 + 1 > 4, which is false, so no id is assigned.
                If RLotsFNum + RLotsFilteringCount > startfilter Then
                    startfilter = startfilter + 1
                    FilteredLots(RLotsFilteringCount).LotId = startfilter
                End If

            Next

        End If
        SEL1.Clear()
        StartLoop2 = 1
        ' When appending, the old items are deselected. New items are then added for positions
        ' RLotsFNum to startfilter - 1, and these map to FilteredLots(1) onwards through
        ' StartLoop2.
        If Not (RLotsFNum = 0) Then
            For k = 0 To RLotsFNum - 1
                RoadsLots.Planeslist.SetSelected(CShort(k), False)
            Next
            For k = CShort(RLotsFNum) To CShort(startfilter - 1)
                RoadsLots.Planeslist.Items.Add(CStr(FilteredLots(StartLoop2).LotId))
                Found = False
                ' RR1 and RR2 are copied only when a closed road is found, so lots with no match
                ' keep empty road names.
                Found = FindClosedRoad(FilteredLots(StartLoop2).BorderCoord, FilteredLots(StartLoop2).numP, RR1, RR2)
                If Found = True Then
                    FilteredLots(StartLoop2).Road1 = RR1
                    FilteredLots(StartLoop2).Road2 = RR2
                End If
                StartLoop2 = StartLoop2 + 1
            Next
        Else
            ' With an empty starting list, k + 1 and StartLoop2 stay equal, since both begin at 1.
            For k = 0 To RLotsFilteringCount - 1
                RoadsLots.Planeslist.Items.Add(CStr(FilteredLots(k + 1).LotId))
                Found = False
                Found = FindClosedRoad(FilteredLots(StartLoop2).BorderCoord, FilteredLots(StartLoop2).numP, RR1, RR2)
                If Found = True Then
                    FilteredLots(StartLoop2).Road1 = RR1
                    FilteredLots(StartLoop2).Road2 = RR2
                End If

                StartLoop2 = StartLoop2 + 1
            Next
        End If
        Exit Function
err_:
        Err()
    End Function
    ''' <summary>
    ''' Fills FilteredLots(PNum).BorderCoord from 1 upward. Mode 1 reads flat X,Y pairs with the
    ''' given elevation, mode 2 reads flat X,Y,Z triples, and mode 3 reads a 1-based collection of
    ''' points. numP counts the vertices plus one slot for the closing point.
    ''' </summary>
    Public Sub AddRoadsLots(ByVal mode As Short, ByVal PNum As Short, ByVal exPoints As Object, ByRef countdpl As Integer, Optional ByRef tempEL As Double = 0)
        Dim I1 As Short, i As Short
        Dim tempx As Double, tempy As Double, tempz As Single, tempname As String
        Dim ClockW As Boolean
        Dim intnum As Object
        On Error GoTo err_
        If mode = 1 Then
            ' Example: UBound 7 means 8 values, which gives 4 points and numP 5. The array then
            ' has slots 0 to 5, and slot 5 is kept for the closing copy.
            FilteredLots(PNum).numP = CShort((UBound(exPoints) + 1) / 2 + 1)
            ReDim FilteredLots(PNum).BorderCoord(FilteredLots(PNum).numP)
            I1 = 1
            For i = 0 To UBound(exPoints) - 1 Step 2
                countdpl = countdpl + 1
                FilteredLots(PNum).BorderCoord(I1).Name = "lp" & CStr(countdpl)
                FilteredLots(PNum).BorderCoord(I1).X = exPoints(i)
                FilteredLots(PNum).BorderCoord(I1).Y = exPoints(i + 1)
                FilteredLots(PNum).BorderCoord(I1).z = tempEL
                I1 = I1 + 1
            Next
        ElseIf mode = 2 Then
            ' Example: UBound 11 means 12 values, which gives 4 points and numP 5.
            FilteredLots(PNum).numP = CShort((UBound(exPoints) + 1) / 3 + 1)
            ReDim FilteredLots(PNum).BorderCoord(FilteredLots(PNum).numP)
            I1 = 1
            For i = 0 To UBound(exPoints) - 1 Step 3
                countdpl = countdpl + 1
                FilteredLots(PNum).BorderCoord(I1).Name = "lp" & CStr(countdpl)
                FilteredLots(PNum).BorderCoord(I1).X = exPoints(i)
                FilteredLots(PNum).BorderCoord(I1).Y = exPoints(i + 1)
                FilteredLots(PNum).BorderCoord(I1).z = exPoints(i + 2)
                I1 = I1 + 1
            Next
        ElseIf mode = 3 Then
            FilteredLots(PNum).numP = exPoints.count + 1
            ReDim FilteredLots(PNum).BorderCoord(FilteredLots(PNum).numP)
            I1 = 1
            For i = 1 To exPoints.count
                countdpl = countdpl + 1
                FilteredLots(PNum).BorderCoord(I1).Name = "lp" & CStr(countdpl)
                FilteredLots(PNum).BorderCoord(I1).X = exPoints.Item(i).X()
                FilteredLots(PNum).BorderCoord(I1).Y = exPoints.Item(i).Y()
                FilteredLots(PNum).BorderCoord(I1).z = exPoints.Item(i).z()
                I1 = I1 + 1
            Next
        End If


        ' If the last vertex read already repeats the first (compared after makeC), the spare slot
        ' is dropped and the repeat takes the first point's name. Otherwise the first point is
        ' copied into the spare slot. Either way, BorderCoord(numP) closes the ring back to point
        ' 1.
        If makeC(FilteredLots(PNum).BorderCoord(I1 - 1).X) = makeC(FilteredLots(PNum).BorderCoord(1).X) And makeC(FilteredLots(PNum).BorderCoord(I1 - 1).Y) = makeC(FilteredLots(PNum).BorderCoord(1).Y) Then
            FilteredLots(PNum).numP = FilteredLots(PNum).numP - 1
            FilteredLots(PNum).BorderCoord(I1 - 1).Name = FilteredLots(PNum).BorderCoord(1).Name
        Else
            FilteredLots(PNum).BorderCoord(I1).X = FilteredLots(PNum).BorderCoord(1).X
            FilteredLots(PNum).BorderCoord(I1).Y = FilteredLots(PNum).BorderCoord(1).Y
            FilteredLots(PNum).BorderCoord(I1).z = FilteredLots(PNum).BorderCoord(1).z
            FilteredLots(PNum).BorderCoord(I1).Name = FilteredLots(PNum).BorderCoord(1).Name
        End If

        ' The turn of the first three points sets the direction. This step needs at least three
        ' stored points.
        If dalfa(FilteredLots(PNum).BorderCoord(1).X, FilteredLots(PNum).BorderCoord(1).Y, FilteredLots(PNum).BorderCoord(2).X, FilteredLots(PNum).BorderCoord(2).Y, FilteredLots(PNum).BorderCoord(3).X, FilteredLots(PNum).BorderCoord(3).Y) < 0 Then
            ClockW = True
        Else
            ClockW = False
        End If
        intnum = FilteredLots(PNum).numP + 1
        If ClockW = True Then
            ' The ring is reversed in place, keeping point 1 and the closing copy fixed. With numP
            ' 5, intnum is 6 and only points 2 and 4 swap, giving 1,4,3,2,5. With numP 6, the
            ' swaps are 2↔5 and 3↔4.
            For i = 2 To (intnum - 1) / 2
                tempx = FilteredLots(PNum).BorderCoord(i).X
                tempy = FilteredLots(PNum).BorderCoord(i).Y
                ' tempz is a Single, so Z values lose precision after passing through a swap.
                tempz = FilteredLots(PNum).BorderCoord(i).z
                tempname = FilteredLots(PNum).BorderCoord(i).Name
                FilteredLots(PNum).BorderCoord(i).X = FilteredLots(PNum).BorderCoord(intnum - i).X
                FilteredLots(PNum).BorderCoord(i).Y = FilteredLots(PNum).BorderCoord(intnum - i).Y
                FilteredLots(PNum).BorderCoord(i).z = FilteredLots(PNum).BorderCoord(intnum - i).z
                FilteredLots(PNum).BorderCoord(i).Name = FilteredLots(PNum).BorderCoord(intnum - i).Name
                FilteredLots(PNum).BorderCoord(intnum - i).X = tempx
                FilteredLots(PNum).BorderCoord(intnum - i).Y = tempy
                FilteredLots(PNum).BorderCoord(intnum - i).z = tempz
                FilteredLots(PNum).BorderCoord(intnum - i).Name = tempname
            Next
        End If
        Exit Sub
err_:
        Err()
    End Sub
End Module

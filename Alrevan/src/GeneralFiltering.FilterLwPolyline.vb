' Turns a drawing's lightweight polylines into numbered points, counts entities of the selected
' kinds that will become breaklines, and writes a fixed record to an open file.
' Filter_LW_Polyline2 either hands the entity to Filter_LW_Breakline or walks its vertex pairs,
' thinning them by distance and by window before adding them to CurTDlist. It shares the counters
' ii and TotalPoints and the flags Break, ByWindow and BricscadVersion with the rest of the
' module. Count_Breaklines moves the progress bar up to 20 while it counts, and WriteTO needs file
' number 1 already open.
Partial Module GeneralFiltering

#Region "Polyline"

    ''' <summary>
    ''' Each vertex that is kept is named with the next value of the shared counter ii, so names
    ''' continue across calls; TotalPoints rises with it.
    ''' </summary>
    Public Function Filter_LW_Polyline2(ByVal objEntity) 'As Object

        On Error GoTo ErrorHandler

        ' When Break is 1, the polyline is handled as a breakline and no points are added here.
        If Break = 1 Then
            Filter_LW_Breakline(objEntity)
            Exit Function
        End If

        Dim TDstring As String
        Dim Layer As String

        Dim currentVertix(2) As Double
        Dim Elevation

        Dim Coordinates
        Dim index
        Dim startpoint
        Dim exPolyline
        Dim i
        Dim lastX As Double
        Dim lastY As Double

        If BricscadVersion = True Then
            Coordinates = objEntity.coordinates

            lastX = 0
            lastY = 0

            ' Coordinates is a flat array of X,Y pairs, so index steps by 2; for example, 3
            ' vertices give indices 0, 2 and 4.
            For index = 0 To UBound(Coordinates, 1) Step 2

                curX = Coordinates(index)
                curY = Coordinates(index + 1)

                ' And binds tighter than Or, so the first vertex passes, and a later one passes
                ' only if CheckDistance accepts its distance from the last kept vertex. Both sides
                ' are evaluated, so CheckDistance still runs at index 0.
                If index = 0 Or index > 0 And CheckDistance(curX, curY, lastX, lastY) Then
                    If ByWindow = False Or (ByWindow = True And InsideWin(curX, curY)) Then
                        ii += 1
                        TotalPoints += 1
                        TDstring = ii.ToString

                        '------------------------------------------------
                        'inserimento elevation
                        If Elevation <> -5000 Then
                            ' Layer is set from makeC(Elevation) unless Elevation equals -5000, in
                            ' which case Layer keeps its earlier value.
                            Layer = makeC(Elevation)
                        End If
                        AddItemtoTDlist(TDstring, curX, curY, Layer, "", CurTDlist) 'NO COVER
                        '------------------------------------------------

                        lastX = Coordinates(index)
                        ' The last point is updated only when a vertex is kept, so spacing is
                        ' measured from the last kept vertex, not the last vertex read.
                        lastY = Coordinates(index + 1)
                    End If
                End If

            Next index
        Else

            ' The first exploded segment's start point supplies the elevation as its Z value, at
            ' index 2.
            exPolyline = objEntity.Explode

            startpoint = exPolyline(0).startpoint
            Elevation = startpoint(2)

            For i = 0 To UBound(exPolyline, 1)
                ' The exploded segments are erased once the elevation has been read, so they are
                ' not left in the drawing.
                exPolyline(i).Erase()
            Next i

            lastX = 0
            lastY = 0

            Coordinates = objEntity.coordinates

            For index = 0 To UBound(Coordinates, 1) Step 2

                curX = makeC(Coordinates(index))
                curY = makeC(Coordinates(index + 1))

                If index = 0 Or index > 0 And CheckDistance(curX, curY, lastX, lastY) Then
                    If ByWindow = False Or (ByWindow = True And InsideWin(curX, curY)) Then
                        ii += 1
                        TotalPoints += 1
                        TDstring = ii.ToString

                        '------------------------------------------------
                        'inserimento elevation

                        If Elevation <> -5000 Then
                            Layer = makeC(Elevation)
                        End If

                        AddItemtoTDlist(TDstring, curX, curY, Layer, "", CurTDlist)
                        '------------------------------------------------

                        lastX = Coordinates(index)
                        lastY = Coordinates(index + 1)
                    End If
                End If
            Next

        End If

        Exit Function
' Any error is passed on to the caller; points already added stay in CurTDlist.
ErrorHandler:
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    Public Function Count_Breaklines(ByVal filteringDataList As List(Of GlobalStructures.FilteringData)) As Integer

        ' Any exception lands in the empty Catch, and the function then returns the default 0.
        Try

            Dim point_N As Integer = filteringDataList.Count
            Dim Count As Integer = 0
            Dim filterIndex As Integer

            ew.ProgressBar.Visible = True
            ew.ProgressBar.Value = 0
            Dim ProgressValue As Single = 0.0
            ' The bar advances by 20 over the whole list. With 40 entries each step is 0.5, and
            ' CInt rounds half to even, so after 1, 2 and 3 entries the bar reads 0, 1 and 2. An
            ' empty list makes the step infinite, but the loop never runs and 0 is returned.
            Dim Step_Renamed As Single = 20 / point_N

            For filterIndex = 0 To point_N - 1

                ProgressValue = ProgressValue + Step_Renamed
                ew.ProgressBar.Value = CInt(ProgressValue)

                If entitiesSelected.LWPolyline Then
                    ' Names are compared ignoring case, and each entry can match only one name, so
                    ' it is counted at most once.
                    If UCase(filteringDataList(filterIndex).EntityNames) = UCase("ACDBPOLYLINE") Then Count += 1
                End If

                If entitiesSelected.Lines Then
                    If UCase(filteringDataList(filterIndex).EntityNames) = UCase("ACDBLINE") Then Count += 1
                End If

                If entitiesSelected.Polylines Then
                    If UCase(filteringDataList(filterIndex).EntityNames) = UCase("ACDB2DPOLYLINE") _
                    Or UCase(filteringDataList(filterIndex).EntityNames) = UCase("ACDB3DPOLYLINE") Then Count += 1
                End If

            Next
            Return Count

        Catch ex As Exception
        End Try

    End Function

#End Region

#Region "Write in object Data"
    ''' <summary>
    ''' Writes seven lines to file 1: 0, 1, 0, 0, op, 1 and then n. When op is 1, n + 1 is written
    ''' instead, so n = 5 and op = 1 writes 6.
    ''' </summary>
    Public Sub WriteTO(ByVal n As Integer, ByVal op As Short)
        PrintLine(1, 0)
        PrintLine(1, 1)
        PrintLine(1, 0)
        PrintLine(1, 0)
        PrintLine(1, op)
        PrintLine(1, 1)
        If op = 1 Then n = n + 1
        PrintLine(1, n)
    End Sub

#End Region

End Module

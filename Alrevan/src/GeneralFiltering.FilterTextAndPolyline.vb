' Converts filtered drawing entities (single points and polylines) into entries of the shared
' CurTDlist point list, numbering them from the module-wide counter ii. Polyline vertices come as
' a flat X,Y,Z array read in steps of three. Each vertex gets a sequential number and an
' elevation, is optionally thinned by distance from the last kept vertex and clipped to a window,
' and raises TotalPoints when listed. When Break is 1, polylines go instead to the break path,
' which also writes five-line "dis" records to file number 1 after a WriteTO header. The methods
' share ii, TotalPoints, Addcounter, CurTDlist and the flags Break, ByWindow,
' chk_ReducePolyPointsSt, chkHeightsSt and FLG.
Partial Module GeneralFiltering

    ''' <summary>
    ''' Adds one point to CurTDlist, named by FindPointName when it finds a name and otherwise by
    ''' count; any exception is swallowed, so a failure adds nothing.
    ''' </summary>
    Public Sub Filter_Text(ByVal filteringItemData As FilteringData, ByVal count As Integer)
        Dim Pointnum As String, pointcod As String
        Dim LineText As String
        Dim TempString As String
        'Added to check
        Dim NewPoint As Coordinate, pntLoc() As Double, PntName As String
        Try
            LineText = Space(80)
            PntName = Space(10)
            ' ii is advanced here even though the number comes from count, keeping the shared
            ' counter in step with the polyline methods.
            ii = ii + 1
            Pointnum = count.ToString()
            ' Three slots (X, Y, Z) receive the copy of PointsCoordinates on the next line.
            ReDim pntLoc(2)
            '***************************************************************************
            ArrayCopy(Of Double)(filteringItemData.PointsCoordinates, pntLoc)
            PntName = FindPointName(pntLoc)
            ' An empty name keeps the count; for example, count 7 with no name found lists the
            ' point as "7".
            If PntName <> "" Then Pointnum = PntName

            '*******************************
            'got the elevation
            If pntLoc(2) <> -5000 Then
                ' A Z of -5000 is not converted, so the elevation is left to the height lookup
                ' below.
                pointcod = makeC(pntLoc(2))
            End If
            ' With chkHeightsSt = 1 the looked-up height replaces the Z value, even when the Z was
            ' valid.
            If chkHeightsSt = 1 Then pointcod = FindPointsHeight(pntLoc)

            ' X and Y are passed as unpadded makeC strings, unlike the break path, which pads them
            ' to 10 characters.
            AddItemtoTDlist(Pointnum, makeC(pntLoc(0)), makeC(pntLoc(1)), pointcod, "", CurTDlist)


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lists each vertex of a polyline's coordinate triples, applying optional distance thinning
    ''' and window clipping; exceptions are swallowed, so vertices listed before a failure stay in
    ''' CurTDlist.
    ''' </summary>
    Private Sub FilterPolyline(ByVal entityName As String, ByVal filteringItemData As FilteringData)
        '**********************************************************************************************************
        Dim LineText As String
        Dim TempString As String
        Dim NewPoint As Coordinate
        Dim Xcoord As String
        Dim Ycoord As String
        Dim Zcoord As String
        Dim ACLISPOK As Boolean
        Dim bDraw As Boolean, Pcode As String, coordinates() As Double
        Dim pp As Short, lastpoly As Short, PointsNum As String, icount As Integer, i As Short
        Dim elev As String
        Dim Lastx As Double, lasty As Double, LastElev As Double
        Dim TempLayer As String, ColorL As String, bRet2 As Boolean, Bret3 As Boolean
        Dim LayerLoc As Array, i1 As Short
        Dim objPline As Object
        Try
            ' Break = 1 hands the whole polyline to the break path, so the thinning below never
            ' applies to it.
            If Break = 1 Then
                Filter_Brk_Polyline(filteringItemData)
                Return
            End If

            LineText = Space(80)
            Pcode = Space(10)
            coordinates = filteringItemData.PointsCoordinates

            'extract the xcoordinats
            lastpoly = UBound(coordinates)
            ' Example: 9 coordinates give UBound 8, so pp runs 0, 3, 6 for three vertices; pp + 1
            ' and pp + 2 assume the length is a multiple of three.
            For pp = 0 To lastpoly Step 3
                If pp = 0 Then
                    bDraw = True
                Else
                    bDraw = False
                End If
                LineText = Space(80)
                ii = ii + 1
                Pcode = Space(10)
                ' ii rises for every vertex, including ones dropped later by thinning or the
                ' window, so listed numbers can skip values; PointsNum keeps the trailing spaces
                ' up to 10 characters.
                Pcode = LSet(CStr(ii), Len(Pcode))
                ' LineText is a fixed-width record: number in columns 1-10, X in 11-20, Y in
                ' 22-31, elevation in 33-42.
                Mid(LineText, 1, 10) = Pcode
                PointsNum = Pcode
                'extract the xcoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp)), Len(Pcode))
                'Write x coordinate
                Mid(LineText, 11, 10) = Pcode

                'extract the ycoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp + 1)), Len(Pcode))
                'Write y coordinate
                Mid(LineText, 22, 10) = Pcode
                '*********
                Pcode = Space(10)
                Xcoord = makeC(coordinates(pp))
                Ycoord = makeC(coordinates(pp + 1))

                'There is no more checking of the point name.
                If entityName = "ACDB2DPOLYLINE" Then
                    If filteringItemData.PolylineElevation <> -5000 Then
                        Pcode = LSet(makeC(filteringItemData.PolylineElevation), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                        Zcoord = makeC(filteringItemData.PolylineElevation)
                    End If
                Else
                    If coordinates(pp + 2) <> -5000 Then
                        Pcode = LSet(makeC(coordinates(pp + 2)), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                    End If

                    ' Zcoord takes the Z even when it is -5000; only the fixed-width field skips
                    ' that value.
                    Zcoord = makeC(coordinates(pp + 2))
                End If
                '**************
                If chk_ReducePolyPointsSt = 1 Then
                    If pp <> 0 Then
                        bDraw = CheckPolyPointsDistance(coordinates(pp), coordinates(pp + 1), NewPoint.X, NewPoint.Y)
                    End If
                    ' NewPoint moves only when a vertex is kept, so distances are measured from
                    ' the last kept vertex rather than the previous vertex.
                    If pp = 0 Or bDraw = True Then
                        NewPoint.X = coordinates(pp)
                        NewPoint.Y = coordinates(pp + 1)
                    End If
                Else
                    bDraw = True
                End If

                If bDraw = True Then
                    ' With window selection, only vertices for which InsideWin is true are listed.
                    If ByWindow = True Then
                        Lastx = coordinates(pp)
                        lasty = coordinates(pp + 1)
                        If InsideWin(Lastx, lasty) = True Then
                            AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                            ' TotalPoints counts listed vertices, not all vertices read.
                            TotalPoints = TotalPoints + 1
                        End If
                    Else
                        AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                        TotalPoints = TotalPoints + 1
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Late-bound form of FilterPolyline that reads coordinates, EntityName and Elevation straight
    ''' from the entity object; errors jump to getout, and the function assigns no return value.
    ''' </summary>
    Private Function Filter_Polyline11(ByVal objEntity As Object) As Object

        Dim LineText As String
        Dim TempString As String
        Dim NewPoint As Coordinate
        Dim Xcoord As String
        Dim Ycoord As String
        Dim Zcoord As String
        Dim ACLISPOK As Boolean
        Dim bDraw As Boolean, Pcode As String, coordinates As Object
        Dim pp As Short, lastpoly As Short, PointsNum As String, icount As Integer, i As Short
        Dim elev As String
        Dim Lastx As Double, lasty As Double, LastElev As Double
        Dim TempLayer As String, ColorL As String, bRet2 As Boolean, Bret3 As Boolean
        Dim LayerLoc As Array, i1 As Short
        Dim objPline As Object
        Dim EntityName As String, Elev_str As String, dEntityName As String, dElev As Double
        On Error GoTo getout

        If Break = 1 Then
            ' As in FilterPolyline, Break = 1 sends the entity to the break path and skips the
            ' rest.
            Filter_Brk_Polyline11(objEntity)
            Exit Function
        End If

        LineText = Space(80)
        Pcode = Space(10)

        ' BricscadVersion chooses between two loops that read the same entity properties.
        If BricscadVersion = True Then
            coordinates = objEntity.coordinates
            ' UCase makes the entity-name comparison case-insensitive.
            dEntityName = UCase(objEntity.EntityName)
            lastpoly = UBound(coordinates)
            For pp = 0 To lastpoly Step 3
                If pp = 1 Then
                    bDraw = True
                Else
                    bDraw = False
                End If
                LineText = Space(80)
                ii = ii + 1
                Pcode = Space(10)
                Pcode = LSet(CStr(ii), Len(Pcode))
                Mid(LineText, 1, 10) = Pcode
                PointsNum = Pcode
                'extract the xcoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp)), Len(Pcode))
                'Write x coordinate
                Mid(LineText, 11, 10) = Pcode

                'extract the ycoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp + 1)), Len(Pcode))
                'Write y coordinate
                Mid(LineText, 22, 10) = Pcode
                '***************
                Pcode = Space(10)
                Xcoord = makeC(coordinates(pp))
                Ycoord = makeC(coordinates(pp + 1))

                If dEntityName = "ACDB2DPOLYLINE" Then
                    ' The 2D polyline elevation is read from the entity again on each vertex.
                    dElev = objEntity.Elevation
                    If dElev <> -5000 Then
                        Pcode = LSet(makeC(dElev), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                        Zcoord = makeC(dElev)
                    End If
                Else
                    If coordinates(pp + 2) <> -5000 Then
                        Pcode = LSet(makeC(coordinates(pp + 2)), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                    End If
                    Zcoord = makeC(coordinates(pp + 2))
                End If
                '***************
                If chk_ReducePolyPointsSt = 1 Then
                    If pp <> 1 Then
                        bDraw = CheckPolyPointsDistance(coordinates(pp), coordinates(pp + 1), NewPoint.X, NewPoint.Y)
                    End If
                    If pp = 1 Or bDraw = True Then
                        NewPoint.X = coordinates(pp)
                        NewPoint.Y = coordinates(pp + 1)
                    End If
                Else
                    bDraw = True
                End If
                If bDraw = True Then
                    If ByWindow = True Then
                        Lastx = coordinates(pp)
                        lasty = coordinates(pp + 1)
                        If InsideWin(Lastx, lasty) = True Then
                            AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                            TotalPoints = TotalPoints + 1
                        End If
                    Else
                        AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                        TotalPoints = TotalPoints + 1
                    End If
                End If
            Next
        Else
            ' This loop follows FilterPolyline's steps, with the data taken from the entity
            ' object.
            coordinates = objEntity.coordinates
            dEntityName = UCase(objEntity.EntityName)
            lastpoly = UBound(coordinates)
            For pp = 0 To lastpoly Step 3
                If pp = 0 Then
                    bDraw = True
                Else
                    bDraw = False
                End If
                LineText = Space(80)
                ii = ii + 1
                Pcode = Space(10)
                Pcode = LSet(CStr(ii), Len(Pcode))
                Mid(LineText, 1, 10) = Pcode
                PointsNum = Pcode
                'extract the xcoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp)), Len(Pcode))
                'Write x coordinate
                Mid(LineText, 11, 10) = Pcode

                'extract the ycoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp + 1)), Len(Pcode))
                'Write y coordinate
                Mid(LineText, 22, 10) = Pcode
                '***************
                Pcode = Space(10)
                Xcoord = makeC(coordinates(pp))
                Ycoord = makeC(coordinates(pp + 1))

                If dEntityName = "ACDB2DPOLYLINE" Then
                    dElev = objEntity.Elevation
                    If dElev <> -5000 Then
                        Pcode = LSet(makeC(dElev), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                        Zcoord = makeC(dElev)
                    End If
                Else
                    If coordinates(pp + 2) <> -5000 Then
                        Pcode = LSet(makeC(coordinates(pp + 2)), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                    End If
                    Zcoord = makeC(coordinates(pp + 2))
                End If
                '***************
                If chk_ReducePolyPointsSt = 1 Then
                    If pp <> 0 Then
                        bDraw = CheckPolyPointsDistance(coordinates(pp), coordinates(pp + 1), NewPoint.X, NewPoint.Y)
                    End If
                    If pp = 0 Or bDraw = True Then
                        NewPoint.X = coordinates(pp)
                        NewPoint.Y = coordinates(pp + 1)
                    End If
                Else
                    bDraw = True
                End If
                If bDraw = True Then
                    If ByWindow = True Then
                        Lastx = coordinates(pp)
                        lasty = coordinates(pp + 1)
                        If InsideWin(Lastx, lasty) = True Then
                            AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                            TotalPoints = TotalPoints + 1
                        End If
                    Else
                        AddItemtoTDlist(PointsNum, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                        TotalPoints = TotalPoints + 1
                    End If
                End If
            Next
        End If
        ' Exit Function keeps the normal path from falling into the error handler.
        Exit Function


getout:
        ' The error is cleared and the function returns; vertices listed before the error remain
        ' in CurTDlist.
        Err.Clear()

    End Function

    ''' <summary>
    ''' Writes a polyline to file number 1 as "dis" point records and, when FLG = 6, lists its
    ''' vertices too. File 1 must already be open for output, and exceptions are rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub Filter_Brk_Polyline(ByVal filteringItemData As FilteringData)
        Dim LineText As String
        Dim lnt As Integer
        Dim TempString As String
        Dim ACLISPOK As Boolean
        Dim Pcode As String, coordinates() As Double
        Dim pp As Short, lastpoly As Short, PointsNum As String, icount As Integer, i As Short
        Dim elev As String, ACLTIN As Boolean
        Dim Lastx As Double, lasty As Double, LastElev As Double
        Dim TempLayer As String, ColorL As String, bRet2 As Boolean, Bret3 As Boolean
        Dim LayerLoc As Array, i1 As Short
        Dim objPline As Object
        Dim PointNo As String, Xcoord As String, Ycoord As String, Zcoord As String
        Dim NewPoint As Coordinate, ClosedFlag As Short
        Dim EntityName As String, Elev_str As String, dEntityName As String, dElev As Double
        Try

            LineText = Space(80)
            Pcode = Space(10)
            If filteringItemData.IsPolylineClosed = True Then
                ClosedFlag = 1
            Else
                ClosedFlag = 0
            End If
            ' Example: 12 coordinates give (11 + 1) / 3 = 4 vertices for the WriteTO header,
            ' followed by the closed flag.
            WriteTO((UBound(filteringItemData.PointsCoordinates) + 1) / 3, ClosedFlag)
            ' Addcounter counts polylines written through this path.
            Addcounter = Addcounter + 1
            coordinates = filteringItemData.PointsCoordinates

            'extract the xcoordinats
            PointNo = ""
            Xcoord = ""
            Ycoord = ""
            Zcoord = ""
            lastpoly = UBound(coordinates)
            ' Each vertex produces five file lines: name, X, Y, Z and a trailing 0.
            For pp = 0 To lastpoly Step 3

                ' The name written to the file uses ii before the increment below. PointNo for the
                ' list uses the same value.
                PrintLine(1, "dis" + CStr(ii))
                PrintLine(1, makeC(coordinates(pp)))
                PrintLine(1, makeC(coordinates(pp + 1)))
                ' The file always receives the vertex's own Z, even for a 2D polyline whose list
                ' entry uses PolylineElevation.
                PrintLine(1, makeC(coordinates(pp + 2)))
                PrintLine(1, 0)


                LineText = Space(80)
                ii = ii + 1
                Pcode = Space(10)
                ' ii - 1 rebuilds the name just printed, so the file and list entries match; for
                ' example, ii = 10 gives "dis10" in both.
                Pcode = LSet("dis" + CStr(ii - 1), Len(Pcode))
                Mid(LineText, 1, 10) = Pcode
                PointNo = Pcode

                'extract the xcoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp)), Len(Pcode))
                'Write xcoordinate
                Mid(LineText, 11, 10) = Pcode
                ' Here Xcoord and Ycoord keep the 10-character padding.
                Xcoord = Pcode

                'extract the ycoordinates
                Pcode = Space(10)
                Pcode = LSet(makeC(coordinates(pp + 1)), Len(Pcode))
                'Write ycoordinate
                Mid(LineText, 22, 10) = Pcode
                Ycoord = Pcode

                'extract the elevations
                Pcode = Space(10)
                ' Zcoord is reset for each vertex, so a missing elevation lists an empty string
                ' rather than the previous vertex's value.
                Zcoord = ""

                ' UCase makes the 2D polyline check case-insensitive; a 2D polyline uses its
                ' shared elevation, other polylines use the vertex Z.
                If UCase(filteringItemData.EntityNames) = "ACDB2DPOLYLINE" Then
                    If filteringItemData.PolylineElevation <> -5000 Then
                        Pcode = LSet(makeC(filteringItemData.PolylineElevation), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                        Zcoord = Pcode
                    End If
                Else
                    If coordinates(pp + 2) <> -5000 Then
                        Pcode = LSet(makeC(coordinates(pp + 2)), Len(Pcode))
                        'Write elevation
                        Mid(LineText, 33, 10) = Pcode
                        Zcoord = Pcode
                    End If
                End If
                ' Vertices also go into CurTDlist only when FLG = 6. TotalPoints then grows for
                ' every vertex added to the list.
                If FLG = 6 Then
                    If ByWindow = True Then
                        Lastx = coordinates(pp)
                        lasty = coordinates(pp + 1)
                        If InsideWin(Lastx, lasty) = True Then
                            AddItemtoTDlist(PointNo, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                            TotalPoints = TotalPoints + 1
                        End If
                    Else 'if cond. for ByWindow
                        AddItemtoTDlist(PointNo, Xcoord, Ycoord, Zcoord, "", CurTDlist)
                        TotalPoints = TotalPoints + 1
                    End If 'if cond. for ByWindow
                End If
            Next
            If ClosedFlag = 1 Then
                ' Closing record: ii has advanced once per vertex, so subtracting the vertex count
                ' gives the first vertex's number. Example: starting at ii = 10 with 4 vertices,
                ' ii ends at 14 and lnt = 10, so "dis10" is written again with the first vertex's
                ' coordinates.
                lnt = ii - (UBound(filteringItemData.PointsCoordinates) + 1) / 3
                PrintLine(1, "dis" + lnt.ToString())
                PrintLine(1, makeC(coordinates(0)))
                PrintLine(1, makeC(coordinates(1)))
                PrintLine(1, makeC(coordinates(2)))
                PrintLine(1, 0)
            End If
        Catch ex As Exception
            ' Throw passes the original exception up with its stack trace, whereas the other
            ' methods here swallow errors.
            Throw
        End Try
    End Sub

End Module

' Writes polyline vertices to output file 1 and, optionally, to a point list, and looks for two
' roads whose centerlines both pass near a set of points. Filter_Brk_Polyline11 reads an entity's
' vertex triples and writes five lines per vertex, named with the shared counter ii. When FLG is 6
' it also fills fixed-width fields for AddItemtoTDlist, and for closed entities it writes the
' first vertex again at the end. File number 1 must already be open for output before it is
' called. FindClosedRoad reads the road list from the database, loads each road's centerline and
' tests the points against it with a 20-unit offset tolerance.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module GeneralFiltering

    Function Filter_Brk_Polyline11(ByVal objEntity)

        ' Any error jumps to the empty handler, so the function just returns, and lines already
        ' written for earlier vertices stay in file 1.
        On Error GoTo err_
        Dim i As Short
        Dim Apx As Object
        Dim strH As String = Space(80)
        Dim STR_10 As String = Space(10)
        Dim STR_ff As String
        Dim STR_11 As String
        Dim STR_22 As String
        Dim STR_33 As String
        Dim EntityType As String
        Dim origentity As Object
        Dim FLG2 As Short
        Dim FLGC As Object
        Dim x, y As Double
        Dim coordinates As Object


        ' The two branches differ in how a vertex's list name is formed, whether the height field
        ' is cleared for each vertex, and when TotalPoints is counted.
        If Not BricscadVersion = True Then
            If objEntity.closed = True Then FLG2 = 1 Else FLG2 = 0
            ' Coordinates hold x, y and z for each vertex, so UBound plus 1 divided by 3 is the
            ' vertex count; for example, UBound 11 gives 4 vertices.
            WriteTO((UBound(objEntity.coordinates) + 1) / 3, FLG2)
            Addcounter = Addcounter + 1
            coordinates = objEntity.coordinates



            STR_11 = ""
            STR_22 = ""
            STR_33 = ""
            STR_ff = ""

            EntityType = UCase(objEntity.EntityName)

            For i = 0 To UBound(coordinates) Step 3


                ' Each vertex takes five lines in file 1: its name, x, y, z, then 0.
                PrintLine(1, "dis" & ii)
                PrintLine(1, makeC(coordinates(i)))
                PrintLine(1, makeC(coordinates(i + 1)))
                PrintLine(1, makeC(coordinates(i + 2)))
                PrintLine(1, 0)

                FLGC = CShort(-1)
                strH = Space(80)
                ii = ii + 1
                STR_10 = Space(10)

                ' Because ii was advanced just above, this name uses the next counter value; for
                ' example, file name dis10 pairs with list name dis11.
                STR_10 = LSet("dis" & ii, Len(STR_10))
                ' Fields sit at columns 1, 11, 22 and 33 of the 80-character record, each
                ' left-aligned in ten characters and cut off beyond that.
                Mid(strH, 1, 10) = STR_10
                STR_11 = STR_10

                STR_10 = Space(10)
                STR_10 = LSet(makeC(coordinates(i)), Len(STR_10))
                Mid(strH, 11, 10) = STR_10
                STR_22 = STR_10
                STR_10 = Space(10)

                STR_10 = LSet(makeC(coordinates(i + 1)), Len(STR_10))
                Mid(strH, 22, 10) = STR_10
                STR_33 = STR_10
                STR_10 = Space(10)

                ' A 2D polyline has one elevation for the whole entity, so that value is used as
                ' every vertex's height instead of the third coordinate.
                If EntityType = "ACDB2DPOLYLINE" Then
                    Dim z1 As Double = objEntity.Elevation
                    ' A height of -5000 leaves the height field unset, and because STR_ff is not
                    ' cleared in this branch, such a vertex keeps the previous vertex's height.
                    If z1 <> -5000 Then
                        STR_10 = LSet(makeC(z1), Len(STR_10))
                        Mid(strH, 33, 10) = STR_10
                        STR_ff = STR_10
                    End If
                Else
                    If coordinates(i + 2) <> -5000 Then
                        STR_10 = LSet(makeC(coordinates(i + 2)), Len(STR_10))
                        Mid(strH, 33, 10) = STR_10
                        STR_ff = STR_10
                    End If

                End If
                ' Vertices go into CurTDlist only when FLG is 6, and with ByWindow set, only those
                ' whose x and y pass InsideWin.
                If FLG = 6 Then
                    If ByWindow = True Then
                        x = coordinates(i)
                        y = coordinates(i + 1)
                        If InsideWin(x, y) Then
                            AddItemtoTDlist(STR_11, STR_22, STR_33, STR_ff, "", CurTDlist)
                        End If
                    Else
                        AddItemtoTDlist(STR_11, STR_22, STR_33, STR_ff, "", CurTDlist)
                    End If

                    ' In this branch every vertex is counted, including ones outside the window.
                    TotalPoints = TotalPoints + 1
                End If

            Next i
            ' A closed entity repeats its first vertex so the written ring ends where it started.
            If FLG2 = 1 Then
                ' ii minus the vertex count is the counter value before the loop, which is the
                ' first vertex's name: starting at ii 10 with 4 vertices, ii ends at 14 and dis10
                ' is written again.
                origentity = (ii - ((UBound(objEntity.coordinates) + 1) / 3))
                PrintLine(1, "dis" & (origentity))
                PrintLine(1, makeC(coordinates(0)))
                PrintLine(1, makeC(coordinates(1)))
                PrintLine(1, makeC(coordinates(2)))
                PrintLine(1, 0)

            End If

        Else
            If objEntity.closed = True Then FLG2 = 1 Else FLG2 = 0
            coordinates = objEntity.coordinates

            WriteTO((UBound(coordinates) + 1) / 3, FLG2)
            Addcounter = Addcounter + 1

            STR_11 = ""
            STR_22 = ""
            STR_33 = ""
            STR_ff = ""

            EntityType = UCase(objEntity.EntityName)

            For i = 0 To UBound(coordinates) Step 3

                PrintLine(1, "dis" & ii)
                PrintLine(1, makeC(coordinates(i)))
                PrintLine(1, makeC(coordinates(i + 1)))
                PrintLine(1, makeC(coordinates(i + 2)))
                PrintLine(1, 0)

                FLGC = CShort(-1)
                strH = Space(80)
                ii = ii + 1
                STR_10 = Space(10)

                ' Using ii - 1 gives the same name that the file line for this vertex used.
                STR_10 = LSet("dis" & (ii - 1), Len(STR_10))
                Mid(strH, 1, 10) = STR_10
                STR_11 = STR_10

                STR_10 = Space(10)
                STR_10 = LSet(makeC(coordinates(i)), Len(STR_10))
                Mid(strH, 11, 10) = STR_10
                STR_22 = STR_10
                STR_10 = Space(10)

                STR_10 = LSet(makeC(coordinates(i + 1)), Len(STR_10))
                Mid(strH, 22, 10) = STR_10
                STR_33 = STR_10
                STR_10 = Space(10)
                ' Clearing here means a vertex whose height is -5000 gets an empty height rather
                ' than the previous vertex's height.
                STR_ff = ""

                If EntityType = "ACDB2DPOLYLINE" Then
                    Dim z1 As Double = objEntity.Elevation
                    If z1 <> -5000 Then
                        STR_10 = LSet(makeC(z1), Len(STR_10))
                        Mid(strH, 33, 10) = STR_10
                        STR_ff = STR_10
                    End If
                Else

                    If coordinates(i + 2) <> -5000 Then
                        STR_10 = LSet(makeC(coordinates(i + 2)), Len(STR_10))
                        Mid(strH, 33, 10) = STR_10
                        STR_ff = STR_10

                    End If
                End If
                If FLG = 6 Then
                    If ByWindow = True Then
                        ' The names are swapped, but InsideWin still receives the first coordinate
                        ' and then the second, as in the other branch.
                        y = coordinates(i)
                        x = coordinates(i + 1)
                        If InsideWin(y, x) Then
                            AddItemtoTDlist(STR_11, STR_22, STR_33, STR_ff, "", CurTDlist)
                            ' In this branch TotalPoints counts only the vertices that are added
                            ' to the list.
                            TotalPoints = TotalPoints + 1
                        End If
                    Else
                        AddItemtoTDlist(STR_11, STR_22, STR_33, STR_ff, "", CurTDlist)
                        TotalPoints = TotalPoints + 1
                    End If
                End If

            Next i

            If FLG2 = 1 Then
                origentity = ii - ((UBound(objEntity.coordinates) + 1) / 3)
                PrintLine(1, "dis" & origentity)
                PrintLine(1, makeC(coordinates(0)))
                PrintLine(1, makeC(coordinates(1)))
                PrintLine(1, makeC(coordinates(2)))
                PrintLine(1, 0)
            End If

        End If
        Exit Function
err_:
    End Function
    ''' <summary>
    ''' Returns True, with Road1 and Road2 set, when one road lies within 20 units of a point and a
    ''' different road lies within 20 units of another point; Road1 may be filled even when the
    ''' result is False.
    ''' </summary>
    Function FindClosedRoad(ByRef Rpoints() As LandXml.PointsTD, ByRef numP As Short, ByRef Road1 As String, ByRef Road2 As String) As Boolean
        On Error GoTo errHandler
        Dim y As Short
        Dim rs As DAO.Recordset
        Dim i, j, k, l As Short
        Dim X1 As Single
        Dim Y1 As Single
        Dim BearingRoad As Short
        Dim layerC() As String
        Dim dentro As Short
        Dim CLx() As Double
        Dim CLy() As Double
        Dim cldl() As Single
        Dim clr() As Single, cls() As Single, origdist As Single
        Dim snapTD, tolerance1 As Single

        Dim Road() As String, Num_Roads As Short
        Dim d As Single
        Dim Succ As Boolean
        tolerance1 = 20
        If db Is Nothing Then OpenDb()
        'put data in alayerC
        rs = db.OpenRecordset("select *  from Roadslist order by indexput")
        If rs.RecordCount > 0 Then
            Num_Roads = rs.RecordCount
            ReDim Road(Num_Roads)
            rs.MoveFirst()
            For j = 1 To rs.RecordCount
                Road(j) = rs.Fields("Road").Value
                rs.MoveNext()
            Next j

        End If
        rs.Close()
        rs = Nothing
        If Num_Roads > 0 Then
            For k = 1 To Num_Roads
                Call GEtRoadData(layerC, CLx, CLy, clr, cldl, cls, BearingRoad, Road(k), False, "")
                ' Points 1 through numP - 1 are tested, and a point matches when Oncenterline2A
                ' returns an offset d under tolerance1 and sets dentro to 1.
                For l = 1 To numP - 1
                    dentro = 0
                    Call Oncenterline2A(CLx, CLy, clr, cldl, cls, BearingRoad, Rpoints(l).X, Rpoints(l).Y, snapTD, d, dentro, 0, 0)
                    If Math.Abs(d) < tolerance1 And dentro = 1 Then
                        Call GetRoadName(Road(k), Road1)

                        For y = 1 To Num_Roads
                            dentro = 0

                            If Road(y) <> Road(k) Then
                                Call GEtRoadData(layerC, CLx, CLy, clr, cldl, cls, BearingRoad, Road(y), False, "")
                                For j = 1 To numP - 1
                                    ' Both X and Y must differ, so a point that shares either
                                    ' coordinate with point l is skipped.
                                    If Rpoints(l).X <> Rpoints(j).X And Rpoints(l).Y <> Rpoints(j).Y Then
                                        Call Oncenterline2A(CLx, CLy, clr, cldl, cls, BearingRoad, Rpoints(j).X, Rpoints(j).Y, snapTD, d, dentro, 0, 0)
                                        If Math.Abs(d) < tolerance1 And dentro = 1 Then
                                            Call GetRoadName(Road(y), Road2)
                                            Return True
                                        End If
                                    End If
                                Next j


                            End If
                        Next y
                        ' The centerline arrays now hold another road's data, so the scan of road
                        ' k stops here and the next road is loaded fresh; without this exit, the
                        ' remaining points would be tested against the wrong road.
                        Exit For
                    End If
                Next l

            Next k


        End If

        Exit Function
errHandler:
        ' rs is already Nothing after the normal close, so only an error during the query closes
        ' it here, and the function then returns False.
        If Not rs Is Nothing Then rs.Close()
        Err()
    End Function

End Module

' Writes polyline vertices as breakline or point records. Each vertex gets a sequential "dis" id
' from the shared counter ii and is printed as five lines to file number 1. When FLG is 6, the
' vertex is also added to CurTDlist. Filter_LW_Breakline2 reads a live entity, and
' Filter_LW_Breakline does the same from a prepared FilteringData. Both call WriteTO with the
' vertex count and closed flag before the vertices, and for closed polylines both repeat the first
' vertex under its original id. Filter_LW_Polyline either hands off to Filter_LW_Breakline when
' Break is 1 or adds thinned, window-filtered vertices to the list as plain points.
Imports CIVIL3D.Civil3dApplication
Imports System.IO.Compression
Imports System.Drawing.Drawing2D
Imports System.IO.DirectoryInfo
Imports System.IO.Path
Imports System.IO.File
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports Alrevan.MyTopo
Imports Alrevan.MODULE1
Imports Alrevan.MODULE4
Partial Module GeneralFiltering

    '-------------------------------------------------------------------- LW Breakline

    Function Filter_LW_Breakline2(ByVal objEntity)
        ' Any error jumps to Err_ and leaves at once; records already printed stay in the file,
        ' and the return value is False on every path.
        On Error GoTo Err_
        Dim objExplode
        Dim Point As Object
        Dim eScriptExit, tb, APnum, k As Object
        Dim PointData As String = Space(80)
        Dim PointName As String = Space(10)
        Dim Num As String
        Dim X As String
        Dim Y As String
        Dim Z As String
        Dim Prof As String
        Dim str_ As String
        Dim i As Byte
        Dim DATI(2) As Double
        Dim m As Integer
        Dim Closed As Short
        Dim curElevation As Object
        Dim eVertices As Object
        Dim ePoint As Object

        Filter_LW_Breakline2 = False

        ' The BricscadVersion branch reads a 1-based coordinate collection whose items carry X, Y
        ' and z; the other branch reads a flat array of alternating X and Y values.
        If BricscadVersion = True Then
            If objEntity.closed = True Then
                Closed = 1
            Else
                Closed = 0
            End If

            ' WriteTO gets the vertex count and the 0/1 closed flag before any vertex record is
            ' printed.
            WriteTO(objEntity.coordinates.count, Closed)

            Addcounter = Addcounter + 1
            eVertices = objEntity.coordinates
            ' The whole polyline is written at the first vertex's z, so every record shares one
            ' elevation.
            curElevation = eVertices.Item(1).z

            For Point = 1 To eVertices.count
                ii = ii + 1
                ' Each vertex becomes five lines: the id "dis" plus the incremented ii, then X, Y,
                ' the elevation and a trailing 0.
                PrintLine(1, "dis" & ii)
                PrintLine(1, makeC(eVertices.Item(Point).X))
                PrintLine(1, makeC(eVertices.Item(Point).Y))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
                '------------------------------------------------------------------ вывод в СД
                PointData = Space(80)
                PointName = Space(10)
                PointName = LSet(ii, Len(PointName))
                Mid$(PointData, 1, 10) = "dis" & ii
                Num = "dis" & ii
                PointName = Space(10)
                ePoint = eVertices.Item(Point)
                PointName = LSet(makeC(ePoint.X), Len(PointName))
                Mid$(PointData, 11, 10) = PointName
                X = PointName
                PointName = Space(10)
                PointName = LSet(makeC(eVertices.Item(Point).Y), Len(PointName))
                Mid$(PointData, 22, 10) = PointName
                Y = PointName
                PointName = Space(10)
                ' When curElevation is -5000, Z is never assigned, so the list item gets no Z
                ' value.
                If curElevation <> -5000 Then
                    PointName = LSet(makeC(curElevation), Len(PointName))
                    Mid$(PointData, 33, 10) = PointName
                    Z = PointName
                End If
                If FLG = 6 Then
                    AddItemtoTDlist(Num, X, Y, Z, "", CurTDlist)
                End If
            Next
            If Closed = 1 Then
                ' Reuses the first vertex's id: with ii at 10 before the loop and 4 vertices, the
                ' loop ends at 14 and APnum is 14 - 4 + 1 = 11, so the closing record is dis11
                ' again.
                APnum = ii - eVertices.count + 1
                PrintLine(1, "dis" & APnum)
                PrintLine(1, makeC(eVertices.Item(1).X))
                PrintLine(1, makeC(eVertices.Item(1).Y))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
            End If
        Else
            If objEntity.closed = True Then
                Closed = 1
            Else
                Closed = 0
            End If
            ' Coordinates hold X,Y pairs, so with UBound 7 the count is (7 + 1) / 2 = 4 vertices.
            WriteTO(((UBound(objEntity.coordinates) + 1) / 2), Closed)

            Addcounter = Addcounter + 1
            ' Explode serves only to read the elevation from the first segment's start point; each
            ' piece is then erased so the exploded segments do not remain.
            objExplode = objEntity.Explode()
            curElevation = objExplode(0).startpoint(2)
            For k = 0 To UBound(objExplode)
                objExplode(k).Erase()
            Next
            eVertices = objEntity.coordinates
            ' Point steps by 2, so Point is the X index and Point + 1 the matching Y.
            For Point = 0 To UBound(eVertices) Step 2
                ii = ii + 1
                PrintLine(1, "dis" & ii)
                PrintLine(1, makeC(eVertices(Point)))
                PrintLine(1, makeC(eVertices(Point + 1)))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
                '------------------------------------------------------------------ вывод в СД
                PointData = Space(80)
                PointName = Space(10)
                PointName = LSet(ii, Len(PointName))
                Mid$(PointData, 1, 10) = "dis" & ii
                Num = "dis" & ii
                PointName = Space(10)
                PointName = LSet(makeC(eVertices(Point)), Len(PointName))
                Mid$(PointData, 11, 10) = PointName
                X = PointName
                PointName = Space(10)
                PointName = LSet(makeC(eVertices(Point + 1)), Len(PointName))
                Mid$(PointData, 22, 10) = PointName
                Y = PointName
                PointName = Space(10)
                If curElevation <> -5000 Then
                    PointName = LSet(makeC(curElevation), Len(PointName))
                    Mid$(PointData, 33, 10) = PointName
                    Z = PointName
                End If
                If FLG = 6 Then
                    AddItemtoTDlist(Num, X, Y, Z, "", CurTDlist)
                End If
            Next
            If Closed = 1 Then
                ' Same closing-id rule as the other branch, with the vertex count taken from the
                ' array length.
                APnum = ii - ((UBound(eVertices) + 1) / 2) + 1
                PrintLine(1, "dis" & APnum)
                PrintLine(1, makeC(eVertices(0)))
                PrintLine(1, makeC(eVertices(1)))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
            End If
        End If

        Exit Function

Err_:
        Exit Function
    End Function

    '-------------------------------------------------------------------------------
    Sub Filter_LW_Breakline(ByVal filteringItemData As GlobalStructures.FilteringData)

        Dim j As Integer

        Dim pointId As String
        Dim X As String
        Dim Y As String
        Dim Z As String

        Dim i As Integer
        Dim APnum As Integer
        Dim curElevation As Single
        Dim eVertices() As Double

        ' Any exception is swallowed, so a failure mid-loop leaves the records already printed and
        ' ii already advanced.
        Try
            '------------------------------------------------------------------ вывод в СД
            Dim PointData As String = Space(80)
            Dim PointName As String = Space(10)

            Dim Closed As Short
            If filteringItemData.IsPolylineClosed = True Then
                Closed = 1
            Else
                Closed = 0
            End If
            WriteTO(((UBound(filteringItemData.PointsCoordinates) + 1) / 2), Closed)

            Addcounter = Addcounter + 1

            ' Elevation comes from the prepared data rather than from the vertices, and is held as
            ' Single.
            curElevation = filteringItemData.PolylineElevation
            eVertices = filteringItemData.PointsCoordinates
            For j = 0 To UBound(eVertices) Step 2
                ii = ii + 1
                PrintLine(1, "dis" & ii)
                PrintLine(1, makeC(eVertices(j)))
                PrintLine(1, makeC(eVertices(j + 1)))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
                '------------------------------------------------------------------ вывод в СД
                PointData = Space(80)
                PointName = Space(10)
                PointName = LSet(ii, Len(PointName))
                Mid$(PointData, 1, 10) = "dis" & ii
                pointId = "dis" & ii
                PointName = Space(10)
                PointName = LSet(makeC(eVertices(j)), Len(PointName))
                Mid$(PointData, 11, 10) = PointName
                X = PointName
                PointName = Space(10)
                PointName = LSet(makeC(eVertices(j + 1)), Len(PointName))
                Mid$(PointData, 22, 10) = PointName
                Y = PointName
                PointName = Space(10)
                If curElevation <> -5000 Then
                    PointName = LSet(makeC(curElevation), Len(PointName))
                    Mid$(PointData, 33, 10) = PointName
                    Z = PointName
                End If
                If FLG = 6 Then
                    AddItemtoTDlist(pointId, X, Y, Z, "", CurTDlist)
                End If
            Next
            If Closed = 1 Then
                ' Example: ii ending at 14 with an 8-element coordinate array gives 14 - 4 + 1 =
                ' 11, the id of the first vertex.
                APnum = ii - ((UBound(eVertices) + 1) / 2) + 1
                PrintLine(1, "dis" & APnum.ToString)
                PrintLine(1, makeC(eVertices(0)))
                PrintLine(1, makeC(eVertices(1)))
                PrintLine(1, makeC(curElevation))
                PrintLine(1, 0)
            End If
        Catch ex As Exception
        End Try

    End Sub
    '--------------------------------------------------------------------------------------------------
    Sub Filter_LW_Polyline(ByVal filteringItemData As GlobalStructures.FilteringData)

        Dim j As Short

        '------------------------------------------------------------------ вывод в СД

        Dim pointId As String
        Dim PointName As String
        Dim curElevation As Single
        Dim eVertices() As Double

        Try
            ' With Break set to 1 the polyline is written as a breakline instead, and no thinning
            ' or window test happens.
            If Break = 1 Then
                Filter_LW_Breakline(filteringItemData)
                Exit Sub
            End If

            ' X and Y hold the last kept vertex; until one is kept they stay at 0,0 for the
            ' distance test.
            Dim X As Double = 0
            Dim Y As Double = 0

            eVertices = filteringItemData.PointsCoordinates

            For j = 0 To UBound(eVertices) Step 2
                curX = makeC(eVertices(j))
                curY = makeC(eVertices(j + 1))
                ' The first vertex skips the distance requirement, and later ones are kept only
                ' when CheckDistance accepts them against the last kept vertex. Because Or and And
                ' don't short-circuit, CheckDistance is still evaluated at j = 0, but its result
                ' is then ignored.
                If j = 0 Or (j > 0 And CheckDistance(curX, curY, X, Y) = True) Then
                    ' With ByWindow on, only vertices for which InsideWin returns True are kept;
                    ' with it off, every vertex that passes the distance test is kept.
                    If ByWindow = False Or (ByWindow = True And InsideWin(curX, curY)) Then
                        ii = ii + 1
                        TotalPoints = TotalPoints + 1

                        ' Ids here are the bare counter value, without the dis prefix used for
                        ' breaklines, and TotalPoints counts each kept point.
                        pointId = ii.ToString

                        curElevation = filteringItemData.PolylineElevation
                        ' At -5000 PointName is never set, so the point goes into the list without
                        ' an elevation.
                        If curElevation <> -5000 Then PointName = makeC(curElevation)

                        AddItemtoTDlist(pointId, curX, curY, PointName, "", CurTDlist)

                        ' The raw coordinates, not the makeC results, become the reference for the
                        ' next distance check.
                        X = eVertices(j)
                        Y = eVertices(j + 1)
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
End Module

' Turns polyline vertices into plain point lists and writes line endpoints out as named points.
' ArcSegmentation walks the vertex coordinates of a selected entity and replaces each bulged (arc)
' segment with points spaced along the arc. It writes the expanded vertex list back into exPoints,
' and it relies on its error handler both to grow its work arrays and to leave the vertex loop.
' The two Filter_Lines_Breaklines routines take a line's start and end point, print each as a
' "dis"-numbered record to file 1 and, when FLG is 6, add both to CurTDlist, optionally only those
' inside the selection window. Both routines share the ii counter, so point names keep increasing
' across calls.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module GeneralFiltering





    ''' <summary>
    ''' Vertices are stored from index 1 in XCords/YCords/ZCords, with Mdistomat2.count as the fill
    ''' level. exPoints is overwritten only when at least one non-zero bulge was found; otherwise
    ''' the caller keeps its points. shown is ByRef, so the segmentation dialog appears only once
    ''' across calls that share the flag.
    ''' </summary>
    Public Sub ArcSegmentation(ByRef exPoints As Object, ByRef SelItem As Object, ByRef shown As Boolean)
        Dim PlParameters As GeneralParameters.Parameters
        Dim nextbulge() As Double
        Dim bulge As Double
        Dim arclenght As Single
        Dim radius As Single
        Dim phimin, phimax As Double
        Dim nexttPx As Double
        Dim nexttPy As Double
        Dim previousPx As Double
        Dim previousPy As Double
        Dim yc As Double
        Dim xc As Double
        Dim phiy As Double
        Dim phix As Double
        Dim ptX, ptY, auxX, auxY As Double
        Dim arcOut1, arcOut2, arcOut3 As Single
        Dim arcFrom, arcTo, arcStep As Object
        Dim arcflag As Boolean
        Dim maxIndex As Object
        Dim vertnum As Short
        Dim h, m, d, p, j, l, r As Object
        Dim k, c, t, PointKoef As Short
        Dim XCords() As Double
        Dim YCords() As Double
        Dim ZCords() As Single
        Dim arcCords() As Double
        Dim pt As Object
        'Get the arc bulges
        On Error GoTo error_handler
        GlobalParams.generalParam.readparameters(PlParameters)
        Mdistomat2.count = 0
        t = SelItem.EntityType
        pt = SelItem.coordinates

        ' Type 24 supplies flat X,Y pairs and types 2 and 23 supply X,Y,Z triples, so PointKoef is
        ' the stride through pt.
        Select Case t
            Case 24
                PointKoef = 2
            Case 2, 23
                PointKoef = 3
        End Select
        ' The loop runs one stride past the last vertex. For example, 6 coordinates with stride 2
        ' give p = 0,2,4,6, and at p = 6 reading pt(6) fails while r = 2, so the handler jumps to
        ' copy_points. That extra step has already bumped Mdistomat2.count, which is why the copy
        ' uses count - 1.
        For p = 0 To UBound(pt) + 1 Step PointKoef
            m = 0
            k = 0
            Dim arcXCords() As Double = Nothing
            Dim arcYCords() As Double = Nothing
            Err.Clear()
            ' r tells the handler how to recover: 1 means grow the work arrays and retry the
            ' failing line, and 2 means the coordinate read ran off the end of pt.
            r = 1
            Mdistomat2.count += 1

            ' Zeroing the slot with r = 1 triggers the resize on an empty or full array before pt
            ' is read.
            XCords(Mdistomat2.count) = 0
            YCords(Mdistomat2.count) = 0
            ZCords(Mdistomat2.count) = 0
            r = 2
            ' X and Y are rounded to two decimals. Z is kept only for type 2, so type 23 vertices
            ' get Z = 0.
            XCords(Mdistomat2.count) = Math.Round(pt(p), 2)
            YCords(Mdistomat2.count) = Math.Round(pt(p + 1), 2)
            Select Case t
                Case 24
                Case 2
                    ZCords(Mdistomat2.count) = pt(p + 2)
            End Select
            ' If GetBulge or Length fails, the slot keeps the 0 it got from the resize and the
            ' segment is treated as straight. The bulge index is the vertex number, p / PointKoef.
            On Error Resume Next
            nextbulge(Mdistomat2.count) = SelItem.GetBulge(p / PointKoef)
            arclenght = SelItem.Length
            On Error GoTo error_handler
            bulge = nextbulge(Mdistomat2.count)

            If Math.Abs(bulge) > 0 Then
                arcflag = True
                If Not shown Then
                    AcadFunctions.SegmentFrom = 2
                    Dim DPlSeg As New DPlanesArcSeg()
                    DPlSeg.ShowDialog()
                    shown = True
                    Cursor.Current = Cursors.Default
                End If
                ' On the last vertex the segment closes back to the first stored vertex, so a
                ' bulge there is expanded as an arc ending at XCords(1).
                If UBound(pt) - PointKoef + 1 <= p Then
                    nexttPx = XCords(1)
                    nexttPy = YCords(1)
                    previousPx = XCords(Mdistomat2.count)
                    previousPy = YCords(Mdistomat2.count)
                Else
                    nexttPx = pt(p + PointKoef)
                    nexttPy = pt(p + PointKoef + 1)
                    previousPx = XCords(Mdistomat2.count)
                    previousPy = YCords(Mdistomat2.count)
                End If
                ' Of the values bulge_IP returns, only radius is used below.
                RoadEXTRAC.bulge_IP(previousPx, previousPy, nexttPx, nexttPy, bulge, phimin, phimax, radius, phix, phiy, yc, xc)
                r = 1
                geom.arcsegment(h, previousPx, previousPy, nexttPx, nexttPy, radius, arcOut1, arcOut2, arcOut3, 0, 0)
                GlobalParams.generalParam.readparameters(PlParameters)
                ' vertnum only sets how far the handler grows the arrays; a value of 0 becomes 10
                ' there.
                vertnum = Int(arclenght / PlParameters.PlaneSegmentArcDelta)
                ' Worked example with arcOut2 = 10 and delta = 3: a negative bulge gives j = 0,3,6
                ' and a positive bulge gives j = 7,4,1. Either way three points are placed, at m =
                ' 3, 6 and 9.
                If bulge > 0 Then
                    arcFrom = arcOut2 - PlParameters.PlaneSegmentArcDelta
                    arcTo = 0
                    arcStep = -PlParameters.PlaneSegmentArcDelta
                Else
                    arcFrom = 0
                    arcTo = arcOut2 - PlParameters.PlaneSegmentArcDelta
                    arcStep = PlParameters.PlaneSegmentArcDelta
                End If
                For j = arcFrom To arcTo Step arcStep
                    ' For a negative bulge, points are measured from the previous vertex toward
                    ' the next and appended directly. For a positive bulge, onarc gets the
                    ' endpoints swapped, and the points are buffered and later appended in reverse
                    ' so the list still runs from the previous vertex to the next.
                    If bulge < 0 Then
                        m = m + PlParameters.PlaneSegmentArcDelta
                        geom.onarc(previousPx, previousPy, nexttPx, nexttPy, radius, m, ptX, ptY, auxX, auxY)
                        Mdistomat2.count += 1
                        XCords(Mdistomat2.count) = ptX
                        YCords(Mdistomat2.count) = ptY
                    Else
                        m = m + PlParameters.PlaneSegmentArcDelta
                        ptX = 0
                        ptY = 0
                        geom.onarc(nexttPx, nexttPy, previousPx, previousPy, radius, m, ptX, ptY, auxX, auxY)
                        k = k + 1
                        ReDim Preserve arcXCords(k)
                        ReDim Preserve arcYCords(k)
                        arcXCords(k) = ptX
                        arcYCords(k) = ptY
                    End If
                Next
                'add the arc points reversed
                If k > 0 Then
                    For l = k To 1 Step -1
                        Mdistomat2.count = Mdistomat2.count + 1
                        If UBound(XCords) < Mdistomat2.count Then
                            ReDim Preserve XCords(Mdistomat2.count)
                            ReDim Preserve YCords(Mdistomat2.count)
                            ReDim Preserve ZCords(Mdistomat2.count)
                        End If
                        XCords(Mdistomat2.count) = arcXCords(l)
                        YCords(Mdistomat2.count) = arcYCords(l)
                    Next
                End If
            End If
        Next
        'copy the converted polyline
copy_points:
        ' Because count includes the extra step, count - 1 vertices are copied. For example, count
        ' = 5 with stride 3 fills exPoints(0..11). Arc points never get a Z, so their Z stays 0.
        If arcflag Then
            Select Case t
                Case 24
                    PointKoef = 2
                    ReDim exPoints((2 * (Mdistomat2.count - 1)) - 1)
                    maxIndex = 2 * (Mdistomat2.count - 1)
                Case 2, 23
                    PointKoef = 3
                    ReDim exPoints((3 * (Mdistomat2.count - 1)) - 1)
                    maxIndex = 3 * (Mdistomat2.count - 1)
            End Select
            c = 1
            For d = 0 To maxIndex - 1 Step PointKoef
                exPoints(d) = XCords(c)
                exPoints(d + 1) = YCords(c)
                If PointKoef = 3 Then exPoints(d + 2) = ZCords(c)
                c = c + 1
            Next
        End If
        Exit Sub
' Only errors 9 and 91 are handled. With r = 1 the arrays grow to p + vertnum and Resume retries
' the failed statement. Any other error leaves the sub without touching exPoints.
error_handler:
        Err()
        Select Case Err.Number
            Case 9, 91
                If vertnum = 0 Then vertnum = 10
                Select Case r
                    Case 1
                        ReDim Preserve XCords(p + vertnum)
                        ReDim Preserve YCords(p + vertnum)
                        ReDim Preserve ZCords(p + vertnum)
                        ReDim Preserve nextbulge(p + vertnum)
                        ReDim Preserve arcCords(p + vertnum)
                        Resume
                    Case 2
                        Resume copy_points
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Coordinates 0-2 are the start point (P3) and 3-5 the end point (P1). For each point, file 1
    ''' gets the name, x, y, z and 0 on separate lines, and 10-character fields are built for the TD
    ''' list. Any exception is swallowed, so lines already printed stay in the file.
    ''' </summary>
    Public Sub Filter_Lines_Breaklines(ByVal filteringItemData As GlobalStructures.FilteringData)
        Dim SDataLine As String
        Dim SDatal0 As String
        Dim SDatal1 As String
        Dim l1(2) As Double
        Dim l2(2) As Double
        Dim P1name As String
        Dim P1x As String
        Dim P1y As String
        Dim P1z As String
        Dim P3name As String
        Dim P3x As String
        Dim P3y As String
        Dim P3z As String
        Try
            Dim descript As Short = 0
            WriteTO(2, descript)

            Addcounter += 1

            SDatal0 = Space(80)
            SDatal1 = Space(10)
            '---just dummy   for skipable data
            ii = ii + 1

            PrintLine(1, "dis" & ii)
            SDatal1 = Space(10)
            ' LSet pads or cuts to 10 characters, and Mid writes into the 80-character record:
            ' name at column 1, x at 11, y at 22, z at 33, with one blank between fields.
            SDatal1 = LSet("dis" & ii, Len(SDatal1))
            Mid(SDatal0, 1, 10) = SDatal1
            P3name = SDatal1
            Array.Copy(filteringItemData.PointsCoordinates, 0, l2, 0, 3)
            PrintLine(1, makeC(l2(0)))  '  0.000
            PrintLine(1, makeC(l2(1)))  ' 0.000
            PrintLine(1, makeC(l2(2)))  ' 0.000   '#
            PrintLine(1, 0)
            SDatal1 = Space(10)
            SDatal1 = LSet(makeC(l2(0)), Len(SDatal1))
            Mid(SDatal0, 11, 10) = SDatal1

            P3x = SDatal1

            SDatal1 = Space(10)
            SDatal1 = LSet(makeC(l2(1)), Len(SDatal1))
            Mid(SDatal0, 22, 10) = SDatal1

            P3y = SDatal1
            SDatal1 = Space(10)
            ' When Z equals -5000 the z field stays blank and P3z is left as Nothing for
            ' AddItemtoTDlist. The printed line still carries the value.
            If l2(2) <> -5000 Then
                SDatal1 = LSet(makeC(l2(2)), Len(SDatal1))
                Mid(SDatal0, 33, 10) = SDatal1

                P3z = SDatal1
            End If

            SDataLine = SDatal0


            Array.Copy(filteringItemData.PointsCoordinates, 3, l1, 0, 3)
            ii = ii + 1

            PrintLine(1, "dis" & ii)
            SDatal0 = Space(80)
            SDatal1 = Space(10)
            SDatal1 = LSet("dis" & ii, Len(SDatal1))
            Mid(SDatal0, 1, 10) = SDatal1

            P1name = SDatal1
            PrintLine(1, makeC(l1(0)))  '  0.000
            PrintLine(1, makeC(l1(1)))  ' 0.000
            PrintLine(1, makeC(l1(2)))  ' 0.000   '#
            PrintLine(1, 0)
            SDatal1 = Space(10)
            SDatal1 = LSet(makeC(l1(0)), Len(SDatal1))
            Mid(SDatal0, 11, 10) = SDatal1
            P1x = SDatal1
            SDatal1 = Space(10)
            SDatal1 = LSet(makeC(l1(1)), Len(SDatal1))
            Mid(SDatal0, 22, 10) = SDatal1
            P1y = SDatal1
            SDatal1 = Space(10)
            If l1(2) <> -5000 Then
                SDatal1 = LSet(makeC(l1(2)), Len(SDatal1))
                Mid(SDatal0, 33, 10) = SDatal1

                P1z = SDatal1

            End If

            ' Only when FLG = 6 do points reach CurTDlist. With ByWindow, each endpoint is tested
            ' separately, so a line may add two, one or no points.
            If FLG = 6 Then
                If ByWindow Then
                    If InsideWin(l2(0), l2(1)) Then MyTopo.AddItemtoTDlist(P3name, P3x, P3y, P3z, "", CurTDlist)
                    If InsideWin(l1(0), l1(1)) Then MyTopo.AddItemtoTDlist(P1name, P1x, P1y, P1z, "", CurTDlist)
                Else
                    MyTopo.AddItemtoTDlist(P3name, P3x, P3y, P3z, "", CurTDlist)
                    MyTopo.AddItemtoTDlist(P1name, P1x, P1y, P1z, "", CurTDlist)
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Produces the same file lines and TD entries as Filter_Lines_Breaklines, but reads the points
    ''' late-bound from the entity. Any error jumps to the end, skipping the remaining output for
    ''' this entity.
    ''' </summary>
    Public Function Filter_Lines_Breaklines2(objEntity As Object) As Object
        On Error GoTo error_handler
        Dim SDataLine As String
        Dim SDatal0 As String
        Dim SDatal1 As String
        Dim l1(2) As Double
        Dim l2(2) As Double
        Dim P1name As String
        Dim P1x As String
        Dim P1y As String
        Dim P1z As String
        Dim P3name As String
        Dim P3x As String
        Dim P3y As String
        Dim P3z As String
        Dim descript As Short = 0
        WriteTO(2, descript)

        Addcounter += 1

        SDatal0 = Space(80)
        SDatal1 = Space(10)
        '---just dummy   for skipable data
        ii = ii + 1

        PrintLine(1, "dis" & ii)
        SDatal1 = Space(10)
        SDatal1 = LSet("dis" & ii, Len(SDatal1))
        Mid(SDatal0, 1, 10) = SDatal1
        P3name = SDatal1
        If MODULE11.BricscadVersion Then
            ' CopyArray replaces l2 with the start point array, so indexes 0-2 are X, Y, Z as in
            ' the first routine.
            l2 = VB6.CopyArray(objEntity.startpoint)
        Else
            l2 = VB6.CopyArray(objEntity.startpoint)
        End If
        PrintLine(1, makeC(l2(0)))  '  0.000
        PrintLine(1, makeC(l2(1)))  ' 0.000
        PrintLine(1, makeC(l2(2)))  ' 0.000   '#
        PrintLine(1, 0)
        SDatal1 = Space(10)
        SDatal1 = LSet(makeC(l2(0)), Len(SDatal1))
        Mid(SDatal0, 11, 10) = SDatal1

        P3x = SDatal1

        SDatal1 = Space(10)
        SDatal1 = LSet(makeC(l2(1)), Len(SDatal1))
        Mid(SDatal0, 22, 10) = SDatal1

        P3y = SDatal1
        SDatal1 = Space(10)
        If l2(2) <> -5000 Then
            SDatal1 = LSet(makeC(l2(2)), Len(SDatal1))
            Mid(SDatal0, 33, 10) = SDatal1

            P3z = SDatal1
        End If

        SDataLine = SDatal0


        If MODULE11.BricscadVersion Then
            l1 = VB6.CopyArray(objEntity.endpoint)
        Else
            l1 = VB6.CopyArray(objEntity.endpoint)
        End If
        ii = ii + 1

        PrintLine(1, "dis" & ii)
        SDatal0 = Space(80)
        SDatal1 = Space(10)
        SDatal1 = LSet("dis" & ii, Len(SDatal1))
        Mid(SDatal0, 1, 10) = SDatal1

        P1name = SDatal1
        PrintLine(1, makeC(l1(0)))  '  0.000
        PrintLine(1, makeC(l1(1)))  ' 0.000
        PrintLine(1, makeC(l1(2)))  ' 0.000   '#
        PrintLine(1, 0)
        SDatal1 = Space(10)
        SDatal1 = LSet(makeC(l1(0)), Len(SDatal1))
        Mid(SDatal0, 11, 10) = SDatal1
        P1x = SDatal1
        SDatal1 = Space(10)
        SDatal1 = LSet(makeC(l1(1)), Len(SDatal1))
        Mid(SDatal0, 22, 10) = SDatal1
        P1y = SDatal1
        SDatal1 = Space(10)
        ' As for the start point, a Z of -5000 leaves P1z blank while file 1 still receives the
        ' number.
        If l1(2) <> -5000 Then
            SDatal1 = LSet(makeC(l1(2)), Len(SDatal1))
            Mid(SDatal0, 33, 10) = SDatal1

            P1z = SDatal1

        End If

        If FLG = 6 Then
            If ByWindow Then
                If InsideWin(l2(0), l2(1)) Then MyTopo.AddItemtoTDlist(P3name, P3x, P3y, P3z, "", CurTDlist)
                If InsideWin(l1(0), l1(1)) Then MyTopo.AddItemtoTDlist(P1name, P1x, P1y, P1z, "", CurTDlist)
            Else
                MyTopo.AddItemtoTDlist(P3name, P3x, P3y, P3z, "", CurTDlist)
                MyTopo.AddItemtoTDlist(P1name, P1x, P1y, P1z, "", CurTDlist)
            End If
        End If
        Exit Function
error_handler:
    End Function
End Module

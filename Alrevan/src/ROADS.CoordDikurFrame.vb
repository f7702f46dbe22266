' Lays out a chain of four-corner frames along a road between the stations start1 and end1. It
' writes their corners to bordercor2.Border and their start and end stations to DistFrame.
' CoordDikurFrame loads the road through GEtRoadData and samples it into tay (centreline x, y,
' station) and LeftNorm (two edge points per sample). The samples come either from database
' offsets at the stations chosen in rows3/rows4 or, as a fallback, from points every 20 units at
' fixed offsets of 16 and -16. After sizing the frame from LenFrame and scale1, it either widens
' one frame over the whole range until it stops crossing the edges, or places frames one after
' another, shifting each new one back 5 units per try until LineLine2 crossing tests against the
' previous frame pass. CreateFrameBorder fills the corner array INTERZ, four columns per frame,
' and the module-level WidFrame, DistFrame, KivunRishon, rows3 and bordercor2 carry state in and
' out.
Partial Module ROADS
    ''' <summary>
    ''' str2, LenFrame and NoBorderFlag come back changed. str2 gains the Globalvalue prefix when
    ''' the border pass runs. LenFrame becomes the scaled frame length, the covered range in the
    ''' single-frame case, or 0 when the first frame finds no crossing. NoBorderFlag becomes True
    ''' whenever the fixed-offset fallback is used. Smesh is subtracted from every next start
    ''' station.
    ''' </summary>
    Public Sub CoordDikurFrame(ByVal start1 As Single, ByVal end1 As Single, ByRef str2 As String, ByRef left2 As Single, ByRef right2 As Single, ByRef LenFrame As Single, ByRef scale1 As Short, ByRef NoBorderFlag As Boolean, ByRef Smesh As Single)
        Dim POintXF As Object, POintYF As Object
        Dim i3 As Object, j As Object
        Dim OnLine1 As Object
        Dim PointX22 As Object, PointY22 As Object
        Dim dist2 As Object, dist3 As Object
        Dim Kivun As Object
        Dim Notloop As Object
        Dim StRow As Object
        Dim SecondIf As Object
        Dim PointX() As Double, PointY() As Double
        Dim streeets() As Single, Streeets2() As Single, ang2() As Single
        Dim index1 As Short
        Dim TableArr() As String
        Dim datar1 As Double, datar2 As Double
        Dim Dist3svef As Single
        Dim parameters1 As GeneralParameters.Parameters
        ' tay(n, 1), tay(n, 2) and tay(n, 3) are the centreline x, y and station of sample n. The
        ' station searches below look for the n with tay(n, 3) <= s <= tay(n + 1, 3).
        Dim tay(,) As Double
        ' INTERZ(1, c) and INTERZ(2, c) hold x and y of corner column c as CreateFrameBorder fills
        ' them. Frame k, counted from 0, owns columns 4k + 1 to 4k + 4. Once LineSnd frames exist,
        ' the last one is addressed as LineSnd * 4 minus 3 to 0 and the next one as LineSnd * 4
        ' plus 1 to 4.
        Dim INTERZ(,) As Double
        Dim LeftNorm(,) As Double
        Dim RS1 As DAO.Recordset
        Dim theNorm, shula1, smesh1 As Short
        Dim ShuraOfPoint1, ShulaOfPoint1, shula2, shulaend, shulaStart, ShulaMN As Short
        Dim dist11, dist22 As Double
        Dim SifLine1, SifLine2 As Short
        Dim PointX2, PointY2, PointX3, PointY3 As Double
        Dim PointXEnd As Single
        Dim isLinem1, isLinem2, isLinem22, LineSnd As Short
        Dim PointXMN, PointYMN As Double
        Dim newShurA, is2, SofShura, IS1 As Short
        Dim Dist4 As Single
        Dim ReqDist As Single
        Dim offset1 As Single
        Dim dista2, dista3 As Double
        Dim Dist1svef, Dist2svef As Single
        Dim StopNow, NotMore, IncExit, GudLine As Boolean
        Dim Shura, PoseftAv1, Poseftav, Poseftmin As Short
        Dim startdist, StartDistY As Double
        Dim Bordflag As Short
        Dim StofinReal As Single = start1
        Dim EndStf As Single = end1
        ' StartStsdfrom is read from the Dist1 text box of RoadsVAList through PortVal. It is only
        ' used to decide whether the single-frame case looks up the segment holding EndStf.
        Dim StartStsdfrom As Single = PortVal(RoadsVAList.Dist1.Text)

        ' Of the parameters read here, only Framemode is used, to choose the length reduction
        ' below.
        GlobalParams.generalParam.readparameters(parameters1)

        ' From here on, run-time errors jump to ERR_Renamed; an error raised by readparameters or
        ' PortVal above is not caught by it.
        On Error GoTo ERR_Renamed
        Dim TableStr As String = Globalvalue
        Dim IfCold As Boolean = False
        Dim Color1 As String = ""
        ' GEtRoadData fills PointX, PointY, streeets, ang2, Streeets2 and index1, which every
        ' OnCenterLine, RoadStation and Oncenterline2 call below receives.
        GEtRoadData(TableArr, PointX, PointY, streeets, ang2, Streeets2, index1, TableStr, IfCold, Color1)

        ' When GEtRoadData leaves index1 at 1, nothing is laid out: index1 is reset to 0 and the
        ' routine returns before any ByRef argument or shared array is touched.
        If index1 = 1 Then
            index1 = 0
            Exit Sub
        End If

        Bordflag = 0
        NotMore = False
        IncExit = False
        GudLine = False
        ReqDist = 0
        ' This small allocation keeps LeftNorm(1, 1) in range for the fallback test below even
        ' when the border pass is skipped, because VB's Or evaluates both sides and reads that
        ' element whatever NoBorderFlag is.
        ReDim LeftNorm(1, 1)

        If Not NoBorderFlag Then
            ' LeftNorm keeps two rows per station, row 2n - 1 for one edge and row 2n for the
            ' other. They sit beside tay row n, which holds the centreline x, y and station.
            ' smesh1 advances by 2 with every station kept to keep that pairing.
            ReDim LeftNorm(UBound(rows3, 1) * 2, 2)
            ReDim tay(UBound(rows3, 1), 3)
            smesh1 = 1
            ' str2 is ByRef, so the caller also sees the Globalvalue prefix added here; the query
            ' below uses the prefixed name as its table.
            str2 = Globalvalue + str2

            shula1 = 0
            theNorm = 1
            ' shula1 counts the stations not chosen (rows4 not 2), which are skipped, so tay and
            ' LeftNorm hold only the chosen stations.
            Do Until theNorm + shula1 > UBound(rows3, 1)
                ' theNorm is the next free row of tay and LeftNorm's pair, while theNorm + shula1
                ' walks rows3 and rows4, so the loop ends after every entry up to UBound(rows3)
                ' has been looked at.
                If rows4(theNorm + shula1) = 2 Then
                    StRow = rows3(theNorm + shula1)
                    ' Both the stored st and the station are passed through CDBL, so the match is
                    ' numeric; only rows whose indexput is 1 or 81 are returned.
                    RS1 = db.OpenRecordset("select distinct * from " & str2 & " where CDBL(st)=CDBL('" & StRow & "') and ( indexput = 81 or indexput = 1 )")
                    ' Database offsets are used only when exactly two rows come back. Any other
                    ' count, including none, falls to the fixed offsets 16 and -16 at the station
                    ' taken from rows3.
                    If RS1.RecordCount = 2 Then
                        For j = 1 To 2
                            datar1 = 0
                            datar2 = 0
                            ReqDist = RS1.Fields.Item("st").Value
                            offset1 = RS1.Fields.Item("offset").Value
                            If RS1.Fields.Item("INDEXPUT").Value = 1 Then
                                ' The offset passed is the negated database offset, shifted by
                                ' left2 for indexput 1 and by right2 otherwise. With offset 5 and
                                ' left2 2 this is -3; with offset 5 and right2 2 it is -7.
                                OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, -1 * (offset1 - left2), datar1, datar2, Dist3svef)
                            Else
                                OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, -1 * (offset1 + right2), datar1, datar2, Dist3svef)
                            End If

                            ' A result of 0, 0 is not stored, so that LeftNorm slot keeps 0. For
                            ' the first sample, a 0 left in LeftNorm(1, 1) later switches the
                            ' whole routine to fallback sampling.
                            If datar1 <> 0 Or datar2 <> 0 Then
                                If RS1.Fields.Item("INDEXPUT").Value = 1 Then
                                    ' makeC is applied only to these database-derived edge points;
                                    ' the fixed-offset points are stored as OnCenterLine returns
                                    ' them.
                                    LeftNorm(smesh1, 1) = makeC(datar1)
                                    LeftNorm(smesh1, 2) = makeC(datar2)
                                Else
                                    LeftNorm(smesh1 + 1, 1) = makeC(datar1)
                                    LeftNorm(smesh1 + 1, 2) = makeC(datar2)
                                End If

                            End If
                            RS1.MoveNext()

                        Next

                        ' ReqDist is the st of the last row read, which equals this station
                        ' because the query filtered on st. Offset 0 gives the centreline point
                        ' kept in tay.
                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 0, datar1, datar2, Dist3svef)
                        tay(theNorm, 1) = datar1
                        tay(theNorm, 2) = datar2
                        tay(theNorm, 3) = ReqDist
                        theNorm = theNorm + 1

                    Else
                        ' Without two rows, the station comes straight from rows3 and both edges
                        ' sit 16 units either side.
                        ReqDist = StRow
                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 0, datar1, datar2, Dist3svef)
                        tay(theNorm, 1) = datar1
                        tay(theNorm, 2) = datar2
                        tay(theNorm, 3) = ReqDist

                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 16, datar1, datar2, Dist3svef)
                        LeftNorm(smesh1, 1) = datar1
                        LeftNorm(smesh1, 2) = datar2
                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, -16, datar1, datar2, Dist3svef)
                        LeftNorm(smesh1 + 1, 1) = datar1
                        LeftNorm(smesh1 + 1, 2) = datar2
                        theNorm = theNorm + 1
                    End If
                    ' smesh1 moves on by 2 for every kept station, even when a database edge point
                    ' was skipped, so LeftNorm rows stay paired with tay rows.
                    RS1.Close()
                    smesh1 = smesh1 + 2
                Else
                    shula1 = shula1 + 1
                End If
            Loop
        End If

        If Not NoBorderFlag Then
            ' The number of chosen stations kept in tay.
            ShulaOfPoint1 = UBound(rows3, 1) - shula1
        End If

        ' Fallback sampling is used when the caller asked for no border pass, when the first edge
        ' point is missing, or when 2 or fewer stations were kept. NoBorderFlag is set True so the
        ' caller sees the switch.
        If NoBorderFlag Or LeftNorm(1, 1) = 0 Or ShulaOfPoint1 <= 2 Then
            NoBorderFlag = True
            smesh1 = 1
            ' This call only serves to obtain Dist3svef, which the sampling treats as the last
            ' station because every ReqDist is clamped to it.
            OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 0, datar1, datar2, Dist3svef)
            ' Samples are 20 units apart plus one extra. With Dist3svef 95, shulaStart is
            ' Int(4.75) + 2 = 6, giving stations 0, 20, 40, 60, 80 and 95.
            shulaStart = Int(Dist3svef / 20) + 2
            ReDim tay(shulaStart, 3)
            ReDim LeftNorm(shulaStart * 2, 2)
            ' ReDim without Preserve discards the old contents of the shared rows3; only its new
            ' bound is read, as the sample count.
            ReDim rows3(shulaStart)
            ShulaOfPoint1 = UBound(rows3, 1)
            ReqDist = 0

            For shula1 = 1 To shulaStart
                OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 0, datar1, datar2, Dist3svef)
                tay(shula1, 1) = datar1
                tay(shula1, 2) = datar2
                tay(shula1, 3) = ReqDist
                ' Fallback edge points sit 16 and -16 from the centreline, the odd row for 16 and
                ' the even row for -16.
                OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, 16, datar1, datar2, Dist3svef)
                LeftNorm(smesh1, 1) = datar1
                LeftNorm(smesh1, 2) = datar2
                OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, ReqDist, -16, datar1, datar2, Dist3svef)
                LeftNorm(smesh1 + 1, 1) = datar1
                LeftNorm(smesh1 + 1, 2) = datar2

                smesh1 = smesh1 + 2

                ' The last sample is clamped to Dist3svef so it lands on the end. When Dist3svef
                ' is a multiple of 20, the last two samples share a station; for 100 they are 100
                ' and 100.
                If ReqDist + 20 > Dist3svef Then
                    ReqDist = Dist3svef
                Else
                    ReqDist = ReqDist + 20
                End If
            Next

        End If

        ' WidFrame is set only for the seven listed LenFrame values and otherwise keeps its
        ' previous value. With LenFrame 28 and scale1 100 it becomes 236 / 60, about 3.93.
        Select Case LenFrame
            Case 28
                WidFrame = (236 / 60 * scale1) / 100
            Case 40
                WidFrame = (416 / 60 * scale1) / 100
            Case 56
                WidFrame = (656 / 60 * scale1) / 100
            Case 80
                WidFrame = (976 / 60 * scale1) / 100
            Case 112
                WidFrame = (1456 / 60 * scale1) / 100
            Case 25
                WidFrame = (216 / 60 * scale1) / 100
            Case 35
                WidFrame = (356 / 60 * scale1) / 100
        End Select

        ' With LenFrame 28 and scale1 100, the scaled length is 26 when Framemode is 2 and 16
        ' otherwise.
        If parameters1.Framemode = 2 Then
            LenFrame = (LenFrame - 2) * scale1 / 100
        Else
            LenFrame = (LenFrame - 12) * scale1 / 100
        End If

        ' A negative result selects the single-frame case; for example, any LenFrame below 12
        ' outside Framemode 2 does so.
        If LenFrame < 0 Then
            NotMore = True
            LenFrame = Dist3svef + 10
        End If

        Shura = 0

        ' One frame spans StofinReal to EndStf, and its width grows in steps of 10 until no tested
        ' side crosses an edge.
        If NotMore = True Then
            ' SifLine1 starts at 1 only so the widening loop runs at least once.
            SifLine1 = 1
            shulaend = ShulaOfPoint1
            ReDim INTERZ(2, 1)
            ' With a nonzero start, the frame begins at the sample whose segment holds StofinReal,
            ' written over PointX(1) and PointY(1).
            If Not StofinReal = 0 Then
                For shula1 = 1 To ShulaOfPoint1 - 1
                    If tay(shula1, 3) <= StofinReal And tay(shula1 + 1, 3) >= StofinReal Then
                        ShuraOfPoint1 = shula1
                        Exit For

                    End If
                Next
                PointX(1) = tay(ShuraOfPoint1, 1)
                PointY(1) = tay(ShuraOfPoint1, 2)
            Else
                ' With start 0, PointOnLine gets the first road point, the second sample and -10,
                ' and its result replaces PointX(1) and PointY(1) as the frame start.
                datar1 = tay(2, 1)
                datar2 = tay(2, 2)
                PointOnLine(OnLine1, PointX(1), PointY(1), datar1, datar2, -10, PointX(1), PointY(1))
            End If

            ' shulaend stays at the last sample unless EndStf is below StartStsdfrom, in which
            ' case it becomes the segment holding EndStf.
            If EndStf < StartStsdfrom Then
                For shula1 = 1 To ShulaOfPoint1 - 1
                    If tay(shula1, 3) <= EndStf And tay(shula1 + 1, 3) >= EndStf Then
                        shulaend = shula1
                        Exit For
                    End If
                Next
            End If

            ' The frame covers the whole range plus a margin: from 100 to 300 with scale1 100 this
            ' is 200 + 10 + 5 = 215.
            LenFrame = EndStf - StofinReal + 10 + (5 * scale1 / 100)
            WidFrame = 70

            ' The frame runs from PointX(1), PointY(1) toward the sample at shulaend. DistFrame
            ' holds 0, the start station and the end station.
            datar1 = tay(shulaend, 1)
            datar2 = tay(shulaend, 2)
            ReDim DistFrame(2)
            DistFrame(0) = 0
            DistFrame(1) = StofinReal
            DistFrame(2) = EndStf

            While SifLine1 <> 0

                ' Each pass rebuilds the four corners with the current WidFrame. SofShura, as left
                ' by CreateFrameBorder, picks which corner pair is tested.
                CreateFrameBorder(PointX(1), PointY(1), datar1, datar2, 4, INTERZ, LeftNorm, ShuraOfPoint1, shulaend, LenFrame, WidFrame, SofShura, Dist4, NoBorderFlag)

                ' Consecutive LeftNorm rows of one parity form an edge polyline. For SofShura 2,
                ' corners 1 and 3 are tested against both edges; otherwise corners 2 and 4. The
                ' first crossing sets SifLine1 to 1, and another pass follows.
                For i3 = 1 To (ShulaOfPoint1 - 1) * 2 Step 2
                    If SofShura = 2 Then
                        LineLine2(INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                        If SifLine1 = 1 Then
                            Exit For
                        End If

                        LineLine2(INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), LeftNorm(i3 + 1, 1), LeftNorm(i3 + 1, 2), LeftNorm(i3 + 3, 1), LeftNorm(i3 + 3, 2), POintXF, POintYF, SifLine1)

                        If SifLine1 = 1 Then
                            Exit For
                        End If

                    Else
                        LineLine2(INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                        If SifLine1 = 1 Then
                            Exit For
                        End If

                        LineLine2(INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), LeftNorm(i3 + 1, 1), LeftNorm(i3 + 1, 2), LeftNorm(i3 + 3, 1), LeftNorm(i3 + 3, 2), POintXF, POintYF, SifLine1)

                        If SifLine1 = 1 Then
                            Exit For
                        End If
                    End If

                Next i3

                ' The loop ends after the first width at which no tested side crosses an edge
                ' segment.
                WidFrame = WidFrame + 10

            End While

            ' The last +10 was added after the passing test, so it is undone before scaling. A
            ' tested width of 90 with scale1 100 gives (90 + 2.4) * 3 / 10 = 27.72.
            WidFrame = WidFrame - 10
            WidFrame = (WidFrame + 2.4 * scale1 / 100) * 3 / 10
            ' LineSnd goes from 0 to 1, so only INTERZ columns 1 to 4 are copied at the end.
            LineSnd = LineSnd + 1

        Else
            ' Here several frames are laid out from StofinReal on. The first is built toward the
            ' sample 140 units past the start, and later ones come from the stepping loop.
            PointX22 = PointX(1)
            PointY22 = PointY(1)

            datar1 = tay(2, 1)
            datar2 = tay(2, 2)
            ReDim DistFrame(2)
            DistFrame(0) = 0

            ' Dist4 is the first road point's distance to the first sample's second edge point
            ' minus its distance to the first edge point. Every CreateFrameBorder call below
            ' receives it.
            dist3 = dist(PointX(1), PointY(1), LeftNorm(1, 1), LeftNorm(1, 2))
            dist2 = dist(PointX(1), PointY(1), LeftNorm(2, 1), LeftNorm(2, 2))
            Dist4 = dist2 - dist3

            PointOnLine(OnLine1, PointX(1), PointY(1), datar1, datar2, -10, PointX(1), PointY(1))

            For shula1 = 1 To ShulaOfPoint1 - 1
                If tay(shula1, 3) <= StofinReal And tay(shula1 + 1, 3) >= StofinReal Then
                    ShuraOfPoint1 = shula1
                    Exit For
                End If
            Next
            ' ShuraOfPoint1 is a local that starts at 0, so a start outside every segment falls
            ' back to segment 1.
            If ShuraOfPoint1 = 0 Then
                ShuraOfPoint1 = 1
            End If

            If StofinReal = 0 Then
                startdist = PointX(1)
                StartDistY = PointY(1)
            Else
                startdist = tay(ShuraOfPoint1, 1)
                StartDistY = tay(ShuraOfPoint1, 2)
            End If

            shulaend = 0
            For shula1 = 1 To ShulaOfPoint1 - 1
                ' shulaend is the segment holding the first frame's end station LenFrame +
                ' StofinReal, or the last segment when none does.
                If tay(shula1, 3) <= LenFrame + StofinReal And tay(shula1 + 1, 3) >= LenFrame + StofinReal Then
                    shulaend = shula1
                    Exit For
                End If
            Next
            If shulaend = 0 Then
                shulaend = ShulaOfPoint1 - 1
            End If

            ShulaMN = 0
            For shula1 = 1 To ShulaOfPoint1 - 1
                ' ShulaMN is the segment holding the station 140 past the start. With samples
                ' every 20 from 0 and StofinReal 0, tay(7, 3) is 120 and tay(8, 3) is 140, so
                ' ShulaMN is 7.
                If tay(shula1, 3) <= 140 + StofinReal And tay(shula1 + 1, 3) >= 140 + StofinReal Then
                    ShulaMN = shula1
                    Exit For
                End If
            Next
            If ShulaMN = 0 Then
                ShulaMN = ShulaOfPoint1 - 1
            End If

            ' INTERZ goes to CreateFrameBorder with the column count 4 for this first frame; later
            ' calls pass (LineSnd + 1) * 4 as frames are added.
            ReDim INTERZ(2, 1)

            datar1 = tay(ShulaMN, 1)
            datar2 = tay(ShulaMN, 2)

            'CREATE
            CreateFrameBorder(startdist, StartDistY, datar1, datar2, 4, INTERZ, LeftNorm, ShuraOfPoint1 - 1, ShulaMN, LenFrame, WidFrame, SofShura, Dist4, NoBorderFlag)

            ShuraOfPoint1 = shulaend

            ' If corners 2 and 4 cross the centreline, SofShura is 1; otherwise, if corners 1 and
            ' 3 cross it, SofShura is 2. The edge tests that follow replace this result when they
            ' find a crossing.
            For i3 = 1 To ShuraOfPoint1
                LineLine2(INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), tay(i3, 1), tay(i3, 2), tay(i3 + 1, 1), tay(i3 + 1, 2), POintXF, POintYF, SifLine1)

                If SifLine1 = 1 Then
                    SofShura = 1
                    Exit For
                End If

            Next

            If SifLine1 = 0 Then
                For i3 = 1 To ShuraOfPoint1
                    LineLine2(INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), tay(i3, 1), tay(i3, 2), tay(i3 + 1, 1), tay(i3 + 1, 2), POintXF, POintYF, SifLine1)

                    If SifLine1 = 1 Then
                        SofShura = 2
                        Exit For
                    End If
                Next
            End If

            ' Odd LeftNorm rows form one edge and even rows the other. Corners 2 and 4 crossing
            ' the odd edge give 1; otherwise corners 1 and 3 crossing the even edge give 2.
            For i3 = 1 To (ShulaOfPoint1 - 1) * 2 Step 2
                LineLine2(INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                If SifLine1 = 1 Then
                    SofShura = 1
                    Exit For
                End If
            Next

            If SifLine1 = 0 Then
                For i3 = 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                    LineLine2(INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                    If SifLine1 = 1 Then
                        SofShura = 2
                        Exit For
                    End If

                Next
            End If

            Shura = SofShura
            ' KivunRishon keeps this side choice for ordering the first frame's corners at the
            ' end.
            KivunRishon = SofShura
            If Shura = 2 Then
                PoseftAv1 = 1
                Poseftav = 3
            Else
                PoseftAv1 = 2
                Poseftav = 4
            End If
            ' shula2 becomes the LeftNorm row of the crossed segment on the chosen side, and
            ' PointOnLine puts the crossing point in PointX2, PointY2.
            If Shura = 1 Then
                For i3 = 1 To (ShulaOfPoint1 - 1) * 2 Step 2
                    LineLine2(INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                    If SifLine1 = 1 Then
                        shula2 = i3
                        PointOnLine(SifLine1, INTERZ(1, 2), INTERZ(2, 2), INTERZ(1, 4), INTERZ(2, 4), POintXF, PointX2, PointY2)

                        Exit For

                    End If
                Next
            Else
                For i3 = 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                    LineLine2(INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                    If SifLine1 = 1 Then
                        shula2 = i3
                        PointOnLine(SifLine1, INTERZ(1, 1), INTERZ(2, 1), INTERZ(1, 3), INTERZ(2, 3), POintXF, PointX2, PointY2)
                        Exit For

                    End If
                Next
            End If

            ' Without an edge crossing, the side between corners 3 and 4 is tested against the
            ' centreline, and the segment found is kept in isLinem22.
            If SifLine1 = 0 Then
                For i3 = 1 To ShulaOfPoint1 - 1
                    LineLine2(INTERZ(1, 3), INTERZ(2, 3), INTERZ(1, 4), INTERZ(2, 4), tay(i3, 1), tay(i3, 2), tay(i3 + 1, 1), tay(i3 + 1, 2), POintXF, POintYF, SifLine1)
                    If SifLine1 = 1 Then
                        isLinem22 = i3

                        PointOnLine(SifLine1, INTERZ(1, 3), INTERZ(2, 3), INTERZ(1, 4), INTERZ(2, 4), POintXF, PointX2, PointY2)
                        Exit For
                    End If
                Next
            End If

            ' SifLine2 has not been set on this path, so this branch runs when the last test found
            ' no crossing. The first frame then stands alone and LenFrame is returned as 0.
            If SifLine1 = 0 And SifLine2 = 0 Then
                DistFrame(2) = PointXEnd
                LineSnd = LineSnd + 1
                LenFrame = 0

            Else
                ' The crossing's sample is read from tay. LeftNorm row r belongs to sample (r + 1)
                ' \ 2, so rows 5 and 6 both map to sample 3.
                If shula2 = 0 Then
                    dista2 = tay(isLinem22, 1)
                    dista3 = tay(isLinem22, 2)
                Else
                    dista2 = tay((shula2 + 1) \ 2, 1)
                    dista3 = tay((shula2 + 1) \ 2, 2)
                End If

                ' IfCloto() selects RoadStation or Oncenterline2 to turn that x, y back into a
                ' station in PointXEnd; the per-frame step later makes the same choice.
                If IfCloto() Then
                    RoadStation(PointX, PointY, streeets, ang2, Streeets2, index1, dista2, dista3, PointXEnd, SifLine1)
                Else
                    Oncenterline2(PointX, PointY, streeets, ang2, index1, dista2, dista3, PointXEnd, 0, SifLine1)
                End If

                Shura = SofShura

                ' The station is capped inside the first frame. With LenFrame 26, StofinReal 100
                ' and scale1 100, a PointXEnd of 130 becomes 121.
                If PointXEnd > LenFrame + StofinReal Then
                    PointXEnd = LenFrame + StofinReal - 5 * scale1 / 100
                End If

                ' DistFrame(2), the first frame's end station, is that capped length unless it
                ' reaches past Dist3svef, in which case the crossing station is used.
                If LenFrame + StofinReal - 5 * scale1 / 100 < Dist3svef Then
                    DistFrame(2) = LenFrame + StofinReal - 5 * scale1 / 100
                Else
                    DistFrame(2) = PointXEnd
                End If

                ' For a start of 0, DistFrame(1) keeps the 0 set by ReDim.
                If Not StofinReal = 0 Then
                    DistFrame(1) = StofinReal
                End If

                ' Dist3svef now serves as the end bound. OnCenterLine overwrites it inside the
                ' loop, which is why it is reset to EndStf before each check.
                Dist3svef = EndStf
                PointXEnd = PointXEnd - Smesh
                LineSnd = 1
                ' Each pass places one more frame starting near PointXEnd and stores its start and
                ' end stations in DistFrame(LineSnd * 2 - 1) and DistFrame(LineSnd * 2).
                While PointXEnd <= Dist3svef
                    isLinem1 = 0
                    isLinem2 = 0
                    Notloop = False
                    ' Kivun counts tries, and try k starts 5 * k units before PointXEnd. Dist1svef
                    ' starts at 100 only so the inner loop is entered; tries end through its Exit
                    ' While statements.
                    Dist1svef = 100
                    Kivun = 0

                    While Dist1svef >= 0

                        ' Start and end both move back 5 per try. With LenFrame 26 and Kivun 2,
                        ' the frame runs from PointXEnd - 10 to PointXEnd + 16.
                        Dist2svef = LenFrame - (5 * Kivun)
                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, PointXEnd - 5 * Kivun, 0, dista2, dista3, Dist3svef)
                        OnCenterLine(PointX, PointY, streeets, ang2, Streeets2, index1, PointXEnd + Dist2svef, 0, dist11, dist22, Dist3svef)
                        shulaend = 0
                        ' There is no Exit For here, so shulaend ends as the last segment holding
                        ' the end station, or as ShulaOfPoint1 when none does.
                        For shula1 = 1 To ShulaOfPoint1 - 1
                            If tay(shula1, 3) <= Dist2svef + PointXEnd And tay(shula1 + 1, 3) >= PointXEnd + Dist2svef Then
                                shulaend = shula1
                            End If
                        Next
                        If shulaend = 0 Then
                            shulaend = ShulaOfPoint1
                        End If

                        For shula1 = 1 To ShulaOfPoint1 - 1
                            If tay(shula1, 3) <= PointXEnd And tay(shula1 + 1, 3) >= PointXEnd Then
                                ShuraOfPoint1 = shula1
                                Exit For
                            End If
                        Next

                        ' ShuraOfPoint1 is kept at or below ShulaOfPoint1 - 3. With 10 samples, a
                        ' start segment of 8 gives 11 > 10 and becomes 7.
                        If ShuraOfPoint1 + 3 > ShulaOfPoint1 Then
                            dist11 = tay(ShulaOfPoint1, 1)
                            dist22 = tay(ShulaOfPoint1, 2)
                            ShuraOfPoint1 = ShulaOfPoint1 - 3
                        Else
                            dist11 = tay(ShuraOfPoint1 + 3, 1)
                            dist22 = tay(ShuraOfPoint1 + 3, 2)
                        End If
                        ' The first try's start point and segment are saved so they can be reused
                        ' when every shifted try fails.
                        If Kivun = 0 Then
                            PointXMN = dista2
                            PointYMN = dista3

                            newShurA = ShuraOfPoint1 + 3
                            is2 = Kivun
                        End If

                        dist11 = tay(shulaend, 1)
                        dist22 = tay(shulaend, 2)
                        ' Once 5 * Kivun exceeds LenFrame, no shift is left; with LenFrame 26 that
                        ' happens at Kivun 6. The frame reverts to the first try, Kivun becomes 1
                        ' so its start is recorded as PointXEnd, and the side goes to IS1, leaving
                        ' SofShura unchanged.
                        If Dist2svef < 0 Then
                            dista2 = PointXMN
                            dista3 = PointYMN
                            shulaend = newShurA
                            Kivun = is2 + 1
                            CreateFrameBorder(dista2, dista3, dist11, dist22, (LineSnd + 1) * 4, INTERZ, LeftNorm, ShuraOfPoint1, shulaend, LenFrame, WidFrame, IS1, Dist4, NoBorderFlag)

                            Exit While
                        Else
                            'CREATE
                            CreateFrameBorder(dista2, dista3, dist11, dist22, (LineSnd + 1) * 4, INTERZ, LeftNorm, ShuraOfPoint1, shulaend, LenFrame, WidFrame, SofShura, Dist4, NoBorderFlag)

                            ' After GudLine is set, the first try is accepted without any crossing
                            ' test.
                            If GudLine = True Then
                                Kivun = Kivun + 1
                                Exit While
                            End If

                            ' The new frame's side is taken from corners 1 and 2 for both sides,
                            ' and the edge search starts at row Shura, so side 1 walks odd rows
                            ' and side 2 even rows.
                            If Shura = 2 Then
                                PoseftAv1 = 1
                                Poseftav = 3
                            End If
                            If Shura = 1 Then
                                PoseftAv1 = 1
                                Poseftav = 4
                            End If

                            PointX2 = 0
                            PointY2 = 0
                            PointX3 = 0
                            PointY3 = 0

                            For i3 = Shura To (ShulaOfPoint1 - 1) * 2 Step 2
                                LineLine2(INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                                If SifLine1 = 1 Then
                                    isLinem22 = i3
                                    PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), POintXF, PointX2, PointY2)
                                    Exit For
                                End If
                            Next

                            ' After a crossing, the previous frame's side is tested against the
                            ' same edge from two rows earlier. For side 1 this is corners LineSnd
                            ' * 4 - 2 to LineSnd * 4; for side 2 it is LineSnd * 4 - 3 to LineSnd
                            ' * 4 - 1.
                            If Not SifLine1 = 0 Then
                                If Shura = 1 Then
                                    PoseftAv1 = 0
                                    Poseftav = 2
                                End If
                                ' Raising row 1 to 3 keeps the start row isLinem22 - 2 at 1
                                ' instead of -1.
                                If isLinem22 = 1 Then
                                    isLinem22 = 3
                                End If
                                For i3 = isLinem22 - 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                                    LineLine2(INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)
                                    If SifLine1 = 1 Then
                                        If isLinem22 > i3 Then
                                            isLinem22 = i3
                                        End If
                                        PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), POintXF, PointX3, PointY3)
                                        Exit For
                                    End If
                                Next
                                ' The try is accepted when the new frame's crossing PointX2 is
                                ' nearer the edge point at row isLinem22 than the previous frame's
                                ' crossing PointX3.
                                If Not SifLine1 = 0 Then
                                    dist3 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX2, PointY2)
                                    dist2 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX3, PointY3)
                                    If dist3 < dist2 Then
                                        Kivun = Kivun + 1

                                        Exit While
                                    End If
                                End If
                            End If

                            ' If no edge crossing was found, the previous frame's corners 4 and 3
                            ' and the new frame's corners 1 and 2 are each tested against the odd
                            ' edge.
                            If SifLine1 = 0 Then
                                PointX2 = 0
                                PointY2 = 0
                                For i3 = 1 To (ShulaOfPoint1 - 1) * 2 Step 2
                                    LineLine2(INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), INTERZ(1, LineSnd * 4 - 1), INTERZ(2, LineSnd * 4 - 1), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                                    If SifLine1 = 1 Then

                                        isLinem22 = i3
                                        PointOnLine(SifLine1, INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), INTERZ(1, LineSnd * 4 - 1), INTERZ(2, LineSnd * 4 - 1), POintXF, PointX2, PointY2)
                                        Exit For
                                    End If
                                Next
                                For i3 = 1 To (ShulaOfPoint1 - 1) * 2 Step 2
                                    LineLine2(INTERZ(1, LineSnd * 4 + 1), INTERZ(2, LineSnd * 4 + 1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                                    If SifLine1 = 1 Then

                                        isLinem22 = i3
                                        PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + 1), INTERZ(2, LineSnd * 4 + 1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), POintXF, PointX3, PointY3)
                                        Exit For
                                    End If
                                Next
                                ' IncExit records whether PointX2 is farther than PointX3 from the
                                ' edge point found. The check runs only when the second search
                                ' crossed and the first set PointX2; otherwise IncExit keeps its
                                ' value from an earlier try.
                                If SifLine1 And Not PointX2 = 0 Then
                                    dist3 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX2, PointY2)
                                    dist2 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX3, PointY3)
                                    If dist3 > dist2 Then
                                        IncExit = True
                                    Else
                                        IncExit = False
                                    End If
                                End If
                                ' With IncExit, the same two sides are tested against the even
                                ' edge, and the try is accepted when PointX2 is farther than
                                ' PointX3 from the edge point found.
                                If IncExit = True Then

                                    For i3 = 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                                        LineLine2(INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), INTERZ(1, LineSnd * 4 - 1), INTERZ(2, LineSnd * 4 - 1), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                                        If SifLine1 = 1 Then

                                            isLinem22 = i3
                                            PointOnLine(SifLine1, INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), INTERZ(1, LineSnd * 4 - 1), INTERZ(2, LineSnd * 4 - 1), POintXF, PointX2, PointY2)
                                            Exit For
                                        End If
                                    Next
                                    For i3 = 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                                        LineLine2(INTERZ(1, LineSnd * 4 + 1), INTERZ(2, LineSnd * 4 + 1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)

                                        If SifLine1 = 1 Then

                                            isLinem22 = i3
                                            PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + 1), INTERZ(2, LineSnd * 4 + 1), INTERZ(1, LineSnd * 4 + 2), INTERZ(2, LineSnd * 4 + 2), POintXF, PointX3, PointY3)
                                            Exit For
                                        End If
                                    Next
                                    If SifLine1 <> 0 Then
                                        dist3 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX2, PointY2)
                                        dist2 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX3, PointY3)
                                        If dist3 > dist2 Then
                                            Kivun = Kivun + 1
                                            Exit While

                                        End If
                                    End If
                                End If
                            End If

                            ' The frames are now tested against each other. isLinem1 is set when
                            ' the new frame's side on the chosen edge (corners 2 and 4 for side 1,
                            ' 1 and 3 for side 2) crosses the matching side of the previous frame;
                            ' isLinem2 tests the previous frame's segment ending at column LineSnd
                            ' * 4.
                            If Shura = 1 Then
                                PoseftAv1 = 2
                                Poseftav = 4
                                Poseftmin = 0
                            Else
                                Poseftmin = 3
                            End If

                            LineLine2(INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), INTERZ(1, LineSnd * 4 - Poseftmin), INTERZ(2, LineSnd * 4 - Poseftmin), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), POintXF, POintYF, isLinem1)
                            If isLinem1 Then
                                PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), POintXF, PointX2, PointY2)
                            End If

                            If Shura = 2 Then
                                Poseftmin = 1
                            End If

                            LineLine2(INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), INTERZ(1, LineSnd * 4 - Poseftmin), INTERZ(2, LineSnd * 4 - Poseftmin), INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), POintXF, POintYF, isLinem2)

                            If isLinem2 Then
                                PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), POintXF, PointX2, PointY2)
                            End If

                            ' When isLinem2 holds, PointX2 is recomputed where the new side meets
                            ' the edge, and PointX3 where the previous frame's side ending at
                            ' column LineSnd * 4 meets it.
                            If isLinem2 Then

                                PointX2 = 0
                                PointY2 = 0
                                PointX3 = 0
                                PointY3 = 0

                                For i3 = Shura To (ShulaOfPoint1 - 1) * 2 Step 2
                                    LineLine2(INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)
                                    If SifLine1 = 1 Then

                                        isLinem22 = i3
                                        PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), POintXF, PointX2, PointY2)
                                        Exit For
                                    End If
                                Next

                                If Shura = 1 Then
                                    PoseftAv1 = 1
                                End If
                                ' With no edge row found, the previous frame's search starts two
                                ' rows before ShuraOfPoint1.
                                If isLinem22 = 0 Then
                                    isLinem22 = ShuraOfPoint1
                                End If
                                If isLinem22 = 1 Then
                                    isLinem22 = 3
                                End If
                                For i3 = isLinem22 - 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                                    LineLine2(INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)
                                    If SifLine1 = 1 Then
                                        If isLinem22 > i3 Then
                                            isLinem22 = i3
                                        End If
                                        PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), POintXF, PointX3, PointY3)
                                        Exit For
                                    End If
                                Next
                            Else
                                ' When only isLinem1 holds, the same recomputation is done, with
                                ' the previous frame's side taken from columns LineSnd * 4 - 2 and
                                ' LineSnd * 4 for side 1.
                                If isLinem1 Then
                                    If Shura = 1 Then
                                        PoseftAv1 = 2
                                        Poseftav = 4
                                    End If

                                    PointX2 = 0
                                    PointY2 = 0
                                    PointX3 = 0
                                    PointY3 = 0

                                    For i3 = Shura To (ShulaOfPoint1 - 1) * 2 Step 2
                                        LineLine2(INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)
                                        If SifLine1 = 1 Then
                                            isLinem22 = i3
                                            PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 + PoseftAv1), INTERZ(2, LineSnd * 4 + PoseftAv1), INTERZ(1, LineSnd * 4 + Poseftav), INTERZ(2, LineSnd * 4 + Poseftav), POintXF, PointX2, PointY2)
                                            Exit For
                                        End If
                                    Next

                                    If Shura = 1 Then
                                        PoseftAv1 = 0
                                        Poseftav = 2
                                    End If
                                    If isLinem22 = 0 Then
                                        isLinem22 = ShuraOfPoint1
                                    End If
                                    For i3 = isLinem22 - 2 To (ShulaOfPoint1 - 1) * 2 Step 2
                                        LineLine2(INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), LeftNorm(i3, 1), LeftNorm(i3, 2), LeftNorm(i3 + 2, 1), LeftNorm(i3 + 2, 2), POintXF, POintYF, SifLine1)
                                        If SifLine1 = 1 Then
                                            If isLinem22 > i3 Then
                                                isLinem22 = i3

                                            End If
                                            PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), POintXF, PointX3, PointY3)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            ' Dist1svef is the gap between the two crossings. Under 100, with the
                            ' frames' sides crossing, the try is accepted when PointX2 is nearer
                            ' the edge point at isLinem22 than PointX3.
                            Dist1svef = dist(PointX2, PointY2, PointX3, PointY3)
                            If Dist1svef > 100 Then
                                StopNow = True
                            End If
                            If Dist1svef < 100 And (isLinem2 Or isLinem1) Then
                                dist3 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX2, PointY2)
                                dist2 = dist(LeftNorm(isLinem22, 1), LeftNorm(isLinem22, 2), PointX3, PointY3)

                                If dist3 < dist2 Then
                                    Kivun = Kivun + 1

                                    Exit While
                                End If
                            End If

                            ' A rejected try moves on, shifting the frame back another 5 units.
                            Kivun = Kivun + 1

                        End If

                    End While

                    ' The accepted frame now owns INTERZ columns LineSnd * 4 - 3 to LineSnd * 4,
                    ' and DistFrame grows by two entries for its start and end.
                    Shura = SofShura
                    LineSnd = LineSnd + 1
                    ReDim Preserve DistFrame(LineSnd * 2)
                    ' Every Exit While that accepts a try increments Kivun first, so Kivun - 1 is
                    ' the step that was accepted. A try accepted at
                    ' step 2 leaves Kivun at 3 and records PointXEnd - 10 as the start station.
                    DistFrame(LineSnd * 2 - 1) = PointXEnd - 5 * (Kivun - 1)
                    ShuraOfPoint1 = shulaend
                    ' isLinem22 starts as the edge row of shulaend and becomes the centreline
                    ' segment index if the end side crosses.
                    isLinem22 = shulaend * 2
                    SifLine1 = 0
                    SifLine2 = 0
                    PoseftAv1 = 1

                    ' The accepted frame's side through its corners 3 and 4 is tested against
                    ' centreline segments from seven before shulaend onward. With shulaend 12 the
                    ' search starts at segment 5; with 5 it starts at 1.
                    For i3 = Math.Max(1, ShuraOfPoint1 - 7) To ShulaOfPoint1 - 1
                        LineLine2(INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), tay(i3, 1), tay(i3, 2), tay(i3 + 1, 1), tay(i3 + 1, 2), POintXF, POintYF, SifLine1)

                        If SifLine1 = 1 Then
                            isLinem22 = i3
                            PointOnLine(SifLine1, INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), INTERZ(1, LineSnd * 4), INTERZ(2, LineSnd * 4), POintXF, PointX2, PointY2)
                            Exit For
                        End If
                    Next

                    If Shura = 1 Then
                        PoseftAv1 = 0
                        Poseftav = 2
                    Else
                        PoseftAv1 = 1
                        Poseftav = 3
                    End If

                    ' Otherwise the chosen side is tested: corners 2 and 4 for side 1, or 1 and 3
                    ' for side 2. Without an Exit For, the last crossing sets PointX2, and
                    ' SifLine1 is raised to 1 to mark it.
                    If SifLine1 = 0 Then
                        For i3 = Math.Max(1, ShuraOfPoint1 - 7) To ShulaOfPoint1 - 1
                            LineLine2(INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), tay(i3, 1), tay(i3, 2), tay(i3 + 1, 1), tay(i3 + 1, 2), POintXF, POintYF, SifLine2)

                            If SifLine2 = 1 Then
                                PointOnLine(SifLine2, INTERZ(1, LineSnd * 4 - Poseftav), INTERZ(2, LineSnd * 4 - Poseftav), INTERZ(1, LineSnd * 4 - PoseftAv1), INTERZ(2, LineSnd * 4 - PoseftAv1), POintXF, PointX2, PointY2)
                                SifLine1 = 1
                            End If
                        Next
                    End If
                    Dist3svef = EndStf

                    ' While more than one reduced length remains, the next start is one reduced
                    ' length on. With EndStf 300, a start of 200, LenFrame 26 and scale1 100,
                    ' PointXEnd becomes 221; GudLine is set once the remainder after that is below
                    ' one length.
                    If Dist3svef - DistFrame(LineSnd * 2 - 1) > LenFrame - (5 * scale1 / 100) Then
                        PointXEnd = DistFrame(LineSnd * 2 - 1) + LenFrame - (5 * scale1 / 100)
                        If Dist3svef - PointXEnd < LenFrame - (5 * scale1 / 100) Then
                            GudLine = True
                        End If
                    Else
                        ' Otherwise the next start is the station of the crossing found above, and
                        ' without a crossing the stepping stops.
                        If SifLine1 = 0 And SifLine2 = 0 Then
                            Exit While
                        Else
                            dista2 = PointX2
                            dista3 = PointY2
                            If IfCloto() Then
                                RoadStation(PointX, PointY, streeets, ang2, Streeets2, index1, dista2, dista3, PointXEnd, SifLine1)
                            Else
                                Oncenterline2(PointX, PointY, streeets, ang2, index1, dista2, dista3, PointXEnd, 0, SifLine1)
                            End If
                        End If
                    End If

                    PointXEnd = PointXEnd - (Smesh)

                    ' The stored end is one reduced length past the start, whether or not that
                    ' reaches EndStf.
                    DistFrame(LineSnd * 2) = DistFrame(LineSnd * 2 - 1) + LenFrame - (5 * scale1 / 100)
                    Dist3svef = EndStf

                End While
            End If

        End If
        ' Bordflag 1 marks that only the corner copy remains, which the error handler uses to grow
        ' the arrays instead of stopping.
        Bordflag = 1
        ' There are four corners per frame, so three frames give indices 0 to 11.
        ReDim bordercor2.Border.X(LineSnd * 4 - 1)
        ReDim bordercor2.Border.Y(LineSnd * 4 - 1)

        With bordercor2.Border
            ' The first frame's corner order follows the side chosen when it was placed: 1 lists
            ' columns 3, 1, 2, 4, and any other value 1, 3, 4, 2. In the single-frame case
            ' KivunRishon is not set by this routine and keeps its earlier value.
            If KivunRishon = 1 Then
                .X(0) = INTERZ(1, 3)
                .Y(0) = INTERZ(2, 3)
                .X(1) = INTERZ(1, 1)
                .Y(1) = INTERZ(2, 1)
                .X(2) = INTERZ(1, 2)
                .Y(2) = INTERZ(2, 2)
                .X(3) = INTERZ(1, 4)
                .Y(3) = INTERZ(2, 4)
            Else
                .X(0) = INTERZ(1, 1)
                .Y(0) = INTERZ(2, 1)
                .X(1) = INTERZ(1, 3)
                .Y(1) = INTERZ(2, 3)
                .X(2) = INTERZ(1, 4)
                .Y(2) = INTERZ(2, 4)
                .X(3) = INTERZ(1, 2)
                .Y(3) = INTERZ(2, 2)
            End If
            ' Later frames use the order 3, 1, 2, 4 of their own columns; for shula1 = 4 that is
            ' INTERZ columns 7, 5, 6, 8.
            For shula1 = 4 To LineSnd * 4 - 1 Step 4
                .X(shula1) = INTERZ(1, shula1 + 3)
                .Y(shula1) = INTERZ(2, shula1 + 3)
                .X(shula1 + 1) = INTERZ(1, shula1 + 1)
                .Y(shula1 + 1) = INTERZ(2, shula1 + 1)
                .X(shula1 + 2) = INTERZ(1, shula1 + 2)
                .Y(shula1 + 2) = INTERZ(2, shula1 + 2)
                .X(shula1 + 3) = INTERZ(1, shula1 + 4)
                .Y(shula1 + 3) = INTERZ(2, shula1 + 4)
            Next
            ' cnt is the frame count, and Steps is scale1 / 10, so 10 at scale1 100.
            .cnt = LineSnd
            .sscale = scale1
            .Steps = scale1 / 10
        End With
        Exit Sub


' Error 9 (subscript out of range) during the corner copy grows both arrays by 8 and retries the
' failing statement with Resume. Any other error, or error 9 before the copy, ends the routine
' with outputs as far as they had got.
ERR_Renamed:

        If Err.Number = 9 And Bordflag = 1 Then
            ReDim Preserve bordercor2.Border.X(UBound(bordercor2.Border.X) + 8)
            ReDim Preserve bordercor2.Border.Y(UBound(bordercor2.Border.Y) + 8)
            Resume

        End If

        SecondIf = 0

    End Sub

End Module

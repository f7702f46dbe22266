' Computes cut and fill areas and volumes for a lot lying between two roads, looks up a road's
' name, and copies per-road and per-pipe drawing files out of a project. LotVolumes splits the
' lot's vertices between the two roads, walks a series of sections across the lot one step apart,
' and clips each section to road edges and lot sides. It then hands the clipped sections to
' GetLotVolumes, which cuts a terrain profile along each section, compares it with a design line,
' and accumulates areas and average-end volumes. GetRoadName and OpenVer share the module-level db
' and ws handles, and OpenVer leaves both as Nothing when it finishes.
Partial Module ROADS
    ''' <summary>
    ''' Builds cross sections over rlot between rlot.Road1 and rlot.Road2 and passes them to
    ''' GetLotVolumes. Because every parameter is ByRef, each vertex's Code is written back into the
    ''' caller's rlot, and the four totals are added to rather than reset.
    ''' </summary>
    Public Sub LotVolumes(ByRef rlot As RoadLots, ByRef fillarea As Double, ByRef FillVolume As Double, ByRef cutarea As Double, ByRef CutVolume As Double, ByRef Step_Renamed As Single)
        On Error GoTo ErrorHandler
        Dim StartPointNum As Short
        Dim RoadCode As String
        Dim Dist As Single
        Dim interv As Single
        Dim ExHCorr As Single
        Dim du As Single
        Dim minhref As Single
        Dim maxhref As Single
        Dim SectHeight As Single
        Dim ExDistCorr As Single
        Dim ExistHalfRoadLine As New RoadEXTRAC.Rline
        Dim DesHalfRoadLine As New RoadEXTRAC.Rline
        Dim numExisthalfRoadlines As Short
        Dim BoundaryBorderCoord() As LandXml.PointsTD
        Dim ExistBorderCoord() As LandXml.PointsTD
        Dim numExreshalfRoadlines As Short
        Dim i11, i12 As Short
        Dim InterEast As Single
        Dim indicatser1 As Single
        Dim ExistBorderSide As Short
        Dim j122 As Short
        Dim Selectoffset As Single
        Dim DesHeight2 As Single
        Dim dmsb2 As Double
        Dim dmmb1 As Single
        Dim crE1 As Double
        Dim crN1 As Double
        Dim crE2 As Double
        Dim crN2 As Double
        Dim gur As Short = 0
        Dim DesRCode As String
        Dim ExistRoadLines() As RoadEXTRAC.Rline
        Dim DesRightRoadLines() As RoadEXTRAC.Rline
        Dim numexlines, numdesrlines As Short
        Dim nomvals(), Desnomvals() As String
        Dim HexSCrv(), VexSCrv(), HdesCrv(), VdesCrv() As Double
        Dim Hsegclass(), vsegclass(), hngpoints() As Single
        Dim hDessegclass(), vDessegclass(), hdespoints() As Single
        Dim numhpoints, numdespoints As Short
        Dim ExistLot, DesLot As Short
        Dim LeftHsXpCorr, LeftVsXpCorr As Double
        Dim RightHsXpCorr, CorrS1, CorrS2 As Single
        Dim hDesExDistCorr, Ap, IndicatorSide As Short
        Dim ExHeight(), DesHeight() As Single
        Dim LotHeight As Single
        Dim SectorNum As Short
        Dim PolySect() As LotSect
        Dim INP51 As Object
        Dim dmmb1m, dmmb2m, dmmb2, dmmb11, dmmb22, dmsb11 As Single
        Dim EndStartExistBgg, EndStartDesAMAx, EndStartDesBMax As Double
        Dim ExistRoadSide, BoundaryDesRoadSide, RoadTransSide As Short
        Dim NumLS As Short
        Dim ExistLotSect(), DesLotSect() As LotSect

        ' Road1 drives the "existing" arrays (ExistRoadLines, ExistBorderCoord, ExHeight) and
        ' Road2 drives the "design/boundary" arrays. Later only the first and last line returned
        ' by RampSLines are tested against sections.
        RoadCode = getroadid(rlot.Road1)
        DesRCode = getroadid(rlot.Road2)
        RoadSect.RampSLines(RoadCode, 0, ExistRoadLines, numexlines, False)
        RoadSect.RampSLines(DesRCode, 0, DesRightRoadLines, numdesrlines, False)

        ' The curve, segment and point arrays loaded here are the inputs of every later
        ' Oncenterline2A call for the matching road.
        GEtRoadData(nomvals, HexSCrv, VexSCrv, Hsegclass, vsegclass, hngpoints, numhpoints, RoadCode, False, "")
        GEtRoadData(Desnomvals, HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, DesRCode, False, "")
        ' Vertices 1 to numP-1 are visited. For example, CorrS1 = 8.2 and CorrS2 = -3.1 gives 8.2
        ' > 3.1, so the vertex joins the boundary group and is tagged with DesRCode. A tie goes to
        ' the existing group.
        For ExistLot = 1 To rlot.numP - 1 'έλεγχος καθε πλευράς πολυγώνου για την εύρεση αν τέμνει τον άξονα του άλλου δρόμου και έυρεση του αριστερού και δεξιού κομματιού του άξονα

            Call RoadCenterLine.Oncenterline2A(HexSCrv, VexSCrv, Hsegclass, vsegclass, hngpoints, numhpoints, rlot.BorderCoord(ExistLot).X, rlot.BorderCoord(ExistLot).Y, LeftHsXpCorr, CorrS1, ExDistCorr, 0, gur) 'euresis tou aksona tou ypeaksios
            Call RoadCenterLine.Oncenterline2A(HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, rlot.BorderCoord(ExistLot).X, rlot.BorderCoord(ExistLot).Y, RightHsXpCorr, CorrS2, hDesExDistCorr, 0, gur) 'euresis tou aksona tou kyriou
            If Math.Abs(CorrS1) > Math.Abs(CorrS2) Then 'shmeio aristera meta apo to kentro
                numExreshalfRoadlines += 1
                ' Both groups are 1-based, with slot 0 unused, and they grow by one slot per
                ' vertex.
                ReDim Preserve BoundaryBorderCoord(numExreshalfRoadlines)
                BoundaryBorderCoord(numExreshalfRoadlines) = rlot.BorderCoord(ExistLot)
                rlot.BorderCoord(ExistLot).Code = DesRCode

            Else
                numExisthalfRoadlines += 1
                ReDim Preserve ExistBorderCoord(numExisthalfRoadlines)
                ExistBorderCoord(numExisthalfRoadlines) = rlot.BorderCoord(ExistLot)
                rlot.BorderCoord(ExistLot).Code = RoadCode
            End If
        Next

        ' In this second pass each vertex is projected onto its own group's road, and the first
        ' output is kept as that vertex's sort key.
        ReDim ExHeight(numExisthalfRoadlines)
        ReDim DesHeight(numExreshalfRoadlines)
        For ExistLot = 1 To numExisthalfRoadlines
            Call RoadCenterLine.Oncenterline2A(HexSCrv, VexSCrv, Hsegclass, vsegclass, hngpoints, numhpoints, ExistBorderCoord(ExistLot).X, ExistBorderCoord(ExistLot).Y, ExHeight(ExistLot), LeftHsXpCorr, Ap, 0, gur)
        Next

        For DesLot = 1 To numExreshalfRoadlines
            Call RoadCenterLine.Oncenterline2A(HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, BoundaryBorderCoord(DesLot).X, BoundaryBorderCoord(DesLot).Y, DesHeight(DesLot), RightHsXpCorr, Ap, 0, gur)

        Next
        ' Each group's keys and points are reordered together, so index 1 and the last index mark
        ' that group's two ends. The section seeding, LotHeight and the closing side all read
        ' those ends.
        Call QuickSortPoints(ExHeight, ExistBorderCoord, 1, numExisthalfRoadlines)
        Call QuickSortPoints(DesHeight, BoundaryBorderCoord, 1, numExreshalfRoadlines)

        ''efrisi simeiou toy diakopiou, oste na ginei i parallilos

        Dim PlateiaMin As Single
        Dim PlateiaMax As Single

        ' The last boundary vertex is measured on road 1's axis, so it can be compared with the
        ' existing group's last key in the same measure.
        Call RoadCenterLine.Oncenterline2A(HexSCrv, VexSCrv, Hsegclass, vsegclass, _
            hngpoints, numhpoints, _
            BoundaryBorderCoord(numExreshalfRoadlines).X, _
            BoundaryBorderCoord(numExreshalfRoadlines).Y, LotHeight, LeftHsXpCorr, LeftVsXpCorr, 0, gur)

        ' PlateiaMin and PlateiaMax bracket the two group ends. For example, ExHeight(last) = 120
        ' and LotHeight = 135 give a band from 120 to 135.
        If ExHeight(numExisthalfRoadlines) < LotHeight Then
            PlateiaMin = ExHeight(numExisthalfRoadlines)
            PlateiaMax = LotHeight
        Else
            PlateiaMin = LotHeight
            PlateiaMax = ExHeight(numExisthalfRoadlines)
        End If

        Dim EndStartExistA, EndStartExistB As Double
        Dim EndStartDesA As Single
        Dim EndStartDesB As Double
        Dim TestPoint As Double
        ' The first section joins the first vertex of each group, and the walk starts from the
        ' existing group's smallest key.
        EndStartDesA = ExHeight(1)
        StartPointNum = 1
        TestPoint = ExistBorderCoord(StartPointNum).X
        EndStartExistB = ExistBorderCoord(StartPointNum).Y
        EndStartDesB = BoundaryBorderCoord(StartPointNum).X
        dmsb2 = BoundaryBorderCoord(StartPointNum).Y
        SectorNum = 1
        ReDim PolySect(SectorNum)
        PolySect(SectorNum).point1.X = TestPoint
        PolySect(SectorNum).point1.Y = EndStartExistB
        PolySect(SectorNum).point2.X = EndStartDesB
        PolySect(SectorNum).point2.Y = dmsb2

        ' Each pass offsets the current section by Step_Renamed and keeps the new section only if
        ' its road-2 end still lies between the boundary group's end keys.
        Do While EndStartDesA < PlateiaMax

            ' crE1/crN1 and crE2/crN2 are the ends of the section parallel to the current one at
            ' distance Step_Renamed.
            Call geom.parallels(INP51, TestPoint, EndStartExistB, EndStartDesB, dmsb2, Step_Renamed, crE1, crN1, crE2, crN2)

            ' The new start point's key on road 1 replaces EndStartDesA, so this key is what
            ' eventually ends the Do While.
            Call RoadCenterLine.Oncenterline2A(HexSCrv, VexSCrv, Hsegclass, vsegclass, hngpoints, numhpoints, crE1, crN1, EndStartDesA, dmmb1, Ap, 0, gur)

            ' The keys of the first and last boundary vertices on road 2 give the range that the
            ' new road-2 end must fall inside.
            Call RoadCenterLine.Oncenterline2A(HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, BoundaryBorderCoord(1).X, BoundaryBorderCoord(1).Y, dmmb1m, dmmb11, Ap, 0, gur)

            Call RoadCenterLine.Oncenterline2A(HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, BoundaryBorderCoord(numExreshalfRoadlines).X, BoundaryBorderCoord(numExreshalfRoadlines).Y, dmmb2m, dmmb22, Ap, 0, gur)

            Call RoadCenterLine.Oncenterline2A(HdesCrv, VdesCrv, hDessegclass, vDessegclass, hdespoints, numdespoints, crE2, crN2, dmmb2, dmsb11, IndicatorSide, 0, gur)

            ' And binds tighter than Or, so the test reads as either ascending or descending
            ' strict betweenness. For example, ends 40 and 90 with dmmb2 = 55 pass the test, while
            ' 95 fails it and ends the walk.
            If dmmb2 < dmmb2m And dmmb2 > dmmb1m Or dmmb2 > dmmb2m And dmmb2 < dmmb1m Then 'to shmeio mesa sto aksona tou kyriou

                ' A shift that has carried the key to PlateiaMax or beyond adds nothing, and the
                ' loop test then ends the walk.
                If EndStartDesA < PlateiaMax Then
                    TestPoint = crE1
                    EndStartExistB = crN1
                    EndStartDesB = crE2
                    dmsb2 = crN2
                    SectorNum += 1

                    ReDim Preserve PolySect(SectorNum)
                    PolySect(SectorNum).point1.X = TestPoint
                    PolySect(SectorNum).point1.Y = EndStartExistB

                    PolySect(SectorNum).point2.X = EndStartDesB
                    PolySect(SectorNum).point2.Y = dmsb2

                    ' Sections past PlateiaMin lie in the band where the lot's closing side
                    ' crosses them, so both ends are marked "TR" for the clipping loop below.
                    If EndStartDesA > PlateiaMin Then

                        PolySect(SectorNum).point1.Code = "TR"

                        PolySect(SectorNum).point2.Code = "TR"

                    End If
                End If
            Else
                ' Forcing the key to PlateiaMax ends the loop once the road-2 end leaves the
                ' boundary group's range.
                EndStartDesA = PlateiaMax
            End If
        Loop
        ' The last section is the lot's closing side, between the last vertices of the two groups
        ' (GetLotVolumes takes it a step after the one before, as it takes every section).
        EndStartExistA = ExistBorderCoord(numExisthalfRoadlines).X : EndStartExistBgg = ExistBorderCoord(numExisthalfRoadlines).Y
        EndStartDesAMAx = BoundaryBorderCoord(numExreshalfRoadlines).X : EndStartDesBMax = BoundaryBorderCoord(numExreshalfRoadlines).Y
        SectorNum += 1
        ReDim Preserve PolySect(SectorNum)
        PolySect(SectorNum).point1.X = EndStartExistA
        PolySect(SectorNum).point1.Y = EndStartExistBgg
        PolySect(SectorNum).point2.X = EndStartDesAMAx
        PolySect(SectorNum).point2.Y = EndStartDesBMax
        ' Each group is repackaged as an Rline so that LineRline5 can intersect sections with the
        ' lot's two sides. The points keep their x, y and z values, and Bulges stays at its ReDim
        ' defaults.
        ExistHalfRoadLine.num = numExisthalfRoadlines
        DesHalfRoadLine.num = numExreshalfRoadlines
        ReDim ExistHalfRoadLine.points(numExisthalfRoadlines)

        ReDim ExistHalfRoadLine.Bulges(numExisthalfRoadlines)
        ReDim DesHalfRoadLine.points(numExreshalfRoadlines)
        ReDim DesHalfRoadLine.Bulges(numExreshalfRoadlines)
        For i11 = 1 To numExisthalfRoadlines
            ExistHalfRoadLine.points(i11).X = ExistBorderCoord(i11).X
            ExistHalfRoadLine.points(i11).Y = ExistBorderCoord(i11).Y
            ExistHalfRoadLine.points(i11).z = ExistBorderCoord(i11).z
        Next
        For i12 = 1 To numExreshalfRoadlines
            DesHalfRoadLine.points(i12).X = BoundaryBorderCoord(i12).X
            DesHalfRoadLine.points(i12).Y = BoundaryBorderCoord(i12).Y
            DesHalfRoadLine.points(i12).z = BoundaryBorderCoord(i12).z
        Next

        ' These flags must start at 0, because only a LineRline result of 1 selects a road line.
        ExistRoadSide = 0
        IndicatorSide = 0
        BoundaryDesRoadSide = 0
        indicatser1 = 0

        ' The first section is tested against road 1's first and last lines. If both report a
        ' crossing, the first line wins, and that choice is used for every section.
        RoadEXTRAC.LineRline(ExistRoadLines(1), ExistHalfRoadLine.points(1).X, ExistHalfRoadLine.points(1).Y, DesHalfRoadLine.points(1).X, DesHalfRoadLine.points(1).Y, InterEast, ExistRoadSide, 0, 0) 'τομή αριστερού με ΑΡΙΣΤΕΡΌ
        RoadEXTRAC.LineRline(ExistRoadLines(numexlines), ExistHalfRoadLine.points(1).X, ExistHalfRoadLine.points(1).Y, DesHalfRoadLine.points(1).X, DesHalfRoadLine.points(1).Y, InterEast, IndicatorSide, 0, 0) 'τομή δεξιού με ΑΡΙΣΤΕΡΌ
        If ExistRoadSide = 1 Then
            ExistBorderSide = 1
        ElseIf IndicatorSide = 1 Then
            ExistBorderSide = numexlines
        End If
        ' The same test on road 2 picks which of its outer lines the sections are clipped to.
        RoadEXTRAC.LineRline(DesRightRoadLines(1), ExistHalfRoadLine.points(1).X, ExistHalfRoadLine.points(1).Y, DesHalfRoadLine.points(1).X, DesHalfRoadLine.points(1).Y, InterEast, BoundaryDesRoadSide, 0, 0) 'τομή δεξιού με ΔΕΞΙΑ
        RoadEXTRAC.LineRline(DesRightRoadLines(numdesrlines), ExistHalfRoadLine.points(1).X, ExistHalfRoadLine.points(1).Y, DesHalfRoadLine.points(1).X, DesHalfRoadLine.points(1).Y, InterEast, indicatser1, 0, 0) 'τομή αριστερού με ΔΕΞΙΑ
        If BoundaryDesRoadSide = 1 Then
            RoadTransSide = 1
        ElseIf indicatser1 = 1 Then
            RoadTransSide = numdesrlines
        End If
        ' Each section yields one ExistLotSect, whose ends are the crossings with the road lines,
        ' and one DesLotSect, whose ends are the crossings with the lot's side lines. NumLS counts
        ' how many were made.
        For j122 = 1 To SectorNum
            ' Comparison operators evaluate left to right, so this reads as (Code = "TR") = False,
            ' meaning the section is not marked TR.
            If PolySect(j122).point1.Code = "TR" = False Then
                NumLS += 1
                ReDim Preserve ExistLotSect(NumLS)
                ReDim Preserve DesLotSect(NumLS)

                ' LineRline5 returns the crossing point and a value that is stored as that end's
                ' z.
                Call RoadEXTRAC.LineRline5(ExistRoadLines(ExistBorderSide), PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, Selectoffset, ExistLotSect(j122).point1.X, ExistLotSect(j122).point1.Y)
                Call RoadEXTRAC.LineRline5(DesRightRoadLines(RoadTransSide), PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, ExistLotSect(j122).point2.X, ExistLotSect(j122).point2.Y)

                ExistLotSect(j122).point1.z = Selectoffset
                ExistLotSect(j122).point2.z = DesHeight2

                Call RoadEXTRAC.LineRline5(ExistHalfRoadLine, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, Selectoffset, DesLotSect(j122).point1.X, DesLotSect(j122).point1.Y)
                Call RoadEXTRAC.LineRline5(DesHalfRoadLine, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, DesLotSect(j122).point2.X, DesLotSect(j122).point2.Y)
                DesLotSect(j122).point1.z = Selectoffset
                DesLotSect(j122).point2.z = DesHeight2
            Else

                ' This reads as (ExHeight(last) < LotHeight) = True. It decides whether the
                ' closing side cuts the section's first end or its second end.
                If ExHeight(numExisthalfRoadlines) < LotHeight = True Then

                    ' The closing side runs from the last existing vertex to the last boundary
                    ' vertex. Its crossing with the section, returned in LeftHsXpCorr and
                    ' LeftVsXpCorr, replaces road 1's crossing as the section's first end.
                    If RoadCenterLine.LineSegment(ExistHalfRoadLine.points(numExisthalfRoadlines).X, ExistHalfRoadLine.points(numExisthalfRoadlines).Y, DesHalfRoadLine.points(numExreshalfRoadlines).X, DesHalfRoadLine.points(numExreshalfRoadlines).Y, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, LeftHsXpCorr, LeftVsXpCorr) Then

                        NumLS += 1
                        ReDim Preserve ExistLotSect(NumLS)
                        ReDim Preserve DesLotSect(NumLS)
                        ExistLotSect(j122).point1.X = LeftHsXpCorr

                        ExistLotSect(j122).point1.Y = LeftVsXpCorr

                        ' The terrain height at the crossing comes from the topography held in
                        ' MODULE11.ObjptrTopo.
                        du = MODULE11.GetHeightDll3(MODULE11.ObjptrTopo, LeftHsXpCorr, LeftVsXpCorr, 1, 0, 10)


                        ' The "-99999.99" text marks a missing height. In that case z is left
                        ' unchanged.
                        If CStr(du) <> "-99999.99" Then
                            ' The raw value is divided by 100 and offset by MODULE11.lh. For
                            ' example, du = 15230 gives 152.3 + lh.
                            ExHCorr = (CSng(du) / 100) + MODULE11.lh
                            ExistLotSect(j122).point1.z = ExHCorr

                        End If


                        DesLotSect(j122).point1.x = ExistLotSect(j122).point1.x
                        DesLotSect(j122).point1.Y = ExistLotSect(j122).point1.Y

                        ' The design height at the crossing is derived from the closing side's end
                        ' heights and the distance Dist measured from its existing-group end.
                        minhref = ExistHalfRoadLine.points(numExisthalfRoadlines).z
                        maxhref = DesHalfRoadLine.points(numExreshalfRoadlines).z

                        Dist = geom.dist(ExistHalfRoadLine.points(numExisthalfRoadlines).X, ExistHalfRoadLine.points(numExisthalfRoadlines).Y, LeftHsXpCorr, LeftVsXpCorr)
                        interv = RoadLayout.inter(0, minhref, Dist, maxhref, SectHeight)

                        DesLotSect(j122).point1.z = interv


                        Call RoadEXTRAC.LineRline5(DesRightRoadLines(RoadTransSide), PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, ExistLotSect(j122).point2.X, ExistLotSect(j122).point2.Y)
                        ExistLotSect(j122).point2.z = DesHeight2

                        Call RoadEXTRAC.LineRline5(DesHalfRoadLine, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, DesLotSect(j122).point2.X, DesLotSect(j122).point2.Y)
                        DesLotSect(j122).point2.z = DesHeight2

                    Else
                        ' A TR section that the closing side misses stops the clipping, and only
                        ' the sections built so far go on to GetLotVolumes.
                        Exit For
                    End If
                Else
                    ' This mirrors the branch above with the ends swapped. The crossing becomes
                    ' the section's second end, and the distance is measured from the
                    ' boundary-group end.
                    If RoadCenterLine.LineSegment(ExistHalfRoadLine.points(numExisthalfRoadlines).X, ExistHalfRoadLine.points(numExisthalfRoadlines).Y, DesHalfRoadLine.points(numExreshalfRoadlines).X, DesHalfRoadLine.points(numExreshalfRoadlines).Y, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, LeftHsXpCorr, LeftVsXpCorr) Then
                        NumLS += 1
                        ReDim Preserve ExistLotSect(NumLS)
                        ReDim Preserve DesLotSect(NumLS)
                        ExistLotSect(j122).point2.X = LeftHsXpCorr

                        ExistLotSect(j122).point2.Y = LeftVsXpCorr

                        du = MODULE11.GetHeightDll3(MODULE11.ObjptrTopo, LeftHsXpCorr, LeftVsXpCorr, 1, 0, 10)

                        If CStr(du) <> "-99999.99" Then

                            ExHCorr = (CSng(du) / 100) + MODULE11.lh

                            ExistLotSect(j122).point2.z = ExHCorr

                        End If
                        DesLotSect(j122).point2.X = ExistLotSect(j122).point2.X
                        DesLotSect(j122).point2.Y = ExistLotSect(j122).point2.Y
                        minhref = DesHalfRoadLine.points(numExreshalfRoadlines).z
                        maxhref = ExistHalfRoadLine.points(numExisthalfRoadlines).z

                        Dist = geom.dist(DesHalfRoadLine.points(numExreshalfRoadlines).X, DesHalfRoadLine.points(numExreshalfRoadlines).Y, LeftHsXpCorr, LeftVsXpCorr)

                        interv = RoadLayout.inter(0, minhref, Dist, maxhref, SectHeight)
                        DesLotSect(j122).point2.z = interv


                        Call RoadEXTRAC.LineRline5(ExistRoadLines(ExistBorderSide), PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, ExistLotSect(j122).point1.X, ExistLotSect(j122).point1.Y)
                        ExistLotSect(j122).point1.z = DesHeight2

                        Call RoadEXTRAC.LineRline5(ExistHalfRoadLine, PolySect(j122).point1.X, PolySect(j122).point1.Y, PolySect(j122).point2.X, PolySect(j122).point2.Y, DesHeight2, DesLotSect(j122).point1.X, DesLotSect(j122).point1.Y)
                        DesLotSect(j122).point1.z = DesHeight2

                    Else
                        Exit For
                    End If
                End If
            End If


        Next

        ' GetLotVolumes adds into the four totals, so callers must pass zeros to get this lot's
        ' values alone.
        Call GetLotVolumes(ExistLotSect, DesLotSect, NumLS, cutarea, CutVolume, fillarea, FillVolume, Step_Renamed)
        Exit Sub
' Any runtime error is cleared and the sub returns quietly, leaving the totals as far as they were
' computed.
ErrorHandler:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' For each section, cuts a terrain profile along ExistLines, lays a straight design line
    ''' across DesLines' width, and gets the fill and cut areas from RoadSect.SectArea. Volumes use
    ''' the average-end-area rule with Step_Renamed as the spacing between sections.
    ''' </summary>
    Public Sub GetLotVolumes(ByRef ExistLines() As LotSect, ByRef DesLines() As LotSect, ByRef numL As Short, ByRef cutarea As Double, ByRef CutVolume As Double, ByRef fillarea As Double, ByRef FillVolume As Double, ByRef Step_Renamed As Single)
        Dim xsecstep As Single
        Dim HExSC1() As Single
        Dim VExSC1() As Single

        Dim xs() As Single
        Dim ys() As Single
        Dim SectHalfWidth As Single
        Dim SectHeight, SectWidth As Double
        Dim Parametrous As GeneralParameters.Parameters
        Dim DempOk As RoadSect.Utilit
        Dim SECTCutOLD As Single
        Dim SECTFillOLD As Single
        Dim SectCutArea, SectFillArea As Double
        Dim ExHeight1(), ExHeight2() As Double
        Dim ExHeight3() As Single
        Dim ExScPoly1(), ExScPoly2(), ExScPoly3() As Integer
        Dim CrSectNum As Short
        Dim ConEast, ConNorm, ConEast1, ConNorm1 As Double
        ' Only slots 0 and 80 are written below, and they become the two ends of the design line.
        ReDim xs(80)
        ReDim ys(80)
        On Error GoTo errhandler
        Dim trueProjectPath As String
        Dim fullfilename As String
        Dim fulltrifilename As String
        Dim Corr, Trng As Integer
        Dim xminsc, xmaxsc As Single 'oria tomis exist me nea
        Dim CriticalPoint As Short
        ' The terrain triangulation is read from the .cor and .tri files that share the project
        ' path.
        trueProjectPath = MODULE11.project
        fullfilename = trueProjectPath + ".cor"
        fulltrifilename = trueProjectPath + ".tri"
        GlobalFunctions.ReadFromFiles(ExHeight1, ExHeight2, ExHeight3, ExScPoly1, ExScPoly2, ExScPoly3, fullfilename, fulltrifilename, Corr, Trng)

        Call GlobalParams.generalParam.readparameters(Parametrous)
        xsecstep = Parametrous.MinIntervalOffset
        ' A zero MinIntervalOffset would give no sampling step for TopoSect, so 0.4 is used
        ' instead.
        If xsecstep = 0 Then
            xsecstep = 0.4
        End If
        For CrSectNum = 1 To numL
            ' The design line is centred on zero. For example, a section 12 long gives xs(0) = -6
            ' and xs(80) = 6, with each end's height taken from DesLines' z values.
            SectHalfWidth = geom.dist(DesLines(CrSectNum).point1.X, DesLines(CrSectNum).point1.Y, DesLines(CrSectNum).point2.X, DesLines(CrSectNum).point2.Y)
            xs(80) = SectHalfWidth / 2
            ys(80) = DesLines(CrSectNum).point2.z
            xs(0) = -SectHalfWidth / 2
            ys(0) = DesLines(CrSectNum).point1.z
            ConEast1 = ExistLines(CrSectNum).point1.x
            ConNorm1 = ExistLines(CrSectNum).point1.y
            ConEast = ExistLines(CrSectNum).point2.x
            ConNorm = ExistLines(CrSectNum).point2.y
            ' The terrain profile spans minus to plus half of the ExistLines length along the same
            ' centred axis.
            SectHalfWidth = geom.dist(ConEast1, ConNorm1, ConEast, ConNorm)
            xmaxsc = -SectHalfWidth / 2
            xminsc = SectHalfWidth / 2

            Dim sinfa As Single
            Dim cosfa As Single
            Dim fa As Object
            ' The sine and cosine of the section's bearing let TopoSect turn its offsets into plan
            ' coordinates.
            fa = geom.alfa(ConEast1, ConNorm1, ConEast, ConNorm)
            sinfa = Math.Sin(fa)
            cosfa = Math.Cos(fa)
            Call RoadSect.TopoSect(ExHeight1, ExHeight2, ExHeight3, ExScPoly1, ExScPoly2, ExScPoly3, Corr, Trng, ConEast1, ConNorm1, ConEast, ConNorm, xmaxsc, xminsc, xsecstep, sinfa, cosfa, HExSC1, VExSC1, CriticalPoint)

            ' The previous section's areas are kept before SectArea overwrites them, because each
            ' volume needs both neighbours.
            SECTCutOLD = SectCutArea
            SECTFillOLD = SectFillArea
            RoadSect.SectArea(xs, ys, HExSC1, VExSC1, DempOk, SectFillArea, SectCutArea, SectHeight, SectWidth)
            'Αν δεν είναι 1η διατομη, βγάλε τους όγκους
            If CrSectNum > 1 Then
                ' For example, cut areas of 10 and 14 with a step of 5 give (10 + 14) / 2 × 5 = 60
                ' added to CutVolume.
                CutVolume = CutVolume + ((SECTCutOLD + SectCutArea) / 2 * Step_Renamed)
                FillVolume = FillVolume + ((SECTFillOLD + SectFillArea) / 2 * Step_Renamed)
            End If
            'Αν είναι βγαλε τις πρώτες επιφάνειες και μια επιφάνεια για την επόμενη διατομή
            cutarea = cutarea + SectCutArea
            ' cutarea and fillarea become plain sums of every section's area, including the first
            ' section.
            fillarea = fillarea + SectFillArea

        Next
        Exit Sub
errhandler:
        ' An error clears and returns, keeping whatever totals were already added.
        Err.Clear()


    End Sub
    ''' <summary>
    ''' Puts the RoadName of the roadslist row whose road equals value into Roadname1, or "" when
    ''' there is no such row.
    ''' </summary>
    Public Sub GetRoadName(ByRef value As String, ByRef Roadname1 As String)
        On Error GoTo errhandler
        Dim Rs As DAO.Recordset
        Dim Qd As DAO.QueryDef
        Dim clink As Boolean
        ' clink records that this call opened the database, so only this call closes it again.
        If db Is Nothing Then
            clink = True
            Call D3Actmod.OpenDb()
        End If
        ' The road id is passed as a query parameter instead of being joined into the SQL text.
        Qd = db.CreateQueryDef("", "PARAMETERS [pRoad] Text ( 255 ); select distinct * from roadslist where road = [pRoad]")
        Qd.Parameters("pRoad").Value = value
        Rs = Qd.OpenRecordset()
        ' A nonzero DAO RecordCount means at least one row exists, and the first row's name is
        ' used.
        If Rs.RecordCount <> 0 Then
            Roadname1 = Rs.Fields("RoadName").Value
        Else
            Roadname1 = ""
        End If
        If clink = True Then
            Call D3Actmod.CloseDb()
        End If
        Exit Sub
errhandler:
        ' On error Roadname1 keeps its incoming value, and the database is closed only if it was
        ' opened here.
        If clink = True Then
            Call D3Actmod.CloseDb()
        End If
    End Sub
    ''' <summary>
    ''' When AcadVersion is set and a .rod database exists, copies each road's and each pipe's
    ''' "_ver" drawing from the project into AppPath as noname_ver files. It returns no value.
    ''' </summary>
    Public Function OpenVer(ByVal trueProjectPath As String) As Object
        Dim Rs As DAO.Recordset
        Try
            Dim fiRest As String
            If AcadVersion = True Then
                If Dir(trueProjectPath & ".rod") <> "" Then
                    ' db is the shared module handle, so any database already open through it is
                    ' dropped here.
                    db = Nothing
                    ws = DAODBEngine_definst.Workspaces(0)
                    db = ws.OpenDatabase(trueProjectPath + ".rod")
                    Rs = db.OpenRecordset("select distinct road from roadslist")
                    Dim i As Short
                    If Rs.RecordCount > 0 Then
                        ' DAO counts only the rows visited so far: MoveLast makes RecordCount the
                        ' full total before it bounds the loop, and MoveFirst returns to the start.
                        Rs.MoveLast()
                        Rs.MoveFirst()
                        fiRest = Rs.Fields("road").Value
                        For i = 0 To Rs.RecordCount - 1
                            fiRest = Rs.Fields("road").Value
                            ' The file name uses the road id as cut by Extensions.GetMid from
                            ' position 2. Roads without such a drawing are skipped.
                            If Dir(trueProjectPath & "_ver" & Extensions.GetMid(fiRest, 2) & ".dwg") <> "" Then
                                FileCopy(trueProjectPath & "_ver" & Extensions.GetMid(fiRest, 2) & ".dwg", AppPath & "\noname_ver" & Extensions.GetMid(fiRest, 2) & ".dwg")
                            End If
                            Rs.MoveNext()
                        Next
                    End If
                    Rs.Close()
                    db.Close()
                    Rs = Nothing
                    db = Nothing
                    ' The .pip database is opened without a Dir check, so a missing file lands in
                    ' the Catch.
                    db = ws.OpenDatabase(trueProjectPath + ".pip")
                    Rs = db.OpenRecordset("select distinct pipes_id from pipes_list")
                    If Rs.RecordCount > 0 Then
                        Rs.MoveLast()
                        Rs.MoveFirst()
                        fiRest = Rs.Fields("pipes_id").Value
                        For i = 0 To Rs.RecordCount - 1
                            fiRest = Rs.Fields("pipes_id").Value
                            ' Pipe ids are cut from position 1, and their drawings are copied
                            ' under the same noname_ver prefix as the roads.
                            If Dir(trueProjectPath & "_PipeVer" & Extensions.GetMid(fiRest, 1) & ".dwg") <> "" Then
                                FileCopy(trueProjectPath & "_PipeVer" & Extensions.GetMid(fiRest, 1) & ".dwg", AppPath & "\noname_ver" & Extensions.GetMid(fiRest, 1) & ".dwg")
                            End If
                            Rs.MoveNext()
                        Next
                    End If
                    Rs.Close()
                    db.Close()
                    ' On success db and ws end as Nothing, so later users of db must open it
                    ' again.
                    db = Nothing
                    ws = Nothing

                End If
            End If
        Catch ex As Exception
            ' Failures close whatever is still open, clear both shared handles and set DbOpen to
            ' False.
            If Rs IsNot Nothing Then Rs.Close()
            If db IsNot Nothing Then db.Close()
            db = Nothing
            ws = Nothing
            DbOpen = False
        End Try
    End Function
End Module

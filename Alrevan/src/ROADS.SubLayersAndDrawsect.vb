' Draws a road cross-section at one station in two separate routines.
' SubLayersToOffsetElevationData draws pavement sublayers under the section profile. It walks the
' left half of the profile, then the right half. Each material's line is drawn below the previous
' one, so the layers stack. Drawsect reads the existing-ground grid, basins, structures and
' optional guardrails for the station, and passes them to SectDXF. It checks the resulting
' long.dxf for block references and loads it into the viewer. When there is no current section, it
' loads an empty section instead.
Imports VB = Microsoft.VisualBasic
Imports stdole
Imports DXFINPro51
Imports XtremeSuiteControls
Imports XtremeCommandBars
Imports System.Math
Imports DSI
Imports SDFGRID


Partial Module ROADS

    ''' <summary>
    ''' Draws each material sublayer under the section points 22..40 (left) and 58..40 (right),
    ''' using the arrays' end points 0 and 80 as the outer limits. Only the first side point that
    ''' carries materials can also get an extra line. That line runs from the layer's start out to
    ''' the side slope or to the xg/g polyline.
    ''' </summary>
    Public Sub SubLayersToOffsetElevationData(ByRef subsect As StrSubStations, ByRef Layers() As SubLayersOffElev, ByRef numL As Short, ByRef factor As Single, ByRef sca As Single, ByRef xbase As Double, ByRef ybase As Double, ByRef bas As Single, ByRef xd() As Single, ByRef d() As Single, ByRef xg() As Single, ByRef g() As Single)

        Dim i As Object
        Dim J, iOsl As Short
        Dim elev As Single
        Dim ID_Layer, ID_Mater As Object
        Dim MinL As Short
        Dim MaxL As Short


        Dim PntSect(2), PntSect1(2) As Single
        Dim PntLayer(2), PntLayer1(2) As Single

        Dim elev_new, offset_new As Single
        Dim minEl, minPrOff As Single
        Dim maxEl, maxPrOff As Single

        Dim ElevL1, ElevL2 As Single
        Dim OffsL1, OffsL2 As Single
        Dim newLeft As Boolean
        Dim newRight As Boolean
        Dim oxl, oyl As Single
        Dim oxr, oyr As Single

        Dim nLayLeft, nLayRight As Short
        Dim oxl_SubL, oyl_SubL As Single
        Dim oxr_SubL, oyr_SubL As Single
        Dim curminEl, curminPrOff, XoffStart, YoffStart As Single
        Dim curmaxEl, curmaxPrOff, XoffEnd, YoffEnd As Single
        Dim namline As String
        Dim v As Object

        Dim curminElNext, curmaxElNext As Single
        Dim curminPrOffNext, curmaxPrOffNext As Single
        Dim Onsec, XondGpal, YondGpal As Single
        Dim Y0sect As Single
        Dim nLayLeft2, nLayRight2 As Short
        Dim typeLayLeft2, typeLayRight2 As Short
        Dim xslopcur, yslopcur As Single
        Dim xslopnext, yslopnext As Single
        Dim oxl_Guard, oyl_Guard As Single
        Dim oxr_Guard, oyr_Guard As Single
        Dim CheckexitL, CheckexitR As Boolean
        Dim numM As Short

        ' Any runtime error jumps to Err_Layout, which clears it and leaves. Anything not yet
        ' drawn on either side is skipped without notice.
        On Error GoTo Err_Layout
        ' Index 0 is the leftmost and index 80 the rightmost section point. They bound where the
        ' layer extensions below may end.
        minEl = subsect.Elev(0)
        minPrOff = subsect.offset(0)
        maxEl = subsect.Elev(80)
        maxPrOff = subsect.offset(80)
        oxl = xd(0)
        oyl = d(0)
        oxr = xd(80)
        oyr = d(80)

        ' Left half, scanned outward-to-centre. A point counts as present when its elevation or
        ' its offset is nonzero.
        For iOsl = 22 To 40
            If subsect.Elev(iOsl) <> 0 Or subsect.offset(iOsl) <> 0 Then
                ' nLayLeft keeps the first present point even if it has no materials. In that case
                ' no later point can match it, and the left side gets no extension.
                If nLayLeft = 0 Then nLayLeft = iOsl
                If subsect.Layers_Renamed(iOsl).numofmaterials > 0 Then
                    curminEl = 0
                    curmaxEl = 0
                    ID_Layer = 0
                    ' curminEl and curmaxEl are reset per point and then carried from material to
                    ' material. This makes every material sit below the one before it.
                    For numM = 1 To subsect.Layers_Renamed(iOsl).numofmaterials
                        If subsect.Layers_Renamed(iOsl).Materials(numM).thick <> 0 Then
                            ' Only the first material with a thickness starts from the section's
                            ' own elevations. Later materials start from the previous material's
                            ' shifted line.
                            If curminEl = 0 Then
                                curminEl = subsect.Elev(iOsl)
                                curmaxEl = subsect.Elev(iOsl + 1)
                            End If
                            ' When the next point's elevation is zero, the search moves forward to
                            ' the first nonzero elevation up to index 40. ID_Layer records that
                            ' index so its offset is used as the segment's end.
                            If curmaxEl = 0 Then
                                i = iOsl + 1
                                Dim shor5 As Short = CShort(i)
                                For J = shor5 To 40
                                    If subsect.Elev(J) <> 0 Then
                                        curmaxEl = subsect.Elev(J)
                                        ID_Layer = J
                                        Exit For
                                    End If
                                Next J
                            End If
                            PntLayer(1) = subsect.offset(iOsl)
                            If ID_Layer <> 0 Then
                                PntLayer(2) = subsect.offset(ID_Layer)
                            Else
                                PntLayer(2) = subsect.offset(iOsl + 1)
                            End If
                            ' Thickness is divided by 100 before it is subtracted from the
                            ' elevations. For example, elevations 100.00 and 100.50 with thick 20
                            ' give 99.80 and 100.30. A next material with thick 15 then gives
                            ' 99.65 and 100.15.
                            PntSect(1) = curminEl - subsect.Layers_Renamed(iOsl).Materials(numM).thick / 100
                            PntSect(2) = curmaxEl - subsect.Layers_Renamed(iOsl).Materials(numM).thick / 100
                            'Attention Here
                            Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer, PntSect, factor, bas, xbase, ybase)
                            ' The extension happens only once per side and only on the first
                            ' present point. Here the shifted start lies above the leftmost
                            ' elevation, so the layer is cut against the line from the section
                            ' point to the leftmost point.
                            If newLeft = False And PntSect(1) > minEl And iOsl = nLayLeft Then
                                ' LineLine3 intersects the first segment with the layer segment
                                ' and returns the crossing in XoffStart/YoffStart. A line is then
                                ' drawn from that crossing to the layer start.
                                Call LineLine3(ID_Mater, PntLayer(1), subsect.Elev(iOsl), minPrOff, minEl, PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XoffStart, YoffStart, 0)
                                PntLayer1(2) = PntLayer(1)
                                PntSect1(2) = PntSect(1)
                                PntLayer1(1) = XoffStart
                                PntSect1(1) = YoffStart

                                Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)

                            ElseIf newLeft = False And PntSect(1) < minEl And iOsl = nLayLeft Then
                                ' Finds the first present xd/d point from index 22. The layer is
                                ' compared with it and, in the Else branch, extended along it.
                                For J = 22 To 41
                                    If xd(J) <> 0 Or d(J) <> 0 Then
                                        ElevL1 = xd(J)
                                        ElevL2 = d(J)
                                        Exit For
                                    End If
                                Next J
                                ' If the layer starts exactly on that point, a line is drawn from
                                ' the leftmost section point to the layer start. This happens only
                                ' when the leftmost elevation is not above curminEl.
                                If PntLayer(1) = ElevL1 And PntSect(1) = ElevL2 Then
                                    If Not (minEl > curminEl) Then
                                        PntLayer1(1) = minPrOff
                                        PntSect1(1) = minEl
                                        PntLayer1(2) = PntLayer(1)
                                        PntSect1(2) = PntSect(1)
                                        Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)
                                    End If
                                Else
                                    ' Otherwise the layer is cut against the segment from that
                                    ' xd/d point to xd(0),d(0). This runs only when the leftmost
                                    ' section elevation is at least d(0).
                                    If minEl >= oyl Then
                                        Call LineLine3(ID_Mater, ElevL1, ElevL2, oxl, oyl, PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XoffStart, YoffStart, 0)
                                        ' A crossing left of and below xd(0),d(0) lies outside the
                                        ' outer point, so the first two xg/g segments are tried
                                        ' instead.
                                        If XoffStart < xd(0) And YoffStart < d(0) Then
                                            For v = 0 To 1
                                                XondGpal = 0 : Onsec = 0
                                                If xg(v) <> 0 Or (xg(v) = 0 And g(v) <> 0) Then
                                                    Call LineLine3(ID_Mater, xg(v), g(v), xg(v + 1), g(v + 1), PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XondGpal, Onsec, 0)
                                                End If
                                                ' A crossing counts only if both of its values are
                                                ' nonzero and its offset lies between xd(0) and 0.
                                                ' OnSect must then confirm that xg/g at XoffStart
                                                ' has the same elevation.
                                                If XondGpal <> 0 And Onsec <> 0 And XondGpal >= xd(0) And XondGpal < 0 Then
                                                    Call OnSect(xg, g, XoffStart, Y0sect, 0)
                                                    If Y0sect = Onsec Then
                                                        XoffStart = XondGpal
                                                        YoffStart = Onsec
                                                    End If
                                                    ' The loop stops at the first valid crossing,
                                                    ' whether or not OnSect confirmed it.
                                                    Exit For
                                                End If
                                            Next v
                                        End If
                                        ' The extension is drawn only for a crossing left of the
                                        ' centre line and not beyond xd(0), and only while xd(21)
                                        ' is zero.
                                        If XoffStart < 0 And XoffStart >= xd(0) Then
                                            If xd(21) = 0 Then
                                                PntLayer1(1) = XoffStart
                                                PntSect1(1) = YoffStart
                                                PntLayer1(2) = PntLayer(1)
                                                PntSect1(2) = PntSect(1)
                                                Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            curminEl = PntSect(1)
                            curmaxEl = PntSect(2)
                        End If
                    Next numM
                    ' Set after the first point with materials, so later left points draw only
                    ' their own layer lines.
                    newLeft = True
                End If
            End If
        Next iOsl

        ' Right half mirrors the left: it scans from 58 inward to 40 and uses index 80 as the
        ' outer limit.
        For iOsl = 58 To 40 Step -1
            If subsect.Elev(iOsl) <> 0 Or subsect.offset(iOsl) <> 0 Then
                If nLayRight = 0 Then nLayRight = iOsl
                If subsect.Layers_Renamed(iOsl).numofmaterials > 0 Then
                    curminEl = 0
                    curmaxEl = 0
                    ID_Layer = 0
                    For numM = 1 To subsect.Layers_Renamed(iOsl).numofmaterials
                        If subsect.Layers_Renamed(iOsl).Materials(numM).thick <> 0 Then
                            If curminEl = 0 Then
                                curminEl = subsect.Elev(iOsl)
                                curmaxEl = subsect.Elev(iOsl - 1)
                            End If
                            If curmaxEl = 0 Then
                                i = iOsl - 1
                                Dim shor5 As Short = CShort(i)
                                ' The search for a nonzero elevation runs toward the centre, down
                                ' to index 40.
                                For J = shor5 To 40 Step -1
                                    If subsect.Elev(J) <> 0 Then
                                        curmaxEl = subsect.Elev(J)
                                        ID_Layer = J
                                        Exit For
                                    End If
                                Next J
                            End If

                            PntLayer(1) = subsect.offset(iOsl)
                            If ID_Layer <> 0 Then
                                PntLayer(2) = subsect.offset(ID_Layer)
                            Else
                                PntLayer(2) = subsect.offset(iOsl - 1)
                            End If
                            PntSect(1) = curminEl - subsect.Layers_Renamed(iOsl).Materials(numM).thick / 100
                            PntSect(2) = curmaxEl - subsect.Layers_Renamed(iOsl).Materials(numM).thick / 100
                            'Attention Here
                            Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer, PntSect, factor, bas, xbase, ybase)

                            ' The same one-time extension rule as the left side, checked against
                            ' the rightmost elevation maxEl.
                            If newRight = False And PntSect(1) > maxEl And iOsl = nLayRight Then
                                Call LineLine3(ID_Mater, PntLayer(1), subsect.Elev(iOsl), maxPrOff, maxEl, PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XoffStart, YoffStart, 0)
                                PntLayer1(2) = PntLayer(1)
                                PntSect1(2) = PntSect(1)
                                PntLayer1(1) = XoffStart
                                PntSect1(1) = YoffStart

                                Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)

                            ElseIf newRight = False And PntSect(1) < maxEl And iOsl = nLayRight Then
                                ' Finds the first present xd/d point scanning inward from 58.
                                For J = 58 To 41 Step -1
                                    If xd(J) <> 0 Or d(J) <> 0 Then
                                        OffsL1 = xd(J)
                                        OffsL2 = d(J)
                                        Exit For
                                    End If
                                Next J
                                If PntLayer(1) = OffsL1 And PntSect(1) = OffsL2 Then
                                    If Not (maxEl > curminEl) Then
                                        PntLayer1(1) = maxPrOff
                                        PntSect1(1) = maxEl
                                        PntLayer1(2) = PntLayer(1)
                                        PntSect1(2) = PntSect(1)
                                        Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)
                                    End If
                                Else
                                    If maxEl >= oyr Then
                                        Call LineLine3(ID_Mater, OffsL1, OffsL2, oxr, oyr, PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XoffStart, YoffStart, 0)

                                        ' A crossing right of and below xd(80),d(80) makes the
                                        ' code walk the xg/g segments from index 80 toward 0.
                                        If XoffStart > xd(80) And YoffStart < d(80) Then
                                            For v = 80 To 1 Step -1
                                                XondGpal = 0 : Onsec = 0
                                                If xg(v) <> 0 Or (xg(v) = 0 And g(v) <> 0) Then
                                                    Call LineLine3(ID_Mater, xg(v), g(v), xg(v - 1), g(v - 1), PntLayer(1), PntSect(1), PntLayer(2), PntSect(2), XondGpal, Onsec, 0)
                                                End If
                                                ' A crossing counts only if its offset lies between
                                                ' 0 and xd(80) and both of its values are nonzero.
                                                If XondGpal <> 0 And Onsec <> 0 And XondGpal <= xd(80) And XondGpal > 0 Then
                                                    Call OnSect(xg, g, XoffStart, Y0sect, 0)
                                                    ' Unlike the left side, this loop stops only when
                                                    ' OnSect confirms the elevation. Otherwise it keeps
                                                    ' trying segments further in.
                                                    If Y0sect = Onsec Then
                                                        XoffStart = XondGpal
                                                        YoffStart = Onsec
                                                        Exit For
                                                    End If
                                                End If
                                            Next v
                                        End If

                                        If XoffStart > 0 And XoffStart <= xd(80) Then
                                            ' The extension is drawn only while xd(59) is zero,
                                            ' mirroring the xd(21) check on the left.
                                            If xd(59) = 0 Then
                                                PntLayer1(1) = XoffStart
                                                PntSect1(1) = YoffStart
                                                PntLayer1(2) = PntLayer(1)
                                                PntSect1(2) = PntSect(1)
                                                Call Draw1Short(subsect.Layers_Renamed(iOsl).Materials(numM).materialName, 0.0003 * sca, PntLayer1, PntSect1, factor, bas, xbase, ybase)
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                            curminEl = PntSect(1)
                            curmaxEl = PntSect(2)
                        End If
                    Next numM
                    newRight = True
                End If
            End If
        Next iOsl
        Exit Sub

' Errors end the routine without a message.
Err_Layout:
        Err.Clear()

    End Sub


    ''' <summary>
    ''' Rebuilds the section drawing for the station in RoadSection.station2. It keeps grid redraw
    ''' off while it works and restores redraw on every exit path. OnScreen is set True during the
    ''' build and always reset to False.
    ''' </summary>
    Public Function Drawsect()

        ' Each coordinate array holds indices 0..80. A grid with more data rows than that raises
        ' an exception, which the Catch logs.
        Dim X(80), Y(80), X1(80), Y1(80) As Single, get1 As Short
        Dim X2(80), Y2(80), X5(80), Y5(80) As Single, s As Short, tc As Short
        Dim X3, Y3 As Double, X4, xmin, X3min, X4min As Double
        Dim Y4 As String
        Dim file1 As String, tot As Object, xdfinal As Single
        Dim lineText As String
        Dim stationValue As Single
        Dim zoom As Boolean
        Dim fx, fy, px, py As Single
        Dim xxx, yyy, width, height As Single
        Dim Onsec, XondGpal, YondGpal As Single
        Dim modD2 As Boolean
        Dim BasinId(80) As Short, BasinCod(80) As String
        Dim StructID(80) As Short, StructCod(80) As String
        Dim NRecSub As Object

        Dim xslopcur As Single, yslopcur As Single
        Dim typeLayLeft As Object
        Dim Recs1 As DAO.Recordset
        Dim qd As DAO.QueryDef
        Dim CS1 As String
        Dim widthsection, nxdfinal, prL As Single
        Dim locWidth, getw As Single
        Dim gdL As Short
        Dim ut As RoadSect.Utilit
        Dim car As RoadLayout.Develop
        Dim guardRailData As GuardRail
        Dim param As GeneralParameters.Parameters

        s = 0

        Try
            ' Both files are removed first, so any long.dxf read below is one produced during this
            ' call.
            If Dir(AppPath & "\long1.dxf") <> "" Then Kill(AppPath & "\long1.dxf")
            If Dir(AppPath & "\long.dxf") <> "" Then Kill(AppPath & "\long.dxf")

            ' Redraw is turned off while the grids are read, and turned back on at each exit.
            With RoadSection.Exist
                .Redraw = False
            End With
            With RoadSection.Basin
                .Redraw = False
            End With
            With RoadSection.Structure_Renamed
                .Redraw = False
            End With

            Call generalParam.readparameters(param)

            With RoadSection.Exist
                ' Row 0 is skipped. Columns 1 and 2 become X and Y starting at index 0, so s
                ' counts the points read.
                For get1 = 1 To .Rows - 1
                    .row = get1
                    .col = 1
                    X(s) = PortVal(ConvertPoint(.Text))
                    .col = 2
                    Y(s) = PortVal(ConvertPoint(.Text))
                    s = s + 1
                Next get1
            End With

            ' Basin and structure data come from tables whose names are Globalvalue plus a fixed
            ' suffix, looked up for the current station.
            tot = GetExist5((Globalvalue & "BASIN1"), X1, Y1, CDbl(ConvertPoint(RoadSection.station2.Text)), BasinId, BasinCod, "")
            tot = GetExist5((Globalvalue & "STRUCTURE1"), X2, Y2, CDbl(ConvertPoint(RoadSection.station2.Text)), StructID, StructCod, "")

            stationValue = CDbl(ConvertPoint(RoadSection.station2.Text))
            CS1 = CurrentSect
            OnScreen = True

            xxx = 200 : yyy = 200 : xmin = 0 : X3min = 0
            ' This parameterized query fetches the roadslist row for the current road.
            qd = db.CreateQueryDef("", "PARAMETERS pRoad Text; select *  from roadslist where road=pRoad")
            qd.Parameters("pRoad").Value = Globalvalue
            Recs1 = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' MoveFirst on an empty recordset throws, so a road missing from roadslist ends in the
            ' Catch.
            Recs1.MoveFirst()
            ' Guardrail data is merged into the structure arrays only when the road has guardrails
            ' enabled.
            If (Recs1.Fields("EnableGuardRails").Value) Then
                GetGuardrail(guardRailData,
                MyCsng(ConvertPoint(RoadSection.station2.Text)), Globalvalue)

                UpdateGuardRailInStructure(Globalvalue, MyCsng(ConvertPoint(RoadSection.station2.Text)), guardRailData, X, Y, X2, Y2, StructID, StructCod)
            End If
            GetUtilSCREEN(ut)
            GetlandSCREEN(car)
            ' SectDXF receives the ground, basin and structure arrays plus the utility and land
            ' data. It returns X4, which becomes Gmin.
            Call SectDXF(0, ConvertPoint(stationValue), CS1, X, Y, X1, Y1, X2, Y2,
            250, 250, xmin, X3min, X4, Y4, StructID, StructCod, BasinId, BasinCod, ut, car, "", False)
            Gmin = X4

            zoom = RoadSection.Pic.GetCurrentZoom(fx, fy, px, py)


            ' Closes file number 1 in case it is still open, so FileOpen can reuse that number.
            FileClose(1)

            '*****CHECK BEFORE MERGING IF ENTITIES ARE ALLOWED TO BLOCK BE INSERTED*****

            FileOpen(1, AppPath & "\long.dxf", OpenMode.Input)

            ' The DXF is scanned line by line for the AcDbBlockReference marker before the viewer
            ' loads it.
            While Not EOF(1)
                lineText = LineInput(1)
                If (lineText = "AcDbBlockReference") Then
                    MsgBox("It's impossible to insert block which has reference to another block!", MsgBoxStyle.Critical, AppVerName)
                    RoadSection.Basin.TopRow = 38
                    RoadSection.Structure_Renamed.TopRow = 38

                    With RoadSection.Exist
                        .Redraw = True
                    End With
                    With RoadSection.Basin
                        .Redraw = True
                    End With
                    With RoadSection.Structure_Renamed
                        .Redraw = True
                    End With

                    FileClose(1)
                    OnScreen = False
                    ' The GoTo jumps past the rest of the Try to the end of the function. The
                    ' Finally block still runs and closes the recordset and query.
                    GoTo L2
                End If
            End While

            FileClose(1)

            ' With a current section, long.dxf is loaded. Without one, an empty section is created
            ' and long1.dxf is shown with Gmin fixed at 10.
            If CS1 <> "" Then
                ' A failure to load the DXF is only logged, so colouring, zooming and grid restore
                ' still run.
                Try
                    RoadSection.Pic.filename = AppPath & "\long.dxf"
                    RoadSection.Pic.Regen(0)
                Catch ex As Exception
                    Logger.LogError("Error Drawsect Pic.Regen = " & ex.Message)
                End Try
                Call CheckifEmpty(ConvertPoint(stationValue))

            Else

                Call CreateEmptySection()
                Gmin = 10
                RoadSection.Pic.filename = AppPath & "\long1.dxf"
                RoadSection.Pic.Regen(0)
            End If

            ' Colours are applied, then the view zooms to the drawing's extents.
            Call SetColor1(RoadSection.Pic)

            RoadSection.Pic.ZoomExtents()
            RoadSection.Pic.Regen(0)

            ' Both grids are scrolled so row 38 is at the top, the same as on the block-reference
            ' path.
            With RoadSection.Basin
                .TopRow = 38
            End With

            With RoadSection.Structure_Renamed
                .TopRow = 38
            End With

            With RoadSection.Exist
                .Redraw = True
            End With

            With RoadSection.Basin
                .Redraw = True
            End With

            With RoadSection.Structure_Renamed
                .Redraw = True
            End With

            OnScreen = False

        Catch ex As Exception
            ' Any other failure is logged, and redraw and OnScreen are restored so the form stays
            ' usable.
            Logger.LogError("Error Drawsect = " & ex.Message)

            With RoadSection.Exist
                .Redraw = True
            End With
            With RoadSection.Basin
                .Redraw = True
            End With
            With RoadSection.Structure_Renamed
                .Redraw = True
            End With

            OnScreen = False
        Finally
            ' The recordset and query are closed on every path, including the early GoTo.
            If Recs1 IsNot Nothing Then Recs1.Close()
            If qd IsNot Nothing Then qd.Close()
        End Try

' This is the target of the block-reference abort.
L2:

    End Function



End Module

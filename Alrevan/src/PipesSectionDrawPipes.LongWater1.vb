' Draws the longitudinal profile of a water pipeline into the current drawing output, clipped to
' the horizontal window leftx..rightx. It first lays out the caption rows under the profile
' (levels, stations, depth, diameter, slope, material and turn numbers), then the vertical lines
' at each profile point, then the design and existing ground polylines, the deflection flags at
' intersection points and the crossing ellipses with their captions. Last come the four pipe
' outlines and the exposure circles. Every level is mapped to drawing height as level * (sca /
' sch) - pipes.pipesbas, so all parts share one vertical datum. The RoadLayout.Qstart2, vertex and
' qend calls must stay in that order for each polyline.
Partial Module PipesSectionDrawPipes

#Region "Long WATER"
    ''' <summary>
    ''' The arrays are read from index 1 upward: nry profile points (st, Ground, ground2, inlet,
    ''' diameter, materials, nam, wallthicks), num design-ground points (lg, g), num2
    ''' existing-ground points (lg2, g2e), nIP intersection points (Station, xc, yc), numCross
    ''' crossings (from index 0) and enums exposure points. A value of 0 in Ground or inlet means
    ''' the level is absent at that point. Drawn x positions are stations plus xbase. Output goes
    ''' straight to the drawing through the pipes, RoadLayout and DxfBuildFunctions calls, plus text
    ''' lines written to file number 3.
    ''' </summary>
    Public Sub LongWATER1(materials() As String, Station() As Single, _
                        xc() As Double, yc() As Double, nIP As Short, _
                        st() As Single, nam() As String, diameter() As Single, _
                        Ground() As Single, ground2() As Single, inlet() As Single, _
                        nry As Short, dfound As Short, lg() As Single, _
                        g() As Single, num As Short, _
                        lg2() As Single, g2e() As Single, num2 As Short, sca As Single, sch As Single, _
                        ByRef xbase As Double, ByRef dxf As Short, ByRef exact As Short, _
                        ByRef cross_st() As Double, ByRef cross_il() As Double, _
                        ByRef cross_diameter() As Single, ByRef cross_type() As String, _
                        ByRef numCross As Short, ByRef midot As Short, _
                        ByRef estation() As Double, ByRef eground() As Double, _
                        ByRef enums As Short, ByRef leftx As Single, ByRef rightx As Single, _
                        ByRef PipeId As Integer, ByRef wallthicks() As Single)

        Dim rl As String
        Dim hx As Double
        Dim ii As Short
        Dim t1 As Double
        ' t2 and T3 are untyped and swap between holding x and y from one vertex call to the next,
        ' so read each vertex call by the order of its arguments, not by these names.
        Dim t2 As Object
        Dim T3 As Object
        Dim lvl As Double
        Dim z1 As Single
        Dim param As GeneralParameters.Parameters
        Dim plc As Single
        Dim tslope As Short
        ' These are the vertical offsets of the caption rows below the profile, one step of 0.015
        ' * sca apart. With sca = 1000 they are -13, -28, ... -118. A caption's index in the
        ' caption list picks its row, and prop.Count - 1 is used as an index below, so the caption
        ' list must hold at most eight entries.
        Dim scm As New List(Of Single)(New Single() {-0.013 * sca, -0.028 * sca, -0.043 * sca, -0.058 * sca, -0.073 * sca, -0.088 * sca, -0.103 * sca, -0.118 * sca})
        Dim indxOffset As Single

        ' Parameters are read again on every call, so changes to the crossing Show flags and slope
        ' precision take effect on the next drawing.
        GlobalParams.generalParam.readparameters(param)
        tslope = param.Slopes_precisionW

        ' The whole drawing runs inside Try with an empty Catch. Any exception stops drawing at
        ' that point, leaves whatever was already written, and reports nothing to the caller.
        Try
            Dim minmidot As Single
            Dim maxmidot As Single
            Dim minDiameter As Double
            Dim maxDiameter As Double
            Dim diameterGap As Double
            Dim ss As Single
            Dim MG() As Single
            Dim LCG() As Single
            Dim nlg As Short
            Dim TXSCALE As Single
            Dim WO As Single
            Dim WO2 As Single
            Dim WO4 As Single
            Dim YV As Double
            Dim negav As Single
            Dim Layer As String
            Dim LayerName As String
            Dim wg As Double
            Dim wlth As Double
            Dim tt14 As Single
            Dim irt As Short
            Dim ATK As Single
            Dim StrId As String
            Dim yyl As Short
            Dim Grd1() As Single, Grd2() As Single, Gdiameter() As Single, Gwall() As Single, nGrd As Short
            Dim StrEl As Single
            Dim u6 As Short
            Dim v1 As Short
            Dim bt As Short
            Dim ci As Short
            Dim t8t As Single
            Dim t8 As Single
            Dim lph As Single
            Dim re As Single
            Dim tce As Short
            Dim seiz As Short
            Dim x1 As Single
            Dim y1 As Single
            Dim Ttdiam As Single
            Dim shf As Short
            Dim nn As Short
            Dim LayerCross As String
            Dim LayerCrossName As String
            Dim LayerCrossDiaIL As String
            Dim t28 As String
            Dim t6 As Double
            Dim T0 As Double
            Dim tx As Double
            Dim shh7 As Double
            Dim rh7 As Single

            ' TXSCALE turns a level into drawing height. For example, sca = 1000 and sch = 100
            ' give 10, so a level of 52.3 with pipes.pipesbas = 500 plots at 52.3 * 10 - 500 = 23.
            TXSCALE = sca / sch

            ' Resizing to nry makes index nry valid for the fill-forward loop and the Gwall copy
            ' below. Because the array is ByRef, the caller's array is resized too.
            ReDim Preserve wallthicks(nry)

            ' maxmidot turns a pipe diameter into level units for the crown height (invert +
            ' diameter * maxmidot). minmidot scales crossing diameters for the ellipse size. For
            ' midot = 3, a diameter of 20 gives a crown 20 * 0.025 = 0.5 above the invert. Any
            ' midot other than 1, 2 or 3 leaves both at 0.
            Select Case midot
                Case 1 ' in meters
                    maxmidot = 0.001
                    minmidot = 0.1
                Case 2 ' in decimeters
                    maxmidot = 0.01
                    minmidot = 1
                Case 3 ' in centimeters
                    maxmidot = 0.025
                    minmidot = 2.5
            End Select
            ' A zero wall thickness inherits the previous point's value, so {5, 0, 0, 7} becomes
            ' {5, 5, 5, 7}. Index 1 is never filled this way.
            For u6 = 2 To nry
                If wallthicks(u6) = 0 Then wallthicks(u6) = wallthicks(u6 - 1)
            Next u6

            ' WO is the base text height and spacing unit used throughout the drawing. It is
            ' halved only for pipes CAD output when dxf = 0. WO2 and WO4 are half and double that
            ' unit.
            If (dxf = 0) And pipes.PipesCadVersion Then
                WO = 0.001 * sca  ' 4-2-98
            Else
                WO = 0.002 * sca
            End If
            WO2 = WO / 2
            WO4 = 2 * WO
            ' YV is the lower end of the closing vertical drawn at the end of the ground line,
            ' below the zero line.
            YV = -0.03 * sca
            ' negav stays 0 when there is no existing ground, and it is passed as-is to
            ' AddTurnNumbers.
            If num2 <> 0 Then negav = -0.015 * sca

            'Layers
            Layer = pipelinesLayersList("Data").DxfName
            LayerName = pipelinesLayersList("Lines").DxfName

            ' The caption set depends on whether existing ground has more than one point. A
            ' caption missing from the list simply skips its row.
            Dim prop As List(Of GlobalStructures.PipesSectionGridCaptions) = PipesSections.GetDesignGridCaptionsList(GlobalEnums.PipelineType.WaterSupply, num2 > 1)
            Dim index As Short

            index = prop.FindIndex(Function(p) p.EnglishCaption = "GROUND LEVEL") 'Ground level
            If index <> -1 Then
                indxOffset = scm(index)
                ' Both ground-level captions draw through the same routine with the same data.
                ' Only the row offset taken from the caption index differs.
                AddGroundLevelData(Layer, LayerName, nry, num, st, WO2, WO4, xbase, indxOffset, sca, WO, Ground, lg, ground2, g, leftx, rightx, dxf)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "EXISTING G.L.") 'EXISTING GROUND LEVEL
            If index <> -1 Then
                indxOffset = scm(index)
                AddExistingLevelData(Layer, LayerName, nry, st, WO2, WO4, xbase, indxOffset, sca, WO, lg2, g2e, ground2, num2, leftx, rightx, dxf)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "DESIGNED G.L.") 'DESIGNED GROUND LEVEL
            If index <> -1 Then
                indxOffset = scm(index)
                AddGroundLevelData(Layer, LayerName, nry, num, st, WO2, WO4, xbase, indxOffset, sca, WO, Ground, lg, ground2, g, leftx, rightx, dxf)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "STATION") 'STATION
            If index <> -1 Then
                indxOffset = scm(index)
                AddStationData(Layer, LayerName, nry, st, WO2, xbase, indxOffset, WO, WO4, leftx, rightx, dxf, sca)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "INVERT LEVEL") 'INVERT LEVEL
            If index <> -1 Then
                indxOffset = scm(index)
                AddInvertLevelData(Layer, LayerName, nry, st, WO2, xbase, inlet, indxOffset, WO, WO4, leftx, rightx, dxf, sca)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "PIPE DEPTH") 'PIPE DEPTH
            If index <> -1 Then
                indxOffset = scm(index)
                AddPipeDepthData(Layer, LayerName, nry, st, WO2, xbase, Ground, inlet, indxOffset, WO, WO4, leftx, rightx, dxf, sca)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "DIAMETER") 'DIAMETER
            If index <> -1 Then
                indxOffset = scm(index)
                AddDiameterData(Layer, LayerName, diameter, minDiameter, maxDiameter, nry, st, xbase, indxOffset, WO, diameterGap, sca, midot, leftx, rightx, dxf)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "SLOPE") 'SLOPE
            If index <> -1 Then
                indxOffset = scm(index)
                AddSlopeData(Layer, nry, st, xbase, indxOffset, WO, inlet, tslope, leftx, rightx, dxf, sca)
            End If

            index = prop.FindIndex(Function(p) p.EnglishCaption = "MATERIAL") 'MATERIAL
            If index <> -1 Then
                indxOffset = scm(index)
                AddMaterialsData(Layer, LayerName, materials, indxOffset, nry, st, WO, leftx, rightx, xbase, dxf, sca)
            End If

            ' Turn numbers are always drawn, on the last caption row, whether or not a caption for
            ' them exists.
            indxOffset = scm(prop.Count - 1)
            AddTurnNumbers(Layer, LayerName, nry, st, WO2, WO4, xbase, indxOffset, sca, nam, WO, negav, leftx, rightx, dxf)

            ' pipeline itself
            For ii = 1 To nry
                hx = st(ii) + xbase
                If inlet(ii) <> 0 And Ground(ii) <> 0 Then
                    lvl = inlet(ii) * TXSCALE - pipes.pipesbas  ' 5.18
                    pipes.kavInP(LayerName, hx, 0.0#, hx, lvl, leftx, rightx, xbase)
                    pipes.kavInP(LayerName, hx, lvl + diameter(ii) * maxmidot * TXSCALE, hx, Ground(ii) * TXSCALE - pipes.pipesbas, leftx, rightx, xbase)
                Else
                    If (Ground(ii) <> 0) Then
                        pipes.kavInP(LayerName, hx, 0.0#, hx, Ground(ii) * TXSCALE - pipes.pipesbas, leftx, rightx, xbase)
                    Else
                        If inlet(ii) <> 0 Then pipes.kavInP(LayerName, hx, 0.0#, hx, inlet(ii) * TXSCALE - pipes.pipesbas, leftx, rightx, xbase)
                    End If
                End If
            Next

            ' When the profile ends before the window's right edge, a closing vertical is drawn
            ' from YV up to the last design-ground point. If that point's station is 0, the last
            ' existing-ground point is used instead.
            If num > 0 Or num2 > 0 Then
                If st(nry) < rightx Then
                    If lg(num) <> 0 Then
                        hx = lg(num) + xbase
                        lvl = g(num) * TXSCALE - pipes.pipesbas
                    Else
                        hx = lg2(num2) + xbase
                        lvl = g2e(num2) * TXSCALE - pipes.pipesbas
                    End If
                    pipes.kavInP(LayerName, hx, YV, hx, lvl, leftx, rightx, xbase)
                End If
            End If

            Layer = pipelinesLayersList("Design_G.L.").DxfName

            bt = 0
            ' When exact = 0, the design ground comes from its own points (lg, g) and may have
            ' gaps. Otherwise it is drawn as one line through the pipe's own stations and ground
            ' levels.
            If exact = 0 Then
                ' Ground_range fills MG (stations) and LCG (levels) with nlg points inside the
                ' window. An LCG value of -5000 marks a break in the line.
                ReDim MG(num + 1 + 1) 'num is index of the first point after riser so (num+1) + extra 1
                ReDim LCG(num + 1 + 1)

                pipes.Ground_range(lg, g, num, MG, LCG, nlg, leftx, rightx)
                bt = 0
                ' plc is a small state machine: 0 means no point is held, 1 means one point is
                ' held but no polyline is open, and 2 means a polyline is open. A polyline opens
                ' only when a second point arrives, so a lone point between breaks draws nothing.
                ' A break or the last point closes the open polyline. For example, levels {3, 4,
                ' -5000, 6, 7} give two separate two-vertex polylines.
                While bt <> nlg
                    bt = bt + 1
                    If LCG(bt) = -5000 Then
                    Else
                        Select Case plc
                            Case 0
                                t8t = MG(bt)
                                t8 = LCG(bt)
                                plc = 1
                            Case 1
                                ' lph is passed to Qstart2 as its second argument. Its value
                                ' depends on the line kind: 0.0004 * sca for design ground, 0.0002
                                ' * sca for existing ground and 0.00005 * sca for the pipe
                                ' outlines.
                                lph = 0.0004 * sca
                                re = 0.0#
                                tce = 0
                                seiz = 0

                                RoadLayout.Qstart2(Layer, lph, re, tce, seiz)
                                ' The held first point was stored raw in state 0, so it is
                                ' converted to drawing height only now, when the polyline actually
                                ' starts.
                                t8 = t8 * TXSCALE - pipes.pipesbas
                                t2 = t8t + xbase
                                T3 = t8
                                re = 0.0#
                                tce = 0
                                RoadLayout.vertex(Layer, t2, T3, re, tce)
                                t8 = T3
                                t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                                T3 = MG(bt) + xbase
                                t2 = t8
                                re = 0.0#
                                tce = 0
                                RoadLayout.vertex(Layer, T3, t2, re, tce)
                                t8 = t2
                                plc = 2
                            Case 2
                                t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                                T3 = MG(bt) + xbase
                                t2 = t8
                                re = 0.0#
                                tce = 0
                                RoadLayout.vertex(Layer, T3, t2, re, tce)
                                t8 = t2
                        End Select
                        If bt <> nlg Then Continue While
                    End If

                    If plc = 2 Then
                        tce = 0
                        RoadLayout.qend(Layer, tce)
                    End If
                    plc = 0
                End While
            Else
                ReDim MG(nry + 1 + 1)
                ReDim LCG(nry + 1 + 1)
                ' In this mode no break markers are handled, and all nlg points go into one
                ' polyline.
                pipes.Ground_range(st, Ground, nry, MG, LCG, nlg, leftx, rightx)
                lph = 0.0004 * sca
                re = 0.0#
                seiz = 0
                tce = 0
                RoadLayout.Qstart2(Layer, lph, re, seiz, tce)
                For bt = 1 To nlg

                    t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                    T3 = MG(bt) + xbase
                    t2 = t8
                    re = 0.0#
                    seiz = 0
                    RoadLayout.vertex(Layer, T3, t2, re, seiz)
                    t8 = t2
                Next bt
                seiz = 0
                RoadLayout.qend(Layer, seiz)
            End If

            ' Existing ground is drawn only with more than one point, using the same two modes as
            ' the design ground but a thinner line.
            If num2 > 1 Then
                If exact = 0 Then
                    Layer = pipelinesLayersList("Existing_G.L.").DxfName
                    bt = 0
                    ReDim MG(num2 + 1 + 1)
                    ReDim LCG(num2 + 1 + 1)
                    pipes.Ground_range(lg2, g2e, num2, MG, LCG, nlg, leftx, rightx)
                    bt = 0
                    While bt <> nlg
                        bt = bt + 1
                        If LCG(bt) = -5000 Then
                        Else
                            Select Case plc
                                Case 0
                                    t8t = MG(bt)
                                    t8 = LCG(bt)
                                    plc = 1
                                Case 1
                                    lph = 0.0002 * sca
                                    re = 0.0#
                                    seiz = 0
                                    tce = 0
                                    RoadLayout.Qstart2(Layer, lph, re, seiz, tce)
                                    t8 = t8 * TXSCALE - pipes.pipesbas
                                    t2 = t8t + xbase
                                    T3 = t8
                                    re = 0.0#
                                    tce = 0
                                    RoadLayout.vertex(Layer, t2, T3, re, tce)
                                    t8 = T3

                                    t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                                    T3 = MG(bt) + xbase
                                    t2 = t8
                                    re = 0.0#
                                    tce = 0
                                    RoadLayout.vertex(Layer, T3, t2, re, tce)
                                    t8 = t2
                                    plc = 2
                                Case 2
                                    t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                                    T3 = MG(bt) + xbase
                                    t2 = t8
                                    re = 0.0#
                                    tce = 0
                                    RoadLayout.vertex(Layer, T3, t2, re, tce)
                                    t8 = t2
                            End Select
                            If bt <> nlg Then Continue While
                        End If
                        If plc = 2 Then
                            tce = 0
                            RoadLayout.qend(Layer, tce)
                        End If
                        plc = 0
                    End While
                Else
                    ReDim MG(nry + 1 + 1) 'number of point above Pipe + 1
                    ReDim LCG(nry + 1 + 1)
                    Layer = pipelinesLayersList("Existing_G.L.").DxfName
                    bt = 0
                    pipes.Ground_range(st, ground2, nry, MG, LCG, nlg, leftx, rightx)

                    lph = 0.0002 * sca
                    re = 0.0#
                    tce = 0
                    seiz = 0
                    RoadLayout.Qstart2(Layer, lph, re, tce, seiz)
                    For bt = 1 To nlg

                        t8 = LCG(bt) * TXSCALE - pipes.pipesbas
                        T3 = MG(bt) + xbase
                        t2 = t8
                        re = 0.0#
                        tce = 0
                        RoadLayout.vertex(Layer, T3, t2, re, tce)
                        t8 = t2
                    Next bt
                    tce = 0
                    RoadLayout.qend(Layer, tce)
                End If
            End If

            ' Flags go only on interior intersection points inside the window. A flag closer than
            ' 2 * WO to the previous station is skipped to avoid crowding, except the first one.
            ' dalfa gives a signed deflection from three consecutive coordinates, and its sign
            ' picks a right or left flag. The flag stands on the pipe ground level interpolated at
            ' that station. The label shows pi - |ATK|, so ATK = 0.3 prints the angle 2.84 rad as
            ' formatted by geom.angle1.
            For bt = 2 To nIP - 1
                If Station(bt) >= leftx And Station(bt) <= rightx Then
                    If (bt = 2) Or ((Station(bt) - Station(bt - 1)) > 2 * WO) Then    ' LINES
                        ATK = RoadEXTRAC.dalfa(xc(bt - 1), yc(bt - 1), xc(bt), yc(bt), xc(bt + 1), yc(bt + 1))
                        pipes.OnLongp(st, Ground, nry, Station(bt), tt14, irt)
                        wg = Station(bt) + xbase
                        wlth = tt14 * TXSCALE - pipes.pipesbas    ' 5.18

                        If ATK > 0 Then
                            rl = "r"
                        Else : rl = "l"
                        End If

                        RoadLongt.FlagD(wg, wlth, rl, sca)
                        ' Draw the angle value in the text layer
                        pipes.TextInP("Flag", wg - WO2, wlth + WO, WO, 90.0#, "a = " + geom.angle1(1, 3.14159265359 - Math.Abs(ATK), False), leftx, rightx, xbase, dxf)
                    End If
                End If
            Next

            ' Each crossing is drawn as an ellipse at its invert, with a leader and captions
            ' stacked above the ground level at its station.
            If numCross <> 0 Then
                LayerCross = pipelinesLayersList("Cross").DxfName
                LayerCrossName = pipelinesLayersList("Cross_st").DxfName
                LayerCrossDiaIL = pipelinesLayersList("Cross_dia_IL").DxfName
                For nn = 0 To numCross - 1
                    x1 = cross_st(nn)
                    y1 = cross_il(nn)
                    Ttdiam = cross_diameter(nn)
                    If x1 >= leftx And x1 <= rightx Then
                        ' The ground level at the crossing comes from the design ground. If shf
                        ' comes back 0, it is looked up on the existing ground instead.
                        pipes.OnLongp(lg, g, num, x1, z1, shf)
                        If shf = 0 Then pipes.OnLongp(lg2, g2e, num2, x1, z1, shf)
                        ' A missing invert defaults to 1 below ground. A missing diameter defaults
                        ' to 20 / minmidot, so the drawn size Ttdiam * minmidot is always 20 in
                        ' that case. With midot = 3, for example, Ttdiam becomes 8.
                        If y1 = 0 Then y1 = z1 - 1  ' 2-2-98
                        If Ttdiam = 0 Then Ttdiam = (20 / minmidot)  ' 2-2-98
                        lvl = y1 * TXSCALE - pipes.pipesbas    ' 5.18
                        pipes.Ellipse(LayerCross, x1 + xbase, lvl, Ttdiam * minmidot, TXSCALE, False, 0)
                        'Cross Station
                        t28 = LayerCrossName
                        ' In the parameters a False Show flag means the item is printed. The
                        ' leader from 2 * WO to 13.5 * WO above ground is drawn when at least one
                        ' crossing item is printed.
                        If (param.ShowCrossDiameterW = False) Or (param.ShowCrossILW = False) Or (param.ShowCrossTypeW = False) Or (param.ShowCrossStationW = False) Or (param.ShowCrossingPipeW = False) Then
                            t1 = x1 + xbase
                            t6 = (z1 * TXSCALE - pipes.pipesbas) + 2 * WO
                            T0 = x1 + xbase
                            tx = (z1 * TXSCALE - pipes.pipesbas) + 13.5 * WO    ' 5.18
                            RoadLayout.kav1(t28, t1, t6, T0, tx, 0, 0)
                        End If

                        ' lvl is reused here as the x of the station caption and of the labels
                        ' placed right of it.
                        lvl = x1 + xbase - WO2    '5.18
                        ' Each pText call here is followed by exactly one PrintLine to file number
                        ' 3 on every branch, and that pairing must be kept when adding or removing
                        ' branches.
                        pipes.pText(t28, lvl, (z1 * TXSCALE - pipes.pipesbas) + 2 * WO, WO, 90.0#, 3, dxf, "")

                        ' CROSSING COMMENTS ADDING CODE *************
                        yyl = 1
                        If cross_type(nn) = "" Then
                            yyl = 0
                        ElseIf (dxf = 0) And (Asc(cross_type(nn)) > 220) Then
                            yyl = 0
                        End If

                        If yyl Then
                            ' StrId receives the display name of the pipe at this crossing. An
                            ' empty result means no name, and the shorter caption sets below are
                            ' used.
                            pipes.GetPipeNameToDisplay(pipes.pipesdb, PipeId, cross_st(nn), cross_il(nn), StrId)
                            If StrId <> "" Then
                                ' All eight combinations of the three flags are covered. Each
                                ' False flag adds its part (type, station, pipeline name), and the
                                ' final Else is the all-True case, which prints an empty caption.
                                If param.ShowCrossStationW = False And param.ShowCrossingPipeW = False And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn) + "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False) + " Pipeline: " + StrId)
                                ElseIf param.ShowCrossStationW = False And param.ShowCrossingPipeW = True And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn) + "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                ElseIf param.ShowCrossStationW = True And param.ShowCrossingPipeW = True And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn))
                                ElseIf param.ShowCrossStationW = False And param.ShowCrossingPipeW = False And param.ShowCrossTypeW = True Then
                                    PrintLine(3, "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False) + " Pipeline: " + StrId)
                                ElseIf param.ShowCrossStationW = True And param.ShowCrossingPipeW = False And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn) + " Pipeline: " + StrId)
                                ElseIf param.ShowCrossStationW = False And param.ShowCrossingPipeW = True And param.ShowCrossTypeW = True Then
                                    PrintLine(3, "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                ElseIf param.ShowCrossStationW = True And param.ShowCrossingPipeW = False And param.ShowCrossTypeW = True Then
                                    PrintLine(3, " Pipeline: " + StrId)
                                Else
                                    PrintLine(3, "")
                                End If
                            Else
                                ' Without a pipe name only the type and station flags matter. Both
                                ' True gives an empty caption.
                                If param.ShowCrossStationW = False And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn) + "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                ElseIf param.ShowCrossStationW = False And param.ShowCrossTypeW = True Then
                                    PrintLine(3, "  St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                ElseIf param.ShowCrossStationW = True And param.ShowCrossTypeW = False Then
                                    PrintLine(3, cross_type(nn))
                                Else
                                    PrintLine(3, "")
                                End If
                            End If
                        Else
                            ' Same lookup as above, but the type is never shown here, so only the
                            ' station and pipeline flags decide the caption.
                            pipes.GetPipeNameToDisplay(pipes.pipesdb, PipeId, cross_st(nn), cross_il(nn), StrId)
                            If StrId <> "" Then
                                If param.ShowCrossingPipeW = False And param.ShowCrossStationW = False Then
                                    PrintLine(3, "St. " + GlobalStringFunctions.makestring(cross_st(nn), False) + " Pipeline: " + StrId)
                                ElseIf param.ShowCrossingPipeW = True And param.ShowCrossStationW = False Then
                                    PrintLine(3, "St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                ElseIf param.ShowCrossingPipeW = False And param.ShowCrossStationW = True Then
                                    PrintLine(3, " Pipeline: " + StrId)
                                Else
                                    PrintLine(3, "")
                                End If
                            Else
                                If param.ShowCrossStationW = False Then
                                    PrintLine(3, "St. " + GlobalStringFunctions.makestring(cross_st(nn), False))
                                Else
                                    PrintLine(3, "")
                                End If
                            End If
                        End If

                        ' END CROSSING COMMENTS ADDING CODE *************
                        If dxf Then
                            t28 = LayerCrossDiaIL
                        Else
                            t28 = LayerCross
                        End If

                        ' midot = 3 labels the diameter through phi2, and other units through phi.
                        ' Both place it 3.2 * WO right of the station caption, rotated a quarter
                        ' turn.
                        If param.ShowCrossDiameterW = False Then
                            If midot = 3 Then
                                shh7 = (z1 * TXSCALE - pipes.pipesbas) + 2 * WO
                                rh7 = Math.PI / 2
                                pipes.phi2(Ttdiam, t28, lvl + 3.2 * WO, shh7, WO, rh7, 3, dxf, "", False, "")
                            Else
                                shh7 = (z1 * TXSCALE - pipes.pipesbas) + 2 * WO
                                rh7 = Math.PI / 2
                                pipes.phi(Ttdiam, t28, lvl + 3.2 * WO, shh7, WO, rh7, 3, dxf, "", False, "")
                            End If
                        Else
                            If param.ShowCrossStationW = False Then
                                PrintLine(3, "")
                            End If
                        End If
                        ' The invert label sits 2.2 * WO right of the station caption and starts
                        ' 6.5 * WO above ground.
                        pipes.pText(t28, lvl + 2.2 * WO, (z1 * TXSCALE - pipes.pipesbas) + 6.5 * WO, WO, 90.0#, 3, dxf, "")
                        If param.ShowCrossILW = False Then
                            PrintLine(3, "I.L. " + GlobalStringFunctions.makestring(y1, False))  ' 2-2-98
                        Else
                            PrintLine(3, "")
                        End If
                    End If
                Next nn 'Crossing
            End If

            ' When dfound = 0, the pipe outlines and exposure circles are not drawn at all.
            If dfound = 0 Then Exit Sub

            LayerName = pipelinesLayersList("Pipe").DxfName

            StrEl = diameter(1) * maxmidot
            ReDim Grd1(nry + 2)
            ReDim Grd2(nry + 2)
            ReDim Gdiameter(nry + 2)
            ReDim Gwall(nry + 2)

            ' Only points with a nonzero invert are copied into the Grd arrays, packed from index
            ' 1. The station, invert and wall thickness stay aligned by nGrd.
            nGrd = 0
            For bt = 1 To nry
                If inlet(bt) <> 0 Then
                    nGrd = nGrd + 1
                    Grd1(nGrd) = st(bt)
                    Grd2(nGrd) = inlet(bt)
                    Gwall(nGrd) = wallthicks(bt)
                End If
            Next
            'Ths below is done to preserve exposure
            If (leftx > Grd1(1)) And (leftx < Grd1(nGrd)) Then
                For bt = 1 To nGrd
                    If (Grd1(bt) >= leftx) Then
                        Exit For
                    End If
                Next bt
                Grd2(bt - 1) = RoadLayout.inter(Grd1(bt - 1), Grd2(bt - 1), Grd1(bt), Grd2(bt), leftx)

                Grd1(bt - 1) = leftx       ' 4.2
                For ci = 1 To bt - 2
                    Grd2(ci) = 0
                Next ci
            End If
            ' Example: stations {0, 50, 100} and rightx = 80 stop at bt = 2, so nGrd = 3 and point
            ' 3 moves to station 80 with an interpolated invert.
            If (rightx > Grd1(1)) And (rightx < Grd1(nGrd)) Then
                For bt = nGrd To 1 Step -1
                    If Grd1(bt) < rightx Then Exit For
                Next bt
                ' Points past the first one at or right of rightx are dropped by shortening nGrd,
                ' and that point is moved onto rightx.
                nGrd = bt + 1
                Grd2(nGrd) = RoadLayout.inter(Grd1(bt), Grd2(bt), Grd1(bt + 1), Grd2(bt + 1), rightx)
                Grd1(nGrd) = rightx

            End If
            ' Each point takes the diameter of the segment it starts, where st(bt) <= station <
            ' st(bt + 1). A point at or beyond the last profile station finds no segment and keeps
            ' diameter 0.
            For ci = 1 To nGrd
                For bt = 1 To nry - 1
                    If (Grd1(ci) >= st(bt)) And (Grd1(ci) < st(bt + 1)) Then
                        Gdiameter(ci) = diameter(bt)
                        Exit For
                    End If
                Next bt
            Next ci
            bt = 0

            ' Four outlines follow, all using the plc state machine: the invert line, the invert
            ' lowered by the wall thickness, the crown (invert + diameter), and the crown raised
            ' by the wall thickness. Points with a zero invert are skipped without closing the
            ' line, so each outline is one polyline.
            Do
                bt = bt + 1
                If Grd2(bt) <> 0 Then
                    Select Case plc
                        Case 0
                            t8t = Grd1(bt)
                            t8 = Grd2(bt)
                            plc = 1
                        Case 1
                            lph = 0.00005 * sca
                            re = 0.0#
                            tce = 0
                            seiz = 0
                            RoadLayout.Qstart2(LayerName, lph, re, tce, seiz)
                            t8 = t8 * TXSCALE - pipes.pipesbas
                            t2 = t8t + xbase
                            T3 = t8
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            t8 = T3
                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            T3 = Grd1(bt) + xbase
                            t2 = t8
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                            t8 = t2
                            plc = 2
                        Case 2
                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            t2 = Grd1(bt) + xbase
                            T3 = t8
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            t8 = T3
                    End Select
                End If
            Loop Until bt = nGrd

            If plc = 2 Then
                seiz = 0
                RoadLayout.qend(LayerName, seiz)
            End If
            plc = 0

            '                       =================

            bt = 0
            Do
                bt = bt + 1
                If Grd2(bt) <> 0 Then
                    ' The wall thickness is divided by 1000 and then scaled like a level. A wall
                    ' of 10 with TXSCALE = 10 gives an offset of 0.1.
                    ss = Gwall(bt) / 1000 * TXSCALE

                    Select Case plc
                        Case 0
                            t8t = Grd1(bt)
                            t8 = Grd2(bt)
                            plc = 1
                        Case 1
                            lph = 0.00005 * sca
                            re = 0.0#
                            tce = 0
                            seiz = 0
                            RoadLayout.Qstart2(LayerName, lph, re, tce, seiz)
                            t8 = t8 * TXSCALE - pipes.pipesbas
                            T3 = t8t + xbase
                            t2 = t8 - ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            t2 = Grd1(bt) + xbase
                            T3 = t8 - ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            plc = 2
                        Case 2
                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            T3 = Grd1(bt) + xbase
                            t2 = t8 - ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, T3, t2, re, seiz)

                    End Select
                End If
            Loop Until bt = nGrd

            If plc = 2 Then
                seiz = 0
                RoadLayout.qend(LayerName, seiz)
            End If
            plc = 0

            '                       =================

            bt = 0
            Do
                bt = bt + 1
                If Grd2(bt) <> 0 Then
                    Select Case plc
                        Case 0
                            t8t = Grd1(bt)
                            t8 = Grd2(bt)
                            plc = 1
                            ' The crown line starts at the invert and rises to the crown at the
                            ' first point, which draws a vertical end cap. StrEl holds the current
                            ' crown height above the invert.
                            StrEl = Gdiameter(bt) * TXSCALE * maxmidot
                        Case 1
                            lph = 0.00005 * sca
                            re = 0.0#
                            tce = 0
                            seiz = 0
                            RoadLayout.Qstart2(LayerName, lph, re, tce, seiz)
                            t8 = t8 * TXSCALE - pipes.pipesbas
                            t2 = t8t + xbase
                            T3 = t8
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            t8 = T3
                            T3 = t8t + xbase
                            t2 = t8 + StrEl
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            t2 = Grd1(bt) + xbase
                            T3 = t8 + StrEl
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            plc = 2
                        Case 2

                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            ' At a diameter change, a vertex at the old crown height is added at
                            ' the same station before StrEl is updated, so the crown steps
                            ' vertically. For example, with midot = 3 and TXSCALE = 10, going from
                            ' 200 to 300 steps the crown from 50 to 75 above the invert.
                            If Gdiameter(bt) <> Gdiameter(bt - 1) Then

                                T3 = Grd1(bt) + xbase
                                t2 = t8 + StrEl

                                re = 0.0#
                                seiz = 0
                                RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                                StrEl = Gdiameter(bt) * TXSCALE * maxmidot

                            End If
                            t2 = Grd1(bt) + xbase
                            T3 = t8 + StrEl

                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                    End Select
                End If
            Loop Until bt = nGrd
            ' The closing vertex drops back to the last invert at the last station, which closes
            ' the crown outline at the pipe end.
            If plc = 2 Then
                T3 = Grd1(bt) + xbase
                t2 = t8

                re = 0.0#
                seiz = 0
                RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                t8 = t2
                seiz = 0
                RoadLayout.qend(LayerName, seiz)
            End If
            plc = 0
            '                       =================

            bt = 0
            Do
                bt = bt + 1
                If Grd2(bt) <> 0 Then
                    ' This outer line follows the crown plus wall thickness and steps at diameter
                    ' changes the same way as the crown line.
                    ss = Gwall(bt) / 1000 * TXSCALE
                    Select Case plc
                        Case 0
                            t8t = Grd1(bt)
                            t8 = Grd2(bt)
                            plc = 1
                            StrEl = Gdiameter(bt) * TXSCALE * maxmidot
                        Case 1
                            lph = 0.00005 * sca
                            re = 0.0#
                            tce = 0
                            seiz = 0
                            RoadLayout.Qstart2(LayerName, lph, re, tce, seiz)
                            t8 = t8 * TXSCALE - pipes.pipesbas
                            t2 = t8t + xbase
                            T3 = t8
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            t8 = T3
                            T3 = t8t + xbase
                            t2 = t8 + StrEl + ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, T3, t2, re, seiz)

                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas
                            t2 = Grd1(bt) + xbase
                            T3 = t8 + StrEl + ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                            plc = 2
                        Case 2

                            t8 = Grd2(bt) * TXSCALE - pipes.pipesbas

                            If Gdiameter(bt) <> Gdiameter(bt - 1) Then
                                T3 = Grd1(bt) + xbase
                                t2 = t8 + StrEl + ss
                                re = 0.0#
                                seiz = 0
                                RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                                StrEl = Gdiameter(bt) * TXSCALE * maxmidot
                            End If
                            t2 = Grd1(bt) + xbase
                            T3 = t8 + StrEl + ss
                            re = 0.0#
                            seiz = 0
                            RoadLayout.vertex(LayerName, t2, T3, re, seiz)
                    End Select
                End If
            Loop Until bt = nGrd
            ' The end cap of the outer line drops to one wall thickness above the last invert.
            If plc = 2 Then
                T3 = Grd1(bt) + xbase
                t2 = t8 + ss
                re = 0.0#
                seiz = 0
                RoadLayout.vertex(LayerName, T3, t2, re, seiz)
                seiz = 0
                RoadLayout.qend(LayerName, seiz)
            End If

            '                       =================

            'exposure
            If (dxf = 0) Or (dxf = 1) Then
                LayerName = pipelinesLayersList("Exposure").DxfName

                For v1 = 1 To enums
                    If (estation(v1) >= leftx) And (estation(v1) <= rightx) Then
                        If eground(v1) <> 0 Then
                            DxfBuildFunctions.DXFDrawCircle(LayerName, estation(v1) + xbase, eground(v1) * TXSCALE - pipes.pipesbas, 0, 0.001 * sca, 0, 0)
                        End If
                    End If
                Next v1
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Module

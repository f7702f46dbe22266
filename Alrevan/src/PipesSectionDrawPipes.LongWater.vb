' Draws the longitudinal section of a water-supply pipeline into the CAD or DXF output. First it
' tidies the pipe arrays: zero inlet levels are filled from neighbouring points, and blank
' diameters and materials inherit from the point before. It then builds 1-based per-station arrays
' of inlet level, diameter, material and the two profile levels, and either computes air valves or
' loads them from the database. With dxf = 0 it draws one clipped range. Otherwise it splits the
' range into overlapping sheets, each with its own grid, captions, datum marker, body drawn by
' LongWATER1, valve blocks, subcritical-flow dashes and device symbols. Each pass calls FindMinMax
' for its range and then multiplies the module-level pipesbas by sca / sch before placing any
' elevation.
Option Explicit On
Imports System.Math
Imports Alrevan.ROADS
Imports Alrevan.MODULE11
Imports Alrevan.RoadLayout
Imports Alrevan.mTPlanes
Imports Alrevan.GlobalEnums
Imports Alrevan.PipesDorot
Imports Alrevan.geom
Imports Alrevan.GlobalStringFunctions
Imports Alrevan.Walls
Imports Alrevan.GlobalStructures
Imports Alrevan.PipesSections
Imports Alrevan.pipes

Partial Module PipesSectionDrawPipes

#Disable Warning IDE0060 ' Remove unused parameter
    ''' <summary>
    ''' stp, inlet1, diameter1 and temAir's arrays run in parallel over pipe points 0..nr2. lg/g
    ''' with num points and lg2/g2e with num2 points are the two longitudinal profiles. sca and sch
    ''' are the horizontal and vertical scales. xbase is the drawing x offset added to every
    ''' station. dxf chooses between single-range drawing (0) and paged sheet output (non-zero). stp
    ''' is ByRef, so when nr2 = 0 the caller's variable receives the new array made at 159.
    ''' </summary>
    Public Sub LongWATER(ByVal pipelineName As String,
                         ByVal nIP As Short,
                         ByVal xc() As Double,
                         ByVal yc() As Double,
                         ByVal nr2 As Short,
                         ByVal diameter1() As Single,
                         ByRef stp() As Double,
                         ByVal inlet1() As Double,
                         ByVal num As Short,
                         ByVal lg() As Single,
                         ByVal g() As Single,
                         ByVal num2 As Short,
                         ByVal lg2() As Single,
                         ByVal g2e() As Single,
                         ByVal sca As Single,
                         ByVal sch As Single,
                         ByVal xbase As Double,
                         ByVal dxf As Short,
                         ByVal exact As Short,
                         ByVal numCross As Short,
                         ByVal cross_st() As Double,
                         ByVal cross_il() As Double,
                         ByVal cross_diameter() As Single,
                         ByVal cross_type() As String,
                         ByVal midot As Short,
                         ByVal hebrew As Short,
                         ByVal estation() As Double,
                         ByVal eground() As Double,
                         ByVal enums As Short,
                         ByVal nameFirstSt As String,
                         ByVal include As Short,
                         ByVal temAir As pipeAir.DataAirVavle,
                         ByVal pipesid As Integer,
                         ByVal wallthicks() As Single,
                         ByVal distBetweenSt As Single,
                         ByVal wsStationDispInterval As Single,
                         Optional ByVal fileDXFPath As String = "",
                         Optional ByVal Overlap As Single = 0
                         )
        Try

            ' Filled by readparameters. It supplies the language, the air-valve flags and the
            ' manual-valve mode used below.
            Dim parameters As GeneralParameters.Parameters
            Dim dx As Single
            Dim et As Single

            Dim pipelinLayerName As String
            Dim datalayer As String
            Dim gslLayerName As String
            Dim AirLineL As String
            Dim datum As String
            Dim text2 As String

            Dim lastIndex As Short
            Dim i As Short
            Dim i1 As Short
            Dim na1() As String

            ' lg_min and lg_max are widened to cover the pipe stations. lg_minn and lg_maxx keep
            ' the bare profile range, so later tests can tell whether a drawn range touches the
            ' true start or end of the profile.
            Dim lg_min As Single
            Dim lg_max As Single
            Dim lg_minn As Single
            Dim lg_maxx As Single
            Dim numOfLines As Short
            Dim xmq() As Single

            Dim manualValves As Short
            Dim selectedValves() As PipesDorot.Valve
            Dim nValves As Short

            Dim ey() As String
            Dim num_of_stations As Short
            ' exa and the y_/d_/station_ arrays are 1-based per-station arrays. Entry k belongs to
            ' stp(k - 1).
            Dim exa() As Single
            Dim y_inlet_in_st() As Single
            Dim d_diameter_in_st() As Single
            Dim y_ip_in_station() As Single
            Dim y_ip2_in_station() As Single
            Dim station_material_name() As String
            Dim interSlope As Single
            Dim y_wall As Single
            Dim no As Short

            Dim cusp As Single
            Dim dy As Single
            Dim num_sect As Short
            Dim scale_ As Single
            Dim text_spaces As Single
            Dim textSizeINData As Single
            Dim x6 As Double
            Dim y6 As Double
            Dim xstart As Double
            Dim y7 As Double
            Dim lengha As Double
            Dim temdy As Single
            Dim temcus As Double
            Dim temp_x As Double
            Dim y_water_elevation As Single

            ' NextSheet counts the sheets drawn in paged mode. sheetOverlap is the whole-number
            ' overlap used when sampling the profile at a sheet's left edge.
            Dim NextSheet As Short
            Dim sheetOverlap As Short

            Dim pshir As Short
            Dim valveSymbolHeight As Single
            Dim xcaze2 As Double
            Dim y2 As Double

            Dim ter2 As Double
            Dim jml As Single
            Dim ds As Double
            Dim digobs As Double
            Dim D1 As Double
            Dim raz As Double
            Dim y22 As Double
            Dim xs As Double
            Dim ys As Double
            Dim yis As Single
            Dim x22 As Double
            Dim x22a As Double
            Dim x78 As Double
            Dim zx As Double

            ' criteria is the station length of one sheet. FinishLoop becomes 1 once the current
            ' sheet is stretched to reach lg_max.
            Dim sheetFinished As Boolean
            Dim FinishLoop As Short
            Dim criteria As Single
            Dim range_from_left As Single
            Dim k As Short

            ' Both values come from module-level settings. In paged mode et is read as a sheet
            ' length, with 0 meaning the whole range, rather than as an end station.
            dx = RangeFrom
            et = RangeTo

            GlobalParams.generalParam.readparameters(parameters)

            pipelinLayerName = pipelinesLayersList("Lines").DxfName ' text and layer names

            ' Empty inputs get small zeroed arrays, so later reads such as stp(0), stp(nr2), lg(1)
            ' and inlet1(i - 1) stay inside the array bounds.
            If (num = 0) Then
                ReDim lg(2), g(2)
            End If
            If (num2 = 0) Then
                ReDim lg2(2), g2e(2)
            End If
            If nr2 = 0 Then
                ReDim diameter1(2), stp(2), inlet1(2)
            End If

            If nr2 <> 0 Then
                ' nr2 is reset to the actual upper bound of inlet1, so the passed count is not
                ' trusted once points exist.
                lastIndex = UBound(inlet1, 1)
                nr2 = lastIndex
                ' i starts at 0, so the first point checked is index 1; inlet1(0) is never filled.
                ' For a zero inlet, the loop finds the next non-zero index i1 and passes the
                ' previous point, point i1 and this station to inter. Because each fill happens
                ' before the next index is checked, a run of zeros uses the value just filled as
                ' its left point. A zero with no non-zero point after it stays 0.
                Do
                    i = i + 1
                    If inlet1(i) = 0 Then
                        For i1 = i + 1 To lastIndex
                            If inlet1(i1) <> 0 Then Exit For
                        Next
                        If Not i1 > lastIndex Then inlet1(i) = inter(stp(i - 1), inlet1(i - 1), stp(i1), inlet1(i1), stp(i))
                    End If
                Loop Until i = lastIndex

                ' A zero diameter takes the previous point's diameter. The loop stops at nr2 - 1,
                ' so diameter1(nr2) keeps whatever was passed.
                For i = 1 To nr2 - 1
                    If diameter1(i) = 0 Then diameter1(i) = diameter1(i - 1)
                Next

                ' Material names are translated to the output language. A blank name repeats the
                ' previous point's name, so every segment has a label for LongWATER1.
                ReDim na1(nr2)
                na1(0) = convertstring(temAir.materialName(0), parameters.lang)
                For i = 1 To nr2 - 1
                    na1(i) = convertstring(temAir.materialName(i), parameters.lang)
                    If na1(i) = "" Then na1(i) = na1(i - 1)
                Next
            End If

            ' find_range sets lg_min and lg_max from both profile arrays. The checks below then
            ' stretch lg_min back to the first pipe station, and use the last pipe station when
            ' the profiles gave no end.
            Call find_range(lg, g, num, lg2, g2e, num2, lg_min, lg_max)

            lg_minn = lg_min
            lg_maxx = lg_max

            If stp(0) < lg_min Then

                lg_min = stp(0)

            End If

            If lg_max = 0 Then

                lg_max = stp(nr2)

            End If

            ' With no plan intersection points, a two-point straight line from lg_min to lg_max
            ' stands in. yc is all zero, so the distance between its points equals lg_max -
            ' lg_min.
            If nIP = 0 Then

                nIP = 2
                numOfLines = 2
                ReDim xc(2), yc(2)

                xc(1) = lg_min
                xc(2) = lg_max

            End If

            ' xmq holds the running plan chainage of each intersection point, starting at lg_min.
            ' For points (0,0), (30,40), (30,100) and lg_min = 0, xmq is 0, 50 and 110.
            ReDim xmq(nIP)

            xmq(1) = lg_min

            For i = 2 To nIP

                xmq(i) = xmq(i - 1) + geom.dist(xc(i - 1), yc(i - 1), xc(i), yc(i))

            Next

            manualValves = parameters.PipesManualValves
            ' (manualValves = 0) is a Boolean, True being -1, so And with the numeric flag keeps
            ' the flag's value. The result is non-zero only when air valves are enabled and the
            ' mode matches. Mode 0 computes valves and writes them to the database, and mode 1
            ' reads them back. Any other mode leaves nValves at 0, so no valves are drawn.
            If (parameters.pipesCompupeAirValve And (manualValves = 0)) <> 0 Then
                Call SelectValves(midot, stp, inlet1, diameter1, nr2, selectedValves, nValves, temAir, sca)
                UpdateValvesInDB(selectedValves, nValves, pipesid, PipesCadVersion)
            ElseIf (parameters.pipesCompupeAirValve And (manualValves = 1)) <> 0 Then

                GetValvesFromDB(selectedValves, nValves, pipesid)

            End If
            numOfLines = nIP
            ' include = 0 passes zero plan lines to LongWATER1.
            If include = 0 Then numOfLines = 0

            ey = WaterStationsSections(stp, nameFirstSt)

            ' stp holds nr2 + 1 points, so exa(1..num_of_stations) mirrors stp(0..nr2). exa is
            ' Single, which is why the test at 256 casts stp to Single before comparing.
            num_of_stations = stp.Length
            Extensions.Resize(exa, num_of_stations + 1)

            For iStation As Integer = 0 To num_of_stations - 1
                exa(iStation + 1) = stp(iStation)
            Next

            ReDim y_inlet_in_st(num_of_stations)
            ReDim d_diameter_in_st(num_of_stations)
            ReDim y_ip_in_station(num_of_stations)
            ReDim y_ip2_in_station(num_of_stations)
            ReDim station_material_name(num_of_stations)
            If nr2 <> 0 Then

                ' For each station, the first segment whose range contains it and whose end inlet
                ' is non-zero supplies the inlet level, diameter and material. An interior station
                ' lies at the end of one segment and the start of the next. The segment ending
                ' there is found first, so the station takes the diameter and material of the
                ' segment before it. Stations with no match keep 0.
                For i = 1 To num_of_stations
                    For i1 = 0 To nr2 - 1

                        If exa(i) >= CSng(stp(i1)) And exa(i) <= CSng(stp(i1 + 1)) And inlet1(i1 + 1) <> 0 Then

                            interSlope = polate(inlet1(i1), inlet1(i1 + 1), stp(i1), stp(i1 + 1))

                            ' The level comes from the segment slope. For inlets 50 and 48 over
                            ' stations 100 and 200, the slope is -0.02, so station 150 gets 49.
                            y_inlet_in_st(i) = inlet1(i1) + interSlope * (exa(i) - stp(i1))
                            d_diameter_in_st(i) = diameter1(i1)
                            station_material_name(i) = na1(i1)

                            Exit For

                        End If
                    Next
                Next
            End If
            For i = 1 To num_of_stations
                ' no is non-zero when the station lies on the first profile. Stations outside it
                ' keep a level of 0.
                OnLongp(lg, g, num, exa(i), y_wall, no)
                If no Then

                    y_ip_in_station(i) = y_wall

                End If
            Next

            If num2 <> 0 Then

                For i = 1 To num_of_stations
                    ' The second profile fills y_ip2_in_station. It also fills y_ip_in_station
                    ' where the first profile gave nothing, so LongWATER1 has a level from
                    ' whichever profile covers the station.
                    OnLongp(lg2, g2e, num2, exa(i), y_wall, no)
                    If no Then

                        y_ip2_in_station(i) = y_wall

                        If y_ip_in_station(i) = 0 Then y_ip_in_station(i) = y_wall

                    End If
                Next
            End If

            ' With a second profile the closing frame lines at the ends reach 0.015 * sca lower.
            ' Without one, cusp stays 0.
            If num2 <> 0 Then
                cusp = -0.015 * sca
            End If

            datalayer = pipelinesLayersList("Data").DxfName
            gslLayerName = pipelinesLayersList("Frame").DxfName

            If dxf = 0 Then
                ' A requested range lying wholly outside the profile draws nothing. A range that
                ' overlaps it is clipped to lg_min..lg_max.
                If dx > lg_max Then Exit Sub
                If et < lg_min Then Exit Sub
                If et > lg_max Then
                    et = lg_max
                End If
                If dx < lg_min Then
                    dx = lg_min
                End If

                ' scale_ is the vertical exaggeration, sca / sch. Every elevation below is placed
                ' at value * scale_ - pipesbas. For sca = 1000 and sch = 100, scale_ is 10, so
                ' level 52.3 with pipesbas 450 lands at 73.
                scale_ = sca / sch

                Call PipesSections.FindMinMax(lg, g, num, lg2, g2e, num2, exa, y_inlet_in_st, num_of_stations, dy, num_sect, dx, et)

                pipesbas = pipesbas * scale_

                If dxf = 0 And PipesCadVersion Then
                    text_spaces = 0.0015 * sca
                Else
                    text_spaces = 0.0025 * sca
                End If

                textSizeINData = 0.015 * sca

                ' x6 is the frame's left edge, 0.05 * sca before dx, and y6 is its right edge at
                ' et, although it holds an x value. y7 is the caption baseline. lengha is the y of
                ' the row line just drawn, and both step down by textSizeINData per row.
                x6 = dx - 0.05 * sca
                y6 = et
                xstart = x6 + 0.003 * sca
                y7 = -0.01 * sca

                PMx1 = x6 + xbase

                PMx2 = y6
                lengha = 0.0#

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")
                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")

                ' hebrew = 1 passes the Hebrew caption through convert_text. Otherwise the English
                ' caption is translated with the configured language.
                If hebrew = 1 Then

                    PrintLine(3, convert_text("מס."))
                Else

                    PrintLine(3, convertstring("No.", parameters.lang))

                End If
                ' In screen mode the rows after the number row use the smaller 0.012 * sca text
                ' height.
                If dxf = 0 Then textSizeINData = 0.012 * sca

                y7 = y7 - textSizeINData
                lengha = lengha - textSizeINData

                kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)

                If NextSheet > 1 Then
                    Text(datalayer, x6 + xbase - 2 * text_spaces, lengha, text_spaces, 90, 0, 0, "")
                    PrintLine(3, "sheet " & NextSheet)
                End If

                ' The output file path is printed half a row below the last caption, only when a
                ' path was given.
                If fileDXFPath <> "" Then

                    pText(datalayer, xstart + xbase, y7 - textSizeINData / 2, text_spaces, 0, 3, dxf, "")
                    PrintLine(3, "File path:    " & fileDXFPath)
                End If

                If dxf <> 0 Then

                    If dx > lg_minn Then

                        RoadLongt.OnLong(lg, g, num, dx + sheetOverlap, y_wall)

                        temdy = y_wall * scale_ - pipesbas

                        temcus = dx + sheetOverlap + xbase

                    End If
                    If et < lg_maxx Then

                        RoadLongt.OnLong(lg, g, num, et, y_wall)
                        temdy = y_wall * scale_ - pipesbas

                        temcus = et + xbase

                    End If

                End If

                ' Only when the range starts at the profile's own start are the left closing lines
                ' drawn at lg_min.
                If dx = lg_minn Then

                    kav1(gslLayerName, lg_min + xbase, 0.0, lg_min + xbase, -0.093 * sca + cusp, 0, 0)

                    kav1(gslLayerName, lg_min + xbase, lengha, lg_min + xbase, lengha + 0.8 * y_water_elevation, 0, 0)

                End If
                kav1(gslLayerName, x6 + xbase, 0.0, x6 + xbase, lengha, 0.0, 0.0)

                ' At the profile's true end, the right edge is closed. When the last station sits
                ' more than two text spaces short of the edge, one full-height line is drawn on
                ' the pipeline layer. Otherwise short ticks are drawn at the top and bottom.
                If y6 = lg_maxx Then

                    kav1(gslLayerName, y6 + xbase, 0.0, y6 + xbase, -0.03 * sca, 0.0, 0.0)

                    If y6 - exa(num_of_stations) > 2 * text_spaces Then

                        kav1(pipelinLayerName, y6 + xbase, lengha, y6 + xbase, 0.0, 0.0, 0.0)

                    Else

                        kav1(gslLayerName, y6 + xbase, 0.0, y6 + xbase, -0.093 * sca + cusp, 0.0, 0.0)
                        kav1(gslLayerName, y6 + xbase, lengha, y6 + xbase, lengha + 0.8 * y_water_elevation, 0.0, 0.0)

                    End If
                End If
                y7 = text_spaces
                x6 = xbase + dx
                If dxf <> 0 Then
                    datum = pipelinesLayersList("Datum").DxfName

                Else
                    datum = datalayer

                End If

                ' The closed three-point outline is a downward triangle. Its apex touches the
                ' datum line y = 0 at x6 - 7 * text_spaces, and its top edge spans from -8 to -6
                ' text spaces at height text_spaces.
                Qstart(datum, 0)
                vertex(datum, -6 * text_spaces + x6, y7, 0, 0)
                vertex(datum, -8 * text_spaces + x6, y7, 0, 0)
                vertex(datum, -7 * text_spaces + x6, 0, 0, 0)
                vertex(datum, -6 * text_spaces + x6, y7, 0, 0)
                qend(datum, 0)

                pText(datum, -8 * text_spaces + x6, text_spaces + 0.0015 * sca, text_spaces, 0, 3, dxf, "")
                ' Dividing by scale_ turns the scaled pipesbas back into a real level for the
                ' datum label.
                temp_x = pipesbas / scale_
                PrintLine(3, geom.ns(temp_x))

                ' The section body is drawn by LongWATER1 from the per-station arrays built above,
                ' limited to dx..et.
                LongWATER1(station_material_name, xmq, xc, yc, numOfLines, exa, ey, d_diameter_in_st, y_ip_in_station, y_ip2_in_station, y_inlet_in_st, num_of_stations, num_sect, lg, g, num, lg2, g2e, num2, sca, sch, xbase, dxf, exact, cross_st, cross_il, cross_diameter, cross_type, numCross, midot, estation, eground, enums, dx, et, pipesid, wallthicks)

                If parameters.pipesCompupeAirValve <> 0 Then

                    text_spaces = 0.002 * sca

                    ' midot selects the multiplier for the valve lift. Any value other than 1, 2
                    ' or 3 leaves pshir at 0, so the height shrinks to text_spaces / 4.
                    Select Case midot

                        Case 1

                            pshir = 1

                        Case 2

                            pshir = 10

                        Case 3

                            pshir = 25

                    End Select

                    ' Only the first non-zero diameter sets the symbol lift. With midot = 2,
                    ' diameter 200, sca = 1000 and sch = 100, text_spaces is 2, so the height is
                    ' 10 * 0.001 * 200 * 10 + 0.5 = 20.5.
                    For i = 0 To nr2

                        If (diameter1(i) <> 0) Then

                            valveSymbolHeight = pshir * 0.001 * diameter1(i) * sca / sch + text_spaces / 4
                            Exit For

                        End If
                    Next

                    ' selectedValves is read from index 1. Only valves whose station lies in
                    ' dx..et are drawn, raised above the pipe by valveSymbolHeight.
                    For i = 1 To nValves

                        With selectedValves(i)

                            If ((.Station >= dx) And (.Station <= et)) Then

                                xcaze2 = .Station + xbase

                                y2 = .Elevation * scale_ - pipesbas + valveSymbolHeight

                                ' DXF blocks are twice the screen size. A valve with a second type
                                ' draws two blocks, one on each side of the station. On screen a
                                ' combined KA/SA type is drawn with the SA block.
                                If dxf <> 0 Then

                                    If .VtypeB = "" Then

                                        BlockStart(datalayer, .Vtype, xcaze2, y2, 0, 0.008 * sca, 0, 0, 0)

                                    Else

                                        BlockStart(datalayer, .Vtype, xcaze2 - 0.004 * sca, y2, 0, 0.008 * sca, 0, 0, 0)
                                        BlockStart(datalayer, .VtypeB, xcaze2 + 0.004 * sca, y2, 0, 0.008 * sca, 0, 0, 0)

                                    End If

                                Else

                                    If .VtypeB = "" Then

                                        If .Vtype <> "KA/SA" Then

                                            BlockStart(datalayer, .Vtype, xcaze2, y2, 0, 0.004 * sca, 0, 0, 0)

                                        Else

                                            BlockStart(datalayer, "SA", xcaze2, y2, 0, 0.004 * sca, 0, 0, 0)

                                        End If

                                    Else
                                        If .Vtype <> "KA/SA" Then

                                            BlockStart(datalayer, .Vtype, xcaze2 - 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                        Else

                                            BlockStart(datalayer, "SA", xcaze2 - 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                        End If
                                        If .VtypeB <> "KA/SA" Then

                                            BlockStart(datalayer, .VtypeB, xcaze2 + 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                        Else

                                            BlockStart(datalayer, "SA", xcaze2 + 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                        End If
                                    End If
                                End If

                                BlockEnd(datalayer, 0)
                                ' Tanks and reservoirs get no station label. A valve with no
                                ' Device prints the raw station number, while others print it
                                ' through makestring.
                                If .Device <> "Tank/Reservoir" Then

                                    If (dxf <> 0) Then

                                        Text(datalayer, xcaze2 + 0.3 * text_spaces, y2 + 10 * text_spaces, text_spaces, 90, 0, 0, "")

                                    Else

                                        Text(datalayer, xcaze2 + 0.3 * text_spaces, y2 + 5 * text_spaces, text_spaces, 90, 0, 0, "")

                                    End If

                                    If .Device = "" Then

                                        PrintLine(3, "St." & .Station)

                                    Else

                                        PrintLine(3, "St. " & makestring(.Station, False))

                                    End If
                                End If
                            End If
                        End With
                    Next

                    If (nr2 <> 0) Then

                        For i = 1 To nr2

                            ' Each falling segment is tested. ds is derived from the slope alone:
                            ' a slope of -0.04 gives about 0.45 * 2.2136, roughly 1.0. digobs is
                            ' the nearest non-zero flow rate at or before the segment's start, and
                            ' the segment is skipped when none is found.
                            ter2 = (stp(i) - stp(i - 1))
                            If (ter2 > 0) Then
                                jml = (inlet1(i) - inlet1(i - 1)) / ter2
                            End If

                            If (jml < 0) Then

                                ds = (0.25 * Sin(Atan(Abs(jml))) ^ 0.5 + 0.4) * 2.2135943621178655

                                For i1 = i - 1 To 0 Step -1

                                    If (temAir.FlowRate(i1) <> 0) Then

                                        digobs = temAir.FlowRate(i1)
                                        Exit For

                                    End If
                                Next

                                If digobs = 0 Then Continue For

                                ' D1 is the area of a circle whose diameter is diameter1 / 1000.
                                ' raz divides the flow by that area and by 3600. Diameter 200 and
                                ' flow 113 give D1 of about 0.0314 and raz of about 1.0.
                                D1 = 3.14159265359 * (diameter1(i - 1) / 2000) ^ 2

                                raz = digobs / D1 / 3600
                                xcaze2 = xbase + stp(i - 1)

                                If ds > raz Then
                                    xcaze2 = xbase + stp(i - 1)
                                    y22 = inlet1(i - 1) * scale_ - pipesbas - 0.3 * text_spaces
                                    xs = xbase + stp(i)
                                    ys = inlet1(i) * scale_ - pipesbas - 0.3 * text_spaces
                                    yis = 0.0003 * sca
                                    ' And binds tighter than Or, so the dashes are skipped only
                                    ' when DorotStyle is set and dxf is non-zero.
                                    If (DorotStyle And dxf = 0 Or Not DorotStyle) Then
                                        For x22 = xcaze2 To xs Step 4 * yis

                                            y2 = inter(xcaze2, y22, xs, ys, x22)
                                            x22a = x22 + 2 * yis
                                            x78 = inter(xcaze2, y22, xs, ys, x22a)

                                            KavAve("SubCriticalFlow", x22, y2, x22a, x78, dx, et, yis, 0)

                                        Next
                                    End If
                                End If
                            End If

                        Next

                        ' Each pipe point with a device name inside dx..et is annotated. Names are
                        ' upper-cased before comparison, and convertstrtoeng maps them back to
                        ' English for the symbol switch, so the cases match whatever the language.
                        For i = 0 To nr2

                            If ((stp(i) >= dx) And (stp(i) <= et)) Then

                                If (temAir.DeviceName(i) <> "") Then

                                    text2 = UCase(temAir.DeviceName(i))
                                    xs = stp(i) + xbase
                                    ys = inlet1(i) * scale_ - pipesbas

                                    ' A non-tank device gets a tick below the datum line and a
                                    ' roughly centred name. A tank is labelled only at the first
                                    ' or last point, on a leader raised 8 text spaces: 5 to the
                                    ' left at the start, with the text moved to the leader's end,
                                    ' and 7 to the right at the end. A tank anywhere else gets no
                                    ' label.
                                    If (text2 <> "TANK/RESERVOIR") Then

                                        kav1(datalayer, xs, 0.0, xs, -text_spaces, 0.0, 0.0)
                                        Text(datalayer, xs - text_spaces * Len(text2) / 4, -2 * text_spaces, text_spaces, 0, 0, 0, "")
                                        PrintLine(3, convertstring(text2, parameters.lang))

                                    ElseIf i = 0 Or i = nr2 Then

                                        kav1(datalayer, xs, ys, xs, ys + 8 * text_spaces, 0.0, 0.0)

                                        If i = 0 Then
                                            zx = xs - 5 * text_spaces

                                        Else

                                            zx = xs + 7 * text_spaces

                                        End If
                                        kav1(datalayer, xs, ys + 8 * text_spaces, zx, ys + 8 * text_spaces, 0.0, 0.0)

                                        If i = 0 Then

                                            xs = zx
                                        End If
                                        Text(datalayer, xs, ys + 8.5 * text_spaces, text_spaces, 0, 0, 0, "")
                                        PrintLine(3, convertstring(text2, parameters.lang))

                                    End If

                                    Select Case convertstrtoeng(text2, parameters.lang)

                                        Case "DRAIN VALVE"

                                            ' A drain valve is a stroke 1.5 text spaces down from
                                            ' the pipe, ending in a solid triangle that points
                                            ' down to 3 text spaces below it.
                                            Qstart2(datalayer, text_spaces / 3, 0, 0, 0)

                                            vertex(datalayer, xs, ys, 0, 0)
                                            vertex(datalayer, xs, ys - 1.5 * text_spaces, 0, 0)
                                            qend(datalayer, 0)

                                            DxfBuildFunctions.DXFDrawSolidLine(datalayer, xs - 0.7 * text_spaces, ys - 1.5 * text_spaces, xs + 0.7 * text_spaces, ys - 1.5 * text_spaces, xs, ys - 3 * text_spaces, xs, ys - 3 * text_spaces)

                                        Case "PUMP", "CHECK VALVE", "ISOLATING VALVE"

                                            ' Pumps and check or isolating valves get a closed box
                                            ' 1.4 * valveSymbolHeight wide. It reaches 0.2 text
                                            ' spaces below the pipe and to valveSymbolHeight + 0.2
                                            ' text spaces above it.
                                            Qstart2(datalayer, 0.1 * text_spaces, 0, 0, 0)

                                            vertex(datalayer, xs - 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)
                                            vertex(datalayer, xs - 0.7 * valveSymbolHeight, ys + valveSymbolHeight + 0.2 * text_spaces, 0, 0)
                                            vertex(datalayer, xs + 0.7 * valveSymbolHeight, ys + valveSymbolHeight + 0.2 * text_spaces, 0, 0)
                                            vertex(datalayer, xs + 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)
                                            vertex(datalayer, xs - 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)

                                            qend(datalayer, 0)

                                    End Select
                                End If
                            End If
                        Next

                    End If
                End If
            Else

                ' LeftRange and RightRange can only narrow the paged range. A RightRange of 0
                ' means no right limit.
                If (LeftRange > lg_min) Then

                    lg_min = LeftRange

                End If

                If (Not RightRange = 0) Then

                    If (RightRange < lg_max) Then

                        lg_max = RightRange

                    End If
                End If

                sheetFinished = True

                ' With et = 0 one sheet covers the whole range. Otherwise et is the sheet length,
                ' capped at the full range, so a range shorter than et still gives a single sheet.
                If et = 0 Then

                    criteria = lg_max - lg_min
                Else
                    If (sheetFinished = True) Then

                        criteria = et
                        If (lg_max - lg_min <= et) Then

                            criteria = lg_max - lg_min
                        End If

                    Else

                        If (et > 42) Then

                            range_from_left = 19

                        Else
                            range_from_left = 7

                        End If

                        criteria = (et - range_from_left) * 0.01 * sca

                        If (lg_max - lg_min) / sca * 100 <= et Then

                            criteria = lg_max - lg_min
                        End If
                    End If

                End If

                ' Paging starts at lg_min with a sheet criteria long.
                dx = lg_min
                et = dx + criteria
                Do

                    ' The first sheet of a range cut by LeftRange samples the profile without an
                    ' offset. Every other sheet uses Overlap rounded to a Short.
                    If LeftRange <> 0 And dx = lg_min Then
                        sheetOverlap = 0
                    Else
                        sheetOverlap = CShort(Overlap)
                    End If

                    ' Once a sheet reaches past 93% of the range from lg_min to lg_max, it is stretched to lg_max and
                    ' becomes the last sheet. This keeps a short leftover sheet from being
                    ' produced. For lg_min = 0, lg_max = 1000, criteria = 300, Overlap = 20 the
                    ' sheets are 0–300, 280–600, 580–900 and 880–1000.
                    If et - lg_min > 0.93 * (lg_max - lg_min) Then
                        et = lg_max
                        FinishLoop = 1
                    End If
                    NextSheet = NextSheet + 1

                    scale_ = sca / sch

                    ' The vertical extent and datum are recomputed for each sheet's own stations
                    ' before pipesbas is rescaled. This keeps each sheet fitted to its own levels.
                    Call PipesSections.FindMinMax(lg, g, num, lg2, g2e, num2, exa, y_inlet_in_st, num_of_stations, dy, num_sect, dx, et)

                    Grid(PipelineType.WaterSupply, dx, et, xbase, dy, sca, sch, distBetweenSt)

                    pipesbas = pipesbas * scale_

                    LongWATER1(station_material_name, xmq, xc, yc, numOfLines, exa, ey, d_diameter_in_st, y_ip_in_station, y_ip2_in_station, y_inlet_in_st, num_of_stations, num_sect, lg, g, num, lg2, g2e, num2, sca, sch, xbase, dxf, exact, cross_st, cross_il, cross_diameter, cross_type, numCross, midot, estation, eground, enums, dx, et, pipesid, wallthicks)

                    ' In paged mode the data layer is forced to the fixed name data, whatever the
                    ' layer list holds.
                    datalayer = "data"
                    If dxf = 0 And PipesCadVersion Then
                        text_spaces = 0.0015 * sca
                    Else

                        text_spaces = 0.0025 * sca

                    End If

                    textSizeINData = 0.015 * sca

                    x6 = dx - 0.05 * sca
                    y6 = et

                    xstart = x6 + 0.003 * sca

                    y7 = -0.01 * sca

                    PMx1 = x6 + xbase

                    PMx2 = y6

                    lengha = 0.0#

                    ' The caption list depends on whether more than one second-profile point
                    ' exists. Keys 0 to 8 are read in order, and only non-empty captions add a
                    ' row, so the frame height follows the number of captions.
                    Dim CaptionList = GetDesignGridCaptionsList(PipelineType.WaterSupply, num2 > 1)

                    For k = 0 To 8

                        Dim station_name As String = CaptionList.Find(Function(x) x.KeyCaption = k).UserCaption

                        If hebrew = 1 Then station_name = convert_text(station_name)

                        If station_name <> String.Empty Then

                            AddGridCaption(gslLayerName, x6, y6, xbase, lengha, datalayer, xstart, y7, text_spaces, dxf, num2, station_name)

                            AddVerticalLines(gslLayerName, 0, y6, lengha, xbase, sca)

                            y7 = y7 - textSizeINData
                            lengha = lengha - textSizeINData

                        End If
                    Next

                    kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)
                    pText(datalayer, xstart + xbase, y7, text_spaces, 0, 3, dxf, "")

                    If hebrew = 1 Then

                        PrintLine(3, convert_text("מס."))
                    Else

                        PrintLine(3, convertstring("No.", parameters.lang))

                    End If
                    If dxf = 0 Then textSizeINData = 0.012 * sca

                    y7 = y7 - textSizeINData
                    lengha = lengha - textSizeINData
                    kav1(gslLayerName, x6 + xbase, lengha, y6 + xbase, lengha, 0.0, 0.0)

                    ' Sheets after the first are labelled with their number, written vertically at
                    ' the frame's left edge.
                    If NextSheet > 1 Then
                        Text(datalayer, x6 + xbase - 2 * text_spaces, lengha, text_spaces, 90, 0, 0, "")
                        PrintLine(3, "sheet " & NextSheet)
                    End If

                    ' The pipeline name and scale go one row below the last grid line.
                    PrintPipelineNameAndScale(PipelineType.WaterSupply, datalayer, pipelineName, sca, sch, xbase, lengha - textSizeINData)

                    If fileDXFPath <> "" Then

                        pText(datalayer, xstart + xbase, y7 - textSizeINData / 2, text_spaces, 0, 3, dxf, "")
                        PrintLine(3, "File path:    " & fileDXFPath)
                    End If

                    If dxf <> 0 Then

                        If dx > lg_minn Then

                            RoadLongt.OnLong(lg, g, num, dx + sheetOverlap, y_wall)

                            temdy = y_wall * scale_ - pipesbas

                            temcus = dx + sheetOverlap + xbase

                        End If
                        If et < lg_maxx Then

                            RoadLongt.OnLong(lg, g, num, et, y_wall)
                            temdy = y_wall * scale_ - pipesbas

                            temcus = et + xbase

                        End If

                    End If

                    ' As in screen mode, the left closing line is drawn only on the sheet that
                    ' starts at the profile's own start.
                    If dx = lg_minn Then
                        kav1(gslLayerName, lg_min + xbase, lengha, lg_min + xbase, lengha + 0.8 * y_water_elevation, 0, 0)
                    End If

                    kav1(gslLayerName, x6 + xbase, 0.0, x6 + xbase, lengha, 0.0, 0.0)

                    If (y6 = lg_maxx) Then

                        kav1(gslLayerName, y6 + xbase, 0.0, y6 + xbase, -0.03 * sca, 0.0, 0.0)

                        If y6 - exa(num_of_stations) > 2 * text_spaces Then
                            kav1(pipelinLayerName, y6 + xbase, lengha, y6 + xbase, 0.0, 0.0, 0.0)

                        Else

                            kav1(gslLayerName, y6 + xbase, lengha, y6 + xbase, lengha + 0.8 * y_water_elevation, 0.0, 0.0)

                        End If
                    End If

                    y7 = text_spaces

                    x6 = xbase + dx

                    If dxf <> 0 Then

                        datum = pipelinesLayersList("Datum").DxfName

                    Else

                        datum = datalayer
                    End If

                    Qstart(datum, 0)

                    vertex(datum, -6 * text_spaces + x6, y7, 0, 0)
                    vertex(datum, -8 * text_spaces + x6, y7, 0, 0)
                    vertex(datum, -7 * text_spaces + x6, 0, 0, 0)
                    vertex(datum, -6 * text_spaces + x6, y7, 0, 0)

                    qend(datum, 0)

                    pText(datum, -8 * text_spaces + x6, text_spaces + 0.0015 * sca, text_spaces, 0, 3, dxf, "")

                    temp_x = pipesbas / scale_

                    PrintLine(3, geom.ns(temp_x))

                    ' In paged mode, valve blocks, their labels, the flow dashes and the device
                    ' symbols go to the separate Airvalves layer rather than the data layer.
                    AirLineL = "Airvalves"

                    If parameters.pipesCompupeAirValve <> 0 Then

                        text_spaces = 0.002 * sca

                        Select Case midot

                            Case 1

                                pshir = 1

                            Case 2

                                pshir = 10

                            Case 3

                                pshir = 25

                        End Select

                        For i = 0 To nr2

                            If (diameter1(i) <> 0) Then

                                valveSymbolHeight = pshir * 0.001 * diameter1(i) * sca / sch + text_spaces / 4
                                Exit For

                            End If
                        Next

                        For i = 1 To nValves

                            With selectedValves(i)

                                If ((.Station >= dx) And (.Station <= et)) Then

                                    xcaze2 = .Station + xbase

                                    y2 = .Elevation * scale_ - pipesbas + valveSymbolHeight

                                    If dxf <> 0 Then

                                        If .VtypeB = "" Then

                                            BlockStart(AirLineL, .Vtype, xcaze2, y2, 0, 0.008 * sca, 0, 0, 0)

                                        Else

                                            BlockStart(AirLineL, .Vtype, xcaze2 - 0.004 * sca, y2, 0, 0.008 * sca, 0, 0, 0)
                                            BlockStart(AirLineL, .VtypeB, xcaze2 + 0.004 * sca, y2, 0, 0.008 * sca, 0, 0, 0)

                                        End If

                                    Else

                                        If .VtypeB = "" Then

                                            If .Vtype <> "KA/SA" Then

                                                BlockStart(AirLineL, .Vtype, xcaze2, y2, 0, 0.004 * sca, 0, 0, 0)

                                            Else

                                                BlockStart(AirLineL, "SA", xcaze2, y2, 0, 0.004 * sca, 0, 0, 0)

                                            End If

                                        Else
                                            If .Vtype <> "KA/SA" Then

                                                BlockStart(AirLineL, .Vtype, xcaze2 - 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                            Else

                                                BlockStart(AirLineL, "SA", xcaze2 - 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                            End If
                                            If .VtypeB <> "KA/SA" Then

                                                BlockStart(AirLineL, .VtypeB, xcaze2 + 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                            Else

                                                BlockStart(AirLineL, "SA", xcaze2 + 0.002 * sca, y2, 0, 0.004 * sca, 0, 0, 0)

                                            End If
                                        End If
                                    End If

                                    BlockEnd(AirLineL, 0)
                                    If .Device <> "Tank/Reservoir" Then

                                        If (dxf <> 0) Then

                                            Text(AirLineL, xcaze2 + 0.3 * text_spaces, y2 + 10 * text_spaces, text_spaces, 90, 0, 0, "")

                                        Else

                                            Text(AirLineL, xcaze2 + 0.3 * text_spaces, y2 + 5 * text_spaces, text_spaces, 90, 0, 0, "")

                                        End If

                                        If .Device = "" Then

                                            PrintLine(3, "St." & .Station)

                                        Else

                                            PrintLine(3, "St. " & makestring(.Station, False))

                                        End If
                                    End If
                                End If
                            End With
                        Next

                        If (nr2 <> 0) Then

                            For i = 1 To nr2

                                ter2 = (stp(i) - stp(i - 1))
                                If (ter2 > 0) Then
                                    jml = (inlet1(i) - inlet1(i - 1)) / ter2
                                End If

                                If (jml < 0) Then

                                    ds = (0.25 * Sin(Atan(Abs(jml))) ^ 0.5 + 0.4) * 2.2135943621178655

                                    For i1 = i - 1 To 0 Step -1

                                        If (temAir.FlowRate(i1) <> 0) Then

                                            digobs = temAir.FlowRate(i1)
                                            Exit For

                                        End If
                                    Next

                                    ' With no upstream flow rate, the segment gets no
                                    ' subcritical-flow dashes.
                                    If digobs = 0 Then Continue For

                                    D1 = 3.14159265359 * (diameter1(i - 1) / 2000) ^ 2

                                    raz = digobs / D1 / 3600
                                    xcaze2 = xbase + stp(i - 1)

                                    If ds > raz Then
                                        xcaze2 = xbase + stp(i - 1)
                                        y22 = inlet1(i - 1) * scale_ - pipesbas - 0.3 * text_spaces
                                        xs = xbase + stp(i)
                                        ys = inlet1(i) * scale_ - pipesbas - 0.3 * text_spaces
                                        yis = 0.0003 * sca
                                        If (DorotStyle And dxf = 0 Or Not DorotStyle) Then
                                            For x22 = xcaze2 To xs Step 4 * yis

                                                y2 = inter(xcaze2, y22, xs, ys, x22)
                                                x22a = x22 + 2 * yis
                                                x78 = inter(xcaze2, y22, xs, ys, x22a)

                                                KavAve("SubCriticalFlow", x22, y2, x22a, x78, dx, et, yis, 0)

                                            Next
                                        End If
                                    End If
                                End If

                            Next

                            '--------------------------------

                            For i = 0 To nr2

                                If ((stp(i) >= dx) And (stp(i) <= et)) Then

                                    If (temAir.DeviceName(i) <> "") Then

                                        text2 = UCase(temAir.DeviceName(i))
                                        xs = stp(i) + xbase
                                        ys = inlet1(i) * scale_ - pipesbas

                                        If (text2 <> "TANK/RESERVOIR") Then

                                            kav1(AirLineL, xs, 0.0, xs, -text_spaces, 0.0, 0.0)
                                            Text(AirLineL, xs - text_spaces * Len(text2) / 4, -2 * text_spaces, text_spaces, 0, 0, 0, "")
                                            PrintLine(3, convertstring(text2, parameters.lang))

                                        ElseIf i = 0 Or i = nr2 Then

                                            kav1(AirLineL, xs, ys, xs, ys + 8 * text_spaces, 0.0, 0.0)

                                            If i = 0 Then
                                                zx = xs - 5 * text_spaces

                                            Else

                                                zx = xs + 7 * text_spaces

                                            End If
                                            kav1(AirLineL, xs, ys + 8 * text_spaces, zx, ys + 8 * text_spaces, 0.0, 0.0)

                                            If i = 0 Then

                                                xs = zx
                                            End If
                                            Text(AirLineL, xs, ys + 8.5 * text_spaces, text_spaces, 0, 0, 0, "")
                                            PrintLine(3, convertstring(text2, parameters.lang))

                                        End If

                                        Select Case convertstrtoeng(text2, parameters.lang)

                                            Case "DRAIN VALVE"

                                                Qstart2(AirLineL, text_spaces / 3, 0, 0, 0)

                                                vertex(AirLineL, xs, ys, 0, 0)
                                                vertex(AirLineL, xs, ys - 1.5 * text_spaces, 0, 0)
                                                qend(AirLineL, 0)

                                                DxfBuildFunctions.DXFDrawSolidLine(AirLineL, xs - 0.7 * text_spaces, ys - 1.5 * text_spaces, xs + 0.7 * text_spaces, ys - 1.5 * text_spaces, xs, ys - 3 * text_spaces, xs, ys - 3 * text_spaces)

                                            Case "PUMP", "CHECK VALVE", "ISOLATING VALVE"

                                                Qstart2(AirLineL, 0.1 * text_spaces, 0, 0, 0)

                                                vertex(AirLineL, xs - 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)
                                                vertex(AirLineL, xs - 0.7 * valveSymbolHeight, ys + valveSymbolHeight + 0.2 * text_spaces, 0, 0)
                                                vertex(AirLineL, xs + 0.7 * valveSymbolHeight, ys + valveSymbolHeight + 0.2 * text_spaces, 0, 0)
                                                vertex(AirLineL, xs + 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)
                                                vertex(AirLineL, xs - 0.7 * valveSymbolHeight, ys - 0.2 * text_spaces, 0, 0)

                                                qend(AirLineL, 0)

                                        End Select
                                    End If
                                End If
                            Next

                        End If
                    End If

                    ' The next sheet starts Overlap before the previous end and spans criteria +
                    ' Overlap. xbase moves by a 0.1 * sca gap plus Overlap, so the repeated
                    ' stations do not draw over the previous sheet. For sca = 1000, Overlap = 20
                    ' and a first sheet of 0–300, the second sheet covers 280–600 and is drawn 120
                    ' units further right.
                    If FinishLoop = 0 Then

                        dx = et - Overlap
                        et = dx + criteria + Overlap
                        xbase = xbase + 0.1 * sca + Overlap

                    End If
                Loop While FinishLoop = 0
                xbase = xbase + et + 0.1 * sca

            End If
        Catch ex As Exception
            ' Throw without an operand rethrows the caught exception with its original stack
            ' trace.
            Throw
        End Try
    End Sub
End Module

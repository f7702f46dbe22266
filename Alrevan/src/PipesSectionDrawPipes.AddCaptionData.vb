' Draws the text and tick-mark rows of a pipe longitudinal section's data band: point names, slope
' runs, pipe depth, invert level, station and segment length, diameter runs, existing and designed
' ground levels, and materials. Each routine walks the station array st from 1 to nry (materials
' from 0) and turns a station into a drawing x by adding xbase. Text goes through TextInP and
' lines through kavInP, always with the same leftx, rightx and xbase. Heights are offsets from the
' row's y3, written as fractions of scale. Each routine reads the general parameters itself, so
' the routines can be called in any order, and an exception stops only the rest of that routine's
' output.
Imports AutoCADControl
Imports SDFGrid
Imports Microsoft
Imports VB = Microsoft.VisualBasic
Partial Module PipesSectionDrawPipes

    ''' <summary>
    ''' Fixed caption texts, one for each kind of data row.
    ''' </summary>
    Public Class CaptionsGrid

        Public Const InvertLevel = "INVERT LEVEL"
        Public Const Slope = "SLOPE"
        Public Const Diameter = "DIAMETER"
        Public Const GroundLevel = "GROUND LEVEL"
        Public Const ExistingGL = "EXISTING G.L."
        Public Const DesignGL = "DESIGNED G.L."
        Public Const Station = "STATION"
        Public Const PipeDepth = "PIPE DEPTH"
        Public Const Material = "MATERIAL"

    End Class


    ''' <summary>
    ''' Writes the name of each point under its station, with a short tick below y3 at every
    ''' station. Names containing a dot or longer than two characters are written vertically with
    ''' height d. Shorter names are written horizontally with height h. Names that are exactly "-"
    ''' are skipped.
    ''' </summary>
    Private Sub AddTurnNumbers(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short,
                               ByVal st() As Single,
                               ByVal d1 As Single, ByVal d2 As Single, ByVal xbase As Double, ByVal y3 As Double,
                               ByVal scale As Single, ByVal turnNames() As String, ByVal d As Single, ByVal de As Single,
                               ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short)

        Dim drawVer As Boolean = False
        Dim lay As String
        Dim i As Short
        Dim lastStation As Single
        Dim h As Single
        Dim param As GeneralParameters.Parameters

        Try
            ' Start far below any real station so the first point always passes the spacing test.
            lastStation = -5000

            GlobalParams.generalParam.readparameters(param)

            ' Horizontal text is smaller (0.0015 instead of 0.0025 per unit of scale) only when
            ' drawing directly to CAD rather than DXF and pipesCadVersion() holds.
            If dxf = 0 And pipesCadVersion() Then
                h = 0.0015 * scale
            Else
                h = 0.0025 * scale
            End If

            Dim y6 As Double
            ' Layout format 0 puts the names 0.011*scale below y3, and any other format puts them
            ' 0.016*scale below.
            If param.PipesLayoutFormat1 = 0 Then
                y6 = y3 - 0.011 * scale
            Else
                y6 = y3 - 0.016 * scale
            End If

            ' Unless all data is forced, a name is drawn only if its station is more than d past
            ' the last name actually drawn, so d is both the spacing limit and the vertical text
            ' height. With d = 2 and stations 0, 1.5 and 4, names are drawn at 0 and 4 only.
            For i = 1 To nry
                drawVer = False
                If param.PipesSectionForceAllData = True Then
                    drawVer = True
                Else
                    If st(i) - lastStation > d Then drawVer = True
                End If
                If drawVer = True Then
                    If turnNames(i).Contains(".") Or turnNames(i).Length > 2 Then
                        If dxf <> 0 Then
                            lay = pipelinesLayersList("Ip").DxfName
                        Else
                            lay = layer
                        End If
                        ' In layout format 1 the last vertical name gets no d1 offset; d1 is a
                        ' ByVal copy, so the change stays inside this call.
                        If param.PipesLayoutFormat1 = 1 And i = nry Then
                            d1 = 0
                        End If

                        TextInP(lay, st(i) + xbase + d1, y6, d, 90, turnNames(i), leftx, rightx, xbase, dxf)
                        lastStation = st(i)
                    Else
                        If turnNames(i) <> "-" Then
                            ' Short horizontal names are shifted left by d1 per character, so
                            ' longer names start further left of the station.
                            TextInP(layer, st(i) - turnNames(i).Length * d1 + xbase, y6, h, 0, turnNames(i), leftx, rightx, xbase, dxf)
                            lastStation = st(i)
                        End If
                    End If
                End If

                ' The tick is drawn at every station, whether or not a name was written there.
                Dim xr = st(i) + xbase
                Dim y1 = y3 - 0.002 * scale
                Dim y2 = y3 - 0.005 * scale

                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)

            Next
            If param.PipesSectionForceAllData = True Then
                ' The For loop leaves i at nry + 1, so this closing label reads st and nam at that
                ' index. It is placed at -0.1*scale + de instead of on the names row.
                TextInP(layer, st(i) - Len(nam(i)) * d1 + xbase, -0.1 * scale + de, h, 0, nam(i), leftx, rightx, xbase, dxf)
            Else
                ' Without forced data, the closing label uses its own spacing limit d2 against the
                ' last drawn name.
                If st(i) - lastStation > d2 Then
                    TextInP(layer, st(i) - Len(nam(i)) * d1 + xbase, -0.1 * scale + de, h, 0, nam(i), leftx, rightx, xbase, dxf)
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Divides the pipe into runs of equal slope. For each run it draws a diagonal between y4 and
    ''' y3a, vertical ends, the slope text at y3 and the run length at y1.
    ''' </summary>
    Private Sub AddSlopeData(ByVal layer As String, ByVal nry As Short, ByVal st() As Single, ByVal xbase As Double,
                             ByVal y3 As Double, ByVal d As Single, ByVal inlet() As Single, ByVal precision As Short,
                             ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short, ByVal scale As Single)
        Dim i As Short
        Dim xstart As Double
        Dim xend As Double
        Dim rtext As String
        Dim sr As Boolean
        ' The array holds indexes 0 to nry + 1. Index nry + 1 is never assigned, so it stays 0 and
        ' closes the last run.
        Dim slope() As Single = New Single(nry + 1) {}    'slope
        Dim ltext As String
        Dim xdsta As Double
        Dim xdend As Double
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)

        Dim y2 As Double = y3
        Dim y1 As Double = y3 + 0.008 * scale
        Dim y3a As Double = y3 + 0.013 * scale
        Dim y4 As Double = y3 - 0.002 * scale
        Try

            ' Slope i belongs to the segment ending at station i. It is set only when both invert
            ' levels are non-zero and the station increases, and it stays 0 otherwise. For
            ' example, inlets 100.0 and 100.5 over 50 m give 0.01.
            For i = 2 To nry
                If inlet(i) <> 0 Then
                    If st(i) > st(i - 1) Then
                        If inlet(i - 1) <> 0 And inlet(i) <> 0 Then _
                            slope(i) = (inlet(i) - inlet(i - 1)) / (st(i) - st(i - 1))
                    End If
                End If
            Next
            ' Station 1 has no segment ending at it, so it takes the slope of the first segment.
            ' This keeps station 1 from closing a run by itself.
            slope(1) = slope(2)

            xstart = st(1) + xbase
            kavInP(layer, xstart, y3a, xstart, y4, leftx, rightx, xbase)

            For i = 1 To nry
                ' A run ends at station i when the next slope differs by more than 0.01 after
                ' multiplying both by 100, or at the last station. With slopes 0.005, 0.005 and
                ' 0.008, the first run ends at station 2.
                If Math.Abs(slope(i + 1) * 100 - slope(i) * 100) > 0.01 Or (i = nry And Not slope(i + 1) <> 0) Then

                    ' The slope text is formatted from the absolute value. The sign is shown only
                    ' by the direction of the diagonal.
                    If slope(i) <> 0 Then
                        If precision = 1 Then
                            rtext = Extensions.Format(Math.Abs(slope(i)), "0.0%")
                        Else
                            rtext = Extensions.Format(Math.Abs(slope(i)), "0.00%")
                        End If
                    End If
                    xend = st(i) + xbase
                    ltext = Extensions.Format(xend - xstart, "0.0")

                    kavInP(layer, xend, y3a, xend, y4, leftx, rightx, xbase)

                    ' For a rising run, the length text starts 0.8*d after the start and the slope
                    ' text ends short of the run's end. For a falling run these positions are
                    ' mirrored.
                    If slope(i) > 0 Then
                        kavInP(layer, xstart, y4, xend, y3a, leftx, rightx, xbase)
                        xdsta = xstart + 0.8 * d
                        xdend = xend - d * (Len(rtext) + 1.2)
                    ElseIf slope(i) < 0 Then
                        kavInP(layer, xstart, y3a, xend, y4, leftx, rightx, xbase)
                        xdend = xstart + 0.8 * d
                        xdsta = xend - d * (Len(ltext) + 1.3)
                    Else
                        rtext = ""
                    End If

                    kavInP(layer, xend, y3a, xend, y4, leftx, rightx, xbase)

                    sr = False
                    If param.PipesSectionForceAllData = True Then
                        sr = True
                    Else
                        ' Without forced data, runs no longer than 0.015*scale in drawing units
                        ' are left unlabelled. Their lines are still drawn.
                        If xend - xstart > 0.015 * scale Then sr = True
                    End If
                    If sr = True Then
                        If rtext <> "" Then
                            TextInP(layer, xdend, y2, 1.3 * d, 0, rtext, leftx, rightx, xbase, dxf)
                            TextInP(layer, xdsta, y1, 1.3 * d, 0, ltext, leftx, rightx, xbase, dxf)
                        End If
                    End If
                    ' The next run starts where this one ended, whether or not it was labelled.
                    xstart = xend
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Writes the pipe depth, ground minus invert, vertically at each station, and draws a tick
    ''' from 0.013*scale above y3 to 0.002*scale below it. For example, ground 102.5 with invert
    ''' 100.2 gives 2.3.
    ''' </summary>
    Private Sub AddPipeDepthData(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short, ByVal st() As Single,
                                 ByVal d1 As Single, ByVal xbase As Double,
                                 ByVal ground() As Single,
                                 ByVal inlet() As Single,
                                 ByVal y3 As Single,
                                 ByVal d As Single, ByVal d2 As Single, ByVal leftx As Single, ByVal rightx As Single,
                                 ByVal dxf As Short, ByVal scale As Single)
        Dim i As Short
        Dim lastStation As Single
        Dim amount As Single
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)
        Try
            lastStation = -5000

            For i = 1 To nry
                ' In this routine lastStation moves forward whenever the station passes the d2
                ' spacing test, even if a zero ground or invert level means no text is written.
                If param.PipesSectionForceAllData = True Then
                    lastStation = st(i)
                    If inlet(i) <> 0 And ground(i) <> 0 Then
                        amount = ground(i) - inlet(i)
                        TextInP(layer, st(i) + xbase - d1, y3, d, 90, GlobalStringFunctions.makestring(CDbl(amount), False), leftx, rightx, xbase, dxf)
                    End If
                Else
                    If st(i) - lastStation > d2 Then
                        lastStation = st(i)
                        If inlet(i) <> 0 And ground(i) <> 0 Then
                            amount = ground(i) - inlet(i)
                            TextInP(layer, st(i) + xbase - d1, y3, d, 90, GlobalStringFunctions.makestring(CDbl(amount), False), leftx, rightx, xbase, dxf)
                        End If
                    End If
                End If

                Dim xr = st(i) + xbase
                Dim y1 = y3 + 0.013 * scale
                Dim y2 = y3 - 0.002 * scale

                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)
            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Writes the invert level vertically at each station with a non-zero value, shifted left by
    ''' d1, under the same d2 spacing and tick rules as the depth row.
    ''' </summary>
    Private Sub AddInvertLevelData(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short, ByVal st() As Single,
                                   ByVal d1 As Single, ByVal xbase As Double, ByVal inlet() As Single, ByVal y3 As Single, ByVal d As Single,
                                   ByVal d2 As Single, ByVal leftx As Single, ByVal rightx As Single,
                                   ByVal dxf As Short, ByVal scale As Single)
        Dim i As Short
        Dim lastStation As Single
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)
        Try
            lastStation = -5000

            For i = 1 To nry

                If param.PipesSectionForceAllData = True Then
                    lastStation = st(i)
                    If inlet(i) <> 0 Then _
                        TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(inlet(i)), False), leftx, rightx, xbase, dxf)
                Else
                    ' As in the depth row, passing the spacing test advances lastStation even when
                    ' the invert is 0 and nothing is written.
                    If st(i) - lastStation > d2 Then
                        lastStation = st(i)
                        If inlet(i) <> 0 Then _
                            TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(inlet(i)), False), leftx, rightx, xbase, dxf)
                    End If
                End If

                Dim xr = st(i) + xbase
                Dim y1 = y3 + 0.013 * scale
                Dim y2 = y3 - 0.002 * scale
                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)
            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The first pass writes each station value to one decimal, vertically, at least D2 apart. The
    ''' second pass writes the length of each segment horizontally near its middle.
    ''' </summary>
    Private Sub AddStationData(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short, ByVal st() As Single, ByVal d1 As Single, ByVal xbase As Double,
                               ByVal y3 As Single, ByVal d As Single, ByVal D2 As Single, ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short, ByVal scale As Single)
        Dim i As Short
        Dim lastStation As Single
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)
        Try
            lastStation = -5000

            For i = 1 To nry

                If param.PipesSectionForceAllData = True Then
                    TextInP(layer, st(i) - d1 + xbase, y3, d, 90, Format(st(i), "0.0"), leftx, rightx, xbase, dxf)
                    ' Here lastStation advances only when a station label is actually written.
                    lastStation = st(i)
                Else
                    If st(i) - lastStation > D2 Then
                        TextInP(layer, st(i) - d1 + xbase, y3, d, 90, Format(st(i), "0.0"), leftx, rightx, xbase, dxf)
                        lastStation = st(i)
                    End If
                End If

                Dim xr = st(i) + xbase
                Dim y1 = y3 + 0.013 * scale
                Dim y2 = y3 - 0.002 * scale
                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)
            Next

            ' Each length is taken from the one-decimal station texts parsed back by PortVal, so
            ' it matches the printed labels. Stations 12.34 and 25.06 print as 12.3 and 25.1,
            ' giving 12.8.
            For i = 2 To nry
                Dim p1 As String = Format(st(i - 1), "0.0")
                Dim p2 As String = Format(st(i), "0.0")
                Dim ln = PortVal(p2) - PortVal(p1)
                Dim Lay As String
                ' In DXF output the lengths go on the "Dist" layer, and otherwise on the row's own
                ' layer.
                If dxf <> 0 Then
                    Lay = pipelinesLayersList("Dist").DxfName
                Else
                    Lay = layer
                End If
                ' The length text is placed ln/2 before station i and 0.005*scale further left. It
                ' is skipped when ln is not greater than 0.009*scale.
                If ln > 0.009 * scale Then _
                       TextInP(Lay, st(i) - ln / 2 + xbase - 0.005 * scale, y3, d, 0, Format(ln, "0.0"), leftx, rightx, xbase, dxf)
            Next

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Groups consecutive stations with equal diameter into runs. Each run's diameter is labelled
    ''' at a middle point supplied by FoundMid, with vertical ticks at the run boundaries.
    ''' </summary>
    Private Sub AddDiameterData(ByVal layer As String, ByVal layerName3 As String, ByVal diameter() As Single,
                                ByVal ya As Double, ByVal yb As Double, ByVal nry As Short, ByVal st() As Single,
                                ByVal xbase As Double, ByVal y3 As Single, ByVal d As Single, ByVal x As Double,
                                ByVal scale As Single, ByVal midot As Short, ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short)
        Dim i As Short
        Dim xsta As Double
        Dim xend As Double
        Dim text As String
        Dim a2 As Boolean
        Dim sr As Boolean

        Try
            i = 0
            sr = False
            ' Finds the first station from 1 with a positive diameter, or stops at nry.
            Do
                i = i + 1
                If diameter(i) > 0 Or i = nry Then Exit Do
            Loop
            ' A run start is set only when a diameter is found before the last station. sr then
            ' allows the closing tick after the loop.
            If i < nry Then
                xsta = xbase + st(i)
                sr = True
            End If

            For i = i + 1 To nry
                a2 = False
                ' A change at station i closes the run of diameter(i - 1) at station i - 1. Only
                ' at the last station is the run closed at station i itself.
                If diameter(i) <> diameter(i - 1) Or i = nry Then
                    kavInP(layer, xsta, ya, xsta, yb, leftx, rightx, xbase)
                    xend = st(i) + xbase
                    If i < nry Then xend = st(i - 1) + xbase
                    ' The label text passed to FoundMid is padded with six trailing spaces, so it
                    ' needs more room than the digits alone.
                    text = ns1(diameter(i - 1)) & "      "
                    If FoundMid(xsta, xend, text, leftx, rightx, xbase, x) = True Then
                        ' midot equal to 3 selects phi2T for the label, and any other value
                        ' selects phiT. Both are called at y3 + 0.004*scale with height 1.5*d.
                        If midot = 3 Then
                            phi2T(diameter(i - 1), layer, x, y3 + 0.004 * scale, 1.5 * d, 3, dxf)
                        Else
                            phiT(diameter(i - 1), layer, x, y3 + 0.004 * scale, 1.5 * d, 3, dxf)
                        End If

                        kavInP(layer, xsta, y3 + 0.013 * scale, xsta, y3 - 0.002 * scale, leftx, rightx, xbase)
                        ' The run start moves only when FoundMid returns True. Otherwise the next
                        ' boundary draws from the same start and the run grows.
                        xsta = xend
                    End If
                End If

                ' A zero diameter ends the scan, so stations after it get no diameter runs.
                If diameter(i) = 0 Then Exit For
            Next

            If sr = True Then
                kavInP(layer, xend, y3 + 0.013 * scale, xend, y3 - 0.002 * scale, leftx, rightx, xbase)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Writes the existing ground levels from ground2 vertically at stations where they are
    ''' non-zero, with a tick at every station. It then adds extra levels from the lg2/g2e point
    ''' list inside each gap between stations.
    ''' </summary>
    Private Sub AddExistingLevelData(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short, ByVal st() As Single, ByVal d1 As Single, _
                                   ByVal d2 As Single, ByVal xbase As Double, ByVal y3 As Single, ByVal scale As Single, ByVal d As Single, _
                                   ByVal lg2() As Single, ByVal g2e() As Single, ByVal ground2() As Single, ByVal num2 As Short, _
                                   ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short)

        Dim i As Integer
        ' lastStation is an Integer, so a Single station stored in it is rounded. For example,
        ' 12.6 becomes 13, and the spacing test uses the rounded value.
        Dim lastStation As Integer
        Dim ii As Integer
        Dim ep As Single
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)

        Try
            lastStation = -5000

            For i = 1 To nry
                If ground2(i) <> 0 Then
                    If param.PipesSectionForceAllData = True Then
                        TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(ground2(i)), False), leftx, rightx, xbase, dxf)
                        lastStation = st(i)
                    Else
                        If st(i) - lastStation > d2 Then
                            TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(ground2(i)), False), leftx, rightx, xbase, dxf)
                            lastStation = st(i)
                        End If
                    End If
                End If

                Dim xr = st(i) + xbase
                Dim y1 = y3 + 0.013 * scale
                Dim y2 = y3 - 0.002 * scale
                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)
            Next

            ' The extra points are used only when num2 is non-zero.
            If num2 <> 0 Then
                For i = 1 To nry - 1
                    ' Between stations i and i + 1, only points more than d2 from both stations
                    ' qualify. With stations 0 and 20 and d2 = 3, the window is 3 to 17.
                    lastStation = st(i) + d2
                    ep = st(i + 1) - d2
                    ' The scan starts again from the first point for each gap and stops at the
                    ' first point beyond the window, so the early exit assumes lg2 is in ascending
                    ' order.
                    For ii = 1 To num2
                        If lg2(ii) > ep Then Exit For
                        If lg2(ii) > lastStation Then
                            ' Points whose value is -5000 are skipped. Each drawn point pushes the
                            ' next allowed position d2 further, so with points at 5, 6 and 10 and
                            ' d2 = 3, only 5 and 10 are written.
                            If g2e(ii) <> -5000 Then
                                TextInP(layer, lg2(ii) + xbase, y3, d, 90,
                                GlobalStringFunctions.makestring(CDbl(g2e(ii)), False), leftx, rightx, xbase, dxf)
                                lastStation = lg2(ii) + d2
                            End If
                        End If
                    Next
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Writes the designed ground levels the same way as the existing-level row, using ground for
    ''' stations and lg/g, num of them, for the extra points.
    ''' </summary>
    Private Sub AddGroundLevelData(ByVal layer As String, ByVal layerName3 As String, ByVal nry As Short, ByVal num As Short, ByVal st() As Single,
                                   ByVal d1 As Single, ByVal d2 As Single, ByVal xbase As Double, ByVal y3 As Single,
                                   ByVal scale As Single, ByVal d As Single, ByVal ground() As Single, ByVal lg() As Single,
                                   ByVal ground2() As Single, ByVal g() As Single,
                                   ByVal leftx As Single, ByVal rightx As Single, ByVal dxf As Short)

        Dim i As Integer
        Dim lastStation As Integer
        Dim ii As Integer
        Dim ep As Single
        Dim param As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(param)
        Try
            lastStation = -5000

            For i = 1 To nry
                ' A station is skipped when its ground value is 0 or equals ground2 at the same
                ' station.
                If ground(i) <> 0 And ground(i) <> ground2(i) Then
                    If param.PipesSectionForceAllData = True Then
                        TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(ground(i)), False), leftx, rightx, xbase, dxf)
                        lastStation = st(i)
                    Else
                        If st(i) - lastStation > d2 Then
                            TextInP(layer, st(i) - d1 + xbase, y3, d, 90, GlobalStringFunctions.makestring(CDbl(ground(i)), False), leftx, rightx, xbase, dxf)
                            lastStation = st(i)
                        End If
                    End If
                End If

                Dim xr = st(i) + xbase
                Dim y1 = y3 + 0.013 * scale
                Dim y2 = y3 - 0.002 * scale
                kavInP(layerName3, xr, y1, xr, y2, leftx, rightx, xbase)
            Next

            ' Unlike the existing-level row there is no guard on num. When num is 0, the inner
            ' loop simply does nothing.
            For i = 1 To nry - 1
                lastStation = st(i) + d2
                ep = st(i + 1) - d2
                For ii = 1 To num
                    If lg(ii) > ep Then Exit For
                    If lg(ii) > lastStation Then
                        If g(ii) <> -5000 Then
                            TextInP(layer, lg(ii) + xbase, y3, d, 90,
                            GlobalStringFunctions.makestring(CDbl(g(ii)), False), leftx, rightx, xbase, dxf)
                            lastStation = (lg(ii) + d2)
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Groups consecutive entries with the same material into runs, draws ticks on layerName2 at
    ''' run boundaries, and writes each run's material name at its middle on layerName.
    ''' </summary>
    Private Sub AddMaterialsData(ByVal layerName As String, ByVal layerName2 As String, ByVal materials() As String,
                                 ByVal y3 As Single, ByVal nr2 As Short, ByVal st() As Single, ByVal d As Single,
                                 ByVal leftx As Single, ByVal rightx As Single, ByVal xbase As Double, ByVal dxf As Short,
                                 ByVal scale As Single)
        Dim i As Short
        Dim xsta As Double
        Dim xend As Double
        Dim c As Short
        Dim xmid As Double

        Try
            Dim y2 = y3 + 0.013 * scale
            Dim y1 = y3 - 0.002 * scale

            ' Materials are scanned from index 0, unlike the other rows. The scan stops at the
            ' first non-empty name or at nr2.
            i = 0
            Do
                If materials(i) <> "" Or i = nr2 Then Exit Do
                i = i + 1
            Loop
            If i < nr2 Then
                xsta = xbase + st(i)
            End If

            For i = i + 1 To nr2
                c = 0
                ' A run of materials(i - 1) ends at station i when the name changes or the last
                ' index is reached.
                If materials(i) <> materials(i - 1) Or i = nr2 Then
                    kavInP(layerName2, xsta, y2, xsta, y1, leftx, rightx, xbase)
                    xend = st(i) + xbase
                    c = 1
                End If

                If c <> 0 Then
                    If FoundMid(xsta, xend, materials(i - 1), leftx, rightx, xbase, xmid) = True Then
                        TextInP(layerName, xmid, y3 + 0.004 * scale, 1.5 * d, 0, materials(i - 1), leftx, rightx, xbase, dxf)
                    End If
                    ' Unlike the diameter row, the run start moves on even when FoundMid gives no
                    ' middle point, so that run's name is simply left out.
                    xsta = xend
                End If
            Next

            ' Draws the tick that closes the last run at its end station.
            kavInP(layerName2, xsta, y2, xsta, y1, leftx, rightx, xbase)
        Catch ex As Exception
        End Try

    End Sub

End Module

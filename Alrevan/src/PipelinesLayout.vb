' Draws a pipeline plan into the drawing. Playout draws the pipe run as two offset lines or as a
' wide polyline, then a round or rectangular symbol and name labels at each node. Playout2 writes
' a diameter or profile label, a length label and an optional type label at the middle of each
' segment. Playout3 writes invert levels, top levels, depths, slope percentages and flow arrows,
' then calls Pipe_Pipe and pipe_crossing_layout. Node arrays are indexed 0 to nr2, and segment i
' runs from node i-1 to node i. Playout computes sca and returns it by reference, while Playout2
' and Playout3 only read it to size their text.
Imports ACAD
Imports log4net
Imports System.Math

Module PipelinesLayout

    ''' <summary>
    ''' A trailing "-" on a node's nr entry means no symbol is drawn there and the pipe reaches the
    ''' node centre. A trailing "+" on the first or last node replaces that node's symbol with a
    ''' pipe-name label along the segment. manhole 0 gives a circle and any other value gives a
    ''' rectangle. sug 1 draws paired offset lines and sug 0 draws polylines. A nonzero Blockin
    ''' skips all text. Each circle or rectangle drawn adds one entry to manholesAzimutList.
    ''' </summary>
    Public Sub Playout(ByVal layer1 As String, ByVal layer2 As String, ByVal layer4 As String, ByVal Layer6 As String, ByVal nr() As String, ByVal diameter() As Single, ByVal X() As Double, ByVal Y() As Double, ByVal inlet() As Double, ByVal outlet() As Double, ByVal manhole() As Short, _
ByVal size() As String, ByVal wallthicks() As Single, ByVal Scales As Short, ByRef sca As Single, ByVal nr2 As Short, ByVal sug As Short, ByVal styles() As String, ByVal profiles() As String, _
ByVal square_profile As Boolean, ByVal pipe_name As String, ByRef manholesAzimutList As List(Of GlobalStructures.ManholeAngles), Optional ByRef Blockin As Short = 0)
        Dim Alfa67 As Single, Alfa1 As Single, dial As Single, dial1 As Single, hig As Single, oczeks As Short, alfa As Object, t As Single, ThickTitle As Single
        Dim txt As String, ky As Short, ky1 As Short, lay4_dwg As String
        ' The arrays are sized nr2, so in Visual Basic they hold nr2 + 1 items, one per node
        ' 0..nr2.
        Dim X1(nr2) As Double, Y1(nr2) As Double, X2(nr2) As Double, Y2(nr2) As Double, piperad(nr2) As Single, locrad(nr2) As Single, locrad1(nr2) As Single, oczek As Short, figur As Short
        Dim dial67 As Single, diali As Single, hig34 As Single, dial1a As Single, deltaa As Single
        Dim X1A As Double, Y1A As Double, X2A As Double, Y2A As Double, X3 As Double, Y3 As Double, X4 As Double, Y4 As Double
        Dim xMid As Double, yMid As Double, xLen As Double, yLen As Double, inletj As Single, outletj As Single
        Dim x33 As Double, y33 As Double
        Dim params As New GeneralParameters.Parameters
        Dim _dX1 As Single

        ' Any runtime error is logged and leaves. Drawing stops part way and the parameters are not
        ' written back.
        On Error GoTo L6

        ' The parameters read here are written back at the end only if no error occurs.
        GlobalParams.generalParam.readparameters(params)

        ' Widths from 0 up to 0.0001 are snapped to exactly 0, which the sug = 0 branch reads as
        ' "width from the pipe radius". A negative width gives a zero-width line.
        If params.PipeWidth >= 0 And params.PipeWidth < 0.0001 Then
            params.PipeWidth = 0
        End If

        Dim Rod_line As Single = params.PipeWidth

        ' A short name such as "7" becomes "Line7".
        If Len(pipe_name) < 3 Then
            pipe_name = "Line" + pipe_name
        End If

        ' A Scales value below 1 means the scale is derived from the width and height of the
        ' drawing extents. Any other value is passed to scale_c.
        If Scales < 1 Then
            sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            sca = scale_c(Scales)
        End If

        ' Text sizes follow the scale: for example, sca = 500 gives a title height of 2.25 and hig
        ' = 1.1.
        ThickTitle = 0.0045 * sca
        hig = 0.0022 * sca
        Dim NameHig As Single = ThickTitle
        Dim nametag As String = layer1
        Dim nametagcol As Short = 1

        Dim unitPipeDiameter As Single = 1
        ' Converts catalogue sizes to metres. An unrecognised unit string leaves the factor at 1.
        Select Case GetDiamUnitByPipeType(sug, GlobalEnums.UnitType.PipeDiameter)
            Case "Mm"
                unitPipeDiameter = 0.001
            Case "Cm"
                unitPipeDiameter = 0.01
            Case "Inches"
                unitPipeDiameter = 0.0254
        End Select

        Dim unitPipeManholeSize As Single = 1
        Select Case GetDiamUnitByPipeType(sug, GlobalEnums.UnitType.ManholeSize)
            Case "Mm"
                unitPipeManholeSize = 0.001
            Case "Cm"
                unitPipeManholeSize = 0.01
            Case "Inches"
                unitPipeManholeSize = 0.0254
        End Select

        'Vector to hold the pipe radius.
        If square_profile Then
            ' The first node's radius comes from half the horizontal side of its profile, with a
            ' floor of 0.1.
            piperad(0) = 0.5 * HorSide(profiles(0)) * unitPipeDiameter
            If piperad(0) < 0.1 Then
                piperad(0) = 0.1
            End If

            ' The radius stored at node figur describes the segment that ends there, so it uses
            ' the profile and wall of the start node figur-1. An empty profile is copied forward,
            ' so the next iteration reads a filled value.
            For figur = 1 To nr2
                If profiles(figur) = "" Then
                    profiles(figur) = profiles(figur - 1)
                End If
                piperad(figur) = (0.5 * HorSide(profiles(figur - 1))) * unitPipeDiameter + wallthicks(figur - 1) * unitPipeDiameter
                If piperad(figur) < 0.1 Then
                    piperad(figur) = 0.1
                End If
            Next
        Else
            ' The start radius is 0.7 times the diameter: 200 mm gives 0.14.
            piperad(0) = 0.7 * diameter(0) * unitPipeDiameter
            If piperad(0) < 0.1 Then
                piperad(0) = 0.1
            End If

            ' A zero diameter or zero wall thickness inherits the previous node's value, so one
            ' entry carries down the run.
            For figur = 1 To nr2
                If diameter(figur) = 0 Then
                    diameter(figur) = diameter(figur - 1)
                End If
                If wallthicks(figur) = 0 Then
                    wallthicks(figur) = wallthicks(figur - 1)
                End If

                ' Outer radius is half the diameter plus the wall: (0.5*200 + 20) * 0.001 = 0.12
                ' for a 200 mm pipe with a 20 mm wall.
                piperad(figur) = (0.5 * diameter(figur - 1) + wallthicks(figur - 1)) * unitPipeDiameter
                If piperad(figur) < 0.1 Then
                    piperad(figur) = 0.1
                End If
            Next
        End If

        'Get the manhole conversion settings.
        Dim manSize As String, manDiam As Integer

        ' Parses manhole sizes into full symbol dimensions. For round manholes a leading "*" is
        ' stripped and 0.14 is added, so "*1000" in mm gives 1.14. For rectangles, "a/b" or "aXb"
        ' is split, the first part sets locrad and the second sets locrad1, each with 0.2 added.
        ' In mm, "1200X800" gives 1.4 and 1.0.
        For figur = 0 To nr2
            If size(figur) <> "" Then
                manSize = size(figur)

                If manhole(figur) = 0 Then
                    If Left(size(figur), 1) = "*" Then
                        manSize = Right(size(figur), Len(size(figur)) - 1)
                    End If

                    locrad(figur) = PortVal(manSize) * unitPipeManholeSize + 0.14

                Else
                    manDiam = InStr(manSize, "/")
                    If manDiam = 0 Then
                        manDiam = InStr(manSize, "X")
                    End If

                    If manDiam <> 0 Then
                        manSize = Left(manSize, manDiam - 1)
                    End If

                    locrad(figur) = PortVal(manSize) * unitPipeManholeSize + 0.2
                    If manDiam <> 0 Then
                        locrad1(figur) = PortVal(Mid(size(figur), manDiam + 1)) * unitPipeManholeSize + 0.2
                    End If
                End If
            End If
        Next

        ' Sizes below 0.8, including empty entries that are still 0, default to 1.14. A trailing
        ' "-" then overrides this with -1, the "no symbol" marker tested throughout. A missing
        ' second dimension makes the symbol square.
        For figur = 0 To nr2
            If locrad(figur) < 0.8 Then
                locrad(figur) = 1.14
            End If

            txt = Right(nr(figur), 1)
            If txt = "-" Then
                locrad(figur) = -1
            End If

            If locrad1(figur) = 0 Then
                locrad1(figur) = locrad(figur)
            End If
        Next

        ' outletj and inletj are still zero here, so this first kavh pass draws the centreline
        ' with no levels.
        If sug = 1 Then
            For figur = 1 To nr2
                kavh(nametag, X(figur - 1), Y(figur - 1), outletj, X(figur), Y(figur), inletj, nametagcol)
            Next
            Dim widthIndex As Short = -1
            ' Runs twice, with widthIndex = -1 and then +1, drawing the two sides of the pipe
            ' offset by its radius. The loop stops when widthIndex reaches 3.
            While widthIndex <= 1
                For figur = 1 To nr2
                    parallels(alfa, X(figur - 1), Y(figur - 1), X(figur), Y(figur), widthIndex * piperad(figur), X1(figur - 1), Y1(figur - 1), X2(figur), Y2(figur))
                Next
                ' At interior nodes with a symbol, both offset lines are pulled back from the node
                ' by 0.8 times half the symbol. The outgoing side uses the second dimension when
                ' the turn is under 135 degrees. At "-" nodes the adjacent offset lines are
                ' intersected, so they meet in a corner instead.
                For figur = 1 To nr2 - 1
                    If locrad(figur) > 0 Then
                        Alfa1 = dalfa(X(figur - 1), Y(figur - 1), X(figur), Y(figur), X(figur + 1), Y(figur + 1))
                        PointOnLine(alfa, X2(figur), Y2(figur), X1(figur - 1), Y1(figur - 1), 0.8 * locrad(figur) / 2, X2(figur), Y2(figur))
                        If Abs(Alfa1) < 3 * PI / 4 Then
                            dial = locrad1(figur) / 2
                        Else
                            dial = locrad(figur) / 2
                        End If
                        PointOnLine(alfa, X1(figur), Y1(figur), X2(figur + 1), Y2(figur + 1), 0.8 * dial, X1(figur), Y1(figur))
                    Else
                        LineLine(alfa, X1(figur - 1), Y1(figur - 1), X2(figur), Y2(figur), X1(figur), Y1(figur), X2(figur + 1), Y2(figur + 1), X2(figur), Y2(figur))
                        X1(figur) = X2(figur)
                        Y1(figur) = Y2(figur)
                    End If
                Next figur

                ' The outer ends of the run are pulled back by half the first and last symbol
                ' sizes.
                PointOnLine(alfa, X1(0), Y1(0), X2(1), Y2(1), locrad(0) / 2, X1(0), Y1(0))
                PointOnLine(alfa, X2(nr2), Y2(nr2), X1(nr2 - 1), Y1(nr2 - 1), locrad(nr2) / 2, X2(nr2), Y2(nr2))
                ' Levels are passed only when both the outlet at the start and the inlet at the
                ' end are nonzero. Otherwise both are set to zero.
                For figur = 1 To nr2
                    outletj = outlet(figur - 1)
                    inletj = inlet(figur)
                    If outletj = 0 Then
                        inletj = 0
                    End If
                    If inletj = 0 Then
                        outletj = 0
                    End If

                    kavh(nametag, X1(figur - 1), Y1(figur - 1), outletj, X2(figur), Y2(figur), inletj, nametagcol)
                Next

                widthIndex = widthIndex + 2
            End While '(2)

        End If

        If sug = 0 Then
            For figur = 1 To nr2
                'WIDTH DRAIN
                If Rod_line = 0 Then
                    deltaa = piperad(figur) * 2.0
                Else
                    If Rod_line < 0 Then
                        deltaa = 0
                    Else
                        deltaa = Rod_line
                    End If
                End If

                If locrad(figur) < 0.8 And locrad(figur) <> -1 Then
                    locrad(figur) = 1.14
                End If

                ' Each polyline starts and ends half a symbol size away from the node centres. At
                ' "-" nodes it runs to the centre itself.
                PointOnLine(alfa, X(figur - 1), Y(figur - 1), X(figur), Y(figur), locrad(figur - 1) / 2, X1A, Y1A)
                PointOnLine(alfa, X(figur), Y(figur), X(figur - 1), Y(figur - 1), locrad(figur) / 2, X2A, Y2A)

                If locrad(figur - 1) = -1 Then
                    X1A = X(figur - 1)
                    Y1A = Y(figur - 1)
                End If
                If locrad(figur) = -1 Then
                    X2A = X(figur)
                    Y2A = Y(figur)
                End If

                ' Each segment becomes its own two-vertex polyline.
                pQstart(nametag, nametagcol, deltaa)
                pvertex(nametag, X1A, Y1A, 0, nametagcol)
                pvertex(nametag, X2A, Y2A, 0, nametagcol)
                pqend(nametag, nametagcol)

            Next figur
        End If
        ' This runs after the pipe is drawn, so a "+" end is still trimmed as if it had a symbol.
        ' Setting locrad to 0 sends it to the name-only branch below.
        For figur = 0 To nr2
            txt = Right(nr(figur), 1)
            If txt = "+" And (figur = 0 Or figur = nr2) Then
                locrad(figur) = 0
            End If
        Next

        ' Alfa67 becomes the direction the symbol and labels follow. End nodes use their single
        ' segment. Interior nodes use the incoming direction turned by half the turn angle, which
        ' is the bisector.
        For figur = 0 To nr2
            If (figur = 0) Then
                Alfa67 = geom.alfa(X(figur), Y(figur), X(figur + 1), Y(figur + 1))
                Alfa1 = 0
            ElseIf (figur = nr2) Then
                Alfa67 = geom.alfa(X(figur - 1), Y(figur - 1), X(figur), Y(figur))
                Alfa1 = 0
                oczek = 0
            Else
                Alfa67 = geom.alfa(X(figur - 1), Y(figur - 1), X(figur), Y(figur))
                dial67 = geom.alfa(X(figur), Y(figur), X(figur + 1), Y(figur + 1))
                ' The turn angle is normalised to the range -PI..PI. For example, from 350 degrees
                ' to 10 degrees gives +20 degrees, not -340 degrees.
                Alfa1 = dial67 - Alfa67
                If Alfa1 < -PI Then
                    Alfa1 = Alfa1 + 2 * PI
                End If

                If Alfa1 > PI Then
                    Alfa1 = Alfa1 - 2 * PI
                End If

                ' A rectangle on a turn sharper than 45 degrees is rotated by 90 degrees so that
                ' it lines up with one leg, and oczek records which way. For example, a turn of 80
                ' degrees becomes -10 degrees with oczek = 1.
                If manhole(figur) = 1 Then
                    oczek = 0

                    If Alfa1 > (PI / 4) Then
                        Alfa1 = Alfa1 - PI / 2
                        oczek = 1
                    ElseIf Alfa1 < (-PI / 4) Then
                        Alfa1 = Alfa1 + PI / 2
                        oczek = -1
                    End If
                End If

                Alfa67 = Alfa67 + Alfa1 / 2
            End If

            ' Only "+" end nodes reach the final Else, because every other node has locrad either
            ' at least 0.8 or -1.
            If locrad(figur) <> 0 Then
                If manhole(figur) = 0 Then
                    nametagcol = 2

                    ' "-" nodes get labels but no circle and no azimuth entry.
                    If locrad(figur) > 0 Then
                        DrawCircleBlock(layer2, X(figur), Y(figur), 0, locrad(figur) / 2, nr(figur), nametagcol)
                        'New: Manhole angles
                        manholesAzimutList.Add(New GlobalStructures.ManholeAngles With {.Azimut = "0", .AngleRotate = "0"})

                    End If

                    If Blockin = 0 Then
                        nametagcol = 4
                        nametag = layer4
                        ' The node label sits half a symbol plus 0.5 out from the centre, and the
                        ' pipe name sits at the mirrored offset. The size text is stacked one more
                        ' step out. "-" nodes use fixed offsets of 1.7.
                        diali = locrad(figur) / 2 + 0.5
                        hig34 = 1.3 * ThickTitle
                        dial1a = locrad(figur) / 2 + 1.2
                        deltaa = 1.1 * ThickTitle
                        If locrad(figur) = -1 Then
                            diali = 1.7
                            hig34 = 1.7
                            dial1a = 1.7
                            deltaa = 1.7
                        End If

                        ' A positive turn flips every offset to the other side.
                        If Alfa1 > 0 Then
                            diali = -diali
                            hig34 = -hig34
                            dial1a = -dial1a
                            deltaa = -deltaa
                        End If

                        trans2(X(figur), Y(figur), 0, diali, Alfa67, X1A, Y1A)
                        'TEXT nametag
                        trans2(X(figur), Y(figur), 0, -diali, Alfa67, x33, y33)

                        trans2(X1A, Y1A, 0, hig34, Alfa67, X2A, Y2A)
                        trans2(X(figur), Y(figur), 0, dial1a, Alfa67, xMid, yMid)
                        trans2(xMid, yMid, 0, deltaa, Alfa67, xLen, yLen)

                        'Move the pipe name below the text.
                        If figur = 0 Or figur = nr2 Then
                            If Y1A < Y(figur) Then
                                trans2(X(figur), Y(figur), 0, -diali, Alfa67, X1A, Y1A)
                                trans2(X1A, Y1A, 0, -hig34, Alfa67, X2A, Y2A)
                            End If
                        End If

                        ' Angles between 90 and 270 degrees are turned by 180 degrees so the text
                        ' never reads upside down.
                        If Alfa67 > PI / 2 And Alfa67 < PI * 3 / 2 Then
                            Alfa67 = Alfa67 - PI
                        End If

                        'Layer4!
                        '-layer texts in Hebrew ----------------------
                        lay4_dwg = nr(figur)

                        ' Removes the "-" marker from the label text.
                        If locrad(figur) = -1 Then
                            lay4_dwg = Left(lay4_dwg, Len(lay4_dwg) - 1)
                        End If
                        If RoadSectLayers.CheckLayerNameH(lay4_dwg) Then
                            lay4_dwg = RoadSectLayers.ConverHebrewLayerN(lay4_dwg)
                        End If

                        ' The characters from position six of the layer name are converted to the
                        ' styles index, so the layer name must hold a number there.
                        pText2(nametag, X(figur), Y(figur), X1A, Y1A, NameHig, Alfa67 * 180 / PI, lay4_dwg, nametagcol, styles(Mid(nametag, 6)))

                        If locrad(figur) > 0 Then
                            pText2(Layer6, X(figur), Y(figur), x33, y33, ThickTitle, Alfa67 * 180 / PI, pipe_name, 6, styles(Mid(nametag, 6)))
                        End If

                        If size(figur) <> "" And locrad(figur) > 0 Then
                            ' The "*" marker is not shown in the size label.
                            If Left(size(figur), 1) = "*" Then
                                manSize = Mid(size(figur), 2)
                            Else
                                manSize = size(figur)
                            End If
                            pText2(nametag, X(figur), Y(figur), X2A, Y2A, hig, Alfa67 * 180 / PI, "%%c" + manSize, nametagcol, styles(Mid(nametag, 6)))
                        End If
                    End If
                Else
                    nametag = layer2
                    nametagcol = 2
                    ' dial is half the rectangle along Alfa67 and dial1 is half across it. t
                    ' shifts the corners sideways by dial*sin(Alfa1/2), so a 20 degree residual
                    ' turn on a 1.4 wide box shifts them by about 0.12. The corners are used only
                    ' to place labels.
                    dial = locrad(figur) / 2
                    dial1 = locrad1(figur) / 2
                    t = dial * Sin(Alfa1 / 2)

                    trans2(X(figur), Y(figur), -dial, dial1 + t, Alfa67, X1A, Y1A)
                    trans2(X(figur), Y(figur), dial, dial1 + t, Alfa67, X2A, Y2A)
                    trans2(X(figur), Y(figur), -dial, -dial1 + t, Alfa67, X3, Y3)
                    trans2(X(figur), Y(figur), dial, -dial1 + t, Alfa67, X4, Y4)

                    'New: Manholes angles
                    manholesAzimutList.Add(New GlobalStructures.ManholeAngles With {.Azimut = Alfa67, .AngleRotate = Alfa1})

                    DrawRectangleBlock(nametag, X(figur), Y(figur), locrad(figur), locrad1(figur), Alfa1, Alfa67, nr(figur), nametagcol)

                    ' Rectangles at "-" nodes get no labels.
                    If Blockin = 0 And locrad(figur) <> -1 Then 'Notinblock
                        nametagcol = 4
                        nametag = layer4
                        oczeks = 1

                        ' oczek and the reading direction decide whether the node label sits on
                        ' the corner edge computed with +dial1 or on the one computed with -dial1.
                        ' oczeks carries that side into the shifts below.
                        If oczek = 0 Then
                            If Alfa67 > PI / 2 And Alfa67 < PI * 3 / 2 Then
                                Alfa67 = Alfa67 - PI
                                X1A = (X3 + X4) / 2
                                Y1A = (Y3 + Y4) / 2
                                xMid = (X3 + X4) / 2
                                yMid = (Y3 + Y4) / 2 + 0.7
                            Else
                                X1A = (X1A + X2A) / 2
                                Y1A = (Y1A + Y2A) / 2
                                If Alfa67 > PI * 3 / 2 Then
                                    xMid = (X1A + X2A) / 2 + 0.7
                                    yMid = (Y1A + Y2A) / 2
                                Else
                                    xMid = (X1A + X2A) / 2
                                    yMid = (Y1A + Y2A) / 2 + 0.7
                                End If
                            End If

                        Else
                            If oczek = -1 Then
                                If Alfa67 > PI / 2 And Alfa67 < PI * 3 / 2 Then
                                    Alfa67 = Alfa67 - PI
                                    oczeks = -1
                                    xMid = (X1A + X2A) / 2
                                    yMid = (Y1A + Y2A) / 2 + 3

                                ElseIf Alfa67 > PI * 3 / 2 Then
                                    xMid = (X1A + X2A) / 2 + 0.5
                                    yMid = (Y1A + Y2A) / 2 + 0.5
                                Else
                                    xMid = (X1A + X2A) / 2 - 0.7
                                    yMid = (Y1A + Y2A) / 2
                                End If

                                X1A = (X1A + X2A) / 2
                                Y1A = (Y1A + Y2A) / 2

                            Else
                                If Alfa67 > PI / 2 And Alfa67 < PI * 3 / 2 Then
                                    Alfa67 = Alfa67 - PI
                                Else
                                    oczeks = -1
                                End If
                                X1A = (X3 + X4) / 2
                                Y1A = (Y3 + Y4) / 2
                                xMid = (X3 + X4) / 2
                                yMid = (Y3 + Y4) / 2 + 0.5
                            End If

                        End If
                        ' The node label moves one title height outward on the chosen side. The
                        ' pipe name goes to the opposite side, beyond the half width dial1.
                        trans2(X1A, Y1A, 0, oczeks * ThickTitle, Alfa67, X1A, Y1A)
                        trans2(xMid, yMid, 0, oczeks * ThickTitle, Alfa67, xMid, yMid)
                        trans2(X(figur), Y(figur), 0, -oczeks * ThickTitle - oczeks * dial1, Alfa67, x33, y33)
                        lay4_dwg = nr(figur)

                        If RoadSectLayers.CheckLayerNameH(lay4_dwg) Then
                            lay4_dwg = RoadSectLayers.ConverHebrewLayerN(lay4_dwg)
                        End If

                        pText2(nametag, X(figur), Y(figur), X1A, Y1A, NameHig, Alfa67 * 180 / PI, lay4_dwg, nametagcol, styles(Mid(nametag, 6)))
                        pText2(Layer6, X(figur), Y(figur), x33, y33, NameHig, Alfa67 * 180 / PI, pipe_name, 6, styles(Mid(nametag, 6)))
                        If size(figur) <> "" Then
                            ' The size label is stacked 1.2 title heights past the node label.
                            trans2(X1A, Y1A, 0, oczeks * 1.2 * ThickTitle, Alfa67, X1A, Y1A)
                            pText2(nametag, X(figur), Y(figur), X1A, Y1A, hig, Alfa67 * 180 / PI, Trim(size(figur)), nametagcol, styles(Mid(nametag, 6)))
                        End If
                    End If
                End If '(manhole(figur)=0)

            Else
                ' The pipe name is written along the end segment, reading from the end node toward
                ' its neighbour. This happens only when the segment is longer than 5 units.
                If Blockin = 0 Then
                    If figur = 0 Then
                        ky1 = 1
                        ky = 0
                    Else
                        ky = figur
                        ky1 = figur - 1
                    End If

                    _dX1 = geom.dist(X(ky), Y(ky), X(ky1), Y(ky1))

                    If _dX1 > 5.0 Then

                        Alfa67 = geom.alfa(X(ky), Y(ky), X(ky1), Y(ky1))

                        ' The text anchor is placed as far along the segment as the name is long
                        ' times the title height, so a 7-character name at sca 500 sits 15.75 in.
                        PointOnLine(alfa, X(ky), Y(ky), X(ky1), Y(ky1), ThickTitle * Len(pipe_name), x33, y33)
                        trans2a(X(ky), Y(ky), hig / 2, ThickTitle * 0.5, Alfa67, X1A, Y1A)

                        If Alfa67 > PI / 2 And Alfa67 < 3 * PI / 2 Then
                            Alfa67 = Alfa67 - PI
                        End If
                        '6 Layer pipes names,z
                        pText2(Layer6, x33, y33, X1A, Y1A, NameHig, Alfa67 * 180 / PI, pipe_name, 6, styles(Mid(nametag, 6)))

                    End If

                End If

            End If

        Next

        ' This line is reached only when no error occurred, so any parameter changes are saved
        ' only after a full run.
        GlobalParams.generalParam.writeparameters(params)

        Exit Sub
L6:
        LogManager.GetLogger(GetType(PipelinesLayout)).Error("Playout failed", Err.GetException())

    End Sub

    ''' <summary>
    ''' Labels each segment at its middle. The diameter, or the profile when one is set, goes on one
    ''' side and the length goes on the other. The network type goes further out when
    ''' ShowPipetypeonLayout is nonzero. Any error ends the routine silently.
    ''' </summary>
    Public Sub Playout2(ByRef layer1 As String, ByRef nr() As String, ByRef diameter() As Single, ByRef X() As Double, ByRef Y() As Double, ByRef nr2 As Object, ByRef sug As Short, ByRef sca As Single, _
ByVal unitPipeDiameter As Short, ByRef styles() As String, ByRef profiles() As String, ByRef square_profile As Boolean)

        Dim alfa67 As Single, slp As Object, c As Object, flag As Short, d As Object, locrad As Single, txt As String
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double, dist1 As Object, xMid As Double, yMid As Double, ang As Single, ernie As Object
        On Error GoTo L0

        Dim params As New GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(params)

        flag = params.ShowPipetypeonLayout

        Dim ThickTitle As Single
        Dim komp As Short
        Dim NameHig As Object
        Dim HEIGHT As Single

        komp = 3
        ThickTitle = 0.0043 * sca
        HEIGHT = 0.002 * sca
        NameHig = 0.01 * sca
        DXFINVB.l = layer1

        ' Unit code 1 is mm, 2 is cm and 3 is inches. The factor is used only for the sug = 2
        ' offset.
        Select Case unitPipeDiameter
            Case 1
                slp = 0.001
            Case 2
                slp = 0.01
            Case 3
                slp = 0.0254
        End Select

        For ernie = 1 To nr2
            ' A zero diameter inherits the previous value, and this change is written back to the
            ' caller's array.
            If (diameter(ernie) = 0) Then
                diameter(ernie) = diameter(ernie - 1)
            End If
            x1 = X(ernie - 1)
            y1 = Y(ernie - 1)
            x2 = X(ernie)
            y2 = Y(ernie)
            dist1 = geom.dist(x1, y1, x2, y2)
            ' The ends are swapped so the text runs left to right. The length is taken before the
            ' swap, so it is unaffected.
            If x1 > x2 Then

                SWAP(x1, x2)
                SWAP(y1, y2)
            End If
            alfa67 = geom.alfa(x1, y1, x2, y2)
            ' Segments no longer than 0.01 * sca get no labels: 5 units at sca 500.
            If (dist1 > NameHig) Then
                If (sug = 2) Then
                    ' Only sug = 2 widens the gap by 0.6 times the diameter. sug is not changed in
                    ' the loop, so for other values locrad stays 0.
                    locrad = (diameter(ernie - 1) * 0.6) * slp
                End If
                trans2a(x1, y1, dist1 / 2, 0, alfa67, xMid, yMid)
                trans2a(xMid, yMid, 0, ThickTitle + locrad / 2, alfa67, c, d)
                'New variable locrad, since Y shifter is moving, as well.
                ang = (alfa67 * 180 / PI)
                ' A segment with neither a diameter nor a profile still gets its length label.
                If diameter(ernie - 1) > 0 Or profiles(ernie - 1) <> "" Then
                    If profiles(ernie - 1) = "" Then
                        txt = "%%c" + ns(diameter(ernie - 1))
                    Else
                        txt = profiles(ernie - 1)
                    End If
                    Text2(DXFINVB.l, xMid, yMid, c, d, HEIGHT, ang, txt, 0, komp, "", 0)
                End If
                trans2a(xMid, yMid, 0, -ThickTitle - locrad / 2, alfa67, c, d)
                ' The length is rounded to one decimal before formatting, so 23.46 becomes 23.5.
                txt = "L=" + ns1(Round(dist1, 1))
                Text2(DXFINVB.l, xMid, yMid, c, d, HEIGHT, ang, txt, 0, komp, "", 0)
                If (flag <> 0) Then
                    ' The type label is stacked above the diameter label, 1.8 title heights from
                    ' the centreline.
                    trans2a(xMid, yMid, 0, 1.8 * ThickTitle + locrad / 2, alfa67, c, d)
                    If (sug = 1) Then
                        txt = "Sewage"
                    Else
                        txt = "Drainage"
                    End If
                    Text2(DXFINVB.l, xMid, yMid, c, d, HEIGHT, ang, txt, 0, komp, "", 0)
                End If
            End If
        Next

        Exit Sub

L0:
    End Sub

    ''' <summary>
    ''' Writes level data along the run. When Blockin is 0, each segment start gets an invert level
    ''' and a top level, and each segment end gets an invert level and a depth. Every long enough
    ''' segment with levels at both ends gets a slope percentage and a flow arrow. Units and the
    ''' decPlace mode come from Getdatproject reading pipesdb. Any error ends the routine silently.
    ''' </summary>
    Public Sub Playout3(ByVal Layer As String, ByVal layer2 As String, ByVal layer3 As String, _
            ByVal diameter() As Single, ByVal nr() As String, ByVal X() As Double, ByVal Y() As Double, _
            ByVal inlet() As Double, ByVal outlet() As Double, ByVal Height5() As Single, ByVal size() As String, ByVal nr2 As Short, _
            ByRef sca As Single, ByVal pipeType As Short, ByVal unitPipeDiameter As Short, ByRef styles() As String, ByRef PipeId As Integer, _
         Optional ByRef Blockin As Short = 0)

        Dim dial As Single, dial1 As Single, hig As Single, slp As Single, slope As Single, ang As Single, off As Single
        Dim y2 As Double, x2 As Double, x1 As Double, y1 As Double, uaddl As Single
        Dim dist As Single
        Dim oczek As Short, alfa As Single, d As Single, unit1 As String, unit2 As String, unit3 As String
        Dim y33 As Double, x33 As Double, table As DAO.Database, txt As String, flag As Boolean, unitT As String, decPlace As Short, uadd As Single, precNumb As Short
        Dim X3 As Double, Y3 As Double, flow As Short, ernie As Short

        Dim params As New GeneralParameters.Parameters

        On Error GoTo L0

        GlobalParams.generalParam.readparameters(params)

        table = pipesdb
        Getdatproject(table, unit1, unit3, unit2, decPlace, unitT, True, pipeType)
        precNumb = params.PipeLinesSlopesPrecisionHorizontal

        Select Case unitPipeDiameter
            Case 1
                slp = 0.001
            Case 2
                slp = 0.01
            Case 3
                slp = 0.0254
        End Select

        hig = 0.002 * sca
        uadd = hig
        ' All start-of-segment labels and the text size factors dial and dial1 depend on Blockin
        ' being 0.
        If Blockin = 0 Then
            oczek = 5
            DXFINVB.l = Layer
            dial = 0.0015 * sca
            If pipeType = 1 Then
                dial1 = (4 * dial)
            End If
            ' When the force-all option is set every segment is labelled. Otherwise only segments
            ' longer than 0.08 * sca are labelled, which is 40 units at sca 500.
            flag = params.PipesLayoutForceAllData  '############ 20100511:Include all labels
            If flag Then
                off = 0
            Else
                off = 0.08 * sca
            End If

            For ernie = 0 To nr2 - 1

                ' A zero outlet level means the start of this segment has no data, so no labels
                ' are written there.
                If outlet(ernie) <> 0 Then
                    x1 = X(ernie)
                    y1 = Y(ernie)
                    x2 = X(ernie + 1)
                    y2 = Y(ernie + 1)
                    dist = geom.dist(x1, y1, x2, y2)
                    alfa = geom.alfa(x1, y1, x2, y2)
                    txt = Right(nr(ernie), 1)

                    ' The top level is the lower of the two levels at the node plus its Height5
                    ' value, then rounded through makestring.
                    If (inlet(ernie) < outlet(ernie)) Then
                        d = (inlet(ernie) + Height5(ernie))
                    Else
                        d = (outlet(ernie) + Height5(ernie))
                    End If
                    d = makestring(d)

                    ' The labels sit above and below the pipe by 0.7 times its diameter plus two
                    ' text gaps. A 300 mm pipe at sca 500 gives 0.21 + 1.5 = 1.71.
                    uaddl = ((0.7 * slp) * diameter(ernie)) + (2 * dial)  '--------- 20091126
                    If dist > off Then
                        ' On segments running leftward the angle is reversed and the offset moves
                        ' to -3.5, so the text still reads left to right and stays near the start
                        ' node.
                        If x2 > x1 Then
                            trans2(x1, y1, 1.5 + dial1, -uaddl - dial, alfa, X3, Y3)
                            pText(DXFINVB.l, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))
                            PrintLine(oczek, "I.L. " & makestring(outlet(ernie)))
                            ' A "+" node shows only the invert level.
                            If txt <> "+" Then
                                trans2(x1, y1, 1.5 + dial1, uaddl, alfa, X3, Y3)
                                pText(DXFINVB.l, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))

                                PrintLine(oczek, "T.L. " & makestring(d))
                            End If
                        Else
                            alfa = geom.alfa(x2, y2, x1, y1)

                            trans2(x1, y1, -3.5 - dial1, -uaddl - dial, alfa, X3, Y3)

                            pText(DXFINVB.l, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))
                            PrintLine(oczek, "I.L. " & makestring(outlet(ernie)))
                            If txt <> "+" Then
                                trans2(x1, y1, -3.5 - dial1, uaddl, alfa, X3, Y3)

                                pText(DXFINVB.l, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))

                                PrintLine(oczek, "T.L. " & makestring(d))

                            End If
                        End If

                    End If

                End If

            Next
        End If

        For ernie = 0 To nr2 - 1

            ' The end labels use the inlet level of the next node. A zero there skips both the
            ' labels and the slope.
            If inlet(ernie + 1) <> 0 Then
                x1 = X(ernie)
                y1 = Y(ernie)
                x2 = X(ernie + 1)
                y2 = Y(ernie + 1)
                uaddl = ((0.7 * slp) * diameter(ernie)) + (2 * dial)  '--------- 20091126
                dist = geom.dist(x1, y1, x2, y2)

                ' In decPlace mode 1, half of each manhole size is taken off the length, or 1 when
                ' the start node has no size. This shorter length is used for the threshold and
                ' for the slope. For example, 50 with sizes giving 1.2 and 1.0 becomes 48.9.
                If decPlace = 1 Then
                    If size(ernie) <> "" Then
                        dist = dist - GetManholeSize(size(ernie)) / 2 - GetManholeSize(size(ernie + 1)) / 2
                    Else
                        dist = dist - 1
                    End If
                End If

                If dist > off Then
                    oczek = 5

                    If Blockin = 0 Then

                        If x2 > x1 Then
                            alfa = geom.alfa(x1, y1, x2, y2)
                            trans2(x2, y2, -3.5 - dial1, -uaddl - dial, alfa, X3, Y3)

                            pText(Layer, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))

                            PrintLine(oczek, "I.L. " & makestring(inlet(ernie + 1)))

                            trans2(x2, y2, -3.5 - dial1, uaddl, alfa, X3, Y3)

                            pText(Layer, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))

                            PrintLine(oczek, "h=" & makestring(Height5(ernie + 1)))

                        Else
                            alfa = geom.alfa(x2, y2, x1, y1)

                            trans2(x2, y2, 1.5 + dial1, -uaddl - dial, alfa, X3, Y3)

                            pText(Layer, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))
                            PrintLine(oczek, "I.L. " & makestring(inlet(ernie + 1)))

                            trans2(x2, y2, 1.5 + dial1, uaddl, alfa, X3, Y3)

                            pText(DXFINVB.l, X3, Y3, uadd, alfa * 180 / PI, oczek, 0, styles(Mid(DXFINVB.l, 6)))

                            PrintLine(oczek, "h=" & makestring(Height5(ernie + 1)))
                        End If

                    End If

                End If

                ' flow is -1 unless the ends are swapped to read left to right, and then it
                ' becomes +1.
                If dist > 0.01 * sca Then
                    'flow
                    flow = (-1)
                    If x1 > x2 Then
                        SWAP(x1, x2)
                        SWAP(y1, y2)
                        flow = 1
                    End If
                    alfa = geom.alfa(x1, y1, x2, y2)
                    If inlet(ernie + 1) <> 0 AndAlso outlet(ernie) <> 0 Then
                        ' The slope is the level drop over the length and does not depend on the
                        ' swap: (99.5 - 100) / 50 = -0.01, shown as 1.0% or 1.00% depending on
                        ' precNumb.
                        slope = (inlet(ernie + 1) - outlet(ernie)) / dist
                        trans2a(x1, y1, dist / 2, 0, alfa, X3, Y3)

                        trans2a(X3, Y3, 0, -uaddl - (3.7 * hig), alfa, x33, y33)

                        ang = (alfa * 180 / PI)
                        oczek = 7
                        If precNumb = 1 Then
                            pipes.txt = Format(Abs(slope), "0.0%")
                        Else
                            pipes.txt = Format(Abs(slope), "0.00%")
                        End If
                        Text2(layer2, X3, Y3, x33, y33, uadd, ang, pipes.txt, 0, oczek, "", 0)

                        oczek = 8
                        ' The arrow points downhill from start to end. A falling right-to-left
                        ' segment gives flow 1 with a negative slope, so the arrow turns by PI and
                        ' still points from the start node toward the end node.
                        If (flow * slope) < 0 Then
                            trans2a(x33, y33, 1.8 * hig, -hig, alfa, x33, y33)
                            BlockStart(layer3, "ARROW", x33, y33, 0, 0.007 * sca, alfa + PI, 2, oczek)
                        Else
                            trans2a(x33, y33, -1.8 * hig, -hig, alfa, x33, y33)
                            BlockStart(layer3, "ARROW", x33, y33, 0, 0.007 * sca, alfa, 2, oczek)
                        End If
                        BlockEnd(layer3, oczek)
                    End If

                End If

            End If

        Next

        ' These two calls run whatever Blockin and the labelling thresholds are.
        Pipe_Pipe(pipeType, X, Y, nr2, inlet, outlet, Layer, 5, sca)
        pipe_crossing_layout(PipeId, X, Y, nr2, Layer, 5, sca, 2)

        Exit Sub

L0:
    End Sub


End Module

' Draws a rectangle's outline and its labels as DXF-style group-code/value pairs on file channel
' 1, and works out its cut and fill volumes. CreateRectangleOld finds topo and design heights at
' the four corners and writes each corner's difference and heights as stacked text. It then picks
' a volume method: averaging the corners, RectangleVolume2 on grid indices, or point sampling. It
' may also label the first zero/nonzero change in e_w along the left edge before writing the
' Cut/Fill text. makeline and makepolyline are the low-level writers it builds on.
Partial Module eworks

    Public Sub CreateRectangleOld(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef CutVol As Double, ByRef FillVol As Double, ByVal num As Short, ByRef Gintervals As Short, ByRef Gtopo As Short, ByRef Gdesign As Short, ByRef Volumes As Short, ByRef Tbarracks As Short, ByRef Barracks As Short, ByRef xt() As Double, ByRef yt() As Double, ByRef Zt() As Single, ByRef t1() As Integer, ByRef t2() As Integer, ByRef t3() As Integer, ByRef xd() As Double, ByRef yd() As Double, ByRef Zd() As Single, ByRef d0() As Integer, ByRef D2() As Integer, ByRef D3() As Integer)
        Dim r(5) As Double, s(5) As Double, z(5) As Double, aa(5) As Double, ddh As Object
        Dim i As Object, m As Integer, n As Integer, j As Short, f As Object
        Dim p(5) As String, x As Double, y As Double, l As Short
        Dim ztopo As Single, zdesign As Single
        Dim cellx As Double, celly As Double
        Dim gx1, gy1, gx2, gy2 As Integer
        Dim gp As GeneralParameters.Parameters
        Dim LayerData(3000) As String

        On Error GoTo error_

        generalParam.readparameters(gp)

        Dim layer, lg1, lg2, lgseg, Ltextg, lgd As String
        Dim ke As Object, kw As Object

        Dim fillv As Object, cutv As Object
        Dim dz As Object

        ' dz is the multiplier in the corner-average volume below: four corner differences
        ' averaged and scaled by xst*yst.
        dz = xst * yst
        ' LayersName returns a number, Str gives it a leading space, and Trim removes it, so layer
        ' names come out as "LAYER" followed by digits.
        layer = Trim(Str(LayersName("GeneralEW")))
        lgd = Trim(Str(LayersName("GeneralEWdata")))
        lg1 = Trim(Str(LayersName("GeneralEWdataTopo")))
        lg2 = Trim(Str(LayersName("GeneralEWdataDesign")))
        lgseg = Trim(Str(LayersName("GeneralEWdataPositive")))
        Ltextg = Trim(Str(LayersName("GeneralEWdataNegative")))

        makeline(x1, y1, x2, y1, "LAYER" & layer)
        makeline(x1, y2, x1, y1, "LAYER" & layer)
        makeline(x2, y2, x1, y2, "LAYER" & layer)
        makeline(x2, y1, x2, y2, "LAYER" & layer)
        Dim Flong1 As Boolean
        Dim FLonga1 As Object, FLonga2 As Object

        Flong1 = False

        Dim alv As String
        alv = Trim(Str(num))

        ' The rectangle number is centred horizontally and placed 1.5·d above the centre, leaving
        ' room for the Cut/Fill lines written below the centre at the end.
        makegridtext((x2 + x1) / 2.0# - Len(alv) * d / 2, ((y2 + y1) / 2.0#) + (d * 1.5), alv, "LAYER" & lgd, 2, LayerData(LayersName("GeneralEWdata")))

        Dim dH As Double

        ' Corners run counter-clockwise from (x1,y1), and entry 5 repeats entry 1 to close the
        ' loop. Only entries 1–4 are visited.
        r(1) = x1
        s(1) = y1

        r(2) = x2
        s(2) = y1

        r(3) = x2
        s(3) = y2

        r(4) = x1
        s(4) = y2

        r(5) = x1
        s(5) = y1

        ' dH is added to the design height only for the volume step (aa). The corner labels use
        ' zdesign − ztopo without it.
        dH = PortVal(Ewgen.Controls("dH").Text)

        ' Channel 10 is closed first so the open cannot fail on a channel already in use. It stays
        ' open through the corner loop because Heights_finder is handed channel 10.
        FileClose(10)
        FileOpen(10, project & ".g", OpenMode.Random, , , 8)

        For l = 1 To 4
            x = r(l)
            y = s(l)

            If gp.GeneralGridMethod = 0 Then
                Heights_finder(x, y, ztopo, zdesign, 10)
            Else
                ' -5000 is the "no height" sentinel throughout. If GroundA finds none, Level3 is
                ' tried on the topo triangles, and a missing topo height forces the design height
                ' to missing too.
                ztopo = GroundA(x, y)
                If ztopo = -5000 Then ztopo = Level3(x, y, xt, yt, Zt, t1, t2, t3, 1)
                If ztopo = -5000 Then
                    zdesign = -5000
                Else
                    ' Counts how many of the four nodes of the grid cell holding the point have
                    ' e_w = 0. For example, cellx 2.4 and celly 7.9 check (2,7), (3,7), (3,8) and
                    ' (2,8). If three or more are zero, the design height is treated as missing.
                    cellx = (x - lx) / di
                    j = 0
                    celly = (y - ly) / dj
                    n = Int(cellx)
                    m = Int(celly)

                    If e_w(n, m) = 0 Then j = 1

                    n = n + 1

                    If e_w(n, m) = 0 Then j += 1

                    m = m + 1

                    If e_w(n, m) = 0 Then j += 1

                    n = n - 1

                    If e_w(n, m) = 0 Then j += 1

                    If j >= 3 Then
                        zdesign = -5000
                    Else
                        zdesign = Level3(x, y, xd, yd, Zd, d0, D2, D3, 1)
                    End If
                End If
            End If

            z(l) = ztopo
            If zdesign = -5000 Then aa(l) = -5000 Else aa(l) = zdesign + dH

            ' Labels stack upward from d above the corner, with i advancing by d1 after each one
            ' shown. Each label is centred on the corner by half its length times 0.7·d.
            i = s(l) + d

            ddh = zdesign - ztopo

            If Gintervals = 1 And ddh <> 0 And ztopo <> -5000 And zdesign <> -5000 Then
                alv = makestring(ddh)

                If ddh > 0 Then alv = "+" & alv

                If ddh > 0 Then
                    makegridtext(r(l) - Len(alv) / 2 * d * 0.7, CObj(i), alv, "LAYER" & lgseg, 5, LayerData(LayersName("GeneralEWdataPositive")))
                Else
                    makegridtext(r(l) - Len(alv) / 2 * d * 0.7, CObj(i), alv, "LAYER" & Ltextg, 8, LayerData(LayersName("GeneralEWdataNegative")))
                End If

                i = i + d1
            End If

            If Gtopo = 1 And ztopo <> -5000 Then
                alv = makestring((ztopo))
                If Tbarracks = 1 Then alv = "[" & alv & "]"
                makegridtext(r(l) - Len(alv) / 2 * d * 0.7, CObj(i), alv, "LAYER" & lg1, 3, LayerData(LayersName("GeneralEWdataTopo")))

                i = i + d1
            End If

            If Gdesign = 1 And ddh <> 0 And zdesign <> -5000 Then
                alv = makestring((zdesign))

                If Barracks = 1 Then alv = "[" & alv & "]"
                makegridtext(r(l) - Len(alv) / 2 * d * 0.7, CObj(i), alv, "LAYER" & lg2, 4, LayerData(LayersName("GeneralEWdataDesign")))
            End If

            Flong1 = False
        Next l
        FileClose(10)


        ' A corner missing either height counts as zero difference. It is then neither cut nor
        ' fill, so it keeps the four-corner average from being used.
        For l = 1 To 4
            If z(l) = -5000 Or aa(l) = -5000 Then
                z(l) = 0
                aa(l) = 0
            End If

            ddh = aa(l) - z(l)

            If ddh < 0 Then
                FLonga1 = FLonga1 + 1
                cutv = cutv + ddh
            End If

            If ddh > 0 Then
                FLonga2 = FLonga2 + 1
                fillv = fillv + ddh
            End If
        Next l

        ' The average is used only when all four corners are strictly cut or fill. For example,
        ' differences −1, −2, +3 and +1 give cutv −3 and fillv 4, so CutVol = 0.75·dz and FillVol
        ' = dz.
        If FLonga1 + FLonga2 = 4 Then
            If Ewgen.NewSystem.CheckState = CheckState.Checked Then
                ' Assigning into Integer rounds the fractional grid coordinate to the nearest node
                ' index.
                gy1 = (y1 - ly) / dj
                gy2 = (y2 - ly) / dj
                gx1 = (x1 - lx) / di
                gx2 = (x2 - lx) / di
                RectangleVolume2(gx1, gy1, gx2, gy2, CutVol, FillVol)
            Else
                CutVol = Math.Abs(dz * cutv / 4)
                FillVol = dz * fillv / 4
            End If
        Else

            gy1 = (y1 - ly) / dj
            gy2 = (y2 - ly) / dj
            gx1 = (x1 - lx) / di
            gx2 = (x2 - lx) / di

            ' When RectangleVolume2 succeeds but returns zero for both volumes, heights are
            ' sampled at unit steps from (x1,y1) to (x2,y2). Each positive or negative design−topo
            ' difference is added to FillVol or CutVol without dH.
            If RectangleVolume2(gx1, gy1, gx2, gy2, CutVol, FillVol) Then

                If CutVol = 0 And FillVol = 0 Then
                    For y = y1 To y2
                        For x = x1 To x2
                            ztopo = GroundA(x, y)
                            If ztopo = -5000 Then ztopo = Level3(x, y, xt, yt, Zt, t1, t2, t3, 1)
                            If ztopo = -5000 Then
                                zdesign = -5000
                            Else
                                zdesign = Level3(x, y, xd, yd, Zd, d0, D2, D3, 1)
                            End If
                            If ztopo <> -5000 And zdesign <> -5000 Then
                                If zdesign > ztopo Then FillVol = FillVol + zdesign - ztopo
                                If zdesign < ztopo Then CutVol = CutVol + ztopo - zdesign
                            End If
                        Next x
                    Next y
                End If


                ' Walks the column gx1 from gy1+1 to gy2. At the first node where e_w changes
                ' between zero and nonzero, it writes kw/100 half a d above that node and stops
                ' the walk.
                kw = e_w(gx1, gy1)

                For m = gy1 + 1 To gy2
                    ke = e_w(gx1, m)

                    If kw = 0 And ke <> 0 Then
                        x = lx + gx1 * di
                        y = ly + m * dj

                        kw = ke
                        ' If that node lies within 1 unit of a rectangle corner, the sub returns
                        ' at once. In that case the Cut/Fill text below is not written either.
                        If (dist(x, y, x1, y1) < 1.0#) Then Exit Sub
                        If (dist(x, y, x2, y1) < 1.0#) Then Exit Sub
                        If (dist(x, y, x2, y2) < 1.0#) Then Exit Sub
                        If (dist(x, y, x1, y2) < 1.0#) Then Exit Sub

                        alv = makestring(CObj(kw / 100))

                        If kw > 0 Then
                            alv = "+" & alv
                            makegridtext(x - Len(alv) / 2 * d * 0.7, CObj(y + 0.5 * d), alv, "LAYER" & lgseg, 5, LayerData(LayersName("GeneralEWdataPositive")), 2)
                        Else
                            makegridtext(x - Len(alv) / 2 * d * 0.7, CObj(y + 0.5 * d), alv, "LAYER" & Ltextg, 8, LayerData(LayersName("GeneralEWdataNegative")), 2)
                        End If
                        Exit For
                    End If

                    If kw <> 0 And ke = 0 Then

                        x = lx + gx1 * di
                        ' On a nonzero-to-zero change, the label goes on the previous node, the
                        ' last one whose value was nonzero.
                        y = ly + (m - 1) * dj

                        If (dist(x, y, x1, y1) < 1.0#) Then Exit Sub
                        If (dist(x, y, x2, y1) < 1.0#) Then Exit Sub
                        If (dist(x, y, x2, y2) < 1.0#) Then Exit Sub
                        If (dist(x, y, x1, y2) < 1.0#) Then Exit Sub

                        alv = makestring(CObj(kw / 100))

                        If kw > 0 Then
                            alv = "+" & alv
                            makegridtext(x - Len(alv) / 2 * d * 0.7, CObj(y + 0.5 * d), alv, "LAYER" & lgseg, 5, LayerData(LayersName("GeneralEWdataPositive")), 2)
                        Else
                            makegridtext(x - Len(alv) / 2 * d * 0.7, CObj(y + 0.5 * d), alv, "LAYER" & Ltextg, 8, LayerData(LayersName("GeneralEWdataNegative")), 2)
                        End If
                        Exit For
                    End If

                    kw = ke
                Next m

            End If
        End If

        If Volumes = 1 Then
            alv = "Cut: " & makestring(CutVol)
            Dim dz2 As Double

            ' Both volume lines share one x, computed from the "Cut:" string's length. The lines
            ' sit at the centre and 1.5·d below it.
            dz2 = (x2 + x1) / 2.0# - Len(alv) * d / 2 * 0.7
            makegridtext(dz2, (y2 + y1) / 2.0#, alv, "LAYER" & lgd, 2, LayerData(LayersName("GeneralEWdata")))
            alv = "Fill: " & makestring(FillVol)
            makegridtext(dz2, (y2 + y1) / 2.0# - d * 1.5, alv, "LAYER" & lgd, 2, LayerData(LayersName("GeneralEWdata")))
        End If

        Exit Sub

error_:
        ' On any error channel 10 is closed, and CutVol and FillVol keep whatever values they had
        ' reached.
        f = 0
        FileClose(10)
    End Sub


    ''' <summary>
    ''' Writes a POLYLINE header on layer l1 with colour 2, where group 66 = 1 says vertices follow.
    ''' It then writes one VERTEX per entry of points from index 1 to num, and ends the sequence
    ''' with SEQEND. It writes to channel 1, which the caller must already have open.
    ''' </summary>
    Sub makepolyline(ByRef num As Short, ByRef points() As pointT, ByRef l1 As String, ByRef l2 As String)
        PrintLine(1, "0")
        PrintLine(1, "POLYLINE")
        PrintLine(1, "8")
        PrintLine(1, l1)
        PrintLine(1, "66")
        PrintLine(1, "1")
        PrintLine(1, "62")
        PrintLine(1, 2)
        PrintLine(1, "70")
        PrintLine(1, "0")
        Dim i As Short
        For i = 1 To num
            PrintLine(1, "0")
            PrintLine(1, "VERTEX")
            PrintLine(1, "8")
            PrintLine(1, l1)
            PrintLine(1, "10")
            PrintLine(1, points(i).X)
            PrintLine(1, "20")
            PrintLine(1, points(i).Y)
            PrintLine(1, "70")
            PrintLine(1, "0")
        Next
        PrintLine(1, "0")
        PrintLine(1, "SEQEND")
    End Sub

    ''' <summary>
    ''' Writes one LINE entity on channel 1 from (x1,y1) to (x2,y2). The colour group 62 is written
    ''' only when color is nonzero, so the default 0 leaves the layer's colour in effect. Any write
    ''' error is swallowed and the sub returns normally.
    ''' </summary>
    Sub makeline(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object, ByVal Layer As String, Optional ByRef color As Short = 0)

        On Error GoTo L0

        PrintLine(1, "0")
        PrintLine(1, "LINE")
        PrintLine(1, "8")
        PrintLine(1, Layer)
        If color <> 0 Then
            PrintLine(1, "62")
            PrintLine(1, color)
        End If
        PrintLine(1, "10")
        PrintLine(1, x1)
        PrintLine(1, "20")
        PrintLine(1, y1)
        PrintLine(1, "11")
        PrintLine(1, x2)
        PrintLine(1, "21")
        PrintLine(1, y2)
        Exit Sub
L0:
        Dim i As Object
        i = 0
    End Sub
End Module

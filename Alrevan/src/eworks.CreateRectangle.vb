' Draws a rectangle outline on an earthworks layer, labels it with its number, and writes
' topographic height, design height and their difference at each of its four corners. It then
' finds cut and fill volumes for the rectangle. Corner heights come either from Heights_finder
' reading file channel 10 or from RoadLongt.Level3forPick on the two triangulations passed in.
' Volumes come from RectangleVolume when every corner has two distinct heights, and from
' ComputeEw2 otherwise. ComputeEw2 also overrides the result when the NewSystem box is checked.
Option Strict Off
Option Explicit On

Partial Module eworks

    Public Sub CreateRectangle(x1#, y1#, x2#, y2#, ByRef CutVol#, ByRef FillVol#, ByVal num As Short, ByRef Gintervals As Short, ByRef Gtopo As Short, ByRef Gdesign As Short, ByRef Volumes As Short, ByRef Tbarracks As Short, ByRef Barracks As Short, ByRef xt() As Double, ByRef yt() As Double, ByRef Zt() As Single, ByRef t1() As Integer, ByRef t2() As Integer, ByRef t3() As Integer, ByRef xd() As Double, ByRef yd() As Double, ByRef Zd() As Single, ByRef d0() As Integer, ByRef D2() As Integer, ByRef D3() As Integer)
        Dim Co As GeneralParameters.Parameters
        Dim tx, ty As Single
        Dim ht#, hz#
        Dim res, t, lol1
        Dim x(5), y(5), Htopo(5), Hdesign(5), Hdiff(5) As Double
        Dim DiffH#, PAx#, PAy#, xTxt#
        Dim B, ibo As Short
        Dim ts, LayerEW, LayerEW1, LayerEW2, LayerEW3, LayerEW4, LayerEW5 As String
        Dim df As Short
        Dim bo As Boolean
        Dim GridText(3000) As String
        Dim cutv#, fillv#

        On Error GoTo errorhandler
        GlobalParams.generalParam.readparameters(Co)

        LayerEW = Trim(Str(LayersName("GeneralEW")))
        LayerEW1 = Trim(Str(LayersName("GeneralEWdata")))
        LayerEW2 = Trim(Str(LayersName("GeneralEWdataTopo")))
        LayerEW3 = Trim(Str(LayersName("GeneralEWdataDesign")))
        LayerEW4 = Trim(Str(LayersName("GeneralEWdataPositive")))
        LayerEW5 = Trim(Str(LayersName("GeneralEWdataNegative")))
        makeline(x1, y1, x2, y1, "LAYER" & LayerEW)
        makeline(x1, y2, x1, y1, "LAYER" & LayerEW)
        makeline(x2, y2, x1, y2, "LAYER" & LayerEW)
        makeline(x2, y1, x2, y2, "LAYER" & LayerEW)
        bo = False

        ts = Trim(Str(num))
        ' The number is centred horizontally and placed 1.5 d above the centre. The Cut and Fill
        ' labels below then sit at the centre and 1.5 d under it.
        makegridtext((x2 + x1) / 2 - (Len(ts) * d / 2), (y2 + y1) / 2 + d * 1.5, ts, "LAYER" & LayerEW1, 2, GridText(LayersName("GeneralEWdata")))

        ' Corners are numbered 1 to 4 around the rectangle, and index 5 repeats corner 1 to close
        ' it. The loop reads only 1 to 4.
        x(1) = x1 : y(1) = y1 : x(2) = x2 : y(2) = y1
        x(3) = x2 : y(3) = y2 : x(4) = x1 : y(4) = y2 : x(5) = x1 : y(5) = y1

        'grid text starts:
        DiffH = PortVal(Ewgen.Controls("dH").Text)

        ' Channel 10 is closed first so reopening it cannot fail if it is still open.
        ' Heights_finder reads the heights through this channel.
        FileClose(10)
        FileOpen(10, project + ".g", OpenMode.Random, , , 8)

        For B = 1 To 4

            PAx = x(B) : PAy = y(B)

            If (Co.GeneralGridMethod = 0) Then
                Heights_finder(PAx, PAy, tx, ty, 10)
            Else

                tx = 0 : ty = 0

                tx = RoadLongt.Level3forPick(PAx, PAy, xt, yt, Zt, t1, t2, t3, False)
                ty = RoadLongt.Level3forPick(PAx, PAy, xd, yd, Zd, d0, D2, D3, False)

            End If

            ' df is never reset, so one corner with a missing height (-5000) or equal heights
            ' sends the whole rectangle to ComputeEw2.
            If tx = -5000 Or ty = -5000 Or tx = ty Then df = 1

            ' DiffH shifts only the stored design height; the label difference t uses raw ty. For
            ' tx=100, ty=102 and DiffH=0.5, the label reads +2 but the volume input is 2.5.
            Htopo(B) = tx : Hdesign(B) = ty + DiffH
            ' Labels stack upward from d above the corner, each one moving the next by d1.
            lol1 = y(B) + d
            t = ty - tx

            ' A difference label is written only when both heights exist and differ. Positive
            ' values get a "+" and go to the positive layer with colour 5; negative values go to
            ' colour 8.
            If Gintervals = 1 And t <> 0 Then
                If ty <> -5000 And tx <> -5000 Then
                    ts = makestring(t)
                    If t > 0 Then ts = "+" + ts

                    If t > 0 Then
                        makegridtext(x(B) - (Len(ts) / 2 * d * 0.7), lol1, ts, "LAYER" & LayerEW4, 5, GridText(LayersName("GeneralEWdataPositive")))
                    Else
                        makegridtext(x(B) - (Len(ts) / 2 * d * 0.7), lol1, ts, "LAYER" & LayerEW5, 8, GridText(LayersName("GeneralEWdataNegative")))
                    End If
                    lol1 = lol1 + d1
                End If
            End If

            If Gtopo = 1 And tx <> -5000 Then
                ts = makestring(tx)
                If Tbarracks = 1 Then ts = "[" + ts + "]"
                makegridtext(x(B) - (Len(ts) / 2 * d * 0.7), lol1, ts, "LAYER" & LayerEW2, 3, GridText(LayersName("GeneralEWdataTopo")))
                lol1 = lol1 + d1
            End If

            ' The design label is skipped when design equals topo, so it never repeats the topo
            ' value.
            If Gdesign = 1 And t <> 0 Then
                If ty <> -5000 And tx <> -5000 Then
                    ts = makestring(ty)
                    If Barracks = 1 Then ts = "[" + ts + "]"
                    makegridtext(x(B) - (Len(ts) / 2 * d * 0.7), lol1, ts, "LAYER" & LayerEW3, 4, GridText(LayersName("GeneralEWdataDesign")))
                End If
            End If
            bo = False
        Next
        FileClose(10)

        Dim v(4) As Single

        If df = 0 Then
            For B = 1 To 4
                t = Hdesign(B) - Htopo(B)
                Hdiff(B) = t
            Next
            ' v holds design minus topo, including DiffH, for each corner and feeds
            ' RectangleVolume.
            For B = 1 To 4
                v(B) = CSng(Hdesign(B) - Htopo(B))
                Hdiff(B) = t
            Next

            RectangleVolume(xst, yst, v, CutVol, FillVol)
        Else

            ' Both volumes are preset to -1000 before ComputeEw2 fills them.
            cutv = -1000 : fillv = -1000

            ComputeEw2(x1, y1, x2, y2, cutv, ht, fillv, hz)

            CutVol = cutv : FillVol = fillv
        End If

        ' When dosntload returns False and NewSystem is checked, ComputeEw2 replaces whichever
        ' volumes were found above.
        If dosntload("EwgenA") = False Then
            If Ewgen.NewSystem.CheckState = System.Windows.Forms.CheckState.Checked Then

                cutv = -1000 : fillv = -1000

                ComputeEw2(x1, y1, x2, y2, cutv, ht, fillv, hz)

                CutVol = cutv : FillVol = fillv

            End If
        End If


        If Volumes = 1 Then
            ts = "Cut: " + makestring(CutVol)
            ' xTxt comes from the length of the Cut text and is reused for Fill, so both lines
            ' start at the same x.
            xTxt = (x2 + x1) / 2 - (Len(ts) * d / 2 * 0.7)
            makegridtext(xTxt, (y2 + y1) / 2, ts, "LAYER" & LayerEW1, 2, GridText(LayersName("GeneralEWdata")))

            ts = "Fill: " + makestring(FillVol)
            makegridtext(xTxt, (y2 + y1) / 2 - d * 1.5, ts, "LAYER" & LayerEW1, 2, GridText(LayersName("GeneralEWdata")))

        End If


        Exit Sub

errorhandler:
        ' Any error, a subscript error too, ends the sub silently, and CutVol and FillVol keep
        ' whatever was last assigned.
        res = 0
    End Sub
End Module

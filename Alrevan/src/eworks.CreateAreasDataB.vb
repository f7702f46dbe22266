' Computes cut and fill volumes over a grid of cells laid across a closed boundary polygon, and
' draws the grid lines for it. createareasdataB reorders the polygon and resamples it into a dense
' border. It then walks strips of height yst upward from the lowest Y; for each strip,
' findbordersB gives the leftmost and rightmost border X. Cells of width xst are snapped to that
' range, and each cell's volumes come from CreateRectangle or CreateRectangleOld and are stored in
' volarea.Cut and volarea.Fill under a running cell number. makegridtext writes one DXF TEXT
' entity, and RectangleVolume splits a rectangle's volume into cut and fill from its corner
' heights.
Option Strict Off
Option Explicit On

Partial Module eworks

    '-------------ORIO---------------

    '-------------ORIO---------------
    Function createareasdataB(ByRef num As Short, ByRef points() As pointT, ByRef volarea As volareatype, ByRef Gintervals As Short, ByRef Gtopo As Short, ByRef Gdesign As Short, ByRef Volumes As Short, ByRef Tbarracks As Short, ByRef Barracks As Short) As Boolean

        Dim i As Object
        Dim Xmin, Xmax, Ymin, Ymax As Double
        Dim yline, xpos, xend As Double

        Dim piontos() As Double
        Dim borderles() As Double
        Dim cpintosx() As Double
        Dim cpintosy() As Double
        Dim pind(1) As Integer
        Dim paska(1) As Integer
        Dim pattra(1) As Integer
        Dim CurrentParam As GeneralParameters.Parameters
        Dim lx2, rx1, rx2, lx1, xx, yy As Double
        Dim rowcor() As Double
        Dim colcor() As Double
        Dim zcor() As Single
        Dim rowcortri() As Double
        Dim colcortri() As Double
        Dim zcortri() As Single
        Dim Tricortri(1) As Integer
        Dim Striangtri(1) As Integer
        Dim Sotrtri(1) As Integer
        Dim border As bordertype
        Dim puntosX() As Double
        Dim ivol As Single
        Dim gridcur As Short
        Dim ic As Short
        Dim layerName As String
        layerName = LayersName("GeneralEW")
        ' Fewer than three points cannot enclose an area, so the routine fails before volarea is
        ' touched.
        If num < 3 Then
            Return False
        End If
        ' Only points 1 to num-1 are copied and the ring is closed explicitly further down, so the
        ' caller's last point is never read.
        num = num - 1
        ' Errors jump to label 9, which resumes only for array errors raised while a cell is being
        ' stored; anything else ends in failure.
        On Error GoTo 9
        ReDim piontos(num)
        ReDim borderles(num)
        Dim j As Short
        For ic = 1 To num
            With points(ic)
                piontos(ic) = .X
                borderles(ic) = .Y
            End With
        Next ic
        j = 1
        Dim k As Short
        k = 1
        ' Ties keep the first index found; after the Y search, j holds the lowest-Y vertex and
        ' becomes the start of the reordered ring.
        For ic = 1 To num
            If piontos(ic) < piontos(j) Then j = ic
            If piontos(ic) > piontos(k) Then k = ic
        Next
        Xmin = piontos(j)
        Xmax = piontos(k)
        j = 1
        k = 1
        For ic = 1 To num
            If borderles(ic) < borderles(j) Then j = ic
            If borderles(ic) > borderles(k) Then k = ic
        Next
        Ymin = borderles(j)
        Ymax = borderles(k)
        ReDim cpintosx(num + 1)
        ReDim cpintosy(num + 1)
        ReDim GridTextArr(0)
        Dim prev, nex, stepdir, dx As Object
        ' Neighbour indices wrap at 0 and num+1. With 4 vertices and j = 1, prev is 4 and nex is
        ' 2; if vertex 2 lies further right than vertex 4, the walk goes 1,2,3,4, otherwise
        ' 1,4,3,2.
        prev = j - 1
        nex = j + 1
        If prev = 0 Then prev = num
        If nex = num + 1 Then nex = 1
        If piontos(nex) > piontos(prev) Then
            stepdir = 1
        Else
            stepdir = -1
        End If
        dx = j
        For ic = 1 To num
            cpintosx(ic) = piontos(dx)
            cpintosy(ic) = borderles(dx)
            dx = dx + stepdir
            If dx = num + 1 Then dx = 1
            If dx = 0 Then dx = num
        Next ic
        ' A copy of the first vertex closes the ring, so the edge loop below can read dx+1 on the
        ' last edge; cpintosx was sized num+1 for this.
        num = num + 1
        cpintosx(num) = cpintosx(1)
        cpintosy(num) = cpintosy(1)
        Dim cross As Double
        Dim noeimai, pressbutton, x As Object
        l = "LAYER" & layerName
        Dim pieces, d As Single
        Dim diaf, cpnum As Short
        volarea.num = 0
        volarea.Cut = Nothing
        volarea.Fill = Nothing
        ' Cut and Fill start with spare room and are later grown in steps of 30 as cells are
        ' added.
        volarea.Cut.Resize(30)
        volarea.Fill.Resize(30)
        'diavazame tis protes gres stous pinakes perioxes tou kanniv
        yline = Ymin + yst

        'kanei resemple ti grammi 
        For dx = 1 To num - 1
            ' Each edge contributes its start vertex plus Int(d) points from PointOnLine, where d
            ' is its length from dist. An edge of length 3.7 adds 4 points. The density matters
            ' because findbordersB only tests point Y values, so a long edge crossing a strip
            ' without a vertex would otherwise go unseen.
            border.num = border.num + 1
            ReDim Preserve border.points(border.num)
            border.points(border.num).X = cpintosx(dx)
            border.points(border.num).Y = cpintosy(dx)
            d = dist(cpintosx(dx), cpintosy(dx), cpintosx(dx + 1), cpintosy(dx + 1))
            For pieces = 1 To Int(d)
                border.num = border.num + 1
                ReDim Preserve border.points(border.num)
                PointOnLine(i, cpintosx(dx), cpintosy(dx), cpintosx(dx + 1), cpintosy(dx + 1), pieces, border.points(border.num).X, border.points(border.num).Y)
            Next pieces
        Next dx

        ' lx1/rx1 cover the band yline to yline+yst, and lx2/rx2 cover the band just below.
        findbordersB(lx1, rx1, yline, Xmin, Xmax, border)

        findbordersB(lx2, rx2, yline - yst, Xmin, Xmax, border)
        Dim srcpoints(1) As Double
        ' Grid method 1 loads two pairs of project files into coordinate and index arrays;
        ' otherwise those arrays stay empty but are still passed to the cell routines.
        GlobalParams.generalParam.readparameters(CurrentParam)
        If CurrentParam.GeneralGridMethod = 1 Then
            Dim GradientFile, Triangle As String
            GradientFile = project & ".cor"
            Triangle = project & ".tri"
            ReadFromFiles(rowcor, colcor, zcor, pind, paska, pattra, GradientFile, Triangle, 0, 0)
            Triangle = project & ".dor"
            GradientFile = project & ".dri"
            ReadFromFiles(rowcortri, colcortri, zcortri, Striangtri, Tricortri, Sotrtri, Triangle, GradientFile, 0, 0)
        End If
        ew.ProgressBar.Value = 0
        ew.ProgressBar.Visible = True
        ' Zero on both sides is the empty-band result from findbordersB, so the first row is then
        ' skipped.
        If lx1 <> 0 Or rx1 <> 0 Then
            ' Both ends snap down to multiples of xst. With xst = 10, lx1 = 23 and rx1 = 57, this
            ' gives xpos 20, xend 50, ivol 3, srcpoints 0..3 and cells starting at 20, 30, 40 and
            ' 50.
            xpos = Int(lx1 / xst) * xst
            xend = Int(rx1 / xst) * xst
            ivol = (xend - xpos) / xst
            ReDim srcpoints((ivol))
            gridcur = 0
            ' The first row adds about 2 to percent, split over its cells; Math.Max keeps the
            ' divisor at least 1.
            pressbutton = 2 / Math.Max(1, (xend - xpos) / xst)
            For xpos = xpos To xend Step xst
                percent = percent + pressbutton
                ew.ProgressBar.Value = CInt(percent)
                ' A held Escape sets the high bit, making the result negative; the run then
                ' aborts, keeping the cells already stored in volarea.
                If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                    Call printstatus("<Cancel>", (-1))
                    Return False
                End If
                ' A cell starting exactly at the right border would have no width, so the row
                ' stops there.
                If xpos = rx1 Then Exit For
                volarea.num = volarea.num + 1
                srcpoints(gridcur) = xpos
                xx = 0 : yy = 0

                ' CompGridBorByAccurate picks the routine that returns the cell's cut in xx and
                ' fill in yy.
                If CurrentParam.CompGridBorByAccurate = 1 Then
                    CreateRectangle(xpos, yline - yst, xpos + xst, yline, xx, yy, volarea.num, Gintervals, Gtopo, Gdesign, Volumes, Tbarracks, Barracks, rowcor, colcor, zcor, pind, paska, pattra, rowcortri, colcortri, zcortri, Striangtri, Tricortri, Sotrtri)
                Else
                    CreateRectangleOld(xpos, yline - yst, xpos + xst, yline, xx, yy, volarea.num, Gintervals, Gtopo, Gdesign, Volumes, Tbarracks, Barracks, rowcor, colcor, zcor, pind, paska, pattra, rowcortri, colcortri, zcortri, Striangtri, Tricortri, Sotrtri)
                End If

                gridcur = gridcur + 1
                ' noeimai = 1 marks the only window in which the handler grows Cut and Fill and
                ' resumes; it is cleared once both values are stored.
                noeimai = 1
                ' When num reaches the array length, both arrays are resized to num+30.
                If volarea.Cut.Length > volarea.num Then
                Else
                    volarea.Cut.Resize(volarea.num + 30)
                    volarea.Fill.Resize(volarea.num + 30)
                End If

                volarea.Cut(volarea.num) = xx
                volarea.Fill(volarea.num) = yy
                noeimai = 0
            Next xpos
            'xarakirizei oti imasta sto telos tis perioxis
            makeline(xpos, yline - yst, xpos, yline, "LAYER" & layerName, (0))
        End If


        ' xarakiriz
        pressbutton = 73 / ((Ymax - Ymin + yst) / yst)
        ' Each row adds 73 divided by the row count to percent; the loop leaves before a strip
        ' starting at Ymax.
        For yline = Ymin + yst To Ymax Step yst
            percent = percent + pressbutton
            ew.ProgressBar.Value = CInt(percent)
            If yline = Ymax Then Exit For
            findbordersB(lx1, rx1, yline, Xmin, Xmax, border)
            findbordersB(lx2, rx2, yline + yst, Xmin, Xmax, border)
            ' An empty band jumps to label 11, so that row draws nothing and srcpoints keeps the
            ' previous row's starts.
            If lx1 = 0 Then GoTo 11
            xpos = Int(lx1 / xst) * xst
            ' cross is rx1 rounded up to a multiple of xst, and the last cell starts at cross-xst.
            ' With xst = 10, rx1 = 57 gives a last cell at 50, while rx1 = 50 gives one at 40.
            If rx1 Mod xst = 0 Then
                cross = rx1
            Else
                cross = (Int(rx1 / xst) + 1) * xst
            End If
            ' puntosX spans the wider of this band and the next. A fraction under 0.5 is bumped up
            ' and larger ones are rounded by ReDim, so 3.2 and 3.7 both give bound 4.
            xend = Math.Max(rx1, rx2)
            ivol = (xend - xpos) / xst
            If ivol - Int(ivol) < 0.5 Then
                ivol = Int(ivol) + 1
            End If
            ReDim puntosX((ivol))
            ' srcpoints is grown with Preserve so it can hold this row's span while keeping the
            ' previous row's starts.
            If (xend - xpos) / xst > UBound(srcpoints) Then
                ReDim Preserve srcpoints((xend - xpos) / xst)
            End If
            gridcur = 0
            cpnum = 0
            For xpos = xpos To cross - xst Step xst
                If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                    Call printstatus("<Cancel>", (-1))
                    Return False
                End If
                If xpos = rx1 Then Exit For
                volarea.num = (volarea.num + 1)
                puntosX(gridcur) = xpos
                xx = 0 : yy = 0
                If CurrentParam.CompGridBorByAccurate = 1 Then
                    CreateRectangle(xpos, yline, xpos + xst, yline + yst, xx, yy, volarea.num, Gintervals, Gtopo, Gdesign, Volumes, Tbarracks, Barracks, rowcor, colcor, zcor, pind, paska, pattra, rowcortri, colcortri, zcortri, Striangtri, Tricortri, Sotrtri)
                Else
                    CreateRectangleOld(xpos, yline, xpos + xst, yline + yst, xx, yy, volarea.num, Gintervals, Gtopo, Gdesign, Volumes, Tbarracks, Barracks, rowcor, colcor, zcor, pind, paska, pattra, rowcortri, colcortri, zcortri, Striangtri, Tricortri, Sotrtri)
                End If
                gridcur = gridcur + 1
                noeimai = 1
                If volarea.Cut.Length > volarea.num Then
                Else
                    volarea.Cut.Resize(volarea.num + 30)
                    volarea.Fill.Resize(volarea.num + 30)
                End If

                volarea.Cut(volarea.num) = xx
                volarea.Fill(volarea.num) = yy
                noeimai = 0
            Next xpos
            ' The loop variable has already stepped past the last cell, so this vertical line
            ' closes that cell's right side.
            makeline(xpos, yline, xpos, yline + yst, "LAYER" & layerName, (0))

            ' The previous row's starts are matched in order against this row's, with zero entries
            ' skipped as empty slots. Each unmatched start gets a top segment of width xst at
            ' yline, and each match advances cpnum. puntosX is first padded with zeros to the same
            ' length.
            If UBound(srcpoints) > UBound(puntosX) Then
                ReDim Preserve puntosX((UBound(srcpoints)))
                For diaf = 0 To UBound(srcpoints)
                    If srcpoints((diaf)) = 0 Then Continue For
                    If srcpoints(diaf) <> puntosX(cpnum) Then
                        makeline(srcpoints((diaf)), yline, (srcpoints((diaf)) + xst), yline, "LAYER" & layerName, (0))
                    End If
                    If Not srcpoints((diaf)) <> puntosX((cpnum)) Then
                        cpnum = (cpnum + 1)
                    End If
                Next diaf
            End If
            ' This row's starts become the reference for the next row; Clone gives a separate
            ' array.
            ReDim srcpoints(UBound(puntosX))
            srcpoints = puntosX.Clone
            '----------------------------
11:     Next yline
        ' After the last row, each recorded start gets its top edge drawn at the final yline.
        For diaf = 0 To UBound(srcpoints)
            If srcpoints((diaf)) = 0 Then Continue For
            makeline((srcpoints((diaf))), yline, ((srcpoints((diaf))) + xst), yline, "LAYER" & layerName, (0))
        Next diaf

        Return True

9:      'handler <VE9>
        ' Error 9 or 91 inside the noeimai window grows both arrays by 30, and Resume retries the
        ' failing statement.
        Select Case Err.Number
            Case 9, 91                                     'den uparxei o pinakas

                Select Case noeimai
                    Case 1
                        ReDim Preserve volarea.Cut(volarea.num + 30)
                        ReDim Preserve volarea.Fill(volarea.num + 30)
                        Resume
                End Select

        End Select
        x = 0
        ' FileClose with no argument closes every file opened with FileOpen before failure is
        ' returned.
        FileClose()
        Return False
    End Function

    ''' <summary>
    ''' Returns the min and max X of border points whose Y lies in Yl..Yl+yst, bounds included; both
    ''' stay 0 when none fall there. lx1 starts at Xmax and rx1 at Xmin and are then narrowed, so
    ''' points at X 12, 30 and 18 give 12 and 30. Errors are swallowed, leaving whatever was set.
    ''' </summary>
    Public Sub findbordersB(ByRef lx1 As Double, ByRef rx1 As Double, ByRef Yl As Double, ByRef Xmin As Double, ByRef Xmax As Double, ByRef Border As bordertype)
        On Error GoTo 1
        Dim i, j, ints As Short
        Dim ptx() As Object
        lx1 = 0
        rx1 = 0
        ReDim ptx(Border.num)
        For i = 1 To Border.num
            If Border.points(i).Y >= Yl And Border.points(i).Y <= Yl + yst Then
                ints = ints + 1
                ptx(ints) = Border.points(i).X
            End If
        Next i
        'epelexe tis asmites grammes
        If ints = 0 Then Exit Sub
        lx1 = Xmax
        For j = 1 To ints
            If ptx(j) < lx1 Then lx1 = ptx(j)
        Next j
        rx1 = Xmin
        For j = 1 To ints
            If ptx(j) > rx1 Then rx1 = ptx(j)
        Next j

        Exit Sub
1:      'handler<VE5>
        Dim errsub5 As Integer
        errsub5 = Err.Number

    End Sub
    ''' <summary>
    ''' Writes one TEXT entity as DXF group-code/value pairs to file slot. An empty style becomes
    ''' ALREVANMAIN, and since style is ByRef, the caller's variable changes too. A color of 0 omits
    ''' group 62, so the text keeps its layer's color. Group 40 is written from d.
    ''' </summary>
    Public Sub makegridtext(ByVal X As Object, ByVal Y As Object, ByVal A As String, ByVal Layer As String, Optional ByVal slot As Short = 1, Optional ByRef style As String = "", Optional ByRef color As Short = 0)
        If style = "" Then style = "ALREVANMAIN"
        PrintLine(slot, "0")
        PrintLine(slot, "TEXT")
        PrintLine(slot, "8")
        PrintLine(slot, Layer)
        If color <> 0 Then
            PrintLine(slot, "62")
            PrintLine(slot, color)
        End If
        PrintLine(slot, "7")
        PrintLine(slot, style)
        PrintLine(slot, "10")
        PrintLine(slot, X)
        PrintLine(slot, "20")
        PrintLine(slot, Y)
        PrintLine(slot, "40")
        PrintLine(slot, d)
        PrintLine(slot, "1")
        PrintLine(slot, A)
    End Sub
    ''' <summary>
    ''' Corner heights run around the rectangle: h(1)-h(2) and h(4)-h(3) lie on edges of length A,
    ''' and h(1)-h(4) and h(2)-h(3) on edges of length B. Positive heights count as fill and
    ''' negative as cut, with cut returned as an absolute value.
    ''' </summary>
    Public Sub RectangleVolume(ByRef A As Single, ByRef B As Single, ByRef h() As Single, ByRef cut As Double, ByRef fill As Double)
        On Error GoTo 1
        Dim x, y As Single
        Dim Volume, temp1, uhi As Object
        Dim o As Single
        Dim j As Short
        Dim ppos As Short
        Dim pneg As Short
        Dim posi As Single
        Dim neg As Single
        Dim Zo As Single
        cut = 0 : fill = 0
        'T
        If h(1) * h(2) < 0 And h(3) * h(4) < 0 Then
            x = RoadLayout.inter(h(1), 0, h(2), A, 0)
            y = RoadLayout.inter(h(4), 0, h(3), A, 0)
            fill = (((h(1) + h(4))) * B * (((x + y))) / 8)
            x = A - x
            y = A - y
            cut = ((h(2) + h(3)) * B * ((x + y)) / 8)

            ' With h(1) negative, the part computed as fill came from negative heights, so both
            ' values pass through SWAP before being written back.
            If h(1) < 0 Then
                temp1 = fill : uhi = cut
                SWAP(temp1, uhi)
                cut = CDbl(uhi) : fill = CDbl(temp1)
            End If
            cut = Math.Abs(cut)
            Exit Sub
            'TELOS AL BET'
        ElseIf h(1) * h(4) < 0 And h(2) * h(3) < 0 Then
            x = RoadLayout.inter(h(1), 0, h(4), B, 0)
            y = RoadLayout.inter(h(2), 0, h(3), B, 0)
            fill = ((h(1) + h(2)) * A * ((x + y)) / 8)
            x = B - x
            y = B - y
            cut = ((h(4) + h(3)) * A * ((x + y)) / 8)
            If h(1) < 0 Then
                uhi = fill : temp1 = cut
                SWAP(uhi, temp1)
                cut = CDbl(temp1) : fill = CDbl(uhi)
            End If
            cut = Math.Abs(cut)
            Exit Sub
        ElseIf h(1) * h(2) < 0 And h(1) * h(4) < 0 Then
            Zo = h(1)
            j = 1
            x = RoadLayout.inter(h(1), 0, h(2), A, 0)
            y = RoadLayout.inter(h(1), 0, h(4), B, 0)
        ElseIf h(2) * h(1) < 0 And h(2) * h(3) < 0 Then
            Zo = h(2)
            j = 1
            x = RoadLayout.inter(h(2), 0, h(1), A, 0)
            y = RoadLayout.inter(h(2), 0, h(3), B, 0)
        ElseIf h(3) * h(2) < 0 And h(3) * h(4) < 0 Then
            Zo = h(3)
            j = 1
            x = RoadLayout.inter(h(3), 0, h(2), B, 0)
            y = RoadLayout.inter(h(3), 0, h(4), A, 0)
        ElseIf h(4) * h(3) < 0 And h(4) * h(1) < 0 Then
            Zo = h(4)
            j = 1
            x = RoadLayout.inter(h(4), 0, h(3), A, 0)
            y = RoadLayout.inter(h(4), 0, h(1), B, 0)
        End If
        If j Then
            ' The corner piece is a pyramid: base area x*y/2 times height Zo divided by 3 gives
            ' Zo*x*y/6, so Zo = 3, x = 2, y = 4 gives 4. cut adds its size to o, the absolute
            ' volume from the mean of all four corners.
            o = Math.Abs(((h(1) + h(2) + h(3) + h(4)) * A * B) / 4)
            fill = (Zo * x * y / 6)
            cut = o + Math.Abs(fill)
            If Zo < 0 Then
                temp1 = fill : uhi = cut
                SWAP(temp1, uhi)
                cut = CDbl(uhi) : fill = CDbl(temp1)
            End If
            cut = Math.Abs(cut)
            Exit Sub
            'gemato kai me ta dio
            'TELOS PERILIPTIKOU
        Else
            'oloklira ta idia IDIA(IG)
            For j = 1 To 4
                ' With no straddling edge, positive and negative corners are summed separately,
                ' and zero corners count for neither. Dividing and then multiplying by the count
                ' restores each sum, so heights 1,2,3,0 on a 10 by 10 cell give fill 150 and cut
                ' 0.
                If h(j) < 0 Then
                    pneg += 1
                    neg = neg + h(j)
                ElseIf h(j) > 0 Then
                    ppos += 1
                    posi = posi + h(j)
                End If
            Next j
            If pneg > 0 Then neg = neg / pneg
            If ppos > 0 Then posi = (posi / ppos)
            Volume = (A * B)
            cut = Math.Abs((Volume * neg * pneg) / 4)
            fill = ((Volume * posi * ppos) / 4)
            Exit Sub
        End If
        Exit Sub
1:      'handler<VE4>
        ' Errors are swallowed; cut and fill keep the values reached, which start at zero.
        Dim errsub4 As Integer
        errsub4 = Err.Number
    End Sub

End Module

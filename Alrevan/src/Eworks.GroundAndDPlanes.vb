' Reads ground heights from a node grid kept in an open random-access file and blends the four
' nodes around a point, totals cut and fill volumes over a rectangle of nodes, and turns vertex
' lists of break lines and planes into start-end sides. GroundA calls GroundB for each corner, and
' both share the grid origin lx, ly, spacing di, dj, base height lh and extents Nx, ny.
' RectangleVolume2 reads the module array e_w, which must be filled first. DPlanesLines fills
' plane.sideS before DPlanesSidesReport turns each side into a table row through tabladd, while
' TriangleLine writes one fixed-column row to an output file.
Partial Module eworks

#Region "GridFuns"
    Public lastDirect As String
    Public lastFileName As String
    Dim d, d1, xst, yst As Single
    ''' <summary>
    ''' e_w holds one signed value per node (i, j); RectangleVolume2 counts negatives as cut and
    ''' positives as fill and divides its totals by 100.
    ''' </summary>
    Dim e_w(,) As Integer, l As String
    Dim yesA(,) As Boolean
    Dim GridTextArr() As String

    ''' <summary>
    ''' Returns the height at (X, Y), or -5000 when any of the four surrounding nodes reads as
    ''' missing or an error occurs. Int floors, so posX = 2.5 gives cell 2 with corner columns 2 and
    ''' 3, while a point left of lx gives cell -1, which GroundB rejects.
    ''' </summary>
    Function GroundA(ByRef X As Double, ByRef Y As Double) As Single
        On Error GoTo Endsub
        Dim g, f, f2 As Single 'Z (probe)
        Dim ng, nf, nf2, nga As Integer
        Dim cellX, cellY As Integer
        Dim posX, posY As Double
        Dim errResult As Object

        GroundA = -5000
        posX = (X - lx) / di
        posY = (Y - ly) / dj
        cellX = Int(posX)
        cellY = Int(posY)

        nga = GroundB(cellX, cellY)
        If nga = 0 Then Exit Function
        nf = GroundB(cellX + 1, cellY)
        If nf = 0 Then Exit Function
        nf2 = GroundB(cellX, cellY + 1)
        If nf2 = 0 Then Exit Function
        ng = GroundB(cellX + 1, cellY + 1)
        If ng = 0 Then Exit Function
        ' Blend along X on row cellY and on row cellY + 1, then blend those two results along Y at
        ' posY; grid values are scaled by 100, hence g / 100 before adding lh.
        f = inter(cellX, nga, cellX + 1, nf, posX)
        f2 = inter(cellX, nf2, cellX + 1, ng, posX)
        g = inter(cellY, f, cellY + 1, f2, posY)

        GroundA = g / 100 + lh

        Exit Function
Endsub:
        errResult = 0
    End Function

    ''' <summary>
    ''' Reads node (i, j) from file number 10, which must already be open with two_longs records.
    ''' Records are 1-based and row-major with Nx + 1 per row, so with Nx = 9 node (2, 3) is record
    ''' 3 * 10 + 2 + 1 = 33.
    ''' </summary>
    Function GroundB(ByRef i As Integer, ByRef j As Integer) As Integer
        Dim ginf As two_longs
        On Error GoTo Endsub
        Dim errResult As Object
        Dim k As Integer
        Dim sss As Integer

        ' Zero is the no-data result for out-of-range nodes, the -25100 marker and read errors, so
        ' a stored zero also reads as missing to GroundA.
        If i < 0 Or i > Nx Or j < 0 Or j > ny Then Exit Function
        sss = j * (Nx + 1) + i + 1
        FileGet(10, ginf, sss)
        k = ginf.first_number
        If k = -25100 Then Exit Function

        GroundB = k

        Exit Function
Endsub:
        errResult = 0
    End Function

    ''' <summary>
    ''' Totals cut and fill over nodes i1..i2, j1..j2 with trapezoid weights: inner nodes count
    ''' fully, border nodes half and the four corners a quarter. A negative start index or any
    ''' error, such as an index past e_w, returns False; the outputs are written only at the end, so
    ''' such a failure leaves them unchanged.
    ''' </summary>
    Function RectangleVolume2(ByRef i1 As Integer, ByRef j1 As Integer, ByRef i2 As Integer, ByRef j2 As Integer, ByRef CutVol As Double, ByRef FillVol As Double) As Boolean
        ' These locals shadow the module field d1; d1 gathers cut magnitudes and d2 fill.
        Dim d1, d2 As Double
        On Error GoTo Endsub
        If j1 < 0 Or i1 < 0 Then Exit Function
        Dim errResult As Object
        Dim j As Integer, i As Integer

        ' Border nodes on columns i1 and i2, corners excluded; the next loop takes rows j1 and j2.
        For j = j1 + 1 To j2 - 1
            If e_w(i1, j) < 0 Then
                d1 -= e_w(i1, j)
            ElseIf e_w(i1, j) > 0 Then
                d2 += e_w(i1, j)
            End If

            If e_w(i2, j) < 0 Then
                d1 -= e_w(i2, j)
            ElseIf e_w(i2, j) > 0 Then
                d2 += e_w(i2, j)
            End If
        Next

        For i = i1 + 1 To i2 - 1
            If e_w(i, j1) < 0 Then
                d1 -= e_w(i, j1)
            ElseIf e_w(i, j1) > 0 Then
                d2 += e_w(i, j1)
            End If
            If e_w(i, j2) < 0 Then
                d1 -= e_w(i, j2)
            ElseIf e_w(i, j2) > 0 Then
                d2 += e_w(i, j2)
            End If
        Next
        ' Halving here, before corners and interior are added, gives the border nodes their half
        ' weight; moving it later would halve those too.
        d2 = d2 / 2.0#
        d1 = d1 / 2.0#
        If e_w(i1, j1) < 0 Then
            d1 -= e_w(i1, j1) / 4.0#
        ElseIf e_w(i1, j1) > 0 Then
            d2 += e_w(i1, j1) / 4.0#
        End If

        If e_w(i1, j2) < 0 Then
            d1 -= e_w(i1, j2) / 4.0#
        ElseIf e_w(i1, j2) > 0 Then
            d2 += e_w(i1, j2) / 4.0#
        End If

        If e_w(i2, j1) < 0 Then
            d1 -= e_w(i2, j1) / 4.0#
        ElseIf e_w(i2, j1) > 0 Then
            d2 += e_w(i2, j1) / 4.0#
        End If

        If e_w(i2, j2) < 0 Then
            d1 -= e_w(i2, j2) / 4.0#
        ElseIf e_w(i2, j2) > 0 Then
            d2 += e_w(i2, j2) / 4.0#
        End If

        For j = j1 + 1 To j2 - 1
            For i = i1 + 1 To i2 - 1
                If e_w(i, j) < 0 Then
                    d1 -= e_w(i, j)
                ElseIf e_w(i, j) > 0 Then
                    d2 += e_w(i, j)
                End If
            Next
        Next

        ' Example: a 2 by 2 cell square with every e_w at 100 gives corners 4 × 25, borders 4 × 50
        ' and the centre 100, so d2 = 400 and FillVol = 4 × di × dj, its area times a height of 1.
        CutVol = di * dj * d1 / 100
        FillVol = di * dj * d2 / 100
        RectangleVolume2 = True
        Exit Function

Endsub:
        errResult = 0
        If Err.Number = 9 Then
        End If
    End Function
#End Region

    ''' <summary>
    ''' Writes one table row to file out3: A in the first column, then B through g in columns 14
    ''' characters apart starting at x. Print leaves the cursor on the line, so the three Print
    ''' calls and the closing PrintLine make a single line.
    ''' </summary>
    Public Sub TriangleLine(ByRef out3 As Short, ByRef A As String, ByRef B As Object, ByRef c As Object, ByRef d As Object, ByRef e As Object, ByRef f As Object, ByRef g As Object, points As String)
        Dim ppp As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(ppp)
        Dim x As Short
        ' lang 1 starts the numeric columns at 11 and adds the points column closed at position
        ' 115; other languages start at 31 without it.
        If ppp.lang = 1 Then
            x = 11
        Else
            x = 31
        End If
        ' TrianglPresicion chooses makeC formatting over makestring(…, False) for every numeric
        ' column.
        If ppp.TrianglPresicion Then
            Print(out3, "|" & A, TAB(x), "|" & makeC(B), TAB(x + 14), "|")
            Print(out3, makeC(c), TAB(x + 28), "|" & makeC(d))
            Print(out3, TAB(x + 42), "|" & makeC(e), TAB(x + 56), "|")
            If ppp.lang = 1 Then
                PrintLine(out3, makeC(f), TAB(x + 70), "|" & makeC(g), TAB(x + 84), "| " & points, TAB(115), "|")
            Else
                PrintLine(out3, makeC(f), TAB(x + 70), "|" & makeC(g), TAB(x + 84), "|")
            End If
        Else
            Print(out3, "|" & A, TAB(x), "|" & makestring(B, False), TAB(x + 14), "|")
            Print(out3, makestring(c, False), TAB(x + 28), "|" & makestring(d, False))
            Print(out3, TAB(x + 42), "|" & makestring(e, False), TAB(x + 56), "|")
            If ppp.lang = 1 Then
                PrintLine(out3, makestring(f, False), TAB(x + 70), "|" & makestring(g, False), TAB(x + 84), "| " & points, TAB(115), "|")
            Else
                PrintLine(out3, makestring(f, False), TAB(x + 70), "|" & makestring(g, False), TAB(x + 84), "|")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds Bsides from scratch: n vertices give n - 1 sides stored from index 1, so element 0
    ''' is unused and nums holds the count. Each side's Length and direction are passed to
    ''' DistanceAz with its end points in angleunits. On an error the sides built so far are kept.
    ''' </summary>
    Public Sub DBreakLinesGeom(ByRef bline As breakline_type, ByRef Bsides() As PlaneSide_type, ByRef nums As Short)
        On Error GoTo endsub
        Dim j As Short
        nums = 0
        Bsides = Nothing
        If bline.numberofcoor > 1 Then
            For j = 1 To bline.numberofcoor - 1
                nums = nums + 1
                ReDim Preserve Bsides(nums)
                Bsides(nums).StartP.X = bline.Coorx(j)
                Bsides(nums).StartP.Y = bline.Coory(j)
                Bsides(nums).StartP.Name = bline.CoorName(j)

                Bsides(nums).EndP.X = bline.Coorx(j + 1)
                Bsides(nums).EndP.Y = bline.Coory(j + 1)
                Bsides(nums).EndP.Name = bline.CoorName(j + 1)

                DistanceAz(Nothing, angleunits, Bsides(nums).StartP.X, Bsides(nums).StartP.Y, Bsides(nums).EndP.X, Bsides(nums).EndP.Y, Bsides(nums).Length, Bsides(nums).direction, True)
            Next
        End If
        Exit Sub
endsub:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Unlike DBreakLinesGeom, NumSides is not reset, so the sides are appended after any already
    ''' in plane.sideS and a second call adds them again.
    ''' </summary>
    Public Sub DPlanesLines(ByRef plane As dplanes_type)
        On Error GoTo endsub
        Dim j As Short
        If plane.numberofcoor > 1 Then
            For j = 1 To plane.numberofcoor - 1
                plane.NumSides = plane.NumSides + 1
                ReDim Preserve plane.sideS(plane.NumSides)
                plane.sideS(plane.NumSides).StartP.X = plane.Coorx(j)
                plane.sideS(plane.NumSides).StartP.Y = plane.Coory(j)
                plane.sideS(plane.NumSides).StartP.Name = plane.CoorName(j)

                plane.sideS(plane.NumSides).EndP.X = plane.Coorx(j + 1)
                plane.sideS(plane.NumSides).EndP.Y = plane.Coory(j + 1)
                plane.sideS(plane.NumSides).EndP.Name = plane.CoorName(j + 1)

                DistanceAz(Nothing, angleunits, plane.sideS(plane.NumSides).StartP.X, plane.sideS(plane.NumSides).StartP.Y, plane.sideS(plane.NumSides).EndP.X, plane.sideS(plane.NumSides).EndP.Y, plane.sideS(plane.NumSides).Length, plane.sideS(plane.NumSides).direction, True)

            Next
        End If
        Exit Sub
endsub:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Builds the sides table through tabladd with English headers for lang 0 and Hebrew for lang
    ''' 1; any other lang adds only the two blank lines.
    ''' </summary>
    Public Sub DPlanesSidesReport(ByRef dplane As dplanes_type, ByRef lang As Short)
        On Error GoTo endsub
        Dim i As Object
        Dim unitstopographic, unitstopographic1 As String
        Dim il As String = " "
        Dim l As String


        tabladd(il)
        tabladd(il)
        Select Case lang
            Case 0
                unitstopographic = "|               |                   |                 |                  |"
                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)
                l = "|    Line No.   |      From - To    |    Direction    |   Distance (m)   |"
                tabladd(l)
                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)
                For i = 1 To dplane.NumSides
                    ' Mid overwrites the copy in place without changing its 74-character length,
                    ' writing the number at 3, the names at 20, the direction at 40 and the length
                    ' at 58; text longer than its gap runs over the next | and is cut at the end
                    ' of the line.
                    unitstopographic1 = unitstopographic
                    Mid(unitstopographic1, 3) = i
                    Mid(unitstopographic1, 20) = dplane.sideS(i).StartP.Name & " - " & dplane.sideS(i).EndP.Name
                    Mid(unitstopographic1, 40) = dplane.sideS(i).direction
                    Mid(unitstopographic1, 58) = makestring(dplane.sideS(i).Length, False)
                    tabladd(unitstopographic1)
                Next

                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)
                tabladd(il)
                tabladd(il)
            Case 1
                unitstopographic = "|               |                   |                 |                  |"
                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)
                l = "|    מס. קו     |   מנק. - עד נק.   |    כיוון        |   מרחק (מ')      |"
                tabladd(l)
                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)
                ' Same row layout as the English branch; only the header text differs.
                For i = 1 To dplane.NumSides
                    unitstopographic1 = unitstopographic
                    Mid(unitstopographic1, 3) = i
                    Mid(unitstopographic1, 20) = dplane.sideS(i).StartP.Name & " - " & dplane.sideS(i).EndP.Name
                    Mid(unitstopographic1, 40) = dplane.sideS(i).direction
                    Mid(unitstopographic1, 58) = makestring(dplane.sideS(i).Length, False)
                    tabladd(unitstopographic1)
                Next
                l = "+---------------+-------------------+-----------------+------------------+"
                tabladd(l)

                tabladd(il)
                tabladd(il)
        End Select
        Exit Sub
endsub:
        Err.Clear()
    End Sub
End Module

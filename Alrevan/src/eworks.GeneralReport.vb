' Builds a cut-and-fill volume report as fixed-width text rows appended to tabl, starting at the
' current tablc. A language-specific template file supplies the rows, and values are overlaid into
' them at fixed columns with Mid. With Fullgrid checked, computegrid fills volarea, and each
' cell's cut and fill is listed in blocks of 20, with subtotals per 10 cells and overall totals.
' Without it, only the border totals from cutfill are written. Step cut, step fill and dH from the
' form adjust or annotate the totals. Index errors are handled by growing arrays and retrying.
Partial Module eworks

    Sub general_report()
        'שרטוט טבלת נפח
        On Error GoTo vw_err

        Dim i
        Dim y(3000) As Double

        Dim stg
        Dim ctg
        Dim vt(5) As Double
        Dim pl
        Dim j
        Dim m As Double
        Dim p As Short
        Dim u As Short

        Dim f

        Dim vol(5) As Double

        Dim st(46) As String
        Dim ss As Short
        Dim vv As Short
        Dim strr As String

        Dim allp() As Double
        Dim allc() As Double
        Dim imax As Short
        Dim jmax As Short
        Dim jm As Short
        Dim sousx As Short
        Dim asousi() As Double
        Dim alevel() As Single
        Dim area As Double
        Dim prrr As GeneralParameters.Parameters
        ' allsum is sized by gbnum and row 1 is always written, so gbnum must be at least 1.
        If gbnum = 0 Then
            gbnum = 1
        End If

        Dim Vy#
        Dim allsum(gbnum, 5) As Double
        ' The report is appended after existing rows, so every row position below is measured from
        ' this starting index.
        Dim firstrow As Short = tablc
        Dim funmode As Short
        Dim apl() As Double
        Dim g
        Dim rmax(,) As Short
        Dim rmin As Short

        Dim h
        Dim fl() As Single
        Dim uy# = ROADS.PortVal(Ewgen.Controls("dH").Text)
        Dim stepcut As Single = ROADS.PortVal(Ewgen.Controls("stcut").Text)
        Dim stepfill As Single = ROADS.PortVal(Ewgen.Controls("stfill").Text)

        ' A value of zero clears its box on the form, and the matching report fields are blanked
        ' further down.
        If uy# = 0 Then Ewgen.Controls("dH").Text = ""
        If stepcut = 0 Then Ewgen.Controls("stcut").Text = ""
        If stepfill = 0 Then Ewgen.Controls("stfill").Text = ""

        generalParam.readparameters(prrr)
        rx = lx + Nx * di
        ry = ly + ny * dj

        ' lang 1 and lang 3 pick their own templates, and every other value falls back to
        ' ewgrid.prt; the layout offsets below assume the chosen template's line order.
        If prrr.lang = 1 Then
            FileClose(2)
            FileOpen(2, AppPath & "\hwgrid.prt", OpenMode.Input)
        Else
            If prrr.lang = 3 Then
                FileClose(2)
                FileOpen(2, AppPath & "\spwgrid.prt", OpenMode.Input)
            Else
                FileClose(2)
                FileOpen(2, AppPath & "\ewgrid.prt", OpenMode.Input)
            End If
        End If

        ' Template lines are stored from st(1) and st(0) stays unused; st holds at most 46 lines.
        j = 0
        While Not EOF(2)
            j = j + 1
            st(j) = LineInput(2)
        End While
        FileClose(2)

        If CObj(Ewgen.Controls("Fullgrid")).CheckState = 1 Then
            ' The table is enlarged first to leave room for the rows of every cell; it is trimmed
            ' to tablc+1 at the end.
            Extensions.Resize(tabl, 10000)
            If computegrid() Then
                Cursor.Current = Cursors.WaitCursor
                'כותרת
                For j = 1 To 3
                    tablc += 1
                    tabl(tablc) = st(j)
                Next
                tablc += 1
                tabl(tablc) = st(4)
                ' One 16-line block (st(5) to st(20)) is added per 20 cells, rounded up; for
                ' example, 25 cells give 2 blocks.
                m = Int(volarea.num / 20)
                If volarea.num / 20 <> Int(volarea.num / 20) Then
                    m += 1
                End If
                For i = 1 To m
                    'תוספת קווים
                    For j = 5 To 20
                        tablc += 1
                        tabl(tablc) = st(j)
                    Next
                Next
                For j = 21 To 24
                    tablc += 1
                    tabl(tablc) = st(j)
                Next
                ' One st(24) row is added for each group of 10 cells after the first, rounded up;
                ' 25 cells give 3 groups and so 2 extra rows.
                m = Int(volarea.num / 10) - 1
                If volarea.num / 10 <> Int(volarea.num / 10) Then
                    m += 1
                End If
                For i = 1 To m
                    tablc += 1
                    tabl(tablc) = st(24)
                Next
                For j = 25 To 28
                    tablc += 1
                    tabl(tablc) = st(j)
                Next
                ' f marks the row after which step columns are blanked when both steps are zero.
                f = tablc + 2

                For j = 29 To 39
                    tablc += 1
                    tabl(tablc) = st(j)
                Next
                ' With no step values, the step columns (51-72) in the totals rows and the step
                ' labels in the last two rows before the final row are blanked, and the final row
                ' gets a 20-dash rule.
                If stepcut = 0 And stepfill = 0 Then
                    For j = f + 1 To tablc - 3
                        Mid(tabl(j), 51, 22) = Space(22)
                    Next
                    For j = tablc - 2 To tablc - 1
                        Mid(tabl(j), 28, 37) = Space(37)
                    Next
                    Mid(tabl(tablc), 10, 20) = New String("-"c, 20)
                End If
                If uy# = 0 Then Mid(tabl(tablc - 2), 2, 22) = Space(22)
                u = firstrow
                ' The Hebrew template gets the two step counts with a separate '*' between them;
                ' the other layouts get one 'X by Y' string.
                If prrr.lang = 1 Then
                    Mid(tabl(u + 2), 40, 8) = Ewgen.Controls("Xsteps").Text
                    Mid(tabl(u + 2), 47, 2) = "*"
                    Mid(tabl(u + 2), 50, 8) = Ewgen.Controls("Ysteps").Text
                Else
                    Mid(tabl(u + 2), 40, 20) = Ewgen.Controls("Xsteps").Text & " X " & Ewgen.Controls("Ysteps").Text
                End If

                u = firstrow + 4
                sousx = 0
                ' Data rows begin 8 rows below the report start, after the header and the
                ' grid-size row.
                u = u + 4
                Erase asousi
                Erase apl
                sousx = 1
                ss = 4
                vv = 0
                ' The group sums are indexed from 1, one slot per 10 cells; if the rounding leaves
                ' them short, funmode=2 lets the error handler extend them.
                ReDim asousi(CInt(volarea.num / 10) + 1)
                ReDim apl(CInt(volarea.num / 10) + 1)
                ' Each cell fills one row: its number at column ss, then cut and fill. ss is 4 for
                ' the left column and 31 for the right one, and vv counts rows used in the current
                ' column (1-10).
                For i = 1 To volarea.num
                    vv = vv + 1
                    Mid(tabl(u + vv - 1), ss, 4) = Trim(Str(i))
                    Mid(tabl(u + vv - 1), ss + 5, 9) = makestring(volarea.cut(i), False)
                    Mid(tabl(u + vv - 1), ss + 15, 9) = makestring(volarea.Fill(i), False)

                    ' funmode is 2 only around these two sums, so an index error here takes the
                    ' grow-and-retry path in the handler.
                    funmode = 2
                    asousi(sousx) = asousi(sousx) + volarea.cut(i)
                    apl(sousx) = apl(sousx) + volarea.Fill(i)
                    funmode = 0
                    ' After 10 cells, the group subtotal goes on the 12th row of the column
                    ' (u+11). Output then moves to the right column, or, after the right column,
                    ' to the next 16-row block. sousx is not advanced after the last cell, so it
                    ' ends as the group count.
                    If vv = 10 Then
                        Mid(tabl(u + 11), ss + 5, 9) = makestring(asousi(sousx), False)
                        Mid(tabl(u + 11), ss + 15, 9) = makestring(apl(sousx), False)
                        If i <> volarea.num Then
                            sousx = sousx + 1
                        End If
                        vv = 0
                        If ss = 4 Then
                            ss = 31
                        Else
                            ss = 4
                            u = u + 16
                        End If
                    End If
                Next i
                ' If the last cell closed a right column, u has already moved to an unused block
                ' and is moved back.
                If vv = 0 And ss = 4 Then u = u - 16
                ' A partial last group gets its subtotal, and the index field of its unused rows
                ' is blanked; for example, 25 cells leave rows 6-10 of the left column blank in
                ' the second block.
                If vv > 0 Then
                    Mid(tabl(u + 11), ss + 5, 9) = makestring(asousi(sousx), False)
                    Mid(tabl(u + 11), ss + 15, 9) = makestring(apl(sousx), False)
                End If
                If vv > 0 Then
                    For j = vv + 1 To 10
                        Mid(tabl(u + j - 1), ss, 3) = "   "
                    Next
                End If
                ' If the data stopped in a left column (partial or exactly full), the whole right
                ' column of that block has its index field blanked.
                If vv <> 0 And ss = 4 Or vv = 0 And ss = 31 Then
                    ss = 31
                    For j = 1 To 10
                        Mid(tabl(u + j - 1), ss, 3) = "    "
                    Next
                End If
                ' u moves past the last data block to the group-summary rows.
                u = u + 16

                area = 0
                Vy# = 0
                ' One row per group shows its cell range, for example '1-10', '11-20', '21-25' for
                ' 25 cells; the last range ends at the cell count. area and Vy# collect the cut
                ' and fill totals.
                For i = 1 To sousx
                    strr = Str(i * 10)
                    If i = sousx Then strr = Str(volarea.num)
                    Mid(tabl(u + i - 1), 4, 9) = Trim(Str(i * 10 - 9)) & "-" & Trim(strr)
                    Mid(tabl(u + i - 1), 14, 11) = makestring(asousi(i), False)
                    Mid(tabl(u + i - 1), 26, 11) = makestring(apl(i), False)
                    area = area + asousi(i)
                    Vy# = Vy# + apl(i)
                Next i
                h = sousx
                ' The grand totals go one row below the last group row.
                Mid(tabl(u + h + 1), 14, 11) = makestring(area, False)
                Mid(tabl(u + h + 1), 26, 11) = makestring(Vy#, False)
                Array.Clear(vt, 0, vt.Length)
                ReDim allp(ewborders.Num)
                ReDim allc(ewborders.Num)
                For j = 1 To ewborders.Num
                    allp(j) = ewborders.points(j).x
                    allc(j) = ewborders.points(j).y
                Next
                ReDim alevel(ewborders.Num)
                ' rangeR and cutfill work on the border polygon; cutfill returns values into vt(0)
                ' to vt(3), and only vt(2) and vt(3) are carried into allsum.
                rangeR(allp, allc, alevel, ewborders.Num, rmax, imax, jmax, rmin, jm)
                cutfill(rmax, imax, jmax, rmin, jm, vt(0), vt(1), vt(2), vt(3), uy#, 0)
                ReDim fl(ewborders.Num)
                compute_gen(ewborders.Num, allp, allc, fl, vt(4), vt(5), y, stg, ctg, pl, 0, 0)
                vt(4) = Math.Abs(vt(4) / 2)
                g = 1
                allsum(g, 0) = area
                allsum(g, 1) = Vy#
                For j = 2 To 3
                    allsum(g, j) = vt(j)
                Next
                ' Together these move u by sousx+10 to the totals row of the template.
                u = u + 7
                u = u + sousx - 3
                Array.Clear(vt, 0, vt.Length)
                u = u + 6
                g = 1
                p = 7
                ' Step volumes are step times the value in columns 2 and 3. Cut is reduced by the
                ' step-cut product and fill is increased by the step-fill product; cut is floored
                ' at zero. For example, stepcut 0.5 with allsum(1,2)=100 removes 50 from cut.
                allsum(g, 4) = stepcut * allsum(g, 2)
                allsum(g, 5) = stepfill * allsum(g, 3)
                allsum(g, 0) = allsum(g, 0) - allsum(g, 4)
                allsum(g, 1) = allsum(g, 1) + allsum(g, 5)
                If allsum(g, 0) < 0 Then allsum(g, 0) = 0
                If allsum(1, 0) < 0 Then allsum(g, 1) = 0
                ' Columns 0-3 are written 11 characters apart starting at column 7; the two step
                ' columns follow only when a step is set.
                For j = 0 To 3
                    vt(j) = vt(j) + allsum(g, j)
                    Mid(tabl(u + g - 1), p, 11) = makestring(allsum(g, j))
                    p = p + 11
                Next
                If stepcut > 0 Or stepfill > 0 Then
                    For i = 4 To 5
                        vt(i) = vt(i) + allsum(g, i)
                        Mid(tabl(u + g - 1), p, 11) = makestring(allsum(g, i))
                        p = p + 11
                    Next
                End If
                If stepcut > 0 Or stepfill > 0 Then
                    Mid(tabl(u + 2 + gbnum), 40, 10) = makestring(stepcut)
                    Mid(tabl(u + 2 + gbnum), 62, 10) = makestring(stepfill)
                End If
                ' The ratio is cut divided by fill; zero fill shows a text message instead of
                ' dividing.
                If vt(1) = 0 Then
                    If prrr.lang = 1 Then
                        strr = "אין מילוי"
                    Else
                        strr = "No Fill"
                    End If
                Else
                    strr = makestring(vt(0) / vt(1), False)
                End If
                If prrr.lang = 1 Then
                    Mid(tabl(u + gbnum + 2), 19, 12) = strr
                Else
                    Mid(tabl(u + gbnum + 2), 18, 12) = strr
                End If
                If uy# <> 0 Then
                    If prrr.lang = 1 Then
                        Mid(tabl(u + 1 + gbnum), 23, 12) = makestring(uy#, False)
                    Else
                        Mid(tabl(u + 1 + gbnum), 7, 12) = makestring(uy#, False)
                    End If
                End If
                Cursor.Current = Cursors.Default
            End If
        Else
            buildborderspolyline()
            Cursor.Current = Cursors.WaitCursor
            For j = 1 To 3
                tablc += 1
                tabl(tablc) = st(j)
            Next
            Mid(tabl(firstrow + 2), 22, 20) = Space(20)
            f = tablc
            For j = 31 To 39
                tablc += 1
                tabl(tablc) = st(j)
            Next
            If stepcut = 0 And stepfill = 0 Then
                For j = f + 1 To tablc - 3
                    Mid(tabl(j), 51, 22) = Space(22)
                Next
                For j = tablc - 2 To tablc - 1
                    Mid(tabl(j), 28, 37) = Space(37)
                Next
                Mid(tabl(tablc), 10, 20) = New String("-"c, 20)
            End If
            If uy# = 0 Then Mid(tabl(tablc - 2), 2, 22) = Space(22)
            u = firstrow

            ' This single pass applies the same step adjustment as the grid branch to the cutfill
            ' results, collects them in vol, and writes them on row u+8.
            For g = 1 To 1
                Array.Clear(vt, 0, vt.Length)
                ReDim allp(ewborders.Num)
                ReDim allc(ewborders.Num)
                For j = 1 To ewborders.Num
                    allp(j) = ewborders.points(j).x
                    allc(j) = ewborders.points(j).y
                Next
                ReDim alevel(ewborders.Num)
                rangeR(allp, allc, alevel, ewborders.Num, rmax, imax, jmax, rmin, jm)
                cutfill(rmax, imax, jmax, rmin, jm, vt(0), vt(1), vt(2), vt(3), uy#, 0)
                ReDim fl(ewborders.Num)
                vt(4) = stepcut * vt(2)
                vt(5) = stepfill * vt(3)
                vt(0) = vt(0) - vt(4)
                vt(1) = vt(1) + vt(5)
                If vt(0) < 0 Then vt(0) = 0
                If vt(1) < 0 Then vt(1) = 0
                For i = 0 To 5
                    vol(i) = vol(i) + vt(i)
                Next
                p = 7
                For i = 0 To 3
                    Mid(tabl(u + 7 + g), p, 11) = makestring(vt(i))
                    p = p + 11
                Next
                If stepcut > 0 Or stepfill > 0 Then
                    For i = 4 To 5
                        Mid(tabl(u + 7 + g), p, 11) = makestring(vt(i))
                        p = p + 11
                    Next
                End If
            Next g
            p = 7
            If stepcut > 0 Or stepfill > 0 Then
                ' The step values, ratio and dH share fixed rows 10 and 11 after the report start
                ' in this shorter layout.
                Mid(tabl(u + 11), 40, 10) = makestring(stepcut)
                Mid(tabl(u + 11), 62, 10) = makestring(stepfill)
            End If
            If prrr.lang = 1 Then
                If vol(1) = 0 Then
                    strr = "אין מילוי"
                Else
                    strr = makestring(vol(0) / vol(1), False)
                End If
            Else
                If vol(1) = 0 Then
                    strr = "No Fill"
                Else
                    strr = makestring(vol(0) / vol(1), False)
                End If
            End If
            Mid(tabl(u + 11), 19, 12) = strr
            If uy# <> 0 Then
                If prrr.lang = 1 Then
                    ' In the Hebrew layout, a leading minus on dH is removed and placed after the
                    ' number.
                    If Trim(Left(uy#, 1)) = "-" Then
                        uy# = Trim(Mid(uy#, 2))
                        Mid(tabl(u + 10), 21, 12) = makestring(uy#, False) & "-"
                    Else
                        Mid(tabl(u + 10), 21, 12) = makestring(uy#, False)
                    End If
                Else
                    Mid(tabl(u + 10), 7, 12) = makestring(uy#, False)
                End If
            End If
            Cursor.Current = Cursors.Default
        End If

        ' Resizing to tablc+1 keeps indices 0 through tablc, so the last written row is kept.
        FileClose(6)
        Extensions.Resize(tabl, tablc + 1)
        Exit Sub
vw_err:
        Select Case Err.Number
            ' Errors 9 and 91 grow the arrays and retry the failing statement, unless tabl already
            ' holds row tablc (the error is in another array). Any other error ends the sub without
            ' further output.
            Case 9, 91
                ' Index errors during group summing extend both sum arrays by 50 slots past sousx
                ' and retry the same statement.
                If funmode = 2 Then
                    'הוספת תאים במערך
                    ReDim Preserve asousi(sousx + 50)
                    ReDim Preserve apl(sousx + 50)
                    Resume
                End If
                If gbnum = 0 OrElse (tabl IsNot Nothing AndAlso tablc <= UBound(tabl)) Then Exit Sub

                ' Otherwise the table gets 20 more rows and the sum arrays are sized past the
                ' current cell, then the failing statement is retried.
                ReDim Preserve tabl(tablc + 20)
                ReDim Preserve asousi(i + 20)
                ReDim Preserve apl(i + 20)
                Resume
        End Select
    End Sub
End Module

' Loads the RoadSection settings for the station shown in RoadSection.station2 from a
' Globalvalue-prefixed table, converts a comma-separated section export into fixed-width section
' records, and scans a road's STRUCTURE1 data for stations with values in certain point slots.
' FillRD raises the shared fromfillr flag while it writes to the form and lowers it at the end.
' ConvertSections_LDDtoSEC reads three point lists per station. It trims the first list through
' ShrinkOffsets, which locates the first non-negative offset with FindZeroIndex, and writes five
' offset/elevation pairs per output line. CheckDataIn1618Segments collects matching stations into
' a caller-supplied array and count.
Partial Module ROADS

    ''' <summary>
    ''' St1 is not read; the station value comes from RoadSection.station2.
    ''' </summary>
    Public Sub FillRD(ByRef St1 As String)
        ' A failing statement is cleared and skipped by Resume Next. One bad field leaves its
        ' control unchanged, the remaining fields still load, and fromfillr is still set back to
        ' False before exit.
        On Error GoTo errl
        fromfillr = True
        Dim rd As DAO.Recordset
        Dim fild As String

        Dim tbln As String

        tbln = Globalvalue & "ditchr1"

        Dim str As String
        ' Single quotes in the station text are doubled so it stays a valid SQL string literal.
        ' Trim$ is applied inside the query, so the station column is matched against the trimmed
        ' text.
        str = "select * from  " & tbln & "  where st= trim$('" & Replace(RoadSection.station2.Text, "'", "''") & "')"


        rd = db.OpenRecordset(str)


        ' When no row matches, only checkboxes, option buttons, thickness and height are reset to
        ' defaults. The text boxes keep whatever the previous station left in them.
        If rd.RecordCount <> 0 Then

            ' Each column is tested for DBNull before use, and a null leaves its control's text
            ' untouched. Slopes, distances and bottom width pass through Makestring; the depth and
            ' slope-code fields below pass through Makec.
            If Not IsDBNull(rd.Fields.Item("SlopL").Value) Then
                fild = rd.Fields.Item("SlopL").Value
                RoadSection.RL.Text = Makestring(fild, False)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("SlopR").Value) Then
                fild = rd.Fields.Item("SlopR").Value
                RoadSection.RR.Text = Makestring(fild, False)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("Dist").Value) Then
                fild = rd.Fields.Item("Dist").Value
                RoadSection.DisR.Text = Makestring(fild, False)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("dist1").Value) Then
                fild = rd.Fields.Item("dist1").Value
                RoadSection.DisR1.Text = Makestring(fild, False)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("DistF").Value) Then
                fild = rd.Fields.Item("DistF").Value
                RoadSection.DisRF.Text = Makestring(fild, False)
                fild = ""
            End If


            If Not IsDBNull(rd.Fields.Item("bottom").Value) Then
                fild = rd.Fields.Item("bottom").Value
                RoadSection.WidR.Text = Makestring(fild, False)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("DepC").Value) Then
                fild = rd.Fields.Item("DepC").Value
                RoadSection.DepthRC.Text = Makec(fild)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("DepF").Value) Then
                fild = rd.Fields.Item("DepF").Value
                RoadSection.DepthRF.Text = Makec(fild)
                fild = ""
            End If

            ' Depedg takes priority. DepB is consulted only when Depedg is null, and a DepB of
            ' -5000 is skipped, which leaves FrSecEdR unchanged.
            If Not IsDBNull(rd.Fields.Item("Depedg").Value) Then
                fild = rd.Fields.Item("Depedg").Value
                RoadSection.FrSecEdR.Text = Makec(fild)
                fild = ""
            Else
                If Not IsDBNull(rd.Fields.Item("DepB").Value) Then
                    If rd.Fields.Item("DepB").Value <> "-5000" Then
                        fild = rd.Fields.Item("DepB").Value
                        RoadSection.FrSecEdR.Text = Makec(fild)
                        fild = ""
                    End If
                End If


            End If


            ' Each option pair maps a stored 1 to one button and any other value to its partner. A
            ' null picks the same button as the no-record branch: OptSideR, OptFrDesR and
            ' OptAtStR.
            If Not IsDBNull(rd.Fields.Item("DepFfrom").Value) Then
                If rd.Fields.Item("DepFfrom").Value = 1 Then
                    RoadSection.OptSideR.Checked = True
                Else
                    RoadSection.OptEdgeR.Checked = True
                End If
            Else
                RoadSection.OptSideR.Checked = True
            End If


            If Not IsDBNull(rd.Fields.Item("start").Value) Then
                If rd.Fields.Item("start").Value = 1 Then
                    RoadSection.OptFrDesR.Checked = True
                Else
                    RoadSection.OptFrStR.Checked = True
                End If
            Else
                RoadSection.OptFrDesR.Checked = True
            End If

            If Not IsDBNull(rd.Fields.Item("End").Value) Then
                If rd.Fields.Item("End").Value = 1 Then
                    RoadSection.OptAtDesR.Checked = True
                Else
                    RoadSection.OptAtStR.Checked = True
                End If
            Else
                RoadSection.OptAtStR.Checked = True
            End If

            '==================
            If Not IsDBNull(rd.Fields.Item("SlLC").Value) Then
                fild = rd.Fields.Item("SlLC").Value
                RoadSection.SlRC.Text = Makec(fild)
                fild = ""
            End If

            If Not IsDBNull(rd.Fields.Item("SlRC").Value) Then
                fild = rd.Fields.Item("SlRC").Value
                RoadSection.SrRC.Text = Makec(fild)
                fild = ""
            End If
            '==================
            If Not IsDBNull(rd.Fields.Item("DistlF").Value) Then
                fild = rd.Fields.Item("DistlF").Value
                RoadSection.DRF.Text = Makec(fild)
                fild = ""
            End If
            If Not IsDBNull(rd.Fields.Item("SlLF").Value) Then
                fild = rd.Fields.Item("SlLF").Value
                RoadSection.SlRF.Text = Makec(fild)
                fild = ""
            End If
            If Not IsDBNull(rd.Fields.Item("SlRF").Value) Then
                fild = rd.Fields.Item("SlRF").Value
                RoadSection.SrRF.Text = Makec(fild)
                fild = ""
            End If
            '=====================================
            If Not IsDBNull(rd.Fields.Item("CheckEx").Value) Then
                ' dH and offs are loaded and their boxes enabled only when CheckEx is 1. Otherwise
                ' both boxes are disabled but keep their previous text.
                If rd.Fields.Item("CheckEx").Value = 1 Then
                    RoadSection.ChGrR.CheckState = CheckState.Checked
                    If Not IsDBNull(rd.Fields.Item("dH").Value) Then
                        fild = rd.Fields.Item("dH").Value
                        RoadSection.DhR.Text = Makec(fild)
                        fild = ""
                    End If
                    If Not IsDBNull(rd.Fields.Item("offs").Value) Then
                        fild = rd.Fields.Item("offs").Value
                        RoadSection.OffsR.Text = Makec(fild)
                        fild = ""
                    End If
                    RoadSection.DhR.Enabled = True
                    RoadSection.OffsR.Enabled = True
                Else
                    RoadSection.ChGrR.CheckState = CheckState.Unchecked
                    RoadSection.DhR.Enabled = False
                    RoadSection.OffsR.Enabled = False
                End If
            Else
                RoadSection.ChGrR.CheckState = CheckState.Unchecked
                RoadSection.DhR.Enabled = False
                RoadSection.OffsR.Enabled = False
            End If
            '==================

            If Not IsDBNull(rd.Fields.Item("freeze").Value) Then
                If rd.Fields.Item("freeze").Value = 1 Then
                    RoadSection.ChbFr.CheckState = CheckState.Checked
                Else
                    RoadSection.ChbFr.CheckState = CheckState.Unchecked
                End If
            Else
                RoadSection.ChbFr.CheckState = CheckState.Unchecked
            End If

            ' Unlike the other text fields, a null thick or theight shows 0 instead of keeping the
            ' previous value.
            If Not IsDBNull(rd.Fields.Item("thick").Value) Then
                RoadSection.ThickR.Text = rd.Fields.Item("thick").Value
            Else
                RoadSection.ThickR.Text = 0
            End If
            If Not IsDBNull(rd.Fields.Item("theight").Value) Then
                RoadSection.HR.Text = rd.Fields.Item("theight").Value
            Else
                RoadSection.HR.Text = 0
            End If


        Else
            RoadSection.ChGrR.CheckState = CheckState.Unchecked
            RoadSection.ChbFr.CheckState = CheckState.Unchecked
            RoadSection.DhR.Enabled = False
            RoadSection.OffsR.Enabled = False
            RoadSection.OptSideR.Checked = True
            RoadSection.OptFrDesR.Checked = True
            RoadSection.OptAtStR.Checked = True
            RoadSection.ThickR.Text = 0
            RoadSection.HR.Text = 0
        End If


        fromfillr = False
        Exit Sub
errl:
        Err.Clear()
        Resume Next
        fromfillr = False
    End Sub

    ''' <summary>
    ''' Converts Source into target. For each station it writes lines coded 1 from the list after
    ''' the 0,1 marker, coded 3 from the Top list and coded 2 from the Datum list, and every line
    ''' carries the station's sequence number and name. File numbers 1 and 2 are closed before
    ''' opening in case they are still in use. The Short result is never assigned, so it is always
    ''' 0.
    ''' </summary>
    Public Function ConvertSections_LDDtoSEC(ByVal target As String, ByVal Source As String) As Short


        'AutoCAD Road Template
        'format for standard templates (Sec)
        'namever 3                                                                                                          
        'kval 801 MM XGAK
        '5           1 EBD+00.000                                                                               0 
        '0.000     2.500     5.000    10.000    15.000    20.000    25.000    30.000    35.000    40.000    45.000 
        '   10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000 
        '2
        '0.000     2.500     5.000    10.000    15.000    20.000    25.000    30.000    35.000    40.000    45.000 
        '   10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000 
        '1
        '0.000     2.500     5.000    10.000    15.000    20.000    25.000    30.000    35.000    40.000    45.000 
        '   10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000    10.000 

        '   3120      10    No EBD+00.000                                                                              0
        '-47.970   -45.470   -42.970   -37.970   -32.970   -27.970   -22.970   -17.970   -12.970    -7.970   -45.470 
        '  876.710   877.570   878.430   880.151   881.871   883.589   885.303   886.914   889.097   890.857   877.570 
        '0
        '-47.970   -45.470   -42.970   -37.970   -32.970   -27.970   -22.970   -17.970   -12.970    -7.970   -45.470 
        '  876.710   877.570   878.430   880.151   881.871   883.589   885.303   886.914   889.097   890.857   877.570 
        '0
        '-47.970   -45.470   -42.970   -37.970   -32.970   -27.970   -22.970   -17.970   -12.970    -7.970   -45.470 
        '  876.710   877.570   878.430   880.151   881.871   883.589   885.303   886.914   889.097   890.857   877.570 
        Dim Line, Line1 As String
        ' sta1 counts stations in file order from 1, and that count, not the station value, fills
        ' the second column.
        Dim sta1%
        Dim s As String
        Dim linecount() As String
        Dim linecountElev() As String
        Dim offsetCount As String
        Dim FoutNum As Short
        Dim p As Object
        Dim i, l As Short
        Dim hh%
        Dim n% = 0
        Dim q%
        ' t is the code written at the start of each line for the first point list.
        Dim t As String = "1"
        Dim qt As Short

        On Error GoTo ab
        FileClose(1)
        FileOpen(1, Source, OpenMode.Input)


        FileClose(2)
        FileOpen(2, target, OpenMode.Output)

        While Not EOF(1)
            Line = LineInput(1)
            ' Lines are skipped until LineIsStation accepts one, and GetStationNum then extracts
            ' the station text written in the third column.
            If LineIsStation(Line) = False Then Continue While
            s = GetStationNum(Line)
            sta1 = sta1 + 1
            ReDim linecountElev(200)
            ReDim linecount(200)
            ' Every line up to the 0,1 marker is skipped. The line after the marker is discarded
            ' too, and the next one holds the point count.
            Do
                Line = LineInput(1)
            Loop Until Line = "0,1"
            Line1 = LineInput(1)
            Line1 = LineInput(1) 'Right Offset count
            offsetCount = CInt(Line1)
            ' Each point line is split on commas, with the offset in field 1 and the elevation in
            ' field 2, and both are scaled by 100, so 2.5 becomes 250. The body runs before the
            ' test, so a count of 0 still consumes one line and yields n = 1. The arrays hold
            ' indexes 0 to 200, filled from 1.
            i = 1
            Do
                Line1 = LineInput(1)
                p = Split(Line1, ",")
                linecount(i) = MyCsng(p(1) * 100)
                linecountElev(i) = MyCsng(p(2) * 100)
                i = i + 1
            Loop Until i > offsetCount
            n = i - 1
            ' ShrinkOffsets can lower n through ByRef to at most 81, keeping the points around the
            ' first non-negative offset.
            ShrinkOffsets(linecount, linecountElev, n)
            'br
            For q = 1 To n Step 5
                Line = Rspace(t, 3)
                Line = Line & Rspace(CStr(sta1), 7)
                Line = Line & Lspace(Trim$(s), 10)
                qt = q + 4
                If qt > n Then qt = n
                For l = q To qt
                    Line = Line & Lspace(linecount(l), 6)
                    Line = Line & Lspace(linecountElev(l), 6)
                Next
                PrintLine(2, Line)
            Next
            ReDim linecount(200)
            ReDim linecountElev(200)
            'bor
            Do
                Line = LineInput(1)
            Loop Until InStr(Line, "Top") >= 1
            Line1 = LineInput(1)   'Top Offset count
            offsetCount = CInt(Line1)
            i = 1
            Do
                Line1 = LineInput(1)
                p = Split(Line1, ",")
                linecount(i) = PortVal(p(1) * 100)
                linecountElev(i) = PortVal(p(2) * 100)
                i = i + 1
            Loop Until i > offsetCount
            n = i - 1
            For q = 1 To n Step 5
                ' Top points are written with code 3 in the first column.
                Line = Rspace("3", 3) 'écrit le code bordure dans 3 caractères
                Line = Line & Rspace(CStr(sta1), 7)
                Line = Line & Lspace(Trim$(s), 10)
                qt = q + 4
                If qt > n Then qt = n
                For l = q To qt
                    Line = Line & Lspace(linecount(l), 6)
                    Line = Line & Lspace(linecountElev(l), 6)
                Next
                PrintLine(2, Line)
            Next
            ReDim linecount(200)
            ReDim linecountElev(200)
            'ROADS FORMAT
            Do
                Line = LineInput(1)
            Loop Until InStr(Line, "Datum") >= 1
            Line1 = LineInput(1)   'Datum Offset count
            offsetCount = CInt(Line1)
            i = 1
            Do
                Line1 = LineInput(1)
                p = Split(Line1, ",")
                linecount(i) = PortVal(p(1) * 100)
                linecountElev(i) = PortVal(p(2) * 100)
                i = i + 1
            Loop Until i > offsetCount
            n = i - 1
            For q = 1 To n Step 5
                Line = Rspace("2", 3)
                Line = Line & Rspace(CStr(sta1), 7)
                Line = Line & Lspace(Trim$(s), 10)
                qt = q + 4
                If qt > n Then qt = n
                For l = q To qt
                    Line = Line & Lspace(linecount(l), 6)
                    Line = Line & Lspace(linecountElev(l), 6)
                Next
                PrintLine(2, Line)
            Next
        End While
        FileClose(1)
        FileClose(2)

        Exit Function
ab:
        ' Running out of input, reported as error 62 or an EndOfStreamException, closes both files
        ' and returns. A station cut short at the end of the file ends the conversion this way.
        If Err.Number = 62 Or TypeOf Err.GetException() Is IO.EndOfStreamException Then
            FileClose(1)
            FileClose(2)
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Keeps at most 40 points on each side of the first non-negative offset, 81 in all, compacts
    ''' them into slots 1 to 81, and updates count through ByRef. With count 120 and the zero index
    ''' at 50, the window is 10 to 90 and holds 81 points. With count 60 and the index at 50, only
    ''' the left side is cut, the window is 10 to 60, and count becomes 51. When neither side
    ''' exceeds its limit, arrays and count are left as they were.
    ''' </summary>
    Public Function ShrinkOffsets(ByRef offset() As String, ByRef ele() As String, ByRef count As Short)
        On Error GoTo errd
        Dim newcount As Short
        Dim i, j, k As Object
        Dim offste(81) As String
        Dim eley(81) As String
        Dim greater As Boolean = False
        Dim m As Object = 0
        ' FindZeroIndex returns 0 when every offset is negative. The window then starts at 1 and,
        ' for a count above 40, keeps points 1 to 40.
        newcount = FindZeroIndex(offset, count)
        j = 1
        k = count
        If newcount > 41 Then
            j = newcount - 40
            greater = True
        End If
        If (count - newcount) > 40 Then
            k = newcount + 40
            greater = True
        End If
        If greater = True Then
            ' 81 is a marker here. The scan below replaces it with the position before the first
            ' empty slot, and it stays 81 only when the window filled every slot.
            count = 81
            For i = j To k
                m = m + 1
                offste(m) = offset(i)
                eley(m) = ele(i)
            Next
            ' Copying all 81 slots back also blanks the slots past the window, and the empty-slot
            ' scan relies on those blanks to find the new count.
            For i = 1 To 81
                offset(i) = offste(i)
                ele(i) = eley(i)
            Next
            For i = 1 To 81
                If offset(i) = "" And count = 81 Then count = i - 1
            Next
        End If
        Exit Function
errd:
    End Function
    ''' <summary>
    ''' Returns the first index from 1 to count whose offset, read through MyCsng, is zero or
    ''' positive. It returns 0 when there is none or an error occurs first.
    ''' </summary>
    Public Function FindZeroIndex(ByRef offset() As String, ByRef count As Short) As Short
        On Error GoTo errd

        Dim s As Short
        For s = 1 To count
            If MyCsng(offset(s)) > 0 Or MyCsng(offset(s)) = 0 Then
                FindZeroIndex = s
                Exit Function
            End If
        Next

errd:
    End Function

    ''' <summary>
    ''' Appends to st every station of Road whose STRUCTURE1 data, read by GetExist5, has a nonzero
    ''' offset or elevation in slots 56 to 58 or, failing that, in slots 22 to 24. numst continues
    ''' from its incoming value, so the caller must set it, and st grows by ReDim Preserve at index
    ''' numst. Returns True when numst ends above zero and False otherwise, including after any
    ''' error, because the handler falls through to End Function.
    ''' </summary>
    Public Function CheckDataIn1618Segments(ByRef Road As String, ByRef st() As Single, ByRef numst As Short) As Boolean
        Dim bo As Boolean = False

        Dim number1() As String
        Dim sta() As Single
        Dim m1 As Short
        Dim i As Short
        Dim offset(80) As Single
        Dim eley(80) As Single
        Dim exist As Boolean
        Dim foutnum(80) As Short
        Dim foundl(80) As String
        On Error GoTo ab
        ' SectArray fills sta with the road's stations, and the loop reads them from index 1 to
        ' m1.
        SectArray(Road, number1, sta, m1, True)

        For i = 1 To m1

            exist = GetExist5(Road & "STRUCTURE1", offset, eley, sta(i), foutnum, foundl, "")
            For j As Short = 56 To 58
                If offset(j) <> 0 Or eley(j) <> 0 Then bo = True
            Next
            If bo = False Then
                For j As Short = 22 To 24
                    If offset(j) <> 0 Or eley(j) <> 0 Then bo = True
                Next
            End If
            If bo = True Then
                numst = numst + 1
                ReDim Preserve st(numst)
                st(numst) = sta(i)
            End If
            ' bo is cleared so each station is judged only on its own slots.
            bo = False
        Next

        If numst > 0 Then Return True

ab:
        Err.Clear()
    End Function


End Module

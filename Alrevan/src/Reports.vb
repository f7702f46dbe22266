' Writes pipe quantity reports as text into the project's .erp file, always through file number 3,
' which each report routine closes before opening and closes again when it ends. LenPipes totals
' segment lengths by material and diameter for every pipe of one type, with rectangular pipes
' totalled by material. It lays out its rows from a language-specific .prt template. Pquantities
' and Pquantities2 work on a list of selected pipe names. They gather distinct row keys
' (diameters, or trench depths) and material names, sum segment lengths into a grid of key rows by
' depth-band columns, and hand each grid to pipes.Build_Report. Pquantities also counts sleeves
' and drops. GetGroundEvery20 resamples a pipe's stations at 20 m steps for Pquantities2, and
' CalculateSleeves totals sleeve lengths by diameter and by material into two dictionaries used by
' both quantity reports.
Option Strict Off
Option Explicit On

Module Reports
    ''' <summary>
    ''' Makes one pass per material name in C1. Each pass reopens all pipes of PipeType and sums the
    ''' lengths of segments of that material, grouped by diameter. It then sorts and prints them
    ''' under a heading. Segment n of a pipe runs from point n to n+1, and its length is inlet1(n+1)
    ''' - inlet1(n). Rectangular-profile pipes are also grouped by their matA names in
    ''' metNAMES/RECTLEN and printed last.
    ''' </summary>
    Sub LenPipes(ByVal pipesdb As DAO.Database, ByVal PipeType As Short)
        Dim amaterial As String, a As String, b As String, c As String, h As String, s1 As String, tail As String
        ' The fixed arrays hold index 0 plus 200 entries, filled from 1 upward with nmet as the
        ' last used index. A 201st distinct value raises an error that goes to ERR1 and ends the
        ' report. Index 0 is never written, so depth(0) stays 0 and metNAMES(0) stays empty. Zero
        ' diameters and blank rectangular materials collect at index 0, which the printing loops
        ' (starting at 1) never show.
        Dim i As Short, metNAMES(200) As String, METLEN(200) As Single, RECTLEN(200) As Single, depth(200) As Single
        Dim nmet As Short, n As Short, n1 As Short, n2 As Short, k As Short, m As Short, topIdx As Short
        Dim METS2(5) As String, BEGSECT As String, DIVIDER As String
        Dim MET() As String, inlet1() As Double, inlet2() As Double, diameter1() As Single
        Dim diameter2() As Double, nr2 As Short, matA() As String, matB() As String
        Dim pipesid As Integer
        Dim C1(20) As String
        Dim gparam As GeneralParameters.Parameters
        Dim angles() As Single
        Dim isrect() As Boolean
        Dim HAVERECT As Boolean
        ' Holds one formatted row per sorted diameter index, built before the header is printed
        ' and printed after it.
        Dim PrevMET(100) As String 'Array to hold Pipe names

        On Error GoTo ERR1
        ' gparam.lang picks the template: 1 uses Lpipe-heb.prt, 3 uses spLpipe.prt, any other
        ' value uses Lpipe.prt. The same value 1 also switches the table headings below.
        GlobalParams.generalParam.readparameters(gparam)
        If gparam.lang = 1 Then
            FileClose(3)
            FileOpen(3, AppPath & "\Lpipe-heb.prt", OpenMode.Input)
        ElseIf gparam.lang = 3 Then
            FileClose(3)
            FileOpen(3, AppPath & "\spLpipe.prt", OpenMode.Input)
        Else
            FileClose(3)
            FileOpen(3, AppPath & "\Lpipe.prt", OpenMode.Input)
        End If
        ' The template must supply at least seven lines: five header lines, then DIVIDER (a
        ' padding line cut up to align each row), then BEGSECT (printed after every row). A
        ' shorter file makes LineInput raise an error, which goes to ERR1.
        For k = 1 To 5
            METS2(k) = LineInput(3)
        Next k
        DIVIDER = LineInput(3)
        BEGSECT = LineInput(3)
        FileClose(3)
        ' The template is closed first because the same file number 3 is reused for the report,
        ' which overwrites any earlier .erp file of the project.
        FileOpen(3, project & ".erp", OpenMode.Output)
        Dim matnum As Short
        ' PipeType 2 uses nine names, C1(0) to C1(8); any other type uses five. matnum is the last
        ' index the material loop reaches. "Standard" at index 0 catches segments whose material
        ' was blank, since blanks are set to "Standard" below.
        If PipeType = 2 Then
            matnum = 8
            C1(0) = "Standard"
            C1(1) = "Steel"
            C1(2) = "Ductile Iron"
            C1(3) = "Cast Iron"
            C1(4) = "PVC"
            C1(5) = "Fiberglass"
            C1(6) = "Concrete"
            C1(7) = "PE"
            C1(8) = "A/C"
        Else
            matnum = 4
            C1(0) = "Standard"
            C1(1) = "Concrete"
            C1(2) = "PVC"
            C1(3) = "Steel"
            C1(4) = "Pexgol"
        End If
        Dim MatPrint As Boolean
        Dim rs As DAO.Recordset
        Dim M1 As Short
        ' nmet and both length arrays start from zero in every pass, but depth and metNAMES keep
        ' old entries until overwritten. The dedup loops only look up to nmet, so leftovers past
        ' nmet are never matched.
        For m = 0 To matnum
            MatPrint = False
            nmet = 0
            Array.Clear(METLEN, 0, METLEN.Length)
            Array.Clear(RECTLEN, 0, RECTLEN.Length)
            rs = pipesdb.OpenRecordset("select pipes_id,pipes_profile from pipes_list where pipes_type =" & PipeType, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' A pipe type with no pipes closes the output at once and leaves the .erp file empty,
            ' without the closing *** line.
            If rs.RecordCount = 0 Then
                FileClose(3)
                Exit Sub
            End If
            ' The move to the last record makes RecordCount give the full count for the dynaset,
            ' so the For loop below visits every pipe.
            rs.MoveLast()
            rs.MoveFirst()
            For M1 = 1 To rs.RecordCount
                ' isrect grows by one slot per record and index 0 is unused. A True set in an
                ' earlier pass stays, and since each pass reads the same records the flags agree.
                ReDim Preserve isrect(M1)
                pipesid = rs.Fields("pipes_id").Value
                If Not IsDBNull(rs.Fields("pipes_profile").Value) Then
                    If rs.Fields("pipes_profile").Value = "Rect." Then
                        isrect(M1) = True
                        HAVERECT = True
                    End If
                End If
                ' GetDat1 fills the per-point arrays for this pipe; nr2 is the number of points,
                ' so segments run 0 to nr2 - 2. A pipe with nr2 = 0 is skipped entirely.
                pipes.GetDat1(pipesdb, pipesid, MET, inlet1, diameter1, inlet2, diameter2, nr2, matA, angles, matB)
                If nr2 <> 0 Then
                    If isrect(M1) Then
                        ' A blank rectangular material takes the previous point's name. A blank at
                        ' point 0 stays blank and totals into the unprinted slot 0.
                        For n2 = 1 To nr2 - 2
                            If matA(n2) = "" Then matA(n2) = matA(n2 - 1)
                        Next
                    Else
                        ' For round pipes, blank materials become "Standard". A zero diameter
                        ' takes the previous point's diameter, but point 0 keeps whatever it has.
                        If matB(0) = "" Then matB(0) = "Standard"
                        For n2 = 1 To nr2 - 2
                            If diameter1(n2) = 0 Then diameter1(n2) = diameter1(n2 - 1)
                            If matB(n2) = "" Then matB(n2) = "Standard"
                        Next
                    End If
                    If isrect(M1) Then
                        ' Registers each new rectangular material name once, at the next free
                        ' index, comparing from index 0 upward.
                        For n = 0 To nr2 - 2
                            i = 0
                            For n1 = 0 To nmet
                                If matA(n) = metNAMES(n1) Then
                                    i = 1
                                    Exit For
                                End If
                            Next n1
                            If i = 0 Then
                                nmet = nmet + 1
                                metNAMES(nmet) = matA(n)
                            End If
                        Next n
                        For n = 0 To nr2 - 2
                            For n1 = 0 To nmet
                                If matA(n) = metNAMES(n1) Then
                                    ' Worked example: stations 0, 35.5 and 80 with both segments
                                    ' of material A add 35.5 and then 44.5, giving RECTLEN for A =
                                    ' 80. This runs in every material pass; only the last pass's
                                    ' totals are printed.
                                    RECTLEN(n1) = RECTLEN(n1) + inlet1(n + 1) - inlet1(n)
                                    Exit For
                                End If
                            Next n1
                        Next n
                    Else
                        ' Only segments of the current material C1(m) count here. Finding one sets
                        ' MatPrint, and its diameter is registered once in depth (which holds
                        ' diameters despite its name).
                        For n = 0 To nr2 - 2
                            If matB(n) = C1(m) Then
                                MatPrint = True
                                i = 0
                                For n1 = 0 To nmet
                                    If diameter1(n) = depth(n1) Then
                                        i = 1
                                        Exit For
                                    End If
                                Next n1
                                If i = 0 Then
                                    nmet = nmet + 1
                                    depth(nmet) = diameter1(n)
                                End If
                            End If
                        Next n
                        For n = 0 To nr2 - 2
                            If matB(n) = C1(m) Then
                                For n1 = 0 To nmet
                                    If diameter1(n) = depth(n1) Then
                                        ' Worked example: stations 0, 50 and 120 with diameters
                                        ' 200 and 300 add 50 to the total for 200 and 70 to the
                                        ' total for 300.
                                        METLEN(n1) = METLEN(n1) + inlet1(n + 1) - inlet1(n)
                                        Exit For
                                    End If
                                Next n1
                            End If
                        Next n
                    End If
                End If
                rs.MoveNext()
            Next M1
            ' A material gets a heading and table only if at least one segment of it was found in
            ' this pass.
            If MatPrint Then
                PrintLine(3)
                If gparam.lang = 1 Then
                    ' For lang 1 the literal word is put before the material name; for every other
                    ' language " pipes" follows the name.
                    PrintLine(3, "  " & "צנורות " & C1(m))
                Else
                    PrintLine(3, "  " & C1(m) & " pipes")
                End If
                ' Insertion sort, ascending by diameter, over indices 1..nmet, with METLEN moved
                ' in step with depth. The inner loop stops at 2, so slot 0 never takes part, and
                ' it exits as soon as the pair is in order.
                For n = 2 To nmet
                    topIdx = n
                    For k = topIdx To 2 Step -1
                        If depth(k) < depth(k - 1) Then
                            SWAP(depth(k), depth(k - 1))
                            SWAP(METLEN(k), METLEN(k - 1))
                        Else
                            Exit For
                        End If
                    Next k
                Next n
                For n = 1 To nmet
                    If METLEN(n) <> 0 Then
                        ' Builds a fixed-column row from pieces of DIVIDER. Len(n) on the Short n
                        ' gives its storage size 2, so the first pad always starts at character 3,
                        ' while its length 8 - Len(h) follows the digit count. For n = 3 the row
                        ' is 1 + 1 + 7 characters before the diameter, which starts at column 10.
                        ' The diameter plus pad b then take 18 characters, so the length starts at
                        ' column 28.
                        s1 = Mid(DIVIDER, 1, 1)
                        h = CStr(n)
                        a = Mid(DIVIDER, 1 + Len(n), 8 - Len(h))
                        c = makestring(depth(n), False)
                        b = Mid(DIVIDER, 9 + Len(c) + 1, 18 - Len(c))
                        amaterial = makestring(METLEN(n), False)
                        tail = Mid(DIVIDER, 28 + Len(amaterial))
                        ' Rows whose diameter is 0 are not stored, so they are never printed.
                        If depth(n) <> 0 Then
                            PrevMET(n) = s1 & h & a & c & b & amaterial & tail
                        End If
                    End If
                Next n
                ' Prints the five header lines, then each row with a nonzero total, each followed
                ' by the BEGSECT line.
                For k = 1 To 5
                    PrintLine(3, METS2(k))
                Next k
                For n = 1 To nmet
                    If METLEN(n) <> 0 Then
                        PrintLine(3, PrevMET(n))
                        PrintLine(3, BEGSECT)
                    End If
                Next n
            End If
        Next m
        ' With no rectangular pipe among all records, the report ends here with the *** marker.
        If Not HAVERECT Then
            PrintLine(3, "")
            PrintLine(3, "***")
            FileClose(3)
            Exit Sub
        End If
        ' The rectangular pipes are totalled by profile size (RECTLEN, cleared in each pass as
        ' METLEN, so the last pass's totals stand) and written in a table of their own.
        PrintLine(3)
        If gparam.lang = 1 Then
            PrintLine(3, "  " & "צנורות " & "Rect.")
        Else
            PrintLine(3, "  " & "Rect." & " pipes")
        End If
        For k = 1 To 5
            PrintLine(3, METS2(k))
        Next k
        ' Rectangular rows use the same column layout, with the material name in place of the
        ' diameter. They are printed in the order the names were first met, unsorted.
        For n = 1 To nmet
            If RECTLEN(n) <> 0 Then
                h = CStr(n)
                c = metNAMES(n)
                amaterial = makestring(RECTLEN(n), False)
                PrintLine(3, Mid(DIVIDER, 1, 1) & h & Mid(DIVIDER, 1 + Len(n), 8 - Len(h)) & c & Mid(DIVIDER, 9 + Len(c) + 1, 18 - Len(c)) & amaterial & Mid(DIVIDER, 28 + Len(amaterial)))
                PrintLine(3, BEGSECT)
            End If
        Next n
        PrintLine(3, "")
        PrintLine(3, "***")
        FileClose(3)

        Exit Sub
ERR1:
        ' Reached for any runtime error after On Error; whatever was written to the .erp file
        ' before the error stays in it.
        n2 = 0
        ' Any error, such as a missing or short template, closes the open file and ends the report.
        FileClose(3)
    End Sub

    ''' <summary>
    ''' Parameters: depth(1..num) holds the upper bounds of the depth bands, pID(0..sel-1) the
    ''' selected pipe names. depth and num are ByRef and grow when a segment is deeper than every
    ''' band. First pass: collects material names, drop diameters and distinct pipe diameters over
    ''' all pipes. Second: builds one length grid per material and reports every material but the
    ''' last. Third: counts sleeves at manholes and drops by size and depth. The last material is
    ''' then reported with those counts.
    ''' </summary>
    Sub Pquantities(ByRef depth() As Single, ByRef num As Short, ByRef pID() As String, ByRef sel As Short)
        'this program calculates the quantities of pipe
        Dim numdia As Short, nmat As Short, numdias(,) As Short, ns2(,) As Short, Lpipe(,) As Single
        Dim mystring As String, EDGE As Double, EndDrop As Single, BegDrop As Single, Depth2 As Single
        Dim True_depth As Single, Rdepth As Single, nodeVal As Single, numpipes As Integer
        Dim M1 As Integer, PipeNr As Integer, PipeID As Integer, i As Short, i1 As Short, iadded As Short
        Dim n As Short, n1 As Short, n2 As Short, idx As Short, level As Short, topIdx As Short, k1 As Integer
        Dim MET() As String, inlet1() As Double, inlet2() As Double, diameter1() As Single, diameter2() As Double
        Dim nr2 As Short, matA() As String, METname1() As String, angles() As Single
        Dim C1() As String, MET1() As String, C2() As String, Slopes() As Single, LaPipe() As Single
        Dim ramp_height() As Single, SlobeMeasurment() As Single, Tabs() As Single, TabsMaterial() As String, tabAngles() As Short
        Dim isrect() As Boolean
        Dim VStation() As Single, Vangl() As Single, NameOfSleeve() As String, Onelenpipe() As String
        Dim num_sv As Short, num_drops As Short, num_datums As Integer, ndrops As Integer, dropDia() As Single
        Dim BigDia() As Integer, ofs As Short
        Dim ptitle As String, TempString As String
        ' Stays -5555 unless the report is "Sewage". Since Math.Abs(...) >= -5555 always holds,
        ' any non-empty drop qualifies in the drop-diameter pass for other reports, while the
        ' per-depth drop count further down needs a positive value.
        Dim Seperator As Single  '-5555 if pipe not sewage and ignore it. distance between tabs
        ' CalculateSleeves fills these with sleeve lengths keyed by sleeve diameter (PipeData1)
        ' and by sleeve material (PipeData2).
        Dim PipeData1 As New Dictionary(Of String, Single)
        Dim PipeData2 As New Dictionary(Of String, Single)

        On Error GoTo ERR1
        ' numpipes is the upper bound of VStation, Vangl and the Lpipe rows. ERR1 raises it by 20
        ' when numdia runs past it.
        numpipes = 100
        ReDim numdias(numpipes, 100)
        ReDim VStation(numpipes), Vangl(numpipes)
        ptitle = "report"
        ReDim inlet1(200), NameOfSleeve(200), TabsMaterial(200), LaPipe(200), diameter1(200)
        ' Distinct material names live at 1..nmat. Slot 0 stays empty, which is why a blank first
        ' material is set to " " below: it then registers as its own name instead of matching the
        ' empty slot.
        Dim m_reportitem_Array(20) As String
        Dim shouldAddItem As Boolean = True
        Dim datum(200) As Single
        Dim itemreportidx As Short = 1
        PipeNr = sel - 1
        FileClose(3)
        FileOpen(3, project & ".erp", OpenMode.Output)
        ReDim BigDia(PipeNr)
        Seperator = -5555
        If Pipe_Report_Name = "Sewage" Then
            Call pipes.Getdatproject(pipes.pipesdb, "", "", "", itemreportidx, mystring, False, 0)
            ' The project value read into mystring is divided by 100 to give the drop threshold
            ' compared with abs(MET1) below.
            Seperator = PortVal(mystring) / 100
        End If
        For M1 = 0 To PipeNr
            ReDim Preserve isrect(M1)
            PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), isrect(M1))
            pipes.GetDat1(pipes.pipesdb, PipeID, MET, inlet1, diameter1, inlet2, diameter2, nr2, matA, angles, METname1)
            ' Replaces METname1 with the per-point material names of this pipe's sections; flag 0
            ' here, while Pquantities2 passes 2.
            Call pipes.GetMaterialsSections(pipes.pipesdb, PipeID, METname1, 0)
            ' ns2 is only made at least nr2 wide in its second dimension here. Its contents are
            ' not used until the drop count, which sizes its first dimension again.
            If IsNothing(ns2) Then
                ReDim ns2(nr2, nr2)
            Else
                If nr2 > 0 And ns2.GetLength(1) <= nr2 Then
                    ReDim ns2(nr2, nr2)
                End If
            End If
            If METname1(0) = "" Then
                METname1(0) = " " 'none underscore
            End If
            ' A blank name takes the previous point's name, so each run of segments keeps the last
            ' named material.
            For n = 1 To nr2 - 2
                If METname1(n) = "" Then
                    METname1(n) = METname1(n - 1)
                End If
            Next
            'find the material names
            For n = 0 To nr2 - 2
                i = 0
                For n1 = 0 To nmat
                    If m_reportitem_Array(n1) = METname1(n) Then
                        i = 1
                        Exit For
                    End If
                Next n1
                If i = 0 Then
                    nmat += 1
                    m_reportitem_Array(nmat) = METname1(n)
                End If
            Next n
            ' Each point with a non-empty drop value in MET1 of magnitude at least Seperator
            ' records that point's diameter in dropDia(1..ndrops). It also marks the pipe in
            ' BigDia so the drop count later re-reads only such pipes.
            ndrops = 0
            pipes.Getdat2(pipes.pipesdb, PipeID, C1, MET1, C2, Slopes, LaPipe, ramp_height, SlobeMeasurment, Tabs, TabsMaterial, tabAngles)
            ReDim dropDia(nr2)
            For n1 = 0 To nr2 - 1
                If MET1(n1) <> "" Then
                    ' A drop text that is not numeric makes CSng raise a conversion error, not
                    ' error 9, so ERR1 ends the report with ***.
                    If Math.Abs(CSng(MET1(n1))) >= Seperator Then
                        ndrops = ndrops + 1
                        dropDia(ndrops) = diameter1(n1)
                        BigDia(M1) = 1
                    End If
                End If
            Next n1
            ' Merges this pipe's drop diameters into datum(1..num_datums) without repeats; datum
            ' holds at most 200 values.
            For n1 = 1 To ndrops
                i = 0
                For idx = 1 To num_datums
                    If dropDia(n1) = datum(idx) Then
                        i = 1
                        Exit For
                    End If
                Next idx
                If i = 0 Then
                    num_datums = num_datums + 1
                    datum(num_datums) = dropDia(n1)
                End If
            Next n1
            'find the diameters
            For n1 = 0 To nr2 - 2
                i = 0
                ' VStation(1..numdia) gets each diameter once, and Vangl the angle of the first
                ' segment seen with it. Going past numpipes raises error 9, which ERR1 handles by
                ' growing both arrays and retrying.
                For idx = 1 To numdia
                    If diameter1(n1) = VStation(idx) Then
                        i = 1
                        Exit For
                    End If
                Next idx
                If i = 0 Then
                    numdia = numdia + 1
                    VStation(numdia) = diameter1(n1)
                    Vangl(numdia) = angles(n1)
                End If
            Next n1
        Next M1
        ' Insertion sort, ascending by diameter, keeping Vangl paired with VStation. Lpipe rows
        ' later use these sorted indices.
        For n1 = 2 To numdia
            topIdx = n1
            For n = topIdx To 2 Step -1
                If VStation(n) < VStation(n - 1) Then
                    SWAP(VStation(n), VStation(n - 1))
                    SWAP(Vangl(n), Vangl(n - 1))
                Else
                    Exit For
                End If
            Next n
        Next n1
        'finished sorting the diameters
        For n2 = 1 To nmat
            If m_reportitem_Array(n2) <> "" Then
                ' A fresh grid per material. Row idx is the diameter's index in VStation. Column 0
                ' is the total length for that diameter; columns 1..num hold the length in each
                ' depth band.
                ReDim Lpipe(numpipes, 100)
                For M1 = 0 To PipeNr
                    PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), False)
                    pipes.GetDat1(pipes.pipesdb, PipeID, MET, inlet1, diameter1, inlet2, diameter2, nr2, matA, angles, METname1)
                    If METname1(0) = "" Then
                        METname1(0) = " "
                    End If
                    For n = 1 To nr2 - 2
                        If METname1(n) = "" Then
                            METname1(n) = METname1(n - 1)
                        End If
                    Next
                    ' A zero diameter takes the previous point's diameter and angle, so the
                    ' segment lands in that diameter's row.
                    For n = 1 To nr2 - 2
                        If diameter1(n) = 0 Then
                            diameter1(n) = diameter1(n - 1)
                            angles(n) = angles(n - 1)
                        End If
                    Next
                    pipes.Getdat2(pipes.pipesdb, PipeID, C1, MET1, C2, Slopes, LaPipe, ramp_height, SlobeMeasurment, Tabs, TabsMaterial, tabAngles)
                    For n1 = 0 To nr2 - 2
                        If METname1(n1) = m_reportitem_Array(n2) Then
                            ' After the loop idx is the row whose VStation equals the segment
                            ' diameter.
                            For idx = 1 To numdia
                                If diameter1(n1) = VStation(idx) Then Exit For
                            Next idx
                            EDGE = inlet1(n1 + 1) - inlet1(n1)
                            Lpipe(idx, 0) = Lpipe(idx, 0) + EDGE
                            'need to define if slope + or - and the real depth
                            ' A manhole without a drop holds "" (read as 0 here, as the drops count above skips it).
                            If Val(MET1(n1 + 1)) > 0 Then
                                EndDrop = 0
                            Else
                                EndDrop = Math.Abs(Val(MET1(n1 + 1)))
                            End If
                            ' A positive drop at the start point and a negative drop at the end
                            ' point lower that end. The other sign at either end is ignored.
                            If Val(MET1(n1)) < 0 Then
                                BegDrop = 0
                            Else
                                BegDrop = Val(MET1(n1))
                            End If
                            ' Mean depth of the segment from its two ends, each being LaPipe minus
                            ' its drop minus Tabs/100. Example: LaPipe 2.4 and 3.0, MET1 "0.5" and
                            ' "-0.3", Tabs 10 and 20 give ((2.4-0.5-0.1) + (3.0-0.3-0.2)) / 2 =
                            ' 2.15.
                            Rdepth = (LaPipe(n1) - BegDrop - Tabs(n1) / 100 + LaPipe(n1 + 1) - EndDrop - Tabs(n1 + 1) / 100) / 2
                            i = 0
                            ' The segment goes to the first band whose bound is at least Rdepth.
                            ' With bounds 1.5 and 3, Rdepth 2.15 lands in band 2. A segment deeper
                            ' than every bound adds band num + 1 with bound 1000 in the caller's
                            ' depth array, and later deep segments fall into it.
                            For level = 1 To num
                                If Rdepth <= depth(level) Then
                                    Lpipe(idx, level) = Lpipe(idx, level) + EDGE
                                    i = 1
                                    Exit For
                                End If
                            Next level
                            If i = 0 Then
                                num = num + 1
                                Lpipe(idx, num) = Lpipe(idx, num) + EDGE
                                ReDim Preserve depth(num)
                                depth(num) = 1000
                            End If
                        End If
                    Next n1
                Next M1
                ' Every material except the last is written here with flag 1. The last one is
                ' written after the sleeve and drop counts, with flag 0 and those counts.
                If n2 < nmat Then
                    pipes.Build_Report(depth, num, VStation, Vangl, numdia, Lpipe, NameOfSleeve, num_sv, numdias, ns2, num_drops, m_reportitem_Array(n2), num_datums, datum, PipeData1, PipeData2, 1, shouldAddItem) 'now write down the results
                End If
            End If
        Next n2
        ' Onelenpipe of bound 1 marks "not filled yet". The first pipe copies its manhole names
        ' in; later pipes append theirs.
        ReDim Onelenpipe(1)
        For M1 = 0 To PipeNr
            PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), isrect(M1))
            pipes.GetDat1(pipes.pipesdb, PipeID, MET, inlet1, diameter1, inlet2, diameter2, nr2, matA, angles, METname1)
            pipes.Getdat2(pipes.pipesdb, PipeID, C1, MET1, C2, Slopes, LaPipe, ramp_height, SlobeMeasurment, Tabs, TabsMaterial, tabAngles)
            'create numbers in all the sleeve names
            For n1 = 0 To nr2 - 1
                ' Normalises sleeve names. A leading "*" is dropped. Otherwise a first character
                ' above code 200 gives "==", and any other non-digit first character clears the
                ' name. A name longer than 9 characters loses its last 9; for example
                ' "1234567890AB" becomes "123".
                If TabsMaterial(n1) <> "" Then
                    If Left(TabsMaterial(n1), 1) = "*" Then
                        TabsMaterial(n1) = Mid(TabsMaterial(n1), 2)
                    ElseIf Asc(TabsMaterial(n1)) > 200 Then 'letter
                        TabsMaterial(n1) = "=="
                    ElseIf Asc(TabsMaterial(n1)) < 48 Or Asc(TabsMaterial(n1)) > 57 Then
                        TabsMaterial(n1) = ""
                    End If
                    If Len(TabsMaterial(n1)) > (9) Then
                        TabsMaterial(n1) = Left(TabsMaterial(n1), Len(TabsMaterial(n1)) - (9))
                    End If
                End If
            Next
            'find the sleeve names
            For n1 = 0 To nr2 - 1
                ' Collects each distinct non-empty sleeve name once into NameOfSleeve(1..num_sv);
                ' the index is the row in numdias.
                i = 0
                For idx = 1 To num_sv
                    If TabsMaterial(n1) = NameOfSleeve(idx) Then
                        i = 1
                        Exit For
                    End If
                Next idx
                If i = 0 Then
                    If TabsMaterial(n1) <> "" Then
                        num_sv = num_sv + 1
                        NameOfSleeve(num_sv) = TabsMaterial(n1)
                    End If
                End If
            Next n1
            For n1 = 0 To nr2 - 1
                ' At points with a ramp height, LaPipe is raised to SlobeMeasurment - ramp_height
                ' when that is larger, so the manhole depth counted below uses the higher value.
                If ramp_height(n1) <> 0 Then
                    nodeVal = Val(C1(n1))
                    If SlobeMeasurment(n1) - ramp_height(n1) > LaPipe(n1) Then
                        LaPipe(n1) = SlobeMeasurment(n1) - ramp_height(n1)
                    End If
                End If
            Next n1

            For n1 = 0 To nr2 - 1
                ' Points whose MET name ends in "+" or "-" are not counted. Others with a known
                ' sleeve add 1 to that sleeve's total in column 0 and 1 to the first band 1..num-1
                ' whose bound is at least LaPipe. If no band fits, the loop ends with level = num
                ' and the count goes to band num. A LaPipe of 0 or less is counted only in the
                ' total.
                If Right(MET(n1), 1) <> "+" And Right(MET(n1), 1) <> "-" Then
                    i = 0
                    For idx = 1 To num_sv
                        If TabsMaterial(n1) = NameOfSleeve(idx) Then
                            i = 1 'leave a record to know that pipe sleeve found
                            Exit For
                        End If
                    Next idx
                    If i <> 0 Then
                        numdias(idx, 0) = numdias(idx, 0) + 1
                        If LaPipe(n1) > 0 Then
                            For level = 1 To num - 1
                                Depth2 = depth(level)
                                If LaPipe(n1) <= Depth2 Then
                                    numdias(idx, level) = numdias(idx, level) + 1
                                    Exit For
                                End If
                            Next level
                            If level = num Then
                                numdias(idx, num) = numdias(idx, num) + 1
                            End If
                        End If
                    End If
                End If
            Next n1
            ' For later pipes, a name ending in "+" whose base name is already listed is renamed
            ' to end in "*" and not appended. iadded's -1 and +1 cancel so the next append slot
            ' does not move. Any other name is appended after the current end.
            iadded = 0
            If UBound(Onelenpipe) = 1 Then
                ReDim Preserve Onelenpipe(nr2 - 1)
                For n = 0 To nr2 - 1
                    Onelenpipe(n) = MET(n)
                Next n
            Else
                i1 = UBound(Onelenpipe)
                For n = 0 To nr2 - 1
                    i = 0
                    For k1 = 0 To i1 'check if the name ending with '+' is already in the array
                        If Right(MET(n), 1) = "+" Then
                            If Left(MET(n), Len(MET(n)) - 1) = Onelenpipe(k1) Then
                                MET(n) = Left(MET(n), Len(MET(n)) - 1) & "*"
                                iadded = iadded - 1
                                i = 1
                                Exit For
                            End If
                        End If
                    Next k1
                    iadded = iadded + 1
                    If i = 0 Then
                        ReDim Preserve Onelenpipe(i1 + iadded)
                        Onelenpipe(i1 + iadded) = MET(n)
                    End If
                Next n
            End If
        Next M1
        'sort the diameters of the drops
        For n1 = 2 To num_datums
            ' Insertion sort of the drop diameters, ascending; ns2 rows follow this order.
            topIdx = n1
            For n = topIdx To 2 Step -1
                If datum(n) < datum(n - 1) Then
                    SWAP(datum(n), datum(n - 1))
                Else
                    Exit For
                End If
            Next n
        Next n1
        ofs = 0
        ' Drops are counted only when Seperator is positive, that is for the Sewage report, and
        ' only on pipes marked in BigDia.
        If Seperator > 0 Then
            ' ns2 holds a row per drop diameter in datum; it is still empty here.
            If UBound(ns2, 1) < num_datums Then ReDim ns2(num_datums, UBound(ns2, 2))
            For M1 = 0 To PipeNr
                If BigDia(M1) <> 0 Then
                    PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), isrect(M1))
                    pipes.GetDat1(pipes.pipesdb, PipeID, MET, inlet1, diameter1, inlet2, diameter2, nr2, matA, angles, METname1)
                    pipes.Getdat2(pipes.pipesdb, PipeID, C1, MET1, C2, Slopes, LaPipe, ramp_height, SlobeMeasurment, Tabs, TabsMaterial, tabAngles)
                    For n1 = 0 To nr2 - 1
                        If MET1(n1) <> "" AndAlso Math.Abs(CSng(MET1(n1))) >= Seperator Then
                            For idx = 1 To num_datums
                                If diameter1(n1) = datum(idx) Then
                                    Exit For
                                End If
                            Next idx
                            ' The level is the number of 0.5 steps, rounded up when the remainder
                            ' exceeds 0.1, and at least 1. For example, 1.2 gives 2.4, so Int is 2
                            ' and 0.4 > 0.1 makes level 3. 1.04 gives 2.08, which stays at 2. 0.2
                            ' gives level 1. Int rounds down, so -1.04 gives Int(-2.08) = -3, abs
                            ' 3.
                            level = Math.Abs(Int(MET1(n1) / 0.5)) 'number of sections of 0.5
                            True_depth = Math.Abs(MET1(n1) / 0.5)
                            If level = 0 Then
                                level += 1
                            ElseIf True_depth - level > 0.1 Then
                                level += 1
                            End If
                            ' Drops needing more than 12 steps are reported in a message box and
                            ' left out of all counts.
                            If level > 12 Then
                                TempString = "Pipeline" & Str(PipeID) & " manhole " & Onelenpipe(n1) & vbCr & "   Drop is too deep"
                                MsgBox(TempString, vbCritical, AppVerName)
                            Else
                                ofs = idx
                                ' Only the last dimension of ns2 can be grown with Preserve, so
                                ' new depth columns are added that way. The row count was fixed
                                ' above to num_datums.
                                If ns2.GetLength(1) <= level Then
                                    ReDim Preserve ns2(UBound(ns2, 1), level)
                                End If
                                'increase the count of the size and depth
                                ns2(ofs, level) = ns2(ofs, level) + 1
                                'increase the subtotal of the size
                                ns2(ofs, 0) = ns2(ofs, 0) + 1
                                'increase the total
                                num_drops = num_drops + 1
                            End If
                        End If
                    Next n1
                End If
            Next M1
        End If
        ' Sleeve lengths are totalled once over all selected pipes and passed with the last
        ' material's report.
        CalculateSleeves(pID, PipeData1, PipeData2)
        ' After the material loop n2 is nmat + 1, so n2 - 1 is the last material. With no
        ' materials it is slot 0, which is empty, and no final report is written.
        If m_reportitem_Array(n2 - 1) <> "" Then
            'remove ending empty records of the sleeves
            For n1 = num_sv To 1 Step -1
                If numdias(n1, 0) > 0 Then
                    Exit For
                End If
                num_sv = num_sv - 1
            Next n1
            If num_sv > 9 Then num_sv = 9
            pipes.Build_Report(depth, num, VStation, Vangl, numdia, Lpipe, NameOfSleeve, num_sv, numdias, ns2, num_drops, m_reportitem_Array(n2 - 1), num_datums, datum, PipeData1, PipeData2, 0, shouldAddItem) 'now write down the results
        End If
        PrintLine(3, "***")
        FileClose(3)

        Exit Sub

ERR1:
        ' Error 9 (subscript out of range) past the end of VStation grows VStation and Vangl by 20,
        ' and past the end of the materials grows m_reportitem_Array by 20, and retries the failing
        ' statement. Any other error ends the file with *** and closes it.
        If Err.Number = 9 AndAlso numdia > numpipes Then
            numpipes = numpipes + 20
            ReDim Preserve VStation(numpipes)
            ReDim Preserve Vangl(numpipes)
            Resume 'error end of array
        End If
        If Err.Number = 9 AndAlso nmat > UBound(m_reportitem_Array) Then
            ReDim Preserve m_reportitem_Array(nmat + 20)
            Resume
        End If
        PrintLine(3, "***")
        FileClose(3)
    End Sub

    ''' <summary>
    ''' Same grid as Pquantities, but rows are keyed by trench depth, and segments are placed in
    ''' bands by the mean ground depth at their two ends. Pipes with no points are left out via
    ''' SelectP. A pipe whose points average more than 20 m apart is resampled with GetGroundEvery20
    ''' in both passes, so the stations agree. Every material is reported with flag 0, with no
    ''' sleeve or drop counts.
    ''' </summary>
    Sub Pquantities2(ByRef depth() As Single, ByRef num As Short, ByRef pID() As String, ByRef sel As Short)
        '---------------------------------------------------------------------
        'this program calculates the quantities of pipe
        '----------------------------------------------------------------------
        Dim numdia As Short, nr2 As Short, Lpipe(,) As Single, EDGE As Double, Rdepth As Single
        Dim PipeNr As Integer, M1 As Integer, PipeID As Integer, i As Short, i1 As Short
        Dim n As Short, n1 As Short, n2 As Short, idx As Short, level As Short, topIdx As Short
        Dim inlet1() As Double, inlet2() As Double, trenchdepth() As Single, GroundDepth() As Single
        Dim METname1() As String, isrect() As Boolean
        Dim ptitle As String
        Dim VStation() As Single, Vangl() As Single, TempArray() As Single
        Dim numrecords As Short    'no of records in the pipe list db.
        Dim HaveToCreateGround As Boolean
        Dim LastTrenchdepth As Short
        Dim NameOfSleeve() As String, num_sv As Short, numdias(,) As Short, ns2(,) As Short, num_drops As Short
        Dim num_datums As Short, datum() As Single
        Dim SelectP() As Boolean 'recognize selection pipes only
        Dim name_of_mat(20) As String
        Dim shouldAddItem As Boolean = True
        On Error GoTo ERR1
        shouldAddItem = True
        numrecords = 100
        ReDim VStation(numrecords), Vangl(numrecords)
        HaveToCreateGround = False
        ptitle = "report"
        ReDim inlet1(200), trenchdepth(200), GroundDepth(200)

        PipeNr = sel - 1
        FileClose(3)
        FileOpen(3, project & ".erp", OpenMode.Output)
        ReDim SelectP(PipeNr)
        For M1 = 0 To PipeNr
            SelectP(M1) = True
            ReDim Preserve isrect(M1)
            PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), isrect(M1))
            ' getdat3 fills stations (inlet1), heights (inlet2), trench depths, ground depths and
            ' the point count nr2 for the pipe.
            pipes.getdat3(pipes.pipesdb, PipeID, inlet1, inlet2, trenchdepth, ptitle, GroundDepth, nr2)
            If nr2 = 0 Then
                SelectP(M1) = False
            End If
            If SelectP(M1) Then
                Call pipes.GetMaterialsSections(pipes.pipesdb, PipeID, METname1, 2)
                If METname1(0) = "" Then
                    METname1(0) = " " 'none underscore
                End If
                'create ground every 20 meters
                If inlet1(nr2 - 1) / nr2 > 20 Then 'Ground was not measured every 20m
                    Call GetGroundEvery20(inlet1, PipeID, nr2, GroundDepth, trenchdepth, inlet2, METname1)
                    HaveToCreateGround = True
                    nr2 = nr2 + 1
                Else 'Measured by line and not by point
                    i1 = 0
                    ' Where the trench depth changes at point i1 + 1 to a nonzero value, the new
                    ' value is pushed one point on and i1 + 1 keeps the old one; the walk then
                    ' skips two points. For example, 1.2, 1.5, 0 becomes 1.2, 1.2, 1.5. i1 + 2
                    ' stays within the last point because i1 < nr2 - 2.
                    While i1 < nr2 - 2 'remove the lines connecting 2 ground points
                        If (trenchdepth(i1) <> trenchdepth(i1 + 1)) And (trenchdepth(i1 + 1) <> 0) Then
                            trenchdepth(i1 + 2) = trenchdepth(i1 + 1)
                            trenchdepth(i1 + 1) = trenchdepth(i1)
                            i1 += 2
                        Else
                            i1 = i1 + 1
                        End If
                    End While
                End If

                ' Zero trench depths and blank materials take the previous point's values.
                For n = 1 To nr2 - 2 'same value for the air valve or closure
                    If trenchdepth(n) = 0 Then
                        trenchdepth(n) = trenchdepth(n - 1)
                    End If
                    If METname1(n) = "" Then
                        METname1(n) = METname1(n - 1)
                    End If
                Next
                'find the diameters
                For n1 = 0 To nr2 - 2
                    ' Each distinct trench depth is added once to VStation(1..numdia), the row key
                    ' of the grid; Vangl stays all zeros here.
                    i = 0
                    For idx = 1 To numdia 'check if the value was already found
                        If trenchdepth(n1) = VStation(idx) Then
                            i = 1
                            Exit For
                        End If
                    Next idx
                    If i = 0 Then      'a new value is added to the array
                        numdia += 1
                        VStation(numdia) = trenchdepth(n1)
                    End If
                Next n1
                ' LastTrenchdepth counts material names: one entry for the first point and one at
                ' each change. A name can recur within and across pipes.
                LastTrenchdepth += 1
                name_of_mat(LastTrenchdepth) = METname1(0)
                For n = 1 To nr2 - 2
                    If METname1(n) <> METname1(n - 1) Then
                        LastTrenchdepth += 1
                        name_of_mat(LastTrenchdepth) = METname1(n)
                    End If
                Next
            End If
        Next
        For n1 = 2 To numdia
            topIdx = n1
            For n = topIdx To 2 Step -1
                If VStation(n) < VStation(n - 1) Then
                    SWAP(VStation(n), VStation(n - 1))
                Else
                    Exit For
                End If
            Next n
        Next n1

        'remove the repeated material names
        For n1 = LastTrenchdepth To 2 Step -1
            For n = 1 To n1 - 1
                If name_of_mat(n) = name_of_mat(n1) Then
                    name_of_mat(n) = "" 'empty it
                End If
            Next n
        Next n1

        'find materials and sort them
        For n2 = 1 To LastTrenchdepth
            If name_of_mat(n2) <> "" Then
                ReDim Lpipe(numrecords, 100)
                Dim PipeData1, PipeData2 As Dictionary(Of String, Single)
                For M1 = 0 To PipeNr
                    If SelectP(M1) Then
                        PipeID = pipes.GetpipesID(pipes.pipesdb, pID(M1), False)
                        pipes.getdat3(pipes.pipesdb, PipeID, inlet1, inlet2, trenchdepth, ptitle, GroundDepth, nr2)
                        Call pipes.GetMaterialsSections(pipes.pipesdb, PipeID, METname1, 2)
                        If METname1(0) = "" Then
                            METname1(0) = " "
                        End If
                        If inlet1(nr2 - 1) / nr2 > 20 Then 'Ground was not measured every 20m
                            Call GetGroundEvery20(inlet1, PipeID, nr2, GroundDepth, trenchdepth, inlet2, METname1)
                            HaveToCreateGround = True
                            nr2 = nr2 + 1
                        Else 'Measured by line and not by point
                            i1 = 0
                            While i1 < nr2 - 2 'remove the lines connecting 2 ground points
                                If (trenchdepth(i1) <> trenchdepth(i1 + 1)) And (trenchdepth(i1 + 1) <> 0) Then
                                    trenchdepth(i1 + 2) = trenchdepth(i1 + 1)
                                    trenchdepth(i1 + 1) = trenchdepth(i1)
                                    i1 += 2
                                Else
                                    i1 = i1 + 1
                                End If
                            End While
                        End If
                        ' Keeps a copy of the ground depths to read the segment depths from.
                        ReDim TempArray(UBound(GroundDepth))
                        For n = 0 To UBound(GroundDepth)
                            TempArray(n) = GroundDepth(n)
                        Next

                        ' Unlike the first pass, this fill runs to the last point, because
                        ' segments here are indexed by their end point n1.
                        For n1 = 1 To nr2 - 1
                            If METname1(n1) = "" Then METname1(n1) = METname1(n1 - 1)
                            If trenchdepth(n1) = 0 Then
                                trenchdepth(n1) = trenchdepth(n1 - 1)
                            End If
                        Next

                        ' Segment n1 runs from point n1 - 1 to n1, takes the material and
                        ' trench-depth row of its end point, and is placed in a band by the mean
                        ' ground depth. For example, 2.0 and 2.6 give 2.3.
                        For n1 = 1 To nr2 - 1
                            If METname1(n1) = name_of_mat(n2) Then
                                For idx = 1 To numdia
                                    If trenchdepth(n1) = VStation(idx) Then Exit For
                                Next idx
                                EDGE = inlet1(n1) - inlet1(n1 - 1)
                                Lpipe(idx, 0) = Lpipe(idx, 0) + EDGE
                                Rdepth = (TempArray(n1) + TempArray(n1 - 1)) / 2
                                ' When no band fits, the loop ends with level = num + 1.
                                ' Incrementing num then makes level name the new band, whose bound
                                ' is set to 1000.
                                For level = 1 To num
                                    i = 0
                                    If Rdepth <= depth(level) Then
                                        Lpipe(idx, level) = Lpipe(idx, level) + EDGE
                                        i = 1
                                        Exit For
                                    End If
                                Next level
                                If i = 0 Then
                                    num = num + 1
                                    ReDim Preserve depth(num)
                                    depth(num) = 1000
                                    Lpipe(idx, level) = Lpipe(idx, level) + EDGE
                                End If
                            End If
                        Next n1
                    End If
                Next M1
                PipeData1 = New Dictionary(Of String, Single)
                PipeData2 = New Dictionary(Of String, Single)
                ' New dictionaries are made per material, but CalculateSleeves totals over all
                ' selected pipes each time, so every report gets the same sleeve totals.
                CalculateSleeves(pID, PipeData1, PipeData2)
                ' NameOfSleeve, numdias, ns2 and datum are never filled here, so the counts passed
                ' are zero or empty.
                pipes.Build_Report(depth, num, VStation, Vangl, numdia, Lpipe, NameOfSleeve, num_sv, numdias, ns2, num_drops, name_of_mat(n2), num_datums, datum, PipeData1, PipeData2, 0, shouldAddItem) 'now write down the results
            End If
        Next

        PrintLine(3, "***")
        FileClose(3)
        Exit Sub
ERR1:
        ' Error 9 (subscript out of range) past the end of name_of_mat grows it by 20 and retries
        ' the failing statement.
        If Err.Number = 9 AndAlso LastTrenchdepth > UBound(name_of_mat) Then
            ReDim Preserve name_of_mat(LastTrenchdepth + 20)
            Resume
        End If
        PrintLine(3, "***")
        FileClose(3)
    End Sub

    ''' <summary>
    ''' Caller's view: st holds the stations, Slope receives the ground depths, diameter1 the trench
    ''' depths, inlet1 the profile heights, MaterialA the materials. A station list is built with a
    ''' point every 20 m plus every original station. Heights are interpolated onto it, and each new
    ''' point copies the trench depth and material of the original segment it lies in. Ground comes
    ''' from the Design surface, or Topography when Design has fewer than 2 points. Design gaps are
    ''' filled from Topography. Slope = ground minus interpolated height. nr2 returns as the last
    ''' index, not a count.
    ''' </summary>
    Private Sub GetGroundEvery20(ByRef st() As Double, ByVal pipesid As Integer, ByRef nr2 As Short, ByRef Slope() As Single,
                       ByRef diameter1() As Single, ByRef inlet1() As Double, ByRef MaterialA() As String)
        Dim j As Short, k As Short, INFOR() As Single, y() As Single, x() As Single, y2() As Single, resident As Short
        Dim m As Short, MeasurmentdA As Single
        Dim slaoftheground3() As Object, MaterialB() As Object, D2() As Object
        Dim numgo As Object
        Dim val1 As Object
        Dim d As Object
        Dim tempval As Single, jj As Double
        Dim hh As Object, resIdx As Object, stIdx As Object
        Dim ResArray() As Double, ResGround() As Single, ResTopo() As Single 'Result ground new station and height

        On Error GoTo ERR1

        ' GetdatGround fills the count j, the stations INFOR and the heights y of the chosen
        ' surface.
        Call pipes.GetdatGround(pipes.pipesdb, pipesid, j, INFOR, y, GlobalEnums.SurfacesType.Design)
        If j < 2 Then
            Call pipes.GetdatGround(pipes.pipesdb, pipesid, j, INFOR, y, GlobalEnums.SurfacesType.Topography)
        Else
            Call pipes.GetdatGround(pipes.pipesdb, pipesid, k, x, y2, GlobalEnums.SurfacesType.Topography)
        End If
        Dim size As Double = st(nr2 - 1)
        ' ResArray has room for one slot per 5 m; for example, 100 m gives indices 0..20.
        ReDim ResArray(size / 5)
        jj = 0
        numgo = 0
        ' Merges 20-m marks with the original stations, and a mark equal to a station is not
        ' repeated. Stations 0, 30 and 45 give 0, 20, 30, 40, 45.
        For m = 1 To nr2 - 1
            While jj < st(m)
                ResArray(numgo) = jj
                jj = jj + 20
                numgo += 1
            End While
            ResArray(numgo) = st(m)
            If jj = st(m) Then
                jj = jj + 20
            End If
            numgo += 1
        Next
        ' numgo is now the last filled index, and it becomes nr2.
        numgo -= 1
        tempval = nr2
        nr2 = numgo
        ReDim Slope(nr2)
        ReDim slaoftheground3(nr2)
        ReDim MaterialB(nr2)
        ReDim D2(nr2)
        If tempval <> 0 Then

            For resIdx = 0 To nr2
                For stIdx = 0 To tempval - 1
                    ' The first original segment containing the new station supplies its values.
                    ' The height is inlet1 at the segment start plus hh times the distance from
                    ' that start. Trench depth and material come from the segment's start point.
                    If ResArray(resIdx) >= st(stIdx) And ResArray(resIdx) <= st(stIdx + 1) Then
                        hh = polate(inlet1(stIdx), inlet1(stIdx + 1), st(stIdx), st(stIdx + 1))
                        slaoftheground3(resIdx) = inlet1(stIdx) + hh * (ResArray(resIdx) - st(stIdx))
                        D2(resIdx) = diameter1(stIdx)
                        MaterialB(resIdx) = MaterialA(stIdx)
                        Exit For
                    End If
                Next stIdx
            Next

        End If
        ' st is replaced by the new stations, so the caller sees the resampled list.
        ReDim st(numgo)

        For m = 0 To numgo
            st(m) = ResArray(m)
        Next
        tempval = numgo
        ReDim ResGround(tempval)
        ReDim ResTopo(tempval)

        For m = 0 To tempval
            MeasurmentdA = st(m)
            ' A station past the surface's last station INFOR(j) is replaced by its formatted
            ' value less 0.01 before the lookup.
            If MeasurmentdA > INFOR(j) Then MeasurmentdA = PortVal(makestring(MeasurmentdA, False)) - 0.01
            Call pipes.OnLongp(INFOR, y, j, MeasurmentdA, val1, resident)
            ' When OnLongp does not find the station on the surface, the ground value stays 0.
            If resident Then
                ResGround(m) = val1
            End If
        Next
        ' k is nonzero only when Design had at least 2 points and Topography was read as well; it
        ' then fills any ground values still at 0.
        If k Then
            For m = 0 To tempval
                MeasurmentdA = st(m)
                If MeasurmentdA > x(k) Then MeasurmentdA = PortVal(makestring(MeasurmentdA, False)) - 0.01
                Call pipes.OnLongp(x, y2, k, MeasurmentdA, val1, resident)
                If resident Then
                    ResTopo(m) = val1
                    If ResGround(m) = 0 Then ResGround(m) = val1
                End If
            Next
        End If

        ReDim diameter1(tempval)
        ReDim MaterialA(tempval)
        For m = 0 To tempval
            ' Depth at each new station is ground level minus the interpolated profile height.
            Slope(m) = ResGround(m) - slaoftheground3(m)
            diameter1(m) = D2(m)
            MaterialA(m) = MaterialB(m)
        Next
        Exit Sub
ERR1:
        ' Any error leaves the routine at once; nr2 and the ByRef arrays keep whatever was
        ' assigned before the error.
        d = 0
    End Sub

    ''' <summary>
    ''' Reads the sleeves rows of each named pipe and adds abs(fromStation - toStation) to the
    ''' running total under the sleeve's diameter and under its material. Rows with a null station
    ''' or null key skip that total. For example, two sleeves of diameter 200 from 10 to 25 and from
    ''' 40 to 46 add 15 + 6 = 21 to key "200". Totals accumulate into whatever the dictionaries
    ''' already hold.
    ''' </summary>
    Private Sub CalculateSleeves(ByVal pipeNames() As String, ByRef sleeevesByDiameters As Dictionary(Of String, Single), ByRef sleeevesByMaterials As Dictionary(Of String, Single))
        Dim i, j As Short
        Dim pipeId As Integer
        Dim rs As DAO.Recordset
        Dim dist As Single
        Try
            For i = 0 To pipeNames.Length - 1
                ' An empty or Nothing name ends the scan; the selection arrays are read only up to
                ' that entry.
                If pipeNames(i) = Nothing Then
                    Exit Sub
                End If
                pipeId = pipes.GetpipesID(pipes.pipesdb, pipeNames(i), False)
                rs = pipes.pipesdb.OpenRecordset("select * from sleeves where pipes_id =" & pipeId, DAO.RecordsetTypeEnum.dbOpenDynaset)

                ' The move to the last record makes RecordCount the full count before the loop
                ' walks the rows from the first.
                If rs.RecordCount > 0 Then
                    rs.MoveLast()
                    rs.MoveFirst()
                    For j = 0 To rs.RecordCount - 1
                        If Not IsDBNull(rs.Fields("diameter").Value) And Not IsDBNull(rs.Fields("fromStation").Value) And Not IsDBNull(rs.Fields("toStation").Value) Then
                            dist = Math.Abs(Convert.ToSingle(rs.Fields("fromStation").Value - Convert.ToSingle(rs.Fields("toStation").Value)))
                            If sleeevesByDiameters.ContainsKey(rs.Fields("diameter").Value) Then
                                sleeevesByDiameters(rs.Fields("diameter").Value) = sleeevesByDiameters(rs.Fields("diameter").Value) + dist
                            Else
                                sleeevesByDiameters.Add(rs.Fields("diameter").Value, dist)
                            End If
                        End If
                        If Not IsDBNull(rs.Fields("material").Value) And Not IsDBNull(rs.Fields("fromStation").Value) And Not IsDBNull(rs.Fields("toStation").Value) Then
                            dist = Math.Abs(Convert.ToSingle(rs.Fields("fromStation").Value - Convert.ToSingle(rs.Fields("toStation").Value)))
                            If sleeevesByMaterials.ContainsKey(rs.Fields("material").Value) Then
                                sleeevesByMaterials(rs.Fields("material").Value) = sleeevesByMaterials(rs.Fields("material").Value) + dist
                            Else
                                sleeevesByMaterials.Add(rs.Fields("material").Value, dist)
                            End If
                        End If
                        rs.MoveNext()

                    Next
                End If
            Next
            If rs IsNot Nothing Then rs.Close()
            rs = Nothing
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Close()
            rs = Nothing
        End Try
    End Sub

End Module

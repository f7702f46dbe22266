' Routines here read and write road-design tables through the shared DAO database db, and are
' compiled only when VBA7 is 0. Table names are built by joining a road name to suffixes such as
' "names" and "structure1". They fill missing section slopes, shift ditch distances to where
' sections cross given lines, load and save lot border polygons, and set update and closure flags.
' LotLayer cuts a lot border with one section line. Most routines jump on error to a label that at
' most closes open recordsets, so failures end without a message.
Imports DAO

Partial Module ROADS
#If VBA7 = 0 Then

    ''' <summary>
    ''' Walks the road's sections in indexput order. For each station whose structure1 rows include
    ''' an empty Slope, it rebuilds all slopes with GetSect and ComputeAllSlopes and writes one per
    ''' row.
    ''' </summary>
    Sub UpdateStructureSlopesIfNotExist(ByRef Road As String)
        On Error GoTo exitsub
        Dim Sets As DAO.Recordset, gradesets As DAO.Recordset
        Dim j1, j, jj As Object, k As Short
        Dim v1 As Single
        Dim StationS(80) As Single
        Dim Zcode(4) As Single
        Dim zz As Single
        Dim DivOutS(80) As Single
        Dim SlopeS(80) As Single
        Dim xx() As Single
        Dim zcodej(80) As Short, zcodejj As Short
        Dim checkz As Object
        ' checkz is set back to True after each rewritten station, so one station with a missing
        ' slope does not force a rewrite of the next one.
        checkz = True
        gradesets = db.OpenRecordset("SELECT * FROM " & Road & "names  order by indexput",
                                     RecordsetTypeEnum.dbOpenDynaset)
        If gradesets.RecordCount > 0 Then
            gradesets.MoveFirst()

            For j1 = 1 To gradesets.RecordCount

                ' The query matches the trimmed text of st, while zz keeps the numeric station for
                ' the UPDATE's where clause.
                Sets = db.OpenRecordset("SELECT   * FROM  " & Road & "structure1  where trim(st)='" & Trim$(gradesets.Fields("st").Value) & "'  order by indexput ",
                                        RecordsetTypeEnum.dbOpenDynaset) : zz = gradesets.Fields("st").Value


                If Sets.RecordCount > 0 Then
                    Sets.MoveFirst()
                    For j = 1 To Sets.RecordCount

                        ' The scan stops at the first empty Slope; a single missing value is
                        ' enough to rewrite every row of that station.
                        If Sets.Fields("Slope").Value Is Nothing Or IsDBNull(Sets.Fields("Slope").Value) Then
                            checkz = False : Exit For
                        Else
                            Sets.MoveNext()
                        End If
                    Next
                    If Not checkz Then
                        Sets.MoveFirst()
                        Call GetSect(0, gradesets.Fields("st").Value, StationS, DivOutS, Road, zcodej, zcodejj)
                        Call ComputeAllSlopes(StationS, DivOutS, SlopeS)
                        Sets.MoveFirst()
                        For j = 1 To Sets.RecordCount
                            ' INDEXPUT is 1-based while SlopeS is read 0-based, so a row with
                            ' INDEXPUT 3 gets SlopeS(2). SlopeS has 81 slots, so INDEXPUT must lie
                            ' from 1 to 81.
                            k = Sets.Fields("INDEXPUT").Value
                            Dim CurrentPointSlope As String = ConvertPoint(xsectslopes(GlobalStringFunctions.makestring(SlopeS(k - 1))))
                            db.Execute("update " & Road & "structure1 set slope ='" & CurrentPointSlope & "' where indexput=" & k & " and trim(st)='" & Trim(zz) & "'")
                            Sets.MoveNext()
                        Next
                        checkz = True
                    End If
                End If
                Sets.Close() : Sets = Nothing
                gradesets.MoveNext()
            Next
        End If
        gradesets.Close() : gradesets = Nothing
        Exit Sub
exitsub:
        ' Any error leaves the remaining stations unprocessed; only open recordsets are closed.
        Dim errormessage As ErrObject = Err()
        If Not Sets Is Nothing Then Sets.Close()
        If Not gradesets Is Nothing Then gradesets.Close()

    End Sub

    ''' <summary>
    ''' For each section station of Globalvalue, a transverse line is laid from the centre point out
    ''' to the road range, to the left (oymin) or right (oymax). The first entry of Line1 it crosses
    ''' gives offset gy. That offset, less a value taken from the cross-section, is added to the
    ''' ditch distances stored for the same station of Road. The ditch data is then saved. Side 3
    ''' also takes the left branch, but only sides 1 and 2 load and save ditch data.
    ''' </summary>
    Sub AttachDitchtoLine(ByRef Road As String, ByRef Line1() As Rline, ByRef num1 As Short, ByRef side As Short, ByRef fixslope As Boolean)
        On Error GoTo ExitSub
        Dim i3#, i2#, i4#, i5#, ox#, oy#, os, zz!, oz1!, oz2!
        Dim ww() As Single
        Dim Link() As Rline, Nlink As Short, hh As Short, j As Object
        Call RampSLines(Globalvalue, 0, Link, Nlink, False)
        Dim road1 As String, Have As Boolean, ss As String, i As Short, jj As Short, ni%
        Dim nj As Short, nG As Short
        Dim oxmin#, oymin!, bx#, by#, oxmax#(), oymax!
        Dim hs As Short, kw1() As Double, KW2() As Double
        Dim rname() As String, rlenth() As Double, H1() As Single, H2() As Single, hline() As Double
        Dim dd!
        Dim S() As Single, PointerS() As Single, Group1() As Single, Group2() As Single, zz1!
        Dim zcode() As Short, xsect As VsectN, gx As Short, gy!, coord#(), station#(), sx#, sy#
        Dim kv As Short
        Dim ss1() As String, slocal() As Single
        Call GEtRoadData(rname, rlenth, hline, S, PointerS, Group1, nG, Globalvalue, False, "")
        i = nG * 4 - 6
        Call CenterLine2(rlenth, hline, S, PointerS, Group1, coord, station, oxmax, zcode, nG, H1, kw1, KW2, 0)
        Dim zsta() As Single, nsta As Short, radius() As Single, sname() As String, ss2$
        Call getstations(zsta, sname, nsta, Road)
        Dim DitchL() As DitchData, DitchR() As DitchData, ss3 As String
        If side = 1 Then
            ss3 = "L"
            Call getDitchData(DitchL, ss3, Road, nsta, zsta)
        ElseIf side = 2 Then
            ss3 = "R"
            Call getDitchData(DitchR, ss3, Road, nsta, zsta)
        End If
        Dim vs1(80) As Single, vs2(80) As Single
        xsect.Initialize() : ss3 = ""
        ' ss3 is cleared before RoadRange, which returns the lateral limits oymin and oymax used
        ' below.
        Call RoadRange(oymin, oymax, ss3)
        Call SectArray(Globalvalue, ss1, slocal, jj, True)
        For nj = 1 To jj
            Call OnCenter2(rlenth, hline, S, PointerS, Group1, coord, station, zcode, nG, kw1, KW2, H1, slocal(nj), zz1, oy, ox)
            If side = 1 Or side = 3 Then
                Call trans2a(oy, ox, 0, -oymin, zz1, bx, by)

                For j = 1 To num1
                    Call LineRline(Line1(j), oy, ox, bx, by, gy, gx, 0, 0)
                    ' gx is the crossing flag from LineRline. Leaving at the first hit keeps the
                    ' gy of the lowest-indexed crossed line, searching from 1 to num1.
                    If gx Then Exit For
                Next

                If gx Then
                    For hs = 1 To Nlink
                        Call Line_Sect(Link(hs), oy, ox, bx, by, vs1, vs2, xsect)
                    Next hs
                    For hs = 1 To nsta
                        ' Stations match only on exact Single equality between slocal and zsta.
                        If slocal(nj) = zsta(hs) Then
                            ' Example: dist1 2.0, gy 5.5 and vs1(14) 4.0 give 3.5. If gy falls
                            ' short of vs1(14) by more than dist1, the result is clamped to 0.
                            DitchL(hs).dist1 = DitchL(hs).dist1 + gy - vs1(14)
                            If DitchL(hs).dist1 < 0 Then DitchL(hs).dist1 = 0
                            DitchL(hs).DistF = DitchL(hs).DistF + gy - vs1(14)
                            If DitchL(hs).DistF < 0 Then DitchL(hs).DistF = 0
                            Exit For
                        End If
                    Next hs
                End If
            ElseIf side = 2 Then

                Call trans2a(oy, ox, 0, -oymax, zz1, bx, by)

                For j = 1 To num1
                    Call LineRline(Line1(j), oy, ox, bx, by, gy, gx, 0, 0)
                    If gx Then Exit For
                Next

                If gx Then
                    For hs = 1 To Nlink
                        Call Line_Sect(Link(hs), oy, ox, bx, by, vs1, vs2, xsect)
                    Next hs
                    For hs = 1 To nsta
                        If slocal(nj) = zsta(hs) Then
                            DitchR(hs).dist1 = DitchR(hs).dist1 + gy - vs1(66)
                            If DitchR(hs).dist1 < 0 Then DitchR(hs).dist1 = 0
                            DitchR(hs).DistlF = DitchR(hs).DistlF + gy - vs1(66)
                            If DitchR(hs).DistlF < 0 Then DitchR(hs).DistlF = 0
                            Exit For
                        End If
                    Next hs
                End If
            ElseIf side = 3 Then
            End If
        Next nj
        If side = 1 Then
            ss3 = "L"
            Call SaveDitchData(DitchL, ss3, Road, nsta, zsta)
        ElseIf side = 2 Then
            ss3 = "R"
            Call SaveDitchData(DitchR, ss3, Road, nsta, zsta)
        End If


        Exit Sub
ExitSub:
        ' On error the routine ends before SaveDitchData, so no ditch changes are written.
        os = 0

    End Sub
    ''' <summary>
    ''' Returns UBound plus one, the element count of a zero-based array; an array with UBound 4
    ''' gives 5. Error 9 (an array declared but never dimensioned) gives 0. Any other error shows a
    ''' message box and leaves the function holding the value from the failed first assignment.
    ''' </summary>
    Function GetUpper(ByRef varArray As Object) As Short
        On Error Resume Next
        GetUpper = UBound(varArray) '*** Get UBound of array.
        '*** Test for errors. **************************************************        
        If Err.Number <> 0 Then

            '*** Check for "Subscript out of range" error, ******************
            '*** which indicates the array is dynamic AND has  **************
            '*** been dimensioned with "Dim <Arrayname>()". *****************
            If Err.Number = 9 Then

                GetUpper = 0
            Else
                With Err()
                    MsgBox("Error:" & Err.Number & "-" & Err.Description)
                    Exit Function
                End With
                '*** For all other errors, just exit the function with error active.
            End If '*** Endif Err.Number <> 9
        Else
            GetUpper = UBound(varArray) + 1
        End If
        On Error GoTo 0  '*** Reinstate normal error handling.
    End Function
    Sub UpdateSectionUpdateField(ByRef Name As String, ByRef updatef As Boolean, ByRef Road As String, ByRef db As DAO.Database)
        On Error GoTo exitsub
        ' updatef is joined in as its string form. Single quotes in Name are doubled so that names
        ' containing apostrophes still match.
        db.Execute("update " & Road & "names set updatesect =" & updatef & " where name ='" & Replace(Name, "'", "''") & "'")
        Exit Sub
exitsub:


    End Sub
    '*********************
    Sub UpdateSectionUpdateFieldALL(ByRef st() As Single, ByRef nums As Short, ByRef updatef As Boolean, ByRef Road As String, ByRef db As DAO.Database)
        ' Updates rows for st(1) to st(nums); st(0) is ignored, and nums below 1 runs no update.
        ' Each station is compared as the text form of the Single.
        On Error GoTo exitsub
        Dim Sets As DAO.Recordset
        Dim j As Short
        For j = 1 To nums
            db.Execute("update " & Road & "names set updatesect =" & updatef & " where st='" & st(j) & "'")
        Next j

        Exit Sub
exitsub:

    End Sub
    '********************************************************************************
    Sub GetRoadlots(ByRef Lots() As ROADS.RoadLots, ByRef numL As Short)

        ' Builds one entry per distinct lotid, 1-based in lotid order, with border points in
        ' pindex order named lp1, lp2 and so on. Slot 0 of Lots and of BorderCoord stays unused.
        ' On an empty table numL and Lots are left unchanged. The database is opened if it is not
        ' already open.
        On Error GoTo exitsub
        Dim Sets As DAO.Recordset, Sets2 As DAO.Recordset
        Dim LotList As DAO.Recordset
        Dim Nlot As Short, i As Short, j As Short
        Dim ss As String
        If db Is Nothing Then
            Call OpenDb()
        End If
        LotList = db.OpenRecordset("select distinct lotid from Roadlots order by lotid", RecordsetTypeEnum.dbOpenDynaset)
        If LotList.RecordCount > 0 Then
            numL = LotList.RecordCount
            ReDim Lots(numL)
            For i = 1 To LotList.RecordCount
                ss = "select * from roadlots where lotid = " & LotList.Fields("LotId").Value & " order by pindex"
                Sets = db.OpenRecordset(ss, RecordsetTypeEnum.dbOpenDynaset)
                If Sets.RecordCount > 0 Then
                    Sets.MoveFirst()
                    Lots(i).LotId = Sets.Fields("LotId").Value
                    Lots(i).Road1 = Sets.Fields("Road1").Value
                    Lots(i).Road2 = Sets.Fields("Road2").Value
                    Lots(i).numP = Sets.RecordCount
                    ReDim Lots(i).BorderCoord(Lots(i).numP)
                    For j = 1 To Sets.RecordCount
                        Lots(i).BorderCoord(j).Name = "lp" & j
                        Lots(i).BorderCoord(j).X = Sets.Fields("X").Value
                        Lots(i).BorderCoord(j).Y = Sets.Fields("Y").Value
                        Lots(i).BorderCoord(j).z = Sets.Fields("z").Value
                        Sets.MoveNext()
                    Next j

                End If
                ' Each lot's recordset is closed before the next lot is queried, so only one is
                ' open at a time.
                Sets.Close() : Sets = Nothing

                LotList.MoveNext()
            Next i

        End If
        LotList.Close() : LotList = Nothing
        Exit Sub

exitsub:
        If Not Sets Is Nothing Then Sets.Close()
        If Not LotList Is Nothing Then LotList.Close()
    End Sub
    ''' <summary>
    ''' Rewrites RoadLots from scratch: all rows are deleted first, so numL below 1 leaves the table
    ''' empty. Lots with two or fewer points are skipped. LotId is written as the array index i, so
    ''' a skipped lot 2 leaves a gap before lot 3.
    ''' </summary>
    Sub SetRoadlots(ByRef Lots() As ROADS.RoadLots, ByRef numL As Short)
        On Error GoTo exitsub
        Dim Sets As DAO.Recordset
        Dim i As Short, j As Object
        Dim v1 As Single
        db.Execute("delete * from RoadLots")
        If numL < 1 Then Exit Sub
        Sets = db.OpenRecordset("RoadLots", RecordsetTypeEnum.dbOpenTable)
        For i = 1 To numL
            If Lots(i).numP > 2 Then
                For j = 1 To Lots(i).numP


                    Sets.AddNew()
                    Sets.Fields("LotId").Value = i
                    Sets.Fields("Road1").Value = Lots(i).Road1
                    Sets.Fields("Road2").Value = Lots(i).Road2
                    Sets.Fields("X").Value = Lots(i).BorderCoord(j).X
                    Sets.Fields("Y").Value = Lots(i).BorderCoord(j).Y
                    Sets.Fields("z").Value = Lots(i).BorderCoord(j).z
                    Sets.Fields("pindex").Value = j
                    Sets.Update(UpdateTypeEnum.dbUpdateRegular, False)

                Next j
            End If
        Next i
        Exit Sub
exitsub:


    End Sub
    ''' <summary>
    ''' Writes the same Closure to both closure and closureR for every section station. It then sets
    ''' grid columns 12 and 13 on rows 1 to Rows-1. The grid is touched only when the road has
    ''' sections.
    ''' </summary>
    Sub UpdateClosure(ByRef Closure As Short, ByRef Road As String)
        On Error GoTo exitsub
        Dim i As Integer
        Dim mm() As String
        Dim Stations() As Single, mn As Short, k As Object
        Call SectArray(Road, mm, Stations, mn, True)
        If mn > 0 Then
            Dim tablename As String : tablename = Road & "names"
            For k = 1 To mn
                db.Execute("update " & tablename & " set closure = '" & Closure & "' where trim(st)='" & Stations(k) & "'")
                db.Execute("update " & tablename & " set closureR = '" & Closure & "' where trim(st)='" & Stations(k) & "'")
            Next k

            For k = 1 To RoadSection.SectionsList.Rows - 1
                RoadSection.SectionsList.row = k : RoadSection.SectionsList.col = 12 : RoadSection.SectionsList.Text = Closure
                RoadSection.SectionsList.col = 13 : RoadSection.SectionsList.Text = Closure
            Next

        End If

        Exit Sub
exitsub:

    End Sub
    ''' <summary>
    ''' Each border edge that InsideLines reports crossing segment (xa,ya)-(xb,yb) adds one point.
    ''' The point's offset is gx plus leftx, and its height comes from inter applied to the edge
    ''' length and the two end heights at position gy. Points are sorted by offset and copied into
    ''' Xsub and Hsub from slot 41, dropping near duplicates.
    ''' </summary>
    Sub LotLayer(ByRef Lot As ROADS.RoadLots, ByRef xa#, ByRef ya#, ByRef xb#, ByRef yb#, ByRef Xsub() As Single, ByRef Hsub() As Single, ByRef leftx As Single)
        On Error GoTo exitsub
        Dim i As Short, j As Object, k As Object, jj As Object
        Dim X2#, Y2#, X1#, Y1#, H2!, H1!, H3!, li1%, li2%
        Dim hf As Short
        Dim ss1() As Object, ss2() As Object, mf%
        Dim gx As Object, gy As Object
        ReDim ss1(80)
        ReDim ss2(80)
        ' hf starts at 40, so the first crossing lands in slot 41, matching the 41-based layout
        ' written to Xsub and Hsub. The 81-slot buffers limit a lot to 40 crossings.
        hf = 40

        For i = 1 To Lot.numP - 1
            X1 = Lot.BorderCoord(i).X
            Y1 = Lot.BorderCoord(i).Y
            X2 = Lot.BorderCoord(i + 1).X
            Y2 = Lot.BorderCoord(i + 1).Y
            If InsideLines(xa, ya, xb, yb, X1, Y1, X2, Y2, gx, gy, 0) Then
                hf = hf + 1
                H3 = dist(X1, Y1, X2, Y2)
                H1 = Lot.BorderCoord(i).z
                H2 = Lot.BorderCoord(i + 1).z
                ss1(hf) = gx + leftx
                ss2(hf) = inter(0, H1, H3, H2, gy)
            End If
        Next
        ' Fewer than two crossings return without writing Xsub or Hsub, so a single crossing is
        ' discarded.
        If hf < 42 Then Exit Sub
        For i = 42 To hf
            ' Insertion sort: each new point moves down toward slot 41 while its offset is
            ' smaller, and its height moves with it.
            For j = i To 42 Step -1
                If (ss1(j) < ss1(j - 1)) Then
                    Call SWAP(ss1(j), ss1(j - 1))
                    Call SWAP(ss2(j), ss2(j - 1))
                Else
                    Exit For
                End If
            Next j
        Next i
        Xsub(41) = ss1(41)
        Hsub(41) = ss2(41)
        jj = 41
        For i = 42 To hf
            ' A point is kept only if it lies more than 0.5 past the preceding sorted point, not
            ' the last kept one. For offsets 10.0, 10.3 and 10.9, the value 10.3 is dropped and
            ' 10.9 is kept because 10.9 minus 10.3 is 0.6.
            If ss1(i) - ss1(i - 1) > 0.5 Then
                jj = jj + 1
                Xsub(jj) = ss1(i)
                Hsub(jj) = ss2(i)
            End If
        Next i
        Exit Sub
exitsub:
        k = 0

    End Sub

#End If
End Module

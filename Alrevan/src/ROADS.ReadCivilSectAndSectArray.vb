' Reads road cross-section data from two fixed-width text files into database tables, fills the
' sections grid, and provides helpers that read section lists and road settings back from the
' database. ReadCivilSECT puts the first file's points in the EXIST1 table and the second's in
' BASIN1, both prefixed by Globalvalue. The shared "names" table gets one row per station, and the
' grid is then filled from that table. SectArray, SectArray3 and SectArray2 read the names table
' back ordered by INDEXPUT and can skip rows marked '*'. GetSmoot reads per-road settings from
' roadslist, and every routine uses the module-level db.
Option Strict Off
Option Explicit On
Partial Module ROADS
    ''' <summary>
    ''' Each station block is a station line, a count line, then that many point lines with the
    ''' offset in columns 1-15 and the elevation in columns 16-30; the FDES file adds one more line
    ''' per block. m keeps counting across both files, so names rows added from FDES number after
    ''' those from Ftopo.
    ''' </summary>
    Public Sub ReadCivilSECT(ByRef Ftopo As String, ByRef FDES As String)
        Dim sst As String
        Dim i, cnt, j As Object
        Dim cnt1 As Short
        Dim m As Short
        Dim n As Single
        Dim nos As Short
        Dim LL As Short
        Dim f As Object
        Dim Rec As DAO.Recordset
        Dim S1(80), S2(80) As Single
        Dim MinX, MaxX As Single
        Dim res As Object

        ' Any error resumes at the next statement, so a malformed line only skips the failing
        ' statement and the import carries on.
        On Error GoTo 4

        MinX = 0
        MaxX = 0
        ' j and i are late-bound, so st, offset and Elevation are resolved by name at runtime.
        j = db.OpenRecordset(Globalvalue & "EXIST1")
        i = db.OpenRecordset(Globalvalue & "BASIN1")


        Rec = db.OpenRecordset(Globalvalue & "names", DAO.RecordsetTypeEnum.dbOpenDynaset)

        FileClose(3)
        FileOpen(3, Ftopo, OpenMode.Input)
        LL = 1
        Do While Not EOF(3)
10:
            'clear file not reach max record for array
            sst = LineInput(3)
            'ReadCivilSECT from CIVIL Project
            'READ(ftopo8(i))st(i)
            If sst <> "" Then
                m = m + 1
                n = PortVal(Trim(sst))
                Rec.AddNew()
                Rec.Fields("INDEXPUT").Value = m
                Rec.Fields("st").Value = n
                Rec.Fields(1).Value = m
                Rec.Update()
                sst = LineInput(3)
                'read exist(i)%numberofexist(i)
                nos = PortVal(Trim(sst))
                'list the existing data if available
                LL = 1
                For cnt1 = 1 To nos
                    'read(ftopo8(i))exist(1,i,1),exist(2,i,1),exist(3,i,1),ll
                    sst = LineInput(3)
                    j.AddNew()
                    j.st = n
                    ' Sets each point's INDEXPUT: negative offsets count up from 1 in file order,
                    ' a zero offset becomes 41, and the first positive offset becomes 42 unless LL
                    ' is already past 41. For offsets -5, -2, 0, 3, 6 this gives 1, 2, 41, 42, 43;
                    ' for -4, 2 with no zero it gives 1, 42.
                    Select Case Val(Trim(Mid(sst, 1, 15)))
                        Case Is = 0
                            LL = 41
                        Case Is > 0
                            If LL <= 41 Then LL = 42
                    End Select
                    j.Fields("INDEXPUT").Value = LL
                    j.offset = PortVal(Trim(Mid(sst, 1, 15)))
                    ' MinX and MaxX both start at 0, so the reported range always includes zero,
                    ' and it covers the points of both files.
                    If j.offset > MaxX Then MaxX = j.offset
                    If j.offset < MinX Then MinX = j.offset
                    j.Elevation = PortVal(Trim(Mid(sst, 16, 15)))
                    j.update()
                    LL = LL + 1
                Next
            Else
                If EOF(3) Then
                    Exit Do
                Else
                    ' f counts blank lines met before end of file and is not reset between the two
                    ' files. Once it passes 20000 in total, the sub closes everything and returns
                    ' without filling the grid or running ArrangeNeg.
                    f = f + 1
                    If f > 20000 Then
                        FileClose(3)
                        j.Close()
                        i.Close()
                        Rec.Close()
                        Exit Sub
                    Else
                        ' Jumps straight back to read the next line, bypassing the loop's own EOF
                        ' test, which the branch above has just done.
                        GoTo 10
                    End If
                End If
            End If
        Loop
        FileClose(3)
        FileOpen(3, FDES, OpenMode.Input)
        LL = 1

        Do While Not EOF(3)
11:
            'clear file not reach max record for array
            sst = LineInput(3)
            'ReadCivilSECT from CIVIL Project
            'READ(ftopo8(i))st(i)
            If sst <> "" Then
                m = m + 1
                n = PortVal(Trim(sst))
                sst = LineInput(3)
                'read exist(i)%numberofexist(i)
                nos = PortVal(Trim(sst))
                'list the existing data if available
                LL = 1
                For cnt1 = 1 To nos
                    'read(ftopo8(i))exist(1,i,1),exist(2,i,1),exist(3,i,1),ll
                    sst = LineInput(3)
                    i.AddNew()
                    i.st = n
                    Select Case Val(Trim(Mid(sst, 1, 15)))
                        Case Is = 0
                            LL = 41
                        Case Is > 0
                            If LL <= 41 Then LL = 42
                    End Select
                    i.Fields("INDEXPUT").Value = LL
                    i.offset = PortVal(Trim(Mid(sst, 1, 15)))
                    If i.offset > MaxX Then MaxX = i.offset
                    If i.offset < MinX Then MinX = i.offset
                    i.Elevation = PortVal(Trim(Mid(sst, 16, 15)))
                    i.update()
                    LL = LL + 1
                Next
                ' After a block's points, the design file has one extra line with four ten-wide
                ' fields at columns 1, 15, 30 and 40; these go into names fields 3 to 6.
                sst = LineInput(3)
                Rec.MoveFirst()
                ' Str always writes a period as the decimal separator, whatever the locale, and
                ' CDBL makes the match numeric. A station already added from Ftopo is updated;
                ' otherwise a new row numbered with m is added.
                Rec.FindFirst("CDBL(st)=" & Str(CDbl(n)))
                If Not Rec.NoMatch Then
                    Rec.Edit()
                    Rec.Fields(3).Value = PortVal(Mid(sst, 1, 10))
                    Rec.Fields(4).Value = PortVal(Mid(sst, 15, 10))
                    Rec.Fields(5).Value = PortVal(Mid(sst, 30, 10))
                    Rec.Fields(6).Value = PortVal(Mid(sst, 40, 10))
                    Rec.Update()
                Else
                    Rec.AddNew()
                    Rec.Fields("INDEXPUT").Value = m
                    Rec.Fields("st").Value = n
                    Rec.Fields(1).Value = m
                    Rec.Fields(3).Value = PortVal(Mid(sst, 1, 10))
                    Rec.Fields(4).Value = PortVal(Mid(sst, 15, 10))
                    Rec.Fields(5).Value = PortVal(Mid(sst, 30, 10))
                    Rec.Fields(6).Value = PortVal(Mid(sst, 40, 10))
                    Rec.Update()
                End If
            Else
                If EOF(3) Then
                    Exit Do
                Else
                    f = f + 1
                    If f > 20000 Then
                        FileClose(3)
                        j.Close()
                        i.Close()
                        Rec.Close()
                        Exit Sub
                    Else
                        GoTo 11
                    End If
                End If
            End If
        Loop
        Rec.MoveFirst()
        With RoadSection
            .SectionsList.Redraw = False
            ' Row 0 stays as the header, and each names record with a non-null field 1 adds one
            ' grid row. Column 1 gets field 1, column 2 gets field 0 when it is not null, and
            ' columns 4-7 get fields 3-6.
            .SectionsList.Rows = 1
            If Rec.RecordCount > 0 Then
                For cnt = 0 To Rec.RecordCount - 1
                    If Not IsDBNull(Rec.Fields(1).Value) Then
                        .SectionsList.Rows = .SectionsList.Rows + 1
                        .SectionsList.Col = 1
                        .SectionsList.Row = .SectionsList.Rows - 1
                        .SectionsList.Text = Rec.Fields(1).Value
                        .SectionsList.Col = 2
                        If Not IsDBNull(Rec.Fields(0).Value) Then
                            .SectionsList.Text = Rec.Fields(0).Value
                        End If
                        .SectionsList.Col = 4
                        .SectionsList.Text = Rec.Fields(3).Value
                        .SectionsList.Col = 5
                        .SectionsList.Text = Rec.Fields(4).Value
                        .SectionsList.Col = 6
                        .SectionsList.Text = Rec.Fields(5).Value
                        .SectionsList.Col = 7
                        .SectionsList.Text = Rec.Fields(6).Value
                    End If
                    Rec.MoveNext()
                Next
            End If

            .SectionsList.Redraw = True
        End With

        FileClose(3)
        ' Runs on both point tables only after both files are fully imported.
        ArrangeNeg(Rec, Globalvalue & "EXIST1")
        ArrangeNeg(Rec, Globalvalue & "BASIN1")
        j.Close()
        i.Close()
        Rec.Close()
        ' The offset extremes from both files go to the form before the redraw and the progress
        ' bar finish.
        RoadSection.Right5.Text = MaxX
        RoadSection.Left5.Text = MinX
        DikurrAllFast()
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        Exit Sub

4:
        res = 0
        Resume Next
    End Sub
    ''' <summary>
    ''' Fills 1-based arrays from the names table of Road; slot 0 is left unused. An empty Road
    ''' returns at once, leaving the arrays and nry untouched. Rows with a null field 1 are neither
    ''' stored nor counted, so three rows with one such gap give nry = 2 and arrays with bounds 0 to
    ''' 2.
    ''' </summary>
    Public Sub SectArray(ByRef Road As String, ByRef Name1() As String, ByRef St1() As Single, ByRef nry As Short, Optional ByRef withstar As Boolean = False)
        Dim cnt As Object
        On Error GoTo 1
        Dim temp As String
        If Road = "" Then Exit Sub
        ' Clearing first stops entries from an earlier call surviving the ReDim Preserve growth
        ' below.
        Name1 = Nothing
        St1 = Nothing
        nry = 0
        Dim res As Object
        Dim CurTempName As String
        CurTempName = Trim(Road) & "names"
        Dim TempRec As DAO.Recordset
        Dim TempQuery As DAO.QueryDef
        Select Case withstar
            Case Is = True
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & CurTempName & "  ORDER BY INDEXPUT")
            Case Is = False
                ' Unless withstar is set, rows whose Hide1 is '*' are dropped. Null Hide1 is kept
                ' by its own test, because <> against Null never matches.
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & CurTempName & "  WHERE  (Hide1 <>'*') or (Hide1 is Null) ORDER BY INDEXPUT")
        End Select
        TempRec = TempQuery.OpenRecordset()
        TempQuery.Close()
        TempQuery = Nothing
        If TempRec.RecordCount > 0 Then
            For cnt = 0 To TempRec.RecordCount - 1
                If Not IsDBNull(TempRec.Fields(1).Value) Then
                    nry = nry + 1
                    ' Each accepted row grows both arrays by one, so the upper bound always equals
                    ' nry.
                    ReDim Preserve Name1(nry)
                    ReDim Preserve St1(nry)

                    ' St1(nry) stays 0 when field 0 is null.
                    If Not IsDBNull(TempRec.Fields(0).Value) Then
                        temp = TempRec.Fields(0).Value
                        St1(nry) = PortVal(temp)
                    End If
                    Name1(nry) = CStr(TempRec.Fields(1).Value)
                End If
                TempRec.MoveNext()
            Next
        End If
        TempRec.Close()
        TempRec = Nothing

        Exit Sub
1:
        res = 0
    End Sub
    ''' <summary>
    ''' Works like SectArray, but takes the table from Globalvalue and also returns each row's
    ''' hide1. hide is grown but not cleared first, so a row with a null hide1 keeps whatever that
    ''' slot already held.
    ''' </summary>
    Public Sub SectArray3(ByRef Name1() As String, ByRef St1() As Single, ByRef hide() As String, ByRef nry As Short, Optional ByRef withstar As Boolean = False)
        Dim cnt As Object
        On Error GoTo 1
        If Globalvalue = "" Then Exit Sub
        Name1 = Nothing
        St1 = Nothing
        nry = 0
        Dim res As Object
        Dim CurTempName As String
        CurTempName = Trim(Globalvalue) & "names"
        Dim TempRec As DAO.Recordset
        Dim TempQuery As DAO.QueryDef
        Select Case withstar
            Case Is = True
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & CurTempName & "  ORDER BY INDEXPUT")
            Case Is = False
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & CurTempName & "  WHERE  (Hide1 <>'*') or (Hide1 is Null) ORDER BY INDEXPUT")
        End Select
        TempRec = TempQuery.OpenRecordset()
        TempQuery.Close()
        TempQuery = Nothing
        If TempRec.RecordCount > 0 Then
            For cnt = 0 To TempRec.RecordCount - 1
                If Not IsDBNull(TempRec.Fields(1).Value) Then
                    nry = nry + 1
                    ReDim Preserve Name1(nry)
                    ReDim Preserve St1(nry)
                    ReDim Preserve hide(nry)


                    If Not IsDBNull(TempRec.Fields(0).Value) Then
                        St1(nry) = PortVal(TempRec.Fields(0).Value)
                    End If
                    Name1(nry) = CStr(TempRec.Fields(1).Value)
                    If Not IsDBNull(TempRec.Fields("hide1").Value) Then

                        hide(nry) = TempRec.Fields("hide1").Value
                    End If
                End If
                TempRec.MoveNext()
            Next
        End If
        TempRec.Close()
        TempRec = Nothing

        Exit Sub
1:
        res = 0
    End Sub
    ''' <summary>
    ''' Counts without returning data: nry is the number of filtered rows with a non-null field 1.
    ''' NsectW is the unfiltered row count, and it is set only when the filtered query returns rows,
    ''' otherwise it stays 0.
    ''' </summary>
    Public Sub SectArray2(ByRef nry As Short, Optional ByRef withstar As Boolean = False)
        Dim cnt As Object
        On Error GoTo 1
        If Globalvalue = "" Then Exit Sub
        nry = 0
        Dim ct1 As String
        ct1 = Trim(Globalvalue) & "names"
        Dim TempQuery
        Select Case withstar
            Case Is = True
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & ct1 & "  ORDER BY INDEXPUT")
            Case Is = False
                TempQuery = db.CreateQueryDef("", "select distinct *  from " & ct1 & " WHERE (HIDE1<>'*') or (HIDE1 is Null) ORDER BY INDEXPUT")
        End Select

        Dim tt1 As Object
        Dim Rec1 As DAO.Recordset
        ' Opens the unfiltered query, so NsectW includes hidden rows and rows with a null field 1.
        Rec1 = db.OpenRecordset("select distinct *  from " & ct1 & "  ORDER BY INDEXPUT", DAO.RecordsetTypeEnum.dbOpenDynaset)
        NsectW = 0
        tt1 = TempQuery.OpenRecordset
        TempQuery.Close()
        TempQuery = Nothing
        If tt1.RecordCount > 0 Then
            For cnt = 0 To tt1.RecordCount - 1
                If Not IsDBNull(tt1.Fields(1).value) Then
                    nry = nry + 1
                End If
                tt1.MoveNext()
            Next
            If Rec1.RecordCount > 0 Then NsectW = Rec1.RecordCount
        End If
        Rec1.Close()
        Rec1 = Nothing
        tt1.Close()
        tt1 = Nothing

        Exit Sub
1:
    End Sub
    ''' <summary>
    ''' Road is ByRef, so when it comes in empty the caller's variable is also set to Globalvalue.
    ''' Single quotes are doubled so the name is a valid SQL literal.
    ''' </summary>
    Public Sub GetSmoot(ByRef smooth As Short, ByRef REL As String, ByRef EDG As Short, ByRef Segment As Short, Optional ByRef Road As String = "")
        On Error GoTo Done
        If Road = "" Then Road = Globalvalue
        Dim Rec As DAO.Recordset
        Rec = db.OpenRecordset("select distinct * from roadslist WHERE road='" & Replace(Road, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        smooth = Rec.Fields("smooth").Value
        REL = Rec.Fields("RELATE").Value
        ' A missing Edge defaults to 1 and is written back, so later reads find a stored value.
        If IsDBNull(Rec.Fields("Edge").Value) Then
            EDG = 1
            Rec.Edit()
            Rec.Fields("Edge").Value = 1
            Rec.Update()
        Else
            EDG = Rec.Fields("Edge").Value
        End If

        If REL = "" Then
            ' Assigning 0 to a String gives "0", so an empty RELATE comes back as "0".
            REL = 0
        End If
        ' A null DesignSegments gives 0.
        If IsDBNull(Rec.Fields("DesignSegments").Value) Then Segment = 0 Else Segment = Rec.Fields("DesignSegments").Value
        Rec.Close()
        Rec = Nothing
        Exit Sub
Done:
        ' Error 3080 and every other error resume at the next statement, so a failed read leaves
        ' that output as it was, and the recordset is still closed.
        Select Case Err.Number
            Case 3080
                Resume Next
        End Select
        Resume Next
    End Sub
End Module

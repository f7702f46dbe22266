' Moves road-section data between the open DAO database db and the RoadSection form grids. GetLand
' reads one station's adjoining-land record into a RoadLayout.Develop, and GetlandSCREEN and
' PutLandSCREEN copy the same six values from and to the Land grid through one shared cell layout.
' GetRS3 loads ditch invert and station arrays for both sides from the DITCHR1 and DITCHL1 tables
' prefixed with Globalvalue, advancing ew.ProgressBar as it goes. UpdateBasin and UpdateRelate
' save a grid for the station in RoadSection.station2 by deleting that station's rows and then
' adding one row per filled grid line, so each save replaces the station's earlier rows.
Imports SDFGrid
Imports EngineExtensions

Partial Module ROADS

    ''' <summary>
    ''' Fills Dev from the first record of the table named strr plus LAND whose st matches St5. Dev
    ''' is not cleared first, so if no record matches, each field read fails, resumes at the next
    ''' line, and Dev keeps its earlier values.
    ''' </summary>
    Sub GetLand(ByRef strr As String, ByRef St5 As Single, ByRef Dev As RoadLayout.Develop)
        '***************************
        'SDF پیدا کردن اراضی مجاور اراضی مسیر
        'SDF Find Land Variable from Land database
        '**************************** 
        On Error GoTo Err1
        ' With no table prefix, Dev is left untouched.
        If strr = "" Then
            Exit Sub
        End If
        Dim LG5 As String = strr & "LAND"
        Dim rs1 As DAO.Recordset
        ' St5 is turned into text by its default string form, so st must be stored in that same
        ' form to match.
        rs1 = db.OpenRecordset("select  * from  " & LG5 & " WHERE st= trim$('" & St5 & "') ; ")
        Dev.Lparcel = rs1.Fields("NameL").Value
        Dev.LdelopH1 = rs1.Fields("DELEL").Value
        Dev.LdelopH2 = rs1.Fields("EWELEL").Value
        Dev.Rparcel = rs1.Fields("namer").Value
        Dev.RdelopH1 = rs1.Fields("DELER").Value
        Dev.RdelopH2 = rs1.Fields("EWELER").Value
        rs1.Close()
        Exit Sub
Err1:
        ' Error 3078 calls CreateUtil with Globalvalue. For this and every other error, execution
        ' resumes after the failing line, so one failure can run on through the remaining field
        ' reads.
        If Err.Number = 3078 Then
            CreateUtil(Globalvalue)
        End If
        Resume Next
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Row 1 of the Land grid holds the parcels and rows 2 and 3 hold the H1 and H2 values, with
    ''' column 1 for the left side and column 2 for the right. PutLandSCREEN writes the same cells.
    ''' </summary>
    Sub GetlandSCREEN(ByRef Dev As RoadLayout.Develop)
        ' Cleared first so a cell that fails to read leaves its field empty rather than stale.
        Dev.LdelopH1 = "" : Dev.LdelopH2 = ""
        Dev.Lparcel = ""
        Dev.RdelopH1 = "" : Dev.RdelopH2 = ""
        Dev.Rparcel = ""
        'SDF پیدا کردن اراضی مجاور با متغیر فرم
        'SDF Find Land Variable from Form Load
        '**************************** 
        On Error GoTo Err1
        With RoadSection.Land
            Dev.Lparcel = .TextMatrix(1, 1)
            Dev.Rparcel = .TextMatrix(1, 2)

            Dev.LdelopH1 = .TextMatrix(2, 1)
            Dev.RdelopH1 = .TextMatrix(2, 2)

            Dev.LdelopH2 = .TextMatrix(3, 1)
            Dev.RdelopH2 = .TextMatrix(3, 2)
        End With
        Exit Sub
Err1:
        Resume Next
        Err.Clear()

    End Sub
    Sub PutLandSCREEN(ByVal Dev As RoadLayout.Develop)
        'SDF Put Land Variable To  Form
        '**************************** 
        Try
            With RoadSection.Land
                ' Every cell is blanked before filling, so an empty field shows as an empty cell;
                ' an exception ends the routine silently with the later cells left blank.
                .TextMatrix(1, 1) = ""
                .TextMatrix(1, 2) = ""

                .TextMatrix(2, 1) = ""
                .TextMatrix(2, 2) = ""

                .TextMatrix(3, 1) = ""
                .TextMatrix(3, 2) = ""

                ' Non-empty values go through MyCsng and makestring, so the grid shows formatted
                ' numbers, and GetlandSCREEN reads that displayed text back.
                If Dev.Lparcel <> "" Then .TextMatrix(1, 1) = makestring(MyCsng(Dev.Lparcel), False)
                If Dev.Rparcel <> "" Then .TextMatrix(1, 2) = makestring(MyCsng(Dev.Rparcel), False)

                If Dev.LdelopH1 <> "" Then .TextMatrix(2, 1) = makestring(MyCsng(Dev.LdelopH1), False)
                If Dev.RdelopH1 <> "" Then .TextMatrix(2, 2) = makestring(MyCsng(Dev.RdelopH1), False)

                If Dev.LdelopH2 <> "" Then .TextMatrix(3, 1) = makestring(MyCsng(Dev.LdelopH2), False)
                If Dev.RdelopH2 <> "" Then .TextMatrix(3, 2) = makestring(MyCsng(Dev.RdelopH2), False)

            End With

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Results come back through the ByRef arguments: for each side a 1-based invert array, a
    ''' matching station array, and a count equal to the index of the last row with a nonzero
    ''' invert.
    ''' </summary>
    Public Function GetRS3(ByRef InvertL() As Single, ByRef InvertR() As Single, ByRef InStL1() As Single, ByRef InStR1() As Single, ByRef numL As Object, ByRef numR As Object) As Object
        On Error GoTo Err1

        Dim RS2 As DAO.Recordset : Dim RS5 As DAO.Recordset
        Dim i As Short
        Dim ok2 As Boolean : Dim Ok5 As Boolean
        Dim sngPer As Object
        Dim L2 As String
        Dim R2 As String
        Dim RecordPer As Object
        L2 = Globalvalue & "DITCHL1"
        R2 = Globalvalue & "DITCHR1"


        ' Only rows whose st is numeric are read, ordered by numeric value, so array index rises
        ' with station. A missing table leaves its recordset as Nothing and that side is skipped.
        If FindDbTable(R2, "") Then RS2 = db.OpenRecordset("select * from " & R2 & "  where isNumeric(st)=true order by Csng(st) asc;")
        If FindDbTable(L2, "") Then RS5 = db.OpenRecordset("select * from " & L2 & " where isNumeric(st)=true order by Csng(st) asc;")
        If RS2 IsNot Nothing Then
            ' DAO reports an exact RecordCount only after the last record has been reached, so the
            ' cursor goes to the end and back before the arrays are sized.
            RS2.MoveLast() : RS2.MoveFirst()
            ' Each table spreads 12 progress points over its rows. Example: 4 rows from 40 set the
            ' bar to 40, 43, 46 and 49; the final step to 52 is never shown.
            RecordPer = 12 / RS2.RecordCount
            If RS5.RecordCount <> 0 And ew.ProgressBar.Value <> 100 Then ew.ProgressBar.Visible = True

            sngPer = ew.ProgressBar.Value

            ' Loading happens only when the incoming count is 0 or 1; otherwise the arrays passed
            ' in stay as they are.
            If numR <= 1 Then
                numR = 0
                ' Sized to RecordCount, so index 0 is unused and rows occupy 1 to RecordCount.
                ReDim InvertR(RS2.RecordCount)
                ReDim InStR1(RS2.RecordCount)
                For i = 1 To RS2.RecordCount
                    ' A null invert leaves the zero from ReDim, so that row cannot raise numR.
                    If Not IsDBNull(RS2.Fields("INVERT").Value) And Not IsDBNull(RS2.Fields("INVERT").Value) Then
                        InvertR(i) = RS2.Fields("INVERT").Value
                    End If
                    ' numR becomes the index of the last nonzero invert, not the number of them:
                    ' inverts 0, 2.1, 0 give numR = 2.
                    If InvertR(i) <> 0 Then ok2 = True : numR = i
                    InStR1(i) = (RS2.Fields("st").Value)
                    ew.ProgressBar.Visible = True
                    If sngPer < 100 Then ew.ProgressBar.Value = sngPer
                    sngPer += RecordPer
                    RS2.MoveNext()
                Next
            End If
        End If
        If RS5 IsNot Nothing Then
            RS5.MoveLast() : RS5.MoveFirst()
            ' Progress continues from wherever the right side left the bar.
            RecordPer = 12 / RS5.RecordCount
            sngPer = ew.ProgressBar.Value
            If numL <= 1 Then
                numL = 0
                ReDim InvertL(RS5.RecordCount)
                ReDim InStL1(RS5.RecordCount)
                For i = 1 To RS5.RecordCount
                    If Not IsDBNull(RS5.Fields("INVERT").Value) And Not IsDBNull(RS5.Fields("INVERT").Value) Then
                        InvertL(i) = RS5.Fields("INVERT").Value
                    End If

                    If InvertL(i) <> 0 Then Ok5 = True : numL = i
                    InStL1(i) = (RS5.Fields("st").Value)

                    If sngPer < 100 Then ew.ProgressBar.Value = sngPer
                    sngPer += RecordPer
                    RS5.MoveNext()
                Next
            End If
        End If
        ' A count above 1 is kept as it is. Otherwise a side with no nonzero invert ends with a
        ' count of 0.
        If Ok5 = False And numL <= 1 Then numL = 0

        If ok2 = False And numR <= 1 Then numR = 0
        If RS2 IsNot Nothing Then RS2.Close()
        If RS5 IsNot Nothing Then RS5.Close()
        Exit Function

Err1:
        Resume Next
    End Function

    ''' <summary>
    ''' Saves the Basin grid for the station in station2. When EleDH is 1 and CSele is set, the work
    ''' goes to UpdateRelate, which stores running offsets and absolute levels instead of the raw
    ''' cells.
    ''' </summary>
    Sub UpdateBasin()
        'SDF بروز کردن جدول حوضچه ها
        'SDF Update Basin Table

        On Error GoTo ERR9
        Dim i As Short
        Dim J As Short
        If Globalvalue = "" Then
            Exit Sub
        Else
            Dim TABL As String
            TABL = Globalvalue & "Basin1"
            ' The loop moves the grid cursor to read cells, so the cursor is saved here and
            ' restored at the end and in the error handler.
            i = RoadSection.Basin.row
            J = RoadSection.Basin.col
            RoadSection.Basin.Redraw = False
            Dim RS1 As DAO.Recordset
            If EleDH = 1 And CSele = True Then
                UpdateRelate(RoadSection.Basin, "Basin1")
                Exit Sub
            End If
            ' Deleting the station's rows before inserting makes a save replace them. The branches
            ' differ only in whether trimming comes before ConvertPoint; single quotes are doubled
            ' for the SQL literal.
            If RoadSection.station2.Text <> "" Then
                If MODULE11.language = 2 Then
                    db.Execute("delete * from  " & TABL & " where trim(st)='" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "'")
                Else
                    db.Execute("delete * from  " & TABL & " where trim(st)='" & Replace(ConvertPoint(Trim(RoadSection.station2.Text)), "'", "''") & "'")
                End If
            End If
            RS1 = db.OpenRecordset(TABL, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim K As Short
            ' Row 0 is not saved, and a row is stored only when column 1 has text. Columns 1 and 2
            ' go to fields 1 and 2 as typed, column 3 to Slope (0 when blank), the grid row to
            ' field 3, the first character of column 4 to Cover, and trimmed column 5 to
            ' wallblock.
            For K = 1 To RoadSection.Basin.Rows - 1
                RoadSection.Basin.row = K
                RoadSection.Basin.col = 1
                If RoadSection.Basin.Text <> "" Then
                    RS1.AddNew()
                    RS1.Fields.Item(0).Value = ConvertPoint(Trim(RoadSection.station2.Text))
                    RS1.Fields.Item(1).Value = RoadSection.Basin.Text
                    RoadSection.Basin.col = 2
                    RS1.Fields.Item(2).Value = RoadSection.Basin.Text
                    RoadSection.Basin.col = 3
                    If RoadSection.Basin.Text <> "" Then
                        RS1.Fields("Slope").Value = RoadSection.Basin.Text
                    Else
                        RS1.Fields("Slope").Value = 0
                    End If

                    RS1.Fields.Item(3).Value = RoadSection.Basin.row
                    RoadSection.Basin.col = 4
                    If RoadSection.Basin.Text <> "" Then RS1.Fields("Cover").Value = Left(Trim(RoadSection.Basin.Text), 1)
                    RoadSection.Basin.col = 5
                    If RoadSection.Basin.Text <> "" Then RS1.Fields("wallblock").Value = Trim(RoadSection.Basin.Text)
                    ' Back to column 1 so the next row's test reads column 1.
                    RoadSection.Basin.col = 1
                    RS1.Update(1)

                End If
            Next K
            RS1.Close()
            RS1 = Nothing
            RoadSection.Basin.row = i
            RoadSection.Basin.col = J
            RoadSection.Basin.Redraw = True
        End If
        Exit Sub
ERR9:
        ' Restores the cursor and resumes at the next line, so a bad cell skips only its own
        ' assignment.
        RoadSection.Basin.row = i : RoadSection.Basin.col = J
        Resume Next
    End Sub
    ''' <summary>
    ''' Saves grid ob1 into table TABL3, prefixed with Globalvalue, for the current station. Row 41
    ''' is the pivot: rows 41 up to 1 and rows 41 down to the last row are walked outward, and
    ''' columns 1 and 2 are summed along each walk.
    ''' </summary>
    Sub UpdateRelate(ByRef ob1 As SDFlexGrid, ByRef TABL3 As String)
        On Error GoTo ERR9
        If Globalvalue = "" Then Exit Sub

        Dim iK As Short
        iK = ob1.row
        ob1.Redraw = False
        Dim RS1 As DAO.Recordset
        Dim CNTM As Short
        CNTM = 1
        Dim Fctr As Single
        Dim FctrH As Object
        Dim S9 As String
        Dim PreVSt(), PreVH() As Single
        Dim L1() As Short
        Dim L2() As Short
        Dim XWall(), XRoad() As String
        Dim BasD() As Single
        Dim kl As Short
        ' Walks upward from row 41, so slot 1 is the filled row nearest 41. A row with column 1
        ' filled but column 2 empty does not advance CNTM, so the next filled row overwrites its
        ' slot.
        For kl = 41 To 1 Step -1
            ob1.row = kl
            ob1.col = 1
            If ob1.Text <> "" Then
                ReDim Preserve PreVSt(CNTM) : ReDim Preserve PreVH(CNTM)
                ReDim Preserve L1(CNTM) : ReDim Preserve L2(CNTM) : ReDim Preserve XWall(CNTM) : ReDim Preserve XRoad(CNTM)
                ReDim Preserve BasD(CNTM)
                L1(CNTM) = ob1.row
                PreVSt(CNTM) = ob1.Text
                ob1.col = 2
                If ob1.Text <> "" Then
                    PreVH(CNTM) = ob1.Text
                    ob1.col = 4
                    ' Only the first character of column 4 is kept as the Cover code; blank gives
                    ' 0.
                    If ob1.Text <> "" Then L2(CNTM) = Left(Trim(ob1.Text), 1) Else L2(CNTM) = 0
                    ob1.col = 3
                    If ob1.Text <> "" Then BasD(CNTM) = ob1.Text Else BasD(CNTM) = 0

                    ob1.col = 5
                    If ob1.Text <> "" Then XWall(CNTM) = ob1.Text
                    ' Column 9 is read only for Structure1, where it feeds the Layers field.
                    If TABL3 = "Structure1" Then
                        ob1.col = 9
                        If ob1.Text <> "" Then XRoad(CNTM) = ob1.Text
                    End If
                    CNTM += 1
                End If
            End If
        Next
        If CNTM > 1 Then
            ' Running sums: column 1 values 0, 2, 3 become offsets 0, 2, 5, and column 2 values 0,
            ' 0.1, 0.2 become 0, 0.1, 0.3.
            Fctr = PreVSt(1) : FctrH = PreVH(1)
            For kl = 2 To UBound(PreVSt)
                PreVSt(kl) = Fctr + PreVSt(kl)
                Fctr = PreVSt(kl)

                PreVH(kl) = FctrH + PreVH(kl)
                FctrH = PreVH(kl)
            Next
        End If

        Dim CNTM2 As Short
        Dim L4() As Short
        Dim L5() As Short
        Dim XWall2(), XRoad2() As String
        Dim PreVSt2(), PreVH2() As Single
        Dim BasD2() As Single
        CNTM2 = 1
        ' Walks downward from row 41 under the same rules, starting its own running sums at row
        ' 41.
        For kl = 41 To ob1.Rows - 1
            ob1.row = kl
            ob1.col = 1
            If ob1.Text <> "" Then
                ReDim Preserve PreVSt2(CNTM2) : ReDim Preserve PreVH2(CNTM2)
                ReDim Preserve L4(CNTM2) : ReDim Preserve L5(CNTM2) : ReDim Preserve XWall2(CNTM2) : ReDim Preserve XRoad2(CNTM2)
                ReDim Preserve BasD2(CNTM2)

                L4(CNTM2) = ob1.row : PreVSt2(CNTM2) = ob1.Text
                ob1.col = 2
                If ob1.Text <> "" Then
                    PreVH2(CNTM2) = ob1.Text
                    ob1.col = 4
                    If ob1.Text <> "" Then L5(CNTM2) = Trim(ob1.Text).GetLeft(1).ToShort() Else L5(CNTM2) = 0
                    ob1.col = 3
                    If ob1.Text <> "" Then BasD2(CNTM2) = ob1.Text Else BasD2(CNTM2) = 0

                    ob1.col = 5
                    If ob1.Text <> "" Then XWall2(CNTM2) = ob1.Text
                    If TABL3 = "Structure1" Then
                        ob1.col = 9
                        If ob1.Text <> "" Then XRoad2(CNTM2) = ob1.Text
                    End If
                    CNTM2 += 1
                End If
            End If
        Next
        If CNTM2 > 1 Then
            Fctr = PreVSt2(1) : FctrH = PreVH2(1)
            For kl = 2 To UBound(PreVSt2)
                PreVSt2(kl) = Fctr + PreVSt2(kl)
                Fctr = PreVSt2(kl)

                PreVH2(kl) = FctrH + PreVH2(kl)
                FctrH = PreVH2(kl)
            Next
        End If

        S9 = Globalvalue & TABL3
        ' Each save purges rows with a null st as well as the current station's rows. Language 2
        ' matches st as text after ConvertPoint; other languages compare with val, so 100 and
        ' 100.0 match.
        db.Execute("delete * from  " & S9 & "  where st Is Null ;")
        If RoadSection.station2.Text <> "" Then
            If MODULE11.language = 2 Then
                db.Execute("delete * from  " & S9 & " where st= '" & Replace(ConvertPoint(RoadSection.station2.Text), "'", "''") & "'")
            Else
                db.Execute("delete * from  " & S9 & " where val(st)= val('" & Replace(RoadSection.station2.Text, "'", "''") & "')")

            End If
        End If

        ' When neither pass found a filled row, the station's rows stay deleted, so clearing the
        ' grid and saving removes the station.
        If CNTM = 1 And CNTM2 = 1 Then ob1.row = iK : ob1.Redraw = True : Exit Sub

        RS1 = db.OpenRecordset(S9, DAO.RecordsetTypeEnum.dbOpenDynaset)

        Dim klz As Short
        If CNTM <> 1 Then
            For kl = 1 To CNTM - 1
                If L1(kl) <> 0 Then

                    RS1.AddNew()
                    RS1.Fields.Item(0).Value = Trim(ConvertPoint(RoadSection.station2.Text))

                    RS1.Fields.Item(1).Value = (PreVSt(kl))
                    ' Field 2 is the running height plus the Elevation1 value, both converted with
                    ' ConvertPoint and CDbl, giving an absolute level rather than an offset.
                    RS1.Fields.Item(2).Value = CDbl(ConvertPoint(makeC(PreVH(kl)))) + CDbl(ConvertPoint(RoadSection.Elevation1.Text))
                    RS1.Fields.Item(3).Value = (L1(kl))
                    RS1.Fields("Cover").Value = L2(kl)
                    RS1.Fields("Slope").Value = BasD(kl)
                    ' An empty column 5 is stored as "/" instead of blank.
                    If XWall(kl) <> "" Then RS1.Fields("wallblock").Value = XWall(kl) Else RS1.Fields("wallblock").Value = "/"
                    If TABL3 = "Structure1" Then If XRoad(kl) <> "" Then RS1.Fields("Layers").Value = XRoad(kl)
                    RS1.Update(1)
                End If

            Next kl
        End If

        If CNTM2 <> 1 Then
            For klz = 1 To CNTM2 - 1
                ' Row 41 only starts this pass's running sums; the first pass has saved it.
                If L4(klz) <> 0 And L4(klz) <> 41 Then
                    RS1.AddNew()
                    RS1.Fields.Item(0).Value = ConvertPoint(Trim(RoadSection.station2.Text))
                    RS1.Fields.Item(1).Value = (PreVSt2(klz))
                    RS1.Fields.Item(2).Value = CDbl(ConvertPoint(makeC(PreVH2(klz)))) + CDbl(ConvertPoint(RoadSection.Elevation1.Text))
                    RS1.Fields.Item(3).Value = (L4(klz))
                    RS1.Fields("Cover").Value = L5(klz)
                    RS1.Fields("Slope").Value = BasD2(klz)

                    If XWall2(klz) <> "" Then RS1.Fields("wallblock").Value = XWall2(klz) Else RS1.Fields("wallblock").Value = "/"
                    If TABL3 = "Structure1" Then If XRoad2(klz) <> "" Then RS1.Fields("Layers").Value = XRoad2(klz)
                    RS1.Update(1)
                End If

            Next klz
        End If
        RS1.Close() : RS1 = Nothing
        ' Only the row is restored here, not the column.
        ob1.row = iK

        ob1.Redraw = True

        Exit Sub
ERR9:
        ' Error 9 (subscript out of range) closes the recordset, restores the cursor row and turns
        ' redraw back on, then ends the routine. All other errors resume at the next line.
        If Err.Number = 9 Then
            If Not RS1 Is Nothing Then RS1.Close()
            ob1.row = iK : ob1.Redraw = True
        Else
            Resume Next
        End If
    End Sub
End Module

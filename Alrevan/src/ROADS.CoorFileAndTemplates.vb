' Imports station data into the road database and the RoadSection form, and loads and saves
' material templates. GetALLFromCoorFile reads a coordinate file into point arrays. For every
' station row in SectionsList it builds a ground section, stores it, rewrites this road's
' longexist profile, and reloads the Exist, Structure and Basin grids. Table names are built by
' prefixing Globalvalue, and the grid's row and col properties act as a shared cursor, so callers'
' selections move. GetTemplates and SetTemplates read and rewrite RoadMaterialsTemplates with
' matching tmlid/matid ordering, and FillStrLay lists the loaded template names in the Strlay box.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module ROADS
    'db
    ''' <summary>
    ''' Rebuilds existing-ground sections for every station row from a coordinate file, rewrites
    ''' this road's longexist profile, and reloads the section tables into the form. Nothing happens
    ''' if the file does not exist.
    ''' </summary>
    Public Function GetALLFromCoorFile(ByRef FileName1 As String, ByRef Maxdist As Single)
        ' The handler also grows the point arrays: a subscript error while CntPut is past their
        ' bound enlarges them and resumes the failing statement.
        On Error GoTo VectorError
        Dim i, k, L As Object
        Dim j As Short
        Dim Param As GeneralParameters.Parameters
        Call generalParam.readparameters(Param)
        Dim StationSelect As Short
        Dim long1(), lat1() As Double
        Dim PutHgat() As Single
        Dim SectionLayer(), DistList1() As Single
        Dim lCenter As Short
        Dim CntPut As Integer
        Dim vRoadInfo() As String
        Dim longe(), latt() As Double
        Dim linkk(), TopInzz(), TopInzLast() As Single
        Dim EndOfLan As Short
        Dim vTopInzz(), vTopInzLast() As Single
        Dim vEndOfLan As Short
        Dim Layer1 As String

        Dim lRow As Short
        ' Points are stored from index 1, so these start with room for one point and grow by 50 in
        ' VectorError as the file is read.
        ReDim long1(1)
        ReDim lat1(1)
        ReDim PutHgat(1)
        ' Fixed 81-slot buffers reused for every station; they are cleared before each SectGround2
        ' call so values from the previous station do not carry over.
        Dim LongDistz(80) As Single
        Dim LongDistTops(80) As Single
        Dim MatLayer(80) As Single

        ' Dir returns an empty string for a missing file, so in that case nothing is deleted and
        ' the function just returns.
        If Dir(FileName1) <> "" Then
            Dim rc As DAO.Recordset
            Dim layerR As String
            Dim layeRs As String
            Dim textim As Object
            Dim t1 As String
            Dim Answer As Object
            ' Single quotes in the road name are doubled before it is placed in the SQL literal;
            ' the other queries here use the same escaping.
            rc = db.OpenRecordset("select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not IsDBNull(rc.Fields("center").Value) Then
                lCenter = rc.Fields("center").Value
            Else
            End If
            ' The loop below moves SectionsList.row, so the user's row is saved here and restored
            ' near the end.
            lRow = RoadSection.SectionsList.row

            Dim WhichForm As New RoadWich
            WhichForm.Which.BringToFront()
            WhichForm.ShowDialog()

            ' The choice is read only after the modal dialog closes; if W19 is -55 the function
            ' ends before any data is erased.
            If W19 = -55 Then Exit Function

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' WhichTable19 sets layerR, layeRs and textim from W19; layeRs is used only in the
            ' warning text and is then replaced by the real table name.
            Call WhichTable19(W19, layerR, layeRs, textim)

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Answer = MsgBox(convertstring(("About to erase all"), Param.lang) & " " & layeRs & " " & convertstring("data", Param.lang), MsgBoxStyle.OkCancel, "Warning")
            If Answer = MsgBoxResult.Cancel Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Function
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The target table is the road name plus the suffix, e.g. road R1 with suffix S gives
            ' R1S; every row in it is deleted before the import.
            layeRs = Globalvalue & layerR
            db.Execute("delete * from  " & layeRs & "  ")
            '-------------------get data-----------------------------------
            Call GEtRoadData(vRoadInfo, longe, latt, linkk, TopInzz, TopInzLast, EndOfLan, Globalvalue, False, "")
            FileOpen(5, FileName1, OpenMode.Input)
            While Not (EOF(5))
                t1 = LineInput(5)
                If t1 <> "" Then
                    Call coor_findSTR((t1))
                    ' coor_findSTR parses the line into FindX, FindY and findh; a line whose
                    ' height is -4000 or lower is skipped and not counted.
                    If findh > -4000 Then
                        ' Incrementing first puts the first point at index 1; once CntPut passes
                        ' the array bound the assignment raises error 9 and VectorError enlarges
                        ' the arrays.
                        CntPut = CntPut + 1
                        long1(CntPut) = FindX
                        lat1(CntPut) = FindY
                        PutHgat(CntPut) = findh
                    End If
                End If
            End While
            FileClose(5)

            If GEtRoadData(vRoadInfo, longe, latt, linkk, TopInzz, TopInzLast, EndOfLan, Globalvalue, False, "") = True Then
                k = 1
            End If
            ' By this point the chosen table has already been emptied, so an exit here leaves it
            ' empty.
            If EXIT5 = True Then
                percent = 0
                ProgressBarFinish()
                Exit Function
            End If

            Dim StartStation, superleft, superright As Single
            superleft = MyCsng(RoadSection.Left5.Text)
            superright = MyCsng(RoadSection.Right5.Text)
            Dim ProgressUnit As Single

            ' Progress runs from 40 to 100 across the data rows: with 14 grid rows there are 12
            ' stations, a unit of 5, and the bar shows 45, 50, … 100.
            ProgressUnit = 60 / (RoadSection.SectionsList.Rows - 2)
            Dim sumProg As Single
            sumProg = 40 + ProgressUnit
            ' Only rows 1 to Rows-2 are processed, so row 0 and the last row are never read as
            ' stations.
            j = RoadSection.SectionsList.Rows - 2

            ' Sized to the station count; SectGround2 fills these and StationSelect, which are
            ' written to longexist after the loop.
            ReDim SectionLayer(j), DistList1(j)

            For i = 1 To j
                ew.ProgressBar.Value = CInt(sumProg)

                sumProg = sumProg + ProgressUnit

                Array.Clear(LongDistz, 0, LongDistz.Length)
                Array.Clear(LongDistTops, 0, LongDistTops.Length)
                ' Column 1 holds the layer name and column 2 the station; a row with an empty
                ' station is skipped.
                RoadSection.SectionsList.row = i
                RoadSection.SectionsList.col = 1
                Layer1 = RoadSection.SectionsList.Text
                RoadSection.SectionsList.col = 2

                If RoadSection.SectionsList.Text <> "" Then
                    StartStation = MyCsng(ConvertPoint(RoadSection.SectionsList.Text))
                    Array.Clear(LongDistz, 0, LongDistz.Length)
                    Array.Clear(LongDistTops, 0, LongDistTops.Length)
                    ' Builds one section from the file points and road geometry at StartStation,
                    ' limited by the Left5 and Right5 widths and Maxdist, and returns it in
                    ' LongDistz and LongDistTops.
                    SectGround2(long1, lat1, PutHgat, CntPut, longe, latt, linkk, TopInzz, TopInzLast, EndOfLan, StartStation, superleft, superright, Maxdist, LongDistz, LongDistTops, SectionLayer, DistList1, StationSelect)
                    If EXIT5 = True Then
                        Exit For
                    End If

                    ' Throw5 gets the section arrays before UpdateAllExist stores them under this
                    ' station and layer name.
                    Call Throw5(LongDistz, LongDistTops, vTopInzz, vTopInzLast, vEndOfLan, StartStation, MatLayer)
                    Call UpdateAllExist(LongDistz, LongDistTops, StartStation, Layer1, 1)
                End If
            Next i

            layeRs = "longexist"
            ' longexist holds every road, so only rows for this road are removed before the
            ' profile is rewritten.
            db.Execute("delete * from " & layeRs & " WHERE ROAD='" & Replace(Globalvalue, "'", "''") & "' ")

            Dim rll As DAO.Recordset
            rll = db.OpenRecordset("select * from " & layeRs & " WHERE ROAD='" & Replace(Globalvalue, "'", "''") & "' ")

            ' One row per collected station; INDEXPUT 1..StationSelect keeps their order, and the
            ' values are stored as strings through makestring.
            For L = 1 To StationSelect
                rll.AddNew()
                rll.Fields("INDEXPUT").Value = L
                rll.Fields("Road").Value = Globalvalue

                rll.Fields("st").Value = makestring(SectionLayer(L), False)
                rll.Fields("Elevation").Value = makestring(DistList1(L), False)
                rll.Update(1)
            Next L
            RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1

            ' Selects the last row and raises the click handler so the form refreshes before the
            ' section grids are reloaded.
            Call RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

            '-----------------------exist---------------------------------
            layerR = "exist1"
            textim = RoadSection.Exist
            ' Each FillAllTbls call reloads one grid from its table suffix: exist1 here, then
            ' STRUCTURE1 and BASIN1.
            Call FillAllTbls(db, layerR, textim)

            '-----------------------structure---------------------------------
            layerR = "STRUCTURE1"
            textim = RoadSection.Structure_Renamed
            Call FillAllTbls(db, layerR, textim)

            '-----------------------basin---------------------------------
            layerR = "BASIN1"
            textim = RoadSection.Basin
            Call FillAllTbls(db, layerR, textim)
            Call Fillnums()
            ' Restores the row saved at the start and clicks it again, so the form shows the
            ' originally selected station.
            RoadSection.SectionsList.row = lRow
            Call RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            percent = 0
            ProgressBarFinish()
            Exit Function
        End If
        Exit Function
VectorError:
        ' The arrays are grown only when the failing index is the write position CntPut; any other
        ' error shows a message, closes file 5, and resets the progress bar and cursor.
        If Err.Number = 9 AndAlso CntPut > UBound(long1) Then

            ReDim Preserve long1(CntPut + 50)
            ReDim Preserve lat1(CntPut + 50)
            ReDim Preserve PutHgat(CntPut + 50)
            Resume
        End If
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        FileClose(5)
        percent = 0
        ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function

    ''' <summary>
    ''' Trims the caller's string in place (ByRef) and counts commas; only exactly three return
    ''' True, e.g. "1,2,3,4" is True while "1,2,3" and "1,2,3,4,5" are False.
    ''' </summary>
    Function LineIsStation(ByRef SourceLine As String) As Boolean
        On Error GoTo ErrorHandler
        SourceLine = Trim(SourceLine)
        Dim counter, i, sizes As Short
        sizes = Len(SourceLine)
        counter = 0
        For i = 1 To sizes
            If Mid(SourceLine, i, 1) = "," Then
                counter = counter + 1
            End If
        Next i
        If counter = 3 Then
            LineIsStation = True
        Else
            LineIsStation = False
        End If
ErrorHandler:
    End Function
    ''' <summary>
    ''' Deletes the current row's station from the exist1, pavement1, structure1 and basin1 tables
    ''' of this road, matching on trimmed st, then clears the form. A middle grid row is removed;
    ''' row 0 has its first 12 cells blanked instead; the last row is left in place.
    ''' </summary>
    Public Sub DellBlock()
        On Error GoTo ErrHandler
        Dim i As Short
        Dim Htext As String
        RoadSection.SectionsList.col = 2
        Htext = RoadSection.SectionsList.Text

        Dim longe1 As Object

        longe1 = Globalvalue & "exist1"
        db.Execute("delete * from  " & longe1 & " where  trim(st)='" & Replace(Trim(Htext), "'", "''") & "'")

        longe1 = Globalvalue & "pavement1"
        db.Execute("delete * from  " & longe1 & " where trim(st)='" & Replace(Trim(Htext), "'", "''") & "'")

        longe1 = Globalvalue & "structure1"
        db.Execute("delete * from  " & longe1 & " where trim(st)='" & Replace(Trim(Htext), "'", "''") & "'")
        longe1 = Globalvalue & "basin1"
        db.Execute("delete * from  " & longe1 & " where trim(st)='" & Replace(Trim(Htext), "'", "''") & "'")
        Call RoadSection.Clear1()

        If RoadSection.SectionsList.row <> RoadSection.SectionsList.Rows - 1 And RoadSection.SectionsList.row <> 0 Then
            RoadSection.SectionsList.RemoveItem(RoadSection.SectionsList.row)
        Else
            If RoadSection.SectionsList.row = 0 Then
                For i = 0 To 11
                    RoadSection.SectionsList.col = i
                    RoadSection.SectionsList.Text = ""
                Next i
            End If

        End If
ErrHandler:
    End Sub
    ''' <summary>
    ''' Formats a station as hundreds+remainder: st = 1234.5 gives Int(12.345) = 12 and Format(34.5,
    ''' "00.##") = "34.5", so the result is "12+34.5".
    ''' </summary>
    Function MakeForFeet(ByRef Dst As Single, ByRef st As Single) As String
        Dim Hund As String
        Dim Less As String
        Hund = Int(st / 100)
        Less = Extensions.Format(Math.Round(CType(st Mod 100, Double), 2), "00.##")
        ' A whole remainder can leave a trailing decimal separator, either point or comma
        ' depending on locale; it is removed so 1200 reads "12+00".
        If VB.Right(Less, 1) = "." Then Less = VB.Left(Less, Len(Less) - 1)
        If VB.Right(Less, 1) = "," Then Less = VB.Left(Less, Len(Less) - 1)
        MakeForFeet = Hund & "+" & Less
        MakeForFeet = Hund & "+" & Less
    End Function
    ''' <summary>
    ''' Replaces this road's Berma record for the station in station2: the old row is deleted, then
    ''' a new one is added from grid rows 2 and 3 (left) and rows 5 and 6 (right), columns 1-3 being
    ''' width, height and slope.
    ''' </summary>
    Public Sub UpdateBerma()
        On Error GoTo Err1
        If Globalvalue = "" Then Exit Sub
        Dim i As Short
        Dim k As Short
        i = RoadSection.Berma1.col
        k = RoadSection.Berma1.row
        RoadSection.Berma1.Redraw = False
        Dim rr As DAO.Recordset
        Dim BermaTable As String
        BermaTable = Globalvalue & "Berma"
        If Trim(RoadSection.station2.Text) <> "" Then

            db.Execute("delete * from  " & BermaTable & "  where st= '" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "'")
            rr = db.OpenRecordset("select * from  " & BermaTable & "  ")
            rr.AddNew()
            rr.Fields("st").Value = Trim(ConvertPoint(RoadSection.station2.Text))

            With RoadSection.Berma1
                rr.Fields("lcwidth").Value = .TextMatrix(2, 1)
                rr.Fields("lchieght").Value = .TextMatrix(2, 2)
                rr.Fields("lcslope").Value = .TextMatrix(2, 3)

                rr.Fields("lfWidth").Value = .TextMatrix(3, 1)
                rr.Fields("lfhieght").Value = .TextMatrix(3, 2)
                rr.Fields("lfslope").Value = .TextMatrix(3, 3)
                rr.Fields("rcWidth").Value = .TextMatrix(5, 1)
                rr.Fields("rchieght").Value = .TextMatrix(5, 2)
                rr.Fields("rcslope").Value = .TextMatrix(5, 3)
                rr.Fields("rfWidth").Value = .TextMatrix(6, 1)
                rr.Fields("rfhieght").Value = .TextMatrix(6, 2)
                rr.Fields("rfslope").Value = .TextMatrix(6, 3)
                rr.Update(1)
            End With

        End If
        RoadSection.Berma1.Redraw = True
        Exit Sub
Err1:
        ' Resume Next makes any failing step skip to the following statement, so Redraw is still
        ' switched back on after an error.
        Resume Next
    End Sub
    ''' <summary>
    ''' Loads every template into tml starting at index 1, each with its materials ordered by matid;
    ''' for an empty table tml and numtml are left unchanged.
    ''' </summary>
    Public Sub GetTemplates(ByRef tml() As TemplLay, ByRef numtml As Short)
        On Error GoTo ErrorHandler1
        Dim i, j As Object
        Dim RR1 As DAO.Recordset
        RR1 = db.OpenRecordset("select distinct nametml,tmlid from RoadMaterialsTemplates order by tmlid", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If RR1.RecordCount > 0 Then
            ' A DAO dynaset reports its full RecordCount only after moving to the last record, so
            ' the cursor is moved there and back before counting.
            RR1.MoveLast()
            numtml = RR1.RecordCount
            ReDim tml(numtml)
            RR1.MoveFirst()
            For i = 1 To numtml
                tml(i).tmlname = RR1.Fields("NameTml").Value
                Dim RR2 As DAO.Recordset
                RR2 = db.OpenRecordset("select *  from RoadMaterialsTemplates where nametml ='" & Replace(tml(i).tmlname, "'", "''") & "' order by matid", DAO.RecordsetTypeEnum.dbOpenDynaset)
                If (RR2.RecordCount > 0) Then
                    RR2.MoveLast()
                    RR2.MoveFirst()
                    tml(i).numofmaterials = RR2.RecordCount
                    ReDim tml(i).Materials(tml(i).numofmaterials)
                    For j = 1 To tml(i).numofmaterials
                        tml(i).Materials(j).materialName = RR2.Fields("material").Value
                        tml(i).Materials(j).thick = RR2.Fields("thick").Value
                        RR2.MoveNext()
                    Next j
                    RR2.Close()
                    RR2 = Nothing
                End If
                RR1.MoveNext()
            Next i
            RR1.Close()
            RR1 = Nothing
        End If
        Exit Sub
ErrorHandler1:
        Call Err()
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Replaces the whole contents of RoadMaterialsTemplates and RoadMaterials; tmlid and matid are
    ''' the array positions, so GetTemplates reads the templates back in the same order.
    ''' </summary>
    Public Sub SetTemplates(ByRef tml() As TemplLay, ByRef numtml As Short, ByRef MatArr() As String, ByRef ColorMat() As Integer, ByRef numofmat As Short)
        On Error GoTo ErrorHandler1
        Dim i, j As Object
        Dim RR1 As DAO.Recordset
        RR1 = db.OpenRecordset("select * from RoadMaterialsTemplates")
        If RR1.RecordCount > 0 Then
            db.Execute("delete * from RoadMaterialsTemplates")
        End If
        RR1.Close()
        If numtml > 0 Then
            RR1 = db.OpenRecordset("RoadMaterialsTemplates", DAO.RecordsetTypeEnum.dbOpenTable)
            For i = 1 To numtml
                If tml(i).numofmaterials > 0 Then
                    For j = 1 To tml(i).numofmaterials
                        RR1.AddNew()
                        RR1.Fields("tmlid").Value = i
                        RR1.Fields("NameTml").Value = tml(i).tmlname
                        RR1.Fields("material").Value = tml(i).Materials(j).materialName
                        RR1.Fields("thick").Value = tml(i).Materials(j).thick
                        RR1.Fields("matid").Value = j
                        RR1.Update(1)
                    Next j
                End If
            Next i
            RR1.Close()
            RR1 = Nothing
        End If
        ' Materials are rewritten the same way, with Mid set to each entry's 1-based index in
        ' MatArr and ColorMat.
        RR1 = db.OpenRecordset("select * from RoadMaterials order by mid")
        If RR1.RecordCount > 0 Then
            db.Execute("delete *from RoadMaterials")
        End If
        RR1.Close()
        If numofmat > 0 Then
            RR1 = db.OpenRecordset("RoadMaterials", DAO.RecordsetTypeEnum.dbOpenTable)
            For i = 1 To numofmat
                RR1.AddNew()
                RR1.Fields("material").Value = MatArr(i)
                RR1.Fields("color").Value = ColorMat(i)
                RR1.Fields("Mid").Value = i
                RR1.Update(1)
            Next
            RR1.Close()
            RR1 = Nothing
        End If
        Exit Sub
ErrorHandler1:
        Call Err()
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Exit Sub
    End Sub
    ''' <summary>
    ''' List item k-1 holds the name of tml(k), so a selected index plus one gives the matching
    ''' template.
    ''' </summary>
    Public Sub FillStrLay(ByRef tml() As TemplLay, ByRef numoftml As Short)
        On Error GoTo ErrorHandler
        Dim j As Object
        With RoadSection.Strlay
            .Items.Clear()
            If numoftml > 0 Then
                For j = 1 To numoftml
                    .Items.Add(tml(j).tmlname)
                Next
            End If
        End With
        Exit Sub
ErrorHandler:
        Call Err()
        Exit Sub
    End Sub


End Module

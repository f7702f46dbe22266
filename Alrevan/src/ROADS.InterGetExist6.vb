' Loads a road's cross-section points from the EXIST1, BASIN1 and STRUCTURE1 tables of the shared
' DAO database into three parallel arrays of SectionDes3, one element per distinct station, plus a
' sublayer array matching the structure slots. The table prefix comes from ets or, when that is
' empty, from Globalvalue. InterGetExist6 first copies each recordset into an in-memory table,
' then runs one grouping pass per table, and finally writes the road name from Roadslist into
' element 0 and calls SortStrucDes when basin and structure stations fall out of step. The other
' routines read a height grid into RealH, load the LongDESR profile into Ld and INVERT, and blank
' one side's columns of a row in RoadSection.SectionsList.
Imports DAO

Partial Module ROADS
    ''' <summary>
    ''' Returns nothing on any path; results come back through the ByRef arrays and tot. The outputs
    ''' are emptied first, so when SectArray reports an RTot of zero all four are left as Nothing
    ''' and tot is unchanged.
    ''' </summary>
    Function InterGetExist6(ByRef kiam() As SectionDes3, ByRef metuch() As SectionDes3, ByRef Struc() As SectionDes3, ByRef tot As Short, ByRef ets As String, ByRef subl() As StrSublayers)
        On Error GoTo err_
        Dim i As Short, code
        Dim lhtach As Integer, rhtach As Integer, shtach As Integer
        Dim RightSide() As String, RightIndex() As Single, RTot As Short
        Dim Ly As DAO.Recordset, Lexist As DAO.Recordset, lbasin As DAO.Recordset, Lst As DAO.Recordset
        Dim pk As Object, st As Single, yesR As Object, yesst As Boolean, yesst2 As Boolean
        Dim Calibrate As Boolean
        Dim See As Single, progVal As Single, oldval As Single
        Dim ind As Object, countStr As Object
        Dim W19 As Short, passNo As Short

        Dim table() As SectionExistDesStruc, table2() As SectionExistDesStruc, table3() As SectionExistDesStruc
        Dim subtable() As StrSub

        Calibrate = True

        SectArray(Globalvalue, RightSide, RightIndex, RTot, Calibrate)
        kiam = Nothing
        metuch = Nothing
        Struc = Nothing
        subl = Nothing
        If RTot = 0 Then Exit Function

        ' Each output starts with RTot+1 initialized elements; the grouping passes below grow them
        ' when a table has more distinct stations than that.
        ReDim kiam(RTot)
        ReDim metuch(RTot)
        ReDim Struc(RTot)
        ReDim subl(RTot)
        For i = 0 To RTot
            kiam(i).Initialize()
            metuch(i).Initialize()
            Struc(i).Initialize()
            subl(i).Initialize()
        Next i

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim pref As String
        If ets <> "" Then
            pref = ets
        Else
            pref = Globalvalue
        End If
        ClearUnnesSections(RightIndex, RTot, pref)
        ' W19 = 1 tells the handler at err_ to resume past DAO error 3021 (no current record)
        ' while the tables are read and grouped; it is reset to 0 before the Roadslist lookup, so
        ' a missing road there ends the function through the cleanup branch.
        W19 = 1

        Dim tbl As TableDef
        ' A STRUCTURE1 table with fewer than seven fields gets a text field named layers appended,
        ' so the Layers read in the structure loop finds a column.
        If db.TableDefs(pref & "STRUCTURE1").Fields.Count < 7 Then
            tbl = db.TableDefs(pref & "STRUCTURE1")
            tbl.Fields.Append(tbl.CreateField("layers", DAO.DataTypeEnum.dbText))
            tbl = Nothing
        End If

        Lst = db.OpenRecordset("select * from " & pref & "names ")

        ' Only rows whose st is numeric are read, sorted by numeric station, so equal stations sit
        ' next to each other; the grouping passes rely on that to give each station one output
        ' slot.
        Lexist = db.OpenRecordset("SELECT * FROM  " & pref & "EXIST1 where isNumeric(st)=true ORDER BY  csng(st) asc")
        lbasin = db.OpenRecordset("SELECT * FROM  " & pref & "BASIN1 where isNumeric(st)=true  ORDER BY  csng(st) asc ")
        Ly = db.OpenRecordset("SELECT * FROM  " & pref & "STRUCTURE1 where isNumeric(st)=true  ORDER BY csng(st) asc")

        ' MoveLast then MoveFirst makes DAO report the full RecordCount, which sizes the tables
        ' below; an empty recordset is skipped because MoveLast would fail on it.
        If Ly.RecordCount <> 0 Then
            Ly.MoveLast()
            Ly.MoveFirst()
        End If
        If lbasin.RecordCount <> 0 Then
            lbasin.MoveLast()
            lbasin.MoveFirst()
        End If
        If Lexist.RecordCount <> 0 Then
            Lexist.MoveLast()
            Lexist.MoveFirst()
        End If

        oldval = 0
        i = 0
        If Lst.RecordCount <> 0 Then
            Lst.MoveLast()
            Lst.MoveFirst()
        End If

        If Not From3DModelsFlag Then
            ' The progress bar resumes from its current value only when that is strictly between 0
            ' and 100, and advances by 15/RTot; with RTot 5 the step is 3.
            If ew.ProgressBar.Value < 100 And ew.ProgressBar.Value > 0 Then progVal = ew.ProgressBar.Value
            If RTot <> 0 Then See = 15 / RTot
            If Not ew.ProgressBar.Visible Then
                ew.ProgressBar.Visible = True
            End If
        End If

        ' ReDim n gives n+1 elements. The loops below read only the filled indices, and
        ' entries with Elevation 0 add no points.
        ReDim table(Lexist.RecordCount)
        ReDim table2(lbasin.RecordCount)
        ReDim table3(Ly.RecordCount)
        ReDim subtable(Ly.RecordCount)


        lhtach = 0


        Do While Not Lexist.EOF
            table(lhtach).st = CSng(Lexist.Fields("st").Value)
            table(lhtach).Elevation = Val(Lexist.Fields("Elevation").Value)
            table(lhtach).INDEXPUT = CShort(Lexist.Fields("INDEXPUT").Value)
            table(lhtach).offset = Val(Lexist.Fields("offset").Value)
            Lexist.MoveNext()
            lhtach = lhtach + 1
        Loop
        rhtach = 0
        Do While Not lbasin.EOF
            table2(rhtach).st = CSng(lbasin.Fields("st").Value)
            table2(rhtach).Elevation = Val(lbasin.Fields("Elevation").Value)
            table2(rhtach).INDEXPUT = Val(lbasin.Fields("INDEXPUT").Value)
            table2(rhtach).offset = Val(lbasin.Fields("offset").Value)
            If Not IsDBNull(lbasin.Fields("Cover").Value) Then table2(rhtach).Cover = CShort(lbasin.Fields("Cover").Value)
            If Not IsDBNull(lbasin.Fields("wallblock").Value) Then
                Dim blockname As String = CStr(lbasin.Fields("wallblock").Value)
                table2(rhtach).WALL = NewBlockPath(blockname)
            Else
                ' A null wallblock is stored as a slash followed by spaces; that value is not
                ' empty, so it passes the WALL check in the pass below and is copied into the
                ' section. The structure loop does the same.
                table2(rhtach).WALL = "/                   "
            End If
            lbasin.MoveNext()
            rhtach = rhtach + 1
        Loop
        shtach = 0
        Do While Not Ly.EOF
            table3(shtach).st = CSng(Ly.Fields("st").Value)
            If IsDBNull(Ly.Fields("Elevation").Value) Then
                table3(shtach).Elevation = 0.0
            Else
                table3(shtach).Elevation = Ly.Fields("Elevation").Value
            End If
            table3(shtach).INDEXPUT = CShort(Ly.Fields("INDEXPUT").Value)
            ' A null or empty structure offset becomes -5000 and is still converted and stored in
            ' pass 3, whereas an elevation of 0 drops the point.
            If IsDBNull(Ly.Fields("offset").Value) OrElse Ly.Fields("offset").Value = "" Then
                table3(shtach).offset = -5000
            Else
                table3(shtach).offset = CSng(Ly.Fields("offset").Value)
            End If
            If Not IsDBNull(Ly.Fields("Cover").Value) Then table3(shtach).Cover = CShort(Ly.Fields("Cover").Value)
            If Not IsDBNull(Ly.Fields("wallblock").Value) Then
                Dim blockname As String = CStr(Ly.Fields("wallblock").Value)
                table3(shtach).WALL = NewBlockPath(blockname)
            Else
                table3(shtach).WALL = "/                   "
            End If
            ' subtable is filled in step with table3, so pass 3 can take the layers text for row
            ' ind by the same index.
            subtable(shtach).st = table3(shtach).st
            If Not IsDBNull(Ly.Fields("Layers").Value) Then
                subtable(shtach).sublayers = CStr(Ly.Fields("Layers").Value)
            End If
            Ly.MoveNext()
            shtach = shtach + 1
        Loop

        If Not From3DModelsFlag Then
            If progVal <= 100 Then ew.ProgressBar.Value = progVal
            progVal = progVal + See
        End If

        passNo = 1
        yesR = False
        ' Each pass walks its table once, and pk moves to the next output slot whenever the
        ' station differs from the previous row. For stations 0, 0, 20 the first two rows fill
        ' slot 0 and the third fills slot 1. The station test runs before the elevation test, so a
        ' station whose rows all have elevation 0 still takes a slot with no points.
        If lhtach <> 0 Then
            pk = -1
            st = -999999
            If yesR = False Then
                For ind = 0 To lhtach - 1
                    With table(ind)

                        If st <> .st Then
                            pk = pk + 1
                            st = .st
                            If pk > UBound(kiam) Then
                                ReDim Preserve kiam(UBound(kiam) + 1)
                                kiam(UBound(kiam)).Initialize()
                            End If
                        End If

                        If .Elevation <> 0 Then
                            ' Only INDEXPUT values from 1 to 81 pass this test. Each point lands
                            ' at position INDEXPUT-1, so INDEXPUT 1 is element 0.
                            If .INDEXPUT - 41 < 41 And .INDEXPUT - 41 > -41 Then
                                If .Elevation <> 0 Then kiam(pk).Elev(.INDEXPUT - 1) = MyCsng(ConvertPoint(.Elevation))
                                If .offset <> 0 Then kiam(pk).offset(.INDEXPUT - 1) = MyCsng(ConvertPoint(.offset))
                                kiam(pk).st = .st
                                kiam(pk).Slope(1) = 1
                                kiam(pk).Full = True
                            End If
                        End If
                    End With
                Next ind
                yesR = True
            End If
        End If

        yesR = False
        passNo = 2
        If rhtach <> 0 Then
            pk = -1
            st = -999999
            If yesR = False Then
                For ind = 0 To rhtach - 1
                    With table2(ind)

                        If st <> .st Then
                            pk = pk + 1
                            st = .st
                            If pk > UBound(metuch) Then
                                ReDim Preserve metuch(UBound(metuch) + 1)
                                metuch(UBound(metuch)).Initialize()
                            End If
                        End If

                        If .Elevation <> 0 Then
                            If .st = 0 Then yesst = True
                            If .Elevation <> 0 Then metuch(pk).Elev(.INDEXPUT - 1) = MyCsng(ConvertPoint(.Elevation))
                            ' Unlike the first pass, basin points store the offset even when it is
                            ' zero and also keep Cover, INDEXPUT and WALL for each point. There is
                            ' no INDEXPUT range check here.
                            metuch(pk).offset(.INDEXPUT - 1) = MyCsng(ConvertPoint(.offset))
                            metuch(pk).st = .st
                            If .Cover <> 0 Then metuch(pk).Cover(.INDEXPUT - 1) = .Cover
                            metuch(pk).INDEXPUT(.INDEXPUT - 1) = .INDEXPUT
                            If .WALL <> "" Then metuch(pk).WALL(.INDEXPUT - 1) = .WALL
                            metuch(pk).Slope(1) = 1
                            metuch(pk).Full = True

                        End If
                    End With
                Next ind
                yesR = True
            End If
        End If

        yesR = False
        passNo = 3

        If shtach <> 0 Then
            pk = -1
            st = -999999
            If yesR = False Then
                For ind = 0 To shtach - 1
                    With table3(ind)

                        If st <> .st Then
                            pk = pk + 1
                            st = .st
                            If pk > UBound(Struc) Then
                                ' Struc and subl are resized together so each structure slot keeps
                                ' a matching sublayer entry.
                                ReDim Preserve Struc(pk + 1)
                                Struc(pk + 1).Initialize()
                                ReDim Preserve subl(pk + 1)
                                subl(pk + 1).Initialize()
                            End If
                        End If

                        If .Elevation <> 0 Then
                            If .st = 0 Then yesst2 = True


                            Struc(pk).Elev(.INDEXPUT - 1) = MyCsng(ConvertPoint(.Elevation))
                            Struc(pk).offset(.INDEXPUT - 1) = MyCsng(ConvertPoint(.offset))

                            Struc(pk).st = .st
                            If .Cover <> 0 Then Struc(pk).Cover(.INDEXPUT - 1) = .Cover
                            Struc(pk).INDEXPUT(.INDEXPUT - 1) = .INDEXPUT
                            If .WALL <> "" Then Struc(pk).WALL(.INDEXPUT - 1) = .WALL

                            ' The layers text of row ind goes to the same point position in
                            ' subl(pk).
                            subl(pk).sublayers(.INDEXPUT - 1) = subtable(ind).sublayers



                            Struc(pk).Slope(1) = 1
                            Struc(pk).Full = True
                            ' count tallies the points stored for this station.
                            Struc(pk).count = Struc(pk).count + 1

                        End If
                    End With
                Next ind
                yesR = True
            End If
        End If

        W19 = 0

        ' tot reports the RTot from SectArray, not the number of slots the passes filled, which
        ' can be larger after the arrays grow.
        tot = RTot
        Lexist.Close()
        lbasin.Close()
        Ly.Close()
        Lst.Close()
        Lexist = Nothing
        lbasin = Nothing
        Ly = Nothing
        Lst = Nothing

        ' The road name is looked up through a parameterized query on Roadslist and written only
        ' to element 0 of each output array.
        Dim qdRoad As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS [pRoad] Text ( 255 ); select distinct * from Roadslist where road=[pRoad]")
        qdRoad.Parameters("pRoad").Value = pref
        Lexist = qdRoad.OpenRecordset()
        kiam(0).RoadName = Lexist.Fields("RoadName").Value
        metuch(0).RoadName = Lexist.Fields("RoadName").Value
        Struc(0).RoadName = Lexist.Fields("RoadName").Value
        Lexist.Close()
        qdRoad.Close()
        Lexist = Nothing
        Dim s_ As Boolean
        ' The two arrays are compared index by index up to the shorter one, and a single station
        ' mismatch triggers SortStrucDes. The check is skipped when either array has an upper
        ' bound of 0.
        If UBound(metuch) <> 0 And UBound(Struc) <> 0 Then
            For countStr = 0 To Math.Min(UBound(Struc), UBound(metuch))
                If Struc(countStr).st <> metuch(countStr).st Then
                    s_ = True : Exit For
                End If

            Next
        End If
        If s_ Then SortStrucDes(metuch, Struc)
        Exit Function
err_:
        ' Error 3021 resumes at the next statement only while W19 is 1. Any other error, or a 3021
        ' after W19 is reset, closes whichever recordsets are still set and exits, leaving the
        ' outputs as far as they were filled.
        Select Case Err.Number

            Case 3021
                If W19 = 1 Then Resume Next

            Case Else
        End Select
        code = 0
        If Not Lexist Is Nothing Then Lexist.Close()
        If Not lbasin Is Nothing Then lbasin.Close()
        If Not Ly Is Nothing Then Ly.Close()
        If Not Lst Is Nothing Then Lst.Close()
        Exit Function

    End Function
    ''' <summary>
    ''' Reads grid rows 1 through rows-2 into RealH, skipping row 0 and the last row: column 3 goes
    ''' through makeC into RealH(i,1) and column 2 through MyCsng into RealH(i,2). A row with an
    ''' empty column 3 keeps 0 in both. Error 13 resumes at the next statement, so a non-numeric
    ''' cell leaves its slot at 0. Any other error ends the routine with RealH partly filled.
    ''' </summary>
    Sub GetRealH(ByRef ob1 As Object, ByRef RealH(,) As Single)
        On Error GoTo err_
        Dim i As Short
        With ob1
            .Col = 3               ' Height
            ReDim RealH(.rows - 2, 3)
            For i = 1 To .rows - 2
                ob1.row = i
                .Col = 3
                If .Text <> "" Then
                    RealH(i, 1) = CSng(makeC(.Text))
                    .Col = 2
                    RealH(i, 2) = MyCsng(.Text)
                End If

            Next i
        End With
        Exit Sub
err_:
        If Err.Number = 13 Then Resume Next
    End Sub
    ''' <summary>
    ''' Loads the LongDESR rows for Globalvalue, ordered by indexput, into Ld (converted stations)
    ''' and INVERT (elevations, 0 when null), starting at index 1. Rows with a null st are skipped,
    ''' and num counts the kept ones. Returns True when the query has rows and False when it is
    ''' empty. On an error other than 91 or 9 it returns nothing.
    ''' </summary>
    Function getDataditchR2(ByRef Ld() As Single, ByRef INVERT() As Single, ByRef num As Short)
        On Error GoTo ey
        Dim rs As DAO.Recordset, field
        Dim table As String
        table = "LongDESR"
        Dim qdRoad As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS [pRoad] Text ( 255 ); select distinct * from " & table & " WHERE ROAD=[pRoad] order by indexput")
        qdRoad.Parameters("pRoad").Value = Globalvalue
        rs = qdRoad.OpenRecordset()
        num = 0
        Dim ele As Object, pk As Object, lnstapk As Object, rnstapk As Object
        ele = 0
        pk = 0
        lnstapk = 0
        rnstapk = 0
        If rs.RecordCount <> 0 Then
            rs.MoveLast()
            rs.MoveFirst()
            ' Slot 0 is left unused, and sizing to RecordCount gives one slot for each row after
            ' it.
            ReDim Ld(rs.RecordCount)
            ReDim INVERT(rs.RecordCount)
            For i As Short = 1 To CShort(rs.RecordCount)
                If Not IsDBNull(rs.Fields("st").Value) Then
                    num = num + 1
                    Ld(num) = ConvertPoint(rs.Fields("st").Value)
                    If Not IsDBNull(rs.Fields("Elevation").Value) Then
                        INVERT(num) = MyCsng(rs.Fields("Elevation").Value)
                    Else
                        INVERT(num) = 0
                    End If
                End If
                rs.MoveNext()
            Next i
            getDataditchR2 = True
            ' A trailing -5000 station is dropped. Slot num holds the last station.
            If Ld(num) = -5000 Then
                Ld(num) = 0
                num = num - 1
            End If
            ' Trimming to num+1 keeps slot 0 plus the kept stations. With 4 rows, one of them with
            ' a null st, num is 3 and each array ends with 4 elements. If every st is null, num
            ' stays 0 and the function still returns True with a single element.
            Array.Resize(Ld, num + 1) : Array.Resize(INVERT, num + 1)
        Else
            getDataditchR2 = False

        End If
        rs.Close()
        qdRoad.Close()
        Exit Function
ey:
        ' Error 91 or 9 grows both arrays to num+20, keeping their contents, and Resume retries
        ' the statement that failed.
        If Err.Number = 91 Or Err.Number = 9 Then
            ReDim Preserve Ld(num + 20)
            ReDim Preserve INVERT(num + 20)
            Resume
        End If
        ele = 0
    End Function
    ''' <summary>
    ''' Blanks columns 4 to 7 of row row1 in RoadSection.SectionsList when W19 is 1, or columns 8 to
    ''' 11 when it is 2; any other W19 leaves the grid unchanged. The grid's current row and column
    ''' are left on the last cell cleared.
    ''' </summary>
    Public Function ClearSidesRow(ByRef W19 As Short, ByRef row1 As Object)
        Dim c As Short
        With RoadSection.SectionsList
            If W19 = 1 Then
                .row = row1
                For c = 4 To 7
                    .col = c : .Text = ""
                Next
            ElseIf W19 = 2 Then
                .row = row1
                For c = 8 To 11
                    .col = c : .Text = ""
                Next
            End If
        End With
    End Function

End Module

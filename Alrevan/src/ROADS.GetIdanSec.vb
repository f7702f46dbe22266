' Imports cross-section survey data and road centerline points into the project database.
' GetIdanSec reads lines from the already-open file number 3 and groups consecutive lines by
' station. It sorts each station's points by offset, writes them to the section or layer table,
' refreshes the section grid, rearranges negative offsets and widens the road's stored offset
' range. It stops at the first line whose three-character prefix differs from the one before and
' hands that line back in aaa, so a further call continues with the next group. FindDist builds
' cumulative stations along intersection points, SaveCLdata replaces a road's stored intersection
' points, and CreateEmptySection writes a placeholder DXF drawing.
Partial Module ROADS

    ''' <summary>
    ''' Writes long1.dxf under AppPath as a minimal DXF with only an ENTITIES section holding two
    ''' LINE entities on layer NONE, from (10,10) to (50,10) and from (10,10) to (10,50). Unit 20 is
    ''' closed first so the handle is free even if an earlier write left it open.
    ''' </summary>
    Public Sub CreateEmptySection()
        FileClose(20)
        FileOpen(20, AppPath & "\long1.dxf", OpenMode.Output)
        PrintLine(20, "0")
        PrintLine(20, "SECTION")
        PrintLine(20, "2")
        PrintLine(20, "ENTITIES")
        PrintLine(20, "0")
        PrintLine(20, "LINE")
        PrintLine(20, "8")
        PrintLine(20, "NONE")
        ' Group codes 10 and 20 give the start X and Y, and 11 and 21 give the end X and Y.
        PrintLine(20, "10")
        PrintLine(20, "10")
        PrintLine(20, "20")
        PrintLine(20, "10")
        PrintLine(20, "11")
        PrintLine(20, "50")
        PrintLine(20, "21")
        PrintLine(20, "10")
        PrintLine(20, "0")
        PrintLine(20, "LINE")
        PrintLine(20, "8")
        PrintLine(20, "NONE")
        PrintLine(20, "10")
        PrintLine(20, "10")
        PrintLine(20, "20")
        PrintLine(20, "10")
        PrintLine(20, "11")
        PrintLine(20, "10")
        PrintLine(20, "21")
        PrintLine(20, "50")
        PrintLine(20, "0")
        PrintLine(20, "ENDSEC")
        PrintLine(20, "0")
        PrintLine(20, "EOF")
        FileClose(20)
    End Sub
    ''' <summary>
    ''' str2 names the target table after the Globalvalue prefix, and aaa carries the first line of
    ''' the next group in and out. When newstation is numeric, it replaces the file's stations with
    ''' a running chainage starting at that value. Results go to the database, the RoadSection grid
    ''' and the roads list.
    ''' </summary>
    Public Function GetIdanSec(ByRef fname As String, ByRef str2 As String, ByRef aaa As String, Optional newstation As String = "")
        Dim I, k As Object, sections As Section, line As String, iStart, iEnd As Single
        Dim xGetSec, xName As DAO.Recordset
        Dim j As Short, xitemp As String, changed As Boolean, stact As String, startZ, cstation, stationStep As Single
        Dim JJ As Short, flay As Single, LayerName As String, usestation As Boolean, GSizeH As Short, roadR As DAO.Recordset, roadNo As Short
        Dim errCode, errLast As Object

        sections.Initialize()
        usestation = False
        ' With newstation "1000", cstation starts at 1000 and each later station change adds the
        ' difference between file stations, so file stations 20, 40 and 70 become 1000, 1020 and
        ' 1050.
        If newstation <> "" AndAlso IsNumeric(newstation) Then
            usestation = True
            cstation = MODULE11.MyCsng(newstation)
        End If
        ' Any error from here on clears the error code and resumes at the following statement, so
        ' a failed step is skipped rather than ending the import.
        On Error GoTo wlk
        ' Sentinel meaning no station has been read yet; compared as -5000.55F, it keeps the first
        ' station from adding a step or flushing an empty section.
        startZ = -5000.55
        Cursor.Current = Cursors.WaitCursor
        iStart = 0
        iEnd = 0
        xGetSec = db.OpenRecordset(Globalvalue & str2)
        xName = db.OpenRecordset(Globalvalue & "names") 'FiLL Empty Names

        Dim audioCount As Short, audiomax As Short

        ' For the layers table, the layer name comes from the list chosen by W19 (all, design or
        ' structure layers) at index W191 and is stored with every written point.
        If str2 = "sectLayers" Then
            Select Case W19
                Case 0 : LayerName = RoadSect.AllLayers(W191).LayerName
                Case 1 : LayerName = RoadSect.AllDesignLayers(W191).LayerName
                Case 2 : LayerName = RoadSect.AllStructureLayers(W191).LayerName
            End Select
        End If

        ' A line left over from the previous call is handled first by jumping into the loop body
        ' at label 55, before any new line is read.
        If Trim(aaa) <> "" Then line = aaa : GoTo 55
        GSizeH = 1 : audioCount = -40


        While Not EOF(3)
            line = ""
            line = LineInput(3)
            If line <> "" Then ' if not end of line do
55:             xitemp = Left(line, 3)
                ' Group boundary: when the first three characters change, the line is saved in aaa
                ' for the next call and reading stops, leaving file 3 after that line.
                If xitemp <> stact And stact <> "" Then aaa = line : Exit While
                stact = xitemp


                ' The station is read from the nine characters starting at column 12.
                flay = MODULE11.MyCsng(Trim(Mid(line, 12, 9)))  'currnt station

                ' Start of a new station: the per-station counters reset and j numbers the station
                ' in reading order.
                If flay <> startZ Then ' if change key
                    GSizeH = 1 : audioCount = -40 : changed = False
                    j = j + 1
                    If usestation Then
                        If startZ <> -5000.55F Then
                            stationStep = flay - startZ
                            cstation = cstation + stationStep
                        End If
                    End If

                    xName.Close()
                    If usestation Then
                        ' Name records are keyed by station divided by 100 and compared as text,
                        ' so chainage 1020 looks up st='10.2'.
                        xName = db.OpenRecordset("select * from " & Globalvalue & "names where st='" & cstation / 100 & "' order by indexput") 'FiLL Empty Names
                    Else
                        xName = db.OpenRecordset("select * from " & Globalvalue & "names where st='" & flay / 100 & "' order by indexput") 'FiLL Empty Names
                    End If
                    ' Only a station with no existing name record gets one, numbered j, with the
                    ' name taken from the seven characters at column 4 and an empty hide1.
                    If xName.RecordCount = 0 Then
                        xName.AddNew()
                        xName.Fields("INDEXPUT").Value = j
                        If usestation Then
                            xName.Fields("st").Value = cstation / 100
                        Else
                            xName.Fields("st").Value = flay / 100
                        End If

                        xName.Fields(1).Value = Trim(Mid(line, 4, 7))
                        xName.Fields("hide1").Value = ""

                        xName.Update()
                    End If

                    ' When leaving a previous station, its collected points are flushed before the
                    ' new station's points are filled.
                    If startZ <> flay And startZ <> -5000.55F Then
                        ' Bubble sort over the 81 slots putting offsets in ascending order; offset
                        ' and elevation move together, and a slot is moved down only when its
                        ' INDEXPUT is nonzero.
                        For JJ = 80 To 0 Step -1
                            For audiomax = JJ To 1 Step -1
                                If sections.offset(audiomax) < sections.offset(audiomax - 1) And sections.INDEXPUT(audiomax) <> 0 Then SWAP(sections.offset(audiomax), sections.offset(audiomax - 1)) : SWAP(sections.Elev(audiomax), sections.Elev(audiomax - 1))
                            Next
                        Next
                        'Now FIll in Table Offset
                        audioCount = 1
                        For I = 1 To 81
                            ' Only slots with both a nonzero elevation and a nonzero INDEXPUT are
                            ' written, so empty slots and points at elevation 0 are skipped. The
                            ' layers table uses Elev, NameL and typeL, while other tables use
                            ' Elevation.
                            If sections.Elev(I - 1) <> 0 And sections.INDEXPUT(I - 1) <> 0 Then
                                xGetSec.AddNew()
                                xGetSec.Fields("INDEXPUT").Value = sections.INDEXPUT(I - 1)
                                xGetSec.Fields("offset").Value = sections.offset(I - 1)
                                xGetSec.Fields("st").Value = sections.st
                                If str2 = "sectLayers" Then
                                    xGetSec.Fields("Elev").Value = sections.Elev(I - 1)
                                    xGetSec.Fields("NameL").Value = LayerName
                                    xGetSec.Fields("typeL").Value = W19
                                Else
                                    xGetSec.Fields("Elevation").Value = sections.Elev(I - 1)
                                End If
                                xGetSec.Update()
                            End If
                        Next
                        ' Clearing the arrays lets the next station start from empty slots.
                        Array.Clear(sections.Elev, 0, sections.Elev.Length)
                        Array.Clear(sections.INDEXPUT, 0, sections.INDEXPUT.Length)
                        Array.Clear(sections.offset, 0, sections.offset.Length)

                    End If

                    startZ = flay
                End If

                ' Each line's points are added to sections under either the running chainage or
                ' the file station, with changed, GSizeH, iStart and iEnd passed along.
                If usestation Then
                    FILLinARRCSoutNew(xName, sections, line, changed, cstation, iEnd, iStart, GSizeH)
                Else
                    FILLinARRCSoutNew(xName, sections, line, changed, flay, iEnd, iStart, GSizeH)
                End If

            End If
        End While
        xName.Close()

        ' After the last line, the final station is still held in sections and is sorted and
        ' written the same way.
        For JJ = 80 To 0 Step -1
            For audiomax = JJ To 1 Step -1
                If sections.offset(audiomax) < sections.offset(audiomax - 1) And sections.INDEXPUT(audiomax) <> 0 Then SWAP(sections.offset(audiomax), sections.offset(audiomax - 1)) : SWAP(sections.Elev(audiomax), sections.Elev(audiomax - 1))
            Next
        Next
        'Now FIll in Table Offset
        audioCount = 1
        For I = 1 To 81
            If sections.Elev(I - 1) <> 0 And sections.INDEXPUT(I - 1) <> 0 Then
                xGetSec.AddNew()
                xGetSec.Fields("INDEXPUT").Value = sections.INDEXPUT(I - 1)
                xGetSec.Fields("offset").Value = sections.offset(I - 1)
                xGetSec.Fields("st").Value = sections.st
                If str2 = "sectLayers" Then
                    xGetSec.Fields("Elev").Value = sections.Elev(I - 1)
                    xGetSec.Fields("NameL").Value = LayerName
                    xGetSec.Fields("typeL").Value = W19
                Else
                    xGetSec.Fields("Elevation").Value = sections.Elev(I - 1)
                End If
                xGetSec.Update()
            End If
        Next

        Array.Clear(sections.Elev, 0, sections.Elev.Length)
        Array.Clear(sections.INDEXPUT, 0, sections.INDEXPUT.Length)
        Array.Clear(sections.offset, 0, sections.offset.Length)

        ' For exist1 only the design slopes are refreshed; for other tables the section grid is
        ' rebuilt from every name record.
        If str2 = "exist1" Then
            'just  refresh slope list
            RoadSectLayers.SaveAllDesignSlope()

        Else

            xName = db.OpenRecordset(Globalvalue & "names")
            If xName.RecordCount <> 0 Then xName.MoveFirst()
            With RoadSection
                .SectionsList.Redraw = False
                .SectionsList.Rows = 1
                If xName.RecordCount > 0 Then
                    For k = 0 To xName.RecordCount - 1
                        If Not IsDBNull(xName.Fields(1).Value) Then
                            ' Rows are added only for names whose second field is not null. Column
                            ' 1 gets that name, column 2 the first field, and columns 4 to 11 the
                            ' design and side slopes when present.
                            .SectionsList.Rows = .SectionsList.Rows + 1 : .SectionsList.col = 1 : .SectionsList.row = .SectionsList.Rows - 1 : .SectionsList.Text = xName.Fields(1).Value
                            .SectionsList.col = 2 : If Not IsDBNull(xName.Fields(0).Value) Then .SectionsList.Text = xName.Fields(0).Value
                            .SectionsList.col = 4 : If Not IsDBNull(xName.Fields("dslopelc").Value) Then .SectionsList.Text = xName.Fields("dslopelc").Value
                            .SectionsList.col = 5 : If Not IsDBNull(xName.Fields("dslopelf").Value) Then .SectionsList.Text = xName.Fields("dslopelf").Value
                            .SectionsList.col = 6 : If Not IsDBNull(xName.Fields("dsloperc").Value) Then .SectionsList.Text = xName.Fields("dsloperc").Value
                            .SectionsList.col = 7 : If Not IsDBNull(xName.Fields("dsloperf").Value) Then .SectionsList.Text = xName.Fields("dsloperf").Value
                            .SectionsList.col = 8 : If Not IsDBNull(xName.Fields("sslopelc").Value) Then .SectionsList.Text = xName.Fields("sslopelc").Value
                            .SectionsList.col = 9 : If Not IsDBNull(xName.Fields("sslopelf").Value) Then .SectionsList.Text = xName.Fields("sslopelf").Value
                            .SectionsList.col = 10 : If Not IsDBNull(xName.Fields("ssloperc").Value) Then .SectionsList.Text = xName.Fields("ssloperc").Value
                            .SectionsList.col = 11 : If Not IsDBNull(xName.Fields("ssloperf").Value) Then .SectionsList.Text = xName.Fields("ssloperf").Value
                        End If
                        xName.MoveNext()
                    Next
                End If
                .SectionsList.Redraw = True
            End With

            xName.Close()
            xName = Nothing
        End If

        xName = db.OpenRecordset(Globalvalue & "names")
        ' For the layers table, ArrangeInLayerNeg is called once for each name record with its
        ' station; other tables get one ArrangeNeg call.
        If str2 = "sectLayers" Then
            If xName.RecordCount > 0 Then
                xName.MoveFirst()
                For I = 1 To xName.RecordCount

                    RoadSectLayers.ArrangeInLayerNeg(xName.Fields("st").Value, Globalvalue & str2, LayerName)
                    xName.MoveNext()
                Next
            End If
        Else
            ArrangeNeg(xName, Globalvalue & str2)
        End If

        xName.Close() : xName = Nothing
        xGetSec.Close() : xGetSec = Nothing

        roadR = db.OpenRecordset("roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' MoveLast before MoveFirst makes the DAO dynaset's RecordCount cover all rows, which
        ' bounds the search for the selected road.
        roadR.MoveLast() : roadR.MoveFirst()

        For roadNo = 0 To roadR.RecordCount
            If roadR.Fields("RoadName").Value = Trim(RoadNames((RoadSection.Roadselect.Text))) Then Exit For
            roadR.MoveNext()
        Next
        roadR.Edit()

        ' The road's stored range only grows: field 3 keeps the larger of itself and iEnd, and
        ' field 4 the smaller of itself and iStart. The matching textboxes show each new limit;
        ' stored 12 and 0 with iEnd 15 and iStart -8 become 15 and -8.
        If roadR.Fields(3).Value < iEnd Then roadR.Fields(3).Value = iEnd : RoadSection.Right5.Text = iEnd
        If roadR.Fields(4).Value > iStart Then roadR.Fields(4).Value = iStart : RoadSection.Left5.Text = iStart
        roadR.Update()
        roadR.Close() : roadR = Nothing

        Exit Function
wlk:    errCode = errLast : errCode = Err.Number : errCode = 0 : Resume Next

    End Function

    ''' <summary>
    ''' Fills Station with the cumulative distance along points 1 to nIP. ReDim zeroes the array, so
    ''' Station(1) is 0 and index 0 is unused. With leg lengths 5 and 6 from geom.dist, three points
    ''' get 0, 5 and 11.
    ''' </summary>
    Public Sub FindDist(ByRef xIP() As Double, ByRef yIP() As Double, ByRef nIP As Short, ByRef Station() As Single)
        Dim j As Short
        ReDim Station(nIP)
        For j = 2 To nIP
            Station(j) = Station(j - 1) + geom.dist(xIP(j - 1), yIP(j - 1), xIP(j), yIP(j))
        Next
    End Sub

    ''' <summary>
    ''' Replaces the stored intersection points of one road in TableName with nIP rows taken from
    ''' the 1-based arrays.
    ''' </summary>
    Public Sub SaveCLdata(ByRef Road As String, ByRef nameIP() As String, ByRef xIP() As Double, ByRef yIP() As Double, ByRef r() As Single, ByRef clo() As Single, ByRef clo2() As Single, ByRef nIP As Short, ByRef TableName As String)
        Dim rs As DAO.Recordset, j As Object, qd As DAO.QueryDef
        On Error GoTo wlk
        If TableName = "Oldcenterlines" Then AddToDB()

        ' Road is passed as a query parameter rather than joined into the SQL, and a Nothing Road
        ' is sent as an empty string. Existing rows are deleted only if the select finds any.
        qd = db.CreateQueryDef("", "PARAMETERS pRoad Text; select * from " & TableName & " where road = pRoad order by indexput")
        qd.Parameters("pRoad").Value = If(Road, "")
        rs = qd.OpenRecordset()
        If rs.RecordCount > 0 Then
            qd = db.CreateQueryDef("", "PARAMETERS pRoad Text; delete * from " & TableName & " where road = pRoad")
            qd.Parameters("pRoad").Value = If(Road, "")
            qd.Execute()
        End If
        rs.Close() : rs = Nothing

        rs = db.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If nIP > 0 Then
            For j = 1 To nIP
                rs.AddNew()
                rs.Fields("Road").Value = Road
                rs.Fields("INDEXPUT").Value = j
                rs.Fields("ip").Value = nameIP(j)
                rs.Fields("X").Value = xIP(j)
                rs.Fields("Y").Value = yIP(j)
                ' Clot, radius and ClotOut are set only when nonzero, so zero values leave those
                ' fields empty.
                If clo(j) <> 0 Then rs.Fields("Clot").Value = clo(j)
                If r(j) <> 0 Then rs.Fields("radius").Value = r(j)
                If clo2(j) <> 0 Then rs.Fields("ClotOut").Value = clo2(j)
                rs.Update()
            Next
        End If
        rs.Close() : rs = Nothing
        Exit Sub
' On any error the message is shown and the open recordset closed; rows already added stay in the
' table.
wlk:    MsgBox(Err.Description, MsgBoxStyle.Critical, "Error message")
        If rs IsNot Nothing Then rs.Close()
    End Sub

End Module

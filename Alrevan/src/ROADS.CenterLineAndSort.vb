' Loads road centerline points (coordinates, radii and entry/exit clothoid values) from DAO tables
' into parallel 1-based arrays, works out a road's total length, and reorders the rows of a grid
' control by its first column. Getcl reopens the project database and turns a road name into the
' road key it stores in Globalvalue. GetLength reads that same key, and GetRoad uses it through
' the module-level db without opening the database itself. Both pass their loaded arrays to
' OnCenterLine, which returns the length in its last argument. MySortMain stands apart: it reads
' and writes grid cells through the late-bound Ob5.
Option Strict Off
Option Explicit On

Imports log4net
Imports GEOMETRY

Partial Module ROADS

    ''' <summary>
    ''' Fills the ByRef arrays for one road from the table named in tabname, ordered by INDEXPUT,
    ''' and returns in nIP the number of points stored from index 1. Rows whose second field is null
    ''' are skipped and take no slot. When no rows match, none of the outputs are touched; on an
    ''' error nIP is reset to 0.
    ''' </summary>
    Public Sub GetCLFull(ByRef Road As String, ByRef nameIP() As String, ByRef xIP() As Double, ByRef yIP() As Double, ByRef r() As Single, ByRef clo() As Single, ByRef clo2() As Single, ByRef nIP As Short, ByRef tabname As String)
        Dim cl As DAO.Recordset
        Dim qd As Object
        Dim i As Object


        On Error GoTo error_Renamed
        ' Apostrophes in Road are doubled so the name fits inside the quoted SQL literal; tabname
        ' goes in unquoted as a table name.
        qd = db.CreateQueryDef("", "select distinct *  " & _
        "from " & tabname & " WHERE road='" & Replace(Road, "'", "''") & "' ORDER BY INDEXPUT")
        cl = qd.OpenRecordset
        qd.Close()
        qd = Nothing

        If cl.RecordCount > 0 Then
            ' Moving to the last record first makes DAO's RecordCount cover the whole set rather
            ' than only the rows visited so far.
            cl.MoveLast()
            cl.MoveFirst()
            ' ReDim to RecordCount gives indices 0..RecordCount with index 0 unused, so 5 rows
            ' give arrays 0..5 with points in 1..5.
            ReDim xIP(cl.RecordCount)
            ReDim yIP(cl.RecordCount)
            ReDim r(cl.RecordCount)
            ReDim clo(cl.RecordCount)
            ReDim clo2(cl.RecordCount)
            ReDim nameIP(cl.RecordCount)
            nIP = 0

            For i = 0 To cl.RecordCount - 1

                ' A column that is null leaves its slot at the default 0 or empty value, while the
                ' point still counts.
                If Not IsDBNull(cl.Fields(1).Value) Then
                    nIP = nIP + 1
                    If Not IsDBNull(cl.Fields("ip").Value) Then nameIP(nIP) = cl.Fields("ip").Value
                    If Not IsDBNull(cl.Fields("X").Value) Then xIP(nIP) = cl.Fields("X").Value
                    If Not IsDBNull(cl.Fields("Y").Value) Then yIP(nIP) = cl.Fields("Y").Value
                    If Not IsDBNull(cl.Fields("radius").Value) Then r(nIP) = cl.Fields("radius").Value
                    If Not IsDBNull(cl.Fields("Clot").Value) Then clo(nIP) = cl.Fields("Clot").Value
                    If Not IsDBNull(cl.Fields("ClotOut").Value) Then clo2(nIP) = cl.Fields("ClotOut").Value
                End If
                cl.MoveNext()
            Next

        End If
        cl.Close()
        cl = Nothing
        Exit Sub
error_Renamed:
        Err()
        If Not cl Is Nothing Then cl.Close()
        cl = Nothing
        nIP = 0

    End Sub
    ''' <summary>
    ''' Finds the road key for RoadName, stores it in Globalvalue, and loads that road's CENTERLINES
    ''' points into X, Y and r by field position 2, 3 and 4. Returns True only when the whole load
    ''' finishes; any error, including MoveLast on an empty result, returns False.
    ''' </summary>
    Public Function Getcl(ByRef X() As Double, ByRef Y() As Double, ByRef r() As Single, ByRef nIP As Short, ByVal RoadName As String) As Boolean
        Dim cl As DAO.Recordset
        Dim i, j As Short
        Dim SqlText As String

        On Error GoTo err_
        ws = Nothing
        ' Any open database is closed and the project's ".rod" file is reopened, so later calls
        ' that use db work on this file.
        If DbOpen AndAlso Not db Is Nothing Then db.Close()
        db = Nothing
        ws = DAODBEngine_definst.Workspaces(0)

        db = ws.OpenDatabase(project & ".rod")
        DbOpen = True

        cl = db.OpenRecordset("select distinct road,roadname from roadslist where road='" & Replace(RoadName, "'", "''") & "' ")
        ' If no roadslist row matches, Globalvalue keeps its earlier value and False is returned.
        If cl.RecordCount > 0 Then
            cl.MoveFirst()
            Globalvalue = cl.Fields(0).Value
            cl.Close()
            cl = Nothing
        Else
            cl.Close()
            cl = Nothing
            Exit Function
        End If

        SqlText = Globalvalue
        cl = db.OpenRecordset("select distinct *  " & _
        "from CENTERLINES WHERE road='" & Replace(SqlText, "'", "''") & "' ORDER BY INDEXPUT")
        cl.MoveLast()
        ReDim X(cl.RecordCount)
        ReDim Y(cl.RecordCount)
        ReDim r(cl.RecordCount)

        ' i is the next slot to fill. After a filled row the loop exits at EOF before i moves on,
        ' so i ends as the last filled index.
        i = 1
        cl.MoveFirst()

        For j = 1 To cl.RecordCount


            If Not IsDBNull(cl.Fields(1).Value) Then
                If Not IsDBNull(cl.Fields(2).Value) Then X(i) = cl.Fields(2).Value
                If Not IsDBNull(cl.Fields(3).Value) Then Y(i) = cl.Fields(3).Value
                If Not IsDBNull(cl.Fields(4).Value) Then r(i) = cl.Fields(4).Value
                cl.MoveNext()
                If cl.EOF Then Exit For
                i = i + 1
            Else
                cl.MoveNext()
                ' When the final record is skipped, i has already moved past the last filled slot,
                ' so it is pulled back. Example: row A is filled and row B is null; A leaves i=2,
                ' and B brings it back to 1, so nIP=1.
                If cl.EOF AndAlso i > 1 Then i = i - 1
            End If
        Next j

        nIP = i
        cl.Close()
        cl = Nothing
        Getcl = True
        Exit Function
err_:
        i = 0
        If Not cl Is Nothing Then cl.Close()
        cl = Nothing


    End Function
    ''' <summary>
    ''' Checks whether the non-blank values in column 1 of grid Ob5 are in ascending order and, if
    ''' not, sorts the rows by that column and lays them out around row 41. It scans rows 23..59
    ''' when Exclude is 0, otherwise rows 2..80.
    ''' </summary>
    Function MySortMain(ByRef Ob5 As Object) As Object
        Dim TabProo(4, 80) As String
        Dim xx, nCols, nRows, RowStart, k, j, i As Short

        Dim strT As String
        Dim Rows As Short
        Dim nTab As Short
        Dim FoundOK As Boolean
        Dim parameters As GeneralParameters.Parameters
        On Error GoTo err_
        generalParam.readparameters(parameters)
        Dim ExcludeT As String = ""
        Dim Precision As Short
        Dim ExcludeV As Short
        GetSmoot(Rows, strT, Precision, ExcludeV, ExcludeT)
        Exclude = ExcludeV
        If Exclude = 0 Then
            RowStart = 23
            Rows = 59
        Else
            RowStart = 2
            Rows = 80
        End If
        ' With EleDH at 1 and CSele set, only the Exist grids are processed; the others return
        ' before Redraw is changed.
        If EleDH = 1 And CSele And Ob5.Name <> "Exist" And Ob5.Name <> "ExistInsert" And Ob5.Name <> "ExistInsertR" Then Exit Function
        With Ob5
            .Redraw = False

            .Col = 1
            ' Finds the first non-blank value. The next loop sets FoundOK at the first value
            ' smaller than the non-blank value before it, compared through MyCsng, so a grid
            ' already in order is left unchanged.
            For i = RowStart To Rows
                .row = i
                If Trim(.Text) <> "" Then
                    strT = .Text
                    Exit For
                End If

            Next
            For j = i + 1 To Rows
                .row = j
                If Trim(.Text) <> "" Then
                    If MyCsng(.Text) < MyCsng(strT) Then
                        FoundOK = True
                        Exit For
                    Else
                        strT = .Text
                    End If
                End If
            Next

            If FoundOK Then

                ' Exist grids use two columns, all others four; only these columns are copied,
                ' cleared and rewritten.
                If .Name = "Exist" Or .Name = "ExistInsert" Or .Name = "ExistInsertR" Then
                    nCols = 2
                Else
                    nCols = 4
                End If


                If .Name = "DesInsert" Or .Name = "StructInsert" Then xx = 3
                If .Name = "DesInsertR" Or .Name = "StructInsertR" Then xx = 3


                nTab = 0


                ' Non-blank rows are gathered into TabProo(column, n) with n counting from 1;
                ' TabProo holds up to 80 rows.
                For i = RowStart To Rows
                    .row = i
                    .Col = 1

                    If Trim(.Text) <> "" Then
                        nTab = nTab + 1
                        For j = 1 To nCols
                            .Col = j
                            TabProo(j, nTab) = .Text
                        Next
                    End If


                Next
                If nTab > 1 Then
                    '  sort ascending
                    For k = 1 To nTab - 1
                        For j = k + 1 To nTab
                            If MyCsng(TabProo(1, k)) > MyCsng(TabProo(1, j)) Then
                                For i = 1 To nCols
                                    strT = TabProo(i, k)
                                    TabProo(i, k) = TabProo(i, j)
                                    TabProo(i, j) = strT
                                Next i
                            End If
                        Next j
                    Next
                    For i = RowStart To Rows
                        .row = i
                        For j = 1 To nCols
                            .Col = j
                            .Text = ""
                        Next
                    Next
                    ' j becomes the index of the first key that is zero or positive, or nTab+1
                    ' when every key is negative.
                    For j = 1 To nTab
                        If MyCsng(TabProo(1, j)) >= 0 Then Exit For

                    Next
                    ' Negative keys end at row 40 and fill upward, a zero key sits at row 41, and
                    ' positive keys start at row 42. Example: keys -20, -10, 0, 15 give j=3, so
                    ' rows 39 and 40 get -20 and -10, row 41 gets 0 and row 42 gets 15.
                    If j > nTab Then
                        nRows = 40
                        For i = nTab To 1 Step -1
                            .row = nRows
                            For xx = 1 To nCols
                                .Col = xx
                                .Text = TabProo(xx, i)
                            Next
                            nRows = nRows - 1
                        Next

                    ElseIf MyCsng(TabProo(1, j)) = 0 Then
                        nRows = 40
                        For i = j - 1 To 1 Step -1

                            .row = nRows
                            For xx = 1 To nCols
                                .Col = xx
                                .Text = TabProo(xx, i)
                            Next
                            nRows = nRows - 1
                        Next

                        .row = 41
                        For xx = 1 To nCols
                            .Col = xx
                            .Text = TabProo(xx, j)
                        Next
                        nRows = 42
                        For i = j + 1 To nTab
                            .row = nRows
                            For xx = 1 To nCols
                                .Col = xx
                                .Text = TabProo(xx, i)
                            Next
                            nRows = nRows + 1
                        Next

                    Else
                        ' With no zero key, row 41 stays blank and the keys from j onward start at
                        ' row 42.
                        nRows = 40
                        For i = j - 1 To 1 Step -1
                            .row = nRows
                            For xx = 1 To nCols
                                .Col = xx
                                .Text = TabProo(xx, i)

                            Next
                            nRows = nRows - 1
                        Next
                        nRows = 42
                        For i = j To nTab
                            .row = nRows
                            For xx = 1 To nCols
                                .Col = xx
                                .Text = TabProo(xx, i)

                            Next
                            nRows = nRows + 1

                        Next i
                    End If
                End If
            End If
            .Redraw = True
            .Refresh()
        End With


        Exit Function
err_:
        ' Redraw is turned back on so that an error does not leave the grid frozen.
        Ob5.Redraw = True
    End Function
    ''' <summary>
    ''' Shows in dist2 the total length of the road whose key is in Globalvalue. It shows "0" when
    ''' the road has fewer than two points or when an error other than 3080 occurs.
    ''' </summary>
    Public Sub GetLength(ByRef dist2 As Label)
        Dim dir1, dir2 As Double
        Dim RoadNameT As String
        Dim X(), Y() As Double
        Dim cl(), r() As Single
        Dim temR() As Single
        Dim Label() As String



        Dim totalLength As Single

        Dim nIP As Short

        On Error GoTo err_
        RoadNameT = Globalvalue


        GEtRoadData(Label, X, Y, r, temR, cl, nIP, RoadNameT, False, "")

        If nIP <= 1 Then
            nIP = 0
            dist2.Text = "0"
            Exit Sub
        End If

        OnCenterLine(X, Y, r, temR, cl, nIP, 0, 0, dir1, dir2, totalLength)
        ' The length is cut, not rounded, to two decimals before ConvertPoint: 123.4567 becomes
        ' Int(12345.67)/100 = 123.45.
        dist2.Text = MyCsng(ConvertPoint(Int(totalLength * 100) / 100))
        Exit Sub
err_:
        Select Case Err.Number
            ' Error 3080 resumes at the statement after the one that failed, so the routine
            ' carries on.
            Case 3080

                Resume Next
            Case Else
                dist2.Text = "0"
        End Select

    End Sub


    ''' <summary>
    ''' Loads the CENTERLINES points for the road in Globalvalue through the open db, then has
    ''' OnCenterLine compute totallength. nIP is 0 when the road has no rows, only one point, or an
    ''' error other than 3080.
    ''' </summary>
    Public Sub GetRoad(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByRef nIP As Short, ByRef totallength As Single)
        Dim Cline As DAO.Recordset
        Dim i, j, k As Object
        Dim dir1, dir2 As Double
        On Error GoTo err_
        Cline = db.OpenRecordset("select distinct *  " & _
        "from CENTERLINES WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        If Cline.RecordCount = 0 Then
            nIP = 0
            Cline.Close()
            Cline = Nothing
            Exit Sub
        End If


        Cline.MoveLast()
        Cline.MoveFirst()
        ReDim X(Cline.RecordCount)
        ReDim Y(Cline.RecordCount)
        ReDim clo(Cline.RecordCount)
        ReDim clo2(Cline.RecordCount)
        ReDim r(Cline.RecordCount)

        ' Counts slots the same way as Getcl: j ends as the number of filled points, and a skipped
        ' final row pulls it back by one.
        j = 1

        For k = 1 To Cline.RecordCount
            If Not IsDBNull(Cline.Fields(1).Value) Then
                If Not IsDBNull(Cline.Fields(2).Value) Then X(j) = Cline.Fields(2).Value
                If Not IsDBNull(Cline.Fields(3).Value) Then Y(j) = Cline.Fields(3).Value
                If Not IsDBNull(Cline.Fields("Clot").Value) Then clo(j) = Cline.Fields("Clot").Value
                If Not IsDBNull(Cline.Fields("ClotOut").Value) Then clo2(j) = Cline.Fields("ClotOut").Value
                If Not IsDBNull(Cline.Fields(4).Value) Then r(j) = Cline.Fields(4).Value
                Cline.MoveNext()

                If Cline.EOF Then Exit For
                j = j + 1

            Else
                Cline.MoveNext()
                If Cline.EOF AndAlso j > 1 Then j = j - 1
            End If
        Next

        nIP = j
        ' A single point gives no segment to measure, so it is reported as no points.
        If nIP = 1 Then

            nIP = 0
            Cline.Close()
            Cline = Nothing
            Exit Sub
        End If
        ' Get centerline length
        OnCenterLine(X, Y, clo, r, clo2, nIP, 0, 0, dir1, dir2, totallength)


        Cline.Close()
        Cline = Nothing
        Exit Sub


err_:
        Select Case Err.Number
            ' Error 3080 resumes at the next statement; any other error closes the recordset and
            ' sets nIP to 0.
            Case 3080

                Resume Next
            Case Else
                If Not Cline Is Nothing Then Cline.Close()
                Cline = Nothing
                nIP = 0
                Exit Sub
        End Select


    End Sub
End Module

' Moves road-design data between a grid on the RoadSuper form, in-memory arrays of structures and
' DAO tables in the shared database. CheckSuperLeaders and UpdateSuperTab read the same two grid
' columns, lefti + 6 and righti - 2: the first reports whether any row has text there, and the
' second copies that text into the columns of slopes flagged conform. Line topology and the
' super-elevation display settings each have a Get/Set pair on one table, and each Set clears the
' old rows before adding new ones. Every routine traps errors and clears them, so a failure ends
' it silently and leaves outputs only partly filled.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports stdole
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Module ROADS

''' <summary>
''' Copies each row's left and right leader values into the slope columns that conform. Slopes 1 to
''' 10 go to columns 7 to 16, 11 to 18 to columns 29 to 36, 19 to 28 to columns 17 to 26, and 29 to
''' 36 to columns 37 to 44. With lefti = 3 the source is column 9, and a conforming slope 12
''' receives it in column 30. Slope1 must reach index 36; a shorter array raises an error, which the
''' trap swallows partway through.
''' </summary>
Public Sub UpdateSuperTab(ByRef lefti As Short, ByRef righti As Short, ByRef Slope1() As SuperLead)

        On Error GoTo trap

        Dim i As Object
        Dim J As Object
        Dim p As SDFGrid.SDFlexGrid

        p = RoadSuper.SuperTab
        ' Row 0 is never read or written; only rows 1 to Rows - 1 are processed.
        For J = 1 To p.Rows - 1
            ' lefti + 6 is the column that slope lefti occupies under the 1 to 10 mapping, so the
            ' leader's own value is spread; rows with an empty leader cell keep their existing
            ' slope values.
            If p.get_TextMatrix(J, lefti + 6) <> vbNullString Then
                For i = 1 To 10
                    If Slope1(i).conform = True Then
                        p.set_TextMatrix(J, i + 6, p.get_TextMatrix(J, lefti + 6))
                    End If
                Next i
                For i = 11 To 18
                    If Slope1(i).conform = True Then
                        p.set_TextMatrix(J, i + 18, p.get_TextMatrix(J, lefti + 6))
                    End If
                Next i
            End If
            ' righti - 2 matches the 19 to 28 mapping (i - 2), so righti = 20 reads column 18.
            If p.get_TextMatrix(J, righti - 2) <> vbNullString Then
                For i = 19 To 28
                    If Slope1(i).conform = True Then
                        p.set_TextMatrix(J, i - 2, p.get_TextMatrix(J, righti - 2))
                    End If
                Next i
                For i = 29 To 36
                    If Slope1(i).conform = True Then
                        p.set_TextMatrix(J, i + 8, p.get_TextMatrix(J, righti - 2))
                    End If
                Next i
            End If
        Next J
        p = Nothing
        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Both flags are reset first and set True if any row from 1 up has text in the left or right
    ''' leader column. The loop never exits early, so every row is scanned.
    ''' </summary>
    Public Sub CheckSuperLeaders(ByRef lefti As Short, ByRef righti As Short, ByRef findL As Boolean, ByRef findR As Boolean)

        On Error GoTo trap

        Dim j As Object
        Dim p As SDFGrid.SDFlexGrid

        findL = False
        findR = False
        p = RoadSuper.SuperTab
        For j = 1 To p.Rows - 1
            If p.get_TextMatrix(j, lefti + 6) <> vbNullString Then
                findL = True
            End If
            If p.get_TextMatrix(j, righti - 2) <> vbNullString Then
                findR = True
            End If
        Next j
        p = Nothing
        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' For each element from index 1, positions 23 to 59 with a non-zero Index issue one UPDATE. It
    ''' writes that position's elevation as quoted text into rows whose trimmed st matches the
    ''' converted station and whose integer indexput equals the index. For example, Index(30) = 5
    ''' updates the rows with indexput 5 at that station. Index 0 of vall1 is skipped.
    ''' </summary>
    Public Sub UpdateValElev(ByRef TableName As String, ByRef vall1() As vollel)

        On Error GoTo trap

        Dim i As Object
        Dim J As Object

        For i = 1 To UBound(vall1)
            For J = 23 To 59
                If vall1(i).Index(J) <> 0 Then
                    db.Execute("update  " & TableName & "  set Elevation  = '" & vall1(i).Elev(J) & "' where trim(st)='" & MyCsng(vall1(i).Station) & "' and int(indexput)='" & vall1(i).Index(J) & "'")
                End If
            Next J
        Next i

        Exit Sub

trap:
        Err.Clear()

    End Sub
    Public Sub GetLinesTopo(ByRef Road As String, ByRef Lines() As Rline, ByRef num As Short)

        On Error GoTo trap

        Dim i As Object
        Dim J As Object
        Dim Recor As DAO.Recordset
        Dim Lrecor As DAO.Recordset

        ' Gets the distinct line values first; each one is then loaded in its own query, in the
        ' order the distinct query returns them.
        Lrecor = db.OpenRecordset("select distinct line from " & Road & "GetTopoLines", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Lrecor.RecordCount > 0 Then
            ' MoveLast is needed so that RecordCount on a DAO dynaset gives the full count rather
            ' than only the records visited so far.
            Lrecor.MoveLast()
            num = Lrecor.RecordCount
            Lrecor.MoveFirst()
            ' Lines is indexed 1 to num, and slot 0 is left unused. When the table is empty, num
            ' and Lines are left as they were.
            ReDim Lines(num)
            For i = 1 To num
                ' Closes the previous line's recordset before opening the next, so only one
                ' per-line recordset is open at a time.
                If Not Recor Is Nothing Then Recor.Close()
                Recor = db.OpenRecordset("select * from " & Road & "GetTopoLines where line = '" & Lrecor.Fields("Line").Value & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' MoveLast on an empty recordset raises an error, and the trap then ends the whole
                ' load.
                Recor.MoveLast()
                If Recor.RecordCount > 0 Then
                    ReDim Lines(i).Bulges(Recor.RecordCount)
                    ReDim Lines(i).points(Recor.RecordCount)
                    Lines(i).num = Recor.RecordCount
                    Recor.MoveFirst()
                    ' The closed flag is taken from the first record of the line; later records of
                    ' the same line are not checked.
                    If Recor.Fields("closed").Value = 1 Then
                        Lines(i).closed = True
                    Else
                        Lines(i).closed = False
                    End If
                    For J = 1 To Recor.RecordCount
                        ' Bulges and points are filled 1 to RecordCount in the order the query
                        ' returns them; the query sets no sort order.
                        Lines(i).Bulges(J) = Recor.Fields("buldges").Value
                        Lines(i).points(J).x = Recor.Fields("px").Value
                        Lines(i).points(J).y = Recor.Fields("py").Value
                        Lines(i).points(J).z = Recor.Fields("pz").Value
                        Recor.MoveNext()
                    Next J
                End If
                Lrecor.MoveNext()
            Next i
            Lrecor.Close()
            Lrecor = Nothing
            ' Only the last per-line recordset is still open here, because the loop closed the
            ' earlier ones.
            Recor.Close()
            Recor = Nothing
        End If

        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Replaces the whole table with Line1: one record per point, tagged with the line's position i
    ''' and its point count. A line with num 0 writes nothing, so its number is skipped. When num is
    ''' 0 the table is left untouched.
    ''' </summary>
    Public Sub SetLinesTopo(ByRef Road As String, ByRef Line1() As Rline, ByRef num As Short)

        On Error GoTo trap

        Dim i As Object
        Dim J As Object
        Dim Recori As DAO.Recordset

        If num > 0 Then
            Recori = db.OpenRecordset("select * from " & Road & "GetTopoLines order by line", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' The delete runs only when rows exist and removes every row in the table, not just
            ' the rows of one line.
            If Recori.RecordCount > 0 Then db.Execute("delete * from " & Road & "Gettopolines")
            Recori.Close()
            Recori = db.OpenRecordset(Road & "GetTopoLines", DAO.RecordsetTypeEnum.dbOpenTable)
            For i = 1 To num
                If Line1(i).num > 0 Then
                    For J = 1 To Line1(i).num
                        Recori.AddNew()
                        ' The Line field gets the array position, so reloading with GetLinesTopo
                        ' numbers the lines by the order they had here.
                        Recori.Fields("Line").Value = i
                        Recori.Fields("buldges").Value = Line1(i).Bulges(J)
                        Recori.Fields("px").Value = Line1(i).points(J).X
                        Recori.Fields("py").Value = Line1(i).points(J).Y
                        Recori.Fields("pz").Value = Line1(i).points(J).z
                        Recori.Fields("num").Value = Line1(i).num
                        If Line1(i).closed Then
                            Recori.Fields("closed").Value = 1
                        Else
                            Recori.Fields("closed").Value = 0
                        End If
                        Recori.Update(1, False)
                    Next J
                End If
            Next i
            Recori.Close()
            Recori = Nothing
        End If

        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Returns True only when the road's first matching Roadslist row has Bylayer = 1. A missing
    ''' row, any other value or a trapped error leaves the Boolean default, False.
    ''' </summary>
    Public Function GetTopoByLayer(ByRef Road As String) As Boolean

        On Error GoTo trap

        Dim Rei As DAO.Recordset
        Dim qd As DAO.QueryDef

        qd = db.CreateQueryDef("", "PARAMETERS pRoad Text(255); select * from Roadslist where road = pRoad")
        qd.Parameters("pRoad").Value = Road
        Rei = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Rei.RecordCount > 0 Then
            If Rei.Fields("Bylayer").Value = 1 Then
                GetTopoByLayer = True
            Else
                GetTopoByLayer = False
            End If
        End If
        Rei.Close()
        Rei = Nothing
        Exit Function

trap:
        Err.Clear()
        Exit Function

    End Function
    ''' <summary>
    ''' Fills st, h and TT at indexes 1 to numst from the alternative's rows, ordered by indexput.
    ''' When no rows match, numst and the arrays keep the caller's values.
    ''' </summary>
    Public Sub GetAlternativeCenterline(ByRef Road As String, ByRef namealt As String, ByRef st() As Single, ByRef h() As Single, ByRef TT() As Single, ByRef numst As Short)

        On Error GoTo trap

        Dim Rei As DAO.Recordset
        Dim i As Object
        Dim qd As DAO.QueryDef

        qd = db.CreateQueryDef("", "PARAMETERS pName Text(255); select * from " & Road & "VerticalAlternatives where namea = pName order by indexput")
        qd.Parameters("pName").Value = namealt
        Rei = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Rei.RecordCount > 0 Then
            Rei.MoveLast()
            numst = Rei.RecordCount
            ReDim st(numst)
            ReDim h(numst)
            ReDim TT(numst)
            Rei.MoveFirst()
            For i = 1 To numst
                st(i) = Rei.Fields("st").Value
                h(i) = Rei.Fields("Elevation").Value
                ' ReDim has already zeroed TT, so a null TT leaves 0 at that station.
                If Not IsDBNull(Rei.Fields("TT").Value) Then
                    If Not IsDBNull(Rei.Fields("TT").Value) Then
                        TT(i) = Rei.Fields("TT").Value
                    End If
                End If
                Rei.MoveNext()
            Next i
        End If
        Rei.Close()
        Rei = Nothing

        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Opens the database only if db is Nothing, and closes it again only in that case (b), so a
    ''' connection held by the caller stays open. show is False when no row exists or its flag is
    ''' off; leftseg and rightseg keep the caller's values unless show is True and the field is not
    ''' null.
    ''' </summary>
    Public Sub GetSuperValue(ByRef Road As String, ByRef show As Boolean, ByRef leftseg As Short, ByRef rightseg As Short)

        On Error GoTo trap

        Dim Rei As DAO.Recordset
        Dim b As Boolean
        Dim qd As DAO.QueryDef

        If db Is Nothing Then
            b = True
            OpenDb()
        Else
            DbOpen = True
        End If
        If DbOpen Then
            qd = db.CreateQueryDef("", "PARAMETERS pRoad Text(255); select * from VertShowSlopes where roadindex = pRoad")
            qd.Parameters("pRoad").Value = Road
            Rei = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Rei.RecordCount > 0 Then
                If Rei.Fields("show").Value = True Then
                    show = True
                    If Not IsDBNull(Rei.Fields("segmentleft").Value) Then leftseg = Rei.Fields("segmentleft").Value
                    If Not IsDBNull(Rei.Fields("segmentright").Value) Then rightseg = Rei.Fields("segmentright").Value
                Else
                    show = False
                End If
            Else
                show = False
            End If
            Rei.Close()
            Rei = Nothing
            If b Then CloseDb()
        End If

        Exit Sub

trap:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Deletes the road's rows before adding one new record, so after this call VertShowSlopes
    ''' holds one row for the road. The database opening and closing follow the same rule as
    ''' GetSuperValue.
    ''' </summary>
    Public Sub SetSuperValue(ByRef Road As String, ByRef show As Boolean, ByRef leftseg As Short, ByRef rightseg As Short)

        On Error GoTo trap

        Dim Rei As DAO.Recordset
        Dim b As Boolean
        Dim qd As DAO.QueryDef

        If db Is Nothing Then
            b = True
            OpenDb()
        Else
            DbOpen = True
        End If
        If DbOpen Then
            qd = db.CreateQueryDef("", "PARAMETERS pRoad Text(255); delete * from VertShowSlopes where roadindex = pRoad")
            qd.Parameters("pRoad").Value = Road
            qd.Execute()
            Rei = db.OpenRecordset("VertShowSlopes", DAO.RecordsetTypeEnum.dbOpenTable)
            Rei.AddNew()
            Rei.Fields("RoadIndex").Value = Road
            Rei.Fields("show").Value = show
            If show = True Then
                ' The segments are stored one higher than passed (leftseg 2 is stored as 3), and
                ' GetSuperValue returns the stored number unchanged. When show is False the
                ' segment fields stay empty, and GetSuperValue's null checks then keep the
                ' caller's values.
                Rei.Fields("segmentleft").Value = leftseg + 1
                Rei.Fields("segmentright").Value = rightseg + 1
            End If
            Rei.Update(1, False)
            Rei.Close()
            Rei = Nothing
            If b Then CloseDb()
        End If

        Exit Sub

trap:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' SectArray supplies the section stations in ts and their count in nums. For each station,
    ''' GetSectIncludeSlopes fills 81-entry buffers (0 to 80), which are copied into Sections(i).
    ''' Sections(0) is initialized but never filled.
    ''' </summary>
    Public Sub GetSlopesFromSections(ByRef Road As String, ByRef Sections() As Rsection, ByRef nums As Short)

        On Error GoTo trap

        Dim i As Object
        Dim J As Object
        Dim ts() As Single
        Dim tsNames() As String
        Dim tcu() As Short
        Dim tsdH() As Single
        Dim tsOff() As Single
        Dim tskAsp() As String
        Dim tsSl() As Single

        ReDim tsdH(80)
        ReDim tsOff(80)
        ReDim tcu(80)
        ReDim tskAsp(80)
        ReDim tsSl(80)

        Call SectArray(Road, tsNames, ts, nums, True)
        If nums > 0 Then
            ReDim Sections(nums)
            For i = 0 To nums
                Sections(i).Initialize()
            Next i
            For i = 1 To nums
                ' The buffers are cleared before every station so that entries the call leaves
                ' unset do not carry over from the previous section.
                Array.Clear(tsdH, 0, tsdH.Length) 'UPGRADE_ISSUE: Reset option strict issue. "Reset" codes were replaced by "Array.Clear" codes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Array.Clear(tsOff, 0, tsOff.Length) 'UPGRADE_ISSUE: Reset option strict issue. "Reset" codes were replaced by "Array.Clear" codes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Array.Clear(tcu, 0, tcu.Length) 'UPGRADE_ISSUE: Reset option strict issue. "Reset" codes were replaced by "Array.Clear" codes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Array.Clear(tskAsp, 0, tskAsp.Length) 'UPGRADE_ISSUE: Reset option strict issue. "Reset" codes were replaced by "Array.Clear" codes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Array.Clear(tsSl, 0, tsSl.Length) 'UPGRADE_ISSUE: Reset option strict issue. "Reset" codes were replaced by "Array.Clear" codes. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                Call GetSectIncludeSlopes(Road & "structure1", tsdH, tsOff, ts(i), tcu, tskAsp, tsSl, Road) 'cambiato 10-03-2010 la tabella una sola nessuna vecchia da convertire
                Sections(i).Station = ts(i)
                For J = 0 To 80
                    Sections(i).Cover(J) = tcu(J)
                    Sections(i).WALL(J) = tskAsp(J)
                    Sections(i).offset(J) = tsdH(J)
                    Sections(i).dH(J) = tsOff(J)
                    Sections(i).Slope(J) = tsSl(J)
                Next J
            Next i
        End If
        Exit Sub

trap:
        Err.Clear()

    End Sub
End Module

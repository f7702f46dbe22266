' Copies per-item drawing files into a project location and draws height profiles as polylines in
' a CAD document. SaveVer reads distinct road and wall names from the source .rod database and
' pipe ids from the target .pip database, and copies each matching "_ver" or "_PipeVer" .dwg from
' the source base path to the target base path. It shares the module-level db, ws and DbOpen, and
' clears them on exit. Sort55 selects a grid's filled rows from row 1 and sorts them. AddPolyAuto
' first deletes everything on a layer, then rebuilds polylines on that layer from scaled heights.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Module ROADS

    Public Function SaveVer(ByVal source As String, ByVal trueProjectPath As String)
        Dim i As Short
        Dim ptry, n As String
        On Error GoTo aa
        ' An empty source falls back to AppPath\noname; if that .rod file does not exist, the
        ' function exits before touching db or DbOpen.
        If (source = "") Then
            source = AppPath & "\noname"

        End If
        If Dir(source + ".rod") = "" Then Exit Function
        db = Nothing
        ws = DAODBEngine_definst.Workspaces.Item(0)

        db = ws.OpenDatabase(source + ".rod")

        Dim rst As DAO.Recordset
        rst = db.OpenRecordset("select distinct road from roadslist")
        If rst.RecordCount > 0 Then
            ' With DAO, RecordCount is only reliable after moving to the last record, so the loop
            ' bound below needs this MoveLast before returning to the first record.
            rst.MoveLast()
            rst.MoveFirst()

            ptry = CType(rst.Fields.Item("road").Value, String)


            For i = 0 To rst.RecordCount - 1


                ptry = CType(rst.Fields.Item("road").Value, String)

                ' Road file suffixes come from GetMid with 2, pipe suffixes further down from
                ' GetMid with 1; files that are absent are skipped without error.
                If Dir$(source + "_ver" + GetMid(ptry, 2) + ".dwg") <> "" Then
                    FileCopy(source + "_ver" + GetMid(ptry, 2) + ".dwg", trueProjectPath + "_ver" + GetMid(ptry, 2) + ".dwg")
                End If
                rst.MoveNext()
            Next
        End If

        ' Wall drawings are copied only when FindDbTable reports a wallslist table.
        If FindDbTable("wallslist", "") Then
            rst = Nothing
            rst = db.OpenRecordset("select distinct name from wallslist")
            If rst.RecordCount > 0 Then
                rst.MoveLast()
                rst.MoveFirst()

                For i = 0 To rst.RecordCount - 1


                    n = CType(rst.Fields.Item("name").Value, String)

                    If Len(Dir$(source + "_ver" + n + ".dwg")) > 0 Then
                        FileCopy(source + "_ver" + n + ".dwg", trueProjectPath + "_ver" + n + ".dwg")
                    End If
                    rst.MoveNext()
                Next
            End If
        End If
        rst.Close()
        db.Close()
        db = Nothing

        ' Pipe ids are read from the target project's .pip, but the files are still copied from
        ' the source base path.
        db = ws.OpenDatabase(trueProjectPath + ".pip")

        rst = db.OpenRecordset("select distinct pipes_id from pipes_list")
        If rst.RecordCount > 0 Then
            rst.MoveLast()
            rst.MoveFirst()
            For i = 0 To rst.RecordCount - 1


                ptry = CType(rst.Fields.Item("pipes_id").Value, String)
                If Dir$(source & "_PipeVer" & GetMid(ptry, 1) & ".dwg") <> "" Then
                    FileCopy(source & "_PipeVer" & GetMid(ptry, 1) & ".dwg", trueProjectPath & "_PipeVer" & GetMid(ptry, 1) & ".dwg")
                End If
                rst.MoveNext()
            Next
        End If
        db.Close()

        db = Nothing
        ws = Nothing

        DbOpen = False
        Exit Function
' Any error lands here: the open database is closed and the shared handles are reset, so later
' code sees no open database.
aa:
        If Not db Is Nothing Then db.Close()
        db = Nothing
        ws = Nothing

        DbOpen = False

    End Function
    Public Function Sort55(ByRef OB8)
        Dim row00, col00, i, rws As Short
        row00 = OB8.row
        col00 = OB8.Col
        OB8.Redraw = False
        With OB8
            .colsel = 1
            .Col = 1
            .row = 1
            ' Steps the cursor down rows minus 2 times from row 1, which leaves it on the last row
            ' (rows - 1).
            For i = 1 To .rows - 2
                .row = .row + 1
            Next i


            ' If the last row is empty it is left out of the selection; for example, with rows =
            ' 10 and an empty row 9, rows 1 to 8 are selected.
            If .row >= (.rows - 1) And .Text = "" Then .row = .rows - 2
            rws = .row
            .row = 1
            .rowsel = rws
            ' A selection ending at row 0 or 1 has nothing to sort.
            If .rowsel <> 1 And .rowsel <> 0 Then


                .Sort = 1

            End If

        End With
        ' Restores the cursor the caller had before the selection changes.
        OB8.row = row00
        OB8.Col = col00
        OB8.Redraw = True
    End Function

    Public Function AddPolyAuto(ByVal xh() As Single, ByVal h() As Single, ByVal nry As Short, ByVal Doc1 As Object, ByVal layerName As String, ByVal sender As Short) As Short

        Dim pt() As Double
        Dim iii As Short
        Dim i As Integer
        Dim hi, wi As Single
        Dim m As Short
        Dim pol As Object
        Dim SF As Single
        Dim b(4) As Short
        Dim d(4), ss As Object
        Dim Pti(2) As Object
        Dim ptf(2) As Double
        Dim pti0, ptf0 As Object
        Dim timbrata As GeneralParameters.Parameters

        On Error GoTo la
        generalParam.readparameters(timbrata)
        GetSca(wi, hi)
        ' SF is the width-to-height ratio from GetSca, with 10 used when it comes out as zero.
        SF = wi / hi
        If SF = 0 Then SF = 10
        Pti(0) = 0 : Pti(1) = 0 : Pti(2) = 0

        ptf(0) = 0 : ptf(1) = 0 : ptf(2) = 0

        ArrayCopy(Pti, pti0)
        ArrayCopy(ptf, ptf0)

        ' The filter pairs DXF group code -4 (grouping operators) with group code 8 (layer name),
        ' so only entities on layerName match.
        b(0) = -4
        d(0) = "<or"
        b(1) = -4
        d(1) = "<and"
        b(2) = 8
        d(2) = layerName
        b(3) = -4
        d(3) = "and>"
        b(4) = -4
        d(4) = "or>"
        ' The layer is unlocked and thawed so its entities can be deleted and new ones placed on
        ' it.
        Doc1.Layers.Item(layerName).Lock = False
        Doc1.Layers.Item(layerName).Freeze = False
        On Error Resume Next
        Err.Clear()
        ' If there is no active selection set, a named one is created and made current.
        ss = Doc1.ActiveSelectionSet
        If Err.Number <> 0 Then
            Err.Clear()

            ss = Doc1.SelectionSets.Add("currentselectionset")
            ss = Doc1.ActiveSelectionSet
        End If

        ss.Clear()

        ' Mode 5 selects the whole drawing through the filter; the zero corner points are not
        ' used.
        ss.Select(5, pti0, ptf0, b, d)
        ss = Doc1.ActiveSelectionSet

        For i = 0 To ss.count - 1
            pol = ss.Item(i)
            pol.Delete()
        Next i
        On Error GoTo la
        ' Sender 0 and unlisted values draw one continuous line, 1 and 2 break the line wherever a
        ' height is zero, and 3 only clears the layer.
        Select Case sender
            Case 0


                ReDim pt(nry * 3 - 1)
                m = 0
                For iii = 1 To nry
                    ' Heights are scaled and shifted so Gmin lands at y = 0; for example, h = 105,
                    ' Gmin = 100 and SF = 10 give y = 50.
                    hi = (Gmin * SF)
                    pt(m) = xh(iii)
                    pt(m + 1) = h(iii) * SF - hi
                    pt(m + 2) = 0
                    m = m + 3
                Next iii
                Doc1.activelayer.Lock = False
                pol = Doc1.ModelSpace.AddPolyline(pt)
                pol.Layer = layerName
                pol.update()

            Case 1, 2

                m = 0
                ' pt starts with room for a single point; each write past its end raises error 9,
                ' and the handler enlarges pt before retrying.
                ReDim pt(2)

                For iii = 1 To nry
                    If h(iii) = 0 Then
                        ' A zero height ends the current run, and any points collected so far
                        ' become a polyline.
                        If m > 2 Then

                            On Error Resume Next
                            Doc1.activelayer.Lock = False
                            pol = Doc1.ModelSpace.AddPolyline(pt)
                            pol.Layer = layerName
                            pol.update()
                            On Error GoTo la

                        End If
                        m = 0
                        ReDim pt(2)

                    Else
                        hi = (Gmin * SF)
                        pt(m) = xh(iii)
                        pt(m + 1) = h(iii) * SF - hi
                        pt(m + 2) = 0
                        m = m + 3

                    End If
                Next iii
                ' The last run is drawn here, since it has no zero height after it to end it.
                If h(nry) <> 0 Then
                    Doc1.activelayer.Lock = False
                    pol = Doc1.ModelSpace.AddPolyline(pt)
                    pol.Layer = layerName
                    pol.update()
                End If
            Case 3
            Case Else
                ReDim pt(nry * 3 - 1)
                m = 0
                For iii = 1 To nry
                    hi = (Gmin * SF)
                    pt(m) = xh(iii)
                    pt(m + 1) = h(iii) * SF - hi
                    pt(m + 2) = 0
                    m = m + 3
                Next iii
                Doc1.activelayer.Lock = False
                pol = Doc1.ModelSpace.AddPolyline(pt)
                pol.Layer = layerName
                pol.update()
        End Select

        Exit Function
la:
        Select Case Err.Number
            ' This code, and any error not listed, continues at the next statement.
            Case -2145386348
                Resume Next
            Case 9
                ' For example, with m = 3, writing pt(3) fails, pt grows to pt(5) with its
                ' contents kept, and Resume runs the same assignment again.
                ReDim Preserve pt(m + 2)
                Resume
        End Select
        Resume Next
    End Function


End Module

Option Strict Off
Option Explicit On

''' <summary>
''' Level arithmetic of the pipelines: manhole sizes, the recalculation of the manhole and design
''' grids of the sections form, interpolation along a profile and the manhole size tables.
''' Manhole grid columns: 2 station, 4 invert level, 5 drop (the outgoing pipe's start above the
''' invert), 6 depth, 7 slope (%) of the pipe arriving at the row, 13 size, 15 ground, 22 shape.
''' </summary>
Partial Module pipes

    ''' <summary>
    ''' A manhole size text in metres: "*120" (round, cm), "120/80" or "120X80" (rectangular, its
    ''' first side), in the units of the manhole sizes. -1 when the text holds no size.
    ''' </summary>
    Public Function GetManholeSize(ByVal size As String) As Single
        Dim s As String = Trim(If(size, "")).TrimStart("*"c)
        Dim p As Integer = s.IndexOfAny("/Xx".ToCharArray)
        If p > 0 Then s = s.Substring(0, p)
        If s = "" OrElse Not IsNumeric(s) Then Return -1
        Select Case GetDiamUnitByPipeType(GlobalEnums.PipelineType.Sewage, GlobalEnums.UnitType.ManholeSize)
            Case "Mm" : Return ROADS.PortVal(s) / 1000
            Case "Inches" : Return ROADS.PortVal(s) * 0.0254
            Case Else : Return ROADS.PortVal(s) / 100
        End Select
    End Function

    Private Function Cell(ByVal g As SDFGrid.SDFlexGrid, ByVal r As Integer, ByVal c As Integer) As Single
        Return ROADS.PortVal(g.get_TextMatrix(r, c))
    End Function

    Private Function Filled(ByVal g As SDFGrid.SDFlexGrid, ByVal r As Integer, ByVal c As Integer) As Boolean
        Return g.get_TextMatrix(r, c) <> "" AndAlso IsNumeric(g.get_TextMatrix(r, c))
    End Function

    ''' <summary>
    ''' Recomputes the manholes grid of the sections form from row startRow to rows - 1. By the
    ''' column edited: 6 (depths) gives invert = ground - depth and the slopes from it; 7 (slopes)
    ''' carries the levels down from the row above: invert = previous invert + its drop + slope
    ''' × length / 100, depth = ground - invert; 5 (drops) keeps the inverts and recomputes the
    ''' slopes. The length is the distance between stations, less the manhole size when the pipe
    ''' type's slope calculation is 1.
    ''' </summary>
    Public Sub RecalcManholes(ByVal startRow As Integer, ByVal rows As Integer, ByVal col As Integer, ByVal mode As Integer, ByVal pipeId As Integer)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listmanholes
        Dim units As String = "", s As String = "", slopeCalc As Short
        Getdatproject(pipesdb, units, s, s, slopeCalc, s, True, PipeTypeOf(pipeId))
        If startRow < 2 Then startRow = 2
        For r As Integer = startRow To Math.Min(rows, g.Rows) - 1
            If Not (Filled(g, r, 2) And Filled(g, r - 1, 2) And Filled(g, r - 1, 4)) Then Continue For
            Dim length As Single = Cell(g, r, 2) - Cell(g, r - 1, 2)
            If slopeCalc <> 0 Then
                Dim size As Single = GetManholeSize(g.get_TextMatrix(r, 13))
                length -= If(size = -1, 1, size)
            End If
            If length = 0 Then Continue For
            Dim start As Single = Cell(g, r - 1, 4) + Cell(g, r - 1, 5)
            Select Case col
                Case 6
                    If Filled(g, r, 6) And Filled(g, r, 15) Then g.set_TextMatrix(r, 4, makestring(Cell(g, r, 15) - Cell(g, r, 6), True))
                Case 7
                    If Filled(g, r, 7) Then g.set_TextMatrix(r, 4, makestring(start + Cell(g, r, 7) * length / 100, True))
            End Select
            If Filled(g, r, 4) Then
                If col <> 7 Then g.set_TextMatrix(r, 7, makestring((Cell(g, r, 4) - start) / length * 100, True))
                If Filled(g, r, 15) Then g.set_TextMatrix(r, 6, makestring(Cell(g, r, 15) - Cell(g, r, 4)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recomputes the design grid (water supply) from row startRow: col 4 (depths) gives level =
    ''' ground - depth and the slopes; col 5 (slopes) carries the levels down from the row above.
    ''' Grid columns: 1 station, 3 level, 4 depth, 5 slope (%), 11 ground.
    ''' </summary>
    Public Sub Recalc(ByVal startRow As Integer, ByVal rows As Integer, ByVal col As Integer, ByVal mode As Integer)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listdesign
        If startRow < 1 Then startRow = 1
        For r As Integer = startRow To Math.Min(rows, g.Rows) - 1
            If Not Filled(g, r, 1) Then Continue For
            If col = 4 And Filled(g, r, 4) And Filled(g, r, 11) Then g.set_TextMatrix(r, 3, makestring(Cell(g, r, 11) - Cell(g, r, 4), True))
            If r = 1 OrElse Not (Filled(g, r - 1, 1) And Filled(g, r - 1, 3)) Then Continue For
            Dim length As Single = Cell(g, r, 1) - Cell(g, r - 1, 1)
            If length = 0 Then Continue For
            If col = 5 And Filled(g, r, 5) And r > startRow Then g.set_TextMatrix(r, 3, makestring(Cell(g, r - 1, 3) + Cell(g, r, 5) * length / 100, True))
            If Filled(g, r, 3) Then
                If col <> 5 Or r = startRow Then g.set_TextMatrix(r, 5, makestring((Cell(g, r, 3) - Cell(g, r - 1, 3)) / length * 100, mode <> 2))
                If Filled(g, r, 11) Then g.set_TextMatrix(r, 4, makestring(Cell(g, r, 11) - Cell(g, r, 3)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear interpolation of the level at station st on the profile X(1..n), Y(1..n). found is
    ''' the index of the segment's end point (0 when st lies outside the profile, level unchanged).
    ''' </summary>
    Public Sub OnLongp(ByVal X() As Single, ByVal Y() As Single, ByVal n As Short, ByVal st As Single, ByRef level As Single, ByRef found As Short)
        found = 0
        For i As Integer = 2 To n
            If st >= X(i - 1) And st <= X(i) Then
                level = If(X(i) = X(i - 1), Y(i), Y(i - 1) + (Y(i) - Y(i - 1)) * (st - X(i - 1)) / (X(i) - X(i - 1)))
                found = i
                Exit Sub
            End If
        Next
        If n = 1 AndAlso st = X(1) Then level = Y(1) : found = 1
    End Sub

    ''' <summary>
    ''' The stations covered by two profiles (1-based, n1 and n2 points): from the smaller first
    ''' station to the larger last station.
    ''' </summary>
    Public Sub find_range(ByVal x1() As Single, ByVal y1() As Single, ByVal n1 As Short, ByVal x2() As Single, ByVal y2() As Single, ByVal n2 As Short, ByRef leftRange As Single, ByRef rightRange As Single)
        If n1 > 0 Then leftRange = x1(1) : rightRange = x1(n1)
        If n2 > 0 Then
            If n1 = 0 OrElse x2(1) < leftRange Then leftRange = x2(1)
            If n1 = 0 OrElse x2(n2) > rightRange Then rightRange = x2(n2)
        End If
    End Sub

    ''' <summary>
    ''' The levels of the pipes at the manholes: inlet (the arriving pipe, the invert level) and
    ''' outlet (the leaving pipe, invert plus drop). An empty invert gives 0.
    ''' </summary>
    Public Sub InvertLevel(ByVal stations() As Double, ByVal ils() As String, ByVal drops() As String, ByRef inlet() As Double, ByRef outlet() As Double, ByVal n As Short, ByRef permil As Short)
        permil = 0
        For i As Integer = 0 To n - 1
            If Trim(ils(i)) <> "" AndAlso IsNumeric(ils(i)) Then
                inlet(i) = ROADS.PortVal(ils(i))
                outlet(i) = inlet(i) + ROADS.PortVal(drops(i))
            Else
                inlet(i) = 0 : outlet(i) = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' The direction of the pipeline at each point (the mean of the arriving and leaving pipes),
    ''' in degrees when units is 1, in grads otherwise.
    ''' </summary>
    Public Sub AnglesOfPipeline(ByVal X() As Double, ByVal Y() As Double, ByVal n As Short, ByRef angles() As Single, ByVal units As Short)
        ReDim angles(Math.Max(n, 1))
        For i As Integer = 0 To n - 1
            Dim a As Integer = Math.Max(i - 1, 0), b As Integer = Math.Min(i + 1, n - 1)
            Dim ang As Double = Math.Atan2(Y(b) - Y(a), X(b) - X(a))
            If ang < 0 Then ang += 2 * Math.PI
            angles(i) = ang * If(units = 1, 180, 200) / Math.PI
        Next
    End Sub

    ''' <summary>Puts the default manhole size tables in place when they are empty. Returns 1.</summary>
    Public Function Fill_Sizes(ByVal db As DAO.Database) As Short
        Dim defaults As New Dictionary(Of String, String()) From {
            {"sizes_round", {"1.25|80", "2|100", "3|125", "4.5|150", "100|200"}},
            {"sizes_square", {"1.25|80/80", "2|100/100", "3|120/120", "4.5|150/150", "100|200/200"}}}
        For Each table As String In defaults.Keys
            Dim rs As DAO.Recordset = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenTable)
            If rs.RecordCount = 0 Then
                For Each row As String In defaults(table)
                    rs.AddNew()
                    rs.Fields("depth").Value = ROADS.PortVal(row.Split("|"c)(0))
                    rs.Fields("size").Value = row.Split("|"c)(1)
                    rs.Update()
                Next
            End If
            rs.Close()
        Next
        Return 1
    End Function

    ''' <summary>The size table of a manhole shape ("Round" or square), by depth, 1 to count.</summary>
    Public Sub Getdatsize(ByVal db As DAO.Database, ByVal shape As String, ByRef depths() As Single, ByRef sizes() As String, ByRef count As Short)
        Dim rs As DAO.Recordset = db.OpenRecordset(If(shape = "Round", "select * from sizes_round order by depth asc", "select * from sizes_square order by depth asc"), DAO.RecordsetTypeEnum.dbOpenDynaset)
        count = rs.RecordCount
        ReDim depths(count), sizes(count)
        For i As Integer = 1 To count
            depths(i) = Nz(rs.Fields("depth").Value, 0)
            sizes(i) = Nz(rs.Fields("size").Value)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Gives each manhole of the sections grid the size of its depth: the first row of the size
    ''' table of its shape (22: 0 round) whose depth is not exceeded. Round sizes get a leading "*".
    ''' With save set the grid is written to the database. Returns the number of manholes sized.
    ''' </summary>
    Public Function fill_man_size(ByVal db As DAO.Database, ByVal save As Boolean) As Short
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listmanholes
        Dim dr() As Single = Nothing, sr() As String = Nothing, ds() As Single = Nothing, ss() As String = Nothing, nr As Short, ns As Short
        Getdatsize(db, "Round", dr, sr, nr)
        Getdatsize(db, "Square", ds, ss, ns)
        For r As Integer = 1 To g.Rows - 1
            If Not Filled(g, r, 6) Then Continue For
            Dim round As Boolean = Cell(g, r, 22) = 0
            Dim d() As Single = If(round, dr, ds), sz() As String = If(round, sr, ss)
            For k As Integer = 1 To If(round, nr, ns)
                If Cell(g, r, 6) <= d(k) Then
                    g.set_TextMatrix(r, 13, If(round And Left(sz(k), 1) <> "*", "*", "") & sz(k))
                    fill_man_size += 1
                    Exit For
                End If
            Next
        Next
        If save Then PipesSections.UpdatemanholesDetails(db, PipesSectionsAcad_frm.cmbPipelineName.Text, True)
    End Function

End Module

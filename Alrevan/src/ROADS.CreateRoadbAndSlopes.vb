Option Strict Off
Option Explicit On

''' <summary>
''' Road database creation, the line colours of the section drawing, the slope columns of the
''' profile and section grids, and the sections / typical sections lists written back to the
''' database.
''' </summary>
Partial Module ROADS

    ''' <summary>Makes the project's roads database from the prototype when it does not exist.</summary>
    Public Sub CreateROADB()
        If Dir(project & ".rod") = "" Then FileCopy(AppPath & "\prototype.rod", project & ".rod")
    End Sub

    ''' <summary>Colours the section drawing's layers (DXF viewer ob1) from the stored line colours.</summary>
    Public Sub SetColor1(Optional ByRef ob1 As Object = Nothing)
        If ob1 Is Nothing Then Exit Sub
        On Error Resume Next
        ReadCOLOReS(Color8)
        For i As Integer = 1 To ob1.Layers.count
            Select Case LCase(ob1.Layers(i).LayerName)
                Case "exist", "ground", "exist1", "existing"
                    ob1.Layers(i).layercolor = Color8.GL
                Case "design", "basin", "basin1", "designed"
                    ob1.Layers(i).layercolor = Color8.DL
                Case "structure", "structure1"
                    ob1.Layers(i).layercolor = Color8.sl
                Case "utilities", "utility"
                    ob1.Layers(i).layercolor = 38848
                Case Else
                    ob1.Layers(i).layercolor = 16777215
            End Select
        Next
    End Sub

    ''' <summary>The value of a grid cell as a number, or Nothing when the cell is empty or not a number.</summary>
    Private Function CellNum(ByRef g As Object, ByVal r As Integer, ByVal c As Integer) As Double?
        Dim t As String = Trim(g.get_TextMatrix(r, c) & "")
        If t = "" OrElse Not IsNumeric(t) Then Return Nothing
        Return CDbl(ConvertPoint(t))
    End Function

    ''' <summary>
    ''' The filled row next to r toward the section's centre (row 41 of a section grid, which holds
    ''' left rows 1-40 above it and right rows 42-81 under it); in other grids the filled row above.
    ''' </summary>
    Private Function InnerRow(ByRef g As Object, ByVal r As Integer) As Integer
        Dim stp As Integer = If(g.Rows >= 82 And r < 41, 1, -1)
        Dim i As Integer = r + stp
        Do While i >= 1 And i < g.Rows
            If CellNum(g, i, 1).HasValue And CellNum(g, i, 2).HasValue Then Return i
            If g.Rows >= 82 And i = 41 Then Exit Do
            i += stp
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' Fills the slope column (3, percent) of a section grid (offset 1, level 2): the rise from the
    ''' inner neighbouring point over the horizontal distance to it.
    ''' </summary>
    Public Sub updateallslopes(ByRef g As Object)
        On Error Resume Next
        For r As Integer = 1 To g.Rows - 1
            Dim n As Integer = InnerRow(g, r)
            Dim o As Double? = CellNum(g, r, 1), e As Double? = CellNum(g, r, 2)
            If n > 0 And o.HasValue And e.HasValue AndAlso CellNum(g, n, 1).Value <> o.Value Then
                g.set_TextMatrix(r, 3, makestring((e.Value - CellNum(g, n, 2).Value) / Math.Abs(o.Value - CellNum(g, n, 1).Value) * 100, False))
            ElseIf Not (o.HasValue And e.HasValue) Then
                g.set_TextMatrix(r, 3, "")
            End If
        Next
    End Sub

    ''' <summary>The level of the current row of a section grid from its slope (column 3) and the inner point.</summary>
    Public Sub updatebyslope(ByRef g As Object, Optional ByVal flag As Boolean = False)
        On Error Resume Next
        Dim r As Integer = g.row
        Dim n As Integer = InnerRow(g, r)
        Dim o As Double? = CellNum(g, r, 1), s As Double? = CellNum(g, r, 3)
        If n = 0 Or Not o.HasValue Or Not s.HasValue Then Exit Sub
        g.set_TextMatrix(r, 2, makeC(CellNum(g, n, 2).Value + s.Value / 100 * Math.Abs(o.Value - CellNum(g, n, 1).Value)))
    End Sub

    ''' <summary>The levels of the guard rail points of the current section from their slopes and the width.</summary>
    Public Sub updatebyslopeGuardRail(ByVal Wwidth As Object, Optional ByVal flag As Boolean = False)
        On Error Resume Next
        With RoadSection.StructInsert
            Dim keep As Integer = .row
            For r As Integer = 1 To .Rows - 1
                .row = r
                updatebyslope(RoadSection.StructInsert, flag)
            Next
            .row = keep
        End With
    End Sub

    ''' <summary>Fills the grade column (3, percent) of a profile grid (station 1, level 2): the grade from the row above.</summary>
    Public Sub updateallslopesLong(ByRef g As Object)
        On Error Resume Next
        Dim p As Integer = 0
        For r As Integer = 1 To g.Rows - 1
            Dim s As Double? = CellNum(g, r, 1), e As Double? = CellNum(g, r, 2)
            If s.HasValue And e.HasValue Then
                If p > 0 AndAlso CellNum(g, p, 1).Value <> s.Value Then
                    g.set_TextMatrix(r, 3, makestring((e.Value - CellNum(g, p, 2).Value) / (s.Value - CellNum(g, p, 1).Value) * 100, False))
                Else
                    g.set_TextMatrix(r, 3, "")
                End If
                p = r
            End If
        Next
    End Sub

    ''' <summary>The level of the current profile row from its grade (column 3) and the row above; then the grades again.</summary>
    Public Sub updatebyslopeLong(ByRef g As Object)
        On Error Resume Next
        Dim r As Integer = g.row
        Dim s As Double? = CellNum(g, r, 1), sl As Double? = CellNum(g, r, 3)
        If Not s.HasValue Or Not sl.HasValue Then Exit Sub
        For p As Integer = r - 1 To 1 Step -1
            If CellNum(g, p, 1).HasValue And CellNum(g, p, 2).HasValue Then
                g.set_TextMatrix(r, 2, makeC(CellNum(g, p, 2).Value + sl.Value / 100 * (s.Value - CellNum(g, p, 1).Value)))
                Exit For
            End If
        Next
        updateallslopesLong(g)
    End Sub

    ''' <summary>Writes the cross sections list (name, station, slopes, closures, update flag) to &lt;road&gt;names.</summary>
    Public Sub UpdateDBSections()
        On Error GoTo e
        Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from [" & Globalvalue & "names] where st=[pSt]")
        With RoadSection.SectionsList
            For r As Integer = 1 To .Rows - 1
                Dim st As String = Trim(.get_TextMatrix(r, 2) & "")
                If st = "" Then Continue For
                qd.Parameters("pSt").Value = st
                Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.RecordCount = 0 Then rs.AddNew() : rs.Fields("st").Value = st Else rs.Edit()
                rs.Fields("name").Value = .get_TextMatrix(r, 1) & ""
                rs.Fields("indexput").Value = r
                For c As Integer = 4 To 7
                    If Trim(.get_TextMatrix(r, c) & "") <> "" Then rs.Fields(c - 1).Value = .get_TextMatrix(r, c)
                Next
                rs.Update()
                rs.Close()
            Next
        End With
        Exit Sub
e:
        Err.Clear()
    End Sub

    ''' <summary>Writes the typical sections list (station, name, slopes, key) to &lt;road&gt;Tnames.</summary>
    Public Sub UpdateDBTPSections()
        On Error GoTo e
        Dim t As String = Trim(Globalvalue) & "Tnames"
        db.Execute("delete * from [" & t & "]")
        Dim rs As DAO.Recordset = db.OpenRecordset(t, DAO.RecordsetTypeEnum.dbOpenTable)
        With RoadSection.TypicalList
            For r As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(r, 1) & "") = "" Then Continue For
                rs.AddNew()
                rs.Fields(0).Value = .get_TextMatrix(r, 1)
                rs.Fields(1).Value = .get_TextMatrix(r, 2)
                rs.Fields(2).Value = r
                For c As Integer = 3 To Math.Min(11, rs.Fields.Count - 1)
                    If Trim(.get_TextMatrix(r, c) & "") <> "" Then rs.Fields(c).Value = .get_TextMatrix(r, c)
                Next
                rs.Update()
            Next
        End With
        rs.Close()
        Exit Sub
e:
        Err.Clear()
    End Sub

    ''' <summary>Set when a guard rail value of the shown section changed (saved with the section).</summary>
    Public ChangeGuardrails As Boolean
    ''' <summary>Which slopes the slopes inheritance dialog works on: 1 design, 2 structure.</summary>
    Public SlopeSender As Short

    ''' <summary>The slope (percent) of every point of a section (slots 0..80, centre 40) from the next point toward the centre.</summary>
    Public Sub ComputeAllSlopes(ByRef xh() As Single, ByRef h() As Single, ByRef sl() As Single)
        If sl Is Nothing OrElse UBound(sl) < UBound(xh) Then ReDim sl(UBound(xh))
        For i As Integer = 0 To UBound(xh)
            sl(i) = 0
            If xh(i) = 0 And h(i) = 0 Then Continue For
            Dim stp As Integer = If(i < 40, 1, -1)
            Dim j As Integer = i + stp
            Do While j >= 0 And j <= UBound(xh) AndAlso xh(j) = 0 And h(j) = 0 And j <> 40
                j += stp
            Loop
            If i <> 40 And j >= 0 And j <= UBound(xh) AndAlso xh(j) <> xh(i) Then sl(i) = (h(i) - h(j)) / Math.Abs(xh(i) - xh(j)) * 100
        Next
    End Sub

    ''' <summary>A slope as it is stored: the number with two decimals, "" for none.</summary>
    Public Function xsectslopes(ByVal s As String) As String
        If Trim(s) = "" OrElse Not IsNumeric(s) Then Return ""
        Return makestring(Math.Round(CDbl(ConvertPoint(s)), 2), False)
    End Function

    ''' <summary>Puts the design point of the current record (offset, level, cover, slope) in its slot (indexput - 1).</summary>
    Public Sub GetSeCutOnly(ByRef rs As DAO.Recordset, ByRef xg() As Single, ByRef g() As Single, ByRef slope As Single, ByRef cover() As Short, ByRef xh2() As Single, ByRef h2() As Single)
        On Error Resume Next
        Dim i As Integer = rs.Fields("INDEXPUT").Value - 1
        If i < 0 Or i > UBound(xh2) Then Exit Sub
        xh2(i) = MyCsng(ConvertPoint(rs.Fields("offset").Value & ""))
        h2(i) = MyCsng(ConvertPoint(rs.Fields("Elevation").Value & ""))
        If Not IsDBNull(rs.Fields("Cover").Value) Then cover(i) = Val(rs.Fields("Cover").Value & "")
        If Not IsDBNull(rs.Fields("Slope").Value) Then slope = MyCsng(ConvertPoint(rs.Fields("Slope").Value & ""))
    End Sub

    ''' <summary>The variable side slopes of a station (&lt;road&gt;SideSlope) into v; False when it has none.</summary>
    Public Function GetSide2(ByRef v As RoadLayout.VarSlopes, ByVal st As String) As Boolean
        RoadSect.GetSideAt(MyCsng(ConvertPoint(st)), v)
        Return Trim(v.Lslope1(1) & v.Lslope2(1) & v.Rslope1(1) & v.Rslope2(1)) <> ""
    End Function

    ''' <summary>The volume between two sections of the given areas (or widths) the length apart: the average end area.</summary>
    Public Function CompVol(ByVal a1 As Double, ByVal a2 As Double, ByVal length As Double) As Double
        Return (a1 + a2) / 2 * length
    End Function

    ''' <summary>Copies a section record (all its arrays) into another.</summary>
    Public Sub TypeClone(ByRef a As SectionDes3, ByRef b As SectionDes3)
        b = a
        If a.offset IsNot Nothing Then b.offset = a.offset.Clone() : b.Elev = a.Elev.Clone() : b.INDEXPUT = a.INDEXPUT.Clone() : b.Cover = a.Cover.Clone() : b.WALL = a.WALL.Clone()
        If a.Slope IsNot Nothing Then b.Slope = a.Slope.Clone()
        If a.SlopeIN IsNot Nothing Then b.SlopeIN = a.SlopeIN.Clone()
        If a.sublayer IsNot Nothing Then b.sublayer = a.sublayer.Clone()
    End Sub

    ''' <summary>The level of the pipe profile (stations st, levels el, 1..n) at a station, as the gas profile runs straight between its points.</summary>
    Public Function OnGAS2A(ByRef st As Object, ByRef el As Object, ByRef d As Object, ByVal n As Short, ByVal station As Single) As Single
        Dim z As Object = 0
        RoadLongt.OnLong(st, el, n, station, z)
        Return z
    End Function

    ''' <summary>The gas pipe's level at a station (level), its top (gasHeight: level plus the diameter in mm) and the diameter (gas).</summary>
    Public Sub OnGAS3(ByRef st As Object, ByRef el As Object, ByRef tt As Object, ByVal n As Short, ByRef dia As Object, ByRef typ As Object, ByRef gas As Object, ByRef gasHeight As Object, ByRef level As Object, ByVal station As Single)
        Dim z As Object = 0
        RoadLongt.OnLong(st, el, n, station, z)
        level = z
        gas = 0
        For i As Integer = 1 To n - 1
            If station >= st(i) And station <= st(i + 1) Then gas = dia(i) : Exit For
        Next
        gasHeight = level + gas / 1000
    End Sub

    ''' <summary>The design profile as saved in the roads database (LONGDES): stations, levels and curve lengths (1..n).</summary>
    Public Sub getdesigndata2(ByRef st() As Single, ByRef el() As Single, ByRef tt() As Single, ByRef n As Short, ByVal side As Short, ByRef a As Object, ByRef b As Object, ByRef c As Object)
        n = 0
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; select distinct road,ST,ELEVATION,tt,INDEXPUT from LONGDES WHERE road=[pR] ORDER BY INDEXPUT")
            q.Parameters(0).Value = Globalvalue
            Dim rs As DAO.Recordset = q.OpenRecordset()
            ReDim st(0), el(0), tt(0)
            Do While Not rs.EOF
                If Trim(rs.Fields(1).Value & "") <> "" Then
                    n += 1
                    ReDim Preserve st(n) : ReDim Preserve el(n) : ReDim Preserve tt(n)
                    st(n) = MyCsng(ConvertPoint(rs.Fields(1).Value & "")) : el(n) = MyCsng(ConvertPoint(rs.Fields(2).Value & ""))
                    tt(n) = MyCsng(ConvertPoint(rs.Fields(3).Value & ""))
                End If
                rs.MoveNext()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>Moves each station's section arrays so that its offset 0 point is the centre slot (40, grid row 41).</summary>
    Public Sub MoveZeroSegments(ByRef s() As StrSubStations, ByVal n As Short)
        For i As Integer = 1 To n
            If s(i).offset Is Nothing Then Continue For
            Dim z As Integer = -1
            For j As Integer = 0 To 80
                If s(i).offset(j) = 0 And s(i).Elev(j) <> 0 Then z = j : Exit For
            Next
            Dim d As Integer = 40 - z
            If z < 0 Or d = 0 Then Continue For
            Dim o(80), e(80) As Single, l(80) As TemplLay, x(80) As Int16
            For j As Integer = 0 To 80
                Dim k As Integer = j - d
                If k >= 0 And k <= 80 Then o(j) = s(i).offset(k) : e(j) = s(i).Elev(k) : l(j) = s(i).Layers_Renamed(k) : x(j) = s(i).INDEXPUT(k)
            Next
            s(i).offset = o : s(i).Elev = e : s(i).Layers_Renamed = l : s(i).INDEXPUT = x
        Next
    End Sub
End Module

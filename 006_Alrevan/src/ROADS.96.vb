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
        If t = "" OrElse Not IsNumeric(ConvertPoint(t)) Then Return Nothing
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
End Module

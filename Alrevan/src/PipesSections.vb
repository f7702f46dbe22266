Option Strict Off
Option Explicit On

''' <summary>
''' The grids of the sections form and the .pip database: the manholes (sewage, drainage), the
''' design points (water supply) and the cable manholes (cables) of the pipeline the form shows,
''' and the ground profiles read from the surfaces along a pipeline.
''' Manholes grid: 1 name, 2 station, 3 distance, 4 invert, 5 drop, 6 depth, 7 slope, 8 diameter or
''' profile, 9 wall thickness, 10 receptor, 11 manhole IL, 12 material, 13 size, 14 pop, 15 ground,
''' 16 ground slope, 17 x, 18 y, 19 ip, 20 coordinate name, 21 height, 22 shape.
''' Design grid: 1 station, 2 distance, 3 level, 4 depth, 5 slope, 6 diameter, 7 material, 8 wall
''' thickness, 9 device, 10 flow rate, 11 ground, 12 ground slope, 13-17 valve.
''' Cables grid: 1 name, 2 station, 3 distance, 4 elevation, 5 depth, 6 ground, 7 number, 8
''' diameter, 9 x, 10 y, 11 height, 12 coordinate name, 13 type, 14 length, 15 width.
''' </summary>
Module PipesSections

    ''' <summary>The pipeline whose data the grids of the sections form hold ("" before a load).</summary>
    Public LoadedPipeline As String = ""

    Private Function V(ByVal g As SDFGrid.SDFlexGrid, ByVal r As Integer, ByVal c As Integer) As Object
        Dim t As String = Trim(g.get_TextMatrix(r, c))
        If t = "" OrElse Not IsNumeric(t) Then Return DBNull.Value
        Return ROADS.PortVal(t)
    End Function

    Private Function T(ByVal g As SDFGrid.SDFlexGrid, ByVal r As Integer, ByVal c As Integer) As String
        Return Trim(g.get_TextMatrix(r, c))
    End Function

    ''' <summary>
    ''' Writes the grid of the sections form that belongs to the pipeline's type into the database:
    ''' the manholes row by row in station order (rows the grid no longer has are deleted, new ones
    ''' added, fields the grid does not show kept), the design points or the cable manholes. Only
    ''' the pipeline the grids hold is written. Returns the number of rows written.
    ''' </summary>
    Public Function UpdatemanholesDetails(ByVal db As DAO.Database, ByVal pipeName As String, ByVal cadVersion As Boolean) As Short
        If pipeName = "" Or pipeName <> LoadedPipeline Then Return 0
        Dim id As Integer = pipes.GetpipesID(db, pipeName)
        If id = 0 Then Return 0
        Dim f As PipesSectionsAcad_frm = PipesSectionsAcad_frm
        Dim rs As DAO.Recordset, r As Integer, n As Short
        Select Case pipes.PipeTypeOf(id)
            Case 2
                pipes.PipQuery(db, "PARAMETERS [p0] Long; Delete * from design where pipes_id = [p0]", id).Execute()
                rs = db.OpenRecordset("design", DAO.RecordsetTypeEnum.dbOpenTable)
                Dim g As SDFGrid.SDFlexGrid = f.listdesign
                For r = 1 To g.Rows - 1
                    If IsDBNull(V(g, r, 1)) Then Continue For
                    rs.AddNew()
                    rs.Fields("pipes_id").Value = id
                    For Each c As String() In {New String() {"station", "1"}, New String() {"elevation", "3"}, New String() {"dh", "4"}, New String() {"slope", "5"}, New String() {"diam", "6"}, New String() {"wallThick", "8"}, New String() {"flowRate", "10"}, New String() {"size", "15"}}
                        rs.Fields(c(0)).Value = V(g, r, CInt(c(1)))
                    Next
                    For Each c As String() In {New String() {"matName", "7"}, New String() {"devName", "9"}, New String() {"Valve1", "13"}, New String() {"Valve2", "14"}, New String() {"cosize", "16"}, New String() {"compdevice", "17"}}
                        rs.Fields(c(0)).Value = T(g, r, CInt(c(1)))
                    Next
                    rs.Update()
                    n += 1
                Next
                rs.Close()
            Case 3
                pipes.PipQuery(db, "PARAMETERS [p0] Long; Delete * from cables where pipes_id = [p0]", id).Execute()
                rs = db.OpenRecordset("cables", DAO.RecordsetTypeEnum.dbOpenTable)
                Dim g As SDFGrid.SDFlexGrid = f.listcables
                For r = 1 To g.Rows - 1
                    If IsDBNull(V(g, r, 2)) Then Continue For
                    rs.AddNew()
                    rs.Fields("pipes_id").Value = id
                    rs.Fields("manholes").Value = T(g, r, 1)
                    rs.Fields("manholes_coor").Value = T(g, r, 12)
                    rs.Fields("type").Value = T(g, r, 13)
                    For Each c As String() In {New String() {"station", "2"}, New String() {"distance", "3"}, New String() {"elevation", "4"}, New String() {"depth", "5"}, New String() {"ground", "6"}, New String() {"number", "7"}, New String() {"diameter", "8"}, New String() {"manholes_x", "9"}, New String() {"manholes_y", "10"}, New String() {"height", "11"}, New String() {"length", "14"}, New String() {"width", "15"}}
                        rs.Fields(c(0)).Value = V(g, r, CInt(c(1)))
                    Next
                    rs.Update()
                    n += 1
                Next
                rs.Close()
            Case Else
                Dim g As SDFGrid.SDFlexGrid = f.listmanholes
                rs = pipes.ManholeRows(db, id)
                Dim atEnd As Boolean = rs.EOF
                For r = 1 To g.Rows - 1
                    If IsDBNull(V(g, r, 2)) Then Continue For
                    If atEnd Then
                        rs.AddNew()
                        rs.Fields("pipes_id").Value = id
                    Else
                        rs.Edit()
                    End If
                    rs.Fields("manholes_name").Value = T(g, r, 1)
                    rs.Fields("il_lt").Value = T(g, r, 4)
                    rs.Fields("il_rt").Value = T(g, r, 5)
                    rs.Fields("manhole_IL").Value = T(g, r, 11)
                    rs.Fields("manholes_material").Value = T(g, r, 12)
                    rs.Fields("size").Value = T(g, r, 13)
                    rs.Fields("manholes_coor").Value = T(g, r, 20)
                    If IsDBNull(V(g, r, 8)) And T(g, r, 8) <> "" Then
                        rs.Fields("profile_size").Value = T(g, r, 8)
                    Else
                        rs.Fields("diameter").Value = V(g, r, 8)
                    End If
                    For Each c As String() In {New String() {"manholes_st", "2"}, New String() {"slope", "7"}, New String() {"wall_thick", "9"}, New String() {"receptor", "10"}, New String() {"pop", "14"}, New String() {"ground", "15"}, New String() {"manholes_x", "17"}, New String() {"manholes_y", "18"}, New String() {"shape", "22"}}
                        rs.Fields(c(0)).Value = V(g, r, CInt(c(1)))
                    Next
                    rs.Fields("height").Value = If(IsDBNull(V(g, r, 6)), V(g, r, 21), V(g, r, 6))
                    rs.Fields("ip").Value = (T(g, r, 19) = "True" Or T(g, r, 19) = "-1" Or T(g, r, 19) = "1")
                    rs.Update()
                    If Not atEnd Then rs.MoveNext() : atEnd = rs.EOF
                    n += 1
                Next
                Do While Not atEnd AndAlso Not rs.EOF
                    rs.Delete()
                    rs.MoveNext()
                Loop
                rs.Close()
        End Select
        Return n
    End Function

    ''' <summary>
    ''' Reads the existing ("Existing", the topography) or designed ("Design") ground along a
    ''' pipeline ("all": every pipeline) from the surfaces: at each manhole (cable line: each
    ''' centre-line point) and every 10 m between them, stored as the pipeline's ground profile.
    ''' The grids of the sections form get the new ground when they show that pipeline. Returns
    ''' the number of points of the last pipeline read.
    ''' </summary>
    Public Function GetVerticaltopo(ByVal db As DAO.Database, ByVal kind As String, ByVal pipeName As String, ByVal refresh As Boolean) As Short
        Dim surface As GlobalEnums.SurfacesType = If(kind = "Design", GlobalEnums.SurfacesType.Design, GlobalEnums.SurfacesType.Topography)
        Dim table As String = If(kind = "Design", "designed_ground", "existing_ground")
        Dim ids As New List(Of Integer)
        If pipeName = "all" Then
            Dim rl As DAO.Recordset = db.OpenRecordset("select pipes_id from pipes_list order by pipes_id", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rl.EOF
                ids.Add(rl.Fields(0).Value)
                rl.MoveNext()
            Loop
            rl.Close()
        Else
            ids.Add(pipes.GetpipesID(db, pipeName))
        End If
        For Each id As Integer In ids
            Dim X() As Double = Nothing, Y() As Double = Nothing, st() As Single = Nothing, n As Short = 0
            If pipes.PipeTypeOf(id) = 3 Then
                pipes.CalcStation(id, X, Y, st, n)
            Else
                Dim rs As DAO.Recordset = pipes.ManholeRows(db, id)
                ReDim X(rs.RecordCount), Y(rs.RecordCount), st(rs.RecordCount)
                Do While Not rs.EOF
                    If Not IsDBNull(rs.Fields("manholes_x").Value) And Not IsDBNull(rs.Fields("manholes_y").Value) Then
                        n += 1
                        X(n) = rs.Fields("manholes_x").Value : Y(n) = rs.Fields("manholes_y").Value : st(n) = pipes.Nz(rs.Fields("manholes_st").Value, 0)
                    End If
                    rs.MoveNext()
                Loop
                rs.Close()
            End If
            If id = 0 Or n < 2 Then Continue For
            pipes.PipQuery(db, "PARAMETERS [p0] Long; Delete * from " & table & " where pipes_id = [p0]", id).Execute()
            Dim stations As New List(Of Double)
            For i As Integer = 1 To n - 1
                For s As Double = st(i) To st(i + 1) - 0.001 Step 10
                    stations.Add(s)
                Next
            Next
            stations.Add(st(n))
            Dim w As DAO.Recordset = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenTable)
            GetVerticaltopo = 0
            Dim k As Integer = 1
            For Each s As Double In stations
                Do While k < n - 1 AndAlso s > st(k + 1)
                    k += 1
                Loop
                Dim t As Double = If(st(k + 1) = st(k), 0, (s - st(k)) / (st(k + 1) - st(k)))
                Dim h As Single = DXFpoints.GetHeightByXY(X(k) + t * (X(k + 1) - X(k)), Y(k) + t * (Y(k + 1) - Y(k)), surface)
                w.AddNew()
                w.Fields("pipes_id").Value = id
                w.Fields(If(kind = "Design", "station", "ground_station")).Value = Math.Round(s, 3)
                w.Fields(If(kind = "Design", "elevation", "ground_elevation")).Value = If(h = -99999.99F Or h = 0, -5000, h)
                w.Fields("indexput").Value = GetVerticaltopo
                w.Update()
                GetVerticaltopo += 1
            Next
            w.Close()
        Next
        If refresh AndAlso pipeName = LoadedPipeline AndAlso pipeName <> "" Then
            Dim id As Integer = pipes.GetpipesID(db, pipeName)
            If PipesSectionsAcad_frm.combo_topo.SelectedIndex = If(kind = "Design", 1, 0) Then FillTopoGrid(db, id, PipesSectionsAcad_frm.combo_topo.SelectedIndex)
            If kind <> "Design" Then FillManholesGround(db, id)
        End If
    End Function

    ''' <summary>
    ''' Fills the ground grid of the sections form (0 station, 1 distance, 2 level) with the
    ''' pipeline's existing (index 0) or designed (1) ground; a gap (-5000) is a blank row.
    ''' </summary>
    Public Sub FillTopoGrid(ByVal db As DAO.Database, ByVal pipesid As Integer, ByVal index As Short)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listtopo
        Dim rs As DAO.Recordset
        If index = 1 Then
            rs = pipes.PipRows(db, "PARAMETERS [p0] Long; select station, elevation from designed_ground where pipes_id = [p0] order by indexput", pipesid)
        Else
            rs = pipes.PipRows(db, "PARAMETERS [p0] Long; select ground_station, ground_elevation from existing_ground where pipes_id = [p0] order by ground_station asc", pipesid)
        End If
        g.Rows = 1
        g.Rows = 2
        Dim r As Integer = 0, last As String = ""
        Do While Not rs.EOF
            r += 1
            If g.Rows <= r + 1 Then g.Rows = r + 2
            If pipes.Nz(rs.Fields(1).Value, -5000) <> -5000 Then
                g.set_TextMatrix(r, 0, makestring(rs.Fields(0).Value))
                g.set_TextMatrix(r, 2, makeC(rs.Fields(1).Value))
                If last <> "" Then g.set_TextMatrix(r, 1, makestring(ROADS.PortVal(g.get_TextMatrix(r, 0)) - ROADS.PortVal(last)))
                last = g.get_TextMatrix(r, 0)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' Fills the ground (15), depth (6) and ground slope (16) of the manholes grid from the
    ''' pipeline's existing ground profile.
    ''' </summary>
    Public Sub FillManholesGround(ByVal db As DAO.Database, ByVal pipesid As Integer)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listmanholes
        Dim gs() As Single = Nothing, gl() As Single = Nothing, n As Short, level As Single, found As Short
        pipes.GetdatGround(db, pipesid, n, gs, gl, GlobalEnums.SurfacesType.Topography)
        For r As Integer = 1 To g.Rows - 1
            If IsDBNull(V(g, r, 2)) Then Continue For
            pipes.OnLongp(gs, gl, n, V(g, r, 2), level, found)
            If found = 0 Then Continue For
            g.set_TextMatrix(r, 15, makestring(level))
            If Not IsDBNull(V(g, r, 4)) Then g.set_TextMatrix(r, 6, makestring(level - V(g, r, 4)))
            If r > 1 AndAlso Not IsDBNull(V(g, r - 1, 15)) AndAlso Not IsDBNull(V(g, r - 1, 2)) AndAlso V(g, r, 2) <> V(g, r - 1, 2) Then
                g.set_TextMatrix(r, 16, makestring((level - V(g, r - 1, 15)) / (V(g, r, 2) - V(g, r - 1, 2)) * 100))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the ground (11), depth (4) and ground slope (12) of the design grid (water supply)
    ''' from the pipeline's designed ground where it has one, else its existing ground.
    ''' </summary>
    Public Sub FillWaterGround(ByVal db As DAO.Database, ByVal cadVersion As Boolean)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listdesign
        Dim id As Integer = pipes.GetpipesID(db, LoadedPipeline)
        Dim ds() As Single = Nothing, dl() As Single = Nothing, nd As Short
        Dim ts() As Single = Nothing, tl() As Single = Nothing, nt As Short
        Dim level As Single, found As Short
        pipes.GetdatGround(db, id, nd, ds, dl, GlobalEnums.SurfacesType.Design)
        pipes.GetdatGround(db, id, nt, ts, tl, GlobalEnums.SurfacesType.Topography)
        For r As Integer = 1 To g.Rows - 1
            If IsDBNull(V(g, r, 1)) Then Continue For
            pipes.OnLongp(ds, dl, nd, V(g, r, 1), level, found)
            If found = 0 Then pipes.OnLongp(ts, tl, nt, V(g, r, 1), level, found)
            If found = 0 Then Continue For
            g.set_TextMatrix(r, 11, makestring(level))
            If Not IsDBNull(V(g, r, 3)) Then g.set_TextMatrix(r, 4, makestring(level - V(g, r, 3)))
            If r > 1 AndAlso Not IsDBNull(V(g, r - 1, 11)) AndAlso Not IsDBNull(V(g, r - 1, 1)) AndAlso V(g, r, 1) <> V(g, r - 1, 1) Then
                g.set_TextMatrix(r, 12, makestring((level - V(g, r - 1, 11)) / (V(g, r, 1) - V(g, r - 1, 1)) * 100))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lays out the design grid of the sections form (water supply) for the air valve setting
    ''' (1: valve columns shown) and names its columns in the user's captions of the
    ''' DesignGridCaptions table where there are any.
    ''' </summary>
    Public Sub DesignTableTitle(ByVal airValve As Short, ByVal lang As Short, ByVal metric As Short, ByVal acad As Boolean)
        PipesSectionsAcad_frm.ListDesignTitle(airValve, acad)
        If Not pipeAir.FindPipesDBTable("DesignGridCaptions") Then Exit Sub
        Dim rs As DAO.Recordset = pipes.pipesdb.OpenRecordset("select * from DesignGridCaptions", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            Dim c As Integer = pipes.Nz(rs.Fields("index").Value, -1)
            Dim caption As String = pipes.Nz(rs.Fields(If(lang = 1, "userHebrewCaption", "userCaption")).Value)
            If c > 0 And c < PipesSectionsAcad_frm.listdesign.Cols And caption <> "" Then PipesSectionsAcad_frm.listdesign.set_TextMatrix(0, c, caption)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Module

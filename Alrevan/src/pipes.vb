Option Strict Off
Option Explicit On
Imports System.Globalization

''' <summary>
''' The pipelines' shared state and the readers and writers of the project's .pip database:
''' the open database (pipesdb, opened and closed through PipelinesDB's use count cntDbOpen),
''' the current pipeline, the section range and the per-pipeline rows of pipes_list, manholes,
''' design, existing_ground, designed_ground and cables. Arrays come back 0-based in station
''' order unless a member says otherwise.
''' </summary>
Partial Module pipes

    Public pipesdb As DAO.Database
    Public cntDbOpen As Short
    Public PipesDbChecked As Boolean
    Public PipesCadVersion As Boolean
    Public Currentpipe As Integer
    Public Combo2State As Short
    Public MNcount As Integer
    Public mhpref As String
    Public MHpref1 As String
    Public tchek As Boolean
    Public ApplyPipe As Boolean
    Public PipesSel() As String
    Public PipesSelNum As Integer
    Public txt As String
    ' Section drawing: pipesbas is the datum of the profile in drawn units (datum level times
    ' hfactor, the length scale over the height scale); RangeFrom/RangeTo bound the stations drawn.
    Public pipesbas As Single
    Public hfactor As Single = 10
    Public RangeFrom As Single, RangeTo As Single
    Public LeftRange As Single, RightRange As Single
    Public SewageLayoutlayer As Object, DrainageLayoutlayer As Object, WaterLayoutlayer As Object
    Public pipelinesUnitList As New List(Of GlobalStructures.PipelinesUnitsType)
    Public ReadOnly PipeTypeNames() As String = {"Sewage", "Drainage", "Water Supply", "Cables"}

    Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    ''' <summary>A query on pipesdb whose values go in as the parameters p0, p1 ... in order.</summary>
    Friend Function PipQuery(ByVal db As DAO.Database, ByVal sql As String, ByVal ParamArray values() As Object) As DAO.QueryDef
        If db Is Nothing Then db = pipesdb
        PipQuery = db.CreateQueryDef("", sql)
        For i As Integer = 0 To values.Length - 1
            PipQuery.Parameters("p" & i).Value = values(i)
        Next
    End Function

    Friend Function PipRows(ByVal db As DAO.Database, ByVal sql As String, ByVal ParamArray values() As Object) As DAO.Recordset
        Return PipQuery(db, sql, values).OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    Friend Function Nz(ByVal v As Object, Optional ByVal def As Object = "") As Object
        If v Is Nothing OrElse IsDBNull(v) Then Return def
        Return v
    End Function

    ''' <summary>A number with two decimals, the point as decimal sign.</summary>
    Public Function makeC2(ByVal Value As Single) As String
        Return Value.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The pipes_id of the named pipeline, or 0. isRect is set when its profile is "Rect.".
    ''' </summary>
    Public Function GetpipesID(ByVal db As DAO.Database, ByVal pipeName As String, Optional ByRef isRect As Boolean = False) As Integer
        Dim rs As DAO.Recordset
        isRect = False
        rs = PipRows(db, "PARAMETERS [p0] Text ( 255 ); select * from pipes_list WHERE pipes_name=[p0] order by pipes_id", If(pipeName, ""))
        If rs.RecordCount > 0 Then
            rs.MoveFirst()
            GetpipesID = CInt(rs.Fields("pipes_id").Value)
            isRect = (Nz(rs.Fields("pipes_profile").Value) = "Rect.")
        End If
        rs.Close()
    End Function

    ''' <summary>The pipes_type of a pipeline (0 sewage ... 3 cables); the default type when unset.</summary>
    Public Function PipeTypeOf(ByVal pipesid As Integer) As Short
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        PipeTypeOf = p.Piptype
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select pipes_type from pipes_list where pipes_id = [p0]", pipesid)
        If rs.RecordCount > 0 AndAlso Not IsDBNull(rs.Fields(0).Value) Then PipeTypeOf = rs.Fields(0).Value
        rs.Close()
    End Function

    ''' <summary>The manhole rows of a pipeline in station order.</summary>
    Friend Function ManholeRows(ByVal db As DAO.Database, ByVal pipesid As Integer) As DAO.Recordset
        Return PipRows(db, "PARAMETERS [p0] Long; select * FROM manholes WHERE pipes_id=[p0] ORDER BY manholes_st ASC", pipesid)
    End Function

    ''' <summary>
    ''' Manholes of a pipeline: names, stations, pipe diameters, x, y, their count, profile sizes,
    ''' ground levels and materials. The arrays hold count + 2 entries, the last ones empty.
    ''' </summary>
    Public Sub GetDat1(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef names() As String, ByRef stations() As Double, ByRef diameters() As Single, ByRef X() As Double, ByRef Y() As Double, ByRef count As Short, ByRef profiles() As String, ByRef grounds() As Single, ByRef materials() As String)
        Dim rs As DAO.Recordset = ManholeRows(db, pipesid)
        count = rs.RecordCount
        ReDim names(count + 1), stations(count + 1), diameters(count + 1), X(count + 1), Y(count + 1), profiles(count + 1), grounds(count + 1), materials(count + 1)
        For i As Integer = 0 To count - 1
            With rs.Fields
                names(i) = Nz(.Item("manholes_name").Value)
                stations(i) = Nz(.Item("manholes_st").Value, 0)
                diameters(i) = Nz(.Item("diameter").Value, 0)
                X(i) = Nz(.Item("manholes_x").Value, 0)
                Y(i) = Nz(.Item("manholes_y").Value, 0)
                profiles(i) = Nz(.Item("profile_size").Value)
                grounds(i) = Nz(.Item("ground").Value, 0)
                materials(i) = Nz(.Item("manholes_material").Value)
            End With
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Levels of the manholes of a pipeline in station order: invert levels and drops as text,
    ''' il2, slopes (%), depths, receptor levels, invert levels as numbers, wall thicknesses,
    ''' manhole sizes and shapes (0 round). The arrays hold count + 2 entries.
    ''' </summary>
    Public Sub Getdat2(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef ils() As String, ByRef drops() As String, ByRef il2() As String, ByRef slopes() As Single, ByRef depths() As Single, ByRef receptors() As Single, ByRef ilValues() As Single, ByRef wallThick() As Single, ByRef sizes() As String, ByRef shapes() As Short)
        Dim rs As DAO.Recordset = ManholeRows(db, pipesid)
        Dim n As Integer = rs.RecordCount
        ReDim ils(n + 1), drops(n + 1), il2(n + 1), slopes(n + 1), depths(n + 1), receptors(n + 1), ilValues(n + 1), wallThick(n + 1), sizes(n + 1), shapes(n + 1)
        For i As Integer = 0 To n - 1
            With rs.Fields
                ils(i) = Trim(Nz(.Item("il_lt").Value))
                drops(i) = Trim(Nz(.Item("il_rt").Value))
                il2(i) = Nz(.Item("il2").Value)
                slopes(i) = Nz(.Item("slope").Value, 0)
                depths(i) = Nz(.Item("height").Value, 0)
                receptors(i) = Nz(.Item("receptor").Value, 0)
                ilValues(i) = ROADS.PortVal(ils(i))
                wallThick(i) = Nz(.Item("wall_thick").Value, 0)
                sizes(i) = Nz(.Item("size").Value)
                shapes(i) = Nz(.Item("shape").Value, 0)
            End With
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The design points of a (water supply) pipeline: stations, levels, diameters, the material
    ''' of its first point, depths (dh) and their count.
    ''' </summary>
    Public Sub getdat3(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef stations() As Double, ByRef levels() As Double, ByRef diameters() As Single, ByRef material As String, ByRef depths() As Single, ByRef count As Short)
        Dim rs As DAO.Recordset = PipRows(db, "PARAMETERS [p0] Long; select * FROM design WHERE pipes_id=[p0] ORDER BY station ASC", pipesid)
        count = rs.RecordCount
        ReDim stations(count + 1), levels(count + 1), diameters(count + 1), depths(count + 1)
        material = ""
        For i As Integer = 0 To count - 1
            stations(i) = Nz(rs.Fields("station").Value, 0)
            levels(i) = Nz(rs.Fields("elevation").Value, 0)
            diameters(i) = Nz(rs.Fields("diam").Value, 0)
            depths(i) = Nz(rs.Fields("dh").Value, 0)
            If i = 0 Then material = Nz(rs.Fields("matName").Value)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>The cable manholes of a cable line: names, stations, diameters, x, y and count.</summary>
    Public Sub GetDat4(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef names() As String, ByRef stations() As Single, ByRef diameters() As Single, ByRef X() As Double, ByRef Y() As Double, ByRef count As Short)
        Dim rs As DAO.Recordset = CableRows(db, pipesid)
        count = rs.RecordCount
        ReDim names(count + 1), stations(count + 1), diameters(count + 1), X(count + 1), Y(count + 1)
        For i As Integer = 0 To count - 1
            names(i) = Nz(rs.Fields("manholes").Value)
            stations(i) = Nz(rs.Fields("station").Value, 0)
            diameters(i) = Nz(rs.Fields("diameter").Value, 0)
            X(i) = Nz(rs.Fields("manholes_x").Value, 0)
            Y(i) = Nz(rs.Fields("manholes_y").Value, 0)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The levels and sizes of the cable manholes: elevation and depth as text, coordinate names,
    ''' ground, height, length, width, type, number of cables, row order, names, distance and
    ''' elevation.
    ''' </summary>
    Public Sub GetDat5(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef elevTexts() As String, ByRef depthTexts() As String, ByRef coors() As String, ByRef grounds() As Single, ByRef heights() As Single, ByRef lengths() As Single, ByRef widths() As Single, ByRef types() As String, ByRef numbers() As Short, ByRef order() As Short, ByRef names() As String, ByRef distances() As Single, ByRef elevations() As Single)
        Dim rs As DAO.Recordset = CableRows(db, pipesid)
        Dim n As Integer = rs.RecordCount
        ReDim elevTexts(n + 1), depthTexts(n + 1), coors(n + 1), grounds(n + 1), heights(n + 1), lengths(n + 1), widths(n + 1), types(n + 1), numbers(n + 1), order(n + 1), names(n + 1), distances(n + 1), elevations(n + 1)
        For i As Integer = 0 To n - 1
            With rs.Fields
                elevTexts(i) = If(IsDBNull(.Item("elevation").Value), "", makestring(.Item("elevation").Value, True))
                depthTexts(i) = If(IsDBNull(.Item("depth").Value), "", makestring(.Item("depth").Value))
                coors(i) = Nz(.Item("manholes_coor").Value)
                grounds(i) = Nz(.Item("ground").Value, 0)
                heights(i) = Nz(.Item("height").Value, 0)
                lengths(i) = Nz(.Item("length").Value, 0)
                widths(i) = Nz(.Item("width").Value, 0)
                types(i) = Nz(.Item("type").Value)
                numbers(i) = Nz(.Item("number").Value, 0)
                order(i) = i + 1
                names(i) = Nz(.Item("manholes").Value)
                distances(i) = Nz(.Item("distance").Value, 0)
                elevations(i) = Nz(.Item("elevation").Value, 0)
            End With
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    Friend Function CableRows(ByVal db As DAO.Database, ByVal pipesid As Integer) As DAO.Recordset
        Return PipRows(db, "PARAMETERS [p0] Long; select * FROM cables WHERE pipes_id=[p0] ORDER BY station ASC", pipesid)
    End Function

    ''' <summary>
    ''' A ground profile of a pipeline: existing ground (Topography) or designed ground (Design).
    ''' Stations and levels run from index 1 to count; gaps (-5000) are left out.
    ''' </summary>
    Public Sub GetdatGround(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef count As Short, ByRef stations() As Single, ByRef levels() As Single, ByVal surface As GlobalEnums.SurfacesType)
        Dim rs As DAO.Recordset
        If surface = GlobalEnums.SurfacesType.Topography Then
            rs = PipRows(db, "PARAMETERS [p0] Long; select ground_station, ground_elevation from existing_ground where pipes_id = [p0] order by ground_station asc", pipesid)
        Else
            rs = PipRows(db, "PARAMETERS [p0] Long; select station, elevation from designed_ground where pipes_id = [p0] order by station asc", pipesid)
        End If
        count = 0
        ReDim stations(rs.RecordCount + 1), levels(rs.RecordCount + 1)
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields(1).Value) AndAlso rs.Fields(1).Value <> -5000 Then
                count += 1
                stations(count) = Nz(rs.Fields(0).Value, 0)
                levels(count) = rs.Fields(1).Value
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>The number of points of a pipeline's existing (kind 0) or designed (1) ground.</summary>
    Public Sub GetdatGroundNum(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef count As Short, ByVal kind As Short)
        Dim s() As Single = Nothing, l() As Single = Nothing
        GetdatGround(db, pipesid, count, s, l, kind)
    End Sub

    ''' <summary>
    ''' Writes the ground grid of the sections form (stations in column 0, levels in column 2)
    ''' as the pipeline's existing (groundIndex 0) or designed (1) ground, when the grid holds that
    ''' pipeline. A row with a station and no level is kept as a gap (-5000).
    ''' </summary>
    Public Sub UpdateGround(ByVal db As DAO.Database, ByVal pipeName As String, ByVal groundIndex As Short, ByVal cadVersion As Boolean)
        If pipeName <> PipesSections.LoadedPipeline Then Exit Sub
        Dim grid As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listtopo
        Dim id As Integer = GetpipesID(db, pipeName)
        Dim rs As DAO.Recordset, r As Integer, n As Short
        If id = 0 Or groundIndex < 0 Or groundIndex > 1 Then Exit Sub
        Dim table As String = If(groundIndex = 0, "existing_ground", "designed_ground")
        PipQuery(db, "PARAMETERS [p0] Long; Delete * from " & table & " where pipes_id = [p0]", id).Execute()
        rs = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenTable)
        For r = 1 To grid.Rows - 1
            If IsNumeric(grid.get_TextMatrix(r, 0)) Then
                rs.AddNew()
                rs.Fields("pipes_id").Value = id
                rs.Fields(If(groundIndex = 0, "ground_station", "station")).Value = ROADS.PortVal(grid.get_TextMatrix(r, 0))
                rs.Fields(If(groundIndex = 0, "ground_elevation", "elevation")).Value = If(IsNumeric(grid.get_TextMatrix(r, 2)), ROADS.PortVal(grid.get_TextMatrix(r, 2)), -5000)
                rs.Fields("indexput").Value = n
                n += 1
                rs.Update()
            End If
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The settings of a pipe type from pipes_types: diameter units, manhole cover, pipe cover,
    ''' slope calculation (0 between centres, 1 without the manholes) and the drop counted as an
    ''' external drop (cm). byType False reads the type of the current report, or the first row.
    ''' </summary>
    Public Sub Getdatproject(ByVal db As DAO.Database, ByRef units As String, ByRef cover As String, ByRef pipeCover As String, ByRef slopeCalculation As Short, ByRef externalDrop As String, ByVal byType As Boolean, ByVal pipeType As Short)
        Dim typeName As String = If(byType, PipeTypeNames(pipeType), MODULE11.Pipe_Report_Name)
        Dim rs As DAO.Recordset = PipRows(db, "PARAMETERS [p0] Text ( 255 ); select * from pipes_types where pipes_type = [p0]", If(typeName, ""))
        If rs.RecordCount = 0 Then rs = db.OpenRecordset("select * from pipes_types", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.RecordCount > 0 Then
            rs.MoveFirst()
            units = Trim(Nz(rs.Fields("midot").Value))
            cover = Trim(Nz(rs.Fields("cover").Value))
            pipeCover = Trim(Nz(rs.Fields("pipe_cover").Value))
            slopeCalculation = Nz(rs.Fields("slope_calculation").Value, 0)
            externalDrop = CStr(Nz(rs.Fields("external_drop").Value, ""))
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' The unit ("Mm", "Cm", "Inches") of a kind of size of a pipe type: the Units table's row, else
    ''' the pipe type's units in pipes_types for pipe diameters, else "Cm".
    ''' </summary>
    Public Function GetDiamUnitByPipeType(ByVal pipeType As Short, ByVal kind As GlobalEnums.UnitType) As String
        Dim typeName As String = PipeTypeNames(pipeType)
        If pipelinesUnitList.Count = 0 AndAlso pipesdb IsNot Nothing Then LoadUnits()
        For Each u As GlobalStructures.PipelinesUnitsType In pipelinesUnitList
            If u.PipelinesType = typeName And u.UnitType = kind.ToString Then Return u.Unit
        Next
        If kind = GlobalEnums.UnitType.PipeDiameter AndAlso pipesdb IsNot Nothing Then
            Dim units As String = "", s As String = "", e As String = "", c As Short
            Getdatproject(pipesdb, units, s, s, c, e, True, pipeType)
            If units <> "" Then Return units
        End If
        Return "Cm"
    End Function

    ''' <summary>Reads the Units table into pipelinesUnitList.</summary>
    Public Sub LoadUnits()
        pipelinesUnitList.Clear()
        If Not pipeAir.FindPipesDBTable("Units") Then Exit Sub
        Dim rs As DAO.Recordset = pipesdb.OpenRecordset("select * from Units", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            pipelinesUnitList.Add(New GlobalStructures.PipelinesUnitsType With {.PipelinesType = Nz(rs.Fields("pipelinesType").Value), .UnitType = Nz(rs.Fields("unitType").Value), .Unit = Nz(rs.Fields("unit").Value)})
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' Materials of the pipes of a pipeline: from the design table (mode 2, water supply) or from
    ''' the manholes (other modes), one per point in station order.
    ''' </summary>
    Public Sub GetMaterialsSections(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef materials() As String, ByVal mode As Integer)
        Dim rs As DAO.Recordset
        If mode = 2 Then
            rs = PipRows(db, "PARAMETERS [p0] Long; select matName from design where pipes_id = [p0] order by station", pipesid)
        Else
            rs = PipRows(db, "PARAMETERS [p0] Long; select manholes_material from manholes where pipes_id = [p0] order by manholes_st", pipesid)
        End If
        ReDim materials(rs.RecordCount + 1)
        For i As Integer = 0 To rs.RecordCount - 1
            materials(i) = Trim(Nz(rs.Fields(0).Value))
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>Wall thicknesses per point: from the design table (fromDesign) or the manholes.</summary>
    Public Sub GetWallthicksSections(ByVal db As DAO.Database, ByVal pipesid As Integer, ByRef wallThick() As Single, ByVal fromDesign As Boolean)
        Dim rs As DAO.Recordset
        If fromDesign Then
            rs = PipRows(db, "PARAMETERS [p0] Long; select wallThick from design where pipes_id = [p0] order by station", pipesid)
        Else
            rs = PipRows(db, "PARAMETERS [p0] Long; select wall_thick from manholes where pipes_id = [p0] order by manholes_st", pipesid)
        End If
        ReDim wallThick(rs.RecordCount + 1)
        For i As Integer = 0 To rs.RecordCount - 1
            wallThick(i) = Nz(rs.Fields(0).Value, 0)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The centre line of a cable line from cables_center: x, y and the station of each point
    ''' (the length along the line), 1 to count.
    ''' </summary>
    Public Sub CalcStation(ByVal pipesid As Integer, ByRef X() As Double, ByRef Y() As Double, ByRef stations() As Single, ByRef count As Short)
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select * FROM cables_center WHERE pipes_id=[p0]", pipesid)
        count = 0
        ReDim X(rs.RecordCount + 1), Y(rs.RecordCount + 1), stations(rs.RecordCount + 1)
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("center_x").Value) And Not IsDBNull(rs.Fields("center_y").Value) Then
                count += 1
                X(count) = rs.Fields("center_x").Value
                Y(count) = rs.Fields("center_y").Value
                If count > 1 Then stations(count) = stations(count - 1) + Math.Sqrt((X(count) - X(count - 1)) ^ 2 + (Y(count) - Y(count - 1)) ^ 2)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' The cable manholes of a cable line in station order: stations, names, numbers of cables,
    ''' diameters, count, lengths and widths. centres is the number of centre-line points.
    ''' </summary>
    Public Sub GetCables(ByVal pipesid As Integer, ByRef stations() As Single, ByRef names() As String, ByRef numbers() As Short, ByRef diameters() As Single, ByRef count As Short, ByVal centres As Short, ByRef lengths() As Single, ByRef widths() As Single)
        Dim rs As DAO.Recordset = CableRows(pipesdb, pipesid)
        count = rs.RecordCount
        ReDim stations(count + 1), names(count + 1), numbers(count + 1), diameters(count + 1), lengths(count + 1), widths(count + 1)
        For i As Integer = 0 To count - 1
            stations(i) = Nz(rs.Fields("station").Value, 0)
            names(i) = Nz(rs.Fields("manholes").Value)
            numbers(i) = Nz(rs.Fields("number").Value, 0)
            diameters(i) = Nz(rs.Fields("diameter").Value, 0)
            lengths(i) = Nz(rs.Fields("length").Value, 0)
            widths(i) = Nz(rs.Fields("width").Value, 0)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Gives the cable manholes of a cable line the stations of their coordinates on the centre
    ''' line, adds manholes at centre-line points that have none (named by MNcount), and writes
    ''' them back in station order. pipeIndex is the 1-based position of the line in pipes_list.
    ''' </summary>
    Public Sub AddAndSortNewManholes(ByVal pipeIndex As Integer)
        Dim rs As DAO.Recordset = pipesdb.OpenRecordset("select * FROM pipes_list ORDER BY pipes_id ASC", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim id As Integer
        If pipeIndex < 1 Or pipeIndex > rs.RecordCount Then rs.Close() : Exit Sub
        rs.Move(pipeIndex - 1)
        id = rs.Fields("pipes_id").Value
        rs.Close()
        Dim X() As Double = Nothing, Y() As Double = Nothing, st() As Single = Nothing, n As Short
        CalcStation(id, X, Y, st, n)
        If n < 2 Then Exit Sub
        rs = CableRows(pipesdb, id)
        Dim have As New List(Of Single)
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("manholes_x").Value) AndAlso Not IsDBNull(rs.Fields("manholes_y").Value) Then
                Dim s As Single = StationOnLine(X, Y, st, n, rs.Fields("manholes_x").Value, rs.Fields("manholes_y").Value)
                rs.Edit() : rs.Fields("station").Value = s : rs.Update()
            End If
            have.Add(Nz(rs.Fields("station").Value, -1))
            rs.MoveNext()
        Loop
        rs.Close()
        rs = pipesdb.OpenRecordset("cables", DAO.RecordsetTypeEnum.dbOpenTable)
        For i As Integer = 1 To n
            If Not have.Exists(Function(h) Math.Abs(h - st(i)) < 0.01) Then
                MNcount += 1
                rs.AddNew()
                rs.Fields("pipes_id").Value = id
                rs.Fields("manholes").Value = "MN" & MNcount
                rs.Fields("station").Value = st(i)
                rs.Fields("manholes_x").Value = X(i)
                rs.Fields("manholes_y").Value = Y(i)
                rs.Update()
            End If
        Next
        rs.Close()
    End Sub

    ''' <summary>The station of the point of a polyline (1..n) nearest to x, y.</summary>
    Friend Function StationOnLine(ByVal X() As Double, ByVal Y() As Double, ByVal st() As Single, ByVal n As Short, ByVal px As Double, ByVal py As Double) As Single
        Dim best As Double = Double.MaxValue
        For i As Integer = 1 To n - 1
            Dim dx As Double = X(i + 1) - X(i), dy As Double = Y(i + 1) - Y(i), l2 As Double = dx * dx + dy * dy
            Dim t As Double = If(l2 = 0, 0, ((px - X(i)) * dx + (py - Y(i)) * dy) / l2)
            t = Math.Max(0, Math.Min(1, t))
            Dim d As Double = (X(i) + t * dx - px) ^ 2 + (Y(i) + t * dy - py) ^ 2
            If d < best Then best = d : StationOnLine = st(i) + t * Math.Sqrt(l2)
        Next
    End Function

    ''' <summary>The largest n of the manholes named MN&lt;n&gt; in the pipelines database.</summary>
    Public Function MaxManholeIndex() As Short
        For Each sql As String In {"select manholes_name from manholes", "select manholes from cables"}
            Dim rs As DAO.Recordset = pipesdb.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rs.EOF
                Dim s As String = Nz(rs.Fields(0).Value)
                If UCase(Left(s, 2)) = "MN" AndAlso IsNumeric(Mid(s, 3)) AndAlso Val(Mid(s, 3)) < 32767 Then MaxManholeIndex = Math.Max(MaxManholeIndex, CShort(Val(Mid(s, 3))))
                rs.MoveNext()
            Loop
            rs.Close()
        Next
    End Function

    ''' <summary>The valves stored in the design rows of a pipeline, 1 to count, in station order.</summary>
    Public Sub GetValvesFromDB(ByRef valves() As PipesDorot.Valve, ByRef count As Short, ByVal pipesid As Integer)
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select * FROM design WHERE pipes_id=[p0] ORDER BY station ASC", pipesid)
        count = 0
        ReDim valves(rs.RecordCount)
        Do While Not rs.EOF
            If Trim(Nz(rs.Fields("Valve1").Value)) <> "" Or Trim(Nz(rs.Fields("Valve2").Value)) <> "" Then
                count += 1
                valves(count).Station = Nz(rs.Fields("station").Value, 0)
                valves(count).Elevation = Nz(rs.Fields("elevation").Value, 0)
                valves(count).Vtype = Trim(Nz(rs.Fields("Valve1").Value))
                valves(count).VtypeB = Trim(Nz(rs.Fields("Valve2").Value))
                valves(count).size = Nz(rs.Fields("size").Value, 0)
                valves(count).CoSize = Nz(rs.Fields("cosize").Value)
                valves(count).Device = Nz(rs.Fields("compdevice").Value)
                valves(count).count = 1
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' The auto design ranges of a pipeline (1 to count): from station, depth of the inverts below
    ''' the ground, to station and the slope (%) the inverts fall by.
    ''' </summary>
    Public Sub GetAutoDesignStations(ByVal pipesid As Integer, ByRef fromSt() As Single, ByRef depths() As Single, ByRef toSt() As Single, ByRef slopes() As Single, ByRef count As Short)
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select * from AutoDesignStations where pipes_id = [p0] order by indexput", pipesid)
        count = rs.RecordCount
        ReDim fromSt(count), depths(count), toSt(count), slopes(count)
        For i As Integer = 1 To count
            fromSt(i) = Nz(rs.Fields("Fromst").Value, 0)
            depths(i) = Nz(rs.Fields("depth").Value, 0)
            toSt(i) = Nz(rs.Fields("Tost").Value, 0)
            slopes(i) = Nz(rs.Fields("Slope").Value, 0)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>Replaces the auto design ranges of a pipeline (1 to count, as GetAutoDesignStations).</summary>
    Public Sub SetAutoDesignStations(ByVal pipesid As Integer, ByVal fromSt() As Single, ByVal depths() As Single, ByVal toSt() As Single, ByVal slopes() As Single, ByVal count As Short)
        PipQuery(pipesdb, "PARAMETERS [p0] Long; Delete * from AutoDesignStations where pipes_id = [p0]", pipesid).Execute()
        Dim rs As DAO.Recordset = pipesdb.OpenRecordset("AutoDesignStations", DAO.RecordsetTypeEnum.dbOpenTable)
        For i As Integer = 1 To count
            rs.AddNew()
            rs.Fields("pipes_id").Value = pipesid
            rs.Fields("Fromst").Value = fromSt(i)
            rs.Fields("depth").Value = depths(i)
            rs.Fields("Tost").Value = toSt(i)
            rs.Fields("Slope").Value = slopes(i)
            rs.Fields("indexput").Value = i
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>The smoothing of a pipeline's section (pipes_list.Smooth).</summary>
    Public Function GetSmoothMode(ByVal pipesid As Integer) As Boolean
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select Smooth from pipes_list where pipes_id = [p0]", pipesid)
        If rs.RecordCount > 0 Then GetSmoothMode = CBool(Nz(rs.Fields(0).Value, False))
        rs.Close()
    End Function

    Public Sub SetSmoothMode(ByVal pipesid As Integer, ByVal smooth As Boolean)
        PipQuery(pipesdb, "PARAMETERS [p0] Bit, [p1] Long; update pipes_list set Smooth = [p0] where pipes_id = [p1]", smooth, pipesid).Execute()
    End Sub

    ''' <summary>Sets the smoothing of every pipeline.</summary>
    Public Sub UpdateSmoothToAllPipes(ByVal smooth As Boolean)
        PipQuery(pipesdb, "PARAMETERS [p0] Bit; update pipes_list set Smooth = [p0]", smooth).Execute()
    End Sub

    ''' <summary>The units of the pipe diameters of each pipe type (0 sewage ... 3 cables).</summary>
    Public Sub GetDiamUnits(ByRef units() As String)
        For t As Short = 0 To 3
            units(t) = GetDiamUnitByPipeType(t, GlobalEnums.UnitType.PipeDiameter)
        Next
    End Sub

    ''' <summary>Stores the units of the pipe diameters of the named pipe types (pipes_types.midot).</summary>
    Public Sub SetDiamUnits(ByVal units() As String, ByVal typeNames() As String)
        For t As Integer = 0 To Math.Min(units.Length, typeNames.Length) - 1
            If Trim(units(t)) = "" Then Continue For
            Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Text ( 255 ); select * from pipes_types where pipes_type = [p0]", typeNames(t))
            If rs.RecordCount = 0 Then
                rs.AddNew()
                rs.Fields("pipes_type").Value = typeNames(t)
            Else
                rs.Edit()
            End If
            rs.Fields("midot").Value = Trim(units(t))
            rs.Update()
            rs.Close()
        Next
        pipelinesUnitList.Clear()
    End Sub

    ''' <summary>The depth segments of the current report's pipe type (drainage or sewage depths).</summary>
    Public Sub Fill_segments(ByVal db As DAO.Database, ByRef rs As DAO.Recordset)
        rs = db.OpenRecordset(If(MODULE11.Pipe_Report_Name = "Drainage", "select * from drainage_depths order by depth", "select * from sewage_depths order by depth"), DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Sub

    ''' <summary>Closes the pipelines database whatever its use count (project close).</summary>
    Public Sub Closepip()
        On Error Resume Next
        If pipesdb IsNot Nothing Then pipesdb.Close()
        pipesdb = Nothing
        cntDbOpen = 0
        PipesDbChecked = False
        pipelinesUnitList.Clear()
    End Sub

End Module

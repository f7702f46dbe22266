Option Strict Off
Option Explicit On

''' <summary>
''' Water supply data of the pipelines database: materials (friction, e-factor, for pipe type 1
''' sewage/drainage or 2 water supply), devices, commercial air valves and valve types, and the
''' per-point data of a pipeline's design that the air valve sizing reads.
''' </summary>
Module pipeAir

    Public Structure MaterialData
        Dim materialName() As String
        Dim friction() As Double
        Dim eFactor() As Double
    End Structure

    ''' <summary>The design points of a water pipeline, 0-based in station order.</summary>
    Public Structure DataAirVavle
        Dim FlowRate() As Single
        Dim DeviceName() As String
        Dim materialName() As String
        Dim WallThinck() As Single
        Dim materialF() As Double
        Dim materialY() As Double
    End Structure

    ''' <summary>True when the pipelines database holds a table of that name (any case).</summary>
    Public Function FindPipesDBTable(ByVal tableName As String) As Boolean
        For Each t As DAO.TableDef In pipes.pipesdb.TableDefs
            If String.Compare(t.Name, tableName, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>The device names, 1 to count.</summary>
    Public Sub GetNameDevices(ByVal db As DAO.Database, ByRef names() As String, ByRef count As Short)
        Dim rs As DAO.Recordset = db.OpenRecordset("select devName from devices order by inputind", DAO.RecordsetTypeEnum.dbOpenDynaset)
        count = rs.RecordCount
        ReDim names(count)
        For i As Integer = 1 To count
            names(i) = pipes.Nz(rs.Fields(0).Value)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>The material names of a pipe type (1 sewage/drainage, 2 water supply), 1 to count.</summary>
    Public Sub GetNameMaterials(ByVal db As DAO.Database, ByRef names() As String, ByRef count As Short, ByVal pipeType As Short)
        Dim m As MaterialData
        GetDataMaterials(db, m, count, If(pipeType = 2, 2, 1))
        names = m.materialName
    End Sub

    ''' <summary>The materials of a pipe type (1 or 2) with their friction and e-factor, 1 to count.</summary>
    Public Sub GetDataMaterials(ByVal db As DAO.Database, ByRef data As MaterialData, ByRef count As Short, ByVal pipeType As Integer)
        Dim rs As DAO.Recordset = pipes.PipRows(db, "PARAMETERS [p0] Single; select * from materials where pipe_type = [p0] order by inputind", pipeType)
        count = rs.RecordCount
        ReDim data.materialName(count), data.friction(count), data.eFactor(count)
        For i As Integer = 1 To count
            data.materialName(i) = pipes.Nz(rs.Fields("matName").Value)
            data.friction(i) = pipes.Nz(rs.Fields("friction").Value, 0)
            data.eFactor(i) = pipes.Nz(rs.Fields("eFactor").Value, 0)
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' The design points of a pipeline (pipes_id) with the flow rate, device, material, wall
    ''' thickness and the material's friction (materialF) and e-factor (materialY) at each.
    ''' </summary>
    Public Sub GetDataAirValves(ByVal db As DAO.Database, ByVal pipesid As Object, ByRef data As DataAirVavle)
        Dim m As MaterialData, nm As Short
        GetDataMaterials(db, m, nm, 2)
        Dim rs As DAO.Recordset = pipes.PipRows(db, "PARAMETERS [p0] Long; select * FROM design WHERE pipes_id=[p0] ORDER BY station ASC", CInt(pipesid))
        Dim n As Integer = rs.RecordCount
        ReDim data.FlowRate(n), data.DeviceName(n), data.materialName(n), data.WallThinck(n), data.materialF(n), data.materialY(n)
        For i As Integer = 0 To n - 1
            data.FlowRate(i) = pipes.Nz(rs.Fields("flowRate").Value, 0)
            data.DeviceName(i) = pipes.Nz(rs.Fields("devName").Value)
            data.materialName(i) = pipes.Nz(rs.Fields("matName").Value)
            data.WallThinck(i) = pipes.Nz(rs.Fields("wallThick").Value, 0)
            For k As Integer = 1 To nm
                If m.materialName(k) = data.materialName(i) Then data.materialF(i) = m.friction(k) : data.materialY(i) = m.eFactor(k)
            Next
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Puts the default materials of a pipe type (1 sewage/drainage, 2 water supply) in place when
    ''' the table has none of that type: Hazen-Williams friction factor and roughness (mm).
    ''' </summary>
    Public Sub Fill_Materials(ByVal db As DAO.Database, ByVal pipeType As Short)
        Dim m As MaterialData, n As Short
        GetDataMaterials(db, m, n, pipeType)
        If n > 0 Then Exit Sub
        Dim rows() As String = If(pipeType = 2,
            {"Steel|120|0.045", "Ductile Iron|130|0.25", "Cast Iron|100|0.26", "PVC|150|0.0015", "Fiberglass|150|0.01", "Concrete|120|1", "PE|150|0.0015", "A/C|140|0.03"},
            {"Concrete|120|1", "PVC|150|0.0015", "Steel|120|0.045", "Pexgol|150|0.0015"})
        Dim rs As DAO.Recordset = db.OpenRecordset("materials", DAO.RecordsetTypeEnum.dbOpenTable)
        For i As Integer = 0 To rows.Length - 1
            Dim v() As String = rows(i).Split("|"c)
            rs.AddNew()
            rs.Fields("inputind").Value = i + 1
            rs.Fields("matName").Value = v(0)
            rs.Fields("friction").Value = ROADS.PortVal(v(1))
            rs.Fields("eFactor").Value = ROADS.PortVal(v(2))
            rs.Fields("pipe_type").Value = pipeType
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>Puts the default devices (with their inlet and outlet valves) in place when there are none.</summary>
    Public Sub Fill_Devices(ByVal db As DAO.Database)
        SeedTable(db, "devices", {"inputind", "devName", "inletV", "outletV"}, {"1|Gate valve|A|A", "2|Butterfly valve|A|A", "3|Check valve|K|K", "4|Pressure reducer|KA|KA"})
    End Sub

    ''' <summary>
    ''' Puts the default commercial air valves in place when there are none: the orifice size
    ''' (mm) each one serves and its type for the two kinds of valve.
    ''' </summary>
    Public Sub FillCommercialTable(ByVal db As DAO.Database)
        SeedTable(db, "commercial", {"inputind", "calOrifSize", "cType", "recVavA", "recVavB"}, {"1|5|A|A 1""|KA 1""", "2|12|A|A 2""|KA 2""", "3|25|KA|KA 2""|KA 3""", "4|50|KA|KA 3""|KA 4""", "5|100|KA|KA 4""|KA 6""", "6|200|KA|KA 8""|KA 8"""})
    End Sub

    ''' <summary>Puts the default valve types and their block names in place when there are none.</summary>
    Public Sub FillTypeValve(ByVal db As DAO.Database)
        SeedTable(db, "typeValve", {"indexput", "TypeN", "block"}, {"1|A|AIRVALVE", "2|KA|AIRVALVE2", "3|K|CHECKVALVE"})
    End Sub

    Private Sub SeedTable(ByVal db As DAO.Database, ByVal table As String, ByVal fields() As String, ByVal rows() As String)
        Dim rs As DAO.Recordset = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenTable)
        If rs.RecordCount = 0 Then
            For Each row As String In rows
                Dim v() As String = row.Split("|"c)
                rs.AddNew()
                For k As Integer = 0 To fields.Length - 1
                    rs.Fields(fields(k)).Value = v(k)
                Next
                rs.Update()
            Next
        End If
        rs.Close()
    End Sub

End Module

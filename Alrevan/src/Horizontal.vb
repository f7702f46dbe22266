Option Strict Off
Option Explicit On

''' <summary>
''' The pipelines in plan: the manhole grids of the layout pane written to the .pip database, the
''' manhole blocks read back from the drawing, and the layer files of cable and water supply
''' lines and of the manholes' data. Layer files are open on the caller's file numbers: 1 layout,
''' 2 manholes, 3 data, 4 names, 5 invert levels or distances, 6 pipe names.
''' </summary>
Module Horizontal

    Private Function Cell(ByVal g As SDFGrid.SDFlexGrid, ByVal r As Integer, ByVal c As Integer) As Object
        Dim t As String = Trim(g.get_TextMatrix(r, c))
        If t = "" OrElse Not IsNumeric(t) Then Return DBNull.Value
        Return ROADS.PortVal(t)
    End Function

    ''' <summary>
    ''' Writes a manholes grid of the layout pane for the pipeline pipeName. type Drainage: the
    ''' manholes grid (0 coordinate name, 1 name, 2 station, 3 diameter or profile, 4 x, 5 y, 6 ip,
    ''' 7 invert, 8 drop, 9 slope, 11 pop, 12 height, 13 shape, 14 ground, 15 wall thickness,
    ''' 16 receptor, 17 material, 18 size, 19 manhole IL), row by row onto the manholes in station
    ''' order, fields the grid does not hold kept; a row without a name is named by the prefix and
    ''' start count. type Cables: the cable manholes grid (replacing the line's cable manholes) or
    ''' the manholes' sizes grid (0 name, 1 length, 2 width, 3 type). Returns 0 when a row has a
    ''' name but no station, else 1.
    ''' </summary>
    Public Function Updatemanholes(ByVal grid As SDFGrid.SDFlexGrid, ByVal pipeName As String, ByVal db As DAO.Database, ByVal type As GlobalEnums.PipelineType, ByVal startCount As String) As Short
        If pipeName = "" Then Return 1
        Dim id As Integer = pipes.GetpipesID(db, pipeName)
        If id = 0 Then Return 1
        Dim r As Integer, rs As DAO.Recordset
        If type = GlobalEnums.PipelineType.Cables And grid.Name = "ManholesGrid" Then
            rs = pipes.CableRows(db, id)
            Do While Not rs.EOF
                For r = 1 To grid.Rows - 1
                    If Trim(grid.get_TextMatrix(r, 0)) <> "" AndAlso Trim(grid.get_TextMatrix(r, 0)) = Trim(pipes.Nz(rs.Fields("manholes").Value)) Then
                        rs.Edit()
                        rs.Fields("length").Value = Cell(grid, r, 1)
                        rs.Fields("width").Value = Cell(grid, r, 2)
                        rs.Fields("type").Value = Trim(grid.get_TextMatrix(r, 3))
                        rs.Update()
                    End If
                Next
                rs.MoveNext()
            Loop
            rs.Close()
            Return 1
        End If
        For r = 1 To grid.Rows - 1
            If Trim(grid.get_TextMatrix(r, 1)) <> "" And IsDBNull(Cell(grid, r, 2)) Then Return 0
        Next
        If type = GlobalEnums.PipelineType.Cables Then
            pipes.PipQuery(db, "PARAMETERS [p0] Long; Delete * from cables where pipes_id = [p0]", id).Execute()
            rs = db.OpenRecordset("cables", DAO.RecordsetTypeEnum.dbOpenTable)
            For r = 1 To grid.Rows - 1
                If IsDBNull(Cell(grid, r, 2)) Then Continue For
                rs.AddNew()
                rs.Fields("pipes_id").Value = id
                rs.Fields("manholes_coor").Value = Trim(grid.get_TextMatrix(r, 0))
                rs.Fields("manholes").Value = ManholeName(grid.get_TextMatrix(r, 1), startCount, r)
                rs.Fields("type").Value = Trim(grid.get_TextMatrix(r, 13))
                Dim cols() As String = {"station", "number", "diameter", "manholes_x", "manholes_y", "elevation", "depth", "ground", "height", "length", "width"}
                For k As Integer = 0 To cols.Length - 1
                    rs.Fields(cols(k)).Value = Cell(grid, r, k + 2)
                Next
                rs.Update()
            Next
            rs.Close()
            Return 1
        End If
        rs = pipes.ManholeRows(db, id)
        Dim atEnd As Boolean = rs.EOF
        For r = 1 To grid.Rows - 1
            If IsDBNull(Cell(grid, r, 2)) Then Continue For
            If atEnd Then
                rs.AddNew()
                rs.Fields("pipes_id").Value = id
            Else
                rs.Edit()
            End If
            rs.Fields("manholes_coor").Value = Trim(grid.get_TextMatrix(r, 0))
            rs.Fields("manholes_name").Value = ManholeName(grid.get_TextMatrix(r, 1), startCount, r)
            If IsDBNull(Cell(grid, r, 3)) And Trim(grid.get_TextMatrix(r, 3)) <> "" Then
                rs.Fields("profile_size").Value = Trim(grid.get_TextMatrix(r, 3))
            Else
                rs.Fields("diameter").Value = Cell(grid, r, 3)
            End If
            For Each c As String() In {New String() {"manholes_st", "2"}, New String() {"manholes_x", "4"}, New String() {"manholes_y", "5"}, New String() {"slope", "9"}, New String() {"pop", "11"}, New String() {"height", "12"}, New String() {"shape", "13"}, New String() {"ground", "14"}, New String() {"wall_thick", "15"}, New String() {"receptor", "16"}}
                rs.Fields(c(0)).Value = Cell(grid, r, CInt(c(1)))
            Next
            For Each c As String() In {New String() {"il_lt", "7"}, New String() {"il_rt", "8"}, New String() {"manholes_material", "17"}, New String() {"size", "18"}, New String() {"manhole_IL", "19"}}
                rs.Fields(c(0)).Value = Trim(grid.get_TextMatrix(r, CInt(c(1))))
            Next
            Dim ip As String = Trim(grid.get_TextMatrix(r, 6))
            rs.Fields("ip").Value = (ip = "True" Or ip = "-1" Or ip = "1")
            rs.Update()
            If Not atEnd Then rs.MoveNext() : atEnd = rs.EOF
        Next
        Do While Not atEnd AndAlso Not rs.EOF
            rs.Delete()
            rs.MoveNext()
        Loop
        rs.Close()
        Return 1
    End Function

    ''' <summary>The name of a grid row, or for an unnamed row the prefix and the row's number from startCount.</summary>
    Private Function ManholeName(ByVal name As String, ByVal startCount As String, ByVal row As Integer) As String
        If Trim(name) <> "" Then Return Trim(name)
        If IsNumeric(startCount) Then Return Trim(pipes.mhpref) & (CInt(startCount) + row - 1)
        pipes.MNcount += 1
        Return "MN" & pipes.MNcount
    End Function

    ''' <summary>
    ''' The manhole blocks on a layer of the drawing: the NAME attribute (else the block name) and
    ''' the insertion point of each block reference.
    ''' </summary>
    Public Function ScanManholesBlocks(ByVal layerName As String) As List(Of GlobalStructures.ManholesBlocks)
        Dim list As New List(Of GlobalStructures.ManholesBlocks)
        Try
            For Each ent As Object In MODULE11.acadapp.ActiveDocument.ModelSpace
                If ent.ObjectName = "AcDbBlockReference" AndAlso UCase(ent.Layer) = UCase(layerName) Then
                    Dim name As String = ent.Name
                    For Each a As Object In ent.GetAttributes()
                        If UCase(a.TagString) = "NAME" Then name = a.TextString
                    Next
                    Dim p() As Double = ent.InsertionPoint
                    list.Add(New GlobalStructures.ManholesBlocks With {.Name = Trim(name), .X = p(0), .Y = p(1)})
                End If
            Next
        Catch ex As Exception
        End Try
        Return list
    End Function

    ''' <summary>Writes the manholes' azimuths and turning angles in station order (one per manhole).</summary>
    Public Sub UpdateManholeAzimut(ByVal db As DAO.Database, ByVal pipesid As Integer, ByVal angles As List(Of GlobalStructures.ManholeAngles))
        Dim rs As DAO.Recordset = pipes.ManholeRows(db, pipesid)
        For i As Integer = 0 To angles.Count - 1
            If rs.EOF Then Exit For
            rs.Edit()
            rs.Fields("azimut").Value = angles(i).Azimut
            rs.Fields("angleRotate").Value = angles(i).AngleRotate
            rs.Update()
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>The point at length s along the polyline X(1..n), Y(1..n) with stations st, and its direction.</summary>
    Private Sub AtStation(ByVal X() As Double, ByVal Y() As Double, ByVal st() As Single, ByVal n As Short, ByVal s As Double, ByRef px As Double, ByRef py As Double, ByRef dir As Double)
        Dim i As Integer = 1
        Do While i < n - 1 AndAlso s > st(i + 1)
            i += 1
        Loop
        Dim t As Double = If(st(i + 1) = st(i), 0, (s - st(i)) / (st(i + 1) - st(i)))
        px = X(i) + t * (X(i + 1) - X(i)) : py = Y(i) + t * (Y(i + 1) - Y(i))
        dir = Math.Atan2(Y(i + 1) - Y(i), X(i + 1) - X(i))
    End Sub

    ''' <summary>
    ''' Draws a cable line: its centre line, the cable manholes at their stations (rectangles
    ''' length × width along the line, as manhole blocks), their names, the number and diameter of
    ''' the cables between them and the line's name.
    ''' </summary>
    Public Sub LayCable(ByVal layoutLayer As String, ByVal manholesLayer As String, ByVal dataLayer As String, ByVal namesLayer As String, ByVal pipeNameLayer As String, ByVal X() As Double, ByVal Y() As Double, ByVal st() As Single, ByVal n As Short, ByVal mst() As Single, ByVal names() As String, ByVal numbers() As Short, ByVal diameters() As Single, ByVal count As Short, ByVal scaleIndex As Short, ByVal pipeIdText As String, ByVal lengths() As Single, ByVal widths() As Single, ByVal styles() As String, ByVal pipeName As String)
        If n < 2 Then Exit Sub
        Dim sca As Single = MODULE11.scale_c(scaleIndex), h As Single = 0.002 * sca
        Dim px, py, dir As Double
        pipes.pQstart(layoutLayer, 1, 0)
        For i As Integer = 1 To n
            pipes.pvertex(layoutLayer, X(i), Y(i), 0, 1)
        Next
        pipes.pqend(layoutLayer, 1)
        For i As Integer = 0 To count - 1
            AtStation(X, Y, st, n, mst(i), px, py, dir)
            Dim l As Single = If(lengths(i) > 0, lengths(i), 1), w As Single = If(widths(i) > 0, widths(i), 1)
            pipes.DrawRectangleBlock(manholesLayer, px, py, l, w, 0, dir, names(i), 2)
            pipes.pText2(namesLayer, px, py, px - Math.Sin(dir) * (w / 2 + 2 * h), py + Math.Cos(dir) * (w / 2 + 2 * h), h, dir * 180 / Math.PI, names(i), 4, "")
            If i < count - 1 Then
                Dim mx, my, md As Double
                AtStation(X, Y, st, n, (mst(i) + mst(i + 1)) / 2, mx, my, md)
                pipes.pText2(dataLayer, mx, my, mx - Math.Sin(md) * 2 * h, my + Math.Cos(md) * 2 * h, h, md * 180 / Math.PI, numbers(i) & "x%%c" & diameters(i), 3, "")
            End If
        Next
        pipes.pText2(pipeNameLayer, X(1), Y(1), X(1) + 3 * h, Y(1) + 3 * h, 1.5 * h, 0, pipeName, 6, "")
    End Sub

    ''' <summary>
    ''' Draws a water supply line through its points (X, Y 1..n after the caller's shift): the line,
    ''' its points as small circles with their names, the diameter of each pipe, and station marks
    ''' every stationInterval along the line, numbered from firstStation in steps of distBetween.
    ''' </summary>
    Public Sub LayWATER(ByVal layoutLayer As String, ByVal manholesLayer As String, ByVal dataLayer As String, ByVal namesLayer As String, ByVal distLayer As String, ByVal diameters() As Single, ByVal X() As Double, ByVal Y() As Double, ByVal names() As String, ByVal n As Integer, ByVal designSt() As Double, ByVal nDesign As Short, ByVal units As Short, ByVal scaleIndex As Short, ByVal firstStation As String, ByVal showFlags As Short, ByVal styles() As String, ByVal pipesid As Integer, ByVal prefix As String, ByVal distBetween As String, ByVal stationInterval As Single)
        If n < 2 Then Exit Sub
        Dim sca As Single = MODULE11.scale_c(scaleIndex), h As Single = 0.002 * sca
        Dim st(n) As Single
        For i As Integer = 2 To n
            st(i) = st(i - 1) + Math.Sqrt((X(i) - X(i - 1)) ^ 2 + (Y(i) - Y(i - 1)) ^ 2)
        Next
        pipes.pQstart(layoutLayer, 1, 0)
        For i As Integer = 1 To n
            pipes.pvertex(layoutLayer, X(i), Y(i), 0, 1)
        Next
        pipes.pqend(layoutLayer, 1)
        For i As Integer = 1 To n
            pipes.DrawCircleBlock(manholesLayer, X(i), Y(i), 0, h / 2, "", 2)
            If names(i - 1) <> "" Then pipes.pText2(namesLayer, X(i), Y(i), X(i) + h, Y(i) + h, h, 0, names(i - 1), 4, "")
            If i < n AndAlso diameters(i - 1) > 0 Then
                Dim a As Double = Math.Atan2(Y(i + 1) - Y(i), X(i + 1) - X(i))
                Dim mx As Double = (X(i) + X(i + 1)) / 2, my As Double = (Y(i) + Y(i + 1)) / 2
                pipes.pText2(dataLayer, mx, my, mx - Math.Sin(a) * 2 * h, my + Math.Cos(a) * 2 * h, h, a * 180 / Math.PI, prefix & "%%c" & diameters(i - 1), 3, "")
            End If
        Next
        If stationInterval <= 0 Then stationInterval = 20
        Dim stepSt As Single = If(ROADS.PortVal(distBetween) > 0, ROADS.PortVal(distBetween), stationInterval)
        For s As Double = 0 To st(n) Step stationInterval
            Dim px, py, dir As Double
            AtStation(X, Y, st, n, s, px, py, dir)
            pipes.kavh(distLayer, px - Math.Sin(dir) * h, py + Math.Cos(dir) * h, 0, px + Math.Sin(dir) * h, py - Math.Cos(dir) * h, 0, 5)
            Dim label As String = If(IsNumeric(firstStation), makestring(ROADS.PortVal(firstStation) + s / stepSt), firstStation & "+" & makestring(s))
            pipes.pText2(distLayer, px, py, px - Math.Sin(dir) * 2.5 * h, py + Math.Cos(dir) * 2.5 * h, h, dir * 180 / Math.PI, label, 5, "")
        Next
    End Sub

    ''' <summary>
    ''' Writes beside each manhole of a sewage or drainage line its data: name, top level (invert
    ''' plus depth), invert level and depth, and the size.
    ''' </summary>
    Public Sub PlayoutBlock(ByVal layer As String, ByVal names() As String, ByVal X() As Double, ByVal Y() As Double, ByVal sizes() As String, ByVal inlet() As Double, ByVal outlet() As Double, ByVal depths() As Single, ByVal nr2 As Short, ByVal sca As Single, ByVal styles() As String, ByVal rect As Boolean, ByVal pipeIdText As String)
        Dim h As Single = 0.0018 * sca
        For i As Integer = 0 To nr2
            If Trim(names(i)) = "" Then Continue For
            Dim lines As New List(Of String) From {Trim(names(i))}
            If inlet(i) <> 0 Then
                lines.Add("T.L. " & makestring(inlet(i) + depths(i)))
                lines.Add("I.L. " & makestring(inlet(i)))
                lines.Add("h=" & makestring(depths(i)))
            End If
            If Trim(sizes(i)) <> "" Then lines.Add(Trim(sizes(i)))
            For k As Integer = 0 To lines.Count - 1
                pipes.pText2(layer, X(i), Y(i), X(i) + 4 * h, Y(i) - 2 * h - k * 1.6 * h, h, 0, lines(k), 4, "")
            Next
        Next
    End Sub

End Module

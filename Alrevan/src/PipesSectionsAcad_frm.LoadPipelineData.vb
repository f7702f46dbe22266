Imports System.Globalization

''' <summary>
''' Loading a pipeline into the grids of the sections form, its long section drawing
''' (vertical.dxf) with the editable design line of layer VerEdit, and the auto design.
''' </summary>
Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>The drawing of the section in the form's own CAD.</summary>
    Public docPs As Object
    Private lockedLayers As New List(Of Object)

    ''' <summary>Empties the ground, manholes, design and cables grids (a header and one blank row).</summary>
    Private Sub ClearSectionsGrids()
        For Each g As SDFGrid.SDFlexGrid In {listtopo, listmanholes, listdesign, listcables}
            g.Rows = 1
            g.Rows = 2
        Next
    End Sub

    ''' <summary>
    ''' Shows a pipeline: the grids of the pipeline shown so far are written to the database, the
    ''' grid of the new one's type is filled from it (manholes with their depth, ground and ground
    ''' slope; design points; cable manholes) with its ground profile, and its section is drawn.
    ''' </summary>
    Private Sub LoadPipelineData(ByVal PipelineName As String)
        Try
            If PipelineName = "" OrElse pipes.pipesdb Is Nothing Then Exit Sub
            If PipesSections.LoadedPipeline <> "" And PipesSections.LoadedPipeline <> PipelineName Then
                pipes.UpdateGround(pipes.pipesdb, PipesSections.LoadedPipeline, groundind, True)
                PipesSections.UpdatemanholesDetails(pipes.pipesdb, PipesSections.LoadedPipeline, True)
            End If
            Dim isRect As Boolean
            Dim id As Integer = pipes.GetpipesID(pipes.pipesdb, PipelineName, isRect)
            If id = 0 Then Exit Sub
            pipesname = PipelineName
            PipesSections.LoadedPipeline = PipelineName
            pipes.Currentpipe = id
            CurPipeType = pipes.PipeTypeOf(id)
            ClearSectionsGrids()
            ReorderUI()
            If CurPipeType < 2 Then SetManholesCaption(isRect)
            Dim rs As DAO.Recordset, r As Integer
            Select Case CurPipeType
                Case 2
                    rs = pipes.PipRows(pipes.pipesdb, "PARAMETERS [p0] Long; select * FROM design WHERE pipes_id=[p0] ORDER BY station ASC", id)
                    FillGrid(listdesign, rs, New String() {"", "station", "", "elevation", "dh", "slope", "diam", "matName", "wallThick", "devName", "flowRate", "", "", "Valve1", "Valve2", "size", "cosize", "compdevice"})
                    For r = 1 To listdesign.Rows - 1
                        If IsNumeric(listdesign.get_TextMatrix(r, 4)) Then listdesign.set_TextMatrix(r, 4, makestring(Math.Abs(ROADS.PortVal(listdesign.get_TextMatrix(r, 4)))))
                    Next
                Case 3
                    rs = pipes.CableRows(pipes.pipesdb, id)
                    FillGrid(listcables, rs, New String() {"", "manholes", "station", "", "elevation", "depth", "ground", "number", "diameter", "manholes_x", "manholes_y", "height", "manholes_coor", "type", "length", "width"})
                Case Else
                    rs = pipes.ManholeRows(pipes.pipesdb, id)
                    FillGrid(listmanholes, rs, New String() {"", "manholes_name", "manholes_st", "", "il_lt", "il_rt", "", "slope", If(isRect, "profile_size", "diameter"), "wall_thick", "receptor", "manhole_IL", "manholes_material", "size", "pop", "ground", "", "manholes_x", "manholes_y", "ip", "manholes_coor", "height", "shape"})
                    For r = 1 To listmanholes.Rows - 1
                        If IsNumeric(listmanholes.get_TextMatrix(r, 4)) And IsNumeric(listmanholes.get_TextMatrix(r, 15)) Then
                            listmanholes.set_TextMatrix(r, 6, makestring(ROADS.PortVal(listmanholes.get_TextMatrix(r, 15)) - ROADS.PortVal(listmanholes.get_TextMatrix(r, 4))))
                        End If
                        If r > 1 AndAlso IsNumeric(listmanholes.get_TextMatrix(r, 15)) And IsNumeric(listmanholes.get_TextMatrix(r - 1, 15)) And ROADS.PortVal(listmanholes.get_TextMatrix(r, 3)) <> 0 Then
                            listmanholes.set_TextMatrix(r, 16, makestring((ROADS.PortVal(listmanholes.get_TextMatrix(r, 15)) - ROADS.PortVal(listmanholes.get_TextMatrix(r - 1, 15))) / ROADS.PortVal(listmanholes.get_TextMatrix(r, 3)) * 100))
                        End If
                    Next
            End Select
            Option2.Checked = pipes.GetSmoothMode(id)
            Option1.Checked = Not Option2.Checked
            If combo_topo.SelectedIndex < 0 Then combo_topo.SelectedIndex = 0
            groundind = combo_topo.SelectedIndex
            PipesSections.FillTopoGrid(pipes.pipesdb, id, groundind)
            Dim ts() As Single = Nothing, tl() As Single = Nothing, ds() As Single = Nothing, dl() As Single = Nothing, nt As Short, nd As Short
            pipes.GetdatGround(pipes.pipesdb, id, nt, ts, tl, GlobalEnums.SurfacesType.Topography)
            pipes.GetdatGround(pipes.pipesdb, id, nd, ds, dl, GlobalEnums.SurfacesType.Design)
            pipes.RangeFrom = 0 : pipes.RangeTo = 0
            pipes.find_range(ts, tl, nt, ds, dl, nd, pipes.RangeFrom, pipes.RangeTo)
            pipes.LeftRange = pipes.RangeFrom : pipes.RightRange = pipes.RangeTo
            Dist.Text = CStr(pipes.RangeTo)
            FlagVerChanged = True
            If acadAppPS IsNot Nothing Then DrawPipeAcad(CurPipeType, id)
        Catch ex As Exception
            Logger.LogError("LoadPipelineData Error = " & ex.Message)
        End Try
    End Sub

    ''' <summary>Fills grid rows 1.. with the records' fields named per column ("" leaves a column).</summary>
    Private Sub FillGrid(ByVal g As SDFGrid.SDFlexGrid, ByVal rs As DAO.Recordset, ByVal fields() As String)
        Dim r As Integer = 0
        Do While Not rs.EOF
            r += 1
            If g.Rows <= r + 1 Then g.Rows = r + 2
            For c As Integer = 0 To fields.Length - 1
                If fields(c) = "" OrElse IsDBNull(rs.Fields(fields(c)).Value) Then Continue For
                Dim v As Object = rs.Fields(fields(c)).Value
                g.set_TextMatrix(r, c, If(TypeOf v Is Double Or TypeOf v Is Single, makestring(v, fields(c) Like "*il*" Or fields(c) = "elevation"), CStr(v)))
            Next
            If r > 1 And IsNumeric(g.get_TextMatrix(r, 2 - If(g Is listdesign, 1, 0))) Then
                Dim c As Integer = If(g Is listdesign, 1, 2)
                g.set_TextMatrix(r, c + 1, makestring(ROADS.PortVal(g.get_TextMatrix(r, c)) - ROADS.PortVal(g.get_TextMatrix(r - 1, c))))
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' With lock set, unlocks the locked layers of the section drawing (so that erasing all
    ''' reaches every entity); without, locks them again.
    ''' </summary>
    Private Sub LockyoursPipe(ByVal unlock As Boolean)
        Try
            If unlock Then
                lockedLayers.Clear()
                For Each l As Object In docPs.Layers
                    If l.Lock Then lockedLayers.Add(l) : l.Lock = False
                Next
            Else
                For Each l As Object In lockedLayers
                    l.Lock = True
                Next
                lockedLayers.Clear()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Brings the form's CAD window back into view, its drawing maximised in it.</summary>
    Private Sub RestoreACADPipelinesWindow(ByVal mode As Short)
        Try
            CtlAutoCAD1.Visible = True
            If acadAppPS IsNot Nothing AndAlso acadAppPS.ActiveDocument IsNot Nothing Then acadAppPS.ActiveDocument.WindowState = 3
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Erases the entities of a layer of a drawing.</summary>
    Private Sub ACAD_ClearLayerPipe(ByVal layer As String, ByVal mode As Short, ByVal doc As Object)
        For Each ent As Object In doc.ModelSpace
            If UCase(ent.Layer) = UCase(layer) Then ent.Delete()
        Next
    End Sub

    ''' <summary>
    ''' Adds the editable design line to a drawing: a polyline on the layer through the points
    ''' X(1..n), level Y(1..n) (points without a level are left out), at the section's scale.
    ''' </summary>
    Private Sub AddPolyPipe(ByVal X() As Single, ByVal Y() As Single, ByVal n As Short, ByVal doc As Object, ByVal layer As String)
        Dim pts As New List(Of Double)
        For i As Integer = 1 To Math.Min(UBound(X), UBound(Y))
            If Y(i) <> 0 Then pts.Add(X(i)) : pts.Add(Y(i) * pipes.hfactor - pipes.pipesbas)
        Next
        If pts.Count < 4 Then Exit Sub
        Dim pl As Object = doc.ModelSpace.AddLightWeightPolyline(pts.ToArray)
        pl.Layer = layer
    End Sub

    ''' <summary>Writes the valves stored in the design rows into the design grid (columns 13 to 17).</summary>
    Public Sub UpdateValvesInDesignTable(ByVal pipesid As Integer)
        Dim valves() As PipesDorot.Valve = Nothing, n As Short, k As Integer = 1
        pipes.GetValvesFromDB(valves, n, pipesid)
        For r As Integer = 1 To listdesign.Rows - 1
            For c As Integer = 13 To 17
                listdesign.set_TextMatrix(r, c, "")
            Next
        Next
        For i As Integer = 1 To n
            For r As Integer = k To listdesign.Rows - 1
                If IsNumeric(listdesign.get_TextMatrix(r, 1)) AndAlso Math.Abs(valves(i).Station - ROADS.PortVal(listdesign.get_TextMatrix(r, 1))) < 0.005 Then
                    listdesign.set_TextMatrix(r, 13, valves(i).Vtype)
                    listdesign.set_TextMatrix(r, 14, valves(i).VtypeB)
                    listdesign.set_TextMatrix(r, 15, CStr(valves(i).size))
                    listdesign.set_TextMatrix(r, 16, valves(i).CoSize)
                    listdesign.set_TextMatrix(r, 17, valves(i).Device)
                    k = r + 1
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Auto design: the auto design ranges of the pipeline (Pipes_designRange), then the inverts
    ''' of the manholes within a range: the first one the range's depth below the ground, each next
    ''' one falling by the range's slope from the pipe's start at the manhole before, but never
    ''' less deep than the range's depth. Slopes and depths follow from the new inverts.
    ''' </summary>
    Private Sub Command_d_Click()
        Dim f As New Pipes_designRange
        f.ShowDialog(Me)
        Dim id As Integer = pipes.GetpipesID(pipes.pipesdb, pipesname)
        Dim fromSt() As Single = Nothing, depths() As Single = Nothing, toSt() As Single = Nothing, slopes() As Single = Nothing, n As Short
        pipes.GetAutoDesignStations(id, fromSt, depths, toSt, slopes, n)
        If n = 0 Or CurPipeType > 1 Then Exit Sub
        Dim units As String = "", s As String = "", slopeCalc As Short
        pipes.Getdatproject(pipes.pipesdb, units, s, s, slopeCalc, s, True, CurPipeType)
        Dim prevRow As Integer = 0
        For r As Integer = 1 To listmanholes.Rows - 1
            If Not (IsNumeric(listmanholes.get_TextMatrix(r, 2)) And IsNumeric(listmanholes.get_TextMatrix(r, 15))) Then Continue For
            Dim st As Single = ROADS.PortVal(listmanholes.get_TextMatrix(r, 2)), ground As Single = ROADS.PortVal(listmanholes.get_TextMatrix(r, 15))
            Dim k As Integer = 0
            For i As Integer = 1 To n
                If st >= fromSt(i) - 0.001 And (st <= toSt(i) + 0.001 Or toSt(i) <= fromSt(i)) Then k = i
            Next
            If k > 0 Then
                Dim il As Single = ground - depths(k)
                If prevRow > 0 AndAlso IsNumeric(listmanholes.get_TextMatrix(prevRow, 4)) Then
                    Dim length As Single = st - ROADS.PortVal(listmanholes.get_TextMatrix(prevRow, 2))
                    If slopeCalc <> 0 Then length -= Math.Max(pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)), 1)
                    il = Math.Min(il, ROADS.PortVal(listmanholes.get_TextMatrix(prevRow, 4)) + ROADS.PortVal(listmanholes.get_TextMatrix(prevRow, 5)) - slopes(k) * length / 100)
                End If
                listmanholes.set_TextMatrix(r, 4, makestring(il, True))
            End If
            prevRow = r
        Next
        pipes.RecalcManholes(2, listmanholes.Rows, 5, 0, id)
        FlagVerChanged = True
    End Sub

    Private Function SecLayer(ByVal key As String) As String
        If MODULE11.pipelinesLayersList.ContainsKey(key) Then Return MODULE11.pipelinesLayersList(key).DxfName
        Return "PIPES_" & key.ToUpper
    End Function

    ''' <summary>The long section of the pipeline the form shows, written to AppPath\vertical.dxf (SectionDxf).</summary>
    Private Function longp2(ByVal db As DAO.Database, ByVal sca As Single, ByVal sch As Single, ByVal dxf As Short) As Short
        Return SectionDxf(db, pipes.GetpipesID(db, PipesSections.LoadedPipeline), CurPipeType, sca, sch, AppPath & "\vertical.dxf")
    End Function

    ''' <summary>
    ''' Writes the long section of a pipeline to a DXF file, lengths at 1:sca and levels at 1:sch
    ''' (so levels are drawn hfactor = sca/sch times higher, above the datum pipesbas): the existing
    ''' and designed ground, the pipes (invert and crown), the manholes, the datum line and the
    ''' data rows below it (ground, invert, depth, slope, station, name). Returns 0, or 1 when there
    ''' is nothing to draw.
    ''' </summary>
    Public Function SectionDxf(ByVal db As DAO.Database, ByVal id As Integer, ByVal pipeType As Short, ByVal sca As Single, ByVal sch As Single, ByVal fileName As String) As Short
        If id = 0 Then Return 1
        If sca <= 0 Or sch <= 0 Then sca = 1000 : sch = 100
        pipes.hfactor = sca / sch
        Dim ts() As Single = Nothing, tl() As Single = Nothing, ds() As Single = Nothing, dl() As Single = Nothing, nt As Short, nd As Short
        pipes.GetdatGround(db, id, nt, ts, tl, GlobalEnums.SurfacesType.Topography)
        pipes.GetdatGround(db, id, nd, ds, dl, GlobalEnums.SurfacesType.Design)
        ' The points along the pipe: station, invert, start of the leaving pipe, crown rise, ground, name.
        Dim st As New List(Of Double), il As New List(Of Double), outl As New List(Of Double), rise As New List(Of Double), grd As New List(Of Double), nm As New List(Of String)
        Dim diamFactor As Single
        Select Case pipes.GetDiamUnitByPipeType(pipeType, GlobalEnums.UnitType.PipeDiameter)
            Case "Mm" : diamFactor = 0.001
            Case "Inches" : diamFactor = 0.0254
            Case Else : diamFactor = 0.01
        End Select
        Select Case pipeType
            Case 2
                Dim s() As Double = Nothing, l() As Double = Nothing, d() As Single = Nothing, m As String = "", dh() As Single = Nothing, n As Short
                pipes.getdat3(db, id, s, l, d, m, dh, n)
                For i As Integer = 0 To n - 1
                    st.Add(s(i)) : il.Add(l(i)) : outl.Add(l(i)) : rise.Add(d(i) * diamFactor) : grd.Add(l(i) + dh(i)) : nm.Add("")
                Next
            Case 3
                Dim names() As String = Nothing, s() As Single = Nothing, d() As Single = Nothing, x() As Double = Nothing, y() As Double = Nothing, n As Short
                Dim et() As String = Nothing, dt() As String = Nothing, co() As String = Nothing, gr() As Single = Nothing, he() As Single = Nothing, le() As Single = Nothing, wi() As Single = Nothing, ty() As String = Nothing, nu() As Short = Nothing, od() As Short = Nothing, na() As String = Nothing, di() As Single = Nothing, ev() As Single = Nothing
                pipes.GetDat4(db, id, names, s, d, x, y, n)
                pipes.GetDat5(db, id, et, dt, co, gr, he, le, wi, ty, nu, od, na, di, ev)
                For i As Integer = 0 To n - 1
                    st.Add(s(i)) : il.Add(ev(i)) : outl.Add(ev(i)) : rise.Add(d(i) * diamFactor) : grd.Add(gr(i)) : nm.Add(names(i))
                Next
            Case Else
                Dim names() As String = Nothing, s() As Double = Nothing, d() As Single = Nothing, x() As Double = Nothing, y() As Double = Nothing, n As Short, pr() As String = Nothing, gr() As Single = Nothing, ma() As String = Nothing
                Dim ils() As String = Nothing, drops() As String = Nothing, i2() As String = Nothing, sl() As Single = Nothing, dp() As Single = Nothing, rc() As Single = Nothing, iv() As Single = Nothing, wt() As Single = Nothing, sz() As String = Nothing, sh() As Short = Nothing
                pipes.GetDat1(db, id, names, s, d, x, y, n, pr, gr, ma)
                pipes.Getdat2(db, id, ils, drops, i2, sl, dp, rc, iv, wt, sz, sh)
                For i As Integer = 0 To n - 1
                    st.Add(s(i)) : il.Add(If(ils(i) = "", Double.NaN, iv(i))) : outl.Add(il(i) + ROADS.PortVal(drops(i)))
                    rise.Add(If(d(i) > 0, d(i), ROADS.PortVal(Mid(pr(i), pr(i).IndexOfAny("/Xx".ToCharArray) + 2))) * diamFactor) : grd.Add(gr(i)) : nm.Add(names(i))
                Next
        End Select
        If st.Count = 0 And nt < 2 Then Return 1
        Dim lows As New List(Of Double)
        lows.AddRange(il.Where(Function(v) Not Double.IsNaN(v) AndAlso v <> 0))
        lows.AddRange(grd.Where(Function(v) v <> 0))
        For i As Integer = 1 To nt : lows.Add(tl(i)) : Next
        Dim prm As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(prm)
        Dim datum As Double = If(prm.pipeSDatum > 0, prm.pipeSDatum, If(lows.Count > 0, Math.Floor(lows.Min) - 2, 0))
        pipes.pipesbas = datum * pipes.hfactor
        Dim Yl = Function(level As Double) level * pipes.hfactor - pipes.pipesbas
        Dim th As Double = 0.0025 * sca
        Dim f As Integer = FreeFile()
        FileOpen(f, fileName, OpenMode.Output)
        Dim G = Sub(code As Integer, v As Object)
                    PrintLine(f, CStr(code))
                    PrintLine(f, If(TypeOf v Is String, v, Convert.ToString(v, CultureInfo.InvariantCulture)))
                End Sub
        Dim Line = Sub(layer As String, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
                       G(0, "LINE") : G(8, layer) : G(10, x1) : G(20, y1) : G(30, 0) : G(11, x2) : G(21, y2) : G(31, 0)
                   End Sub
        Dim Text = Sub(layer As String, x As Double, y As Double, ang As Double, s As String)
                       G(0, "TEXT") : G(8, layer) : G(10, x) : G(20, y) : G(30, 0) : G(40, th) : G(50, ang) : G(1, s)
                   End Sub
        G(0, "SECTION") : G(2, "ENTITIES")
        For i As Integer = 2 To nt
            Line(SecLayer("Ground"), ts(i - 1), Yl(tl(i - 1)), ts(i), Yl(tl(i)))
        Next
        For i As Integer = 2 To nd
            Line(SecLayer("DesignGround"), ds(i - 1), Yl(dl(i - 1)), ds(i), Yl(dl(i)))
        Next
        For i As Integer = 0 To st.Count - 1
            If Not Double.IsNaN(il(i)) Then
                If i > 0 AndAlso Not Double.IsNaN(il(i - 1)) Then
                    Line(SecLayer("Pipes"), st(i - 1), Yl(outl(i - 1)), st(i), Yl(il(i)))
                    Line(SecLayer("Pipes"), st(i - 1), Yl(outl(i - 1) + rise(i - 1)), st(i), Yl(il(i) + rise(i - 1)))
                End If
                If pipeType <> 2 And grd(i) > il(i) Then Line(SecLayer("Manholes"), st(i), Yl(il(i)), st(i), Yl(grd(i)))
            End If
        Next
        Dim x0 As Double = If(st.Count > 0, st(0), ts(1)), x9 As Double = If(st.Count > 0, st(st.Count - 1), ts(nt))
        If nt > 1 Then x0 = Math.Min(x0, ts(1)) : x9 = Math.Max(x9, ts(nt))
        Line(SecLayer("Lines"), x0, 0, x9, 0)
        Text(SecLayer("Data"), x0 - 12 * th, th / 2, 0, "Datum " & makestring(datum))
        Dim rowNames() As String = {"Ground", If(pipeType = 2, "Level", "Invert"), "Depth", "Slope (%)", "Station", "Name"}
        For k As Integer = 0 To rowNames.Length - 1
            Dim y As Double = -(k + 1) * 3 * th
            Line(SecLayer("Lines"), x0 - 12 * th, y - 1.5 * th, x9, y - 1.5 * th)
            Text(SecLayer("Data"), x0 - 12 * th, y, 0, rowNames(k))
            For i As Integer = 0 To st.Count - 1
                Dim v As String = ""
                Select Case k
                    Case 0 : If grd(i) <> 0 Then v = makestring(grd(i))
                    Case 1 : If Not Double.IsNaN(il(i)) Then v = makestring(il(i), True)
                    Case 2 : If grd(i) <> 0 And Not Double.IsNaN(il(i)) Then v = makestring(grd(i) - il(i))
                    Case 3 : If i > 0 AndAlso Not Double.IsNaN(il(i)) AndAlso Not Double.IsNaN(il(i - 1)) AndAlso st(i) <> st(i - 1) Then v = makestring((il(i) - outl(i - 1)) / (st(i) - st(i - 1)) * 100)
                    Case 4 : v = makestring(st(i))
                    Case 5 : v = nm(i)
                End Select
                If v <> "" Then Text(SecLayer("Data"), st(i) + th / 2, y - th, 90, v)
            Next
        Next
        G(0, "ENDSEC") : G(0, "EOF")
        FileClose(f)
        Return 0
    End Function

End Class

''' <summary>
''' Shared state, record types and helpers for building a road-and-junction terrain simulation.
''' Heights come from GetHeightDll3 on one or several surfaces. When no surface value is found,
''' GetTopoHeight falls back to the triangulation arrays that GetTopographyTriangulation reads from
''' the project files. AddLineSections and AddLineSectionsInArc densify straight and curved segments
''' into shared coordinate arrays, and their error handlers grow those arrays on demand. Other
''' helpers read road names from the Roadslist table, read layer line properties, and fill
''' BridgeEdge and the module-level BridgeEdgeWide from the first and last ramp lines of a road;
''' most routines end in a handler that clears the error and returns defaults.
''' </summary>
Module Simulate

    ''' <summary>
    ''' Cleared together with SimulationSurfaces by EraseSimulationType.
    ''' </summary>
    Public SimulationJunctions() As Simulate.Junction
    ''' <summary>
    ''' Indexed by surface position: GetTopoHeightMultiSurface reads Status from it, and
    ''' FindSurfaceIndexByName matches its Name against ObjptrSurface.
    ''' </summary>
    Public SimulationSurfaces() As SurfacesSimulateType
    Public RoadAddedSections() As AddedSects
    ''' <summary>
    ''' Only indices 1 and 2 are filled, by FindBridgeEdges: each point is a ramp crossing pushed 5
    ''' * SimUnitsFactor further along the given bridge line.
    ''' </summary>
    Public BridgeEdgeWide(2) As myBreakLine

    Public Structure JuncElements
        Dim FirstAsphAlignment() As Simulate.EpointSt
        Dim SecondAsphAlignment() As Simulate.EpointSt
        Dim FirstSidewalkAlignment() As Simulate.EpointSt
        Dim SecondSidewalkAlignment() As Simulate.EpointSt
        Dim FirstCenterPont As Simulate.EpointSt
        Dim SecondCenterPont As Simulate.EpointSt
        Dim defined As Short              ' / 4-defined ' /5-defined forward
        Dim definedsw As Short              ' / 4-defined ' /5-defined forward
    End Structure

    Public Structure EpointSt
        Dim X As Double
        Dim Y As Double
        Dim Name As String
        Dim h As Single
        Dim hOUT As Single
        Dim st As Single
        Dim Cover As String
        Dim addtoall As Boolean
        Dim numal As Short
        Dim belong As String
        Dim kerb As Single
        Dim Slope As Single
        Dim offset As Single
        Dim sideoff As Single
    End Structure

    Public Structure SideBorderT
        Dim typeB As Short
        Dim Border() As Simulate.EpointSt
        Dim Cover As String
        Dim Reverse As Boolean
    End Structure

    Public Structure EdgeBorderT
        Dim typeB As String
        Dim Border() As Simulate.EpointSt
        Dim numP As Short
        Dim sideM As String
        Dim sideS As String
        Dim edgeintX As Double
        Dim edgeintY As Double
    End Structure

    Public Structure CoorTypeDef
        Dim X As Double
        Dim Y As Double
        Dim z As Single
    End Structure

    ''' <summary>
    ''' Status decides whether GetTopoHeightMultiSurface consults the surface at all, and Name links
    ''' the entry to an ObjptrSurface slot.
    ''' </summary>
    Public Structure SurfacesSimulateType
        Dim Name As String
        Dim Status As Boolean
        Dim Coor() As CoorTypeDef
        Dim NumOfCoor As Integer
        Dim LandXMLBorder As Boolean
    End Structure

    Public Structure AddedSects ' extra sections
        Dim Road As String
        Dim Sections() As Single
        Dim numsects As Short
    End Structure

    ''' <summary>
    ''' Both arrays are reset before the raster path step, so any error raised there is swallowed by
    ''' the handler after the arrays are already cleared.
    ''' </summary>
    Public Sub EraseSimulationType()
        Dim OrthosimageForm As Object
        On Error GoTo er
        SimulationSurfaces = Nothing
        SimulationJunctions = Nothing
        OrthosimageForm.RasterPath = Nothing
Er:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns True with TopoHeight set when a surface or the triangulation gives a height, and
    ''' False otherwise; the error path also returns the default False.
    ''' </summary>
    Public Function GetTopoHeight(ByRef xi As Double, ByRef yi As Double, ByRef TopoX() As Double, ByRef TopoY() As Double, ByRef TopoZ() As Single, ByRef TopoT1() As Integer, ByRef TopoT2() As Integer, ByRef TopoT3() As Integer, ByRef TopoHeight As Single) As Boolean
        Dim MultiSurfaceIndex As Object
        Dim i, j As Short
        On Error GoTo er
        If Civil3DVersion = True Then
            For i = 0 To MultiSurfaceIndex - 1
                j = FindSurfaceIndexByName(i)
                TopoHeight = GetHeightDll3(ObjptrSurface(j).ObjptrTopo, xi, yi)

                ' False converts to 0 in this test, so a surface height of exactly 0 counts as no
                ' hit and the loop moves to the next surface.
                If TopoHeight <> False Then
                    Exit For
                End If
            Next
        Else
            TopoHeight = GetHeightDll3(ObjptrTopo, xi, yi)
            ' A raw value within 0.01 of -99999.99 is the no-data marker, and it is turned into 0
            ' so the triangulation fallback below runs.
            If TopoHeight <> False And Math.Abs(TopoHeight + 99999.99) >= 0.01 Then
                ' The raw surface value is in hundredths and is offset by lh, e.g. raw 12345 with
                ' lh 100 gives 123.45 + 100 = 223.45.
                TopoHeight = TopoHeight / 100 + lh
            Else
                TopoHeight = False
            End If
        End If

        'find topo level from file
        If TopoHeight = False Then
            ' Fallback over the arrays read by GetTopographyTriangulation; a result of -5000 or 0
            ' from Level3forPick means no triangle covered the point.
            TopoHeight = Level3forPick(xi, yi, TopoX, TopoY, TopoZ, TopoT1, TopoT2, TopoT3, False)
            If TopoHeight = -5000 Or TopoHeight = 0 Then Return False
        End If
        Return True
er:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Unlike GetTopoHeight, this has no triangulation fallback and returns the -99999.99 marker
    ''' itself when no height is found.
    ''' </summary>
    Public Function GetTopoHeightMultiSurface(ByRef xi As Double, ByRef yi As Double) As Single
        Dim MultiSurfaceIndex As Object
        Dim TopoHeight As Single
        Dim i, j As Short
        On Error GoTo er
        If Civil3DVersion = True Then
            For i = 0 To MultiSurfaceIndex - 1
                j = FindSurfaceIndexByName(i)
                ' Status is read by loop position i, while the height comes from the matched
                ' ObjptrSurface slot j.
                If SimulationSurfaces(i).Status = True Then
                    TopoHeight = GetHeightDll3(ObjptrSurface(j).ObjptrTopo, xi, yi)

                    ' As in GetTopoHeight, a height of exactly 0 lets the loop keep trying later
                    ' surfaces.
                    If TopoHeight <> False Then
                        Exit For
                    End If
                End If
            Next
        Else
            TopoHeight = GetHeightDll3(ObjptrTopo, xi, yi)
            ' On the no-data marker the lookup is retried with the sixth argument set to 15, then
            ' 20, stopping at the first value that is not the marker.
            If Math.Abs(TopoHeight + 99999.99) < 0.01 Then
                TopoHeight = GetHeightDll3(ObjptrTopo, xi, yi, , , 15)
                If Math.Abs(TopoHeight + 99999.99) < 0.01 Then
                    TopoHeight = GetHeightDll3(ObjptrTopo, xi, yi, , , 20)
                End If
            End If
        End If

        ' NaN is mapped to the no-data marker so callers need to test for only one failure value.
        If Single.IsNaN(TopoHeight) Then
            TopoHeight = -99999.99
        End If

        ' Civil3D surfaces return the height as is, with no /100 scaling or lh offset.
        If Civil3DVersion = True Then Return TopoHeight

        Dim nu As Double
        ' Rounding to two decimals before the marker test keeps a Single stored near -99999.99
        ' from being scaled as if it were real data.
        nu = Math.Round(TopoHeight, 2)
        If Math.Abs(nu + 99999.99) >= 0.01 Then
            ' E.g. raw 5025 with lh 0 returns 50.25, while the marker is passed through unscaled.
            Return TopoHeight / 100 + lh
        Else
            Return TopoHeight
        End If
er:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Outputs are left unchanged when no layer matches; the Bricscad branch sets only Linetype and
    ''' LineWeight, not LineColor.
    ''' </summary>
    Public Sub GetLinePropFromLayer(ByRef LayerName As String, ByRef Linetype As String, ByRef LineColor As String, ByRef LineWeight As Single)
        On Error GoTo er
        Dim Colori As Object
        Dim j As Object
        Dim NumOfLayers As Short = acadapp.ActiveDocument.Layers.count

        ' The scan runs from the last layer to the first and stops at the first name match; the
        ' layer count always comes from acadapp, even in the Bricscad branch.
        For j = NumOfLayers - 1 To 0 Step -1
            If BricscadVersion = True Then
                If icadDoc.Layers(j).Name = LayerName Then
                    Linetype = icadDoc.Layers.Item(j).Linetype
                    ' Lineweight is divided by 100, e.g. 25 becomes 0.25.
                    LineWeight = icadDoc.Layers.Item(j).LineWeight / 100
                    Exit For
                End If
            Else
                If acadapp.ActiveDocument.Layers(j).Name = LayerName Then
                    Linetype = acadapp.ActiveDocument.Layers.Item(j).Linetype
                    ' Only two colour names are produced: Yellow when the layer colour equals
                    ' Colori, White otherwise.
                    If acadapp.ActiveDocument.Layers.Item(j).color = Colori Then
                        LineColor = "Yellow"
                    Else
                        LineColor = "White"
                    End If
                    LineWeight = acadapp.ActiveDocument.Layers.Item(j).LineWeight / 100
                    Exit For
                End If
            End If
        Next

er:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Civil3D projects read the .corX/.triX pair and others read .cor/.tri; ReadFromFiles fills
    ''' the six arrays that GetTopoHeight uses as its fallback, and the col and tri counts are
    ''' discarded here.
    ''' </summary>
    Public Sub GetTopographyTriangulation(ByRef TopoX() As Double, ByRef TopoY() As Double, ByRef TopoZ() As Single, ByRef TopoT1() As Integer, ByRef TopoT2() As Integer, ByRef TopoT3() As Integer)
        Dim corfilen, trifilen As String
        Dim col, tri As Integer

        On Error GoTo er
        If Civil3DVersion = True Then
            corfilen = project & ".corX"
            trifilen = project & ".triX"
        Else
            corfilen = project & ".cor"
            trifilen = project & ".tri"
        End If
        ReadFromFiles(TopoX, TopoY, TopoZ, TopoT1, TopoT2, TopoT3, corfilen, trifilen, col, tri)


Er:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Appends the interior points between (x1,y1) and (x2,y2) at a fixed spacing; neither endpoint
    ''' is added. Because x1 and y1 are ByRef, the caller gets back the last inserted point.
    ''' </summary>
    Public Sub AddLineSections(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef Coorx() As Double, ByRef Coory() As Double, ByRef CoorZ() As Single, ByRef CoorCount As Short, Optional ByRef SectLength As Single = 0, Optional ByRef Elev As Single = 0)
        On Error GoTo er

        Dim Sect As Integer
        Dim Distance As Double
        Dim Step_Renamed As Single
        Dim i As Short
        Dim j1 As Object
        Dim xt, yt As Double

        Distance = dist(x1, y1, x2, y2)
        If SectLength <> 0 Then
            Step_Renamed = SectLength
        Else
            ' Without SectLength the spacing is one unit scaled by SimUnitsFactor.
            Step_Renamed = 1 * SimUnitsFactor
        End If
        ' A segment no longer than one step adds nothing.
        If Distance > Step_Renamed Then
            ' The Double-to-Integer conversion rounds, e.g. distance 10 with step 3 gives Sect 3
            ' and two points, at 3 and 6 from the start; distance 10 with step 4 gives 2.5, which
            ' rounds to 2 and yields one point.
            Sect = Distance / Step_Renamed
            For i = 1 To Sect - 1
                CoorCount = CoorCount + 1
                ' Each call starts from the previous inserted point, so successive points advance
                ' one step at a time in the same direction.
                PointOnLine(j1, x1, y1, x2, y2, Step_Renamed, xt, yt)
                Coorx(CoorCount) = xt
                Coory(CoorCount) = yt
                CoorZ(CoorCount) = Elev
                x1 = xt
                y1 = yt
            Next i
        End If

        Exit Sub
Er:
        ' Only subscript-out-of-range (9) and unallocated-array (91) errors grow the arrays; any
        ' other error ends the routine and keeps the points already added.
        If Err.Number <> 9 And Err.Number <> 91 Then Err.Clear() : Exit Sub
        ' The arrays grow by ten slots past CoorCount. CoorCount was already incremented, so
        ' Resume re-runs the failing assignment at the same index.
        ReDim Preserve Coorx(CoorCount + 10)
        ReDim Preserve Coory(CoorCount + 10)
        ReDim Preserve CoorZ(CoorCount + 10)
        Resume
    End Sub

    ''' <summary>
    ''' Adds points along the arc around (xc,yc) from (x1,y1) towards (x2,y2), excluding the start
    ''' point, and marks each added point in IsArcSegment. A zero radius adds nothing.
    ''' </summary>
    Public Sub AddLineSectionsInArc(ByRef xc As Double, ByRef yc As Double, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef radius As Single, ByRef Bulge As Double, ByRef Coorx() As Double, ByRef Coory() As Double, ByRef CoorZ() As Single, ByRef CoorCount As Short, ByRef IsArcSegment() As Boolean, Optional ByRef Elev As Single = 0, Optional ByRef Step_Renamed As Single = 0)
        Dim step_angle, start_angle, end_angle, alpha As Double

        On Error GoTo er

        If radius = 0 Then Exit Sub
        If Step_Renamed = 0 Then
            ' The step is converted from arc length to radians, e.g. radius 20 with the default
            ' step of 1 gives 0.05 rad.
            step_angle = 1 / radius
        Else
            step_angle = Step_Renamed / radius
        End If
        start_angle = alfa(xc, yc, x1, y1)
        end_angle = alfa(xc, yc, x2, y2)
        ' A positive Bulge walks the angle upward and a zero or negative Bulge walks it downward.
        ' The end angle is shifted by 2π whenever it lies on the wrong side of the start for that
        ' direction.
        If start_angle > end_angle Then
            If Bulge > 0 Then
                ' E.g. start 6.109 rad and end 0.1745 rad with positive Bulge: the end becomes
                ' 6.458, so the arc crosses angle zero instead of running backwards.
                end_angle += 6.28318530718
            Else
                step_angle = -step_angle
            End If
        Else
            If Bulge <= 0 Then
                end_angle = end_angle - 6.28318530718
                step_angle = -step_angle
            End If
        End If
        ' Moving one step first skips the start point, which the caller already holds.
        start_angle += step_angle
        ' The end point is added only if a step lands on it exactly. In the example above, a step
        ' of 0.05 adds six points, from 6.159 to 6.409.
        For alpha = start_angle To end_angle Step step_angle
            CoorCount = CoorCount + 1
            Coorx(CoorCount) = xc + radius * Math.Cos(alpha)
            Coory(CoorCount) = yc + radius * Math.Sin(alpha)
            CoorZ(CoorCount) = Elev
            IsArcSegment(CoorCount) = True
        Next
        Exit Sub
Er:
        If Err.Number <> 9 And Err.Number <> 91 Then Err.Clear() : Exit Sub
        ReDim Preserve Coorx(CoorCount + 10)
        ReDim Preserve Coory(CoorCount + 10)
        ReDim Preserve CoorZ(CoorCount + 10)
        ' IsArcSegment grows together with the coordinate arrays so all four stay the same length.
        ReDim Preserve IsArcSegment(CoorCount + 10)
        Resume
    End Sub

    ''' <summary>
    ''' Reopens the database and reads Roadslist in indexput order into arrays filled from index 1.
    ''' An empty table leaves NumOfRoads at 0 and the arrays untouched.
    ''' </summary>
    Public Sub GetRoadsNamesAndTags(ByRef RoadIds() As String, ByRef RoadNames() As String, ByRef RoadTypes() As String, ByRef NumOfRoads As Short)
        Dim flag As Boolean
        On Error GoTo er

        NumOfRoads = 0
        CloseDb()
        OpenDb()

        Dim rs As DAO.Recordset = db.OpenRecordset("select distinct * from Roadslist order by indexput")
        If rs.RecordCount = 0 Then
            Exit Sub
        End If
        ' Moving to the last record and back makes the DAO RecordCount reflect the whole recordset
        ' before it is used for sizing.
        rs.MoveLast()
        rs.MoveFirst()
        Dim NumOfRecords As Short = rs.RecordCount

        ' Arrays are sized to the record count plus one, and RoadTypes is only sized here, never
        ' filled.
        ReDim RoadNames(NumOfRecords + 1)
        ReDim RoadIds(NumOfRecords + 1)
        ReDim RoadTypes(NumOfRecords + 1)

        For i As Short = 1 To rs.RecordCount
            ' Rows with a null RoadName leave an empty slot at their position and are not counted,
            ' so NumOfRoads can be smaller than the highest filled index.
            If Not IsDBNull(rs.Fields("RoadName").Value) Then
                NumOfRoads += 1
                RoadNames(i) = rs.Fields("RoadName").Value
                RoadIds(i) = rs.Fields("Road").Value
            End If
            rs.MoveNext()
        Next

        If flag = True Then
            CloseDb()
        End If

        Exit Sub
Er:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' For each of Line1 and Line2, finds where the line crosses the first and the last ramp lines
    ''' of RoadTag. BridgeEdge(k) holds the crossings and BridgeEdgeWide(k) holds them pushed
    ''' outward; BridgeEdge must already have indices up to 2.
    ''' </summary>
    Public Sub FindBridgeEdges(ByRef RoadTag As String, ByRef Line1 As Rline, ByRef Line2 As Rline, ByRef BridgeEdge() As myBreakLine)
        Dim St, Ed As Rline
        Dim i, j1 As Object
        Dim MLin() As Rline
        Dim NumLin As Short
        Dim Cx, Cy, Cx2, Cy2 As Double

        On Error GoTo er

        RampSLines(RoadTag, 0, MLin, NumLin, False)

        Dim samelength As Double
        Dim dim1, dim2 As Single
        Dim xx1, xx2, yy1, yy2, dist1 As Double

        Dim newdistance As Single

        ' The outward push is five units scaled by SimUnitsFactor.
        newdistance = 5 * SimUnitsFactor

        ' Without ramp lines every output keeps its previous value.
        If NumLin < 1 Then
            Exit Sub
        End If

        ' Point 1 of each result comes from the first ramp line and point 2 from the last.
        St = MLin(1)
        Ed = MLin(NumLin)

        Dim xc1, yc1, xc2, yc2, x1, y1, x2, y2 As Double

        xc1 = Line1.points(1).X
        yc1 = Line1.points(1).y
        xc2 = Line1.points(2).X
        yc2 = Line1.points(2).y
        Cx = (xc1 + xc2) / 2
        Cy = (yc1 + yc2) / 2

        x1 = Line2.points(1).X
        y1 = Line2.points(1).y
        x2 = Line2.points(2).X
        y2 = Line2.points(2).y
        Cx2 = (x1 + x2) / 2
        Cy2 = (y1 + y2) / 2

        ' Re-dimensioning zeroes every point, so a crossing that is not found stays at (0,0).
        ReDim BridgeEdge(1).bx(2)
        ReDim BridgeEdge(1).by(2)
        ReDim BridgeEdge(2).bx(2)
        ReDim BridgeEdge(2).by(2)

        ReDim BridgeEdgeWide(1).bx(2)
        ReDim BridgeEdgeWide(1).by(2)
        ReDim BridgeEdgeWide(2).bx(2)
        ReDim BridgeEdgeWide(2).by(2)

        Dim dist2 As Double
        Dim findx, findy As Double
        'For Pl1
        dist2 = 10000

        ' Each ramp segment is intersected with the bridge line, and the crossing nearest the
        ' bridge line's midpoint wins. Only the ramp segment is checked with InsideLine, so the
        ' crossing may lie on the bridge line's extension, and crossings 10000 units or more from
        ' the midpoint are ignored.
        For i = 1 To St.num - 1
            LineLine(j1, St.points(i).X, St.points(i).y, St.points(i + 1).X, St.points(i + 1).y, xc1, yc1, xc2, yc2, findx, findy)
            'calculate the distance from the center
            If InsideLine(findx, findy, St.points(i).X, St.points(i).y, St.points(i + 1).X, St.points(i + 1).y) = True Then
                dist1 = dist(Cx, Cy, findx, findy)
                If dist1 < dist2 Then
                    samelength = dist(xc1, yc1, findx, findy)
                    dim1 = samelength
                    samelength = dist(xc2, yc2, findx, findy)
                    dim2 = samelength
                    Dim dimsame As Single
                    ' The widened point lies on the bridge line, 5 units beyond the crossing
                    ' towards the nearer end. E.g. a line of length 20 with the crossing 4 from
                    ' point 1 measures 16 + 5 = 21 from point 2, which is 1 past point 1.
                    If dim1 < dim2 Then
                        dimsame = dim2 + newdistance
                        PointOnLine(j1, xc2, yc2, xc1, yc1, dimsame, xx1, yy1)
                    Else
                        dimsame = dim1 + newdistance
                        PointOnLine(j1, xc1, yc1, xc2, yc2, dimsame, xx1, yy1)
                    End If
                    BridgeEdgeWide(1).bx(1) = xx1
                    BridgeEdgeWide(1).by(1) = yy1

                    BridgeEdge(1).bx(1) = findx
                    BridgeEdge(1).by(1) = findy
                    dist2 = dist1
                End If
            End If
        Next

        ' The nearest-distance tracker is reset so the last ramp line is judged independently of
        ' the first.
        dist2 = 10000

        ' Same search against the last ramp line, filling the second point of BridgeEdge(1) and
        ' BridgeEdgeWide(1).
        For i = 1 To Ed.num - 1
            LineLine(j1, Ed.points(i).X, Ed.points(i).y, Ed.points(i + 1).X, Ed.points(i + 1).y, xc1, yc1, xc2, yc2, findx, findy)
            'calculate the distance from the center
            If InsideLine(findx, findy, Ed.points(i).X, Ed.points(i).y, Ed.points(i + 1).X, Ed.points(i + 1).y) = True Then
                dist1 = dist(Cx, Cy, findx, findy)
                If dist1 < dist2 Then
                    samelength = dist(xc1, yc1, findx, findy)
                    dim1 = samelength
                    samelength = dist(xc2, yc2, findx, findy)
                    dim2 = samelength
                    Dim dimsame As Single
                    If dim1 < dim2 Then
                        dimsame = dim2 + newdistance
                        PointOnLine(j1, xc2, yc2, xc1, yc1, dimsame, xx1, yy1)
                    Else
                        dimsame = dim1 + newdistance
                        PointOnLine(j1, xc1, yc1, xc2, yc2, dimsame, xx1, yy1)
                    End If
                    BridgeEdgeWide(1).bx(2) = xx1
                    BridgeEdgeWide(1).by(2) = yy1

                    BridgeEdge(1).bx(2) = findx
                    BridgeEdge(1).by(2) = findy
                    dist2 = dist1
                End If
            End If
        Next

        'for Pl2
        dist2 = 10000

        ' The same two searches are repeated for Line2, measured from its own midpoint and filling
        ' index 2.
        For i = 1 To St.num - 1
            LineLine(j1, St.points(i).X, St.points(i).y, St.points(i + 1).X, St.points(i + 1).y, x1, y1, x2, y2, findx, findy)
            'calculate the distance from the center
            If InsideLine(findx, findy, St.points(i).X, St.points(i).y, St.points(i + 1).X, St.points(i + 1).y) = True Then
                dist1 = dist(Cx2, Cy2, findx, findy)
                If dist1 < dist2 Then
                    samelength = dist(x1, y1, findx, findy)
                    dim1 = samelength
                    samelength = dist(x2, y2, findx, findy)
                    dim2 = samelength
                    Dim dimsame As Single
                    If dim1 < dim2 Then
                        dimsame = dim2 + newdistance
                        PointOnLine(j1, x2, y2, x1, y1, dimsame, xx2, yy2)
                    Else
                        dimsame = dim1 + newdistance
                        PointOnLine(j1, x1, y1, x2, y2, dimsame, xx2, yy2)
                    End If
                    BridgeEdgeWide(2).bx(1) = xx2
                    BridgeEdgeWide(2).by(1) = yy2

                    BridgeEdge(2).bx(1) = findx
                    BridgeEdge(2).by(1) = findy
                    dist2 = dist1
                End If
            End If
        Next
        dist2 = 10000

        ' Last ramp line against Line2, giving the second point of BridgeEdge(2) and
        ' BridgeEdgeWide(2).
        For i = 1 To Ed.num - 1
            LineLine(j1, Ed.points(i).X, Ed.points(i).y, Ed.points(i + 1).X, Ed.points(i + 1).y, x1, y1, x2, y2, findx, findy)
            'calculate the distance from the center
            If InsideLine(findx, findy, Ed.points(i).X, Ed.points(i).y, Ed.points(i + 1).X, Ed.points(i + 1).y) = True Then
                dist1 = dist(Cx2, Cy2, findx, findy)
                If dist1 < dist2 Then
                    samelength = dist(x1, y1, findx, findy)
                    dim1 = samelength
                    samelength = dist(x2, y2, findx, findy)
                    dim2 = samelength
                    Dim dimsame As Single
                    If dim1 < dim2 Then
                        dimsame = dim2 + newdistance
                        PointOnLine(j1, x2, y2, x1, y1, dimsame, xx2, yy2)
                    Else
                        dimsame = dim1 + newdistance
                        PointOnLine(j1, x1, y1, x2, y2, dimsame, xx2, yy2)
                    End If
                    BridgeEdgeWide(2).bx(2) = xx2
                    BridgeEdgeWide(2).by(2) = yy2

                    BridgeEdge(2).bx(2) = findx
                    BridgeEdge(2).by(2) = findy
                    dist2 = dist1
                End If
            End If
        Next

Er:
        Err.Clear()
    End Sub

    Public Structure BrColumn
        Dim Col As String
        Dim namec As String
        Dim X As Double
        Dim Y As Double
        Dim Zt As Single
        Dim zr As Single
        Dim diam As Single
    End Structure

    Public Structure BrGroup
        Dim group As String
        Dim namegr As String
        Dim Columns() As BrColumn
        Dim numcol As Short
    End Structure

    Public Structure Bridge
        Dim bridg As String
        Dim namebr As String
        Dim Road As String
        Dim LowerRoad As String
        Dim start1 As Epoint
        Dim start2 As Epoint
        Dim end1 As Epoint
        Dim end2 As Epoint
        Dim TopoHMidStart As Single
        Dim RoadHMidStart As Single
        Dim TopoHMidEnd As Single
        Dim RoadHMidEnd As Single

        Dim PolesType As Short
        Dim widthW As Single
        Dim widthL As Single
        Dim heightW As Single
        Dim heightL As Single
        Dim numWbeams As Short

        Dim Leftside As Short
        Dim Rightside As Short

        Dim groups() As BrGroup
        Dim numgroups As Short
        Dim SideL() As Epoint
        Dim SideR() As Epoint

        Dim built As Boolean
        Dim cp As EpointSt
        Dim IdenticalBridgeExistId As Short
        Dim AutoTry As Boolean
        Dim ErrorCode As Integer
    End Structure

    ''' <summary>
    ''' Takes a surface position, passed as a string, and returns the matching ObjptrSurface index.
    ''' When the slot at that position has no surface name, the position is returned unchanged.
    ''' </summary>
    Public Function FindSurfaceIndexByName(SurfaceIndex As String) As Short
        Dim MultiSurfaceIndex As Object
        On Error GoTo er

        If ObjptrSurface(CInt(SurfaceIndex)).SurfaceName = "" Then
            Return SurfaceIndex
        End If

        ' The first slot whose SurfaceName equals the simulation surface's Name wins. With no
        ' match, or on an error, the function returns 0, the Short default.
        For i As Short = 0 To UBound(ObjptrSurface)
            If ObjptrSurface(i).SurfaceName = SimulationSurfaces(SurfaceIndex).Name Then
                Return i
            End If
        Next
        Exit Function
Er:
    End Function

    ''' <summary>
    ''' The VBFixedArray sizes take effect only through Initialize; until it is called the five
    ''' arrays are unallocated.
    ''' </summary>
    Public Structure Vsect2
        Dim Lpoint As Short
        Dim Lpoint2 As Short
        Dim Lpoint3 As Short
        Dim Rpoint_Renamed As Short
        Dim Rpoint2 As Short
        Dim Rpoint3 As Short

        'For centr to Lpoint
        <VBFixedArray(80)> Dim Vx() As Double
        <VBFixedArray(80)> Dim Vy() As Double
        <VBFixedArray(80)> Dim vh() As Single
        <VBFixedArray(80)> Dim Cover() As Short
        <VBFixedArray(80)> Dim Bulge() As Double


        ''' <summary>
        ''' Each array gets indices 0 to 80, which is 81 elements.
        ''' </summary>
        Public Sub Initialize()
            ReDim Vx(80)
            ReDim Vy(80)
            ReDim vh(80)
            ReDim Cover(80)
            ReDim Bulge(80)
        End Sub

    End Structure

    Public Structure Junctsegments
        Dim X() As Double
        Dim Y() As Double
        Dim belong() As String
    End Structure


    Public Structure Junction
        Dim NameJ As String
        Dim Mainroad As String
        Dim subroad As String
        Dim TypeJ As Short
        Dim xCenter As Double
        Dim yCenter As Double
        Dim TRoad As String
        Dim SideJ As String
        <VBFixedArray(1)> Dim Elements() As JuncElements
        Dim AsphaltBorder() As EpointSt
        Dim AsphaltBorderPoints As Short
        <VBFixedArray(4)> Dim SideBorder() As SideBorderT
        <VBFixedArray(4)> Dim EdgeBorder() As EdgeBorderT
        Dim CommonBorder() As EpointSt
        Dim CommonBorderPoints As Short
        Dim FullBorder() As EpointSt
        Dim FullBorderPoints As Short
        Dim InsidePoints() As EpointSt
        Dim NumOfInsideP As Short
        Dim JuncBreaklines() As breakline_type
        Dim NumOfBreaklines As Short
        Dim MainRoadHole() As EpointSt
        Dim MainRoadHolePoints As Short
        Dim SubRoadHole() As EpointSt
        Dim SubRoadHolePoints As Short
        <VBFixedArray(4)> Dim TempAsphCP() As Epoint
        Dim Maindirect As Boolean
        Dim SubDirect As Boolean
        Dim built As Boolean
        Dim AutoTry As Boolean
        Dim IdenticalJunctExistId As Short
        Dim AutoBuilt As Boolean
        Dim MaxTolerance As Single
        Dim ErrorCode As Integer
        ''' <summary>
        ''' Allocates the fixed-size members: Elements with indices 0 to 1, and the border and
        ''' TempAsphCP arrays with indices 0 to 4. A new Junction needs this call before those
        ''' arrays are indexed.
        ''' </summary>
        Public Sub Initialize()
            ReDim Elements(1)
            ReDim SideBorder(4)
            ReDim EdgeBorder(4)
            ReDim TempAsphCP(4)
        End Sub

    End Structure


    Public Structure FilterLineType
        Dim Linetype As String
        Dim LineColor As String
        Dim Linewidth As Single
        Dim EntType As String
        Dim NumOfCoor As Short
        Dim LayerName As String
        Dim Coor() As CoorTypeDef
    End Structure

End Module

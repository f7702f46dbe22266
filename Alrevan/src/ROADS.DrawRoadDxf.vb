' Writes the DXF layer files for every road in the roadslist table, or only for the current road
' when the CurrentRoad5 parameter is 1. DrawRoaDxf first resets the per-road layer state held in
' the shared protocol, isLayerOn and cil arrays. It then loads each road's centerline points from
' the Centerlines table in INDEXPUT order and passes them to RoadCenterLine2 for 3D or 2D polyline
' drawing. Each road owns a block of Rod_Lr consecutive layer numbers starting at RoadsLayer,
' chosen by the road's position in the roadslist result. When culvert watersheds are enabled it
' also writes a header to the FlowDirection and WaterShed DXF files, and a footer after all roads.
Imports log4net
Imports System
Imports System.Math
Imports Alrevan.GlobalParams
Imports Alrevan.GlobalLists

Imports System.Linq
Imports system.Runtime.InteropServices

Partial Module ROADS

    ''' <summary>
    ''' Returns 3 when a drawing routine returns 3, which stops all remaining roads. Otherwise it
    ''' returns 0, the default for Short, even if errors occurred, because the handler at L1 resumes
    ''' after every error.
    ''' </summary>
    Function DrawRoaDxf(ByRef db As Object) As Short
        ' Any runtime error jumps to L1, which resumes at the statement after the failing one, so
        ' a failed step is skipped rather than ending the function.
        On Error GoTo L1
        Dim gasLayer3, gasLayer2, gasLayer1, gasFile2, gasFile1 As String
        Dim rowIndex As Object, roadIndex As Object
        Dim roadScale As Single, culvertsStarted As Short
        Dim xValues() As Double, yValues() As Double, levels() As Single, pointCount As Short
        Dim clotValues() As Single, clotOutValues() As Single, pointIds() As String
        Dim generalParam As GeneralParameters.Parameters
        Dim shedLayerName, flowLayerName As String, culvertWidth As Single, drawResult As Short
        Dim elementsLayer, elementsFile, centerLayer2, centerFile2, centerLayer1, centerFile1 As String
        Dim waterShedFile, flowDirectionFile As String
        Dim qdRoads As DAO.QueryDef
        Dim rsRoads As DAO.Recordset, rsRoad As Object, qdRoad As Object
        Dim roadNum As Short, roadId As String, roadName As String
        Dim elementsOffset As Short, centerlineIndex As Short
        Dim layerOffset As Integer, gasOffset As Short
        ' Shared by every road's drawing call in this run, so entries written for one road are
        ' still present for the next.
        Dim firstitem(3000) As String
        GlobalParams.generalParam.readparameters(generalParam)

        qdRoads = db.CreateQueryDef("", "select  road,roadname from roadslist")
        rsRoads = qdRoads.OpenRecordset()
        qdRoads.Close()
        ' DAO reports a full RecordCount only after moving to the last row, so MoveLast then
        ' MoveFirst makes the loop bounds below correct; an empty result skips this because
        ' MoveLast would fail with no rows.
        If Not (rsRoads.RecordCount = 0) Then
            rsRoads.MoveLast()
            rsRoads.MoveFirst()
        End If
        ' Walks road positions 1 to RecordCount without reading rows. The road at position n owns
        ' layers RoadsLayer + (n-1)*Rod_Lr through RoadsLayer + n*Rod_Lr - 1; for example, with
        ' RoadsLayer 200 and Rod_Lr 25 the second road owns layers 225 to 249.
        For roadIndex = 1 To rsRoads.RecordCount
            ' When all roads are drawn, every layer of every block is reset; otherwise every block
            ' gets cil False, and only the chosen road's layers are set again in the main loop.
            If generalParam.CurrentRoad5 = 0 Then
                For layerOffset = 0 To Rod_Lr - 1
                    ' Offsets 9, 15, 16, 17 and 18 keep their protocol entry unless it already
                    ' starts with NULL in any letter case; every other offset is overwritten with
                    ' the fixed NULL record.
                    If (Not (layerOffset = 9) And Not (layerOffset = 15) And Not (layerOffset = 16) And Not (layerOffset = 17) And Not (layerOffset = 18)) Or LCase(Left(protocol(RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset), 4)) = LCase("NULL") Then
                        protocol(RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset) = "NULL                    0        1         7        0     00"
                    End If
                    ' The scratch file noname.l<layer> in AppPath is deleted for every offset
                    ' except 9, 15, 16 and 17, so offset 18 is not spared here. Because + binds
                    ' tighter than &, the layer number is summed before concatenation.
                    If Not (Dir(AppPath & "\noname.l" & RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset) = "") And Not (layerOffset = 9) And Not (layerOffset = 16) And Not (layerOffset = 15) And Not (layerOffset = 17) Then
                        Kill(AppPath & "\noname.l" & RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset)
                    End If
                    ' Uses the same spared offsets as the delete above and switches every other
                    ' layer off.
                    If (Not (layerOffset = 9) And Not (layerOffset = 16) And Not (layerOffset = 15) And Not (layerOffset = 17)) Or LCase(Left(protocol(RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset), 4)) = LCase("NULL") Then

                        isLayerOn(RoadsLayer + (roadIndex * Rod_Lr - Rod_Lr) + layerOffset) = 0

                    End If
                    cil(RoadsLayer + (roadIndex * Rod_Lr) - Rod_Lr + layerOffset) = True

                Next layerOffset
            Else
                For layerOffset = 0 To Rod_Lr - 1

                    cil(RoadsLayer + (roadIndex * Rod_Lr) - Rod_Lr + layerOffset) = False
                Next
            End If
        Next
        ' Returns the cursor to the first road before the main loop.
        If Not (rsRoads.RecordCount = 0) Then
            rsRoads.MoveNext()
            rsRoads.MoveFirst()
        End If

        flowDirectionFile = project & ".l" & Trim(Str(LayersName("FlowDirection")))

        waterShedFile = project & ".l" & Trim(Str(LayersName("WaterShed")))

        For roadNum = 1 To rsRoads.RecordCount
            ' Either every row is used, or, when CurrentRoad5 is 1, only the row whose road equals
            ' Globroad; with any other CurrentRoad5 value no row is drawn.
            If (rsRoads.Fields(0).Value = Globroad And generalParam.CurrentRoad5 = 1) Or (generalParam.CurrentRoad5 = 0) Then
                Globalvalue = rsRoads.Fields(0).Value
                ' Gas handling is on only when the road name begins with gas in any case and
                ' GasVer is set; GlobalGas then selects the extra gas layers and files below.
                If LCase(Left(rsRoads.Fields(1).Value, 3)) = "gas" And GasVer = True Then
                    GlobalGas = 1
                Else
                    GlobalGas = 0
                End If
                ' Stays 0 when the road id is null, so GetScale still runs but nothing is drawn
                ' for that road.
                pointCount = 0
                If Not IsDBNull(rsRoads.Fields(0).Value) Then
                    ' The road id is passed as a query parameter rather than spliced into the SQL,
                    ' and rows come back in INDEXPUT order, which becomes the order of the
                    ' polyline vertices.
                    qdRoad = db.CreateQueryDef("", "PARAMETERS RoadParam Text ( 255 ); select  * from Centerlines WHERE road=RoadParam ORDER BY INDEXPUT ")
                    qdRoad.Parameters("RoadParam").Value = Trim(rsRoads.Fields(0).Value)
                    rsRoad = qdRoad.OpenRecordset()
                    If rsRoad.RecordCount > 0 Then rsRoad.MoveLast()
                    qdRoad.Close()
                    qdRoad = Nothing
                    ' The two centerline layers at the start of the block are marked even if the
                    ' road turns out to have too few points.
                    cil(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr) = True
                    cil(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + 1) = True
                    ' Zero or one point cannot form a line, so only the two centerline layer
                    ' tables are prepared and control jumps to label 55 to advance to the next
                    ' road.
                    If rsRoad.RecordCount <= 1 Then
                        Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr)))
                        Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + 1)))
                        rsRoad.Close()
                        GoTo 55
                    ElseIf rsRoad.RecordCount > 0 Then
                        rsRoad.MoveFirst()

                        ' The arrays are filled from index 1 and index 0 is left unused, so each
                        ' one has RecordCount + 1 slots.
                        ReDim xValues(rsRoad.RecordCount)
                        ReDim yValues(rsRoad.RecordCount)
                        ReDim levels(rsRoad.RecordCount)
                        ReDim clotValues(rsRoad.RecordCount)
                        ReDim clotOutValues(rsRoad.RecordCount)
                        ReDim pointIds(rsRoad.RecordCount)
                        pointCount = rsRoad.RecordCount
                        For rowIndex = 1 To rsRoad.RecordCount
                            ' A row with a null point id leaves zeros and an empty id at its index
                            ' but still counts in pointCount; a null level, Clot or ClotOut leaves
                            ' that entry at 0.
                            If Not IsDBNull(rsRoad.Fields(1).value) Then
                                pointIds(rowIndex) = rsRoad.Fields(1).value
                                xValues(rowIndex) = rsRoad.Fields(2).value
                                yValues(rowIndex) = rsRoad.Fields(3).value
                                If Not IsDBNull(rsRoad.Fields(4).value) Then
                                    levels(rowIndex) = MyCsng(rsRoad.Fields(4).value)
                                End If
                                If Not IsDBNull(rsRoad.fields("Clot").value) Then
                                    clotValues(rowIndex) = MyCsng(rsRoad.fields("Clot").value)
                                End If
                                If Not IsDBNull(rsRoad.fields("ClotOut").value) Then
                                    clotOutValues(rowIndex) = MyCsng(rsRoad.fields("ClotOut").value)
                                End If
                            End If
                            rsRoad.MoveNext()
                        Next rowIndex
                        rsRoad.Close()
                    End If
                End If
                GetScale(Globalvalue, generalParam, roadScale)
                If pointCount > 1 Then


                    ' When GlobalGas is set, the gas layers sit at offsets 19 to 21 of the road's
                    ' block.
                    If Not (GlobalGas = 0) Then
                        gasOffset = 19
                    Else
                        gasOffset = 1
                    End If
                    ' The elements offset is the distance between CL_Elements1 and Centerline1 in
                    ' globalLayersList, applied inside each road's block. For instance, indexes
                    ' 100 and 103 give offset 3, so the second road with RoadsLayer 200 and Rod_Lr
                    ' 25 writes elements to layer 228.
                    centerlineIndex = globalLayersList.FirstOrDefault(Function(x) x.Key = ("Centerline1")).Value.Index
                    elementsOffset = globalLayersList("CL_Elements1").Index - centerlineIndex

                    ' Each layer n gets a file named project.l<n> and a DXF layer named LAYER<n>;
                    ' Dxftable is called for each layer before the drawing routine writes its
                    ' file.
                    centerFile1 = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr))
                    Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr)))
                    centerLayer1 = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr))
                    centerFile2 = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + 1))
                    Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + 1)))
                    centerLayer2 = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + 1))
                    elementsFile = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + elementsOffset))
                    Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + elementsOffset)))
                    elementsLayer = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + elementsOffset))
                    If GlobalGas <> 0 Then
                        gasFile1 = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset))
                        gasFile2 = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 1))
                        Name5 = project & ".l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 2))
                        Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset)))
                        Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 1)))
                        Dxftable(((RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 2)))
                        gasLayer1 = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset))
                        gasLayer2 = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 1))
                        gasLayer3 = "LAYER" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr) - Rod_Lr + gasOffset + 2))
                    End If

                    ' D3 selects 3D polyline drawing without gas files; otherwise the 2D polyline
                    ' routine also receives the gas files and layers.
                    If generalParam.D3 <> False Then
                        Dim roadKey As String = rsRoads.Fields(0).Value
                        Dim roadTitle As String = rsRoads.Fields(1).Value
                        drawResult = RoadCenterLine2.DrawCenterLine3DPoly(pointIds, xValues, yValues, clotValues, levels, clotOutValues, pointCount, centerFile1, centerFile2, elementsFile, centerLayer1, centerLayer2, elementsLayer, roadScale, roadKey, roadTitle, False, firstitem)

                    Else
                        roadId = rsRoads.Fields(0).Value
                        roadName = rsRoads.Fields(1).Value

                        drawResult = RoadCenterLine2.DrawCenterLinePolyline(pointIds, xValues, yValues, clotValues, levels, clotOutValues, pointCount, centerFile1, centerFile2, gasFile1, gasFile2, Name5, elementsFile, centerLayer1, centerLayer2, gasLayer1, gasLayer2, gasLayer3, elementsLayer, roadScale, roadId, roadName, False, firstitem)
                    End If

                    ' Result 3 stops the whole run: the road list is closed and the remaining
                    ' roads are skipped.
                    If drawResult = 3 Then
                        rsRoads.Close()
                        DrawRoaDxf = 3
                        Exit Function
                    End If

                    ' Only a result of 1 registers the written layers. They are marked in cil,
                    ' switched on and added to the files list by their l<n> suffix, with the gas
                    ' layers included when GlobalGas is set.
                    If drawResult = 1 Then

                        MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr)) = True
                        MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + 1) = True
                        MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + elementsOffset) = True
                        isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr)) = 1
                        isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + 1) = 1
                        isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + elementsOffset) = 1
                        addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr))))
                        addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + 1)))
                        addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + elementsOffset)))
                        If GlobalGas <> 0 Then
                            MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset) = True
                            MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 1) = True
                            MODULE11.cil(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 2) = True
                            isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset) = 1
                            isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 1) = 1
                            isLayerOn(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 2) = 1
                            addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset)))
                            addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 1)))
                            addtofileslist("l" & Trim(Str(RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) + gasOffset + 2)))
                        End If
                    End If
                    ' The flow and watershed files are started once per call, on the first drawn
                    ' road with the option on. culvertsStarted is local and begins at 0 on each
                    ' call, while CulvertFlag is shared.
                    If generalParam.Road_Culverts_Watershed = True Then

                        If culvertsStarted = 0 Then
                            cil(LayersName("FlowDirection")) = True
                            isLayerOn(LayersName("FlowDirection")) = 1
                            cil(LayersName("WaterShed")) = True
                            isLayerOn(LayersName("WaterShed")) = 1
                            culvertWidth = generalParam.Road_culv_width
                            ' A zero culvert width parameter falls back to 30.
                            If culvertWidth = 0 Then culvertWidth = 30
                            flowLayerName = "LAYER" & Trim(Str(LayersName("FlowDirection")))
                            shedLayerName = "LAYER" & Trim(Str(LayersName("WaterShed")))
                            ' File number 3 is closed first in case it is still open; each file is
                            ' then overwritten with a DXF header that opens the ENTITIES section.
                            FileClose(3)
                            FileOpen(3, flowDirectionFile, OpenMode.Output)
                            PrintLine(3, "0")
                            PrintLine(3, "SECTION")
                            PrintLine(3, "2")
                            PrintLine(3, "ENTITIES")
                            FileClose(3)
                            FileOpen(3, waterShedFile, OpenMode.Output)
                            PrintLine(3, "0")
                            PrintLine(3, "SECTION")
                            PrintLine(3, "2")
                            PrintLine(3, "ENTITIES")
                            FileClose(3)
                            culvertsStarted = 1
                            CulvertFlag = True
                        End If
                    Else
                        ' When the option is off but CulvertFlag is set, both files are deleted;
                        ' only the flow direction file's existence is checked before deleting
                        ' both.
                        If CulvertFlag = True Then
                            If Not Dir(flowDirectionFile, FileAttribute.Normal) = "" Then
                                Kill(flowDirectionFile)
                                Kill(waterShedFile)
                            End If
                            cil(LayersName("FlowDirection")) = True
                            isLayerOn(LayersName("FlowDirection")) = 1
                            cil(LayersName("WaterShed")) = True
                            isLayerOn(LayersName("WaterShed")) = 1
                        End If
                    End If
                End If
            End If
55:
            ' Label 55 lands here, so a road skipped for too few points still advances the cursor.
            rsRoads.MoveNext()
        Next roadNum
        rsRoads.Close()
        ' After a completed For loop roadNum is RecordCount + 1, so this is the last layer of the
        ' last road's block. With 3 roads, RoadsLayer 200 and Rod_Lr 25 it is 200 + 75 - 1 = 274;
        ' LayersNum is only raised here, never lowered.
        If LayersNum < RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) - 1 Then
            LayersNum = RoadsLayer + (roadNum * Rod_Lr - Rod_Lr) - 1
        End If
        ' Appends the footer that closes the ENTITIES section and the file, matching the header
        ' written when culverts started.
        If culvertsStarted <> 0 Then
            FileOpen(3, flowDirectionFile, OpenMode.Append)
            PrintLine(3, "0")
            PrintLine(3, "ENDSEC")
            PrintLine(3, "0")
            PrintLine(3, "EOF")
            FileClose(3)
            FileOpen(3, waterShedFile, OpenMode.Append)
            PrintLine(3, "0")
            PrintLine(3, "ENDSEC")
            PrintLine(3, "0")
            PrintLine(3, "EOF")
            FileClose(3)
        End If
        Exit Function
' Error 9 is tested but both branches are empty, so every error, whatever its number, resumes at
' the next statement.
L1:
        Dim ErrNum As Integer
        ErrNum = Err.Number
        If ErrNum = 9 Then
        Else
        End If
        Resume Next
    End Function
End Module

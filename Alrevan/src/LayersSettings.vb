''' <summary>
''' Loads, migrates and saves the layer definitions kept in the "Layers" table of the project's
''' ".prj" DAO database. GetGlobalLayers opens that file and calls ConvertTableNewFormat first when
''' the table has no Id column. It then either rebuilds the layer dictionaries and parallel arrays
''' from the rows (prototype load) or overlays the rows onto layers already loaded and rewrites the
''' whole table through UpdateAllLayers. Rows with Id 1 hold general layers and rows with Id 2 hold
''' pipeline layers. SetLayersSettings and UpdateLayersSettings write edited values back, matching
''' rows by Index order or by Name.
''' </summary>
Module LayersSettings
    Public Sub GetGlobalLayers(ByVal projectName As String, ByRef globalLayers As Dictionary(Of String, GlobalStructures.GlobalLayers), ByRef pipelinesLayers As Dictionary(Of String, GlobalStructures.GlobalLayers), ByRef cls_LayersDxfNames() As String, ByRef cls_AlreVanLayersNames() As String, ByRef cls_LayersScale() As Short, ByRef cls_Layerson() As Short, ByRef Layers_Coll As Collection, ByRef PrototypeLayersNum As Short, ByRef LayersNum As Short,
                                isPrototype As Boolean)


        Dim dB_Layers As DAO.Database
        Dim ws As DAO.Workspace
        Dim rs As DAO.Recordset
        Dim k As Short
        Dim j As Short
        Dim v As Boolean

        Dim isAutoCADLoaded As Boolean = False
        Dim Found As Short
        Dim layeraux As GlobalStructures.GlobalLayers
        Dim layeraux2 As GlobalStructures.GlobalLayers
        Dim cont As Short = 1
        Dim contPipelines As Short = 1
        Dim Layers_Coll_aux As Dictionary(Of String, GlobalStructures.GlobalLayers)
        Dim pipelinesLayers_aux As Dictionary(Of String, GlobalStructures.GlobalLayers)
        Dim Num_reg As Short
        Dim layeraux3 As GlobalStructures.GlobalLayers
        Dim fld As DAO.Field
        Dim LayersNameOld As String

        Try
            ' v is set when the shared db is Nothing on entry; OpenDb is called at the end only
            ' when db was not Nothing.
            If db Is Nothing Then
                v = True
            End If
            isAutoCADLoaded = False
            ws = DAODBEngine_definst.Workspaces(0)
            dB_Layers = ws.OpenDatabase(projectName & ".prj")

            'Open Layers table
            For Each fld In dB_Layers.TableDefs("Layers").Fields
                If (fld.Name = "Id") Then
                    isAutoCADLoaded = True
                    Exit For
                End If
            Next
            ' isAutoCADLoaded is used here only as the marker that the Layers table already has an
            ' Id column; without one the table is converted first so that the query ordering by Id
            ' can run.
            If isAutoCADLoaded = False Then
                ConvertTableNewFormat(dB_Layers)
            End If

            rs = dB_Layers.OpenRecordset("select  * from Layers Order by  Id, Index", , DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' MoveLast then MoveFirst makes DAO populate the whole dynaset, so RecordCount counts
            ' every row rather than only those visited; on an empty table MoveLast raises an error
            ' and control goes to the Catch.
            rs.MoveLast()
            rs.MoveFirst()
            If rs.RecordCount <> 0 Then
                Num_reg = rs.RecordCount()
            End If

            If (isPrototype = True) Then
                For k = 1 To Layers_Coll.Count
                    Layers_Coll.Remove(1)
                Next

                globalLayers.Clear()
                pipelinesLayers.Clear()
                ' Rows arrive ordered by Id then Index, and the arrays are filled at position j,
                ' the row's place in that whole ordering, so they line up with 1..N only when the
                ' Id 1 rows come first.
                For j = 1 To Num_reg
                    layeraux.Scale = CShort(rs.Fields("Scale").Value)
                    layeraux.Exist = CShort(rs.Fields("Exist").Value)
                    layeraux.Name = CStr(rs.Fields("Name").Value)
                    ' Spaces are stripped from DxfName, and a null DxfName is stored as Nothing so
                    ' a value from the previous row is not carried over.
                    If Not IsDBNull(rs.Fields("DxfName").Value) Then layeraux.DxfName = rs.Fields("DxfName").Value.ToString.Replace(" ", "") Else layeraux.DxfName = Nothing

                    ' Only Id exactly 1 goes to globalLayers with its own counter; any other Id,
                    ' including 0, goes to pipelinesLayers with a separate counter. A duplicate
                    ' name makes Add throw, which ends in the Catch.
                    If rs.Fields("Id").Value = 1 Then
                        layeraux.Index = cont
                        cont = cont + 1
                        globalLayers.Add(layeraux.Name, layeraux)
                        cls_LayersScale(j) = CShort(rs.Fields("Scale").Value)
                        cls_Layerson(j) = CShort(rs.Fields("Exist").Value)
                        ' Layers_Coll maps the layer name, used as the key, to the row position j.
                        Layers_Coll.Add(j, CStr(rs.Fields("Name").Value))
                        cls_AlreVanLayersNames(j) = CStr(rs.Fields("Name").Value)
                        If Not IsDBNull(rs.Fields("DxfName").Value) Then cls_LayersDxfNames(j) = rs.Fields("DxfName").Value.ToString.Replace(" ", "")
                    Else
                        layeraux.Index = contPipelines
                        contPipelines = contPipelines + 1
                        pipelinesLayers.Add(layeraux.Name, layeraux)
                    End If

                    rs.MoveNext()
                Next

                'Layers ordering control:
                If pipelinesLayers.Count < pipesSectionsLayersList.Count Then
                    ' When the file has fewer pipeline layers than pipesSectionsLayersList, each
                    ' missing name is appended after the current highest pipeline Index.
                    For Each pipeLayer In pipesSectionsLayersList
                        If Not pipelinesLayers.ContainsKey(pipeLayer) Then
                            ' The query sees entries added in earlier iterations, so with pipeline
                            ' indexes 1..3 and two names missing, the new ones get 4 and 5; with
                            ' no pipeline layers at all, the default structure yields Index 1 and
                            ' zero Scale and Exist.
                            layeraux2 = (From x In pipelinesLayers.Values Order By x.Index Descending).FirstOrDefault()
                            layeraux.DxfName = pipeLayer
                            layeraux.Name = pipeLayer
                            layeraux.Exist = layeraux2.Exist
                            layeraux.Scale = layeraux2.Scale
                            layeraux.Index = layeraux2.Index + 1
                            layeraux.Id = layeraux2.Id
                            pipelinesLayers.Add(layeraux.Name, layeraux)
                        End If
                    Next
                End If
                LayersNum = globalLayers.Count
                ' PrototypeLayersNum keeps the general layer count from the prototype load.
                PrototypeLayersNum = LayersNum
            Else
                ' In this branch the project's rows are read into temporary dictionaries and then
                ' merged. Only names already present in globalLayers or pipelinesLayers are
                ' updated, rows with unknown names are dropped, and known layers absent from the
                ' file keep their current values.
                Layers_Coll_aux = New System.Collections.Generic.Dictionary(Of String, GlobalStructures.GlobalLayers)
                pipelinesLayers_aux = New System.Collections.Generic.Dictionary(Of String, GlobalStructures.GlobalLayers)

                cont = 1
                For j = 1 To Num_reg
                    ' Resetting to Nothing clears Id and DxfName left from the previous row, so a
                    ' null Id reads as 0 and a null DxfName as Nothing.
                    layeraux3 = Nothing
                    If Not IsDBNull(rs.Fields("Id").Value) Then layeraux3.Id = CShort(rs.Fields("Id").Value)
                    layeraux3.Scale = CShort(rs.Fields("Scale").Value)
                    layeraux3.Exist = CShort(rs.Fields("Exist").Value)
                    layeraux3.Name = CStr(rs.Fields("Name").Value)
                    If Not IsDBNull(rs.Fields("Id").Value) Then layeraux3.Id = CShort(rs.Fields("Id").Value)
                    If Not IsDBNull(rs.Fields("DxfName").Value) Then layeraux3.DxfName = rs.Fields("DxfName").Value.ToString.Replace(" ", "")
                    ' Index here is one running counter over all rows, not a separate count per
                    ' group.
                    layeraux3.Index = cont
                    cont = cont + 1

                    ' Only Id 2 goes to the pipeline dictionary; Id 0, 1 or null goes to the
                    ' general one.
                    If layeraux3.Id = 2 Then
                        pipelinesLayers_aux.Add(layeraux3.Name, layeraux3)
                    Else
                        Layers_Coll_aux.Add(layeraux3.Name, layeraux3)
                    End If
                    rs.MoveNext()
                Next
                ' With no Id 2 rows, only general layers are merged, pipelinesLayers stays as
                ' already loaded, and globalLayers entries take the running Index from the file.
                If pipelinesLayers_aux.Count = 0 Then
                    For Each pair In Layers_Coll_aux
                        ' Linear search for the array slot holding the same name, over positions 1
                        ' to globalLayers.Count.
                        For i As Short = 1 To globalLayers.Count
                            If cls_AlreVanLayersNames(i) = pair.Value.Name Then
                                cls_LayersScale(i) = pair.Value.Scale
                                cls_Layerson(i) = pair.Value.Exist
                                cls_AlreVanLayersNames(i) = pair.Value.Name
                                cls_LayersDxfNames(i) = pair.Value.DxfName
                                Exit For
                            End If
                        Next
                        If globalLayers.ContainsKey(pair.Value.Name) Then
                            layeraux.Index = pair.Value.Index
                            layeraux.Scale = pair.Value.Scale
                            layeraux.Exist = pair.Value.Exist
                            layeraux.Name = pair.Value.Name
                            layeraux.DxfName = pair.Value.DxfName
                            globalLayers(pair.Value.Name) = layeraux
                        End If
                    Next
                Else
                    ' Concat yields the general rows first, then the pipeline rows; a null Id was
                    ' read as 0 and is treated as a general layer.
                    For Each pair In Layers_Coll_aux.Concat(pipelinesLayers_aux)
                        If pair.Value.Id = 0 Or pair.Value.Id = 1 Then
                            For i As Short = 1 To globalLayers.Count
                                If cls_AlreVanLayersNames(i) = pair.Value.Name Then
                                    cls_LayersScale(i) = pair.Value.Scale
                                    cls_Layerson(i) = pair.Value.Exist
                                    cls_AlreVanLayersNames(i) = pair.Value.Name
                                    cls_LayersDxfNames(i) = pair.Value.DxfName
                                    Exit For
                                End If
                            Next
                            If globalLayers.ContainsKey(pair.Value.Name) Then
                                ' Unlike the branch above, the Index already held in globalLayers
                                ' is kept, so the loaded order is preserved.
                                layeraux.Index = globalLayers(pair.Value.Name).Index
                                layeraux.Scale = pair.Value.Scale
                                layeraux.Exist = pair.Value.Exist
                                layeraux.Name = pair.Value.Name
                                layeraux.DxfName = pair.Value.DxfName
                                globalLayers(pair.Value.Name) = layeraux
                            End If
                        ElseIf pair.Value.Id = 2 Then
                            If pipelinesLayers.ContainsKey(pair.Value.Name) Then
                                ' Pipeline entries take the running Index from the file.
                                layeraux.Index = pair.Value.Index
                                layeraux.Scale = pair.Value.Scale
                                layeraux.Exist = pair.Value.Exist
                                layeraux.Name = pair.Value.Name
                                layeraux.DxfName = pair.Value.DxfName
                                pipelinesLayers(pair.Value.Name) = layeraux
                            End If
                        End If
                    Next
                End If

                ' The table is rewritten from the merged dictionaries, so afterwards the file
                ' holds exactly the loaded layers in the new format.
                UpdateAllLayers(dB_Layers, globalLayers, pipelinesLayers)
                LayersNum = globalLayers.Count
            End If


            ' These lookups need the dictionaries filled above, so they must stay after both
            ' branches.
            RoadsLayer = LayersName("Centerline1")

            SewageLayoutlayer = LayersName("Sewage_layout")
            DrainageLayoutlayer = LayersName("Drainage_layout")
            WaterLayoutlayer = LayersName("Water_layout")
            ' The layers file is closed before OpenDb runs.
            dB_Layers.Close()
            ws.Close()
            dB_Layers = Nothing
            ws = Nothing
            If Not v Then OpenDb()
        Catch ex As Exception
            ' Any failure is shown, logged, cleans up the DAO objects and rethrows a new empty
            ' Exception, so the caller only sees that loading failed; the original message goes
            ' only to the log.
            MsgBox("Error reading file '.prj'. The file is not in the correct format or is corrupted. It will be replaced with the default file.", MsgBoxStyle.Critical)
            Logger.LogError("GetGlobalLayers Error = " & ex.Message)
            If Not dB_Layers Is Nothing Then dB_Layers.Close()
            If Not ws Is Nothing Then ws.Close()
            dB_Layers = Nothing
            ws = Nothing
            Throw New Exception()
        End Try
    End Sub
    ''' <summary>
    ''' Migrates the old column layout. Columns are renamed to the new names, ACAD_Styles is
    ''' dropped, an integer Id column is appended and every existing row is set to Id 1. Then one
    ''' row is added per pipesSectionsLayersList name, with Id 2, Index 0, 10, 20…, Scale 10 and
    ''' Exist 1. Errors are only logged, so GetGlobalLayers carries on with whatever part was
    ''' completed.
    ''' </summary>
    Private Sub ConvertTableNewFormat(dB_Layers As DAO.Database)
        Dim rs As DAO.Recordset
        Dim fld As DAO.Field
        Dim cont As Short
        Dim i As Integer
        Dim Layername_aux As String

        Try
            For Each fld In dB_Layers.TableDefs("Layers").Fields
                Select Case fld.Name
                    Case "Layers_Index" : dB_Layers.TableDefs("Layers").Fields("Layers_Index").Name = "Index"
                    Case "Layers_Name" : dB_Layers.TableDefs("Layers").Fields("Layers_Name").Name = "Name"
                    Case "Layers_Dxf_Name" : dB_Layers.TableDefs("Layers").Fields("Layers_Dxf_Name").Name = "DxfName"
                    Case "Layers_Scale" : dB_Layers.TableDefs("Layers").Fields("Layers_Scale").Name = "Scale"
                    Case "Layers_Exist" : dB_Layers.TableDefs("Layers").Fields("Layers_Exist").Name = "Exist"
                    Case "ACAD_Styles" : dB_Layers.TableDefs("Layers").Fields.Delete("ACAD_Styles")
                End Select
            Next
            dB_Layers.TableDefs("Layers").Fields.Append(dB_Layers.TableDefs("Layers").CreateField("Id", DAO.DataTypeEnum.dbInteger))
            'add data
            rs = dB_Layers.OpenRecordset("select * from Layers", DAO.RecordsetTypeEnum.dbOpenDynaset)

            rs.MoveLast()
            rs.MoveFirst()
            If rs.RecordCount <> 0 Then
                ' The shared LayersNum serves here as the loop bound over the existing rows;
                ' GetGlobalLayers overwrites it later.
                LayersNum = rs.RecordCount()
            End If

            For i = 1 To LayersNum
                rs.Edit()
                rs.Fields("Id").Value = "1"
                rs.Update()
                rs.MoveNext()
            Next
            rs.MoveLast()
            'Pipelines layers
            cont = 0

            Dim counter As Short = 0
            For Each pipelinesLayername In pipesSectionsLayersList
                rs.AddNew()
                rs.Fields("Id").Value = 2
                rs.Fields("Index").Value = cont
                rs.Fields("Name").Value = pipelinesLayername
                ' DxfName comes from pipesSectionsLayersListOld at the same position when there is
                ' one, otherwise the layer name is used; with two old entries and three new names,
                ' the third row gets its own name as DxfName.
                If counter < pipesSectionsLayersListOld.Count Then
                    rs.Fields("DxfName").Value = pipesSectionsLayersListOld(counter)
                Else
                    rs.Fields("DxfName").Value = pipelinesLayername
                End If
                rs.Fields("Scale").Value = 10
                rs.Fields("Exist").Value = 1
                rs.Update()
                ' Index steps by 10, the same numbering UpdateAllLayers writes.
                cont = cont + 10
                counter = counter + 1
            Next

            rs.Close()
            rs = Nothing

        Catch ex As Exception
            rs.Close()
            rs = Nothing
            Logger.LogError("Error ConvertTableNewFormat table 'Layers'")
        End Try
    End Sub
    ''' <summary>
    ''' Writes Exist and Scale for the Id 1 rows in Index order, pairing the j-th row with array
    ''' slot j for LayersNum rows, so it relies on the arrays following the table's Index order.
    ''' Errors only close the database and are not reported.
    ''' </summary>
    Public Sub SetLayersSettings(ByVal cls_Layersscale() As Short, ByVal cls_Layerson() As Short)
        ' Set the layers spc definition
        Dim j As Short
        Dim db As DAO.Database
        Dim ws As DAO.Workspace
        Dim rs As DAO.Recordset

        Try

            'save layers settings only for global layers 
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".prj")
            rs = db.OpenRecordset("select  * from Layers where Id=" & 1 & " Order by Index ", , DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' LayersNum is the global layer count set by GetGlobalLayers.
            For j = 1 To LayersNum
                rs.Edit()
                rs.Fields("Exist").Value = cls_Layerson(j)
                rs.Fields("Scale").Value = cls_Layersscale(j)
                rs.Update()
                rs.MoveNext()
            Next

            db.Close()
            ws.Close()
            db = Nothing
            ws = Nothing
        Catch ex As Exception
            If Not db Is Nothing Then db.Close()
            If Not ws Is Nothing Then ws.Close()
            db = Nothing
            ws = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Deletes every row and re-adds the general layers with Id 1, then the pipeline layers with Id
    ''' 2, each group numbered 0, 10, 20… in the order the dictionaries enumerate. The caller owns
    ''' dB_Layers, and it is not closed here.
    ''' </summary>
    Public Sub UpdateAllLayers(ByVal dB_Layers As DAO.Database, globalLayers As Dictionary(Of String, GlobalStructures.GlobalLayers), pipelinesLayers As Dictionary(Of String, GlobalStructures.GlobalLayers))
        Dim rs As DAO.Recordset
        Dim cont As Short

        Try
            dB_Layers.Execute("delete * from Layers")
            rs = dB_Layers.OpenRecordset("Layers", DAO.RecordsetTypeEnum.dbOpenDynaset)
            cont = 0

            For Each pair In globalLayers
                rs.AddNew()
                rs.Fields("Id").Value = 1
                rs.Fields("Index").Value = cont
                rs.Fields("Name").Value = pair.Value.Name
                rs.Fields("DxfName").Value = pair.Value.DxfName
                rs.Fields("Scale").Value = pair.Value.Scale
                rs.Fields("Exist").Value = pair.Value.Exist
                rs.Update()
                ' The stored Index comes from this counter, not from the Index field of the entry.
                cont = cont + 10
            Next
            ' Each group restarts its numbering at 0; the Id tells the two groups apart.
            cont = 0
            For Each pair In pipelinesLayers
                rs.AddNew()
                rs.Fields("Id").Value = 2
                rs.Fields("Index").Value = cont
                rs.Fields("Name").Value = pair.Value.Name
                rs.Fields("DxfName").Value = pair.Value.DxfName
                rs.Fields("Scale").Value = pair.Value.Scale
                rs.Fields("Exist").Value = pair.Value.Exist
                rs.Update()
                cont = cont + 10
            Next
            rs.Close()
            rs = Nothing

        Catch ex As Exception
            rs.Close()
            rs = Nothing
            ' A failure is only logged, so the caller continues without knowing the table may be
            ' partly written.
            Logger.LogError("Error UpdateAllLayers")
        End Try
    End Sub

    ''' <summary>
    ''' Updates DxfName, Exist and Scale for the rows with the given Id in Index order, looking each
    ''' row up in globalLayers by its Name. It walks globalLayers.Count rows. A row name missing
    ''' from the dictionary raises an error that the Catch absorbs, so the remaining rows are left
    ''' unchanged.
    ''' </summary>
    Public Sub UpdateLayersSettings(ByVal id As Integer, globalLayers As Dictionary(Of String, GlobalStructures.GlobalLayers))
        ' Set the layers spc definition
        Dim j As Short
        Dim db As DAO.Database
        Dim ws As DAO.Workspace
        Dim rs As DAO.Recordset

        Try

            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".prj")
            rs = db.OpenRecordset("select  * from Layers where Id=" & id.ToString & " Order by Index ", , DAO.RecordsetTypeEnum.dbOpenDynaset)
            For j = 0 To globalLayers.Count - 1
                ' Rows whose matching entry has an empty Name are skipped, but the cursor still
                ' advances.
                If globalLayers(rs.Fields("Name").Value).Name <> "" Then
                    rs.Edit()
                    rs.Fields("DxfName").Value = globalLayers(rs.Fields("Name").Value).DxfName
                    rs.Fields("Exist").Value = globalLayers(rs.Fields("Name").Value).Exist
                    rs.Fields("Scale").Value = globalLayers(rs.Fields("Name").Value).Scale
                    rs.Update()
                End If
                rs.MoveNext()
            Next

            db.Close()
            ws.Close()
            db = Nothing
            ws = Nothing
        Catch ex As Exception
            If Not db Is Nothing Then db.Close()
            If Not ws Is Nothing Then ws.Close()
            db = Nothing
            ws = Nothing
        End Try

    End Sub

End Module

''' <summary>
''' Keeps the Layers table of a project database (the project path plus ".prj") in step with
''' parallel arrays owned by the caller, all indexed from 1. GetLayers must run first, because it
''' stores the project path and the name array that SetLayers, GetLayer and UpdateLayers use later,
''' and it calls AddToPRJDB to add missing schema before it reads anything. Each of these methods
''' opens its own DAO workspace and database, matches Layers rows to array entries by Layers_Name,
''' and closes both on success and in its error handler. FillNames builds a fixed table of display
''' and database names, and GetLayerIndex searches that table.
''' </summary>
Friend Class AlreVan_Layers
	
    ''' <summary>
    ''' Pairs a layer's display text (NameTXT) with the name used for it in the layer name arrays
    ''' (NameDB); GetLayerIndex searches for these pairs.
    ''' </summary>
    Private Structure OldLayersName
        Dim NameTXT As String
        Dim NameDB As String
    End Structure
	''' <summary>
	''' Holds 58 entries, indexes 0 to 57, which is exactly the range FillNames fills and
	''' GetLayerIndex loops over.
	''' </summary>
	Dim LNames(57) As OldLayersName
	
	''' <summary>
	''' Holds the project path without its extension; every method appends ".prj" to it when it
	''' opens the database, so GetLayers has to set it first.
	''' </summary>
	Dim project As String
    ' Layer names in array order, set by GetLayers.
    Dim LayerNames() As String
    ''' <summary>
    ''' Upgrades an older project database in place, and every check makes it safe to call on each
    ''' open. If Layers has fewer than six fields, the ACAD_Styles text column is appended, which
    ''' GetLayers and UpdateLayers then read and write. The AddHeights and CoordSystem tables are
    ''' created only when FindAnyDbTable reports them absent.
    ''' </summary>
    Sub AddToPRJDB(ByRef db As DAO.Database)
        On Error GoTo ErrHandler
        Dim tdfDynamicZmaps As Object
        Dim fld5, fld1, fld2, fld3, fld4, fld6 As DAO.Field
        Dim ErrMsg As String
        Dim tdx As DAO.TableDef

        If db.TableDefs("Layers").Fields.Count < 6 Then
            tdx = db.TableDefs("Layers")
            tdx.Fields.Append(tdx.CreateField("ACAD_Styles", DAO.DataTypeEnum.dbText))
            tdx = Nothing
        End If
        If Not FindAnyDbTable(db, "AddHeights", "") Then
            tdfDynamicZmaps = db.CreateTableDef("AddHeights")
            fld1 = tdfDynamicZmaps.CreateField("Id", DAO.DataTypeEnum.dbInteger, 4)
            fld2 = tdfDynamicZmaps.CreateField("xstart", DAO.DataTypeEnum.dbText, 20)
            fld3 = tdfDynamicZmaps.CreateField("ystart", DAO.DataTypeEnum.dbText, 20)
            fld4 = tdfDynamicZmaps.CreateField("xend", DAO.DataTypeEnum.dbText, 20)
            fld5 = tdfDynamicZmaps.CreateField("yend", DAO.DataTypeEnum.dbText, 20)
            fld6 = tdfDynamicZmaps.CreateField("model", DAO.DataTypeEnum.dbInteger, 4)


            ' Fields are made optional, and text fields accept empty strings, so that rows can be
            ' inserted with only some columns filled.
            fld1.Required = False
            fld2.Required = False
            fld3.Required = False
            fld4.Required = False
            fld5.Required = False
            fld6.Required = False

            fld2.AllowZeroLength = True
            fld3.AllowZeroLength = True
            fld4.AllowZeroLength = True
            fld5.AllowZeroLength = True
            ' DAO needs every field appended to the TableDef before the TableDef itself is
            ' appended to the database, so this order must stay.
            tdfDynamicZmaps.Fields.Append(fld1)
            tdfDynamicZmaps.Fields.Append(fld2)
            tdfDynamicZmaps.Fields.Append(fld3)
            tdfDynamicZmaps.Fields.Append(fld4)
            tdfDynamicZmaps.Fields.Append(fld5)
            tdfDynamicZmaps.Fields.Append(fld6)
            db.TableDefs.Append(tdfDynamicZmaps)
        End If
        If Not FindAnyDbTable(db, "CoordSystem", "") Then
            tdfDynamicZmaps = db.CreateTableDef("CoordSystem")
            fld1 = tdfDynamicZmaps.CreateField("Sysname", DAO.DataTypeEnum.dbText, 20)
            fld2 = tdfDynamicZmaps.CreateField("DX", DAO.DataTypeEnum.dbText, 20)
            fld3 = tdfDynamicZmaps.CreateField("DY", DAO.DataTypeEnum.dbText, 20)
            fld4 = tdfDynamicZmaps.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)

            fld1.Required = False
            fld2.Required = False
            fld3.Required = False
            fld4.Required = False


            fld1.AllowZeroLength = True
            fld2.AllowZeroLength = True
            fld3.AllowZeroLength = True
            tdfDynamicZmaps.Fields.Append(fld1)
            tdfDynamicZmaps.Fields.Append(fld2)
            tdfDynamicZmaps.Fields.Append(fld3)
            tdfDynamicZmaps.Fields.Append(fld4)

            db.TableDefs.Append(tdfDynamicZmaps)
        End If
        Exit Sub

ErrHandler: 'User defined error handler
        Err.Raise(6, ErrMsg) 'Raise an error
    End Sub
    ''' <summary>
    ''' Fills the caller's arrays from the Layers table, using the same index i across all of them.
    ''' When FlagNew is set, the stored rows are copied directly in Layers_Index order. Otherwise,
    ''' the stored rows are merged by name into the existing prototype list. Callers must size each
    ''' array to at least the larger of the row count and PrototypeLayersNum, plus one, because slot
    ''' 0 is never used.
    ''' </summary>
    Sub GetLayers(ByVal project_str As String, ByRef cls_layersnames() As String, ByRef cls_Layersscale() As Short, ByRef cls_Layerson() As Short, ByRef cls_styles() As String, ByRef Layers_Coll As Collection, ByRef PrototypeLayersNum As Short, ByRef LayersNum As Short, ByRef dxflist As System.Windows.Forms.ListBox, ByRef RoadsLayer As Short, ByRef cls_AlreVan_Layersnames() As String, ByVal FlagNew As Boolean)
        On Error GoTo ErrHandler
        Dim db As DAO.Database
        Dim rs As DAO.Recordset
        Dim i, j As Short
        Dim Index1, Index2 As Short
        Dim OldLayersScale() As Short
        Dim OldLayerson() As Short
        Dim OldLayersName() As String
        Dim OldLayersDxfName() As String
        Dim OldLayersStyles() As String
        Dim ws As DAO.Workspace
        Dim name As String
        Dim ErrMsg As String
        Dim cancel As Object
        Dim Flag As Boolean
        Dim TriesCnt As Short

        ' Records whether ROADS.db was unset on entry; OpenDb is called at the end only when it
        ' was already set.
        If ROADS.db Is Nothing Then
            Flag = True
        End If
        cancel = False
        project = project_str
        ' Arrays are reference types, so LayerNames now points to the caller's own array, and the
        ' writes on the FlagNew path are visible through it as well.
        LayerNames = cls_AlreVan_Layersnames
        FillNames()
' Error 3343 resumes here, so everything below this label, including opening the database, runs
' again on a retry.
L0:
        If FlagNew Then
            ws = ROADS.DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".prj") ' oPEN THE DATABASE
            AddToPRJDB(db)
            rs = db.OpenRecordset("select * from Layers order by Layers_Index")
            ' DAO RecordCount covers every row only after MoveLast, so the recordset is moved to
            ' the end before the count is read. If the count is zero, LayersNum keeps the value it
            ' was passed in with.
            rs.MoveLast()
            rs.MoveFirst()
            If rs.RecordCount <> 0 Then
                LayersNum = rs.RecordCount
            End If
            ' The count is taken once, at the start of the loop, so removing item 1 that many
            ' times empties the collection.
            For i = 1 To Layers_Coll.Count
                Layers_Coll.Remove(1)
            Next
            rs.MoveFirst()
            dxflist.Items.Clear()
            For i = 1 To LayersNum
                cls_Layersscale(i) = rs.Fields("Layers_Scale").Value
                cls_Layerson(i) = rs.Fields("Layers_Exist").Value
                name = rs.Fields("Layers_Name").Value
                ' The collection maps each layer name to its position. A repeated Layers_Name
                ' raises an error, which goes to the handler.
                Layers_Coll.Add(i, rs.Fields("Layers_Name").Value)
                cls_AlreVan_Layersnames(i) = rs.Fields("Layers_Name").Value
                ' Null styles and Null export names leave the array slot as it was. A row with no
                ' export name is also left out of dxflist, so list positions can differ from array
                ' indexes.
                If Not IsDBNull(rs.Fields("ACAD_Styles").Value) Then cls_styles(i) = rs.Fields("ACAD_Styles").Value

                If Not IsDBNull(rs.Fields("Layers_Dxf_Name").Value) Then
                    cls_layersnames(i) = rs.Fields("Layers_Dxf_Name").Value
                    dxflist.Items.Add(rs.Fields("Layers_Dxf_Name").Value)
                End If
                rs.MoveNext()
            Next i
            ' On the FlagNew path the stored rows become the prototype list.
            PrototypeLayersNum = LayersNum
        Else
            ws = ROADS.DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".prj") ' oPEN THE DATABASE
            AddToPRJDB(db)
            rs = db.OpenRecordset("select * from Layers order by Layers_Index")
            rs.MoveLast()
            rs.MoveFirst()
            If rs.RecordCount <> 0 Then
                LayersNum = rs.RecordCount
            End If
            ' ReDim discards earlier contents, so the Old arrays hold only this call's rows,
            ' indexed 1 to LayersNum.
            ReDim OldLayersScale(LayersNum)
            ReDim OldLayerson(LayersNum)
            ReDim OldLayersName(LayersNum)
            ReDim OldLayersDxfName(LayersNum)
            ReDim OldLayersStyles(LayersNum)
            rs.MoveFirst()
            For i = 1 To LayersNum
                OldLayersScale(i) = rs.Fields("Layers_Scale").Value
                OldLayerson(i) = rs.Fields("Layers_Exist").Value
                OldLayersName(i) = rs.Fields("Layers_Name").Value
                If Not IsDBNull(rs.Fields("ACAD_Styles").Value) Then OldLayersStyles(i) = rs.Fields("ACAD_Styles").Value

                If Not IsDBNull(rs.Fields("Layers_Dxf_Name").Value) Then
                    OldLayersDxfName(i) = rs.Fields("Layers_Dxf_Name").Value
                End If
                rs.MoveNext()
            Next i
            ' Merges the stored rows into the prototype list. Indexes beyond the stored row count
            ' get defaults: scale 10, off, the prototype name as the export name, and no style.
            ' Lower indexes look for a stored row with the same name, in any position. For
            ' example, with 60 prototype layers and 58 stored rows, entries 59 and 60 get
            ' defaults. An entry up to 58 whose name matches no stored row keeps its earlier array
            ' values.
            For i = 1 To PrototypeLayersNum
                If i > LayersNum Then
                    cls_Layersscale(i) = 10
                    cls_Layerson(i) = 0
                    cls_layersnames(i) = cls_AlreVan_Layersnames(i)
                    cls_styles(i) = ""
                Else
                    For j = 1 To LayersNum
                        If cls_AlreVan_Layersnames(i) = OldLayersName(j) Then
                            cls_Layersscale(i) = OldLayersScale(j)
                            cls_Layerson(i) = OldLayerson(j)
                            cls_layersnames(i) = OldLayersDxfName(j)
                            cls_styles(i) = OldLayersStyles(j)
                            Exit For
                        End If
                    Next
                End If
            Next
            ' After the merge, the prototype list sets the layer count, and SetLayers and
            ' UpdateLayers loop over this count.
            LayersNum = PrototypeLayersNum
        End If
        ' These lookups run after either branch, so they see the final name arrays.
        RoadsLayer = LayersName("Centerline1")
        pipes.SewageLayoutlayer = LayersName("Sewage_layout")
        pipes.DrainageLayoutlayer = LayersName("Drainage_layout")
        pipes.WaterLayoutlayer = LayersName("Water_layout")

12:
        db.Close()
        ws.Close()
        db = Nothing
        ws = Nothing
        ' The database is reopened only when ROADS.db was already set on entry.
        If Not Flag Then Call OpenDb()
        Exit Sub

ErrHandler: 'User defined error handler
        ' Error 3343 clears the error and starts again from L0. TriesCnt begins at 0, so the first
        ' four occurrences retry, and the fifth closes the database and raises error 6.
        If Err.Number = 3343 Then
            TriesCnt = TriesCnt + 1
            If TriesCnt < 5 Then
                Err.Clear()
                Resume L0
            End If
        End If
        If db Is Nothing = False Then
            db.Close()
        End If
        If ws Is Nothing = False Then
            ws.Close()
        End If
        db = Nothing
        ws = Nothing
        Err.Raise(6, ErrMsg) 'Raise an error
    End Sub

    ''' <summary>
    ''' Writes scale and visibility back to the Layers table for every row whose name matches an
    ''' entry in the array remembered by GetLayers. Rows with no matching name stay unchanged.
    ''' </summary>
    Sub SetLayers(ByRef cls_Layersscale() As Short, ByRef cls_Layerson() As Short)
        On Error GoTo ErrHandler
        Dim db As DAO.Database
        Dim rs As DAO.Recordset
        Dim i As Object
        Dim ws As DAO.Workspace

        ws = ROADS.DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".prj") ' oPEN THE DATABASE
        ' Each record receives the element whose name, in the array passed to GetLayers, matches
        ' its Layers_Name.
        rs = db.OpenRecordset("Layers", DAO.RecordsetTypeEnum.dbOpenTable)
        ' The loop matches on names, so the physical row order of the table-type recordset does
        ' not matter. The inner loop runs to the LayersNum current at call time, so the arrays
        ' must reach that index.
        Do While Not rs.EOF
            For i = 1 To LayersNum
                If rs.Fields("Layers_Name").Value = LayerNames(i) Then
                    rs.Edit()
                    rs.Fields("Layers_Exist").Value = cls_Layerson(i)
                    rs.Fields("Layers_Scale").Value = cls_Layersscale(i)
                    rs.Update()
                    Exit For
                End If
            Next i
            rs.MoveNext()
        Loop
        db.Close()
        ws.Close()
        db = Nothing
        ws = Nothing
        Exit Sub

' Errors are raised again as error 6 after the database is closed.
ErrHandler: 'User defined error handler
        If db Is Nothing = False Then
            db.Close()
            ws.Close()
            db = Nothing
            ws = Nothing
        End If
        Err.Raise(6) 'Raise an error
    End Sub
    ''' <summary>
    ''' Fills all 58 display and database name pairs. GetLayers calls it on every run, before any
    ''' lookup.
    ''' </summary>
    Private Sub FillNames()
        LNames(0).NameTXT = "Frame Crosses" : LNames(0).NameDB = "Framecrosses"
        LNames(1).NameTXT = "coordinates Frame" : LNames(1).NameDB = "Frame"
        LNames(2).NameTXT = "Topo. points Names" : LNames(2).NameDB = "Tpointsnames"
        LNames(3).NameTXT = "Topo. points ele." : LNames(3).NameDB = "Tpointsele"
        LNames(4).NameTXT = "Topo. points symbols" : LNames(4).NameDB = "Tpointsele"
        LNames(5).NameTXT = "Topography contours0" : LNames(5).NameDB = "Tcontours0"
        LNames(6).NameTXT = "Topography contours1" : LNames(6).NameDB = "Tcontours1"
        LNames(7).NameTXT = "Topography Contours2" : LNames(7).NameDB = "Tcontours2"
        LNames(8).NameTXT = "Topography contours3" : LNames(8).NameDB = "Tcontours3"
        LNames(9).NameTXT = "Topography contours4" : LNames(9).NameDB = "Tcontours4"
        LNames(10).NameTXT = "Topography Triangles" : LNames(10).NameDB = "Ttriangles"
        LNames(11).NameTXT = "Topography planes" : LNames(11).NameDB = "Tplanes"
        LNames(12).NameTXT = "Topo.planes Data" : LNames(12).NameDB = "Topodata"
        LNames(13).NameTXT = "Topography Border" : LNames(13).NameDB = "Tborders"
        LNames(14).NameTXT = "Designed points names" : LNames(14).NameDB = "Dpointsnames"
        LNames(15).NameTXT = "Designed points ele." : LNames(15).NameDB = "Dpointsele"
        LNames(16).NameTXT = "Designed points symbols" : LNames(16).NameDB = "Dpointssymbols"
        LNames(17).NameTXT = "Designed planes" : LNames(17).NameDB = "Dplanes"
        LNames(18).NameTXT = "Designed planes data" : LNames(18).NameDB = "Dpdata"
        LNames(19).NameTXT = "Designed contours0" : LNames(19).NameDB = "Dcontours0"
        LNames(20).NameTXT = "Designed contours1" : LNames(20).NameDB = "Dcontours1"
        LNames(21).NameTXT = "Designed Contours2" : LNames(21).NameDB = "Dcontours2"
        LNames(22).NameTXT = "Designed contours3" : LNames(22).NameDB = "Dcontours3"
        LNames(23).NameTXT = "Designed contours4" : LNames(23).NameDB = "Dcontours4"
        LNames(24).NameTXT = "Designed Triangles" : LNames(24).NameDB = "Dtriangles"
        LNames(25).NameTXT = "Designed Border" : LNames(25).NameDB = "Dborders"
        LNames(26).NameTXT = "general earthworks" : LNames(26).NameDB = "genEW"
        LNames(27).NameTXT = "General earthworks data" : LNames(27).NameDB = "genEWdata"
        LNames(28).NameTXT = "earthworks table" : LNames(28).NameDB = "Ewtable"
        LNames(29).NameTXT = "planes earthworks" : LNames(29).NameDB = "PlanesEW"
        LNames(30).NameTXT = "earthworks Grid" : LNames(30).NameDB = "Ewgrid"
        LNames(31).NameTXT = "earthworks contours0" : LNames(31).NameDB = "EWcontours0"
        LNames(32).NameTXT = "earthworks Contours" : LNames(32).NameDB = "Ewcontours"
        LNames(33).NameTXT = "earthworks contoursH" : LNames(33).NameDB = "EWcontoursH"
        LNames(34).NameTXT = "Triangles earthworks" : LNames(34).NameDB = "TriEW"
        LNames(35).NameTXT = "tri. earthworks Data" : LNames(35).NameDB = "TriEWDdata"
        LNames(36).NameTXT = "tri. earthworks table" : LNames(36).NameDB = "TriEWtable"
        LNames(37).NameTXT = "Earthworks grid Topo" : LNames(37).NameDB = "EwgriddataTopo"
        LNames(38).NameTXT = "Earthworks grid volumes" : LNames(38).NameDB = "EwgridVolumes"
        LNames(39).NameTXT = "Roads coordinates list" : LNames(39).NameDB = "Roadscoordinates"
        LNames(40).NameTXT = "Roads geometry" : LNames(40).NameDB = "RoadsGeometry"
        LNames(41).NameTXT = "Earthworks grid table" : LNames(41).NameDB = "Ewgridtable"
        LNames(42).NameTXT = "Earthworks grid Design" : LNames(42).NameDB = "EwgriddataDesign"
        LNames(43).NameTXT = "Earthworks grid Positive" : LNames(43).NameDB = "EwgriddataPositive"
        LNames(44).NameTXT = "Earthworks grid Negative" : LNames(44).NameDB = "EwgriddataNegative"
        LNames(45).NameTXT = "center line" : LNames(45).NameDB = "Centerline1"
        LNames(46).NameTXT = "Center line data" : LNames(46).NameDB = "CLdata1"
        LNames(47).NameTXT = "pipes Layout" : LNames(47).NameDB = "PipesLayout"
        LNames(48).NameTXT = "pipes Manholes" : LNames(48).NameDB = "Pipesmanholes"
        LNames(49).NameTXT = "pipes Data" : LNames(49).NameDB = "Pipesdata"
        LNames(50).NameTXT = "pipes man - Names" : LNames(50).NameDB = "pipes -man - Names"
        LNames(51).NameTXT = "pipes man - il" : LNames(51).NameDB = "pipes -man - il"
        LNames(52).NameTXT = "PipesIP" : LNames(52).NameDB = "PipesIP"
        LNames(53).NameTXT = "ManholesTable" : LNames(53).NameDB = "ManholesTable"
        LNames(54).NameTXT = "Pipes_distances" : LNames(54).NameDB = "Pipes_distances"
        LNames(55).NameTXT = "Gen.Earthworks Positive" : LNames(55).NameDB = "genEWdataPositive"
        LNames(56).NameTXT = "Gen.Earthworks Negative" : LNames(56).NameDB = "genEWdataNegative"
        LNames(57).NameTXT = "Topography breaklines" : LNames(57).NameDB = "Tbreaklines"
    End Sub
    ''' <summary>
    ''' Performs a two-step lookup. First it finds the display name in LNames, ignoring case and
    ''' outer spaces. Then it finds that entry's database name inside cls_layersnames and returns
    ''' that array position. For example, "Center Line" matches entry 45, whose database name is
    ''' "Centerline1", so Index becomes the slot of cls_layersnames that holds "Centerline1".
    ''' </summary>
    Private Sub GetLayerIndex(ByVal Name As String, ByRef cls_layersnames() As String, ByRef Index As Short)
        Dim j As Short
        For j = 0 To 57
            If LCase$(Trim(LNames(j).NameTXT)) = LCase$(Trim(Name)) Then
                Index = j
                Exit For
            End If
        Next j
        ' If no display name matched, Index keeps its incoming value, and a value of 0 stops the
        ' lookup here.
        If Index = 0 Then Exit Sub
        ' cls_layersnames must have slots 0 to 57. If the second search finds nothing, Index keeps
        ' the LNames position from the first search.
        For j = 0 To 57
            If LCase$(Trim(cls_layersnames(j))) = LCase$(Trim(LNames(Index).NameDB)) Then
                Index = j
                Exit For
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Returns the export name (Layers_Dxf_Name) stored for a layer name. If no row matches,
    ''' nothing is assigned, and the function returns its default, Nothing.
    ''' </summary>
    Function GetLayer(ByRef CivilNameLayer As String) As String
        On Error GoTo ErrHandler
        Dim rs As DAO.Recordset
        Dim ws As DAO.Workspace
        Dim db As DAO.Database
        Dim qd As DAO.QueryDef

        ws = ROADS.DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".prj") ' oPEN THE DATABASE
        ' The layer name is passed as a query parameter instead of being joined into the SQL text,
        ' so names with quotes or other special characters still match exactly.
        qd = db.CreateQueryDef("", "PARAMETERS pLayerName Text ( 255 ); select * from Layers where Layers_Name = pLayerName")
        ' Appending an empty string turns a Nothing argument into an empty name, so the parameter
        ' is never left unset.
        qd.Parameters("pLayerName").Value = CivilNameLayer & ""
        rs = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' For a dynaset, a nonzero RecordCount right after opening means at least one row matched.
        ' The first matching row supplies the result.
        If rs.RecordCount <> 0 Then
            GetLayer = rs.Fields("Layers_Dxf_Name").Value
        End If
        db.Close()
        ws.Close()
        db = Nothing
        ws = Nothing
        Exit Function

' The handler closes the database, and any error, including a Null export name, returns Nothing.
ErrHandler: 'User defined error handler
        If db Is Nothing = False Then db.Close()
        If ws Is Nothing = False Then ws.Close()
        db = Nothing
        ws = Nothing
    End Function

    ''' <summary>
    ''' Writes export names and styles back to every Layers row whose Layers_Name appears in
    ''' cls_AlreVan_Layersnames, up to LayersNum.
    ''' </summary>
    Sub UpdateLayers(ByRef cls_layersnames() As String, ByRef cls_AlreVan_Layersnames() As String, ByRef cls_styles() As String)
        On Error GoTo ErrHandler
        Dim rs As DAO.Recordset
        Dim ws As DAO.Workspace
        Dim db As DAO.Database
        Dim i As Object

        ws = ROADS.DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".prj") ' oPEN THE DATABASE
        rs = db.OpenRecordset("select * from Layers", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Each row is updated from the array entry whose name matches it; a row with no
        ' matching entry is left as it is.
        Do While Not rs.EOF
            For i = 1 To LayersNum
                If rs.Fields("Layers_Name").Value = cls_AlreVan_Layersnames(i) Then
                    rs.Edit()
                    rs.Fields("Layers_Dxf_Name").Value = cls_layersnames(i)
                    ' An empty style leaves the stored ACAD_Styles value unchanged. The export
                    ' name, by contrast, is written on every match.
                    If cls_styles(i) <> "" Then rs.Fields("ACAD_Styles").Value = cls_styles(i)
                    rs.Update()
                    Exit For
                End If
            Next
            rs.MoveNext()
        Loop
        db.Close()
        ws.Close()
        db = Nothing
        ws = Nothing
        Exit Sub
' The handler closes the database and workspace, then raises error 6 to the caller.
ErrHandler: 'User defined error handler
        db.Close()
        ws.Close()
        db = Nothing
        ws = Nothing
        Err.Raise(6) 'Raise an error
    End Sub
End Class

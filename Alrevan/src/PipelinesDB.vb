' Creates, upgrades, opens and closes the DAO pipeline file stored at MODULE11.project & ".pip",
' and reads or writes per-pipe settings in its pipes_list table. OpenpipesDB builds the file
' through Createpipesdb when it is missing. It then shares one open handle by counting users in
' pipes.cntDbOpen, which Closepipesdb lowers, closing the file at zero. Check_pipesDB brings an
' older or freshly created file up to the full layout by appending whatever tables and fields its
' field-count or name tests find absent, and then sets pipes.PipesDbChecked. The pipes_list
' columns PipeNamePrefix, NameFirstSt, DistBetweenStations and StDispayInterval are added only by
' Check_pipesDB, so the prefix property and the two station methods need it to have run on the
' file; they query pipes.pipesdb by pipe name and touch only the first matching row.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports DAO
Module PipelinesDB

    ''' <summary>
    ''' Builds a new pipeline file at dbname and leaves it open in pipesdb. Any error jumps to
    ''' Err_Handler and is cleared, so creation stops at the failing step and returns False, and tables
    ''' appended before it remain in the file. CreateDatabase raises an error when the file already
    ''' exists.
    ''' </summary>
    Function Createpipesdb(ByRef pipesdb As DAO.Database, ByRef dbname As String) As Object
        ' The result is True or False boxed in Object, so OpenpipesDB wraps it in CBool. Each
        ' TableDef below exists only in memory until TableDefs.Append, and each gets its fields
        ' first, since DAO will not append a table definition that has no fields.
        Dim TBD1, TBD2, tbd3, tbd4, tbd5, TBD6, TBD7, tbd8, tbd9, tbd10, tbd11, tbd12 As DAO.TableDef

        Dim TBD13, TBD14, tbd15, tbd16, tbd17, tbd18 As DAO.TableDef
        Dim TBD19, TBD20, tbd21, TBD22, TBD23 As DAO.TableDef
        Dim fld As DAO.Field
        Dim rset As DAO.Recordset
        Dim RS As DAO.Recordset
        On Error GoTo Err_Handler
        Dim wrk As DAO.Workspace

        ' Workspace 0 of the shared engine object in ROADS is used here and in OpenpipesDB, so
        ' creating and later opening the file go through the same workspace.
        wrk = ROADS.DAODBEngine_definst.Workspaces(0)


        ' CreateDatabase fails on an existing file, and OpenpipesDB calls this only after Dir
        ' finds no file at that path.
        pipesdb = wrk.CreateDatabase(dbname, ";LANGID=0x0409;CP=1252;COUNTRY=0", DAO.DatabaseTypeEnum.dbVersion30)

        ' All twenty-three definitions are created up front and filled below. Which tables a
        ' mid-way failure leaves in the file depends on the order of the Append calls, not on the
        ' order of these lines.
        TBD1 = pipesdb.CreateTableDef("pipes_list")
        TBD2 = pipesdb.CreateTableDef("pipes_types")
        tbd3 = pipesdb.CreateTableDef("manholes")
        tbd4 = pipesdb.CreateTableDef("crossings")
        tbd5 = pipesdb.CreateTableDef("existing_ground")
        TBD6 = pipesdb.CreateTableDef("design")
        TBD7 = pipesdb.CreateTableDef("sewage_depths")
        tbd8 = pipesdb.CreateTableDef("drainage_depths")
        tbd9 = pipesdb.CreateTableDef("designed_ground")
        tbd10 = pipesdb.CreateTableDef("sizes_round")
        tbd11 = pipesdb.CreateTableDef("sizes_square")
        tbd12 = pipesdb.CreateTableDef("cables")

        TBD13 = pipesdb.CreateTableDef("cables_center")
        TBD14 = pipesdb.CreateTableDef("type_list")
        tbd15 = pipesdb.CreateTableDef("cross_type")
        tbd16 = pipesdb.CreateTableDef("materials")
        tbd17 = pipesdb.CreateTableDef("devices")
        tbd18 = pipesdb.CreateTableDef("commercial")

        TBD19 = pipesdb.CreateTableDef("typeValve")
        TBD23 = pipesdb.CreateTableDef("AutoDesignStations")

        TBD20 = pipesdb.CreateTableDef("Sleeves")
        tbd21 = pipesdb.CreateTableDef("DesignGridCaptions")
        'Units
        TBD22 = pipesdb.CreateTableDef("Units")


        'pipes_list
        With TBD1
            ' pipes_id here is a plain Long that the code sets itself (row 1 is seeded below),
            ' unlike the auto-increment manholes_id.
            fld = .CreateField("pipes_id", DAO.DataTypeEnum.dbLong)
            .Fields.Append(fld)
            .Fields.Append(.CreateField("pipes_name", DAO.DataTypeEnum.dbText, 20))
        End With

        'pipes_types
        With TBD2
            ' The table gets nine fields. Check_pipesDB treats a pipes_types table with fewer than
            ' nine as an older layout and tops it up.
            .Fields.Append(.CreateField("pipes_type", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("midot", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("cover", DAO.DataTypeEnum.dbText, 10))

            .Fields.Append(.CreateField("keep_slopes", DAO.DataTypeEnum.dbBoolean))
            .Fields.Append(.CreateField("pipe_cover", DAO.DataTypeEnum.dbText, 10))
            .Fields.Append(.CreateField("auto drops", DAO.DataTypeEnum.dbBoolean))

            .Fields.Append(.CreateField("slope_calculation", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("pipes_devision", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("external_drop", DAO.DataTypeEnum.dbSingle))
        End With

        'Manholes
        With tbd3
            ' The auto-increment attribute is set while the field is still unappended, as DAO
            ' requires. The field is appended second, after pipes_id, so the column order follows
            ' the Append calls rather than the order of creation.
            fld = .CreateField("manholes_id", DAO.DataTypeEnum.dbLong)
            fld.Attributes = DAO.FieldAttributeEnum.dbAutoIncrField
            Dim Ilftfld As DAO.Field
            Ilftfld = .CreateField("il_lt", DAO.DataTypeEnum.dbText, 20)
            ' Only il_lt, il_rt and size accept a zero-length string here. The other text fields
            ' created in this module leave AllowZeroLength unset, so writing "" to them fails,
            ' which is why the PipeNamePrefix setter stores a single space instead.
            Ilftfld.AllowZeroLength = True
            Dim Ilrtfld As DAO.Field
            Ilrtfld = .CreateField("il_rt", DAO.DataTypeEnum.dbText, 20)
            Ilrtfld.AllowZeroLength = True

            Dim SizeFild As DAO.Field
            SizeFild = .CreateField("size", DAO.DataTypeEnum.dbText, 20)
            SizeFild.AllowZeroLength = True

            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(fld)
            .Fields.Append(.CreateField("manholes_name", DAO.DataTypeEnum.dbText, 20))

            .Fields.Append(.CreateField("manholes_x", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("manholes_y", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("manholes_st", DAO.DataTypeEnum.dbDouble))

            .Fields.Append(.CreateField("manholes_ele", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(Ilftfld)
            .Fields.Append(Ilrtfld)

            .Fields.Append(.CreateField("slope", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(SizeFild)

            .Fields.Append(.CreateField("pop", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("height", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("ip", DAO.DataTypeEnum.dbBoolean))

            .Fields.Append(.CreateField("manholes_coor", DAO.DataTypeEnum.dbText, 10))
            .Fields.Append(.CreateField("ground", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("shape", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("il2", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("Type", DAO.DataTypeEnum.dbText, 60))
            .Fields.Append(.CreateField("Discharge", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("manholes_material", DAO.DataTypeEnum.dbText, 30))
            .Fields.Append(.CreateField("azimut", DAO.DataTypeEnum.dbText, 30))
            ' The manholes table ends with 24 fields, the number Check_pipesDB compares with its
            ' 21, 25 and 26 thresholds. With 24 it skips the first block and runs the last two.
            .Fields.Append(.CreateField("angleRotate", DAO.DataTypeEnum.dbText, 30))
        End With
        'crossings
        With tbd4
            ' The crossings table gets eleven fields. Check_pipesDB therefore takes its Else
            ' branch (i is not below 7) and then the i < 14 block.
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("station", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("i_l", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("ground", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("cross_min", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("dh", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("layerName", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("entityName", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("Entity", DAO.DataTypeEnum.dbText))
        End With

        'existing_ground
        With tbd5
            ' These three fields leave existing_ground below Check_pipesDB's four-field threshold,
            ' so indexput is added there. designed_ground below is treated the same way.
            .Fields.Append(.CreateField("ground_station", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("ground_elevation", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
        End With


        'design
        With TBD6
            ' The design table gets 15 fields, above Check_pipesDB's 6, 7 and 14 thresholds, so no
            ' design fields are added to a file made here.
            .Fields.Append(.CreateField("station", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("elevation", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("dh", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("slope", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("diam", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("matName", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("wallThick", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("devName", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("flowRate", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("Valve1", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("Valve2", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("size", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("cosize", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("compdevice", DAO.DataTypeEnum.dbText))

        End With

        'sewage_depth
        With TBD7
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
        End With
        'drainage_depth
        With tbd8
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
        End With
        'design_ground
        With tbd9
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("station", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("elevation", DAO.DataTypeEnum.dbSingle))
        End With
        'sizes round
        With tbd10
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("size", DAO.DataTypeEnum.dbText, 20))

        End With
        'sizes square
        With tbd11
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("size", DAO.DataTypeEnum.dbText, 20))
        End With
        'cables
        With tbd12
            ' The cables table gets sixteen fields, above Check_pipesDB's "<= 13" test.
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("manholes_coor", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("manholes", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("station", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("distance", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("number", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("manholes_x", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("manholes_y", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("elevation", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("ground", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("height", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("length", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("width", DAO.DataTypeEnum.dbSingle))
        End With


        'Center Pline of cables 
        With TBD13
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("ip", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("radius", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("center_x", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("center_y", DAO.DataTypeEnum.dbDouble))
        End With
        'type_list
        With TBD14
            .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("length", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("width", DAO.DataTypeEnum.dbDouble))
        End With
        'cross_type
        With tbd15
            ' This cross_type already includes cross_min. The version Check_pipesDB creates lacks
            ' it and gets it from a later check.
            .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("description", DAO.DataTypeEnum.dbText, 60))
            .Fields.Append(.CreateField("cross_min", DAO.DataTypeEnum.dbSingle))
        End With


        'materials
        With tbd16
            ' The materials table gets four fields, so Check_pipesDB adds pipe_type to it.
            .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("matName", DAO.DataTypeEnum.dbText, 30))
            .Fields.Append(.CreateField("friction", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("eFactor", DAO.DataTypeEnum.dbDouble))
        End With
        'devices
        With tbd17
            ' The devices table gets four fields here, and commercial below gets seven, both above
            ' Check_pipesDB's top-up thresholds.
            .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("devName", DAO.DataTypeEnum.dbText, 40))
            .Fields.Append(.CreateField("inletV", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("outletV", DAO.DataTypeEnum.dbText, 20))
        End With

        'commercial
        With tbd18
            .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("calOrifSize", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("cType", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("recVavA", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("recVavB", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("recVavAfile", DAO.DataTypeEnum.dbText, 255))
            .Fields.Append(.CreateField("recVavBfile", DAO.DataTypeEnum.dbText, 255))

        End With

        'TypeValve
        With TBD19
            .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("TypeN", DAO.DataTypeEnum.dbText, 20))
            .Fields.Append(.CreateField("block", DAO.DataTypeEnum.dbText, 255))

        End With

        'Auto Design Stations
        With TBD23
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("Fromst", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("Tost", DAO.DataTypeEnum.dbDouble))
            .Fields.Append(.CreateField("Slope", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
        End With

        'Table for sleeves

        With TBD20
            .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
            .Fields.Append(.CreateField("fromStation", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("toStation", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("wallthickness", DAO.DataTypeEnum.dbSingle))
            .Fields.Append(.CreateField("material", DAO.DataTypeEnum.dbText))
            ' Sleeves, DesignGridCaptions and Units are appended inside their With blocks, before
            ' the other twenty. If appending pipes_list fails, these three are already in the
            ' file.
            pipesdb.TableDefs.Append(TBD20)
        End With


        'Added to save in pipesDB to save user defined captions if changed 09/07/2012
        With tbd21
            .Fields.Append(.CreateField("index", DAO.DataTypeEnum.dbInteger))
            .Fields.Append(.CreateField("englishCaption", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("userCaption", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("userHebrewCaption", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("isVisible", DAO.DataTypeEnum.dbBoolean))
            pipesdb.TableDefs.Append(tbd21)
        End With

        'Units
        With TBD22
            .Fields.Append(.CreateField("index", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("pipelinesType", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("unitType", DAO.DataTypeEnum.dbText))
            .Fields.Append(.CreateField("unit", DAO.DataTypeEnum.dbText))
            pipesdb.TableDefs.Append(TBD22)
        End With

        'pipes db Tables defs
        pipesdb.TableDefs.Append(TBD1)
        pipesdb.TableDefs.Append(TBD2)
        pipesdb.TableDefs.Append(tbd3)
        pipesdb.TableDefs.Append(tbd4)
        pipesdb.TableDefs.Append(tbd5)
        pipesdb.TableDefs.Append(TBD6)
        pipesdb.TableDefs.Append(TBD7)
        pipesdb.TableDefs.Append(tbd8)
        pipesdb.TableDefs.Append(tbd9)
        pipesdb.TableDefs.Append(tbd10)
        pipesdb.TableDefs.Append(tbd11)
        pipesdb.TableDefs.Append(tbd12)
        pipesdb.TableDefs.Append(TBD13)
        pipesdb.TableDefs.Append(TBD14)
        pipesdb.TableDefs.Append(tbd15)
        pipesdb.TableDefs.Append(tbd16)
        pipesdb.TableDefs.Append(tbd17)
        pipesdb.TableDefs.Append(tbd18)
        pipesdb.TableDefs.Append(TBD19)
        pipesdb.TableDefs.Append(TBD23)


        ' Seeds one default pipe and one default pipe type. The recordsets are opened only after
        ' all the Appends, because a table must exist in the file before a recordset can be opened
        ' on it.
        RS = pipesdb.OpenRecordset("pipes_list", DAO.RecordsetTypeEnum.dbOpenTable)
        rset = pipesdb.OpenRecordset("pipes_types", DAO.RecordsetTypeEnum.dbOpenTable)
        RS.AddNew()

        ' Pipe name "1" is the row the name-keyed members at the end of this module find for pipe
        ' "1". Its later-added columns, such as NameFirstSt, stay Null, so GetStationDisplayParams
        ' returns its defaults for it.
        RS.Fields("pipes_name").Value = "1"
        RS.Fields("pipes_id").Value = 1
        RS.Update()
        rset.AddNew()
        rset.Fields("pipes_type").Value = "Drainage"
        rset.Fields("midot").Value = "Cm"
        rset.Fields("cover").Value = "50"
        rset.Update()
        ' Only the recordsets are closed. pipesdb stays open for the caller, and OpenpipesDB
        ' closes it right after creation.
        RS.Close()
        RS = Nothing
        rset.Close()
        rset = Nothing
        Createpipesdb = True
        Exit Function

Err_Handler:
        ' Reached only when a step fails; the function then returns False.
        If Not RS Is Nothing Then RS.Close()
        If Not rset Is Nothing Then rset.Close()
        ' Clearing the error keeps it from reaching the caller, which sees only the False result.
        Err.Clear()
        Createpipesdb = False

    End Function

    ''' <summary>
    ''' Every check runs in order on each call, whatever the file's age. Because the handler clears
    ''' the error and resumes, an append that fails, for example on a field or table that already
    ''' exists, is skipped and the remaining checks still run. Tests are of two kinds: field-count
    ''' thresholds, which assume older files grew in a fixed order, and lookups by name.
    ''' </summary>
    Sub Check_pipesDB(ByRef pipesdb As DAO.Database)
        'This sub checks that all fields are in DB otherwise add fields
        Dim op As DAO.TableDef

        Dim i As Short
        Dim columnsCollectionForManholesTable As New List(Of String)
        On Error GoTo Err_Handler

        ' Jet matches table names without regard to case, so "Pipes_Types" finds the pipes_types
        ' table.
        op = pipesdb.TableDefs.Item("Pipes_Types")
        i = op.Fields.Count
        ' Example: an old three-field table gets auto drops plus the five fields below, ending at
        ' nine, the size of a newly created table. With four to eight fields, auto drops is
        ' assumed present, and any of the five that already exist fail and are skipped.
        If i < 9 Then
            With op

                If i = 3 Then
                    .Fields.Append(.CreateField("auto drops", DAO.DataTypeEnum.dbBoolean))
                End If

                .Fields.Append(.CreateField("pipe_cover", DAO.DataTypeEnum.dbText, 10))
                .Fields.Append(.CreateField("keep_slopes", DAO.DataTypeEnum.dbBoolean))
                .Fields.Append(.CreateField("slope_calculation", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("pipes_devision", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("external_drop", DAO.DataTypeEnum.dbSingle))


            End With
        End If


        'Manholes
        op = pipesdb.TableDefs.Item("Manholes")
        ' The count is taken once and not refreshed. The i < 25 and i < 26 tests below therefore
        ' compare the count as it was on entry, even after fields have been appended.
        i = op.Fields.Count
        columnsCollectionForManholesTable.Clear()
        ' Field names are likewise captured before any append, so the Contains checks reflect the
        ' table as it was found.
        Dim manholeFieldsCollection As DAO.Fields = op.Fields
        For Each atableManholeField As Object In manholeFieldsCollection
            columnsCollectionForManholesTable.Add(atableManholeField.Name)
        Next
        ' Example: a 17-field table gets the four fields below and reaches 21.
        If i < 21 Then
            With op 'shape
                .Fields.Append(.CreateField("shape", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("il2", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("Type", DAO.DataTypeEnum.dbText, 60))
                .Fields.Append(.CreateField("Discharge", DAO.DataTypeEnum.dbText, 20))

            End With
        End If

        ' wall_thick and receptor are added together, so a table that has wall_thick is taken to
        ' have receptor as well.
        If Not columnsCollectionForManholesTable.Contains("wall_thick") Then
            With op
                .Fields.Append(.CreateField("wall_thick", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("receptor", DAO.DataTypeEnum.dbSingle))

            End With
        End If

        If Not columnsCollectionForManholesTable.Contains("profile_size") Then
            With op
                .Fields.Append(.CreateField("profile_size", DAO.DataTypeEnum.dbText))

            End With
        End If
        ' For the 24-field table Createpipesdb builds, this block and the next both run.
        ' manholes_material already exists, so its append fails and is skipped, while manhole_IL
        ' is added.
        If i < 25 Then
            With op
                .Fields.Append(.CreateField("manholes_material", DAO.DataTypeEnum.dbText, 30))

            End With
        End If

        If i < 26 Then
            With op
                .Fields.Append(.CreateField("manhole_IL", DAO.DataTypeEnum.dbText, 30))

            End With
        End If
        If Not columnsCollectionForManholesTable.Contains("azimut") Then
            op.Fields.Append(op.CreateField("azimut", DAO.DataTypeEnum.dbText, 30))
        End If
        If Not columnsCollectionForManholesTable.Contains("angleRotate") Then
            op.Fields.Append(op.CreateField("angleRotate", DAO.DataTypeEnum.dbText, 30))
        End If

        ' isFieldExist reads pipes.pipesdb rather than the pipesdb parameter. These name checks
        ' match the table being changed only when the caller passed that same object.
        op = pipesdb.TableDefs.Item("Pipes_list")
        If Not isFieldExist("Pipes_list", "UpdateFlag") Then
            op.Fields.Append(op.CreateField("UpdateFlag", DAO.DataTypeEnum.dbBoolean))
        End If
        ' A freshly created pipes_list holds only pipes_id and pipes_name, so each of these lines
        ' appends its field.
        If Not isFieldExist("Pipes_list", "pipes_type") Then op.Fields.Append(op.CreateField("pipes_type", DAO.DataTypeEnum.dbInteger))
        If Not isFieldExist("Pipes_list", "pipes_profile") Then op.Fields.Append(op.CreateField("pipes_profile", DAO.DataTypeEnum.dbText, 10))
        If Not isFieldExist("Pipes_list", "MHpref") Then op.Fields.Append(op.CreateField("MHpref", DAO.DataTypeEnum.dbText, 10))
        If Not isFieldExist("Pipes_list", "MHPrefNew") Then op.Fields.Append(op.CreateField("MHPrefNew", DAO.DataTypeEnum.dbInteger))

        If Not isFieldExist("Pipes_list", "PipeNamePrefix") Then op.Fields.Append(op.CreateField("PipeNamePrefix", DAO.DataTypeEnum.dbText, 20))
        If Not isFieldExist("Pipes_list", "NameFirstSt") Then op.Fields.Append(op.CreateField("NameFirstSt", DAO.DataTypeEnum.dbText, 30))
        If Not isFieldExist("Pipes_list", "DistBetweenStations") Then op.Fields.Append(op.CreateField("DistBetweenStations", DAO.DataTypeEnum.dbSingle))
        If Not isFieldExist("Pipes_list", "StDispayInterval") Then op.Fields.Append(op.CreateField("StDispayInterval", DAO.DataTypeEnum.dbSingle))
        If Not isFieldExist("Pipes_list", "Smooth") Then op.Fields.Append(op.CreateField("Smooth", DAO.DataTypeEnum.dbBoolean))
        If Not isFieldExist("Pipes_list", "pipes_elevation") Then op.Fields.Append(op.CreateField("pipes_elevation", DAO.DataTypeEnum.dbSingle))
        If Not isFieldExist("Pipes_list", "first_number") Then op.Fields.Append(op.CreateField("first_number", DAO.DataTypeEnum.dbInteger))



        'Crossings
        op = pipesdb.TableDefs.Item("Crossings")
        ' Example: a created file has 11 crossings fields. The Else branch tries to delete
        ' direction, which fails and is skipped, and then the i < 14 block runs.
        i = op.Fields.Count
        ' With fewer than seven fields, both this block and the i < 14 block run. profile_size and
        ' Entity are then appended twice, and the second attempts fail as duplicates and are
        ' skipped.
        If i < 7 Then
            With op
                .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("cross_min", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("dh", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("profile_size", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("Entity", DAO.DataTypeEnum.dbText))
            End With
        Else
            ' A table with seven or more fields loses its direction field. If there is none, the
            ' error is skipped.
            With op
                .Fields.Delete("direction")
            End With
        End If
        'Crossings
        If i < 14 Then
            ' For the 11-field layout, Entity, layerName and entityName already exist and fail,
            ' while profile_size, X, Y and CrossP_ID are added. i is still the count from before
            ' the deletion and the appends above.
            With op
                .Fields.Append(.CreateField("profile_size", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("Entity", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("X", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("Y", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("CrossP_ID", DAO.DataTypeEnum.dbLong))
                .Fields.Append(.CreateField("layerName", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("entityName", DAO.DataTypeEnum.dbText))
            End With
        End If

        ' The threshold counts every entry in the TableDefs collection. When it is met, all six
        ' tables are attempted; any that already exists fails on append and is skipped, while the
        ' rest are added.
        If pipesdb.TableDefs.Count < 20 Then
            Dim sizes_round As DAO.TableDef
            Dim sizes_square As DAO.TableDef
            Dim cables As DAO.TableDef
            Dim cables_center As DAO.TableDef
            Dim type_list As DAO.TableDef
            Dim cross_type As DAO.TableDef

            sizes_round = pipesdb.CreateTableDef("sizes_round")
            sizes_square = pipesdb.CreateTableDef("sizes_square")
            cables = pipesdb.CreateTableDef("cables")
            cables_center = pipesdb.CreateTableDef("cables_center")
            type_list = pipesdb.CreateTableDef("type_list")
            cross_type = pipesdb.CreateTableDef("cross_type")

            With sizes_round
                .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("size", DAO.DataTypeEnum.dbText, 20))
            End With
            With sizes_square
                .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("size", DAO.DataTypeEnum.dbText, 20))
            End With
            With cables
                .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
                .Fields.Append(.CreateField("manholes_coor", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("manholes", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("station", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("distance", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("number", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("manholes_x", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("manholes_y", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("elevation", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("ground", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("height", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("length", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("width", DAO.DataTypeEnum.dbSingle))
            End With


            'Center Pline of cables 
            With cables_center
                .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
                .Fields.Append(.CreateField("ip", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("radius", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("center_x", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("center_y", DAO.DataTypeEnum.dbDouble))
            End With
            'type_list
            With type_list
                .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("length", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("width", DAO.DataTypeEnum.dbDouble))
            End With
            'cross_type
            With cross_type
                ' This cross_type has no cross_min. The check further down adds it because the
                ' table then has fewer than three fields.
                .Fields.Append(.CreateField("type", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("description", DAO.DataTypeEnum.dbText, 60))
            End With

            pipesdb.TableDefs.Append(sizes_round)
            pipesdb.TableDefs.Append(sizes_square)
            pipesdb.TableDefs.Append(cables)
            pipesdb.TableDefs.Append(cables_center)
            pipesdb.TableDefs.Append(type_list)
            pipesdb.TableDefs.Append(cross_type)
        End If

        op = pipesdb.TableDefs.Item("design")
        ' Fields.Count is read again before each test, so these steps chain. A five-field design
        ' table gets diam (6), then the four fields at < 7 (10), then the five at < 14 (15),
        ' matching a newly created table.
        If pipesdb.TableDefs.Item("design").Fields.Count < 6 Then
            pipesdb.TableDefs.Item("design").Fields.Append(pipesdb.TableDefs.Item("design").CreateField("diam", DAO.DataTypeEnum.dbDouble))
        End If

        op = pipesdb.TableDefs.Item("design")
        If pipesdb.TableDefs.Item("design").Fields.Count < 7 Then
            op.Fields.Append(op.CreateField("matName", DAO.DataTypeEnum.dbText))
            op.Fields.Append(op.CreateField("wallThick", DAO.DataTypeEnum.dbSingle))
            op.Fields.Append(op.CreateField("devName", DAO.DataTypeEnum.dbText))
            op.Fields.Append(op.CreateField("flowRate", DAO.DataTypeEnum.dbSingle))
        End If
        If pipesdb.TableDefs.Item("design").Fields.Count < 14 Then
            op.Fields.Append(op.CreateField("Valve1", DAO.DataTypeEnum.dbText))
            op.Fields.Append(op.CreateField("Valve2", DAO.DataTypeEnum.dbText))
            op.Fields.Append(op.CreateField("size", DAO.DataTypeEnum.dbSingle))
            op.Fields.Append(op.CreateField("cosize", DAO.DataTypeEnum.dbText))
            op.Fields.Append(op.CreateField("compdevice", DAO.DataTypeEnum.dbText))
        End If
        op = Nothing
        ' A 13-field cables table gets type, length and width, reaching the 16 of a newly created
        ' one.
        If pipesdb.TableDefs.Item("cables").Fields.Count <= 13 Then
            pipesdb.TableDefs.Item("cables").Fields.Append(pipesdb.TableDefs.Item("cables").CreateField("type", DAO.DataTypeEnum.dbText, 20))
            pipesdb.TableDefs.Item("cables").Fields.Append(pipesdb.TableDefs.Item("cables").CreateField("length", DAO.DataTypeEnum.dbSingle))
            pipesdb.TableDefs.Item("cables").Fields.Append(pipesdb.TableDefs.Item("cables").CreateField("width", DAO.DataTypeEnum.dbSingle))
        End If
        If pipesdb.TableDefs.Item("cross_type").Fields.Count < 3 Then
            pipesdb.TableDefs.Item("cross_type").Fields.Append(pipesdb.TableDefs.Item("cross_type").CreateField("cross_min", DAO.DataTypeEnum.dbSingle))
        End If

        'materials
        If Not pipeAir.FindPipesDBTable("materials") Then
            Dim materials As DAO.TableDef
            materials = pipesdb.CreateTableDef("materials")
            With materials
                .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("matName", DAO.DataTypeEnum.dbText, 30))
                .Fields.Append(.CreateField("friction", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("eFactor", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("pipe_type", DAO.DataTypeEnum.dbSingle))
            End With
            pipesdb.TableDefs.Append(materials)
        End If

        ' A materials table made by Createpipesdb has four fields, so it gets pipe_type here. One
        ' made just above already has five.
        If pipesdb.TableDefs.Item("materials").Fields.Count < 5 Then
            pipesdb.TableDefs.Item("materials").Fields.Append(pipesdb.TableDefs.Item("materials").CreateField("pipe_type", DAO.DataTypeEnum.dbSingle))
        End If
        'devices
        If Not pipeAir.FindPipesDBTable("devices") Then
            ' A devices table created here has two fields. The Fields.Count < 3 block further down
            ' then adds inletV and outletV, so creation and top-up happen in that order.
            Dim devices As DAO.TableDef
            devices = pipesdb.CreateTableDef("devices")
            With devices
                .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("devName", DAO.DataTypeEnum.dbText, 40))
            End With
            pipesdb.TableDefs.Append(devices)
        End If

        'typevalve
        If Not pipeAir.FindPipesDBTable("typeValve") Then
            Dim typevalve As DAO.TableDef
            typevalve = pipesdb.CreateTableDef("typevalve")
            With typevalve
                .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("TypeN", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("block", DAO.DataTypeEnum.dbText))


            End With
            pipesdb.TableDefs.Append(typevalve)
        End If

        'commercial
        If Not pipeAir.FindPipesDBTable("commercial") Then
            ' A commercial table created here has five fields and gets recVavAfile and recVavBfile
            ' from the < 6 block below. Createpipesdb's version already has seven.
            Dim commercial As DAO.TableDef
            commercial = pipesdb.CreateTableDef("commercial")
            With commercial
                .Fields.Append(.CreateField("inputind", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("calOrifSize", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("cType", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("recVavA", DAO.DataTypeEnum.dbText, 30))
                .Fields.Append(.CreateField("recVavB", DAO.DataTypeEnum.dbText, 30))
            End With
            pipesdb.TableDefs.Append(commercial)
        End If

        With pipesdb.TableDefs.Item("commercial")
            If .Fields.Count < 6 Then
                .Fields.Append(.CreateField("recVavAfile", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("recVavBfile", DAO.DataTypeEnum.dbText))
            End If
        End With
        With pipesdb.TableDefs.Item("devices")
            If .Fields.Count < 3 Then
                .Fields.Append(.CreateField("inletV", DAO.DataTypeEnum.dbText, 20))
                .Fields.Append(.CreateField("outletV", DAO.DataTypeEnum.dbText, 20))
            End If
        End With

        'AutoDesignstations
        If Not pipeAir.FindPipesDBTable("AutoDesignStations") Then
            Dim AutoDesignStations As DAO.TableDef
            AutoDesignStations = pipesdb.CreateTableDef("AutoDesignStations")
            With AutoDesignStations
                .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
                .Fields.Append(.CreateField("Fromst", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("Tost", DAO.DataTypeEnum.dbDouble))
                .Fields.Append(.CreateField("Slope", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("depth", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
                pipesdb.TableDefs.Append(AutoDesignStations)
            End With
        End If

        ' A newly created designed_ground or existing_ground has three fields, so each gets
        ' indexput here.
        With pipesdb.TableDefs.Item("designed_ground")
            If .Fields.Count < 4 Then
                .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
            End If
        End With

        With pipesdb.TableDefs.Item("existing_ground")
            If .Fields.Count < 4 Then
                .Fields.Append(.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
            End If
        End With

        If Not pipeAir.FindPipesDBTable("Sleeves") Then
            Dim Sleeves As DAO.TableDef
            Sleeves = pipesdb.CreateTableDef("Sleeves")
            With Sleeves
                .Fields.Append(.CreateField("pipes_id", DAO.DataTypeEnum.dbLong))
                .Fields.Append(.CreateField("fromStation", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("toStation", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("diameter", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("wallthickness", DAO.DataTypeEnum.dbSingle))
                .Fields.Append(.CreateField("material", DAO.DataTypeEnum.dbText))
                pipesdb.TableDefs.Append(Sleeves)
            End With
        End If


        Dim DesignGridCaptions As DAO.TableDef
        If Not pipeAir.FindPipesDBTable("DesignGridCaptions") Then
            'Added to save in pipesDB to save user defined captions if changed 09/07/2012
            DesignGridCaptions = pipesdb.CreateTableDef("DesignGridCaptions")
            With DesignGridCaptions

                .Fields.Append(.CreateField("index", DAO.DataTypeEnum.dbInteger))
                .Fields.Append(.CreateField("englishCaption", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("userCaption", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("userHebrewCaption", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("isVisible", DAO.DataTypeEnum.dbBoolean))
                pipesdb.TableDefs.Append(DesignGridCaptions)
            End With
        Else
            ' For an existing table, missing fields are added by name rather than by count.
            DesignGridCaptions = pipesdb.TableDefs.Item("DesignGridCaptions")

            If Not isFieldExist("DesignGridCaptions", "index") Then
                DesignGridCaptions.Fields.Append(DesignGridCaptions.CreateField("index", DAO.DataTypeEnum.dbInteger))
            End If
            If Not isFieldExist("DesignGridCaptions", "isVisible") Then
                DesignGridCaptions.Fields.Append(DesignGridCaptions.CreateField("isVisible", DAO.DataTypeEnum.dbBoolean))
            End If
            If Not isFieldExist("DesignGridCaptions", "userHebrewCaption") Then
                DesignGridCaptions.Fields.Append(DesignGridCaptions.CreateField("userHebrewCaption", DAO.DataTypeEnum.dbText))
            End If
        End If

        'Units
        If Not pipeAir.FindPipesDBTable("Units") Then
            Dim Units As DAO.TableDef
            Units = pipesdb.CreateTableDef("Units")
            With Units
                .Fields.Append(.CreateField("index", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("pipelinesType", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("unitType", DAO.DataTypeEnum.dbText))
                .Fields.Append(.CreateField("unit", DAO.DataTypeEnum.dbText))
                pipesdb.TableDefs.Append(Units)
            End With
        End If

        ' The flag is set even when some steps failed, since every error resumes at the next
        ' statement.
        pipes.PipesDbChecked = True  'the flag means that DB layout was checked after pipesDb was opened, to avoid subsequent checks in the same proj
        Exit Sub
' Because the error is cleared and resumed, a failure never leaves this sub early; it ends only at
' Exit Sub.
Err_Handler:
        Err.Clear()
        Resume Next

    End Sub


    ''' <summary>
    ''' Returns True only when the named table in pipes.pipesdb has a field whose Name equals
    ''' filedName. A missing table, or any other exception, gives False.
    ''' </summary>
    Private Function isFieldExist(ByVal tableName As String, ByVal filedName As String) As Boolean
        Try
            Dim pipeTableDef As DAO.TableDef
            pipeTableDef = pipes.pipesdb.TableDefs.Item(tableName)
            For Each aField As Object In pipeTableDef.Fields
                If aField.Name = filedName Then
                    isFieldExist = True
                    Exit Function
                End If
            Next
            isFieldExist = False
        Catch ex As Exception
            isFieldExist = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True and counts one more user when the file is opened or shared. Returns False, with
    ''' the count unchanged, when creation or opening fails.
    ''' </summary>
    Function OpenpipesDB(ByRef db As DAO.Database) As Boolean
        Dim wrk As DAO.Workspace
        Dim dirchk As Boolean

        On Error GoTo Err_handle
        wrk = ROADS.DAODBEngine_definst.Workspaces(0)

        ' Dir returns "" when no file exists at that path, and only then is the file built, so
        ' Createpipesdb is never handed an existing file from here.
        If Dir(MODULE11.project & ".pip") = "" Or dirchk = True Then
            ' The new file is created into pipes.pipesdb and closed at once, so the open below
            ' follows the same path as for an existing file.
            If Not CBool(Createpipesdb(pipes.pipesdb, MODULE11.project & ".pip")) Then Exit Function
            pipes.pipesdb.Close()
        End If
        ' The first caller gets a fresh OpenDatabase. Later callers, while the count is above
        ' zero, are handed pipes.pipesdb instead, so sharing depends on that first handle having
        ' been stored there.
        If pipes.cntDbOpen = 0 Then
            db = wrk.OpenDatabase(MODULE11.project & ".pip")
        Else
            db = pipes.pipesdb
        End If
        ' The count is raised only after a successful open, so an error jumping to Err_handle
        ' leaves it as it was.
        pipes.cntDbOpen = pipes.cntDbOpen + 1
        OpenpipesDB = True
        Exit Function
Err_handle:
        Err.Clear()
    End Function
    ''' <summary>
    ''' Example: after two opens the count is 2. The first close makes it 1 and leaves the file
    ''' open; the second makes it 0 and closes it. A surplus close makes it -1, which fails the = 0
    ''' test, so nothing is closed, and the count is reset to 0.
    ''' </summary>
    Sub Closepipesdb(ByRef pipesdb As DAO.Database)
        Err.Clear()
        On Error GoTo Err_Handler
        pipes.cntDbOpen -= 1
        If pipes.cntDbOpen = 0 Then
            pipesdb.Close()
        End If
        If pipes.cntDbOpen < 0 Then
            pipes.cntDbOpen = 0
        End If
' The label sits at the end, so a failed Close simply ends the sub with the count already lowered.
Err_Handler:
    End Sub
    ''' <summary>
    ''' Reads or writes the PipeNamePrefix column of the first pipes_list row whose pipes_name
    ''' equals pipeName. The column exists only after Check_pipesDB has added it.
    ''' </summary>
    Property PipeNamePrefix(ByVal pipeName As String) As String
        Get
            Dim rset As DAO.Recordset

            Try
                ' The name is passed as a query parameter instead of being joined into the SQL
                ' text. A Nothing name becomes String.Empty.
                Dim qdf As DAO.QueryDef = pipes.pipesdb.CreateQueryDef("", "PARAMETERS pName Text; select PipeNamePrefix from pipes_list where pipes_name = pName")
                qdf.Parameters("pName").Value = If(pipeName, String.Empty)
                rset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' The module field is reset before each read, so a missing row or a Null prefix
                ' yields an empty string.
                pipeNamePrefixValue = String.Empty
                ' A dynaset reports a nonzero RecordCount as soon as it holds any row, so this
                ' test separates a match from no match without calling MoveLast.
                If rset.RecordCount > 0 Then


                    ' The Null test reads the current record, which on a freshly opened non-empty
                    ' recordset is already the first one. A prefix the setter stored as blank
                    ' reads back as a single space.
                    If Not IsDBNull(rset.Fields("PipeNamePrefix").Value) Then

                        rset.MoveFirst()
                        pipeNamePrefixValue = rset.Fields("PipeNamePrefix").Value

                    End If
                End If
                rset.Close()
                rset = Nothing
                PipeNamePrefix = pipeNamePrefixValue
            Catch ex As Exception
                If rset IsNot Nothing Then rset.Close()
                rset = Nothing
                PipeNamePrefix = String.Empty
            End Try

        End Get
        Set(ByVal value As String)
            Dim rset As DAO.Recordset
            Try
                Dim qdf As DAO.QueryDef = pipes.pipesdb.CreateQueryDef("", "PARAMETERS pName Text; select PipeNamePrefix from pipes_list where pipes_name = pName")
                qdf.Parameters("pName").Value = If(pipeName, String.Empty)
                rset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' When no row matches, nothing is written.
                If rset.RecordCount > 0 Then
                    rset.Edit()
                    If value = "" Then 'if it is an empty string make it to be blank string. Empty string means error and prevents save.
                        ' In Visual Basic, value = "" is also True for Nothing, so a Nothing value
                        ' is stored as a space as well.
                        rset.Fields("PipeNamePrefix").Value = " "
                    Else
                        rset.Fields("PipeNamePrefix").Value = value
                    End If
                    ' Passing False leaves Update's Force option off, so the write does not
                    ' override changes another user made to the row after Edit.
                    rset.Update(, False)
                End If
                rset.Close()
                rset = Nothing
            Catch ex As Exception
                rset.Close()
                rset = Nothing
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Scratch value for the PipeNamePrefix getter. Being module-level, it holds the last prefix
    ''' read until the next read resets it.
    ''' </summary>
    Dim pipeNamePrefixValue As String
    Dim distBetweenStationsValue As Single
    ''' <summary>
    ''' Fills stDisplayParams from the first pipes_list row named pipeName, substituting defaults
    ''' for Null or unusable values. With no matching row, or on any error, the structure keeps
    ''' whatever the caller passed in.
    ''' </summary>
    Public Sub GetStationDisplayParams(ByVal pipeName As String, ByRef stDisplayParams As GlobalStructures.StationsDisplayParams)
        Dim rset As DAO.Recordset

        Try
            Dim qdf As DAO.QueryDef = pipes.pipesdb.CreateQueryDef("", "PARAMETERS pName Text; select *  from pipes_list where pipes_name = pName")
            qdf.Parameters("pName").Value = If(pipeName, String.Empty)
            rset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' MoveLast on an empty recordset raises an error, so a name with no row goes straight
            ' to Catch. The RecordCount test below is reached only when a row exists.
            rset.MoveLast()
            rset.MoveFirst()
            If rset.RecordCount > 0 Then
                ' Example: a NameFirstSt of Null or "" gives "1", while "A" is used as stored.
                If Not IsDBNull(rset.Fields("NameFirstSt").Value) AndAlso rset.Fields("NameFirstSt").Value <> "" Then
                    stDisplayParams.NameFirstStation = rset.Fields("NameFirstSt").Value
                Else
                    stDisplayParams.NameFirstStation = "1"
                End If

                ' Example: a DistBetweenStations of 0, a negative value or Null gives 20, while
                ' 12.5 is used as stored. StDispayInterval below follows the same rule.
                If Not IsDBNull(rset.Fields("DistBetweenStations").Value) AndAlso rset.Fields("DistBetweenStations").Value > 0 Then
                    stDisplayParams.DistBetweenStation = rset.Fields("DistBetweenStations").Value
                Else
                    stDisplayParams.DistBetweenStation = 20
                End If

                If Not IsDBNull(rset.Fields("StDispayInterval").Value) AndAlso rset.Fields("StDispayInterval").Value > 0 Then
                    stDisplayParams.StationDisplayInterval = rset.Fields("StDispayInterval").Value
                Else
                    stDisplayParams.StationDisplayInterval = 20
                End If
            End If


            rset.Close()
            rset = Nothing

        Catch ex As Exception
            If rset IsNot Nothing Then rset.Close()
            rset = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Writes all three display values to the first pipes_list row named pipeName. If no row
    ''' matches, nothing is written.
    ''' </summary>
    Public Sub SetStationDisplayParams(ByVal pipeName As String, ByVal stDisplayParams As GlobalStructures.StationsDisplayParams)
        Dim rset As DAO.Recordset
        Try
            Dim qdf As DAO.QueryDef = pipes.pipesdb.CreateQueryDef("", "PARAMETERS pName Text; select *  from pipes_list where pipes_name = pName")
            qdf.Parameters("pName").Value = If(pipeName, String.Empty)
            rset = qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rset.RecordCount > 0 Then
                rset.Edit()
                ' NameFirstSt is added by Check_pipesDB without AllowZeroLength, so an empty
                ' NameFirstStation can make Update raise. The Catch then closes the recordset and
                ' the edit is not saved.
                rset.Fields("NameFirstSt").Value = stDisplayParams.NameFirstStation
                rset.Fields("DistBetweenStations").Value = stDisplayParams.DistBetweenStation
                rset.Fields("StDispayInterval").Value = stDisplayParams.StationDisplayInterval
                rset.Update(, False)
            End If
            rset.Close()
            rset = Nothing

        Catch ex As Exception
            rset.Close()
            rset = Nothing

        End Try

    End Sub

End Module

' Creates and upgrades tables in the shared DAO database `db` so that older road databases gain
' the tables and columns the rest of the program reads. AddVar builds a side-slope table whose
' name starts with the shared `Globalvalue`. AddTosmooth upgrades the roadslist table step by
' step, using its current field count as the schema version, calls AddToDBipCount for the earliest
' step, and finally creates Roadslist2 if it is absent. Each method has an error handler that does
' not rethrow, so a failing step goes unreported.
Imports AxXtremeCommandBars
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo
Imports VB = Microsoft.VisualBasic
Imports log4net
Imports log4net.Appender
Imports XtremeSuiteControls
Imports System.Reflection


Partial Module ROADS

    ''' <summary>
    ''' Creates the `Globalvalue &amp; "SideSlope"` table with seven nullable columns, but only when
    ''' no table by that name exists yet.
    ''' </summary>
    Public Sub AddVar()

        ' With `Resume Next` below, any failing statement is skipped and the next one runs, so a
        ' failed field step still lets the rest of the table be built.
        On Error GoTo err
        Dim nn As Object
        Dim i As Object
        Cursor.Current = Cursors.WaitCursor


        ' The name check ignores case on both sides, so an existing "abcSIDESLOPE" counts as a
        ' match for prefix "abc" and the routine returns without changes.
        For i = 0 To db.TableDefs.Count - 1
            If UCase(db.TableDefs(i).Name) = UCase(Globalvalue + "SideSlope") Then
                Exit Sub
            End If
        Next i
        nn = Globalvalue
        ' The loop above has already returned when a matching table exists, so this Delete usually
        ' finds nothing and its error is skipped by the handler.
        db.TableDefs.Delete(Trim(nn & "SideSlope"))
        Dim TD As Object
        TD = db.CreateTableDef(nn & "SideSlope")
        Dim V2 As DAO.Field
        Dim V1 As DAO.Field
        Dim V3 As DAO.Field
        Dim V4 As DAO.Field
        Dim V5 As DAO.Field
        Dim V6 As DAO.Field
        Dim V7 As DAO.Field
        V1 = TD.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        V3 = TD.CreateField("height", DAO.DataTypeEnum.dbText, 40)
        V4 = TD.CreateField("LCut", DAO.DataTypeEnum.dbText, 20)
        V2 = TD.CreateField("LFill", DAO.DataTypeEnum.dbText, 20)
        V5 = TD.CreateField("RCut", DAO.DataTypeEnum.dbText, 20)
        V6 = TD.CreateField("RFill", DAO.DataTypeEnum.dbText, 20)
        ' `indexput` is the only numeric column here; the other six are text columns of 20 or 40
        ' characters.
        V7 = TD.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        V1.Required = False
        V3.Required = False
        V4.Required = False
        V2.Required = False
        V5.Required = False
        V6.Required = False
        V7.Required = False
        V1.AllowZeroLength = True
        V3.AllowZeroLength = True
        V4.AllowZeroLength = True
        V2.AllowZeroLength = True
        V5.AllowZeroLength = True
        V6.AllowZeroLength = True
        V7.AllowZeroLength = True
        ' The append order sets the column order: st, height, LCut, LFill, RCut, RFill, indexput,
        ' so LFill comes fourth even though its variable is V2.
        TD.Fields.Append(V1)
        TD.Fields.Append(V3)
        TD.Fields.Append(V4)
        TD.Fields.Append(V2)
        TD.Fields.Append(V5)
        TD.Fields.Append(V6)
        TD.Fields.Append(V7)
        ' The new table is written to the database only at this Append; until then the TableDef
        ' exists only in memory.
        db.TableDefs.Append(TD)
        Exit Sub
err:
        Resume Next
    End Sub
    'Add Ip Field 1.1
    Public Function AddToDBipCount()
        Dim ere As Object
        ' Adds a text column "Ipnum" to roadslist when the table has exactly five fields, which
        ' moves it to six; any error jumps to `retg` and the function returns silently.
        On Error GoTo retg
        Dim T As DAO.TableDef
        Dim ipn As DAO.Field
        T = db.TableDefs("roadslist")
        ' The exact count of 5 acts as the version test, so a table that already has Ipnum (six
        ' fields) or any other count is left alone.
        If db.TableDefs("roadslist").Fields.Count = 5 Then
            ipn = T.CreateField("Ipnum", DAO.DataTypeEnum.dbText)
            T.Fields.Append(ipn)
        End If
        T = Nothing
        Exit Function
retg:
        ere = 0
    End Function
    'Add Data to RoadsList when smoothing
    Public Function AddTosmooth()
        ' Upgrades roadslist in place: each block checks the current field count and appends the
        ' columns that belong to the next version, so a table's field count doubles as its schema
        ' version.
        On Error GoTo rr
        ' Sets the defaults on the fourth and fifth columns by position, not by name; if the table
        ' has fewer fields, the error is skipped and upgrading goes on.
        db.TableDefs("roadslist").Fields(3).DefaultValue = 20
        db.TableDefs("roadslist").Fields(4).DefaultValue = -20
        ' Only one branch of this If/ElseIf chain runs per call. A table with 5 fields gets Ipnum
        ' and Smooth (7); the next call adds relate (8), then DisR and DisL (10), then Edge (11),
        ' then DESE and tab (13).
        If db.TableDefs("roadslist").Fields.Count <= 6 Then
            ' For a five-field table this adds Ipnum first, so Smooth becomes the seventh field;
            ' with fewer than five fields only Smooth is added.
            AddToDBipCount()
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim Smooth As DAO.Field
            Smooth = T.CreateField("Smooth", DAO.DataTypeEnum.dbInteger)
            Smooth.DefaultValue = 0
            T.Fields.Append(Smooth)
        ElseIf db.TableDefs("roadslist").Fields.Count < 8 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim relate As DAO.Field
            relate = T.CreateField("relate", DAO.DataTypeEnum.dbInteger)
            relate.DefaultValue = 0
            T.Fields.Append(relate)
        ElseIf db.TableDefs("roadslist").Fields.Count < 9 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim fld1 As DAO.Field
            Dim fld2 As DAO.Field
            fld1 = T.CreateField("DisR", DAO.DataTypeEnum.dbDouble)
            fld2 = T.CreateField("DisL", DAO.DataTypeEnum.dbDouble)
            fld1.DefaultValue = 0
            fld2.DefaultValue = 0
            T.Fields.Append(fld1)
            T.Fields.Append(fld2)
        ElseIf db.TableDefs("roadslist").Fields.Count < 11 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim Edge As DAO.Field
            Edge = T.CreateField("Edge", DAO.DataTypeEnum.dbInteger)
            Edge.DefaultValue = 1
            T.Fields.Append(Edge)
            T.Fields("edge").DefaultValue = 1
        ElseIf db.TableDefs("roadslist").Fields.Count < 12 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim desE As DAO.Field
            Dim Tab As DAO.Field
            desE = T.CreateField("DESE", DAO.DataTypeEnum.dbInteger)
            desE.DefaultValue = 0
            T.Fields.Append(desE)
            T.Fields("desE").DefaultValue = 0
            Tab = T.CreateField("tab", DAO.DataTypeEnum.dbText, 12)
            T.Fields.Append(Tab)
        End If
        ' From here on, each If reads the count that the previous block left behind, so a table at
        ' 13 fields passes through every step in one call: CloseTo makes 14, Center 15, and so on
        ' up to 39.
        If db.TableDefs("roadslist").Fields.Count = 13 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim Ad As DAO.Field
            Ad = T.CreateField("CloseTo", DAO.DataTypeEnum.dbInteger)
            T.Fields.Append(Ad)
            T.Fields("CloseTo").DefaultValue = 1
        End If
        If db.TableDefs("roadslist").Fields.Count = 14 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim Ad As DAO.Field
            Ad = T.CreateField("Center", DAO.DataTypeEnum.dbInteger)
            Ad.DefaultValue = 1
            T.Fields.Append(Ad)
        End If
        ' The four slope columns take the count from 15 to 19, which is why the next check looks
        ' for 19 rather than 16.
        If db.TableDefs("roadslist").Fields.Count = 15 Then
            Dim T As DAO.TableDef
            T = db.TableDefs("roadslist")
            Dim SLP1 As DAO.Field
            Dim SLP2 As DAO.Field
            Dim SLP3 As DAO.Field
            Dim SLP4 As DAO.Field
            SLP1 = T.CreateField("SLOPRC", DAO.DataTypeEnum.dbText, 20)
            SLP2 = T.CreateField("SLOPRF", DAO.DataTypeEnum.dbText, 20)
            SLP3 = T.CreateField("SLOPLC", DAO.DataTypeEnum.dbText, 20)
            SLP4 = T.CreateField("SLOPLF", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(SLP1)
            T.Fields.Append(SLP2)
            T.Fields.Append(SLP3)
            T.Fields.Append(SLP4)
        End If
        If db.TableDefs("roadslist").Fields.Count = 19 Then
            Dim T As DAO.TableDef
            Dim Changed As DAO.Field
            T = db.TableDefs("roadslist")
            Changed = T.CreateField("Changed", DAO.DataTypeEnum.dbBoolean)
            T.Fields.Append(Changed)
        End If
        If db.TableDefs("roadslist").Fields.Count = 20 Then
            Dim T As DAO.TableDef
            Dim param As DAO.Field
            T = db.TableDefs("roadslist")
            param = T.CreateField("Param", DAO.DataTypeEnum.dbText, 30)
            T.Fields.Append(param)
        End If
        If db.TableDefs("roadslist").Fields.Count = 21 Then
            Dim T As DAO.TableDef
            Dim indexput As DAO.Field
            T = db.TableDefs("roadslist")
            indexput = T.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
            T.Fields.Append(indexput)
        End If
        If db.TableDefs("roadslist").Fields.Count = 22 Then
            Dim T As DAO.TableDef
            Dim WALL As DAO.Field
            T = db.TableDefs("roadslist")
            WALL = T.CreateField("WALLINFO", DAO.DataTypeEnum.dbText, 50)
            T.Fields.Append(WALL)
        End If
        If db.TableDefs("roadslist").Fields.Count = 23 Then
            Dim T As DAO.TableDef
            Dim WW As DAO.Field
            T = db.TableDefs("roadslist")
            WW = T.CreateField("WALLINFO2", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(WW)
        End If
        If db.TableDefs("roadslist").Fields.Count = 24 Then
            Dim T As DAO.TableDef
            Dim designsegments As DAO.Field
            T = db.TableDefs("roadslist")
            designsegments = T.CreateField("DesignSegments", DAO.DataTypeEnum.dbInteger)
            T.Fields.Append(designsegments)
        End If
        If db.TableDefs("roadslist").Fields.Count = 25 Then
            Dim T As DAO.TableDef
            Dim minsave As DAO.Field
            T = db.TableDefs("roadslist")
            minsave = T.CreateField("MinSaved", DAO.DataTypeEnum.dbSingle)
            T.Fields.Append(minsave)
        End If
        If db.TableDefs("roadslist").Fields.Count = 26 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("FirstSection", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 27 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("FirstSection2", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 28 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("FirstSection22", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 29 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("GasStartIndex", DAO.DataTypeEnum.dbInteger)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 30 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("ScaVer", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 31 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("SchVer", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 32 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("ExtractLayer", DAO.DataTypeEnum.dbText, 100)
            T.Fields.Append(FirstSt)
        End If
        If db.TableDefs("roadslist").Fields.Count = 33 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("FirstSt", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(FirstSt)
        End If

        ' This adds two columns (34 to 36), so the next step checks 36; a block that adds a
        ' different number of columns needs its following check changed to match.
        If db.TableDefs("roadslist").Fields.Count = 34 Then
            Dim T As DAO.TableDef
            Dim FirstSt As DAO.Field
            Dim FirstSt2 As DAO.Field
            T = db.TableDefs("roadslist")
            FirstSt = T.CreateField("Bylayer", DAO.DataTypeEnum.dbInteger)
            FirstSt2 = T.CreateField("Layer", DAO.DataTypeEnum.dbText, 40)
            T.Fields.Append(FirstSt)
            T.Fields.Append(FirstSt2)
        End If
        ' Mindepth and Maxdepth are stored as text, like the other depth and slope values in this
        ' table, and take the count to 38.
        If db.TableDefs("roadslist").Fields.Count = 36 Then
            Dim T As DAO.TableDef
            Dim min, max As DAO.Field
            T = db.TableDefs("roadslist")
            min = T.CreateField("Mindepth", DAO.DataTypeEnum.dbText, 20)
            max = T.CreateField("Maxdepth", DAO.DataTypeEnum.dbText, 20)
            T.Fields.Append(min)
            T.Fields.Append(max)
        End If

        ' The last step adds EnableGuardRails, leaving an up-to-date roadslist with 39 fields. A
        ' table whose count matches none of these checks, for example after a failed Append under
        ' `Resume Next`, gets no further columns.
        If db.TableDefs("roadslist").Fields.Count = 38 Then
            Dim T As DAO.TableDef
            Dim en_guard As DAO.Field
            T = db.TableDefs("roadslist")
            en_guard = T.CreateField("EnableGuardRails", DAO.DataTypeEnum.dbBoolean, 20)
            T.Fields.Append(en_guard)
        End If

        Dim TD As Object
        Dim i As Object
        ' Roadslist2 is created only once; if a table with that name exists in any letter case,
        ' the function ends here.
        For i = 0 To db.TableDefs.Count - 1
            If UCase(db.TableDefs(i).Name) = UCase("Roadslist2") Then
                Exit Function
            End If
        Next i
        TD = db.CreateTableDef("Roadslist2")
        Dim V1 As DAO.Field
        Dim Rf As Object
        V1 = TD.CreateField("road", DAO.DataTypeEnum.dbText, 8)
        ' RoadINFO is a memo column, so it can hold more text than the 255-character limit of a
        ' text column, keyed by the 8-character road field.
        Rf = TD.CreateField("RoadINFO", DAO.DataTypeEnum.dbMemo)
        V1.Required = False
        Rf.Required = False
        V1.AllowZeroLength = True
        Rf.AllowZeroLength = True
        TD.Fields.Append(V1)
        TD.Fields.Append(Rf)
        db.TableDefs.Append(TD)
        Exit Function
rr:
        ' Any error in the upgrade steps or in building Roadslist2 is skipped here, and the code
        ' continues with the next statement.
        Resume Next
    End Function
End Module

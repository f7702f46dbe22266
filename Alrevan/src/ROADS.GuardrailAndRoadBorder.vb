' Stores and loads per-station guard rail settings in DAO tables named after a road, rebuilds road
' border point lists from text files, and creates or rewrites support tables in the module's db.
' SetGuradRail deletes a station's rows and writes one row per height. GetGuardrail reads those
' rows back, taking the shared settings from the first row and one height and slope from each row.
' GetRoadBorder reads a section file twice, once to count sections and once to fill them, then
' emits one edge forward and the other edge backward. GetRouteBorder and PutLongFromCross both use
' the module's Globalvalue as the current road.
Option Strict Off
Option Explicit On

Imports DAO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility


Partial Module ROADS

    ''' <summary>
    ''' Resets guard first, so a station with no rows comes back with Station 0 and show False. The
    ''' station is matched as text, built from the Single's string form, so 120.5 must be stored as
    ''' '120.5' to be found.
    ''' </summary>
    Public Sub GetGuardrail(ByRef guard As GuardRail, ByRef st As Single, ByRef Road As String)
        On Error GoTo Err_
        Dim D As DAO.Recordset
        Dim i As Short

        guard.Station = 0
        guard.show = False
        guard.Initialize()
        D = db.OpenRecordset("select * from " & Road & "GuardRails where station = '" & st & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If D.RecordCount > 0 Then
            ' A dynaset's RecordCount counts only the rows visited so far, so moving to the last
            ' row makes it the full count before returning to the first row.
            D.MoveLast()
            D.MoveFirst()
            guard.heightsdef.numH = D.RecordCount
            ' Both arrays get numH+1 slots and are filled from index 1, leaving index 0 unused.
            ReDim guard.heightsdef.slopes(guard.heightsdef.numH)
            ReDim guard.heightsdef.heights(guard.heightsdef.numH)
            guard.Station = st
            guard.show = D.Fields("show").Value
            ' The three shared offset, slope and dh values are taken from the first row only,
            ' since every row written by SetGuradRail repeats them.
            guard.heightsdef.WWdH(1) = D.Fields("dh1").Value
            guard.heightsdef.WWdH(2) = D.Fields("dh2").Value
            guard.heightsdef.WWdH(3) = D.Fields("dh3").Value

            guard.heightsdef.WWoffsets(1) = D.Fields("Offset1").Value
            guard.heightsdef.WWoffsets(2) = D.Fields("Offset2").Value
            guard.heightsdef.WWoffsets(3) = D.Fields("offset3").Value
            guard.heightsdef.WWslopes(1) = D.Fields("Slope1").Value
            guard.heightsdef.WWslopes(2) = D.Fields("Slope2").Value
            guard.heightsdef.WWslopes(3) = D.Fields("Slope3").Value

            ' Each row adds one height and slope in row order: three rows fill heights(1) to
            ' heights(3).
            For i = 1 To D.RecordCount
                guard.heightsdef.heights(i) = D.Fields("height").Value
                guard.heightsdef.slopes(i) = D.Fields("Slope").Value
                D.MoveNext()
            Next i
        End If
        D.Close()
        D = Nothing
        Exit Sub

Err_:
        ' Any failure is raised again to the caller with the same error number.
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' With notcurrent False, rows are keyed by guard.Station; otherwise the Station argument is
    ''' used, so the same settings can be written under a different station.
    ''' </summary>
    Public Sub SetGuradRail(ByRef guard As GuardRail, ByRef Road As String, Optional ByRef notcurrent As Boolean = False, Optional ByRef Station As Single = 0)
        On Error GoTo Err_
        Dim D As DAO.Recordset
        Dim d1 As Object

        ' Existing rows for the station are deleted first, so saving the same station twice
        ' replaces its rows rather than adding to them.
        If notcurrent = False Then
            D = db.OpenRecordset("select * from " & Road & "GuardRails where station = '" & guard.Station & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If D.RecordCount > 0 Then
                db.Execute("delete * from " & Road & "GuardRails where station = '" & guard.Station & "'")
            End If
        Else
            D = db.OpenRecordset("select * from " & Road & "GuardRails where station = '" & Station & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If D.RecordCount > 0 Then
                db.Execute("delete * from " & Road & "GuardRails where station = '" & Station & "'")
            End If
        End If

        D.Close()
        ' Reopened as a table-type recordset so that AddNew can append rows.
        D = db.OpenRecordset(Road & "GuardRails", DAO.RecordsetTypeEnum.dbOpenTable)
        ' One row is written per height, each repeating the shared settings; with no heights the
        ' row added below is never updated, so the station keeps no guard rail.
        If guard.heightsdef.numH > 0 Then
            For d1 = 1 To guard.heightsdef.numH
                D.AddNew()
                If notcurrent = False Then
                    D.Fields("Station").Value = guard.Station
                Else
                    D.Fields("Station").Value = Station
                End If

                D.Fields("show").Value = guard.show
                D.Fields("Offset1").Value = guard.heightsdef.WWoffsets(1)
                D.Fields("Offset2").Value = guard.heightsdef.WWoffsets(2)
                D.Fields("offset3").Value = guard.heightsdef.WWoffsets(3)
                D.Fields("Slope1").Value = guard.heightsdef.WWslopes(1)
                D.Fields("Slope2").Value = guard.heightsdef.WWslopes(2)
                D.Fields("Slope3").Value = guard.heightsdef.WWslopes(3)
                D.Fields("dh1").Value = guard.heightsdef.WWdH(1)
                D.Fields("dh2").Value = guard.heightsdef.WWdH(2)
                D.Fields("dh3").Value = guard.heightsdef.WWdH(3)
                D.Fields("Slope").Value = guard.heightsdef.slopes(d1)
                D.Fields("height").Value = guard.heightsdef.heights(d1)
                ' Each row is committed before the next AddNew starts.
                D.Update(1, False)
            Next d1
        Else
            D.AddNew()
            D.Fields("Station").Value = guard.Station
            D.Fields("show").Value = guard.show
            D.Fields("Offset1").Value = guard.heightsdef.WWoffsets(1)
            D.Fields("Offset2").Value = guard.heightsdef.WWoffsets(2)
            D.Fields("offset3").Value = guard.heightsdef.WWoffsets(3)
            D.Fields("Slope1").Value = guard.heightsdef.WWslopes(1)
            D.Fields("Slope2").Value = guard.heightsdef.WWslopes(2)
            D.Fields("Slope3").Value = guard.heightsdef.WWslopes(3)
            D.Fields("dh1").Value = guard.heightsdef.WWdH(1)
            D.Fields("dh2").Value = guard.heightsdef.WWdH(2)
            D.Fields("dh3").Value = guard.heightsdef.WWdH(3)

        End If
        D.Close()
        D = Nothing

        Exit Sub
Err_:
        Err.Raise(Err.Number)

    End Sub

    ''' <summary>
    ''' The file name is the project name, ".rco", and RoadTag without its first character, so
    ''' RoadTag "R2" reads project.rco2. A missing file or a file without sections returns False.
    ''' </summary>
    Public Function GetRoadBorder(ByRef RBorder() As Double, ByRef RoadTag As String) As Boolean
        On Error GoTo Err_
        Dim F As Short
        Dim L As Short
        Dim TCSx As Short
        Dim sttag1 As Short
        Dim sttag2 As Short
        Dim TempDesc As Short
        Dim VX As Double
        Dim Vy As Double
        Dim Vh As Single

        Dim i As Integer
        Dim filename1 As String
        Dim SectMap() As Simulate.Vsect2

        filename1 = project & ".rco" & VB.Mid(RoadTag, 2)
        If Dir(filename1, FileAttribute.Normal) = vbNullString Then
            GetRoadBorder = False
            Exit Function
        End If
        F = FreeFile()
        FileClose(F)
        FileOpen(F, filename1, OpenMode.Input)
        ' Each record is five values: a descriptor, x, y, h and one more. A descriptor of -40
        ' starts a section, so counting those gives L.
        Do While EOF(F) = False
            Input(F, TempDesc)
            Input(F, VX)
            Input(F, Vy)
            Input(F, Vh)
            Input(F, TCSx)

            If TempDesc = -40 Then
                L += 1
            End If
        Loop
        If L = 0 Then
            FileClose(F)
            GetRoadBorder = False
            Exit Function
        End If

        ' SectMap gets slots 0 to L and is filled from 1, so slot 0 stays in its initialized
        ' state.
        ReDim SectMap(L)
        For i = 0 To L
            Call SectMap(i).Initialize()
        Next i
        ' Each section contributes two points of three values: L = 4 sizes RBorder 0 to 24 and
        ' fills 0 to 23.
        ReDim RBorder(L * 2 * 3)

        FileClose(F)

        FileOpen(F, filename1, OpenMode.Input)

        ' Descriptors from -40 to 40 map to slots 0 to 80 through the +40 offset. The inner loop
        ' stops at descriptor 40, ending one section, and the outer loop then moves to the next
        ' section.
        Do
            sttag1 += 1
            With SectMap(sttag1)
                Do While Not EOF(F)
                    Input(F, TempDesc)
                    Input(F, .Vx(TempDesc + 40))
                    Input(F, .Vy(TempDesc + 40))
                    Input(F, .vh(TempDesc + 40))
                    Input(F, TCSx)
                    If TempDesc = 40 Then
                        'Found it.
                        Exit Do
                    End If
                Loop
            End With
        Loop Until EOF(F)

        FileClose(F)
        sttag2 = 0
        ' The first pass takes each section's slot 0 (descriptor -40) from first to last. The
        ' second pass takes slot 80 (descriptor 40) from last to first, so the list runs out along
        ' one edge and back along the other.
        For sttag1 = 1 To L
            With SectMap(sttag1)
                RBorder(sttag2) = .Vx(0)
                RBorder(sttag2 + 1) = .Vy(0)
                RBorder(sttag2 + 2) = .vh(0)

                sttag2 += 3
            End With
        Next sttag1
        For sttag1 = L To 1 Step -1
            With SectMap(sttag1)
                RBorder(sttag2) = .Vx(80)
                RBorder(sttag2 + 1) = .Vy(80)
                RBorder(sttag2 + 2) = .vh(80)
                sttag2 += 3
            End With
        Next sttag1

        GetRoadBorder = True
        Exit Function
Err_:
        ' Error 9 (subscript out of range) from a section past the counted ones adds one slot to
        ' SectMap, and Resume retries the failing statement.
        If Err.Number = 9 Then
            'is that array = initialized
            If sttag1 > UBound(SectMap) Then
                ReDim Preserve SectMap(sttag1)
                SectMap(sttag1).Initialize()
                Resume
            End If
        End If
        ' Any other error returns False.
        GetRoadBorder = False


    End Function
    ''' <summary>
    ''' The road is made current by CreateBasicRoadModel, and then CLview.cor in AppPath is read as
    ''' x, y, h triplets. A first x of -100 opens the list, and an x of -200 ends it.
    ''' </summary>
    Public Function GetRouteBorder(ByRef RBorder() As Double, ByRef RoadTag As String) As Boolean
        On Error GoTo Err_

        Dim F As Short
        Dim VX2 As Object
        Dim Vy2 As Object
        Dim VH2 As Object
        Dim TempDesc As Object
        Dim CLFILENAME As String
        Dim l As Short


        ' The current road is kept here and set back before a successful return.
        TempDesc = Globalvalue
        CreateBasicRoadModel(RoadTag)
        CLFILENAME = AppPath & "\CLview.cor"
        ReDim RBorder(100)
        F = FreeFile()

        FileClose(F)
        FileOpen(F, CLFILENAME, OpenMode.Input)

        Input(F, VX2)
        Input(F, Vy2)
        Input(F, VH2)

        If VX2 = -100 Then

            l = 0

            Input(F, VX2)
            Input(F, Vy2)
            Input(F, VH2)
            Do While VX2 <> -200
                ' Each value is rounded to at most three decimals by formatting: 12.34567 becomes
                ' "12.346" and is stored as 12.346.
                RBorder(l) = Extensions.Format(VX2, "0.0##")
                RBorder(l + 1) = Extensions.Format(Vy2, "0.0##")
                RBorder(l + 2) = Extensions.Format(VH2, "0.0##")
                l += 3
                Input(F, VX2)
                Input(F, Vy2)
                Input(F, VH2)


            Loop


        End If
        ' Trims RBorder to 0..l, one slot past the last value. Two points give l = 6 and seven
        ' slots. If the file does not start with -100, a single slot is left.
        ReDim Preserve RBorder(l)
        FileClose(F)
        Globalvalue = TempDesc
        GetRouteBorder = True

        Exit Function
Err_:
        ' Error 9 from writing past RBorder grows it to 100 slots beyond l, and Resume repeats the
        ' write.
        If Err.Number = 9 Then
            'is that array = initialized
            ReDim Preserve RBorder(l + 100)
            Resume
        End If
        ' Other errors close the file, if one was opened, and return False.
        If F <> 0 Then FileClose(F)
        GetRouteBorder = False

    End Function


    ''' <summary>
    ''' Returns the number of Roadslist rows with a non-null road. Any error gives 0.
    ''' </summary>
    Public Function checkCountRoadsInDB() As Short
        On Error GoTo Err_
        Dim rs As DAO.Recordset

        Dim strsql As String
        strsql = "select count(road) from Roadslist"
        rs = db.OpenRecordset(strsql)
        checkCountRoadsInDB = rs.Fields(0).Value
        rs.Close()
        rs = Nothing
        Exit Function

Err_:
        If rs IsNot Nothing Then rs.Close()
        rs = Nothing

        checkCountRoadsInDB = 0
    End Function


    ''' <summary>
    ''' Creates the superElevationRates table with seven text fields of length 20 and an integer
    ''' indexput. Only the first four text fields and indexput are optional, and only those four
    ''' text fields accept empty strings. There is no handler, so errors, such as an existing table
    ''' of that name, reach the caller.
    ''' </summary>
    Public Sub AddSuperelevationRate()
        Dim FLDA As DAO.Field
        Dim FLDA2 As DAO.Field
        Dim Fld3 As DAO.Field
        Dim Fld4 As DAO.Field
        Dim Fld5 As DAO.Field
        Dim Fld6 As DAO.Field
        Dim Fld7 As DAO.Field
        Dim tempor As DAO.Field
        Dim NEWTABLE As Object
        NEWTABLE = db.CreateTableDef("superElevationRates")
        FLDA = NEWTABLE.CreateField("speed", DAO.DataTypeEnum.dbText, 20)
        FLDA2 = NEWTABLE.CreateField("minRadius", DAO.DataTypeEnum.dbText, 20)
        Fld3 = NEWTABLE.CreateField("maxSlope", DAO.DataTypeEnum.dbText, 20)
        Fld4 = NEWTABLE.CreateField("minRadiusSuper", DAO.DataTypeEnum.dbText, 20)
        Fld5 = NEWTABLE.CreateField("slope", DAO.DataTypeEnum.dbText, 20)
        Fld6 = NEWTABLE.CreateField("LaneW", DAO.DataTypeEnum.dbText, 20)
        Fld7 = NEWTABLE.CreateField("ratio", DAO.DataTypeEnum.dbText, 20)
        tempor = NEWTABLE.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        FLDA.Required = False
        FLDA2.Required = False
        Fld3.Required = False
        Fld4.Required = False
        tempor.Required = False
        FLDA.AllowZeroLength = True
        FLDA2.AllowZeroLength = True
        Fld3.AllowZeroLength = True
        Fld4.AllowZeroLength = True

        ' The defaults are strings because the fields they are set on are text fields.
        Fld5.DefaultValue = "-2"
        Fld6.DefaultValue = "3.6"
        Fld7.DefaultValue = "200"

        NEWTABLE.Fields.Append(FLDA)
        NEWTABLE.Fields.Append(FLDA2)
        NEWTABLE.Fields.Append(Fld3)
        NEWTABLE.Fields.Append(Fld4)
        NEWTABLE.Fields.Append(Fld5)
        NEWTABLE.Fields.Append(Fld6)
        NEWTABLE.Fields.Append(Fld7)
        NEWTABLE.Fields.Append(tempor)
        db.TableDefs.Append(NEWTABLE)
    End Sub

    ''' <summary>
    ''' Rebuilds Tab1's rows for the current road by walking the station values from SectArray (1 to
    ''' TStationCount) alongside the ascending lgRL entries, in the way two sorted lists are merged.
    ''' Matches with a nonzero gRL write st and elevation. A zero gRL writes a single -5000 row per
    ''' run.
    ''' </summary>
    Public Function PutLongFromCross(ByRef lgRL() As Single, ByRef gRL() As Single, ByVal numRL As Short, ByVal Tab1 As String, Optional ByRef dikurAll As Boolean = True)
        On Error GoTo Err_
        Dim D As DAO.Recordset

        Dim TRoadStation() As String
        Dim TRoadElevation() As Single
        Dim TStationCount As Short
        Dim strsql As String
        Dim station As Short
        Dim i As Short
        Dim IndexTab As Short
        Dim newstation As Boolean

        ' Doubling quotes lets road names containing an apostrophe fit inside the SQL literal. The
        ' delete runs even when numRL is 0, so that case leaves the road with no rows.
        strsql = "DELETE * FROM " & Tab1 & " WHERE ROAD ='" & Replace(Globalvalue, "'", "''") & "' "
        db.Execute(strsql)
        SectArray(Globalvalue, TRoadStation, TRoadElevation, TStationCount, True)
        strsql = "SELECT * FROM " & Tab1 & " WHERE ROAD = '" & Replace(Globalvalue, "'", "''") & "' "
        D = db.OpenRecordset(strsql)

        If numRL = 0 Then
            D.Close()
            D = Nothing
            Exit Function
        End If

        ' With dikurAll False, lgRL(0) and gRL(0) are skipped.
        If dikurAll = True Then
            IndexTab = 0
        Else
            IndexTab = 1
        End If


        station = 1
        ' Take station values 0, 20, 40, lgRL 0, 10, 20 and gRL 100, 0, 102. 0 matches 0 and
        ' writes row 1 with elevation 100. 20 exceeds 10, so that entry is skipped. 20 matches 20
        ' and writes row 2. IndexTab then passes UBound and the loop ends.
        Do
            If TRoadElevation(station) = lgRL(IndexTab) Then
                ' A pair with both station and value zero writes nothing.
                If lgRL(IndexTab) <> 0 Or gRL(IndexTab) <> 0 Then
                    If gRL(IndexTab) <> 0 Then
                        i += 1
                        D.AddNew()
                        D.Fields("Road").Value = Globalvalue
                        D.Fields("INDEXPUT").Value = i
                        D.Fields("st").Value = makestring(lgRL(IndexTab), False)
                        D.Fields("Elevation").Value = makeC(gRL(IndexTab))
                        ' A written elevation clears newstation, so the next zero value can add
                        ' another -5000 marker.
                        newstation = False
                        D.Update(, False)
                    Else
                        If gRL(IndexTab) = 0 And (newstation = False) Then ' new station
                            i += 1
                            D.AddNew()
                            D.Fields("Road").Value = Globalvalue
                            D.Fields("INDEXPUT").Value = i
                            D.Fields("st").Value = -5000 '"∞"
                            newstation = True
                            D.Update(, False)

                        End If
                    End If
                End If

                station += 1
                IndexTab += 1
            Else
                ' An lgRL entry below the current station value has no match and is skipped.
                If TRoadElevation(station) > lgRL(IndexTab) Then
                    IndexTab += 1
                Else
                    ' An lgRL entry falling strictly between two consecutive station values
                    ' advances both sides. It writes a marker only if its gRL is zero.
                    If station < TStationCount AndAlso TRoadElevation(station) < lgRL(IndexTab) AndAlso TRoadElevation(station + 1) > lgRL(IndexTab) Then
                        ' new station
                        If gRL(IndexTab) = 0 And (newstation = False) Then ' new station
                            i += 1
                            D.AddNew()
                            D.Fields("Road").Value = Globalvalue
                            D.Fields("INDEXPUT").Value = i
                            D.Fields("st").Value = -5000 '"∞"
                            newstation = True
                            D.Update(, False)

                        End If

                        station += 1
                        IndexTab += 1
                    Else
                        ' Otherwise the station value is below the lgRL entry, so only the station
                        ' side advances.
                        station += 1
                    End If
                End If
            End If
        Loop Until station > TStationCount Or IndexTab > UBound(lgRL) Or IndexTab > UBound(gRL)

        D.Close()
        D = Nothing
        Exit Function
Err_:
        ' The recordset is closed before the error is raised again to the caller.
        D.Close()
        D = Nothing
        Err.Raise(Err.Number)
    End Function


End Module

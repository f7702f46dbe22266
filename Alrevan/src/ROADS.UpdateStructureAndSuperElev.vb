' Moves road cross-section data between the RoadSection form, a DAO database and a text file.
' UpdateStructure and UpdatePavement each delete the stored rows for the station in station2 and
' write back the grid rows whose first column is filled, using tables whose names begin with
' Globalvalue. UpdateStructure also copies the form's cut and fill slopes into the matching record
' of the names table. SaveFullSuperElev writes station and left/right slope arrays as fixed-layout
' lines split by "|", and ReadFullSuperElev parses that same layout back, so the two must change
' together. The two update routines take their input from shared state (db, Globalvalue, the
' form's controls) rather than from parameters.
Partial Module ROADS
    Sub UpdateStructure()
        On Error GoTo doNo
        If Globalvalue = "" Then Exit Sub
        Dim ta, i As Short, Tb As DAO.Recordset, Name1 As String, dummy As Object
        ' The cursor row is kept in ta so it can be put back at the end; i is then reused as the
        ' loop counter, so the cursor ends on column 1.
        i = RoadSection.Structure_Renamed.col : ta = RoadSection.Structure_Renamed.row
        ' Redraw stays off while the loop below moves the grid cursor cell by cell.
        RoadSection.Structure_Renamed.Redraw = False
        Name1 = Globalvalue & "Structure1"
        ' In this mode only rows without a station are removed and the grid is passed to
        ' UpdateRelate; nothing below runs.
        If EleDH = 1 And CSele Then
            db.Execute("delete * from  " & Name1 & "  where st is Null ;")
            UpdateRelate(RoadSection.Structure_Renamed, "Structure1")
            Exit Sub
        End If
        db.Execute("delete * from  " & Name1 & "  where st is Null ;")
        ' The station goes through ConvertPoint and has its quotes doubled, matching how field 0
        ' is written below, so saving the same station again replaces its rows instead of adding
        ' duplicates.
        If RoadSection.station2.Text <> "" Then db.Execute("delete * from  " & Name1 & "  where trim(st)='" & Replace(ConvertPoint(Trim(RoadSection.station2.Text)), "'", "''") & "'")
        Tb = db.OpenRecordset(Name1, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Row 0 is the header. Each cell is read by setting col and then reading Text.
        For i = 1 To (RoadSection.Structure_Renamed.Rows - 1)
            RoadSection.Structure_Renamed.row = i
            RoadSection.Structure_Renamed.col = 1
            If RoadSection.Structure_Renamed.Text <> "" Then
                With Tb
                    .AddNew()
                    .Fields(0).Value = ConvertPoint(Trim(RoadSection.station2.Text))
                    .Fields(1).Value = RoadSection.Structure_Renamed.Text
                    RoadSection.Structure_Renamed.col = 2
                    .Fields(2).Value = RoadSection.Structure_Renamed.Text
                    RoadSection.Structure_Renamed.col = 3
                    ' An empty slope cell is stored as 0. Empty cover, wallblock and layer cells
                    ' leave those fields unset.
                    If RoadSection.Structure_Renamed.Text <> "" Then .Fields("Slope").Value = RoadSection.Structure_Renamed.Text Else .Fields("Slope").Value = 0
                    ' Stores the grid row, not a running count, so an empty row leaves a gap:
                    ' filled rows 1 and 3 are stored as 1 and 3.
                    .Fields(3).Value = RoadSection.Structure_Renamed.row
                    RoadSection.Structure_Renamed.col = 4
                    ' Only the first character of the trimmed cover text is kept.
                    If RoadSection.Structure_Renamed.Text <> "" Then .Fields("Cover").Value = Left(Trim(RoadSection.Structure_Renamed.Text), 1)
                    RoadSection.Structure_Renamed.col = 5
                    If RoadSection.Structure_Renamed.Text <> "" Then .Fields("wallblock").Value = Trim(RoadSection.Structure_Renamed.Text)
                    RoadSection.Structure_Renamed.col = 9
                    If RoadSection.Structure_Renamed.Text <> "" Then .Fields("Layers").Value = RoadSection.Structure_Renamed.Text
                    .Update(, 0)
                End With
            End If
        Next
        Tb.Close()
        Name1 = Globalvalue & "names"
        Tb = db.OpenRecordset(Name1, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Language 2 matches the station with cDBL and PortVal; other languages use val and Val.
        ' If no record matches, the slopes are not saved.
        If language = 2 Then
            Tb.FindFirst("cDBL(st)= '" & PortVal(RoadSection.station2.Text) & "'")
        Else
            Tb.FindFirst("val(st)= '" & Val(RoadSection.station2.Text) & "'")
        End If
        If Not Tb.NoMatch Then
            Tb.Edit()
            ' Each slope group is written only while its panel is visible.
            If RoadSection.LeftSl1.Visible Then
                Tb.Fields("dslopelc").Value = MyCsng(RoadSection.CutLeft1.Text)
                Tb.Fields("dslopelf").Value = MyCsng(RoadSection.FillLeft1.Text)
                Tb.Fields("dsloperc").Value = MyCsng(RoadSection.CutRight1.Text)
                Tb.Fields("dsloperf").Value = MyCsng(RoadSection.FillRight1.Text)
            End If
            If RoadSection.LeftSl2.Visible Then
                Tb.Fields("sslopelc").Value = MyCsng(RoadSection.CutLeft2.Text)
                Tb.Fields("sslopelf").Value = MyCsng(RoadSection.FillLeft2.Text)
                Tb.Fields("ssloperc").Value = MyCsng(RoadSection.CutRight2.Text)
                Tb.Fields("ssloperf").Value = MyCsng(RoadSection.FillRight2.Text)
            End If
            Tb.Update(, 0)
        End If
        Tb.Close() : Tb = Nothing
        RoadSection.Structure_Renamed.row = ta
        RoadSection.Structure_Renamed.col = 1
        RoadSection.Structure_Renamed.Redraw = True
        Exit Sub
' A type mismatch (13), such as a non-numeric cell, skips only the failing statement. Any other
' error leaves the sub here.
doNo: If Err.Number = 13 Then
            Resume Next
        End If
        dummy = 0
    End Sub
    Sub UpdatePavement()
        On Error GoTo doNo
        If Globalvalue = "" Then Exit Sub
        Dim dummy As Object
        Dim i As Short, Name1 As String
        Dim Tb As DAO.Recordset
        Name1 = Globalvalue & "Pavement1"
        ' Unlike UpdateStructure, the station is not passed through ConvertPoint, and rows without
        ' a station are not purged first.
        db.Execute("delete * from  " & Name1 & "  where st= trim$('" & Replace(RoadSection.station2.Text, "'", "''") & "')")
        Tb = db.OpenRecordset(Name1, DAO.RecordsetTypeEnum.dbOpenDynaset)
        For i = 1 To (RoadSection.Pavement.Rows - 1)
            RoadSection.Pavement.row = i
            RoadSection.Pavement.col = 1
            If RoadSection.Pavement.Text <> "" Then
                With Tb
                    .AddNew()
                    .Fields(0).Value = Trim(RoadSection.station2.Text)
                    .Fields(1).Value = RoadSection.Pavement.Text
                    RoadSection.Pavement.col = 2
                    .Fields(2).Value = RoadSection.Pavement.Text
                    ' Grid column 3 is not stored. Field 3 takes column 4 and field 4 takes the
                    ' grid row number.
                    RoadSection.Pavement.col = 4
                    .Fields(3).Value = RoadSection.Pavement.Text
                    .Fields(4).Value = RoadSection.Pavement.row
                    .Update(, 0)
                End With
            End If
        Next
        Tb.Close() : Tb = Nothing
        Exit Sub
' Rows that were already updated remain in the table.
doNo: If Not Tb Is Nothing Then Tb.Close()
        dummy = 0
    End Sub
    ''' <summary>
    ''' iresult is set to 0 at the start and in the handler, so every path through Salir returns 0.
    ''' </summary>
    Public Function SaveFullSuperElev(ByRef strStations() As String, ByRef strSlopeL() As String, ByRef strSlopeR() As String, ByVal iStructSegmentL As Short, ByVal iDesSegmentL As Short, ByVal iStructSegmentR As Short, ByVal iDesSegmentR As Short, ByVal strFilePath As Object) As Short
        Dim iresult As Short
        Dim Tmp As String
        Dim Upd As Scripting.FileSystemObject
        Dim ts As Object
        Dim i As Short
        iresult = 0
        ' The old file is deleted before the handler is set, so a failure here goes to the caller.
        If Len(Dir(strFilePath)) > 0 Then
            FileSystem.Kill(strFilePath)
        End If
        On Error GoTo err_
        Upd = New Scripting.FileSystemObject
        ts = Upd.CreateTextFile(strFilePath, True)


        ' strSlopeL and strSlopeR are read at the same index, so each needs at least as many
        ' elements as strStations.
        For i = 0 To UBound(strStations)
            Tmp = vbTab & "|"
            Tmp = Tmp & Space(5) & strStations(i)
            ' Pads the station to 17 characters. A longer station gives Space a negative count,
            ' which raises an error and ends in err_ with the file only partly written.
            Tmp = Tmp & Space(17 - Len(strStations(i)))
            Tmp = Tmp & "|"

            Tmp = Tmp & "L"
            Tmp = Tmp & Space(4) & strSlopeL(i)
            Tmp = Tmp & Space(2)
            Tmp = Tmp & "|"

            Tmp = Tmp & "R"
            Tmp = Tmp & Space(4) & strSlopeR(i)
            ' Example: station "100", left "2.5" and right "-2.5" give tab, "|", 5 spaces, "100",
            ' 14 spaces, "|L", 4 spaces, "2.5", 2 spaces, "|R", 4 spaces, "-2.5".
            ts.WriteLine(Tmp)
        Next
        ts.Close()
        ts = Nothing
        Upd = Nothing
Salir:
        SaveFullSuperElev = iresult
        Exit Function
err_:
        iresult = 0
        Err.Clear()
        If Not ts Is Nothing Then
            ts.Close()
            ts = Nothing
        End If
        If Not Upd Is Nothing Then
            Upd = Nothing
        End If
        Resume Salir
    End Function

    ''' <summary>
    ''' Fills the three arrays from each non-empty line. The same count is returned and also passed
    ''' back through iresult.
    ''' </summary>
    Public Function ReadFullSuperElev(ByRef strStations() As String, ByRef strSlopeL() As String, ByRef strSlopeR() As String, ByRef strSegmentL() As String, ByRef strSegmentR() As String, ByRef strFilePath As String, ByRef iresult As Short) As Short
        Dim tmp As String
        Dim teIOF As Scripting.FileSystemObject
        Dim tsIOF As Object
        Dim level As Boolean, volum As Boolean, sensibilidad As Boolean
        Dim numPuntosLegales As Boolean
        teIOF = New Scripting.FileSystemObject
        On Error GoTo ErrorHandler
        iresult = 0
        tsIOF = teIOF.OpenTextFile(strFilePath, Scripting.IOMode.ForReading, False, Scripting.Tristate.TristateFalse)
        level = False
        volum = False
        sensibilidad = False
        Dim numpts As Short
        Do While Not tsIOF.AtEndOfStream
            tmp = tsIOF.ReadLine
            ' Empty lines are skipped and do not use an index.
            If Len(tmp) > 0 Then    'siempre debe entrar
                numPuntosLegales = False
                level = False : volum = False : sensibilidad = False
                numpts = 1
                ReDim Preserve strStations(iresult)
                ReDim Preserve strSlopeL(iresult)
                ReDim Preserve strSlopeR(iresult)
                Dim SBlocks() As String, LenTot As Short, posTot As Short
                Dim posStationL As String
                Dim posStationR As String
                LenTot = Len(tmp)
                posTot = 0
                ' SBlocks(0) holds the leading tab, so SBlocks(1) is the padded station. A
                ' non-numeric station is not stored.
                SBlocks = Split(tmp, "|")
                If IsNumeric(Trim(SBlocks(1))) Then
                    strStations(iresult) = Trim(SBlocks(1))
                End If
                ' The first "L" and "R" in the line mark the slope fields. This relies on the
                ' numeric station containing neither letter.
                posStationL = InStr(1, tmp, "L")
                posStationR = InStr(1, tmp, "R")
                ' Tracing the line above: R lies 11 characters after L, so 9 characters are taken.
                ' These are the four spaces, "2.5" and two spaces, left untrimmed. The right slope
                ' starts 5 characters after R, which gives "-2.5".
                strSlopeL(iresult) = Mid(tmp, posStationL + 1, posStationR - posStationL - 2)
                strSlopeR(iresult) = Mid(tmp, posStationR + 5)

                iresult = iresult + 1
            End If
        Loop
        ' Adds 2 to the line count, so three lines give 5 and an empty file gives 2.
        iresult = iresult + 2 '''numero de archivos que tiene el arreglo, station,slopeL,slopeR,id y coordenadas de las estructuras
ExitHandler:
        On Error Resume Next
        If Not tsIOF Is Nothing Then tsIOF.Close()
        ReadFullSuperElev = iresult
        Exit Function
ErrorHandler:
        ' Any read or parse error, including a missing file, returns -1.
        iresult = -1
        Resume ExitHandler
    End Function

End Module

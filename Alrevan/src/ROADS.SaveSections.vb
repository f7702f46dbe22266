' Keeps a road's per-station tables in step when its cross sections are edited, and rewrites the
' basin or structure point table from sections held in memory. Each table name is a prefix (Road
' or Globalvalue) plus a fixed suffix. Rows belong to a section through the text in their st
' column, or the station column in GuardRails. SaveSections renames, clears and removes stations
' across fifteen such tables, and SaveSection empties one table and reloads it from arrays.
' CheckifEmpty loads a blank section when a station has no exist, basin or structure rows.
Imports DAO
Imports System.Math


Partial Module ROADS








    ''' <summary>
    ''' st and Names are read from index 1 to num, and eraseST from 1 to numer, so index 0 is never
    ''' used. An entry with a nonzero IndexOld is an existing section that may have moved, and
    ''' IndexOld 0 marks a new section. When num is 0 nothing is done, including the eraseST
    ''' deletions.
    ''' </summary>
    Public Sub SaveSections(ByRef st() As RoadCenterLine.CorrectSect, ByRef Names() As String, ByRef num As Short, ByRef eraseST() As Single, ByRef numer As Short, ByRef Road As String)
        Dim i As Object
        Dim INDEXPUT As Object
        Dim IP As Object
        Dim p As GeneralParameters.Parameters
        Dim NamSet2 As Recordset
        ' The parameters are read before the error handler is set, so a failure here does not
        ' reach EndSub.
        Call GlobalParams.generalParam.readparameters(p)
        On Error GoTo EndSub
        If num > 0 Then
            ' This recordset is used only to append the names rows of new sections in the second
            ' loop.
            NamSet2 = db.OpenRecordset(Road & "names", RecordsetTypeEnum.dbOpenDynaset)
            For INDEXPUT = 1 To num
                If st(INDEXPUT).IndexOld Then
                    If st(INDEXPUT).StationNew <> st(INDEXPUT).StationOld Then
                        Dim S As Single
                        ' Format rounds to two decimals and the result is stored back as a Single,
                        ' e.g. 125.456 gives "125.46" and then 125.46, which is concatenated into
                        ' the SQL below.
                        S = Format(st(INDEXPUT).StationNew, "0.00")
                        ' When Format2 is 1 the name is rewritten as well, taken from Names at the
                        ' section's old index, with apostrophes doubled so the SQL literal stays
                        ' intact.
                        If p.Format2 = 1 Then
                            db.Execute("update " & Road & "names  set st ='" & S & "', indexput = '" & INDEXPUT & "', name = '" & Replace(Names(st(INDEXPUT).IndexOld), "'", "''") & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        Else
                            db.Execute("update " & Road & "names  set st ='" & S & "', indexput = '" & INDEXPUT & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        End If
                        ' The same move is applied to each per-station table, matching rows on the
                        ' old station's text so all data of the section follows it to the new
                        ' station.
                        db.Execute("update " & Road & "exist1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "basin1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "structure1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "ditchl1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "ditchr1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "Berma  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "Edgeslopes  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        ' GuardRails keys its rows on a column named station instead of st.
                        db.Execute("update " & Road & "GuardRails  set station ='" & S & "' where station ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "Land  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "pavement1  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "sectlayers  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "sideslope  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "slopeLayer  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                        db.Execute("update " & Road & "Utilities  set st ='" & S & "' where st ='" & st(INDEXPUT).StationOld & "'")
                    End If
                End If
            Next
            ' This loop runs after all moves are done. Each new section first has any rows already
            ' stored at its station deleted from all fifteen tables, so it starts with no leftover
            ' data, and then it gets one fresh names row.
            For INDEXPUT = 1 To num
                If st(INDEXPUT).IndexOld = 0 Then
                    db.Execute("delete * from " & Road & "names where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "structure1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "basin1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "exist1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "ditchl1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "ditchr1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "berma where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "Edgeslopes where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "GuardRails where station ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "Land  where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "pavement1 where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "sectlayers where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "sideslope where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "slopeLayer where st ='" & st(INDEXPUT).StationNew & "'")
                    db.Execute("delete * from " & Road & "Utilities where st ='" & st(INDEXPUT).StationNew & "'")
                    NamSet2.AddNew()
                    ' Here the station is stored as the formatted text itself, not as a Single.
                    NamSet2.Fields("st").Value = Format(st(INDEXPUT).StationNew, "0.00")
                    ' The name goes into the second field by position and comes from Names at the
                    ' new index, stored without quote doubling because it is not part of an SQL
                    ' string.
                    NamSet2.Fields(1).Value = Names(INDEXPUT)
                    ' INDEXPUT records the section's position in the list, as the update branch
                    ' also does.
                    NamSet2.Fields("INDEXPUT").Value = INDEXPUT
                    NamSet2.Update()
                End If
            Next
            ' Stations listed in eraseST lose their rows in all fifteen tables. This step is
            ' reached only when num is above 0.
            If numer > 0 Then
                For INDEXPUT = 1 To numer
                    db.Execute("delete * from " & Road & "names where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "structure1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "basin1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "exist1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "ditchl1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "ditchr1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "berma where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "Edgeslopes where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "GuardRails where station ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "Land  where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "pavement1 where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "sectlayers where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "sideslope where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "slopeLayer where st ='" & eraseST(INDEXPUT) & "'")
                    db.Execute("delete * from " & Road & "Utilities where st ='" & eraseST(INDEXPUT) & "'")
                Next
            End If
            NamSet2.Close()
            NamSet2 = Nothing
        End If
        Exit Sub

EndSub:
        ' Only error 3078 resumes at the next statement. Any other error closes the names
        ' recordset and is shown to the user.
        ' There is no transaction, so updates already executed stay.
        If Err.Number = 3078 Then Resume Next
        If Not NamSet2 Is Nothing Then NamSet2.Close()
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' type 0 targets the basin1 table and any other value targets Structure1. The whole table is
    ''' replaced with the points in Section. c is never assigned, so the function returns Nothing.
    ''' </summary>
    Public Function SaveSection(ByVal type As Short, ByRef st() As Single, ByRef Section() As RoadEXTRAC.Rsection, ByRef sectLayer1() As RoadEXTRAC.Rsectlayer) As Object
        Dim c As Object
        Try
            Dim Global_Renamed As String
            If type = 0 Then
                Global_Renamed = Globalvalue & "basin1"
            Else
                Global_Renamed = Globalvalue & "Structure1"
            End If

            ' All rows are deleted first, so the table ends up holding only what this call writes.
            db.Execute("delete * from " & Global_Renamed & " ")
            Dim set1 As Recordset
            set1 = db.OpenRecordset("select * from " & Global_Renamed & " ")
            Dim k As Short, LOOP1 As Short
            Dim n1 As Short
            Dim PP1 As Single
            ' st, Section and sectLayer1 are read in step from index 1 to UBound(st).
            n1 = UBound(st)
            ' The shared percent rises by 2 over the whole call. For example, with 50 sections
            ' each one adds 0.04 to the progress bar.
            PP1 = 2 / n1
            For k = 1 To n1
                percent = percent + PP1
                ew.ProgressBar.Value = percent
                ' Only point slots 20 to 60 are saved. A slot whose offset and dH are both zero is
                ' treated as empty and gets no row.
                For LOOP1 = 20 To 60
                    If Section(k).offset(LOOP1) <> 0 Or Section(k).dH(LOOP1) <> 0 Then
                        set1.AddNew()
                        set1.Fields("Elevation").Value = Section(k).dH(LOOP1)
                        set1.Fields("offset").Value = makestring(Section(k).offset(LOOP1), False)
                        set1.Fields("st").Value = st(k)
                        set1.Fields("Cover").Value = Section(k).Cover(LOOP1)
                        set1.Fields("Slope").Value = Section(k).Slope(LOOP1)

                        ' Empty wall or layer text leaves the field untouched in the new row
                        ' instead of writing an empty string.
                        If Section(k).WALL(LOOP1) <> "" Then set1.Fields("wallblock").Value = Section(k).WALL(LOOP1)

                        If type <> 0 Then
                            ' Layer names are written only for the structure table.
                            If sectLayer1(k).Layer(LOOP1) <> "" Then set1.Fields("Layers").Value = sectLayer1(k).Layer(LOOP1)
                        End If
                        ' The stored index is the slot plus one, so slot 20 is saved as 21.
                        set1.Fields("INDEXPUT").Value = LOOP1 + 1
                        set1.Update()
                    End If
                Next
            Next
            set1.Close()
        Catch ex As Exception
            ' Throw without an argument passes the same exception on to the caller with its stack
            ' trace intact.
            Throw
        End Try
        Return c
    End Function


    ''' <summary>
    ''' St5 is the station to check. The three tables use the Globalvalue prefix, not a road passed
    ''' in.
    ''' </summary>
    Public Sub CheckifEmpty(ByRef St5 As String)
        Dim RSET_SEL As Recordset
        Dim RSET_SEL1 As Recordset
        Dim RSET_SEL2 As Recordset
        Dim LOOPEXIST As String
        Dim LOOPBASIN As String
        Dim LOOPSTRUCTURE As String
        Dim error_Renamed As Object
        On Error GoTo error_Renamed
        LOOPEXIST = Globalvalue & "exist1"
        LOOPBASIN = Globalvalue & "basin1"
        LOOPSTRUCTURE = Globalvalue & "structure1"

        ' For language 2 the trimmed station text is compared, with apostrophes doubled. Otherwise
        ' the numeric value of the stored text, via val, is compared with Val of St5, so text
        ' formatting alone does not decide the match.
        If language = 2 Then
            RSET_SEL1 = db.OpenRecordset("SELECT distinct *  FROM " & LOOPEXIST & " WHERE  trim(st)='" & Replace(Trim(St5), "'", "''") & "'")
            RSET_SEL = db.OpenRecordset("SELECT distinct * FROM " & LOOPBASIN & " WHERE trim(st)='" & Replace(Trim(St5), "'", "''") & "'")
            RSET_SEL2 = db.OpenRecordset("SELECT distinct * FROM " & LOOPSTRUCTURE & " WHERE trim(st)='" & Replace(Trim(St5), "'", "''") & "'")
        Else
            RSET_SEL1 = db.OpenRecordset("SELECT distinct *  FROM " & LOOPEXIST & " WHERE  val(st)='" & Val(St5) & "'")
            RSET_SEL = db.OpenRecordset("SELECT distinct * FROM " & LOOPBASIN & " WHERE val(st)='" & Val(St5) & "'")
            RSET_SEL2 = db.OpenRecordset("SELECT distinct * FROM " & LOOPSTRUCTURE & " WHERE val(st)='" & Val(St5) & "'")
        End If

        ' A freshly opened DAO recordset reports a RecordCount of at least 1 when it has any rows,
        ' so all three being 0 means the station has no data. In that case a blank section is
        ' created, Gmin is set to 10 and the drawing is reloaded from long1.dxf in the application
        ' folder.
        If RSET_SEL1.RecordCount = 0 And RSET_SEL.RecordCount = 0 And RSET_SEL2.RecordCount = 0 Then
            Call CreateEmptySection()
            Gmin = 10
            RoadSection.Pic.filename = AppPath & "\long1.dxf"
            RoadSection.Pic.Regen(0)
        End If
        ' All three recordsets are closed whether or not the blank section was loaded.
        RSET_SEL1.Close()
        RSET_SEL1 = Nothing
        RSET_SEL.Close()
        RSET_SEL = Nothing
        RSET_SEL2.Close()
        RSET_SEL2 = Nothing
        Exit Sub
' On any error the open recordsets are closed and the sub returns.
error_Renamed:
        error_Renamed = 0
        If Not RSET_SEL1 Is Nothing Then RSET_SEL1.Close()
        If Not RSET_SEL Is Nothing Then RSET_SEL.Close()
        If Not RSET_SEL2 Is Nothing Then RSET_SEL2.Close()
    End Sub


End Module

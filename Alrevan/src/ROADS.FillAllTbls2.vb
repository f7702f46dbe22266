' Fills a grid-style control with cross-section rows read through DAO from the table named by
' Globalvalue followed by str2, filtered on the station text shown on the RoadSection form. Each
' record's INDEXPUT value chooses the grid row, and its fields go into fixed columns. PAVEMENT1
' records follow one path, and every other table follows a second path that also writes cover,
' wall block and layer cells. Errors go to a handler that can create missing tables or reopen the
' project database before retrying the failed statement.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS
    '########################################################################################################################

    Public Function FillAllTbls2(ByRef db As DAO.Database, ByRef str2 As String, ByRef ob1 As Object)
        Dim qdf As DAO.QueryDef, sSql2 As String, qrs As DAO.Recordset
        Dim ii As Short
        On Error GoTo erro1
        With ob1
            .Redraw = False
            sSql2 = Globalvalue & str2

            If str2 = "PAVEMENT1" Then
                ' PAVEMENT1 is read through an unnamed temporary QueryDef. Single quotes in the
                ' station text are doubled so they stay inside the SQL string literal.
                qdf = db.CreateQueryDef("", "select distinct * from " & sSql2 & " WHERE trim(st)='" & Replace(Trim(RoadSection.station3.Text), "'", "''") & "' ORDER BY INDEXPUT")
                qrs = qdf.OpenRecordset
                qdf.Close()
                qdf = Nothing
                If qrs.RecordCount = 0 Then qrs.Close() : Exit Function
                ' Moving to the end and back makes RecordCount the full row count before the loop
                ' uses it as its bound. DAO may otherwise report only the rows visited so far.
                qrs.MoveLast()
                qrs.MoveFirst()
                For ii = 0 To qrs.RecordCount - 1
                    ' A record is written only when field 1 or field 2 is nonzero or field 3
                    ' equals 41. Records that fail this test leave their grid row as it was.
                    If MyCsng(qrs.Fields(1).Value) <> 0! Or MyCsng(qrs.Fields(2).Value) <> 0! Or qrs.Fields(3).Value = 41 Then
                        .row = qrs.Fields("INDEXPUT").Value
                        .Col = 1
                        If Not IsDBNull(qrs.Fields("offset").Value) Then .Text = MyCsng(ConvertPoint(qrs.Fields("offset").Value))
                        .Col = 2
                        If Not IsDBNull(qrs.Fields("Elevation").Value) Then .Text = makeC(ConvertPoint(qrs.Fields("Elevation").Value))
                        .Col = 3
                        If Not IsDBNull(qrs.Fields("Slope").Value) Then .Text = qrs.Fields("Slope").Value
                        .Col = 4
                        If Not IsDBNull(qrs.Fields(3).Value) Then .Text = qrs.Fields(3).Value
                        .Col = 5
                        If Not IsDBNull(qrs.Fields(4).Value) Then .Text = qrs.Fields(4).Value
                    End If
                    qrs.MoveNext()
                Next
                qrs.Close()
            Else
                qrs = db.OpenRecordset("select distinct * " & _
                " from " & sSql2 & " WHERE trim(st)='" & Replace(Trim(RoadSection.station3.Text), "'", "''") & "' ORDER BY INDEXPUT")
                ' If no record matches station3, the same query runs again with the station2 text
                ' as the filter.
                If qrs.RecordCount = 0 Then qrs.Close() : qrs = db.OpenRecordset("select distinct * " & _
                                    " from " & sSql2 & " WHERE trim(st)='" & Replace(Trim(RoadSection.station2.Text), "'", "''") & "' ORDER BY INDEXPUT")
                If qrs.RecordCount = 0 Then qrs.Close() : Exit Function
                qrs.MoveLast()
                qrs.MoveFirst()
                For ii = 0 To qrs.RecordCount - 1
                    ' Records with INDEXPUT 0 skip offset and elevation and only select row 0.
                    ' When str2 is not exist1, that row still gets its cover and wall block cells.
                    If qrs.Fields("INDEXPUT").Value <> 0 Then
                        .row = qrs.Fields("INDEXPUT").Value
                        .Col = 1
                        .Text = ConvertPoint(qrs.Fields("offset").Value)
                        .Col = 2
                        If Not IsDBNull(qrs.Fields("Elevation").Value) Then .Text = ConvertPoint(qrs.Fields("Elevation").Value) Else .Text = ""

                        ' Slope is filled only for the basin and structure tables, and str2 is
                        ' compared without regard to case.
                        If UCase(str2) = UCase("tbasin1") Or UCase(str2) = UCase("tstructure1") Then
                            .Col = 3
                            If Not IsDBNull(qrs.Fields("Slope").Value) Then .Text = qrs.Fields("Slope").Value
                        End If
                    Else
                        .row = qrs.Fields("INDEXPUT").Value
                        .Col = 3
                    End If
                    ' The exist1 table gets only offset, elevation and slope, so nothing from
                    ' column 4 on is written.
                    If str2 <> "exist1" Then
                        .Col = 4
                        If Not IsDBNull(qrs.Fields("Cover").Value) Then
                            ' Row 41 shows either 6-Block or an empty cell. Other rows map cover
                            ' codes 0 to 9 to labels, so a code of 7 shows 7-In cut only, and a
                            ' code outside that range leaves the cell unchanged.
                            If .row = 41 Then
                                If qrs.Fields("Cover").Value = 6 Then .Text = "6-Block" Else .Text = ""
                            Else
                                Select Case qrs.Fields("Cover").Value
                                    Case 0
                                        .Text = "0-None"
                                    Case 1
                                        .Text = "1-Asphalt"
                                    Case 2
                                        .Text = "2-Contours"
                                    Case 3
                                        .Text = "3-Sidewalk"
                                    Case 4
                                        .Text = "4-Garden"
                                    Case 5
                                        .Text = "5-Break"
                                    Case 6
                                        .Text = "6-Block"
                                    Case 7
                                        .Text = "7-In cut only"
                                    Case 8
                                        .Text = "8-In fill only"
                                    Case 9
                                        .Text = "9-General"
                                End Select
                            End If
                            .Col = 5
                            If Not IsDBNull(qrs.Fields("wallblock").Value) Then .Text = RoadSect.NewBlockPath(qrs.Fields("wallblock").Value)
                        Else
                            ' A null cover gives an empty cell on row 41 and 0-None on every other
                            ' row.
                            If .row = 41 Then .Text = "" Else .Text = "0-None"
                        End If
                        ' This comparison is case-sensitive, unlike the one used for slope, so
                        ' only the exact text Tstructure1 fills the layer column.
                        If str2 = "Tstructure1" Then
                            .Col = 8
                            If Not IsDBNull(qrs.Fields("Layer").Value) Then .Text = qrs.Fields("Layer").Value
                        End If
                    End If
                    qrs.MoveNext()
                Next
                qrs.Close()
            End If
        End With
        Exit Function
erro1:
        ' Error 13 skips the failing statement. Error 3078 builds the section tables through
        ' CreateSectTp and retries. Error 91 reopens the default workspace and the project .rod
        ' file, then retries. Any other error number is not handled by this Select Case.
        Select Case Err.Number
            Case 13
                Resume Next
            Case 3078
                CreateSectTp(Globalvalue, db)
                Resume
            Case 91
                ws = Nothing
                db = Nothing
                ws = DAODBEngine_definst.Workspaces(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True
                Resume
        End Select
    End Function
End Module

' Fills a grid-like control from a section table whose name is the Globalvalue prefix plus the
' given suffix, loading the rows whose station matches the station typed in RoadSection.station2.
' Each record goes to the grid row given by its INDEXPUT value. Offset, elevation, slope, cover,
' wall and layer columns are set according to the kind of table. Under EleDH = 1 with CSele set,
' most tables go to FillAllRelate instead. A missing table or a lost database object is repaired
' in the error handler, and the failing statement is retried.
Imports Alrevan.ACETEXTUTILITIESLib
Imports Alrevan.EXCEL
Imports Alrevan.PROJECTION
Imports Alrevan.BUILDINGS
Imports Alrevan.VEHICLESPACE
Imports System.Diagnostics.Process
Imports System.Data.OleDb
Imports Alrevan.clsProjectInfo
Imports Alrevan.MODULE1
Imports Alrevan.AutoCADLib

Partial Module ROADS

    ''' <summary>
    ''' Returns no value; db is ByRef because the error handler may replace it with a freshly opened
    ''' database, which the caller then sees.
    ''' </summary>
    Function FillAllTbls(ByRef db As DAO.Database, ByRef str2 As String, ByRef ob1 As Object)
        Dim RS As DAO.Recordset
        Dim Str As String
        Dim i As Short
        Dim qdf As DAO.QueryDef

        If str2 = "PAVEMENT1" Or str2 = "" Then Exit Function

        ' These comparisons ignore case, so exist1, Tbasin1 and Tstructure1 in any casing stay on
        ' this path while every other table is filled by FillAllRelate.
        If EleDH = 1 And CSele = True Then
            If (LCase(str2) <> LCase("exist1") And UCase(str2) <> UCase("Tbasin1") And UCase(str2) <> UCase("Tstructure1")) Then
                Call FillAllRelate(db, str2, ob1)
                Exit Function
            End If
        End If

        ' Every later error jumps to L, where Resume reruns the statement that failed.
        On Error GoTo L
        With ob1
            ' Painting is turned off while cells are written one at a time.
            .Redraw = False

            ' The table name is prefix plus suffix, so a prefix of R1 with exist1 reads table
            ' R1exist1.
            str = Globalvalue & str2
            If str2 = "PAVEMENT1" Then
                qdf = db.CreateQueryDef("", "PARAMETERS pSt Text ( 255 ); select distinct st,offset,elevation,type,INDEXPUT  from " & str & " WHERE st=[pSt] ORDER BY INDEXPUT")
                qdf.Parameters("pSt").Value = ConvertPoint(RoadSection.station2.Text)
                RS = qdf.OpenRecordset
                qdf.Close()
                qdf = Nothing
                If RS.RecordCount = 0 Then Exit Function
                For i = 0 To RS.RecordCount - 1
                    If MyCsng(RS.Fields(1).Value) <> 0 Or MyCsng(RS.Fields(2).Value) <> 0 Or RS.Fields(3).Value = 41 Then
                        .row = RS.Fields("INDEXPUT").Value
                        .Col = 1 : If Not IsDBNull(RS.Fields("offset").Value) Then .Text = RS.Fields("offset").Value
                        .Col = 2 : If Not IsDBNull(RS.Fields("Elevation").Value) Then .Text = makeC(MyCsng(RS.Fields("Elevation").Value))
                        .Col = 3 : If Not IsDBNull(RS.Fields("Slope").Value) Then .Text = RS.Fields("Slope").Value
                        .Col = 4 : If Not IsDBNull(RS.Fields(3).Value) Then .Text = RS.Fields(3).Value
                        .Col = 5 : If Not IsDBNull(RS.Fields(4).Value) Then .Text = RS.Fields(4).Value
                    End If
                    RS.MoveNext()
                Next
            Else
                ' With language 2 the station, in the point form it is stored in, is matched as a
                ' parameter; otherwise stations are compared by numeric value, so "10.50" and "10.5"
                ' match.
                If language = 2 Then
                    qdf = db.CreateQueryDef("", "PARAMETERS pSt Text ( 255 ); select distinct *  from " & str & " WHERE  trim(st)=[pSt] ORDER BY INDEXPUT")
                    qdf.Parameters("pSt").Value = Trim(ConvertPoint(RoadSection.station2.Text))
                    RS = qdf.OpenRecordset
                    qdf.Close()
                    qdf = Nothing
                Else
                    RS = db.OpenRecordset("select distinct *  from " & str & " WHERE val(st)='" & Val(RoadSection.station2.Text) & "' ORDER BY INDEXPUT")
                End If
                ' An empty result closes the recordset and leaves the grid untouched.
                If RS.RecordCount = 0 Then RS.Close() : Exit Function
                ' A DAO recordset counts only the records it has visited, so moving to the last
                ' record and back makes RecordCount the full total that the loop relies on.
                RS.MoveLast()
                RS.MoveFirst()
                For i = 0 To RS.RecordCount - 1
                    ' Fields 1 to 3 are read by position, so they depend on the table's column
                    ' order. A record counts as filled when either of the first two is non-zero or
                    ' field 3 holds 41, and a record with INDEXPUT 0 never gets offset or
                    ' elevation written.
                    If ((MyCsng(RS.Fields(1).Value) <> 0 Or MyCsng(RS.Fields(2).Value) <> 0 Or RS.Fields(3).Value = 41) And RS.Fields("INDEXPUT").Value <> 0) Then
                        .row = RS.Fields("INDEXPUT").Value
                        .Col = 1 : .Text = RS.Fields("offset").Value
                        .Col = 2 : If Not IsDBNull(RS.Fields("Elevation").Value) Then .Text = makeC(MyCsng(RS.Fields("Elevation").Value))
                        ' Slope is shown only for basin and structure tables, matched regardless
                        ' of case.
                        If UCase(str2) = UCase("tbasin1") Or UCase(str2) = UCase("tstructure1") Then
                            .Col = 3 : If Not IsDBNull(RS.Fields("Slope").Value) Then .Text = RS.Fields("Slope").Value
                        End If
                    Else : .row = RS.Fields("INDEXPUT").Value
                        ' Other records still select their row, so the cover and wall columns
                        ' below land there.
                        .Col = 3
                    End If
                    ' This case-sensitive test decides which tables get cover and wall columns,
                    ' and the whole block needs Cover to be non-null.
                    If str2 <> "exist1" Then
                        .Col = 4 : If Not IsDBNull(RS.Fields("Cover").Value) Then
                            ' Row 41 shows only the block cover: Cover 6 gives 6-Block, and
                            ' anything else blanks the cell.
                            If .row = 41 Then
                                If RS.Fields("Cover").Value = 6 Then
                                    .Text = "6-Block"
                                Else : .Text = ""
                                End If
                            Else
                                ' Codes 0 to 9 become number-label text, so Cover 3 shows
                                ' 3-Sidewalk; any other code leaves the cell as it was.
                                Select Case RS.Fields("Cover").Value
                                    Case 0 : .Text = ("0-None")
                                    Case 1 : .Text = ("1-Asphalt")
                                    Case 2 : .Text = ("2-Contours")
                                    Case 3 : .Text = ("3-Sidewalk")
                                    Case 4 : .Text = ("4-Garden")
                                    Case 5 : .Text = ("5-Break")
                                    Case 6 : .Text = ("6-Block")
                                    Case 7 : .Text = ("7-In cut only")
                                    Case 8 : .Text = ("8-In fill only")
                                    Case 9 : .Text = ("9-General")
                                End Select
                            End If
                            ' Column 5 gets a default (blank on row 41, 0-None elsewhere), which a
                            ' wallblock value replaces unless it is a lone slash.
                            .Col = 5
                            If .row = 41 Then
                                .Text = ("")
                            Else
                                .Text = ("0-None")
                            End If

                            If Not IsDBNull(RS.Fields("wallblock").Value) Then
                                If RS.Fields("wallblock").Value <> "/" Then .text = RS.Fields("wallblock").Value
                            End If
                        End If
                        ' Only the structure1 suffix, compared case-sensitively, fills the layer
                        ' column.
                        If str2 = "structure1" Then
                            .Col = 9 : If Not IsDBNull(RS.Fields("Layers").Value) Then .Text = (RS.Fields("Layers").Value)
                        End If
                    End If
                    RS.MoveNext()
                Next
                RS.Close()
            End If
        End With
        ' Keeps normal completion from falling into the handler.
        Exit Function
L:
        Select Case Err.Number
            Case 3078
                ' Error 3078 is met by creating the section tables for the current prefix and
                ' running AddVar, then retrying the statement that failed.
                Call CreateSectTables(Globalvalue, db)
                Call AddVar()
                Resume
            Case 91
                ws = Nothing
                db = Nothing
                ' Error 91 reopens the project's .rod database in the default workspace, marks it
                ' open and retries, and because db is ByRef the caller keeps the new object.
                ws = DAODBEngine_definst.Workspaces(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True
                Resume
            Case Else
                ' Any other error is shown, and the function ends with whatever cells were already
                ' written.
                MsgBox(Err.Description, MsgBoxStyle.Critical)
        End Select
    End Function


End Module

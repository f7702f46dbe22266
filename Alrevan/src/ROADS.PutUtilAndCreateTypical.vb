' Moves one station's utility list between a RoadSect.Utilit record, the Util grid on RoadSection
' and a per-road DAO table, and ensures a per-road "Typical" table exists. PutUtilSCREEN copies
' the record's parallel arrays, indexed 1 to Unum, into grid rows. PutUtil replaces the stored
' rows for one station with the record's named entries, and calls CreateUtil when DAO reports
' error 3078. CreateTypical first makes sect the twelfth field of strr & "Tnames", then builds
' strr & "Typical" unless it already exists. All database work goes through the shared db object.
Option Strict Off
Option Explicit On
Imports DAO

Partial Module ROADS

    ''' <summary>
    ''' Rows is set to 1 before being sized, which drops rows left from an earlier station. Row 0 is
    ''' never written, so data fills rows 1 to Unum; for example, Unum = 3 gives four rows with data
    ''' in rows 1–3.
    ''' </summary>
    Public Sub PutUtilSCREEN(ByRef u1 As RoadSect.Utilit)

        ' Any failure, such as CDbl on a non-numeric offset, skips only that statement and the
        ' fill continues.
        On Error GoTo ErrHandler
        Dim for_index As Short

        With RoadSection.Util

            .Rows = 1
            .Rows = u1.Unum + 1
            For for_index = 1 To u1.Unum

                If u1.Uname(for_index) <> "" Then
                    .set_TextMatrix(for_index, 1, u1.Uname(for_index))
                    ' Offset and diameter are formatted with makestring, while invert and depth
                    ' use makeC.
                    If u1.Uoffset(for_index) <> "" Then .set_TextMatrix(for_index, 2, GlobalStringFunctions.makestring(CDbl(u1.Uoffset(for_index)), False))
                    If u1.Uinvert(for_index) <> "" Then .set_TextMatrix(for_index, 3, GlobalStringFunctions.makeC(CDbl(u1.Uinvert(for_index))))
                    If u1.Udepth(for_index) <> "" Then .set_TextMatrix(for_index, 4, GlobalStringFunctions.makeC(CDbl(u1.Udepth(for_index))))
                    If u1.Udia(for_index) <> "" Then .set_TextMatrix(for_index, 5, GlobalStringFunctions.makestring(CDbl(u1.Udia(for_index)), False))
                    ' A non-empty Usize overwrites the diameter just put in column 5, matching how
                    ' PutUtil stores diam.
                    If u1.Usize(for_index) <> "" Then .set_TextMatrix(for_index, 5, u1.Usize(for_index))
                    If u1.UBlock(for_index) <> "" Then
                        ' Column 7 keeps the raw block text and column 6 gets a coded label. Any
                        ' text other than "Break point", "Edges" or "Ed. attachment" becomes
                        ' "1-Block".
                        .set_TextMatrix(for_index, 7, u1.UBlock(for_index))
                        If u1.UBlock(for_index) = "Break point" Then
                            .set_TextMatrix(for_index, 6, "2-Break")
                        Else
                            If u1.UBlock(for_index) = "" Then
                                .set_TextMatrix(for_index, 6, "0-None")
                            Else
                                If u1.UBlock(for_index) = "Edges" Then
                                    .set_TextMatrix(for_index, 6, "3-Edges")
                                Else
                                    If u1.UBlock(for_index) = "Ed. attachment" Then
                                        .set_TextMatrix(for_index, 6, "4-Ed. attachment")
                                    Else
                                        .set_TextMatrix(for_index, 6, "1-Block")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Next
            ' The grid keeps at least 8 rows (header plus seven) even when the list is shorter.
            If .Rows < 8 Then .Rows = 8
            If .Rows = CObj(Nothing) Then .Rows = .Rows + 1
        End With


        Exit Sub
ErrHandler:
        Resume Next
        Dim z As Object = 0
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Works as delete-then-insert, so saving the same station again replaces its rows instead of
    ''' adding to them. An empty strr returns before any database access.
    ''' </summary>
    Public Sub PutUtil(ByRef strr As String, ByRef St5 As Single, ByRef u1 As RoadSect.Utilit)


        On Error GoTo ErrHandler

        Dim for_index As Object
        Dim rs2 As DAO.Recordset
        Dim Rs1 As Object
        Dim name As String

        If strr = "" Then Exit Sub

        name = strr & "utilities"

        ' When FindDbTable returns False for the block field, AddFieldToDbTable is asked for a
        ' 255-character text field named block.
        If somefunc.FindDbTable(name, "block") = False Then
            Rs1 = somefunc.AddFieldToDbTable("block", name, DAO.DataTypeEnum.dbText, 255)

        End If

        ' The station is matched as text, so 12.5 becomes '12.5'. The delete runs before the Unum
        ' check, so a record with no utilities clears that station.
        db.Execute("delete * from  " & name & " WHERE st= trim$('" & CStr(St5) & "') ; ")

        If u1.Unum = 0 Then
            Exit Sub
        End If



        ' The recordset is opened on the just-emptied station and is used only to append rows.
        rs2 = db.OpenRecordset("select  * from  " & name & " WHERE st= trim$('" & CStr(St5) & "') order by indexput; ")

        For for_index = 1 To u1.Unum
            ' Entries with a blank name are skipped, but INDEXPUT keeps the array position. For
            ' example, entries 1 and 3 are stored with indexput 1 and 3.
            If u1.Uname(for_index) <> "" Then
                rs2.AddNew()
                rs2.Fields("st").Value = St5
                rs2.Fields("Name1").Value = u1.Uname(for_index)
                rs2.Fields("offset").Value = u1.Uoffset(for_index)
                rs2.Fields("ilevel").Value = u1.Uinvert(for_index)
                rs2.Fields("depth").Value = u1.Udepth(for_index)
                rs2.Fields("diam").Value = u1.Udia(for_index)
                If u1.Usize(for_index) <> "" Then rs2.Fields("diam").Value = u1.Usize(for_index)

                rs2.Fields("INDEXPUT").Value = for_index
                If u1.UBlock(for_index) <> "" Then rs2.Fields("block").Value = u1.UBlock(for_index)
                rs2.Update(, False)
            End If

        Next
        rs2.Close()

        Exit Sub
ErrHandler:
        ' DAO error 3078 means the table or query was not found; CreateUtil is called with
        ' strr and execution resumes after the failing statement.
        If Err.Number = 3078 Then
            CreateUtil(strr)
        End If
        Resume Next
        Dim z As Object = 0
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Runs in two stages: it repairs the Tnames layout, then creates the Typical table.
    ''' </summary>
    Public Function CreateTypical(ByRef strr As String) As Object

        On Error GoTo ErrHandler

        Dim IndexDBCreated As Object
        Dim RsNew As DAO.TableDef
        Dim RsNewFieldName As DAO.Field
        Dim RsNewFieldxo As DAO.Field
        Dim RsNewFieldyo As DAO.Field
        Dim RsNewFieldDES As DAO.Field
        Dim RsNewFieldElevation As DAO.Field
        Dim RsNewFieldCover As DAO.Field
        Dim rsnewfieldwallblock As DAO.Field
        Dim rsnewfieldslope As DAO.Field
        Dim for_index As Short

        Dim rs1 As Field
        Dim table As TableDef

        ' With fewer than 12 fields, sect is appended as 20-character text that accepts empty
        ' strings.
        If db.TableDefs.Item(strr & "Tnames").Fields.Count < 12 Then
            table = db.TableDefs.Item(strr & "Tnames")
            table.Fields.Append(table.CreateField("sect", DAO.DataTypeEnum.dbText, 20))
            table.Fields!sect.AllowZeroLength = True
            table = Nothing
        Else
            ' With 12 or more fields and index 11 not named sect, the field named range is
            ' deleted, and sect is appended only if the count drops below 12. For example, 12
            ' fields become 11, then 12 again with sect last.
            If Trim(db.TableDefs.Item(strr & "Tnames").Fields(11).Name) <> Trim("sect") Then
                db.TableDefs.Item(strr & "Tnames").Fields.Delete(Trim("range"))
                If db.TableDefs.Item(strr & "Tnames").Fields.Count < 12 Then
                    table = db.TableDefs.Item(strr & "Tnames")
                    table.Fields.Append(table.CreateField("sect", DAO.DataTypeEnum.dbText, 20))
                    table.Fields!sect.AllowZeroLength = True
                    table = Nothing
                End If
            End If
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Returns early when a table named strr & "Typical" exists, compared
        ' case-insensitively.
        For for_index = 0 To db.TableDefs.Count - 1
            If UCase(db.TableDefs.Item(for_index).Name) = UCase(strr & "Typical") Then

                Exit Function
            End If

        Next

        ' All seven fields are 20-character text, not required, and accept zero-length values.
        ' Offset, elevation and slope are therefore stored as text, and a row may fill any subset
        ' of them.
        IndexDBCreated = db.CreateTableDef(strr & "Typical")

        RsNewFieldName = IndexDBCreated.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        RsNewFieldxo = IndexDBCreated.CreateField("offset", DAO.DataTypeEnum.dbText, 20)
        RsNewFieldyo = IndexDBCreated.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
        RsNewFieldDES = IndexDBCreated.CreateField("indexput", DAO.DataTypeEnum.dbText, 20)
        RsNewFieldCover = IndexDBCreated.CreateField("Cover", DAO.DataTypeEnum.dbText, 20)
        rsnewfieldwallblock = IndexDBCreated.CreateField("wallblock", DAO.DataTypeEnum.dbText, 20)
        rsnewfieldslope = IndexDBCreated.CreateField("slope", DAO.DataTypeEnum.dbText, 20)


        RsNewFieldName.Required = False
        RsNewFieldxo.Required = False
        RsNewFieldyo.Required = False
        RsNewFieldDES.Required = False
        RsNewFieldCover.Required = False
        rsnewfieldwallblock.Required = False
        rsnewfieldslope.Required = False
        RsNewFieldName.AllowZeroLength = True
        RsNewFieldxo.AllowZeroLength = True
        RsNewFieldyo.AllowZeroLength = True
        RsNewFieldDES.AllowZeroLength = True
        RsNewFieldCover.AllowZeroLength = True
        rsnewfieldwallblock.AllowZeroLength = True
        rsnewfieldslope.AllowZeroLength = True


        IndexDBCreated.Fields.Append(RsNewFieldName)
        IndexDBCreated.Fields.Append(RsNewFieldxo)
        IndexDBCreated.Fields.Append(RsNewFieldyo)
        IndexDBCreated.Fields.Append(RsNewFieldDES)
        IndexDBCreated.Fields.Append(RsNewFieldCover)
        IndexDBCreated.Fields.Append(rsnewfieldwallblock)
        IndexDBCreated.Fields.Append(rsnewfieldslope)

        ' The fields must be appended before this line, because the table is persisted only when
        ' added to TableDefs.
        db.TableDefs.Append(IndexDBCreated)


        Exit Function
' Any error ends the function silently. For example, a missing Tnames table makes Item fail, and
' no Typical table is created.
ErrHandler:
        Dim z As Object = 0

    End Function

End Module

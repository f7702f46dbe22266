' Maintains road-section tables in a DAO database whose names are built from a prefix. One routine
' makes sure the "attach" table exists with its full set of left/right text columns. Two others
' write the contents of grid controls on the roadsection form into per-station tables named from
' the shared Globalvalue prefix, using the db database object. Each grid writer first deletes the
' current station's rows and then writes fresh ones, so saving the same station again replaces its
' data rather than duplicating it. Errors are handled with On Error jumps that either skip the
' failing step or, in UpdateTypicalD, build what is missing and retry.
Imports Alrevan.cadobject
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports stdole

Partial Module ROADS

    ''' <summary>
    ''' Ensures the table named strr plus "attach" has all 38 columns, either by extending an
    ''' existing table or by building a new one; the result is 0 if any step raised an error, and is
    ''' otherwise never assigned.
    ''' </summary>
    Public Function CreateSectSuper2(ByRef strr As String, ByRef db As DAO.Database)
        Dim I
        Dim w(42) As DAO.Field
        ' A failing step sets the result to 0 and execution continues with the following
        ' statement, so later steps still run.
        On Error GoTo käyn
        For I = 0 To db.TableDefs.Count - 1
            ' Names are compared in upper case, so a table saved as "ABCAttach" matches a prefix
            ' of "abc".
            If UCase(db.TableDefs(I).Name) = UCase(strr & "attach") Then
                ' Worked number: a table in the shorter layout has 22 fields (left1 to left10,
                ' right1 to right10, lastl, lastr), which is below 23, so only the 16 columns
                ' left11 to right18 are appended; a table with 23 or more fields is left as it is.
                If db.TableDefs(I).Fields.Count < 23 Then
                    With db.TableDefs(strr & "attach")
                        .Fields.Append(.CreateField("left11", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left12", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left13", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left14", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left15", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left16", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left17", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("left18", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right11", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right12", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right13", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right14", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right15", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right16", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right17", DAO.DataTypeEnum.dbText, 10))
                        .Fields.Append(.CreateField("right18", DAO.DataTypeEnum.dbText, 10))
                        ' The appended text columns must accept empty strings so that blank grid
                        ' cells can be stored in them.
                        For J As Short = 11 To 18
                            .Fields("left" & J).AllowZeroLength = True
                            .Fields("right" & J).AllowZeroLength = True
                        Next
                    End With
                    Exit Function
                Else
                    Exit Function
                End If
            End If
        Next
        ' Any table FindDbTable reports under this name is dropped before the new definition is
        ' built.
        If FindDbTable(strr & "attach", "") Then db.TableDefs.Delete(Trim(strr & "attach"))
        Dim tabl2 = db.CreateTableDef(strr & "attach")
        ' Fields are staged in w(1) to w(38); w(21) and w(22) are the only integer columns, and
        ' every other one is text of length 10.
        w(1) = tabl2.CreateField("left1", DAO.DataTypeEnum.dbText, 10)
        w(2) = tabl2.CreateField("left2", DAO.DataTypeEnum.dbText, 10)
        w(3) = tabl2.CreateField("left3", DAO.DataTypeEnum.dbText, 10)
        w(4) = tabl2.CreateField("left4", DAO.DataTypeEnum.dbText, 10)
        w(5) = tabl2.CreateField("left5", DAO.DataTypeEnum.dbText, 10)
        w(6) = tabl2.CreateField("left6", DAO.DataTypeEnum.dbText, 10)
        w(7) = tabl2.CreateField("left7", DAO.DataTypeEnum.dbText, 10)
        w(8) = tabl2.CreateField("left8", DAO.DataTypeEnum.dbText, 10)
        w(9) = tabl2.CreateField("left9", DAO.DataTypeEnum.dbText, 10)
        w(10) = tabl2.CreateField("left10", DAO.DataTypeEnum.dbText, 10)
        w(11) = tabl2.CreateField("right1", DAO.DataTypeEnum.dbText, 10)
        w(12) = tabl2.CreateField("right2", DAO.DataTypeEnum.dbText, 10)
        w(13) = tabl2.CreateField("right3", DAO.DataTypeEnum.dbText, 10)
        w(14) = tabl2.CreateField("right4", DAO.DataTypeEnum.dbText, 10)
        w(15) = tabl2.CreateField("right5", DAO.DataTypeEnum.dbText, 10)
        w(16) = tabl2.CreateField("right6", DAO.DataTypeEnum.dbText, 10)
        w(17) = tabl2.CreateField("right7", DAO.DataTypeEnum.dbText, 10)
        w(18) = tabl2.CreateField("right8", DAO.DataTypeEnum.dbText, 10)
        w(19) = tabl2.CreateField("right9", DAO.DataTypeEnum.dbText, 10)
        w(20) = tabl2.CreateField("right10", DAO.DataTypeEnum.dbText, 10)
        w(21) = tabl2.CreateField("lastl", DAO.DataTypeEnum.dbInteger)
        w(22) = tabl2.CreateField("lastr", DAO.DataTypeEnum.dbInteger)
        w(23) = tabl2.CreateField("left11", DAO.DataTypeEnum.dbText, 10)
        w(24) = tabl2.CreateField("left12", DAO.DataTypeEnum.dbText, 10)
        w(25) = tabl2.CreateField("left13", DAO.DataTypeEnum.dbText, 10)
        w(26) = tabl2.CreateField("left14", DAO.DataTypeEnum.dbText, 10)
        w(27) = tabl2.CreateField("left15", DAO.DataTypeEnum.dbText, 10)
        w(28) = tabl2.CreateField("left16", DAO.DataTypeEnum.dbText, 10)
        w(29) = tabl2.CreateField("left17", DAO.DataTypeEnum.dbText, 10)
        w(30) = tabl2.CreateField("left18", DAO.DataTypeEnum.dbText, 10)
        w(31) = tabl2.CreateField("right11", DAO.DataTypeEnum.dbText, 10)
        w(32) = tabl2.CreateField("right12", DAO.DataTypeEnum.dbText, 10)
        w(33) = tabl2.CreateField("right13", DAO.DataTypeEnum.dbText, 10)
        w(34) = tabl2.CreateField("right14", DAO.DataTypeEnum.dbText, 10)
        w(35) = tabl2.CreateField("right15", DAO.DataTypeEnum.dbText, 10)
        w(36) = tabl2.CreateField("right16", DAO.DataTypeEnum.dbText, 10)
        w(37) = tabl2.CreateField("right17", DAO.DataTypeEnum.dbText, 10)
        w(38) = tabl2.CreateField("right18", DAO.DataTypeEnum.dbText, 10)
        ' All 38 fields are made optional, allowed to be empty and appended in index order, so a
        ' new table ends with left11 to right18 after lastl and lastr, the same order an extended
        ' table gets.
        For I = 1 To 38
            w(I).Required = False
        Next
        For I = 1 To 38
            w(I).AllowZeroLength = True
        Next
        For I = 1 To 38
            tabl2.Fields.Append(w(I))
        Next
        ' The table becomes part of the database only here, after all its fields have been
        ' appended.
        db.TableDefs.Append(tabl2)
        Exit Function
käyn:
        CreateSectSuper2 = 0
        Resume Next
    End Function
    ''' <summary>
    ''' Saves the edge-slope grid for the station in station2 into the prefix plus "EdgeSlopes";
    ''' nothing is written when the prefix or the station is empty.
    ''' </summary>
    Public Sub UpdateEdgeSlopes()
        On Error GoTo exx
        If Globalvalue = "" Then Exit Sub
        Dim n
        Dim tcol1 As Short, trow1 As Short
        tcol1 = roadsection.EdgeSlopes.col
        trow1 = roadsection.EdgeSlopes.row
        ' Redraw stays off while the grid cursor is moved to read cells, and is turned back on
        ' after the save.
        roadsection.EdgeSlopes.Redraw = False
        Dim uyt As String, rst As DAO.Recordset
        uyt = Globalvalue & "EdgeSlopes"
        If roadsection.station2.Text <> "" Then
            ' The parameter query removes the existing rows for the trimmed station, so the AddNew
            ' below leaves one current row for it.
            Dim qdf As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; delete * from  " & uyt & "  where st= pSt")
            qdf.Parameters("pSt").Value = Trim(roadsection.station2.Text)
            qdf.Execute()
            qdf.Close()
            rst = db.OpenRecordset("select * from  " & uyt & "  ")
            rst.AddNew()
            rst.Fields("st").Value = Trim(roadsection.station2.Text)
            With roadsection.EdgeSlopes
                ' Cell mapping: rows 2 and 3 fill the lc and lf fields, rows 5 and 6 fill rc and
                ' rf; column 1 is height, 2 is slope, 3 is space, and row 4 is not read.
                .row = 2 : .col = 1
                rst.Fields("lcheight").Value = .Text
                .row = 2 : .col = 2
                rst.Fields("lcslope").Value = .Text

                .row = 2 : .col = 3
                rst.Fields("lcspace").Value = .Text
 
                .row = 3 : .col = 1
                rst.Fields("lfHeight").Value = .Text
                .row = 3 : .col = 2
                rst.Fields("lfslope").Value = .Text
                .row = 3 : .col = 3
                rst.Fields("lfspace").Value = .Text
 

                .row = 5 : .col = 1
                rst.Fields("rcheight").Value = .Text
                .row = 5 : .col = 2
                rst.Fields("rcslope").Value = .Text
                .row = 5 : .col = 3
                rst.Fields("rcspace").Value = .Text

                .row = 6 : .col = 1
                rst.Fields("rfheight").Value = .Text
                .row = 6 : .col = 2
                rst.Fields("rfslope").Value = .Text
                .row = 6 : .col = 3
                rst.Fields("rfspace").Value = .Text
   
                ' Commits the new row before the recordset is closed.
                rst.Update(1, 0)
                rst.Close()
             
            End With
        End If
        roadsection.EdgeSlopes.Redraw = True
        Exit Sub
' Resume Next continues after the failing statement, so a field that cannot be set is skipped and
' the rest of the row is still written.
exx:
        Resume Next
        roadsection.EdgeSlopes.Redraw = True
        n = 0

    End Sub

    'المقاطع النمطية 

    Public Sub UpdateTypicalD()

        ' Clears the rows for the station in station3 from the prefix plus "Tbasin1", then passes
        ' the TpDes grid, the table suffix and the station text to UpdateRelateTYP to write the
        ' grid.
        On Error GoTo exx
        If Globalvalue = "" Then Exit Sub

        Dim tcol2 As Short, trow2 As Short
        tcol2 = roadsection.TpDes.col
        trow2 = roadsection.TpDes.row
        roadsection.TpDes.Redraw = False
        Dim str As String
        str = Globalvalue & "Tbasin1"

        If roadsection.station3.Text <> "" Then
            Dim qdf As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; delete * from  " & str & " where st=pSt ;")
            qdf.Parameters("pSt").Value = Trim(roadsection.station3.Text)
            qdf.Execute()
        End If
        ' Runs even when station3 is empty; in that case only the delete is skipped.
        UpdateRelateTYP(roadsection.TpDes, "Tbasin1", roadsection.station3.Text)
        roadsection.TpDes.Redraw = True

        Exit Sub


exx:
        ' Error 438 (object does not support the property or method) calls AddTosmooth, and Resume
        ' retries the statement that failed.
        If Err.Number = 438 Then
            AddTosmooth()
            Resume

        ElseIf Err.Number = 3078 Then

            ' DAO error 3078 means the input table or query was not found; CreateSectTp builds the
            ' tables for the prefix and the failing statement is retried.
            CreateSectTp(Globalvalue, db)
            Resume
        Else
            ' Any other error restores redraw and abandons the save.
            roadsection.TpDes.Redraw = True
            Exit Sub
        End If

    End Sub
End Module

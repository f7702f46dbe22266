' Sets up and fills the road-section data: it creates the per-prefix edge-slope table, rewrites
' one station's typical-structure rows from a grid, and numbers grid rows. Table names are built
' by prepending a prefix string (strr or Globalvalue) to a fixed suffix, so each prefix gets its
' own tables in the shared db. UpdateTypicalS retries after creating missing pieces, so it can run
' before its table exists. Fillnums and Fillnums5 write the same -40 to 40 offsets into column 0,
' either for all twelve section grids or for one grid passed in.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Math

Imports ADODB

Imports DAO
Imports Scripting


Partial Module ROADS
    ''' <summary>
    ''' Returns 0 only when an error is trapped; when the table already exists or is created, no
    ''' result is assigned, so callers get Nothing in both cases and cannot tell them apart.
    ''' </summary>
    Public Function CreateEdgeSlopes(ByRef strr As String) As Object
        Dim slp As DAO.Field
        Dim spc As DAO.Field
        Dim h As DAO.Field
        Dim hs As DAO.Field
        Dim inc As DAO.Field
        Dim inpr As DAO.Field
        Dim spcair As DAO.Field
        Dim SlpAR As DAO.Field
        Dim Hoff As DAO.Field
        Dim sdadab As DAO.Field
        Dim pledge As DAO.Field
        Dim spcGround As DAO.Field
        Dim BA As DAO.Field
        Dim retVal As Object

        On Error GoTo err_
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Dim i As Short, s As Object

        ' Table names are compared case-insensitively, so an existing "XEDGESLOPES" stops creation
        ' of "XEdgeslopes" and the call becomes a no-op.
        For i = 0 To db.TableDefs.Count - 1
            If VB.UCase(db.TableDefs.Item(i).Name) = VB.UCase(strr & "Edgeslopes") Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Function
            End If
        Next
        s = db.CreateTableDef(strr & "Edgeslopes")
        ' The variable names do not match the columns they create; the string arguments define the
        ' schema: height, slope and space for each of lc, rc, lf and rf, plus st, as 13 text
        ' fields of width 20.
        inpr = s.CreateField("lcheight", DAO.DataTypeEnum.dbText, 20)
        hs = s.CreateField("lcslope", DAO.DataTypeEnum.dbText, 20)
        spcair = s.CreateField("lcspace", DAO.DataTypeEnum.dbText, 20)
        Hoff = s.CreateField("rcheight", DAO.DataTypeEnum.dbText, 20)
        SlpAR = s.CreateField("rcslope", DAO.DataTypeEnum.dbText, 20)
        spc = s.CreateField("rcspace", DAO.DataTypeEnum.dbText, 20)
        h = s.CreateField("lfheight", DAO.DataTypeEnum.dbText, 20)
        sdadab = s.CreateField("lfslope", DAO.DataTypeEnum.dbText, 20)
        slp = s.CreateField("lfspace", DAO.DataTypeEnum.dbText, 20)
        inc = s.CreateField("rfheight", DAO.DataTypeEnum.dbText, 20)
        pledge = s.CreateField("rfslope", DAO.DataTypeEnum.dbText, 20)
        spcGround = s.CreateField("rfspace", DAO.DataTypeEnum.dbText, 20)
        BA = s.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        ' Every field is optional and accepts empty strings, so a row can be saved with any of its
        ' cells left blank.
        inpr.Required = 0
        hs.Required = 0
        spcair.Required = 0
        Hoff.Required = 0
        SlpAR.Required = 0
        spc.Required = 0
        h.Required = 0
        sdadab.Required = 0
        slp.Required = 0
        inc.Required = 0
        pledge.Required = 0
        spcGround.Required = 0
        BA.Required = 0
        inpr.AllowZeroLength = 1
        hs.AllowZeroLength = 1
        spcair.AllowZeroLength = 1
        Hoff.AllowZeroLength = 1
        SlpAR.AllowZeroLength = 1
        spc.AllowZeroLength = 1
        h.AllowZeroLength = 1
        sdadab.AllowZeroLength = 1
        slp.AllowZeroLength = 1
        inc.AllowZeroLength = 1
        pledge.AllowZeroLength = 1
        spcGround.AllowZeroLength = 1
        BA.AllowZeroLength = 1

        ' DAO requires each field to be appended to the TableDef before the TableDef itself is
        ' appended to db.TableDefs; appending the table first would fail.
        s.Fields.Append(inpr)
        s.Fields.Append(hs)
        s.Fields.Append(spcair)
        s.Fields.Append(Hoff)
        s.Fields.Append(SlpAR)
        s.Fields.Append(spc)
        s.Fields.Append(h)
        s.Fields.Append(sdadab)
        s.Fields.Append(slp)
        s.Fields.Append(inc)
        s.Fields.Append(pledge)
        s.Fields.Append(spcGround)
        s.Fields.Append(BA)
        db.TableDefs.Append(s)

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Function
err_:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        retVal = 0
        CreateEdgeSlopes = retVal
    End Function
    Public Sub UpdateTypicalS()
        Dim mySQL As String
        On Error GoTo ErrCaption
        If Globalvalue = "" Then Exit Sub
        Dim i As Short, j As Short
        i = RoadSection.TpStruc.col
        j = RoadSection.TpStruc.row
        ' Repainting is suspended while the grid is read and restored on both the normal and error
        ' paths.
        RoadSection.TpStruc.Redraw = False
        mySQL = Globalvalue & "Tstructure1"
        If RoadSection.Station3.Text <> "" Then
            ' Single quotes in the station text are doubled so the SQL literal stays valid; for
            ' example O'Neil becomes O''Neil. Clearing the station's old rows first means
            ' UpdateRelateTYP's writes replace them instead of duplicating them.
            db.Execute("delete * from  " & mySQL & "  where st='" & VB.Replace(VB.Trim(RoadSection.Station3.Text), "'", "''") & "' ;")
        End If
        UpdateRelateTYP(RoadSection.TpStruc, "Tstructure1", RoadSection.Station3.Text)
        RoadSection.TpStruc.Redraw = True
        Exit Sub
ErrCaption:
        Err()
        ' Resume retries the statement that failed, so after AddTosmooth or CreateSectTp runs, the
        ' delete or update is attempted again.
        If Err.Number = 438 Then
            AddTosmooth()
            Resume
        End If
        ' Any error code not handled here is reported, and grid redraw is turned back on.
        If Err.Number = 3078 Then
            CreateSectTp(Globalvalue, db)
            Resume
        End If
        RoadSection.TpStruc.Redraw = True
        ERH(Err)
    End Sub
    Public Function Fillnums() As Object
        On Error GoTo ERH
        Dim cr As Short, curr As Short

        ' Row 1 receives -40, row 41 receives 0 and row 81 receives 40, because curr rises by one
        ' per row.
        curr = -40

        With RoadSection
            ' Column 0 is set once before the loop; each Text assignment writes to the cell at the
            ' grid's current row and column.
            .Basin.col = 0
            .Structure_Renamed.col = 0
            .Pavement.col = 0
            .Exist.col = 0
            .ExistInsert.col = 0
            .DesInsert.col = 0
            .StructInsert.col = 0
            .ExistInsertR.col = 0
            .DesInsertR.col = 0
            .StructInsertR.col = 0
            .TpDes.col = 0
            .TpStruc.col = 0
            For cr = 1 To 81
                .Basin.row = cr
                .Structure_Renamed.row = cr
                .Pavement.row = cr
                .Exist.row = cr
                .TpDes.row = cr
                .TpStruc.row = cr
                .ExistInsert.row = cr
                .DesInsert.row = cr
                .StructInsert.row = cr
                .ExistInsertR.row = cr
                .DesInsertR.row = cr
                .StructInsertR.row = cr
                .Basin.Text = curr
                .Structure_Renamed.Text = curr
                .Pavement.Text = curr
                .Exist.Text = curr
                .ExistInsert.Text = curr
                .DesInsert.Text = curr
                .StructInsert.Text = curr
                .ExistInsertR.Text = curr
                .DesInsertR.Text = curr
                .StructInsertR.Text = curr
                .TpDes.Text = curr
                .TpStruc.Text = curr
                curr = curr + 1
            Next
        End With
        Exit Function
ERH:
        ERH(Err)
    End Function
    ''' <summary>
    ''' Writes the same -40 to 40 sequence into column 0, rows 1 to 81, of any grid passed in.
    ''' Redraw is turned off during the fill, and calls are resolved at run time. The function has
    ''' no error handler and assigns no result.
    ''' </summary>
    Public Function Fillnums5(ByRef ob1 As Object) As Object
        Dim cc As Short, cr As Object

        cc = -40
        With ob1
            .Redraw = False
            .Col = 0
            For cr = 1 To 81
                .row = cr
                .Text = cc
                cc = cc + 1
            Next
            .Redraw = True
        End With
    End Function

End Module

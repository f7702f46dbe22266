' Makes sure two tables named from a caller-given prefix exist in the module's shared DAO database
' db, creating any that is missing. The Berma table is checked and built first, with thirteen text
' columns, then the Beside table, with seventeen. Name lookups ignore case, and an existing table
' is never rebuilt or altered. A wait cursor shows for the whole run and is reset to the default
' on every exit, and any DAO error ends the run with a message box.
Imports DAO
Imports VB = Microsoft.VisualBasic
Imports log4net
Partial Module ROADS
    ''' <summary>
    ''' strr is only read, as the table-name prefix; strr = "Road1" targets Road1Berma and
    ''' Road1Beside. No return value is ever assigned, so callers get Nothing and see the outcome
    ''' only as tables in db or as an error message.
    ''' </summary>
    Function CreateBerma(ByRef strr As String)
        ' Any failing CreateField or Append jumps straight to updateterr and skips every later
        ' step, so if the Berma table fails, Beside is never attempted.
        On Error GoTo updateterr
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim result As Object
        Dim tbl As Object
        Dim fld1 As DAO.Field
        Dim fld2 As DAO.Field
        Dim fld3 As DAO.Field
        Dim fld4 As DAO.Field
        Dim fld5 As DAO.Field
        Dim fld6 As DAO.Field
        Dim fld7 As DAO.Field
        Dim fld8 As DAO.Field
        Dim fld9 As DAO.Field
        Dim fld10 As DAO.Field
        Dim fld11 As DAO.Field
        Dim fld12 As DAO.Field
        Dim fld13 As DAO.Field
        Dim fld14 As DAO.Field
        Dim fld15 As DAO.Field
        Dim fld16 As DAO.Field
        Dim fld17 As DAO.Field
        Dim i As Short
        ' Scans every table definition and compares names in upper case, so an existing
        ' "road1berma" matches a request for Road1Berma and all Berma creation is skipped.
        For i = 0 To db.TableDefs.Count() - 1
            If UCase(db.TableDefs(i).name) = UCase(strr & "Berma") Then GoTo LVKLASSEItSe_EXISTUJE
        Next i

        ' The new definition stays in memory until db.TableDefs.Append runs after all its fields
        ' are attached, so an error before then leaves nothing in the database.
        tbl = db.CreateTableDef(strr & "Berma")
        ' Every column is Text of size 20, so each value is stored as a string of at most 20
        ' characters.
        fld1 = tbl.CreateField("lcwidth", DAO.DataTypeEnum.dbText, 20)
        fld2 = tbl.CreateField("lchieght", DAO.DataTypeEnum.dbText, 20)
        fld3 = tbl.CreateField("lcslope", DAO.DataTypeEnum.dbText, 20)
        fld4 = tbl.CreateField("rcwidth", DAO.DataTypeEnum.dbText, 20)
        fld5 = tbl.CreateField("rchieght", DAO.DataTypeEnum.dbText, 20)
        fld6 = tbl.CreateField("rcslope", DAO.DataTypeEnum.dbText, 20)
        fld7 = tbl.CreateField("lfwidth", DAO.DataTypeEnum.dbText, 20)
        fld8 = tbl.CreateField("lfhieght", DAO.DataTypeEnum.dbText, 20)
        fld9 = tbl.CreateField("lfslope", DAO.DataTypeEnum.dbText, 20)
        fld10 = tbl.CreateField("rfwidth", DAO.DataTypeEnum.dbText, 20)
        fld11 = tbl.CreateField("rfhieght", DAO.DataTypeEnum.dbText, 20)
        fld12 = tbl.CreateField("rfslope", DAO.DataTypeEnum.dbText, 20)
        fld13 = tbl.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        ' Columns are optional and accept empty strings, so a row can be saved with any of these
        ' values left blank.
        fld1.Required = False
        fld2.Required = False
        fld3.Required = False
        fld4.Required = False
        fld5.Required = False
        fld6.Required = False
        fld7.Required = False
        fld8.Required = False
        fld9.Required = False
        fld10.Required = False
        fld11.Required = False
        fld12.Required = False
        fld13.Required = False
        fld1.AllowZeroLength = True
        fld2.AllowZeroLength = True
        fld3.AllowZeroLength = True
        fld4.AllowZeroLength = True
        fld5.AllowZeroLength = True
        fld6.AllowZeroLength = True
        fld7.AllowZeroLength = True
        fld8.AllowZeroLength = True
        fld9.AllowZeroLength = True
        fld10.AllowZeroLength = True
        fld11.AllowZeroLength = True
        fld12.AllowZeroLength = True
        fld13.AllowZeroLength = True
        ' Append order fixes the table's column order: fld1 to fld12, then st last.
        tbl.Fields.Append(fld1)
        tbl.Fields.Append(fld2)
        tbl.Fields.Append(fld3)
        tbl.Fields.Append(fld4)
        tbl.Fields.Append(fld5)
        tbl.Fields.Append(fld6)
        tbl.Fields.Append(fld7)
        tbl.Fields.Append(fld8)
        tbl.Fields.Append(fld9)
        tbl.Fields.Append(fld10)
        tbl.Fields.Append(fld11)
        tbl.Fields.Append(fld12)
        tbl.Fields.Append(fld13)
        db.TableDefs.Append(tbl)

' Reached both after building the Berma table and when it already existed, so the Beside check
' runs unless an error occurred.
LVKLASSEItSe_EXISTUJE:
        For i = 0 To db.TableDefs.Count() - 1
            ' An existing Beside table means nothing is left to do; this early exit bypasses the
            ' cursor reset at the end, so it resets the cursor itself.
            If UCase(db.TableDefs(i).name) = UCase(strr & "beside") Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Function
            End If
        Next i
        tbl = db.CreateTableDef(strr & "Beside")

        fld1 = tbl.CreateField("distcl", DAO.DataTypeEnum.dbText, 20)
        fld2 = tbl.CreateField("distfl", DAO.DataTypeEnum.dbText, 20)
        fld3 = tbl.CreateField("distcr", DAO.DataTypeEnum.dbText, 20)
        fld4 = tbl.CreateField("distfr", DAO.DataTypeEnum.dbText, 20)
        fld5 = tbl.CreateField("dhcl", DAO.DataTypeEnum.dbText, 20)
        fld6 = tbl.CreateField("dhfl", DAO.DataTypeEnum.dbText, 20)
        fld7 = tbl.CreateField("dhcr", DAO.DataTypeEnum.dbText, 20)
        fld8 = tbl.CreateField("dhfr", DAO.DataTypeEnum.dbText, 20)
        fld9 = tbl.CreateField("wcl", DAO.DataTypeEnum.dbText, 20)
        fld10 = tbl.CreateField("wfl", DAO.DataTypeEnum.dbText, 20)
        fld11 = tbl.CreateField("wcr", DAO.DataTypeEnum.dbText, 20)
        fld12 = tbl.CreateField("wfr", DAO.DataTypeEnum.dbText, 20)
        ' fld14 to fld17 are used before fld13 is filled with st, and the appends below put them
        ' ahead of st. The columns run fld1 to fld12, then fld14 to fld17, then st, seventeen in
        ' all.
        fld14 = tbl.CreateField("slpcl", DAO.DataTypeEnum.dbText, 20)
        fld15 = tbl.CreateField("slpfl", DAO.DataTypeEnum.dbText, 20)
        fld16 = tbl.CreateField("slpcr", DAO.DataTypeEnum.dbText, 20)
        fld17 = tbl.CreateField("slpfr", DAO.DataTypeEnum.dbText, 20)
        fld13 = tbl.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        fld1.Required = False
        fld2.Required = False
        fld3.Required = False
        fld4.Required = False
        fld5.Required = False
        fld6.Required = False
        fld7.Required = False
        fld8.Required = False
        fld9.Required = False
        fld10.Required = False
        fld11.Required = False
        fld12.Required = False
        fld13.Required = False
        fld1.AllowZeroLength = True
        fld2.AllowZeroLength = True
        fld3.AllowZeroLength = True
        fld4.AllowZeroLength = True
        fld5.AllowZeroLength = True
        fld6.AllowZeroLength = True
        fld7.AllowZeroLength = True
        fld8.AllowZeroLength = True
        fld9.AllowZeroLength = True
        fld10.AllowZeroLength = True
        fld11.AllowZeroLength = True
        fld12.AllowZeroLength = True
        fld14.AllowZeroLength = True
        fld15.AllowZeroLength = True
        fld16.AllowZeroLength = True
        fld17.AllowZeroLength = True
        fld13.AllowZeroLength = True
        tbl.Fields.Append(fld1)
        tbl.Fields.Append(fld2)
        tbl.Fields.Append(fld3)
        tbl.Fields.Append(fld4)
        tbl.Fields.Append(fld5)
        tbl.Fields.Append(fld6)
        tbl.Fields.Append(fld7)
        tbl.Fields.Append(fld8)
        tbl.Fields.Append(fld9)
        tbl.Fields.Append(fld10)
        tbl.Fields.Append(fld11)
        tbl.Fields.Append(fld12)
        tbl.Fields.Append(fld14)
        tbl.Fields.Append(fld15)
        tbl.Fields.Append(fld16)
        tbl.Fields.Append(fld17)
        tbl.Fields.Append(fld13)
        db.TableDefs.Append(tbl)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function
' Errors from either table's creation land here. A Berma table that was already appended stays in
' place, and nothing is retried.
updateterr:
        ' The cursor is cleared on failure as well. The error is then shown to the user.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        result = 0
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Function

End Module

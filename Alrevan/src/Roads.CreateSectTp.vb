' Rebuilds four Access tables whose names start with the prefix in strr: Tbasin1, Tstructure1,
' Tnames and TGeo. Each table is dropped, defined again field by field, and appended back to the
' database, so any rows it held are lost. Every field is optional, and nearly all of them also
' accept empty strings. Errors anywhere in the routine are skipped rather than reported, so a
' missing table or a failed step does not stop the remaining tables from being built.
Imports System.Math
Imports System.Exception
Imports log4net
Imports AxDXFINPro51.DXFPro


Partial Module ROADS

    '*********************************************************************
    Public Sub CreateSectTp(ByRef strr As String, ByRef db As DAO.Database)
        ' Any runtime error jumps to L0, which resumes at the statement after the failing one. For
        ' example, when a table does not exist yet, its Delete fails and the code goes straight on
        ' to CreateTableDef.
        On Error GoTo L0
        Dim d, td
        Dim f1, f2, f3, f4, f5, f6, f7, f8, f9, f10, f11, f12, f13 As DAO.Field
        Dim td1 As DAO.TableDef
        ' The Tnames layout built below has 12 fields (st, name, indexput, eight slop fields and
        ' sect), so a count under 12 marks a layout that lacks sect. An error here, such as the
        ' table being absent, is passed over by the handler.
        If db.TableDefs(strr & "Tnames").Fields.Count < 12 Then
            td1 = db.TableDefs(strr & "Tnames")
            td1.Fields.Append(td1.CreateField("sect", DAO.DataTypeEnum.dbText, 20))
            td1.Fields("sect").AllowZeroLength = True
            td1 = Nothing
        End If

        ' Dropping the table first lets the later Append succeed under the same name, and it
        ' discards the table's existing rows.
        db.TableDefs.Delete(Trim(strr & "Tbasin1"))
        td = db.CreateTableDef(strr & "Tbasin1")

        ' Text columns are capped at 20 characters, except Cover and wallblock, which take the DAO
        ' default text size.
        f1 = td.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        f2 = td.CreateField("offset", DAO.DataTypeEnum.dbText, 20)
        f3 = td.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
        f4 = td.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        f5 = td.CreateField("Cover", DAO.DataTypeEnum.dbText)
        f6 = td.CreateField("wallblock", DAO.DataTypeEnum.dbText)
        f7 = td.CreateField("attatch", DAO.DataTypeEnum.dbInteger)
        f8 = td.CreateField("slope", DAO.DataTypeEnum.dbText, 20)

        ' Setting Required to False lets rows be saved with any of these columns left null.
        f1.Required = False
        f2.Required = False
        f3.Required = False
        f4.Required = False
        f5.Required = False
        f6.Required = False
        f7.Required = False
        f8.Required = False


        ' attatch (f7) is the one field left out of the empty-string setting.
        f1.AllowZeroLength = True
        f2.AllowZeroLength = True
        f3.AllowZeroLength = True
        f4.AllowZeroLength = True
        f5.AllowZeroLength = True
        f6.AllowZeroLength = True
        f8.AllowZeroLength = True
        td.Fields.Append(f1)
        td.Fields.Append(f2)
        td.Fields.Append(f3)
        td.Fields.Append(f4)
        td.Fields.Append(f5)
        td.Fields.Append(f6)
        td.Fields.Append(f7)
        td.Fields.Append(f8)


        ' Append writes the completed definition into the database. After that, td and the field
        ' variables are reused for the next table.
        db.TableDefs.Append(td)
        db.TableDefs.Delete(Trim(strr & "Tstructure1"))
        td = db.CreateTableDef(strr & "Tstructure1")

        f1 = td.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        f2 = td.CreateField("offset", DAO.DataTypeEnum.dbText, 20)
        f3 = td.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
        f4 = td.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        f5 = td.CreateField("Cover", DAO.DataTypeEnum.dbText)
        f6 = td.CreateField("wallblock", DAO.DataTypeEnum.dbText)
        f7 = td.CreateField("attatch", DAO.DataTypeEnum.dbInteger)
        f8 = td.CreateField("slope", DAO.DataTypeEnum.dbText, 20)
        ' Tstructure1 repeats the Tbasin1 columns and adds a layer text column.
        f9 = td.CreateField("layer", DAO.DataTypeEnum.dbText)

        f1.Required = False
        f2.Required = False
        f3.Required = False
        f4.Required = False
        f5.Required = False
        f6.Required = False
        f7.Required = False
        f8.Required = False
        f9.Required = False


        f1.AllowZeroLength = True
        f2.AllowZeroLength = True
        f3.AllowZeroLength = True
        f4.AllowZeroLength = True
        f5.AllowZeroLength = True
        f6.AllowZeroLength = True
        f8.AllowZeroLength = True
        f9.AllowZeroLength = True
        td.Fields.Append(f1)
        td.Fields.Append(f2)
        td.Fields.Append(f3)
        td.Fields.Append(f4)
        td.Fields.Append(f5)
        td.Fields.Append(f6)
        td.Fields.Append(f7)
        td.Fields.Append(f8)
        td.Fields.Append(f9)

        db.TableDefs.Append(td)


        ' Tnames is rebuilt from scratch, so whatever rows and columns it had, including a sect
        ' column added above, give way to this 12-field layout.
        db.TableDefs.Delete(Trim(strr & "Tnames"))
        td = db.CreateTableDef(strr & "Tnames")

        f1 = td.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        f2 = td.CreateField("name", DAO.DataTypeEnum.dbText, 20)
        ' f3 is not reassigned or appended for this table, so the Tnames column order is st, name,
        ' indexput, the slop fields, then sect.
        f4 = td.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        f5 = td.CreateField("slopa", DAO.DataTypeEnum.dbText, 20)
        f6 = td.CreateField("slopb", DAO.DataTypeEnum.dbText, 20)
        f7 = td.CreateField("slopc", DAO.DataTypeEnum.dbText, 20)
        f8 = td.CreateField("slopd", DAO.DataTypeEnum.dbText, 20)
        f9 = td.CreateField("slopa1", DAO.DataTypeEnum.dbText, 20)
        f10 = td.CreateField("slopb1", DAO.DataTypeEnum.dbText, 20)
        f11 = td.CreateField("slopc1", DAO.DataTypeEnum.dbText, 20)
        f12 = td.CreateField("slopd1", DAO.DataTypeEnum.dbText, 20)
        f13 = td.CreateField("sect", DAO.DataTypeEnum.dbText, 20)

        f1.Required = False
        f2.Required = False
        f4.Required = False
        f5.Required = False
        f6.Required = False
        f7.Required = False
        f8.Required = False
        f9.Required = False
        f10.Required = False
        f11.Required = False
        f12.Required = False
        f13.Required = False

        f1.AllowZeroLength = True
        f2.AllowZeroLength = True
        f4.AllowZeroLength = True
        f5.AllowZeroLength = True
        f6.AllowZeroLength = True
        f7.AllowZeroLength = True
        f8.AllowZeroLength = True
        f9.AllowZeroLength = True
        f10.AllowZeroLength = True
        f11.AllowZeroLength = True
        f12.AllowZeroLength = True
        f13.AllowZeroLength = True
        td.Fields.Append(f1)
        td.Fields.Append(f2)
        td.Fields.Append(f4)
        td.Fields.Append(f5)
        td.Fields.Append(f6)
        td.Fields.Append(f7)
        td.Fields.Append(f8)
        td.Fields.Append(f9)
        td.Fields.Append(f10)
        td.Fields.Append(f11)
        td.Fields.Append(f12)
        td.Fields.Append(f13)
        db.TableDefs.Append(td)

        ' TGeo holds only st, geo and indexput, built the same drop-define-append way.
        db.TableDefs.Delete(Trim(strr & "TGeo"))
        td = db.CreateTableDef(strr & "TGeo")

        f1 = td.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        f2 = td.CreateField("geo", DAO.DataTypeEnum.dbText, 20)
        f3 = td.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)

        f1.Required = False
        f2.Required = False
        f3.Required = False

        f1.AllowZeroLength = True
        f2.AllowZeroLength = True
        f3.AllowZeroLength = True
        td.Fields.Append(f1)
        td.Fields.Append(f2)
        td.Fields.Append(f3)


        ' Exit Sub keeps the normal path from running into the error handler.
        db.TableDefs.Append(td)
        Exit Sub
L0:
        ' d is set only here and is not read elsewhere in this routine. Resume Next then continues
        ' after the statement that failed.
        d = 0
        Resume Next
    End Sub

End Module

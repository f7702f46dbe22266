' Adds two DAO tables to the shared database db, one ending in "Ditchl1" and one in "DitchR1",
' each prefixed by the caller's string and holding the same 24 text columns. It first scans
' db.TableDefs for a table named Globalvalue plus "Ditchl1" and returns without changes if one is
' found, so once that table exists, repeated calls add nothing. Each table is built in the same
' order: create the TableDef, create its fields, set Required and AllowZeroLength on each, append
' the fields, then append the TableDef to db. Any runtime error jumps to the handler at the end,
' which ends the function without reporting the error.
Imports System
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports DAO.DBEngine
Imports DAO.DataTypeEnum
Partial Module ROADS
    ''' <summary>
    ''' strr is the name prefix for both new tables; it is passed ByRef but only read. The function
    ''' declares no return type and never assigns a result.
    ''' </summary>
    Function CreateDitch1(ByRef strr As String)
        ' Every failure below, including a duplicate table name or a field error from DAO, goes to
        ' err_Renamed, where it is dropped, so the caller gets no signal of success or failure.
        On Error GoTo err_Renamed
        Cursor.Current = Cursors.WaitCursor

        Dim I As Short
        ' The loop checks every table definition in turn; if the collection is empty, the body
        ' never runs and creation goes ahead.
        For I = 0 To db.TableDefs.Count - 1
            ' Both names are passed through UCase, so the match ignores case; for example
            ' "PrjDITCHL1" equals "PRJditchl1". The name tested is built from Globalvalue, not
            ' strr, and only the left table is looked for; a match skips both tables.
            If UCase(db.TableDefs(I).Name) = UCase(Globalvalue & "Ditchl1") Then
                Exit Function
            End If
        Next I

        ' tdfNew has no declared type, so the CreateField and Fields calls on it are late-bound on
        ' the object returned by db.CreateTableDef.
        Dim tdfNew
        ' In VB.NET a trailing As clause applies to every name in the list, so all 24 field
        ' variables are typed DAO.Field; the same variables are reused for the second table.
        Dim fldNew, fldNew1, fldNew2, fldNew3, fldNew4, fldNew5, fldNew6, fldNew7, fldNew8, fldNew9 As DAO.Field
        Dim fldNew10, fldNew11, fldNew12, fldNew13, fldNew14, fldNew15, fldNew16, fldNew17, fldNew18, fldNew19 As DAO.Field
        Dim fldNew20, fldNew21, fldNew22, fldNew23 As DAO.Field
        ' The table definition exists only in memory until it is appended to db.TableDefs at the
        ' end of this block.
        tdfNew = db.CreateTableDef(strr & "Ditchl1")
        ' Every column is dbText, so values such as slopes, distances and depths are stored as
        ' strings of up to 20 characters.
        fldNew = tdfNew.CreateField("st", dbText, 20)
        fldNew1 = tdfNew.CreateField("SlopL", dbText, 20)
        fldNew2 = tdfNew.CreateField("SlopR", dbText, 20)
        fldNew3 = tdfNew.CreateField("Dist", dbText, 20)
        fldNew4 = tdfNew.CreateField("DistF", dbText, 20)
        fldNew5 = tdfNew.CreateField("Bottom", dbText, 20)
        fldNew6 = tdfNew.CreateField("DEPC", dbText, 20)
        fldNew7 = tdfNew.CreateField("DEPF", dbText, 20)
        fldNew8 = tdfNew.CreateField("DEPB", dbText, 20)
        ' Invert is narrower than the rest, holding at most 10 characters.
        fldNew9 = tdfNew.CreateField("Invert", dbText, 10)
        fldNew10 = tdfNew.CreateField("Dist1", dbText, 20)
        ' DepFfrom, Start, End, CheckEx and Freeze are sized 1, so each holds at most one
        ' character.
        fldNew11 = tdfNew.CreateField("DepFfrom", dbText, 1)
        fldNew12 = tdfNew.CreateField("Depedg", dbText, 20)
        fldNew13 = tdfNew.CreateField("Start", dbText, 1)
        fldNew14 = tdfNew.CreateField("End", dbText, 1)
        fldNew15 = tdfNew.CreateField("SlLC", dbText, 20)
        fldNew16 = tdfNew.CreateField("SlRC", dbText, 20)
        fldNew17 = tdfNew.CreateField("DistlF", dbText, 20)
        fldNew18 = tdfNew.CreateField("SlLF", dbText, 20)
        fldNew19 = tdfNew.CreateField("SlRF", dbText, 20)
        fldNew20 = tdfNew.CreateField("CheckEx", dbText, 1)
        fldNew21 = tdfNew.CreateField("Dh", dbText, 20)
        fldNew22 = tdfNew.CreateField("Freeze", dbText, 1)
        fldNew23 = tdfNew.CreateField("Offs", dbText, 20)

        ' No column is required, so a row may leave any field null.
        fldNew.Required = False
        fldNew1.Required = False
        fldNew2.Required = False
        fldNew3.Required = False
        fldNew4.Required = False
        fldNew5.Required = False
        fldNew6.Required = False
        fldNew7.Required = False
        fldNew8.Required = False
        fldNew9.Required = False
        fldNew10.Required = False
        fldNew11.Required = False
        fldNew12.Required = False
        fldNew13.Required = False
        fldNew14.Required = False
        fldNew15.Required = False
        fldNew16.Required = False
        fldNew17.Required = False
        fldNew18.Required = False
        fldNew19.Required = False
        fldNew20.Required = False
        fldNew21.Required = False
        fldNew22.Required = False
        fldNew23.Required = False


        ' Empty strings are accepted in every column, so a row can store "" as a value distinct
        ' from null.
        fldNew.AllowZeroLength = True
        fldNew1.AllowZeroLength = True
        fldNew2.AllowZeroLength = True
        fldNew3.AllowZeroLength = True
        fldNew4.AllowZeroLength = True
        fldNew5.AllowZeroLength = True
        fldNew6.AllowZeroLength = True
        fldNew7.AllowZeroLength = True
        fldNew8.AllowZeroLength = True
        fldNew9.AllowZeroLength = True
        fldNew10.AllowZeroLength = True
        fldNew11.AllowZeroLength = True
        fldNew12.AllowZeroLength = True
        fldNew13.AllowZeroLength = True
        fldNew14.AllowZeroLength = True
        fldNew15.AllowZeroLength = True
        fldNew16.AllowZeroLength = True
        fldNew17.AllowZeroLength = True
        fldNew18.AllowZeroLength = True
        fldNew19.AllowZeroLength = True
        fldNew20.AllowZeroLength = True
        fldNew21.AllowZeroLength = True
        fldNew22.AllowZeroLength = True
        fldNew23.AllowZeroLength = True

        ' Fields are appended in this order, which fixes the column order of the table; each name
        ' must be unique within the table or Append raises an error.
        tdfNew.Fields.Append(fldNew)
        tdfNew.Fields.Append(fldNew1)
        tdfNew.Fields.Append(fldNew2)
        tdfNew.Fields.Append(fldNew3)
        tdfNew.Fields.Append(fldNew4)
        tdfNew.Fields.Append(fldNew5)
        tdfNew.Fields.Append(fldNew6)
        tdfNew.Fields.Append(fldNew7)
        tdfNew.Fields.Append(fldNew8)
        tdfNew.Fields.Append(fldNew9)
        tdfNew.Fields.Append(fldNew10)
        tdfNew.Fields.Append(fldNew11)
        tdfNew.Fields.Append(fldNew12)
        tdfNew.Fields.Append(fldNew13)
        tdfNew.Fields.Append(fldNew14)
        tdfNew.Fields.Append(fldNew15)
        tdfNew.Fields.Append(fldNew16)
        tdfNew.Fields.Append(fldNew17)
        tdfNew.Fields.Append(fldNew18)
        tdfNew.Fields.Append(fldNew19)
        tdfNew.Fields.Append(fldNew20)
        tdfNew.Fields.Append(fldNew21)
        tdfNew.Fields.Append(fldNew22)
        tdfNew.Fields.Append(fldNew23)
        ' Appending writes the table into the database; if a table named strr plus "Ditchl1"
        ' already exists, DAO raises an error and the handler skips the right table entirely.
        db.TableDefs.Append(tdfNew)


        ' The right table repeats the left table's schema exactly: the same 24 names, sizes, order
        ' and properties.
        tdfNew = db.CreateTableDef(strr & "DitchR1")
        ' Each CreateField rebinds the shared variables to new Field objects belonging to this
        ' second TableDef.
        fldNew = tdfNew.CreateField("st", dbText, 20)
        fldNew1 = tdfNew.CreateField("SlopL", dbText, 20)
        fldNew2 = tdfNew.CreateField("SlopR", dbText, 20)
        fldNew3 = tdfNew.CreateField("Dist", dbText, 20)
        fldNew4 = tdfNew.CreateField("DistF", dbText, 20)
        fldNew5 = tdfNew.CreateField("Bottom", dbText, 20)
        fldNew6 = tdfNew.CreateField("DEPC", dbText, 20)
        fldNew7 = tdfNew.CreateField("DEPF", dbText, 20)
        fldNew8 = tdfNew.CreateField("DEPB", dbText, 20)
        fldNew9 = tdfNew.CreateField("Invert", dbText, 10)
        fldNew10 = tdfNew.CreateField("Dist1", dbText, 20)
        fldNew11 = tdfNew.CreateField("DepFfrom", dbText, 1)
        fldNew12 = tdfNew.CreateField("Depedg", dbText, 20)
        fldNew13 = tdfNew.CreateField("Start", dbText, 1)
        fldNew14 = tdfNew.CreateField("End", dbText, 1)
        fldNew15 = tdfNew.CreateField("SlLC", dbText, 20)
        fldNew16 = tdfNew.CreateField("SlRC", dbText, 20)
        fldNew17 = tdfNew.CreateField("DistlF", dbText, 20)
        fldNew18 = tdfNew.CreateField("SlLF", dbText, 20)
        fldNew19 = tdfNew.CreateField("SlRF", dbText, 20)
        fldNew20 = tdfNew.CreateField("CheckEx", dbText, 1)
        fldNew21 = tdfNew.CreateField("Dh", dbText, 20)
        fldNew22 = tdfNew.CreateField("Freeze", dbText, 1)
        fldNew23 = tdfNew.CreateField("Offs", dbText, 20)

        fldNew.Required = False
        fldNew1.Required = False
        fldNew2.Required = False
        fldNew3.Required = False
        fldNew4.Required = False
        fldNew5.Required = False
        fldNew6.Required = False
        fldNew7.Required = False
        fldNew8.Required = False
        fldNew9.Required = False
        fldNew10.Required = False
        fldNew11.Required = False
        fldNew12.Required = False
        fldNew13.Required = False
        fldNew14.Required = False
        fldNew15.Required = False
        fldNew16.Required = False
        fldNew17.Required = False
        fldNew18.Required = False
        fldNew19.Required = False
        fldNew20.Required = False
        fldNew21.Required = False
        fldNew22.Required = False
        fldNew23.Required = False


        fldNew.AllowZeroLength = True
        fldNew1.AllowZeroLength = True
        fldNew2.AllowZeroLength = True
        fldNew3.AllowZeroLength = True
        fldNew4.AllowZeroLength = True
        fldNew5.AllowZeroLength = True
        fldNew6.AllowZeroLength = True
        fldNew7.AllowZeroLength = True
        fldNew8.AllowZeroLength = True
        fldNew9.AllowZeroLength = True
        fldNew10.AllowZeroLength = True
        fldNew11.AllowZeroLength = True
        fldNew12.AllowZeroLength = True
        fldNew13.AllowZeroLength = True
        fldNew14.AllowZeroLength = True
        fldNew15.AllowZeroLength = True
        fldNew16.AllowZeroLength = True
        fldNew17.AllowZeroLength = True
        fldNew18.AllowZeroLength = True
        fldNew19.AllowZeroLength = True
        fldNew20.AllowZeroLength = True
        fldNew21.AllowZeroLength = True
        fldNew22.AllowZeroLength = True
        fldNew23.AllowZeroLength = True

        tdfNew.Fields.Append(fldNew)
        tdfNew.Fields.Append(fldNew1)
        tdfNew.Fields.Append(fldNew2)
        tdfNew.Fields.Append(fldNew3)
        tdfNew.Fields.Append(fldNew4)
        tdfNew.Fields.Append(fldNew5)
        tdfNew.Fields.Append(fldNew6)
        tdfNew.Fields.Append(fldNew7)
        tdfNew.Fields.Append(fldNew8)
        tdfNew.Fields.Append(fldNew9)
        tdfNew.Fields.Append(fldNew10)
        tdfNew.Fields.Append(fldNew11)
        tdfNew.Fields.Append(fldNew12)
        tdfNew.Fields.Append(fldNew13)
        tdfNew.Fields.Append(fldNew14)
        tdfNew.Fields.Append(fldNew15)
        tdfNew.Fields.Append(fldNew16)
        tdfNew.Fields.Append(fldNew17)
        tdfNew.Fields.Append(fldNew18)
        tdfNew.Fields.Append(fldNew19)
        tdfNew.Fields.Append(fldNew20)
        tdfNew.Fields.Append(fldNew21)
        tdfNew.Fields.Append(fldNew22)
        tdfNew.Fields.Append(fldNew23)
        ' This line is reached only after the left table was written, so an error here leaves the
        ' left table in place without the right one.
        db.TableDefs.Append(tdfNew)

        ' This is the normal exit, which keeps the success path from falling into the handler.
        Exit Function
' The handler only sets a local to 0 and returns, leaving in the database any table already
' appended.
err_Renamed:
        Dim ty
        ty = 0
    End Function
End Module

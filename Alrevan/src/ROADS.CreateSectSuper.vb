' Makes sure a DAO database holds two tables named from a prefix plus "Super" and "attach", either
' by widening an older Super table or by building both tables from scratch. It first scans the
' table list for the Super table. If that table is found, the code only adds missing columns to it
' and returns, and the attach table is not touched. If it is not found, the code drops and
' rebuilds Super and then attach, each from a fixed list of mostly 10-character text columns. One
' error handler resumes after any failing statement, so deleting a table that does not exist does
' not stop the rebuild.
Imports DAO

Partial Module ROADS

    ''' <summary>
    ''' strr is the table-name prefix, so a strr of "Road1" works on "Road1Super" and "Road1attach".
    ''' The function never assigns a return value.
    ''' </summary>
    Public Function CreateSectSuper(ByRef strr As String, ByRef db As DAO.Database)
        Dim qdf As DAO.TableDef

        ' These are declared As Object, so the loop counter and field lookups are late-bound.
        Dim I As Object, p As Object, javu As Object
        ' fYi is indexed from 1; slot 0 is never filled. The same array is reused for both tables.
        Dim fYi(0 To 42) As DAO.Field, fYt1 As DAO.Field
        Dim ff As String, fi As Object, fS As Object
        ' Every runtime error jumps to err_, which resumes at the next statement. A failing step
        ' is therefore skipped instead of ending the function.
        On Error GoTo err_

        For I = 0 To db.TableDefs.Count - 1
            ' Both names are upper-cased, so "road1SUPER" still matches a strr of "Road1".
            If UCase(db.TableDefs(I).Name) = UCase(strr & "Super") Then
                ' A full rebuild gives Super 43 columns: st plus 42 more. The older layout stops
                ' at Title, which makes 27 columns, so a count below 28 marks that layout. After
                ' the 16 appends below it has 43, so later calls take the Else branch and return
                ' at once.
                If db.TableDefs(I).Fields.Count < 28 Then
                    qdf = db.TableDefs(strr & "Super")
                    ' Appending to an existing TableDef adds these columns after Title, which is
                    ' the same position the full rebuild gives them.
                    qdf.Fields.Append(qdf.CreateField("left11", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left12", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left13", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left14", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left15", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left16", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left17", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("left18", DAO.DataTypeEnum.dbText, 10))

                    qdf.Fields.Append(qdf.CreateField("right11", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right12", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right13", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right14", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right15", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right16", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right17", DAO.DataTypeEnum.dbText, 10))
                    qdf.Fields.Append(qdf.CreateField("right18", DAO.DataTypeEnum.dbText, 10))
                    ' p runs 11 to 18, so "left" & p produces the names left11 to left18 and
                    ' right11 to right18 just appended.
                    For p = 11 To 18
                        qdf.Fields("left" & p).AllowZeroLength = True
                        qdf.Fields("right" & p).AllowZeroLength = True
                    Next
                    qdf = Nothing
                    Exit Function
                Else
                    ' The table already has the wide layout, so nothing changes. The attach table
                    ' is also left as it is.
                    Exit Function
                End If
            End If
        Next

        ' This point is reached only when no Super table exists, so this Delete normally fails and
        ' the handler skips it.
        db.TableDefs.Delete(Trim(strr & "Super"))
        ' fS holds the new TableDef until it is appended to db.TableDefs. Its columns exist only
        ' in memory before that.
        fS = db.CreateTableDef(strr & "Super")
        fYt1 = fS.CreateField("st", DataTypeEnum.dbText, 20)
        fYi(1) = fS.CreateField("Geo", DataTypeEnum.dbText, 30)
        fYi(2) = fS.CreateField("Geost", DataTypeEnum.dbText, 20)
        fYi(3) = fS.CreateField("left1", DataTypeEnum.dbText, 10)
        fYi(4) = fS.CreateField("left2", DataTypeEnum.dbText, 10)
        fYi(5) = fS.CreateField("left3", DataTypeEnum.dbText, 10)
        fYi(6) = fS.CreateField("left4", DataTypeEnum.dbText, 10)
        fYi(7) = fS.CreateField("left5", DataTypeEnum.dbText, 10)
        fYi(8) = fS.CreateField("left6", DataTypeEnum.dbText, 10)
        fYi(9) = fS.CreateField("left7", DataTypeEnum.dbText, 10)
        fYi(10) = fS.CreateField("left8", DataTypeEnum.dbText, 10)
        fYi(11) = fS.CreateField("left9", DataTypeEnum.dbText, 10)
        fYi(12) = fS.CreateField("left10", DataTypeEnum.dbText, 10)

        fYi(13) = fS.CreateField("right1", DataTypeEnum.dbText, 10)
        fYi(14) = fS.CreateField("right2", DataTypeEnum.dbText, 10)
        fYi(15) = fS.CreateField("right3", DataTypeEnum.dbText, 10)
        fYi(16) = fS.CreateField("right4", DataTypeEnum.dbText, 10)
        fYi(17) = fS.CreateField("right5", DataTypeEnum.dbText, 10)
        fYi(18) = fS.CreateField("right6", DataTypeEnum.dbText, 10)
        fYi(19) = fS.CreateField("right7", DataTypeEnum.dbText, 10)
        fYi(20) = fS.CreateField("right8", DataTypeEnum.dbText, 10)
        fYi(21) = fS.CreateField("right9", DataTypeEnum.dbText, 10)
        fYi(22) = fS.CreateField("right10", DataTypeEnum.dbText, 10)

        ' indexput is the only non-text column in Super, a 16-bit dbInteger.
        fYi(23) = fS.CreateField("ip", DataTypeEnum.dbText, 20)
        fYi(24) = fS.CreateField("indexput", DataTypeEnum.dbInteger)
        fYi(25) = fS.CreateField("ReadOnly", DataTypeEnum.dbText, 10)
        fYi(26) = fS.CreateField("Title", DataTypeEnum.dbText, 10)

        ' These 16 columns come after Title, so a rebuilt table has the same column order as an
        ' upgraded one.
        fYi(27) = fS.CreateField("left11", DataTypeEnum.dbText, 10)
        fYi(28) = fS.CreateField("left12", DataTypeEnum.dbText, 10)
        fYi(29) = fS.CreateField("left13", DataTypeEnum.dbText, 10)
        fYi(30) = fS.CreateField("left14", DataTypeEnum.dbText, 10)
        fYi(31) = fS.CreateField("left15", DataTypeEnum.dbText, 10)
        fYi(32) = fS.CreateField("left16", DataTypeEnum.dbText, 10)
        fYi(33) = fS.CreateField("left17", DataTypeEnum.dbText, 10)
        fYi(34) = fS.CreateField("left18", DataTypeEnum.dbText, 10)

        fYi(35) = fS.CreateField("right11", DataTypeEnum.dbText, 10)
        fYi(36) = fS.CreateField("right12", DataTypeEnum.dbText, 10)
        fYi(37) = fS.CreateField("right13", DataTypeEnum.dbText, 10)
        fYi(38) = fS.CreateField("right14", DataTypeEnum.dbText, 10)
        fYi(39) = fS.CreateField("right15", DataTypeEnum.dbText, 10)
        fYi(40) = fS.CreateField("right16", DataTypeEnum.dbText, 10)
        fYi(41) = fS.CreateField("right17", DataTypeEnum.dbText, 10)
        fYi(42) = fS.CreateField("right18", DataTypeEnum.dbText, 10)

        ' Every column is made optional and allowed to hold empty strings. This lets rows be saved
        ' with blank left/right slots.
        fYt1.Required = False
        For p = 1 To 42
            fYi(p).Required = False
        Next
        fYt1.AllowZeroLength = True
        For p = 1 To 42
            fYi(p).AllowZeroLength = True
        Next

        ' st is appended first, then fYi(1) to fYi(42) in index order, so the array order is the
        ' table's column order.
        fS.Fields.Append(fYt1)
        For p = 1 To 42
            fS.Fields.Append(fYi(p))
        Next
        ' The table is written to the database only here. Any column change after this line would
        ' need Fields.Append on the saved TableDef, as the upgrade branch does.
        db.TableDefs.Append(fS)

        '--------create table
        db.TableDefs.Delete(Trim(strr & "attach"))
        ' attach is always dropped and rebuilt with Super, so its old rows are lost whenever Super
        ' is rebuilt.
        fS = db.CreateTableDef(strr & "attach")

        ' The array is refilled from index 1 for attach, which has no st column. Slots 39 to 42
        ' still hold Super fields but are not read below.
        fYi(1) = fS.CreateField("left1", DataTypeEnum.dbText, 10)
        fYi(2) = fS.CreateField("left2", DataTypeEnum.dbText, 10)
        fYi(3) = fS.CreateField("left3", DataTypeEnum.dbText, 10)
        fYi(4) = fS.CreateField("left4", DataTypeEnum.dbText, 10)
        fYi(5) = fS.CreateField("left5", DataTypeEnum.dbText, 10)
        fYi(6) = fS.CreateField("left6", DataTypeEnum.dbText, 10)
        fYi(7) = fS.CreateField("left7", DataTypeEnum.dbText, 10)
        fYi(8) = fS.CreateField("left8", DataTypeEnum.dbText, 10)
        fYi(9) = fS.CreateField("left9", DataTypeEnum.dbText, 10)
        fYi(10) = fS.CreateField("left10", DataTypeEnum.dbText, 10)

        fYi(11) = fS.CreateField("right1", DataTypeEnum.dbText, 10)
        fYi(12) = fS.CreateField("right2", DataTypeEnum.dbText, 10)
        fYi(13) = fS.CreateField("right3", DataTypeEnum.dbText, 10)
        fYi(14) = fS.CreateField("right4", DataTypeEnum.dbText, 10)
        fYi(15) = fS.CreateField("right5", DataTypeEnum.dbText, 10)
        fYi(16) = fS.CreateField("right6", DataTypeEnum.dbText, 10)
        fYi(17) = fS.CreateField("right7", DataTypeEnum.dbText, 10)
        fYi(18) = fS.CreateField("right8", DataTypeEnum.dbText, 10)
        fYi(19) = fS.CreateField("right9", DataTypeEnum.dbText, 10)
        fYi(20) = fS.CreateField("right10", DataTypeEnum.dbText, 10)

        ' lastl and lastr are the only integer columns in attach. They sit between right10 and
        ' left11.
        fYi(21) = fS.CreateField("lastl", DataTypeEnum.dbInteger)
        fYi(22) = fS.CreateField("lastr", DataTypeEnum.dbInteger)

        fYi(23) = fS.CreateField("left11", DataTypeEnum.dbText, 10)
        fYi(24) = fS.CreateField("left12", DataTypeEnum.dbText, 10)
        fYi(25) = fS.CreateField("left13", DataTypeEnum.dbText, 10)
        fYi(26) = fS.CreateField("left14", DataTypeEnum.dbText, 10)
        fYi(27) = fS.CreateField("left15", DataTypeEnum.dbText, 10)
        fYi(28) = fS.CreateField("left16", DataTypeEnum.dbText, 10)
        fYi(29) = fS.CreateField("left17", DataTypeEnum.dbText, 10)
        fYi(30) = fS.CreateField("left18", DataTypeEnum.dbText, 10)

        fYi(31) = fS.CreateField("right11", DataTypeEnum.dbText, 10)
        fYi(32) = fS.CreateField("right12", DataTypeEnum.dbText, 10)
        fYi(33) = fS.CreateField("right13", DataTypeEnum.dbText, 10)
        fYi(34) = fS.CreateField("right14", DataTypeEnum.dbText, 10)
        fYi(35) = fS.CreateField("right15", DataTypeEnum.dbText, 10)
        fYi(36) = fS.CreateField("right16", DataTypeEnum.dbText, 10)
        fYi(37) = fS.CreateField("right17", DataTypeEnum.dbText, 10)
        fYi(38) = fS.CreateField("right18", DataTypeEnum.dbText, 10)

        fYt1.Required = False
        ' The loops stop at 38 to match the number of attach columns.
        For p = 1 To 38
            fYi(p).Required = False
        Next
        For p = 1 To 38
            fYi(p).AllowZeroLength = True
        Next
        ' The appended order follows fYi(1) to fYi(38), so left1 is the first column of attach.
        For p = 1 To 38
            fS.Fields.Append(fYi(p))
        Next

        db.TableDefs.Append(fS)
        Exit Function
' The handler records nothing about the error; javu is only set to 0.
err_:
        javu = 0
        ' Resume Next continues after the statement that failed, including a failed Delete or
        ' Append.
        Resume Next
    End Function

End Module

' Makes sure the open DAO database in db has the LongexistR, LongdesR, LongexistL, LongdesL,
' LongOffsetL and LongOffsetR tables, and builds whichever group is absent. CreateDitch scans the
' table definitions once and sets a flag for each name group it finds. It then creates each
' missing table field by field and appends it to db.TableDefs. Each new table holds road, st and
' elevation as optional 20-character text and indexput as an integer, and the two offset tables
' add an oFFSET text field. The wait cursor shows during the work and is set back to the default
' before the function returns, and runtime errors are skipped so later steps still run.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Reflection

Partial Module ROADS
	''' <summary>
	''' Works only through its effect on db, since nothing is assigned to the function's result. A
	''' second call finds the tables the first call made and creates nothing more.
	''' </summary>
	Function CreateDitch()
        
10:         On Error GoTo lbl_Err
20:         Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
            ' The flags n1, n3 and n4 and the loop variables i and n are Short locals, so they
            ' start at 0 on every call. A flag stays 0 unless its table turns up in this scan.
            Dim thi As Object, n1, n2, n3, i, n, n4 As Short
            ' These have no type, so with Option Strict Off they are Object.
            Dim existR, existL, depc, DEPF
            ' These variables are reassigned for every table, and each table gets fresh fields
            ' from its own CreateField calls.
            Dim fieldR, fieldSt, fieldel, fieldid As DAO.Field
30:         n = db.TableDefs.Count - 1
40:         For i = 0 To n
50:             Select Case UCase(db.TableDefs.Item(i).Name)
				    ' Both sides are uppercased, so the match ignores case: a table stored as
				    ' "longexistr" becomes LONGEXISTR and sets n1. n4 is read only by the
				    ' early-exit test and never decides which tables are built. Either offset
				    ' table on its own sets n3, so the offset pair is created only when neither
				    ' exists.
				    Case UCase("LongEdgR")
60:                     n4 = 1
70:                 Case UCase("LongexistR")
80:                     n1 = 1
90:                 Case UCase("LongOffsetL"), UCase("LongOffsetR")
100:                    n3 = 1
110:            End Select
120:        Next 

130:        If n4 = 1 And n1 = 1 And n3 = 1 Then Cursor.Current = System.Windows.Forms.Cursors.Default : Exit Function

140:        If n1 = 0 Then
150:            thi = db.CreateTableDef("LongexistR", Missing.Value, Missing.Value, Missing.Value)
160:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
170:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
180:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
190:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
200:            Dim FieldX = thi.CreateField("DEPC", DAO.DataTypeEnum.dbText, 20)
210:            Dim FieldY = thi.CreateField("DEPF", DAO.DataTypeEnum.dbText, 20)
220:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False
230:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True
240:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
250:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
260:            db.TableDefs.Append(thi)

270:            thi = db.CreateTableDef("LongdesR", Missing.Value, Missing.Value, Missing.Value)
280:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
290:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
300:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
310:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
320:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False
330:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True
340:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
350:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
360:            db.TableDefs.Append(thi)

370:            thi = db.CreateTableDef("LongexistL", Missing.Value, Missing.Value, Missing.Value)
380:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
390:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
400:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
410:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
420:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False
430:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True
440:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
450:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
460:            db.TableDefs.Append(thi)


470:            thi = db.CreateTableDef("LongdesL", Missing.Value, Missing.Value, Missing.Value)
480:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
490:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
500:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
510:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
520:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False
530:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True
540:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
550:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
560:            db.TableDefs.Append(thi)


570:        End If

580:        If n3 = 0 Then
590:            thi = db.CreateTableDef("LongOffsetL", Missing.Value, Missing.Value, Missing.Value)
600:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
610:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
620:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
630:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
640:            Dim fieldoff As DAO.Field = thi.CreateField("oFFSET", DAO.DataTypeEnum.dbText, 20)
650:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False : fieldoff.Required = False
660:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True : fieldoff.AllowZeroLength = True
670:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
680:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
690:            thi.Fields.Append(fieldoff) 
700:            db.TableDefs.Append(thi)


710:            thi = db.CreateTableDef("LongOffsetR", Missing.Value, Missing.Value, Missing.Value)
720:            fieldR = thi.CreateField("road", DAO.DataTypeEnum.dbText, 20)
730:            fieldSt = thi.CreateField("st", DAO.DataTypeEnum.dbText, 20)
740:            fieldel = thi.CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
750:            fieldid = thi.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
760:            fieldoff = thi.CreateField("oFFSET", DAO.DataTypeEnum.dbText, 20)
			
770:            fieldR.Required = False : fieldSt.Required = False : fieldel.Required = False : fieldid.Required = False
780:            fieldel.Required = False : fieldid.Required = False : fieldoff.Required = False

			
790:            fieldR.AllowZeroLength = True : fieldSt.AllowZeroLength = True : fieldel.AllowZeroLength = True : fieldoff.AllowZeroLength = True
			
800:            thi.Fields.Append(fieldR) : thi.Fields.Append(fieldSt)
810:            thi.Fields.Append(fieldel) : thi.Fields.Append(fieldid)
820:            thi.Fields.Append(fieldoff)
830:            db.TableDefs.Append(thi)
840:        End If
850:        Cursor.Current = System.Windows.Forms.Cursors.Default
    ' Stops the normal path from running on into the error handler below.
    Exit Function
lbl_Err:
            ' On any error, execution resumes at the statement after the failing one. For example,
            ' if LongexistR is absent but LongdesR already exists, the append of LongdesR fails
            ' and the code goes on to build LongexistL. Later tables are still attempted, and the
            ' cursor is still reset at the end.
            Resume Next
            existR = 0
    End Function
End Module

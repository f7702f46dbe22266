' Creates per-prefix DAO tables and moves road profile data between Single arrays and a table
' filtered by the current road name in Globalvalue. CreateUtil builds the "Utilities" and "Land"
' tables for a prefix when they are missing. PutLong replaces a road's rows, and GetLong and
' GetLong2 read them back in indexput order into 1-based arrays. GET2t copies grid text and parsed
' values from obd when that grid is named design. All the database routines use the module-level
' db.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math
Partial Module ROADS
    Public Sub CreateUtil(ByRef strr As String)
        On Error GoTo L1
        Dim tdf As Object
        Dim Rils As Object
        Dim i As Short
        Dim fld1, fld2, fld3, fld4, fld5, fld6, fld7, fld8 As DAO.Field

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' A case-insensitive match on an existing Utilities table jumps to label 1, which skips
        ' building it but still checks the Land table.
        For i = 0 To db.TableDefs.Count - 1
            If UCase(db.TableDefs.Item(i).Name) = UCase(strr & "Utilities") Then GoTo 1
        Next i
        ' Errors are ignored here, so deleting a table that does not exist does no harm before it
        ' is created again.
        On Error Resume Next
        db.TableDefs.Delete(Trim(strr & "Utilities"))
        On Error GoTo L1
        tdf = db.CreateTableDef(strr & "Utilities")
        fld1 = tdf.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        fld2 = tdf.CreateField("name1", DAO.DataTypeEnum.dbText, 40)
        fld3 = tdf.CreateField("offset", DAO.DataTypeEnum.dbText, 20)
        fld4 = tdf.CreateField("ilevel", DAO.DataTypeEnum.dbText, 20)
        fld5 = tdf.CreateField("depth", DAO.DataTypeEnum.dbText, 20)
        fld7 = tdf.CreateField("diam", DAO.DataTypeEnum.dbText, 20)
        ' indexput is the only integer field; the other columns, including offset and depth, store
        ' their values as text.
        fld6 = tdf.CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
        fld8 = tdf.CreateField("block", DAO.DataTypeEnum.dbText, 255)

        ' Every field is optional and accepts empty strings, so rows may be added with any subset
        ' of columns filled.
        fld1.Required = False
        fld2.Required = False
        fld3.Required = False
        fld4.Required = False
        fld5.Required = False
        fld7.Required = False
        fld6.Required = False
        fld8.Required = False

        fld1.AllowZeroLength = True
        fld2.AllowZeroLength = True
        fld3.AllowZeroLength = True
        fld4.AllowZeroLength = True
        fld5.AllowZeroLength = True
        fld7.AllowZeroLength = True
        fld6.AllowZeroLength = True
        fld8.AllowZeroLength = True

        tdf.Fields.Append(fld1)
        tdf.Fields.Append(fld2)
        tdf.Fields.Append(fld3)
        tdf.Fields.Append(fld4)
        tdf.Fields.Append(fld5)
        tdf.Fields.Append(fld6)
        tdf.Fields.Append(fld7)
        tdf.Fields.Append(fld8)
        ' Appending the definition to TableDefs is what creates the table, so all fields must be
        ' appended before this call.
        db.TableDefs.Append(tdf)
1:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' An existing Land table ends the routine after the wait cursor is cleared; otherwise the
        ' table is built the same way as Utilities.
        For i = 0 To db.TableDefs.Count - 1
            If UCase(db.TableDefs.Item(i).Name) = UCase(strr & "Land") Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
        Next i
        On Error Resume Next
        db.TableDefs.Delete(Trim(strr & "Land"))
        On Error GoTo L1
        tdf = db.CreateTableDef(strr & "Land")
        fld1 = tdf.CreateField("st", DAO.DataTypeEnum.dbText, 20)
        fld2 = tdf.CreateField("nameL", DAO.DataTypeEnum.dbText, 40)
        fld3 = tdf.CreateField("nameR", DAO.DataTypeEnum.dbText, 40)
        fld4 = tdf.CreateField("DeleL", DAO.DataTypeEnum.dbText, 20)
        fld5 = tdf.CreateField("DeleR", DAO.DataTypeEnum.dbText, 20)
        fld6 = tdf.CreateField("EWeleL", DAO.DataTypeEnum.dbText, 20)
        fld7 = tdf.CreateField("EWeleR", DAO.DataTypeEnum.dbText, 20)

        fld1.Required = False
        fld2.Required = False
        fld3.Required = False
        fld4.Required = False
        fld5.Required = False
        fld6.Required = False
        fld7.Required = False


        fld1.AllowZeroLength = True
        fld2.AllowZeroLength = True
        fld3.AllowZeroLength = True
        fld4.AllowZeroLength = True
        fld5.AllowZeroLength = True
        fld6.AllowZeroLength = True
        fld7.AllowZeroLength = True


        tdf.Fields.Append(fld1)
        tdf.Fields.Append(fld2)
        tdf.Fields.Append(fld3)
        tdf.Fields.Append(fld4)
        tdf.Fields.Append(fld5)
        tdf.Fields.Append(fld6)
        tdf.Fields.Append(fld7)
        db.TableDefs.Append(tdf)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' The handler shows the error and resumes at the statement after the failing one, so the remaining
' steps still run.
L1:
        MsgBox("cross createutil err" & Err.Description)
        Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes every row of the current road from Tab1, then writes each pair 1..numRL that is not
    ''' both zero. INDEXPUT numbers only the written rows, so for the pairs (0,0), (5,10.2) and
    ''' (10,10.5) the rows get 1 and 2. Every row stores the same offset.
    ''' </summary>
    Public Function PutLong(ByRef lgRL() As Single, ByRef gRL() As Single, ByRef numRL As Short, ByRef Tab1 As String, ByRef offset As Single)
        Dim x As Short
        Dim y As Short
        Dim rs2 As DAO.Recordset

        On Error GoTo 1
        db.Execute("DELETE * FROM " & Tab1 & " WHERE ROAD ='" & Replace(Globalvalue, "'", "''") & "' ")
        ' After the delete this query matches nothing; it only supplies a recordset for AddNew.
        rs2 = db.OpenRecordset("SELECT * FROM " & Tab1 & " WHERE ROAD = '" & Replace(Globalvalue, "'", "''") & "' ")
        ' With numRL at 0 the road is left with no rows.
        If numRL = 0 Then rs2.Close() : Exit Function
        For x = 1 To numRL
            If (lgRL(x) <> 0 Or gRL(x) <> 0) Then
                y = y + 1
                rs2.AddNew()
                rs2.Fields("Road").Value = Globalvalue
                rs2.Fields("INDEXPUT").Value = y
                rs2.Fields("st").Value = lgRL(x)
                rs2.Fields("Elevation").Value = gRL(x)
                rs2.Fields("offset").Value = offset
                rs2.Update()
            End If
        Next x
        rs2.Close()
        Exit Function
1:
        Resume Next
    End Function
    Public Function GetLong(ByRef lgRL() As Single, ByRef gRL() As Single, ByRef numRL As Short, ByRef Tab1 As String, ByRef offset As Single)
        Dim x As Short
        Dim rs2 As DAO.Recordset
        On Error GoTo 1
        rs2 = db.OpenRecordset("SELECT * FROM " & Tab1 & " WHERE ROAD = '" & Replace(Globalvalue, "'", "''") & "' order by indexput ")
        ' The outputs are cleared first, so a road with no rows returns empty arrays and numRL 0.
        lgRL = Nothing
        gRL = Nothing
        numRL = 0
        If rs2.RecordCount = 0 Then rs2.Close() : Exit Function
        ' Moving to the end makes DAO report the full RecordCount before it is used to size the
        ' arrays.
        rs2.MoveLast()
        rs2.MoveFirst()
        ' ReDim to RecordCount gives indices 0..RecordCount; index 0 is left unfilled and records
        ' fill 1..RecordCount.
        ReDim lgRL(rs2.RecordCount)
        ReDim gRL(rs2.RecordCount)
        For x = 1 To rs2.RecordCount
            If rs2.Fields("st").Value <> 0 Or rs2.Fields("Elevation").Value <> 0 Then
                numRL = numRL + 1
                ' The value goes to the record's position x, while numRL counts only the kept
                ' rows, so a skipped zero row leaves its slot at 0.
                lgRL(x) = rs2.Fields("st").Value
                gRL(x) = rs2.Fields("Elevation").Value
                ' offset takes its value from the last kept row.
                offset = rs2.Fields("offset").Value
            End If
            rs2.MoveNext()
        Next x
        rs2.Close()
        rs2 = Nothing
        Exit Function
1:
        Resume Next
    End Function
    ''' <summary>
    ''' Works like GetLong but parses the text through ConvertPoint and MyCsng and ignores offset.
    ''' An empty Road is replaced by Globalvalue, and because Road is ByRef the caller's variable
    ''' changes too.
    ''' </summary>
    Public Function GetLong2(ByRef lgRL() As Single, ByRef gRL() As Single, ByRef numRL As Short, ByRef Tab1 As String, Optional ByRef Road As String = "")
        Dim x As Short
        Dim rs2 As DAO.Recordset
        Dim com1 As String
        Dim val As String
        On Error GoTo 1
        If Road = "" Then Road = Globalvalue
        rs2 = db.OpenRecordset("SELECT * FROM " & Tab1 & " WHERE ROAD = '" & Replace(Road, "'", "''") & "' order by indexput ")
        lgRL = Nothing
        gRL = Nothing
        numRL = 0
        If rs2.RecordCount = 0 Then rs2.Close() : Exit Function
        rs2.MoveLast()
        rs2.MoveFirst()
        ReDim lgRL(rs2.RecordCount)
        ReDim gRL(rs2.RecordCount)
        For x = 1 To rs2.RecordCount
            ' IsDBNull returns a Boolean, and False equals 0, so a row is kept when either field
            ' is non-null, including zero values.
            If IsDBNull(rs2.Fields("st").Value) = 0 Or IsDBNull(rs2.Fields("Elevation").Value) = 0 Then
                numRL = numRL + 1
                com1 = ""
                val = ""
                val = rs2.Fields("st").Value
                com1 = ConvertPoint(val)
                lgRL(x) = MyCsng(com1)
                com1 = ""
                val = ""
                val = rs2.Fields("Elevation").Value
                com1 = ConvertPoint(val)
                gRL(x) = MyCsng(com1)
            End If
            rs2.MoveNext()
        Next x
        rs2.Close()
        rs2 = Nothing
        Exit Function
1:
        Resume Next
    End Function
    ''' <summary>
    ''' Acts only when obd is named design, in any case. For a 5-row grid the arrays span 0..4 and
    ''' rows 1..3 are copied, with text from column 4 and PortVal of column 1. Index 0 and the last
    ''' index stay unset, and obd.row ends on the last copied row.
    ''' </summary>
    Public Function GET2t(ByRef t22() As String, ByRef st22() As Single)
        Dim rn As Object
        Select Case UCase(obd.Name)
            Case UCase("design")
                ReDim t22(obd.rows - 1)
                ReDim st22(obd.rows - 1)
                For rn = 1 To obd.rows - 2
                    t22(rn) = obd.TextMatrix(rn, 4)
                    st22(rn) = PortVal(obd.TextMatrix(rn, 1))
                    obd.row = rn
                Next rn
        End Select
    End Function
End Module

' Shared database state and helpers for roads: AddTover and AddToDBClot add missing columns to the
' longdes and centerlines tables, PortVal turns loose input into a Double, and DefaultRoad seeds a
' first road. DefaultRoad writes one linked row, keyed "r1", into Roadslist and seven profile
' tables. It then saves the road and wall indexes to the general parameters and builds the road's
' section tables. The module fields db, INDEX5, INDEX8, Globalvalue and DbOpen are shared with the
' rest of ROADS, and DefaultRoad sets the last four of them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ROADS
    Public db As DAO.Database
    Public INDEX5 As Integer
    Public INDEX8 As Integer
    Public Globalvalue As String
    Public DbOpen As Boolean
    ''' <summary>
    ''' Chooses what to add from the current column count, so running it again on a table that is
    ''' already extended adds nothing. Any error, such as a duplicate field name, jumps to errorhand
    ''' and ends the sub without adding the remaining columns.
    ''' </summary>
    Sub AddTover()
        On Error GoTo errorhand
        Dim X As Object

        Dim f As DAO.Field
        Dim F0 As DAO.Field
        Dim f1 As DAO.Field
        Dim F2 As DAO.Field
        Dim F3 As DAO.Field
        Dim F4 As DAO.Field
        Dim F5 As DAO.Field
        Dim F6 As DAO.Field
        Dim f7 As DAO.Field
        Dim F8 As DAO.Field
        Dim F9 As DAO.Field
        Dim F10 As DAO.Field
        Dim F11 As DAO.Field
        Dim F12 As DAO.Field
        Dim F13 As DAO.Field
        Dim a1 As DAO.Field
        Dim Tmpstr As String
        Dim ST As String


        If db.TableDefs("longdes").Fields.Count < 6 Then
            With db.TableDefs("longdes")
                f = .CreateField("Diam", DAO.DataTypeEnum.dbText, 20)
                .Fields.Append(f)
                f1 = .CreateField("Types", DAO.DataTypeEnum.dbText)
                .Fields.Append(f1)
                ' The default can only be set once Types has been appended, which is why this step
                ' comes after the Append. It goes through the TableDefs collection because the
                ' name lookup ignores case.
                db.TableDefs("Longdes").Fields("types").DefaultValue = "0.2"
            End With
        End If
        ' This check runs after the first block, so a table with fewer than 6 columns can gain all
        ' three new fields in one call.
        If db.TableDefs("longdes").Fields.Count < 8 Then
            With db.TableDefs("longdes")
                f1 = .CreateField("WallThick", DAO.DataTypeEnum.dbText)
                .Fields.Append(f1)
            End With
        End If

        Exit Sub
errorhand:
        X = 0
    End Sub
    ''' <summary>
    ''' Non-numeric input goes through Val, which reads only a leading number, so "12abc" gives 12
    ''' and "abc" gives 0. Numeric input is rendered as text and parsed with CDbl, and blank text
    ''' gives 0. On an error the result stays at its default of 0.
    ''' </summary>
    Function PortVal(ByVal num) As Double
        On Error GoTo errorhand

        Dim St As String
        If Not IsNumeric(num) Then
            PortVal = Val(num)
        Else
            St = num
            If Trim(St) = "" Then
                PortVal = 0

            Else
                PortVal = CDbl(St)
            End If
        End If
        Exit Function
errorhand:
        VB.Err()
    End Function
    ''' <summary>
    ''' A Double always passes IsNumeric, so this overload always takes the CDbl path on the value's
    ''' own string form.
    ''' </summary>
    Function PortVal(ByVal num As Double) As Double
        On Error GoTo errorhand

        Dim St As String
        If Not IsNumeric(num) Then
            PortVal = Val(num)
        Else
            St = num
            If Trim(St) = "" Then
                PortVal = 0
            Else
                PortVal = CDbl(St)
            End If
        End If
        Exit Function
errorhand:
        VB.Err()
    End Function
    Function PortVal(ByVal num As Single) As Double
        On Error GoTo errorhand

        Dim St As String
        If Not IsNumeric(num) Then
            PortVal = Val(num)
        Else
            St = num
            If Trim(St) = "" Then
                PortVal = 0
            Else
                PortVal = CDbl(St)
            End If
        End If
        Exit Function
errorhand:
        VB.Err()
    End Function
    Function PortVal(ByVal num As String) As Double
        On Error GoTo errorhand

        Dim St As String
        If Not IsNumeric(num) Then
            PortVal = Val(num)
        Else
            St = num
            If Trim(St) = "" Then
                PortVal = 0
            Else
                PortVal = CDbl(St)
            End If
        End If
        Exit Function
errorhand:
        VB.Err()
    End Function
    ''' <summary>
    ''' Built so that a 6-column centerlines table can gain both clot and clotout in one call. A
    ''' 7-column table gains only clotout. Errors end the function silently.
    ''' </summary>
    Function AddToDBClot()
        On Error GoTo errorhand
        Dim X As Object

        Dim f As DAO.Field
        If db.TableDefs("centerlines").Fields.Count = 6 Then

            With db.TableDefs("centerlines")
                f = .CreateField("clot", DAO.DataTypeEnum.dbText, 20)
                .Fields.Append(f)

            End With
        End If

        If db.TableDefs("centerlines").Fields.Count = 7 Then
            With db.TableDefs("centerlines")
                f = .CreateField("clotout", DAO.DataTypeEnum.dbText, 20)
                .Fields.Append(f)
                ' Fills the new clotout column from clot in every existing row, so both columns
                ' start out equal.
                db.Execute("update centerlines  set clotout =centerlines.clot ;")

            End With
        End If


        Exit Function
errorhand:
        X = 0
    End Function

    ''' <summary>
    ''' The db parameter hides the module field db, so every step here works on the database that is
    ''' passed in. Ob is late-bound, and only its Name and Roadselect members are used.
    ''' </summary>
    Function DefaultRoad(ByRef db As DAO.Database, ByRef Ob As Object)
        On Error GoTo errorhand
        Dim X As Object


        Dim Rsc As DAO.Recordset
        Dim Rsl As DAO.Recordset
        Dim c2 As DAO.Recordset
        Dim a2 As DAO.Recordset
        Dim C1 As DAO.Recordset
        Dim A1 As DAO.Recordset
        Dim L1 As DAO.Recordset
        Dim L2 As DAO.Recordset
        Dim ST As String
        Dim Parameters As GeneralParameters.Parameters
        Rsl = db.OpenRecordset("Roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Rsc = db.OpenRecordset("CENTERLINES", DAO.RecordsetTypeEnum.dbOpenDynaset)
        c2 = db.OpenRecordset("LONGEXIST", DAO.RecordsetTypeEnum.dbOpenDynaset)
        C1 = db.OpenRecordset("LONGDES", DAO.RecordsetTypeEnum.dbOpenDynaset)
        a2 = db.OpenRecordset("LONGEXISTR", DAO.RecordsetTypeEnum.dbOpenDynaset)
        A1 = db.OpenRecordset("LONGDESR", DAO.RecordsetTypeEnum.dbOpenDynaset)
        L1 = db.OpenRecordset("LONGEXISTL", DAO.RecordsetTypeEnum.dbOpenDynaset)
        L2 = db.OpenRecordset("LONGDESL", DAO.RecordsetTypeEnum.dbOpenDynaset)

        Rsl.AddNew()
        Rsc.AddNew()
        c2.AddNew()
        C1.AddNew()
        a2.AddNew()
        A1.AddNew()
        L1.AddNew()
        L2.AddNew()

        INDEX5 = 1
        INDEX8 = 1

        ' Reads the general parameters, stores index 1 for both road and wall, and writes them
        ' back before any row is saved.
        GlobalParams.generalParam.readparameters(Parameters) 'update pip params (19\03\2010)
        Parameters.DbRoadIndex = INDEX5
        Parameters.DbWallIndex = INDEX8
        GlobalParams.generalParam.writeparameters(Parameters)

        ' ST, "r1", is the key put in column 0 of all eight tables, which links them together. It
        ' is also kept in Globalvalue.
        ST = "r" & INDEX5
        Rsl.Fields(0).Value = ST
        Globalvalue = ST
        Rsl.Fields("INDEXPUT").Value = 1 '30\06\2010 (number road in db)
        Rsl.Fields(1).Value = "Road1" '(name road)


        Rsl.Fields("dese").Value = Parameters.DesOrE
        ' A new record's empty column reads as "", so the defaults apply. Columns 3 and 4 get 20
        ' and -20 unless r1 or l1 is nonzero. For example, r1 = 15 stores 15.
        If Rsl.Fields(3).Value.ToString = "" Then
            If Parameters.r1 = 0 Then
                Rsl.Fields(3).Value = "20"
            Else
                Rsl.Fields(3).Value = Parameters.r1
            End If

            If Parameters.l1 = 0 Then
                Rsl.Fields(4).Value = "-20"
            Else
                Rsl.Fields(4).Value = Parameters.l1
            End If
        End If
        Rsl.Fields("Ipnum").Value = Parameters.start1

        Rsc.Fields(0).Value = ST
        c2.Fields(0).Value = ST
        C1.Fields(0).Value = ST
        a2.Fields(0).Value = ST
        A1.Fields(0).Value = ST
        L1.Fields(0).Value = ST
        L2.Fields(0).Value = ST
        Rsl.Update(1)
        Rsc.Update(1)
        c2.Update(1)
        C1.Update(1)
        a2.Update(1)
        A1.Update(1)
        L1.Update(1)
        L2.Update(1)
        Rsl.Close()
        Rsc.Close()
        c2.Close()
        C1.Close()
        a2.Close()
        A1.Close()
        L1.Close()
        L2.Close()
        ' The section tables are built only after all eight rows are saved and closed.
        DbOpen = True
        ST = "r" & INDEX5
        CreateSectTables(ST, db)


        ' Forms named WallVer or WallHorz are skipped. Any other form gets "Road1/1" added and
        ' selected.
        If Ob.Name <> "WallVer" And Ob.Name <> "WallHorz" Then
            Ob.Roadselect.Items.Add("Road1/1")
            Ob.Roadselect.SelectedIndex = 0
        End If

        Exit Function
errorhand:
        VB.Err()
        X = 0
        ' Moves to cleanup, which closes every recordset. Resume Next lets it skip any recordset
        ' that was never opened.
        Resume closeall
closeall:
        On Error Resume Next
        Rsl.Close()
        Rsc.Close()
        c2.Close()
        C1.Close()
        a2.Close()
        A1.Close()
        L1.Close()
        L2.Close()
    End Function
End Module

Option Strict Off
Option Explicit On

Imports DAO

Partial Module ROADS
    Public Sub DeleteRoadLayers(ByVal Strlayers As String)
        Dim i As Object
        Dim DeclotsLimit As Short
        If AcadVersion Then DeclotsLimit = 255 Else If BricscadVersion Then DeclotsLimit = 120
        If AcadVersion Then
            Dim AppPath1 As String
            Dim lspfile1 As String
            AppPath1 = Replace(AppPath, "\", "/")
            lspfile1 = AppPath1 & "/sddel.lsp"
            acadapp.ActiveDocument.SendCommand("(load " & Chr(34) & lspfile1 & Chr(34) & ")" & vbCr)
        ElseIf BricscadVersion Then
            Dim AppPath1 As String
            Dim lspfile1 As String
            AppPath1 = Replace(AppPath, "\", "/")
            lspfile1 = AppPath1 & "/sddel.lsp"
            ICAD.RunCommand("(load " & Chr(34) & lspfile1 & Chr(34) & ")" & vbCr)
        End If
        Dim Layersarr() As String
        Dim chkcount As Short
        Dim count, loopcom As Short
        Dim layerstotal As Short
        Dim k As Short
        Dim hwndMain As Object
        Dim hwndDialog, hwndChoice, hwndChild As Integer
        If InStrRev(Strlayers, ",") < DeclotsLimit Then
            If AcadVersion Then
                acadapp.ActiveDocument.SendCommand("wdel " & Mid(Strlayers, 1, InStrRev(Strlayers, ",") - 1) & vbCr)
            ElseIf BricscadVersion Then
                ICAD.RunCommand("wdel " & Mid(Strlayers, 1, InStrRev(Strlayers, ",") - 1) & vbCr)
            End If
            GoTo ContinueDeleteRoadLayers
        End If
        ReDim Layersarr(1)
        chkcount = InStrRev(Strlayers, ",")
        count = 1
        loopcom = 1
        If AcadVersion = False And BricscadVersion = False Then
            While Not loopcom = chkcount
                loopcom = InStr(1, Strlayers, ",")
                If loopcom = 0 Then
                    Exit While
                End If
                chkcount = InStrRev(Strlayers, ",")
                If count > 1 Then
                    ReDim Preserve Layersarr(count)
                End If
                Layersarr(count) = Mid(Strlayers, 1, loopcom - 1)
                count = count + 1
                Strlayers = Mid(Strlayers, loopcom + 1, chkcount)
            End While
        Else
            While chkcount > DeclotsLimit
                While (loopcom < DeclotsLimit)
                    k = loopcom
                    loopcom = InStr(loopcom + 1, Strlayers, ",")
                    If loopcom = 0 Then Exit While
                End While
                loopcom = 1
                chkcount = InStrRev(Strlayers, ",")
                If count > 1 Then
                    ReDim Preserve Layersarr(count)
                End If
                Layersarr(count) = Mid(Strlayers, 1, k - 1)
                count = count + 1
                Strlayers = Mid(Strlayers, k + 1, chkcount)
            End While
        End If

        If AcadVersion = False And BricscadVersion = False Then
            hwndMain = FindWindow(vbNullString, "AutoCAD Text Window")
            hwndDialog = FindWindowEx(hwndMain, 0&, vbNullString, vbNullString)
            hwndChoice = FindWindowEx(hwndDialog, 0&, vbNullString, vbNullString)
            hwndChild = FindWindowEx(hwndChoice, 0&, vbNullString, vbNullString)
        End If


        For i = 1 To count - 1

            If AcadVersion Then
                acadapp.ActiveDocument.SendCommand("wdel " & Layersarr(i) & vbCr)
            ElseIf BricscadVersion Then
                ICAD.RunCommand("wdel " & Layersarr(i) & vbCr)
                Sleep(1500)

            Else
                SendKeys.SendWait("wdel " & Layersarr(i))
                SendKeys.SendWait("{Enter}")
                Sleep(50)

            End If

        Next i
ContinueDeleteRoadLayers:
        WaitWhileACADBusy(0)
        RestoreACADWindow(1)
    End Sub
    ' *************************************************************************
    Function IsTypicalEmpty() As Boolean
        Dim slaytable As String
        Dim blaytable As String
        Dim rec1 As Recordset
        Dim i, tmp1 As Short
        slaytable = Trim(Globalvalue) & "Tstructure1"
        blaytable = Trim(Globalvalue) & "Tbasin1"
22:     IsTypicalEmpty = True
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        rec1 = db.OpenRecordset("select * from " & slaytable & " order by indexput")
        If rec1.RecordCount > 0 Then
            IsTypicalEmpty = False
            GoTo 99
        Else
            rec1.Close()
            rec1 = db.OpenRecordset("select * from " & blaytable & " order by indexput")
            If rec1.RecordCount > 0 Then
                IsTypicalEmpty = False
                GoTo 99
            End If
        End If
99:
        rec1.Close()
        ' A typical with rows keeps the database open for the extraction that follows.
        If Not IsTypicalEmpty Then GoTo 100
        db.Close()
        db = Nothing
        DbOpen = False
        ws.Close()
        ws = Nothing
100:
    End Function
    ' *************************************************************************
    Public Sub FillRoadsList(ByRef Roadlist() As String)
        Dim i As Object
        Dim rec1 As Object
        On Error GoTo 1
26:     ws = DAODBEngine_definst.Workspaces(0)
27:     db = ws.OpenDatabase(project & ".rod")
28:     rec1 = db.OpenRecordset("select distinct * from Roadslist order by indexput", RecordsetTypeEnum.dbOpenDynaset)
        If rec1.RecordCount > 0 Then rec1.MoveLast()
29:     ReDim Roadlist(rec1.RecordCount)
30:     With rec1
31:         .MoveFirst()
32:         For i = 0 To rec1.RecordCount - 1
33:             Roadlist(i) = .fields("RoadName").value
34:             .MoveNext()
35:         Next i
36:     End With
        rec1.Close()
        db.Close()
        db = Nothing
        ws = Nothing
        DbOpen = False
37:     Exit Sub
1:      Err()
2:      Logger.LogInfo("FillRoadsList err in Noname.rod file =" & Err().Description)
    End Sub
    Public Sub fillroadsindex(ByRef roadind() As Short)
        Dim i As Object
        Dim rec1 As Object
        On Error GoTo 1
3:      ws = DAODBEngine_definst.Workspaces(0)
4:      db = ws.OpenDatabase(project & ".rod")
5:      rec1 = db.OpenRecordset("select distinct * from Roadslist order by indexput", RecordsetTypeEnum.dbOpenDynaset)
        If rec1.RecordCount > 0 Then rec1.MoveLast()
6:      ReDim roadind(rec1.RecordCount)
7:      With rec1
8:          .MoveFirst()
9:          For i = 0 To rec1.RecordCount - 1
10:             If Not IsDBNull(.Fields("INDEXPUT").Value) Then
11:                 roadind(i) = .Fields("INDEXPUT").Value
12:             End If
18:             .MoveNext()
19:         Next i
20:     End With
        rec1.Close()
21:     Exit Sub
1:      Logger.LogInfo("fillroadsindex err in Noname.rod file =" & Err().Description)
    End Sub
    Public Function Roadindname(ByRef Road As String) As String
        On Error GoTo 1

        Dim rec As Object
20:     If db Is Nothing Then
21:         OpenDb()
22:     End If
23:     rec = db.OpenRecordset("select * from roadslist where roadname = '" & Replace(Road, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
24:     If rec.RecordCount > 0 Then
25:         Roadindname = rec.Fields("Road").Value
26:     Else
27:         Roadindname = ""
28:     End If
29:     Exit Function
1:      Err()


    End Function
    Public Function Roadindid(ByRef IND As String) As String
        On Error GoTo 1

        Dim rec As Object
20:     If db Is Nothing Then
21:         OpenDb()
22:     End If
23:     rec = db.OpenRecordset("select * from roadslist where road = '" & Replace(IND, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
24:     If rec.RecordCount > 0 Then
25:         Roadindid = rec.Fields("RoadName").Value
26:     Else
27:         Roadindid = ""
28:     End If
29:     Exit Function
1:      Err()
    End Function
    Public Function curroad() As String
        Dim rec1 As Object
        On Error GoTo 1
14:     ws = DAODBEngine_definst.Workspaces(0)
15:     db = ws.OpenDatabase(project & ".rod")
16:     If Not (Globalvalue = "") Then
17:         rec1 = db.OpenRecordset("select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
18:         If rec1.RecordCount > 0 Then curroad = rec1.Fields("RoadName").Value
19:         db.Close()
20:         db = Nothing
21:         ws = Nothing
22:         DbOpen = False
23:         Exit Function
24:     End If
25:     rec1 = db.OpenRecordset("select distinct * from Roadslist order by indexput", RecordsetTypeEnum.dbOpenDynaset)
26:     rec1.MoveFirst()
27:     curroad = rec1.Fields("RoadName").Value
28:     db.Close()
29:     db = Nothing
30:     ws = Nothing
31:     DbOpen = False
32:     Exit Function
1:      Err()

    End Function
    Public Function curroadind() As Short
        Dim rec1 As Object
        On Error GoTo 1
47:     ws = DAODBEngine_definst.Workspaces(0)
48:     db = ws.OpenDatabase(project & ".rod")
49:     If Not (currentroadname = "") Then
50:         rec1 = db.OpenRecordset("select *  from roadslist where roadname='" & Replace(currentroadname, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)
        If rec1.RecordCount > 0 Then
51:         If Not IsDBNull(rec1.Fields("INDEXPUT").Value) Then
52:             curroadind = rec1.Fields("INDEXPUT").Value
53:         Else
54:             curroadind = Mid(rec1.Fields("Road").Value, 2, Len(rec1.Fields("Road").Value) - 1)
56:         End If
        End If

57:         db.Close()
58:         db = Nothing
59:         ws = Nothing
60:         DbOpen = False
61:         Exit Function
62:     End If
63:     rec1 = db.OpenRecordset("select distinct * from Roadslist order by indexput", RecordsetTypeEnum.dbOpenDynaset)
64:     rec1.MoveFirst()

65:     If Not IsDBNull(rec1.Fields("INDEXPUT").Value) Then
66:         curroadind = rec1.Fields("INDEXPUT").Value
67:     Else
68:         curroadind = Mid(rec1.Fields("Road").Value, 2, Len(rec1.Fields("Road").Value) - 1)
70:     End If

71:     db.Close()
72:     db = Nothing
73:     ws = Nothing
74:     DbOpen = False
75:     Exit Function
1:      Err()
    End Function
    Public Function MyCurRoad()
        Dim params As GeneralParameters.Parameters
        On Error GoTo 1

50:     generalParam.readparameters(params)
51:     If params.CurrentRoad1 <> CurrentRoad Then
52:         params.CurrentRoad1 = CurrentRoad
53:     Else
54:     End If
55:     generalParam.writeparameters(params)
56:     Exit Function

1:  End Function
    Sub GetSuperLeaders(ByRef slopes() As SuperLead, ByRef num As Short)
        Dim rec As Recordset
        Dim i As Short
        On Error GoTo 1

2:      rec = db.OpenRecordset("select * from " & Globalvalue & "SuperLeaders")
3:      If rec.RecordCount > 0 Then
4:          rec.MoveLast()
5:          num = rec.RecordCount
6:          rec.MoveFirst()
7:          For i = 1 To rec.RecordCount
8:              slopes(i).Segment = rec.Fields("Segment").Value
9:              If rec.Fields("leader").Value = 1 Then
10:                 slopes(i).leader = True
11:             Else
12:                 slopes(i).leader = False
13:             End If
14:             If rec.Fields("conform").Value = 1 Then
15:                 slopes(i).conform = True
16:             Else
17:                 slopes(i).conform = False
18:             End If
19:             slopes(i).side = rec.Fields("side").Value
20:             rec.MoveNext()
21:         Next i
22:     End If
23:     rec.Close()
24:     rec = Nothing
25:     Exit Sub
1:  End Sub
    Sub SetSuperLeaders(ByRef slopes() As SuperLead, ByRef num As Short)
        Dim rec As Recordset
        Dim i As Short
        On Error GoTo 1

2:      rec = db.OpenRecordset("select * from " & Globalvalue & "SuperLeaders")
3:      If rec.RecordCount > 0 Then
4:          db.Execute("delete * from " & Globalvalue & "SuperLeaders")
5:      End If
6:      For i = 1 To num
7:          rec.AddNew()
8:          rec.Fields("Segment").Value = slopes(i).Segment
9:          If slopes(i).leader Then
10:             rec.Fields("leader").Value = 1
11:         Else
12:             rec.Fields("leader").Value = 0
13:         End If
14:         If slopes(i).conform Then
15:             rec.Fields("conform").Value = 1
16:         Else
17:             rec.Fields("conform").Value = 0
18:         End If
19:         rec.Fields("side").Value = slopes(i).side
20:         rec.Update()
21:     Next i
        rec.Close()
        rec = Nothing
22:     Exit Sub
1:  End Sub

End Module

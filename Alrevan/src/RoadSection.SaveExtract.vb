' Saves a road section's project and keeps the typical-section grid behind the form up to date.
' SaveExtract writes the road database, stores the running TypicIndex counter, copies the working
' files into the real project and then reopens the working database. InsertRow, FILLcODE and
' SaveExtract all take new "r" codes for column 11 of TypicalList from that shared counter in the
' general parameters. RefreshForm opens or creates the .rod database and fills the road selector,
' and FillNums1 labels two grids with offsets. Text comparison mode makes the string tests here
' case-insensitive.
Option Compare Text
Imports stdole.StdPicture
Imports Microsoft.Office
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports SDFGrid
Imports log4net

Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
    Sub SaveExtract()
        ' The handler resumes past error 53 (file not found), so Kill calls on missing files don't
        ' stop the save. Any other error resets the progress display and database and is raised
        ' again.
        On Error GoTo FinalErr
        Dim I, FromWork As Object
        Dim G As GeneralParameters.Parameters
        ' An unnamed project is not saved at all.
        If UCase(trueproject) = UCase(AppPath & "\noname") Then
            Exit Sub
        End If
        GlobalParams.generalParam.readparameters(G)
        INDEX6 = G.TypicIndex
        ' A current row without a code gets the next counter value, so TypicIndex 7 gives "r8".
        ' The counter is written back once the road database has been closed.
        If TypicalList.get_TextMatrix(TypicalList.row, 11) = "" Then INDEX6 = INDEX6 + 1 : TypicalList.set_TextMatrix(TypicalList.row, 11, "r" & INDEX6)
        ROADS.writetoDB2()
        ROADS.UpdateDBTPSections()
        ' The road database stays closed through the file copies and is reopened from project at
        ' the end or in the handler.
        ROADS.db.Close()
        ROADS.db = Nothing
        GlobalParams.generalParam.readparameters(G)
        G.TypicIndex = CShort(INDEX6)
        GlobalParams.generalParam.writeparameters(G)
        savetcoor()
        savedcoor()
        If ew.ProgressBar.Value >= 5 Then
            percent = 59
        Else
            ew.ProgressBar.Visible = True
            ew.ProgressBar.Value = 5
            percent = 5
        End If
        ' The drawing is skipped when the project's file name is prototype.
        If a14 And Mid(trueproject, InStrRev(trueproject, "\", , vbTextCompare) + 1) <> "prototype" Then
            saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
        End If

        percent = 60

        filescopy()
        If PresenceLOL = False Then
            ' Finds the "l2" entry in fileslist and deletes the project file for it and for every
            ' extension after it. This happens once, after which PresenceLOL marks it done.
            For I = 0 To ew.fileslist.Items.Count() - 1
                If GetItemString(ew.fileslist, CType(I, Integer)) = "l2" Then
                    FromWork = I
                    Exit For
                End If
            Next I
            For I = FromWork To ew.fileslist.Items.Count() - 1
                Kill(trueproject & "." & GetItemString(ew.fileslist, CType(I, Integer)))
            Next I
            PresenceLOL = True
        End If

        If PresenceCAR = False Then
            ' Each missing file raises error 53, which the handler resumes past.
            Kill(trueproject & ".bor")
            Kill(trueproject & ".cap")
            Kill(trueproject & ".par")
            PresenceCAR = True
        End If

        If G.SaveBackupProject = True Then
            ew.SaveBackupProj()
        End If
        ew.projectcopy(project, trueproject)
        ws = Nothing
        db = Nothing
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        percent = 0
        ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
FinalErr:
        If (Err().Number = 53) Then         ' file not exist!
			Resume Next
        End If
        Dim ErrNumber As Integer = Err().Number
        Dim ErrDescription As String = Err().Description
        ' The road database closed above is opened again after a failed save.
        If db Is Nothing Then db = DAODBEngine_definst.Workspaces(0).OpenDatabase(project & ".rod")
        percent = 0
        ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Err.Raise(ErrNumber, , ErrDescription)
    End Sub
    Public Function InsertRow(ByRef i As Short, ByRef Station As Double) As Object
        Dim TmpStation As String
        Dim G As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(G)
        INDEX6 = G.TypicIndex
        ' Row 1 runs from station 0 to Station. The row after it starts at Station and ends at the
        ' dist2 value; it is added first when the grid has only one data row.
        If i = 1 Then 'se l'indice di riga e' 1 
            TypicalList.set_TextMatrix(i, 1, 0)
            TypicalList.set_TextMatrix(i, 2, makestring(Station, False))
            If TypicalList.Rows > 2 Then
                If TypicalList.get_TextMatrix(2, 1) = "" Then TypicalList.set_TextMatrix(2, 1, makestring(Station, False)) : TypicalList.set_TextMatrix(2, 2, makestring(CDbl(MyCsng(GlobalStringFunctions.ConvertPoint(dist2.Text))), False))
            ElseIf TypicalList.Rows = 2 Then
                TypicalList.AddItem("", 2)
                ' A newly added row gets its code, and the counter is saved at once.
                If TypicalList.get_TextMatrix(2, 11) = "" Then INDEX6 = INDEX6 + 1 : TypicalList.set_TextMatrix(2, 11, "r" & INDEX6) : G.TypicIndex = CShort(INDEX6) : GlobalParams.generalParam.writeparameters(G)
                TypicalList.set_TextMatrix(2, 1, makestring(Station, False))
                TypicalList.set_TextMatrix(2, 2, makestring(CDbl(MyCsng(GlobalStringFunctions.ConvertPoint(dist2.Text))), False))
            End If
        Else
            ' For a later row, the previous row's end moves to this row's start and this row takes
            ' the old end. A previous row of 0–100 with this row starting at 40 becomes 0–40 and
            ' 40–100.
            TmpStation = TypicalList.get_TextMatrix(i - 1, 2)
            TypicalList.set_TextMatrix(i - 1, 2, TypicalList.get_TextMatrix(i, 1))
            TypicalList.set_TextMatrix(i, 2, TmpStation)
        End If
        ROADS.Fillnum10(TypicalList)
    End Function
    Private Sub RefreshForm()
        Dim ind As Object
        Dim G As GeneralParameters.Parameters

        ' Without FLAG1 the road database is created and opened and a road is selected: the second
        ' item when nothing is shown and there are several, else the first. With no roads,
        ' DefaultRoad is called. With FLAG1 set, an existing .rod file is only opened.
        If FLAG1 = False Then
            CreateROADB()
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
            UPDATERoadselect(Roadselect1)
            If Roadselect1.Items.Count > 0 Then
                If Roadselect1.Text = "" And Roadselect1.Items.Count > 1 Then
                    Roadselect1.SelectedIndex = 1
                Else
                    Roadselect1.SelectedIndex = 0
                End If
            Else
                DefaultRoad(db, Me)
            End If
        Else
            If Dir(project & ".rod") <> "" Then
                DbOpen = False
                ws = DAODBEngine_definst.Workspaces(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True
            End If
        End If
        UPDATERoadselect(Roadselect1)
        GlobalParams.generalParam.readparameters(G)

        Dim rst As DAO.Recordset
        Dim iTypic As Short
        ExBy = 0
    End Sub
    Sub FILLcODE()
        Dim ITmp As Object
        Dim I As Short
        ' Any error jumps to NFI, which discards it, and the saved current row is then not
        ' restored.
        On Error GoTo NFI
        yy = TypicalList.row
        Dim G As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(G)
        INDEX6 = G.TypicIndex
        ' Each row whose column 11 is empty or repeats the row above gets a fresh code, with row 1
        ' compared to the header row. The counter is saved after each one, so codes r3, r3 become
        ' r3 and the next free number.
        For I = 1 To TypicalList.Rows - 1
            TypicalList.row = I
            If TypicalList.get_TextMatrix(TypicalList.row, 11) = "" Or TypicalList.get_TextMatrix(TypicalList.row - 1, 11) = TypicalList.get_TextMatrix(TypicalList.row, 11) Then
                INDEX6 = INDEX6 + 1
                TypicalList.set_TextMatrix(TypicalList.row, 11, "r" & INDEX6)
                G.TypicIndex = CShort(INDEX6)
                GlobalParams.generalParam.writeparameters(G)
            End If
        Next I
        TypicalList.row = CShort(yy)
        Exit Sub
NFI:
        ITmp = 0
    End Sub
    Public Sub FillNums1()
        Dim m As Object
        Dim k As Short
        ' Rows 1 to 81 of column 0 in both grids get the values -40 to 40, so row 41 reads 0.
        k = -40
        TpDes.col = 0 : TpStruc.col = 0
        For m = 1 To 81
            TpDes.row = CShort(m) : TpStruc.row = CShort(m)
            TpDes.Text = CStr(k) : TpStruc.Text = CStr(k)
            k = k + 1
        Next m
    End Sub

End Class

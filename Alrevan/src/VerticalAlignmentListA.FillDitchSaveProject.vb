' Loads the existing-ground and design profile rows for the current road into the ObT and obD
' grids, and saves the form's vertical-alignment state back to the working database before copying
' the project to its saved location. FillDitch reads the shared db connection. SaveProject closes
' db partway through and reopens it on project & ".rod" at the end, so db can be used again once a
' save completes normally. TITELS passes profile values to Arranget, and the event handlers manage
' the slopes panel, the road-list timer and Enter-key focus.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Math
Imports DxTextAlignEnum = Autodesk.AutoCAD.Interop.Common.AcTextAlignMode
Imports TxtAttachEnum = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Linq

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sel3's index chooses the table pair: 0 reads LONGEXIST and LongDES, 1 reads the R-suffixed
    ''' tables and 2 reads the L-suffixed tables. Because of On Error Resume Next, a failing query
    ''' or field read does not stop the routine, and the grids can be left partly filled.
    ''' </summary>
    Sub FillDitch()
        On Error Resume Next

        ' With no selection (index -1), the first table pair is used so that Tabla1 and Tabla2 are
        ' set before the queries are built.
        If Sel3.SelectedIndex < 0 Then Sel3.SelectedIndex = 0

        Dim qy1 As DAO.QueryDef
        Dim Qy As DAO.QueryDef
        Dim rs1 As DAO.Recordset
        Dim RsT As DAO.Recordset
        Dim Tabla1 As String
        Dim Tabla2 As String
        Dim a As Object

        Select Case Sel3.SelectedIndex
            Case 0
                Tabla1 = "LONGEXIST"
                Tabla2 = "LongDES"
            Case 1
                Tabla1 = "LONGEXISTR"
                Tabla2 = "LongDESR"
            Case 2
                Tabla1 = "LONGEXISTL"
                Tabla2 = "LongDESL"
        End Select

        ' Single quotes in Globalvalue are doubled so the road name stays inside the SQL string
        ' literal.
        qy1 = db.CreateQueryDef("", "select distinct *  from " & Tabla1 & " WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        Qy = db.CreateQueryDef("", "select distinct *  from " & Tabla2 & " WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        rs1 = qy1.OpenRecordset
        qy1.Close()
        qy1 = Nothing
        RsT = Qy.OpenRecordset
        Qy.Close()
        Qy = Nothing
        ' A DAO recordset's RecordCount only counts rows visited so far, so each recordset goes to
        ' its last row and back before the For loops use RecordCount as their bound.
        If Not rs1.EOF Then rs1.MoveLast() : rs1.MoveFirst()
        If Not RsT.EOF Then RsT.MoveLast() : RsT.MoveFirst()

        With ObT
            ' Setting rows to 1 keeps the header row and drops all earlier data rows.
            .rows = 1
            ' A row is added first and removed again when column 2 would be null or "0.00". For
            ' example, a record whose second field is "0.00" takes rows from 1 to 2 and back to 1,
            ' so no empty row is left behind.
            For a = 0 To rs1.RecordCount - 1
                If IsDBNull(rs1.Fields(1).Value) = False Then
                    .rows = .rows + 1
                    .Col = 1
                    .row = .rows - 1
                    .Text = rs1.Fields(1).Value
                    .Col = 2

                    If IsDBNull(rs1.Fields(2).Value) = False Then
                        If rs1.Fields(2).Value <> "0.00" Then
                            .Text = rs1.Fields(2).Value
                        Else

                            .rows = .rows - 1
                            .row = .rows - 1
                        End If

                    Else
                        .rows = .rows - 1
                        .row = .rows - 1
                    End If
                End If
                rs1.MoveNext()
            Next
        End With
        ' The grid always ends with at least one data row, and its last row has an empty column 1.
        ' A blank row is appended only when the last row already has text.
        If ObT.rows = 1 Then
            ObT.rows = 2
        End If
        ObT.row = ObT.rows - 1
        ObT.Col = 1
        If ObT.Text <> "" Then

            ObT.AddItem("")
        End If
        ObT.Col = 1
        With obD
            .rows = 1
            ' Every design record with a non-null first field gets a row. When that field is the
            ' -5000 marker, columns 1 and 2 stay blank, but column 4 can still be filled. Column 4
            ' comes from the fourth field and is written only for the first table pair (index 0).
            For a = 0 To RsT.RecordCount - 1
                If IsDBNull(RsT.Fields(1).Value) = False Then
                    .rows = .rows + 1
                    .Col = 1

                    .row = .rows - 1
                    If Trim(RsT.Fields(1).Value) <> "-5000" Then
                        .Text = RsT.Fields(1).Value
                    End If
                    .Col = 2
                    If RsT.Fields(1).Value <> -5000 And IsDBNull(RsT.Fields(2).Value) = False Then
                        .Text = RsT.Fields(2).Value
                    End If
                    If Sel3.SelectedIndex = 0 Then
                        If IsDBNull(RsT.Fields(3).Value) = False Then

                            .Col = 4

                            .Text = RsT.Fields(3).Value
                        End If
                    End If
                End If
                RsT.MoveNext()

            Next
        End With
        If obD.rows = 1 Then
            obD.rows = 2
        End If
        obD.row = obD.rows - 1
        obD.Col = 1
        If obD.Text <> "" Then obD.AddItem("")
        obD.Col = 1


        Fillnum10(obD)
        Fillnum10(ObT)

        rs1.Close()
        rs1 = Nothing
        RsT.Close()
        RsT = Nothing

    End Sub
    ''' <summary>
    ''' Ta1 decides D1 and which Longtdu values go to Arranget. In every call, the third argument is
    ''' Topo or Topo1. After the Select, Arranget is always called once more with Topo and Design,
    ''' using the D1 from the case, or 0 when Ta1 matches none of the cases.
    ''' </summary>
    Sub TITELS()
        Dim D1 As Short
        Dim D2 As Short
        Dim d3 As Object
        Dim D4 As Object

        Select Case Ta1
            Case 0
                D1 = 0
                D2 = 0
                d3 = Longtdu.Topo
                D4 = Longtdu.Design

                Arranget(D1, D2, d3, D4)
            Case 1, 2
                D1 = 1
                D2 = 0
                D4 = Longtdu.Topo1
                d3 = Longtdu.Design1

                Arranget(D1, D2, D4, d3)

            Case 3
                D1 = 3
                D2 = 0
                d3 = Longtdu.Topo
                D4 = Longtdu.Utilities
                Arranget(D1, D2, d3, D4)

        End Select
        D2 = 0
        D4 = Longtdu.Topo
        d3 = Longtdu.Design

        Arranget(D1, D2, D4, d3)
    End Sub
    ''' <summary>
    ''' Each state change toggles FrSlopes. When the panel is shown, the road's stored left and
    ''' right values n are mapped to combo index n-1, and values of 0 or below map to index 0. For
    ''' example, RoadL = 3 selects LeftSl index 2. Errors jump to L0 and are cleared, so the panel
    ''' stays in whatever state it had reached.
    ''' </summary>
    Private Sub SuperElev_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SuperElev.CheckStateChanged
        Dim Check1 As Boolean
        Dim RoadL As Short
        Dim RoadR As Short
        On Error GoTo L0
        GetSuperValue(Globalvalue, Check1, RoadL, RoadR)
        If Me.FrSlopes.Visible = False Then
            Me.FrSlopes.Visible = True
            If RoadL > 0 Then
                LeftSl.SelectedIndex = RoadL - 1
            Else
                LeftSl.SelectedIndex = 0
            End If
            If RoadR > 0 Then
                RightSl.SelectedIndex = RoadR - 1
            Else
                RightSl.SelectedIndex = 0
            End If

        Else
            Me.FrSlopes.Visible = False
        End If
L0:     Err.Clear()
    End Sub

    ''' <summary>
    ''' The timer keeps waiting while RoadsVAList is visible. Once it is hidden, the timer disables
    ''' itself and closes RoadsVAList unless dosntload returns True.
    ''' </summary>
    Private Sub TimerRoadList_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerRoadList.Tick

        If RoadsVAList.Visible = True Then Exit Sub

        Me.TimerRoadList.Enabled = False
        If dosntload("LongtduListA") = False Then
            RoadsVAList.Close()
        End If
    End Sub

    Private Sub To1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles To1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub To1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles To1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Enter (code 13) in To1 moves focus to Fact.
        If KeyCode = 13 Then
            Fact.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Sel3's index is captured here and restored on the normal exit path, so the selected side
    ''' survives the save.
    ''' </summary>
    Public Sub SaveProject()
        ' Error 13 (type mismatch, such as CSng on non-numeric text) resumes at the next
        ' statement. Any other error resets the progress bar and cursor and ends the save without
        ' the db reopen at the end.
        On Error GoTo L0
        Dim Qy As DAO.Recordset
        Dim SelecL As Short
        SelecL = Sel3.SelectedIndex
        Dim J As Object
        Dim j1 As Object
        Dim C0 As Short
        Dim I0 As GeneralParameters.Parameters
        ' The comparison ignores case. When trueproject is the noname path under AppPath, nothing
        ' is saved and only Sel3 is restored.
        If Not UCase(trueproject) = UCase(AppPath & "\noname") Then
            RD1 = ""

            ew.ProgressBar.Value = 0


            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


            If VB.Dir(project & ".rod") <> "" Then
                Select Case Me.vmViewMode
                    Case FormViewMode.vmWallsVertical
                        Me.UpdateWallParams()
                        UpdateWall()

                        db.Close()
                        db = Nothing
                    Case FormViewMode.vmRoadsVertical
                        UpdateCrossSectionsHeight()
                        DikurrAllFast()
                        ' C0 is never assigned, so this call passes 0, and the next one passes the
                        ' -5000 marker that FillDitch also checks.
                        Me.UpdateLongeTud(C0)
                        Me.UpdateLongeTud(CShort(-5000))
                        UpdateGas()
                        OffsetL = CSng(Lef1.Text)
                        OffsetR = CSng(Ret1.Text)
                        PutLong(lgRR, gRR, numRR, "LongOffsetR", OffsetR)
                        PutLong(lgLL, gLL, numLL, "LongOffsetL", OffsetL)
                        ' The roadslist row for the current road takes its offsets and scales from
                        ' the text boxes. MinSaved is written only while UlockDatum is checked.
                        Qy = db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                        Qy.Edit()
                        Qy.Fields("DisR").Value = CSng(RightE.Text)
                        Qy.Fields("DisL").Value = CSng(LeftE.Text)
                        If (Me.UlockDatum.CheckState = 1) Then
                            Qy.Fields("MinSaved").Value = Min5
                        End If
                        Qy.Fields("SchVer").Value = CSng(Height5.Text)
                        Qy.Fields("ScaVer").Value = CSng(Long1.Text)
                        Qy.Update(1)
                        Qy.Close()
                        Qy = Nothing
                        db.Close()
                        db = Nothing
                End Select
            End If
            ' I0 is filled from readparameters before selected fields are overwritten with form
            ' values. writeparameters therefore writes the other fields back unchanged, and
            ' SaveBackupProject is read from the same structure further down.
            GlobalParams.generalParam.readparameters(I0)
            If AcadVersion = True Then
                Select Case Me.vmViewMode
                    Case FormViewMode.vmWallsVertical
                        Doc1.Saveas(strWallDwg)
                    Case FormViewMode.vmRoadsVertical
                        Doc1.Saveas(AppPath & "\" & roadVerticalFileName)
                End Select
            End If

            I0.Check1 = Me.Check1.CheckState
            I0.Check2 = Me.Check2.CheckState

            I0.CurrentRoad1 = CurrentRoad
            I0.currentroadname = currentroadname
            I0.Left55 = CSng(Lef1.Text)
            I0.Right55 = CSng(Ret1.Text)
            I0.Ld = Me.IncludeDL.CheckState
            I0.rd = Me.IncludeDR.CheckState
            I0.UncheckDatumParam = UlockDatum.CheckState
            I0.HeightVerParam = CSng(Height5.Text)
            I0.LongVerParam = CSng(Long1.Text)
            GlobalParams.generalParam.writeparameters(I0)
            savetcoor()
            savedcoor()
            ' For a manual save, progress starts at 5 unless the bar is already at 58 or more, in
            ' which case percent continues from 59.
            If AutoSaveProcess = False Then

                If ew.ProgressBar.Value < 58 Then
                    percent = 5
                    ew.ProgressBar.Visible = True
                    ew.ProgressBar.Value = 5
                Else
                    percent = 59
                End If
            End If
            ' The a14 drawing save is skipped when the file-name part of trueproject (after the
            ' last backslash) is "prototype".
            If a14 And Not Mid(trueproject, InStrRev(trueproject, "\") + 1) = "prototype" Then saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
            percent = 60
            filescopy()

            'Now the viarious files are copied...the same file of the new project, in order to keep all levels we remove the valued files
            '(place here the files ,which are not going to be removed)
            If PresenceLOL = False Then
                ' If no entry equals "l2", j1 stays uninitialized and the delete loop below starts
                ' at index 0, so every listed extension is deleted.
                For J = 0 To ew.fileslist.Items.Count - 1
                    If VB6.GetItemString(ew.fileslist, J) = "l2" Then
                        j1 = J
                        Exit For
                    End If
                Next J
                ' Entries from "l2" to the end of the list are deleted, and earlier entries are
                ' kept. A missing file is skipped.
                For J = j1 To ew.fileslist.Items.Count - 1
                    If VB.Dir(trueproject & "." & VB6.GetItemString(ew.fileslist, J)) <> "" Then Kill(trueproject & "." & VB6.GetItemString(ew.fileslist, J))
                Next J

                ' Kill takes a wildcard here, removing every per-road vertical drawing saved
                ' beside trueproject.
                If VB.Dir(trueproject & "_ver*.dwg") <> "" Then

                    Kill(trueproject & "_ver*.dwg")

                End If

                ' While PresenceLOL stays True, later saves skip this deletion block. PresenceCAR
                ' works the same way for the block below.
                PresenceLOL = True
            End If

            If PresenceCAR = False Then
                If VB.Dir(trueproject & ".bor") <> "" Then Kill(trueproject & ".bor")
                If VB.Dir(trueproject & ".cap") <> "" Then Kill(trueproject & ".cap")
                If VB.Dir(trueproject & ".par") <> "" Then Kill(trueproject & ".par")


                PresenceCAR = True

            End If
            If I0.SaveBackupProject = True Then
                ew.SaveBackupProj()
            End If

            ' The drawing is saved after the project copy, next to trueproject. Its name uses
            ' SpecialValue for walls, or Globalvalue without its first character for roads, so a
            ' value "R12" gives "_ver12.dwg".
            ew.projectcopy(project, trueproject)
            If AcadVersion = True Then
                Select Case Me.vmViewMode
                    Case FormViewMode.vmWallsVertical
                        Doc1.Saveas(trueproject & "_ver" & SpecialValue & ".dwg")
                    Case FormViewMode.vmRoadsVertical
                        Doc1.Saveas(trueproject & "_ver" & Mid(Globalvalue, 2) & ".dwg")
                End Select
            End If
            ' The workspace is fetched again and the working .rod is reopened, because the update
            ' branches above closed db and later calls expect DbOpen to be True.
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
            percent = 0.0#
            ProgressBarFinish()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        Sel3.SelectedIndex = SelecL
        Exit Sub
' For other errors, progress and cursor are reset here, but Sel3 is not restored.
L0:     If Err.Number = 13 Then Resume Next
        percent = 0.0#
        ProgressBarFinish()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

End Class

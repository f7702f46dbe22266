' Applies the vertical-alignment dialog's settings to the current road in one pass. It saves scale
' and datum values, tidies the design grid obd and rebuilds the ground-profile grid ObT from
' project files or ditch tables when needed. It then redraws the longitudinal profile, either into
' a DXF shown in VerticalAlignmentPic or in the AutoCAD-hosted Longtdu window. Shared module state
' carries data between steps, mainly Globalvalue (the current road), db, Sel3's choice, VertApply
' and the progress bar on ew. Order matters: parameters are written before drawing, obd is sorted
' and cleaned before slopes are recomputed, and Station/tt5 are filled before the profile is
' generated.
Option Compare Text

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every error jumps to l3, which either skips the failing statement, retries the roadslist
    ''' update, or stops the apply after hiding the progress bar and resetting the cursor.
    ''' </summary>
    Public Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim d As Object, ii As ApplyMsg
        Dim i, j, tt1, H0, H1, H2 As Short
        Dim ag, ah, aj As Single
        Dim Lastd, started As Boolean, Apl, k, l, n As Short, tt7 As Short, g, h, m As Short
        Dim t As Single, tt6() As Single, tt8 As Double, crossslope() As Single, markc As Single
        Dim f As String, j1() As String, k2 As Short
        Dim z2 As String, tri As String, smoothName As String
        Dim z3(2) As Double
        Dim z4(2) As Double
        Dim Y1(1) As Double
        Dim z5(2) As Double
        Dim z6(2) As Double
        Dim p As Object
        Dim Q, w As Single, Q2 As Short
        Dim Esmt() As Single
        Dim tt3() As Double, tt4() As Double
        Dim TP() As Single, tt5() As Single, tt() As Single, tt11() As Single
        Dim tt2() As Single, tt10() As Single
        Dim o As Short, designLines As Short
        Dim Q1 As Boolean, lines As Short, Station() As Single
        Dim ul As Boolean, iii As Object
        Dim Heiw2() As Single
        Dim tt9 As Short, ot1 As Short, u As Short
        Dim ut As Boolean, flagc() As String, Mysect() As Single, nsect As Short
        Dim up As GeneralParameters.Parameters
        Dim ou As Single, ov As Single, ow As Single, ox As Single, op As Boolean
        Dim ou5, ou3, ou7, ou8 As Single
        Dim UsePos() As Short
        Dim ot As Short
        Dim uu As Object
        Dim hh() As Single, hh2() As Single
        Dim RoadStr() As String
        Dim LongUtil() As RoadLongt.Cross_Remark, HU As Short
        Dim rs, rs2 As DAO.Recordset
        On Error GoTo l3
        ChangVER = True
        Dim iy As Short
        Dim iz As Boolean
        ' When the apply is not started from the Sel3 path, the ApplyMsg dialog runs modally
        ' first; a VertApply of 0 after it closes cancels the whole apply.
        If FromSel3 = 0 Then
            ii = New ApplyMsg
            ii.ShowDialog()
            If VertApply = 0 Then Exit Sub
        End If

        Longtdu.AlternativeDes.row = 0
        ' ou keeps the bar's value; later steps set the bar to ou plus a step rather than adding
        ' to whatever the bar shows.
        If (ew.ProgressBar.Visible = True) Then
            If ew.ProgressBar.value <= 90 Then ew.ProgressBar.value = ew.ProgressBar.value + 10
        Else
            ew.ProgressBar.value = 0
            ew.ProgressBar.Visible = True

            ou = ew.ProgressBar.value
        End If
        ' The selected obd row is saved here so the selection can be put back after rows are
        ' removed and re-sorted.
        iy = obd.row
        OffsetL = CSng(Lef1.Text)
        OffsetR = CSng(Ret1.Text)
        generalParam.readparameters(up)

        up.UncheckDatumParam = UlockDatum.CheckState

        If (Gas3d.Checked = True) Then
            up.GasTypeBend = False
        Else
            up.GasTypeBend = True
        End If

        ' If either scale is 0, both are reset together, long to 1000 and height to 100, so the
        ' profile is never drawn with a zero scale.
        If CSng(Height5.Text) = 0 Or CSng(Long1.Text) = 0 Then
            Long1.Text = 1000
            Height5.Text = 100
        End If
        up.HeightVerParam = CSng(Height5.Text)
        up.LongVerParam = CSng(Long1.Text)
l0:
        ' The l0 label is the retry point for error 3027: the handler closes rs, calls AddTosmooth
        ' and jumps back here; m starts at 0, so this gets two retries, at m = 1 and m = 2.
        rs = db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rs.Edit()
        rs.Fields("SchVer").value = CSng(Height5.Text)
        rs.Fields("ScaVer").value = CSng(Long1.Text)
        rs.Update()

        generalParam.writeparameters(up)
        RestoreACADWindow(0)

        ' With the datum unchecked under AutoCAD, the minimum datum is forced to 0 and stored in
        ' roadslist.minsaved. Otherwise the text box's Leave handler runs first so its value is
        ' normalised before Val reads it.
        If UlockDatum.CheckState = CheckState.Unchecked And AcadVersion = True Then
            Min5 = 0
            db.Execute("update roadslist set roadslist.minsaved=" & Min5 & "  where road='" & Replace(Globalvalue, "'", "''") & "' ;")
        Else
            txtMinDatum_Leave(txtMinDatum, New System.EventArgs())
            Min5 = Val(txtMinDatum.Text)
        End If

        If Sel3.SelectedIndex = 0 Then
            GET2t(t22, st22)
            If ew.ProgressBar.value <= 90 Then
                ew.ProgressBar.value = ou + 10
                ou = ew.ProgressBar.value
            End If
        End If

        Dim tyu As SDFGrid.SDFlexGrid
        If (AcadVersion = True) Then
            tyu = Longtdu.Design
            ' Snapshots Design columns 1 and 2 by row (index 0 unused). The comparison after
            ' drawing uses them to set flagChange when the user's design points moved.
            ReDim hh(tyu.Rows - 1)
            ReDim hh2(tyu.Rows - 1)
            For u = 1 To tyu.Rows - 1
                hh(u) = Extensions.ToSingle(tyu.get_TextMatrix(u, 1))
                hh2(u) = Extensions.ToSingle(tyu.get_TextMatrix(u, 2))
                tyu.row = u
            Next u
            tyu = Nothing

            ' Errors are ignored while the AutoCAD document window is checked; the handler is
            ' restored after the If.
            On Error Resume Next
            If acadapp.ActiveDocument.WindowTitle <> Doc1.WindowTitle Then Doc1.WindowState = 3

        Else
            ' Outside AutoCAD the current zoom window goes into left2, top2, right2 and bottom2,
            ' so the same view can be restored after the DXF is reloaded.
            Q1 = VerticalAlignmentPic.Pic.GetCurrentZoom(left2, top2, right2, bottom2)
        End If
        On Error GoTo l3

        Select Case p
            Case 2
                updateallslopesLong(obd)
            Case 3
                updatebyslopeLong(obd)
        End Select
        If ew.ProgressBar.value <= 95 Then
            ew.ProgressBar.value = ou + 5
            ou = ew.ProgressBar.value
        End If

        p = 0
        ' The factor is stored as its absolute value, so a negative entry is treated as positive.
        Fact.Text = Math.Abs(CSng(Fact.Text))
        Insert5 = False
        k = 0
        Insert5 = False
        ' Runs once per pick: Pick8 is cleared at once, so a second apply without a new pick skips
        ' this block.
        If VASorted = False And Longtdu.Pick8 Then
            Longtdu.Pick8 = False

            LastxEnd = Longtdu.Lastx1
            LastyEnd = Longtdu.Lasty1
            obd.Col = 1
            For u = 1 To obd.rows - 1

                If obd.TextMatrix(u, 5) = "*" Then ul = True
            Next u
            ' When any row carries a "*" mark, unmarked rows whose station lies in
            ' LastxStart..LastxEnd (ends included) have columns 1 to 4 blanked. For example, with
            ' a range of 100 to 300, an unmarked row at 200 is cleared and a marked row at 150 is
            ' kept. The loop stops before the last row.
            If ul Then
                For u = 1 To obd.rows - 1
                    If u >= obd.rows - 1 Then Exit For
                    If (CSng(obd.TextMatrix(u, 1)) > LastxStart And CSng(obd.TextMatrix(u, 1)) < LastxEnd Or CSng(obd.TextMatrix(u, 1)) = LastxStart Or CSng(obd.TextMatrix(u, 1)) = LastxEnd) And obd.TextMatrix(u, 5) <> "*" Then
                        tt7 = 1
                        Do
                            obd.TextMatrix(u, tt7) = ""
                            tt7 = tt7 + 1
                        Loop Until tt7 > 4
                    End If
                Next u
            End If
            ' For the first Sel3 choice, marks are cleared and rows with a blank station are
            ' removed, except row 1; the loop exits before reaching the last row.
            If Sel3.SelectedIndex = 0 Then
                For m = 1 To obd.rows - 1
                    If obd.TextMatrix(m, 5) = "*" Then obd.TextMatrix(m, 5) = ""

                    If obd.TextMatrix(m, 1) = "" And m <> 1 Then
                        obd.RemoveItem(m)
                        m = m + 1
                    End If
                    If m >= obd.rows - 1 Then Exit For
                Next m
            End If
            Sort88(obd)
            ' Keeps a blank entry row at the bottom: a row is appended only when the last row
            ' already holds a station.
            If obd.TextMatrix(obd.rows - 1, 1) <> "" Then obd.AddItem(obd.rows - 1)
            Sort88(obd)
            PaintROW(obd, 2, 1)
            Fillnum10(obd)
            Sort88(obd)
            If Sel3.SelectedIndex = 0 Then
                For m = 1 To obd.rows - 1
                    If obd.TextMatrix(m, 5) = "*" Then obd.TextMatrix(m, 5) = ""
                    If obd.TextMatrix(m, 1) = "" Then
                        obd.RemoveItem(m)
                        m = m + 1
                    End If
                    If m >= obd.rows - 1 Then Exit For
                Next m
            End If
            Sort88(obd)
            ' Slopes are recomputed only after the grid is sorted and cleaned, because they are
            ' derived from neighbouring rows.
            updateallslopesLong(obd)
        End If

        If Sel3.SelectedIndex = 0 Then
            For m = 1 To obd.rows - 1
                If obd.TextMatrix(m, 5) = "*" Then obd.TextMatrix(m, 5) = ""
                If obd.TextMatrix(m, 1) = "" And m <> 1 Then
                    obd.RemoveItem(m)
                    m = m + 1
                End If
                If m >= obd.rows - 1 Then Exit For
            Next m
        End If
        Longtdu.Modebox.SelectedIndex = 0

        On Error GoTo l3

        If To1.Text = "" Then To1.Text = Dist1.Text
        Me.Refresh()

        Cursor.Current = Cursors.WaitCursor

        Longtdu.Design.row = Longtdu.Design.Rows - 1
        Longtdu.Design.col = 0
        ' Adds a blank row to Design only when the last row's first cell holds text.
        If Longtdu.Design.Text <> "" Then Longtdu.Design.AddItem("", 0)
        Longtdu.Design.col = 1
        If Longtdu.Design.Rows > 1 Then Longtdu.Design.row = 1
        GetRoadData(RoadStr, tt3, tt4, Esmt, TP, tt11, lines, Globalvalue, False, "")
        ' A single line count is treated as no lines.
        If lines = 1 Then lines = 0
        k2 = 0
        If (Sel3.SelectedIndex = 1) Or (Sel3.SelectedIndex = 2) Or (Sel3.SelectedIndex = 3) Then
            UpdateLongeTud(m)
        Else
            SetSuperValue(Globalvalue, CBool(SuperElev.CheckState), LeftSl.SelectedIndex, RightSl.SelectedIndex)
        End If
        ' Collects only the ObT rows with a station into 1-based Station/tt5, with k2 as the
        ' count. Rows "0", "", "50" give k2 = 2, with Station(1) = 0 and Station(2) = 50.
        With ObT
            .row = 1
            For u = 1 To .rows - 1
                .Col = 1
                If .Text <> "" Then
                    k2 = k2 + 1

                    ReDim Preserve Station(k2)
                    Station(k2) = CSng(.Text)
                    .Col = 2
                    ReDim Preserve tt5(k2)
                    tt5(k2) = CSng(.Text)
                    If .row + 1 < .rows Then .row = .row + 1
                Else
                    If .row + 1 < .rows Then .row = .row + 1
                End If
            Next u
        End With
        If ew.ProgressBar.value <= 95 Then
            ew.ProgressBar.value = ou + 5
            ou = ew.ProgressBar.value
        End If

        ' Utilities are read from the screen, sorted, saved for the road and written back, so the
        ' screen and the stored copy match in sorted order.
        GetLongUtilScreen(LongUtil, HU)
        SortLongUtil(LongUtil, HU)
        PutLongUtilities(Globalvalue, LongUtil, HU)
        PutLongUtilScreen(LongUtil, HU)
        If Sel3.SelectedIndex > 3 Then
            UpdateAlternative("")

        End If
        ' For the ditch choices, a changed ditch elevation since the last apply resets k2 to 0,
        ' which forces the ground profile to be rebuilt below.
        Select Case RoadsVAList.Sel3.SelectedIndex
            Case 1
                If RightCheck <> CSng(RoadsVAList.RightE.Text) Then
                    k2 = 0
                    RightCheck = CSng(RoadsVAList.RightE.Text)
                End If
            Case 2
                If LeftCheck <> CSng(RoadsVAList.LeftE.Text) Then
                    k2 = 0
                    LeftCheck = CSng(RoadsVAList.LeftE.Text)
                End If
        End Select
        ' Fewer than two ground points means ObT has to be regenerated from its source: project
        ' files for choice 0, the right or left ditch table for choices 1 and 2.
        If k2 < 2 Then
            ut = True
            Select Case RoadsVAList.Sel3.SelectedIndex
                Case 0

                    z2 = project & ".g"
                    f = project & ".cor"
                    tri = project & ".tri"

                    GetLongData(tt3, tt4, Esmt, TP, tt11, lines, 0, Station, tt5, k2, z2, f, tri, 5, 0, "")

                Case 1
                    rs2 = db.OpenRecordset("select * from  " & Globalvalue & "Ditchr1 ")
                    ' A DAO dynaset's RecordCount counts only the records visited so far; MoveNext
                    ' then MoveFirst makes it reach 2 when at least two rows exist, so the check
                    ' below can tell one record from several.
                    If rs2.RecordCount <> 0 Then
                        rs2.MoveNext()
                        rs2.MoveFirst()
                    End If

                    ' A ditch table with fewer than two records cannot form a profile, so the
                    ' apply stops after the grids' redraw and the progress bar are restored.
                    If rs2.RecordCount <= 1 Then
                        Cursor.Current = Cursors.Default
                        ObT.Redraw = True
                        obd.Redraw = True
                        ProgressBarFinish()
                        Exit Sub
                    End If
                    LongDitchDat(1, CSng(RoadsVAList.RightE.Text), Station, Heiw2, tt5, k2, tt9, 0)
                Case 2

                    rs2 = db.OpenRecordset("select * from  " & Globalvalue & "Ditchl1 ")
                    If rs2.RecordCount <> 0 Then
                        rs2.MoveNext()
                        rs2.MoveFirst()
                    End If
                    If rs2.RecordCount <= 1 Then
                        Cursor.Current = Cursors.Default
                        ObT.Redraw = True
                        obd.Redraw = True
                        ProgressBarFinish()
                        Exit Sub
                    End If
                    ' Same as the right-ditch call, but with direction -1, the left elevation and
                    ' a final argument of 1.
                    LongDitchDat(-1, CSng(RoadsVAList.LeftE.Text), Station, Heiw2, tt5, k2, tt9, 1)
            End Select


            VerticalAlignmentPic.Pic.Clear()
            With ObT
                ' Setting rows to 1 and then 2 drops every data row while keeping the header. Each
                ' point then gets a row appended after it, so the grid ends with a blank entry
                ' row.
                .rows = 1
                .rows = 2
                For u = 1 To k2
                    .row = u
                    .Col = 1
                    .Text = makestring(Station(u), False)
                    .Col = 2
                    .Text = makestring(tt5(u), False)
                    .rows = .rows + 1
                Next u
            End With
        End If
        If AcadVersion = True Then
            On Error Resume Next
            If acadapp.ActiveDocument.WindowTitle <> Doc1.WindowTitle Then Doc1.WindowState = 3
            ew.ProgressBar.value = ou + 10
            ou = ew.ProgressBar.value
            ' AutoStarter's result is kept so it is called a second time below only when this call
            ' reported False.
            started = Longtdu.AutoStarter
        End If
        CutLength()
        getdesigndata(tt, tt2, tt6, designLines, 0, tt10, j1, o, crossslope)
        ' With no ground points beyond one and no design lines there is nothing to draw, so the
        ' apply ends here.
        If k2 <= 1 And designLines = 0 Then
            Cursor.Current = Cursors.Default
            UnloadProgbar()
            Exit Sub
        End If
        f = AppPath & "\long5.dxf"
        ' The drawn range runs From1..To1 and is clipped to the last station. For example, with
        ' From 0, To 1500 and a last station of 1200, ah = 1200 and aj = 1200.
        If RoadsVAList.To1.Text = "" Then RoadsVAList.To1.Text = CStr(Station(k2))
        ah = CSng(RoadsVAList.To1.Text)
        ag = CSng(RoadsVAList.From1.Text)
        If ah > Station(k2) Then ah = Station(k2)
        aj = ah - ag
        GetSca(Q, w)
        GetSmoot(Q2, smoothName, ot1, ot, "")
        SectArray(Globalvalue, flagc, Mysect, nsect, False)
        If AcadVersion = False Then
            ' Outside AutoCAD the profile is built from the file path in f, and the tt8 value it
            ' returns becomes Gmin.
            longROAD2(f, Q2, Mysect, flagc, nsect, Station, tt5, k2, tt, tt2, tt6, designLines, tt3, tt4, Esmt, TP, tt11, lines, Q, w, tt8, ag, ah, up.dx, up.prtial1)
            markc = 0
            Gmin = tt8
        Else
            If started = False Then Longtdu.AutoStarter()
            RoadsVAList.okbutton.Focus()
            With Longtdu.Design
                For u = 1 To .Rows - 1
                    ' Any Design row whose station or column-2 value differs from the snapshot
                    ' sets flagChange; hh2 is then refreshed to the current value.
                    If hh(u) <> Extensions.ToSingle(.get_TextMatrix(u, 1)) Or hh2(u) <> Extensions.ToSingle(.get_TextMatrix(u, 2)) Then flagChange = True
                    hh2(u) = Extensions.ToSingle(.get_TextMatrix(u, 2))

                    .row = u
                Next u

            End With

        End If

        If AcadVersion = False Then
            Q1 = VerticalAlignmentPic.Pic.GetCurrentZoom(ou5, ou3, ou7, ou8)
            VerticalAlignmentPic.Pic.filename = f
            ' If a zoom window was in use and SND is not 5, the saved window is converted to
            ' drawing coordinates and zoomed back. SND = 5 instead clears itself and shows the
            ' full extents.
            If ou5 <> 0 And ou3 <> 0 And ou7 <> 0 And ou8 <> 0 And SND <> 5 Then
                VerticalAlignmentPic.Pic.Regen(0)
                left3 = VerticalAlignmentPic.Pic.CvtX(left2)
                top3 = VerticalAlignmentPic.Pic.CvtY(top2)
                right3 = VerticalAlignmentPic.Pic.CvtX(right2)
                bottom3 = VerticalAlignmentPic.Pic.CvtY(bottom2)
                VerticalAlignmentPic.Pic.ZoomFunction = 0
                VerticalAlignmentPic.Pic.ZoomInitiate(left3, top3)
                VerticalAlignmentPic.Pic.ZoomFeedback(right3, bottom3)
                VerticalAlignmentPic.Pic.ZoomEnd()

            Else
                If SND = 5 Then
                    SND = 0
                    VerticalAlignmentPic.Pic.ZoomExtents()
                    VerticalAlignmentPic.Pic.Regen(0)
                End If
            End If
            iii = VerticalAlignmentPic.Pic
            ' Colours are applied to the reloaded drawing.
            SetColorLONG(iii)
        End If
        Fillnum10(ObT)
        Fillnum10(obd)
        ObT.Redraw = True
        obd.Redraw = True
        Longtdu.BringToFront()
        ' Restores the row that was selected in obd before the apply, or its last row when the
        ' blank rows removed above took that row away.
        obd.row = Math.Min(iy, CShort(obd.rows - 1))
        Longtdu.Design.Redraw = True
        Longtdu.Utilities.Redraw = True
        Cursor.Current = Cursors.Default
        Longtdu.Design.Focus()

        RoadsVAList.Activate()
        Longtdu.Topo.Focus()

        Longtdu.Design.Focus()

        Longtdu.BringToFront()
        Longtdu.Refresh() ' d (the VB6 pane form) was never set: the bottom pane is meant
        Longtdu.BringToFront()
        Longtdu.Focus()


        Longtdu.Design.Focus()

        ' Cross-section heights and the longitudinal data are updated after every successful
        ' apply, not only for VertApply = 2.
        UpdateCrossSectionsHeight()
        UpdateLongeTud(0)
        ' VertApply = 2 also runs DikurrAllFast and updates the longitudinal data again. Ditches
        ' are rebuilt from the vertical alignment only when a ditch change flag is set, and both
        ' flags are cleared afterwards.
        If VertApply = 2 Then
            DikurrAllFast()
            ProgressBarFinish()
            UpdateLongeTud(0)

            If ChangeRDitchInVer = True Or ChangeLDitchInVer = True Then
                VerticalAlignment.DichesFromVer("0")
                ChangeRDitchInVer = False
                ChangeLDitchInVer = False
            End If
        End If
        UnloadProgbar()
        Exit Sub
l3:
        ' Error 13 (type mismatch, for example from CSng on a non-numeric text box) skips the
        ' statement and leaves its target unchanged.
        If Err.Number = 13 Then Resume Next
        ' This COM error code is cleared and skipped so the apply goes on past the failing call.
        If Err.Number = -2147417848 Then
            Err.Clear()
            Resume Next
        End If
        ' Only error 3027 is retried. Any other error, or a third 3027, falls through to cleanup
        ' and leaves the apply unfinished without a message.
        If Err.Number = 3027 Then
            m = m + 1
            rs.Close()
            AddTosmooth()
            If m < 3 Then Resume l0
        End If
        UnloadProgbar()
        Cursor.Current = Cursors.Default
    End Sub
End Class

' Copies the values on the road-section form into shared copy buffers so they can be pasted
' elsewhere. If no insert-layer entry is chosen, WhichTable2 names the active section table, and
' the matching case fills the ditch record, the berm, beside-road, side-slope and edge-slope
' arrays, the delegated reference, land and barrier buffers, or the generic station, elevation,
' cover, list and layer arrays. Otherwise one of three insert-layer grids is read into the station
' and elevation arrays. Option Compare Text makes every string comparison and Select Case match
' here case-insensitive, so "Basin1" matches "basin1".
Option Compare Text
Imports Autodesk.AutoCAD.Interop
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports SDFPROJECT.GlobalStringFunctions
Imports System.Windows.Forms
Imports Alrevan.MODULE11
Imports Alrevan.ROADS
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

#Region "Copy button"
    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effects are the module-level buffers it
    ''' writes and, on failure, a message box.
    ''' </summary>
    Sub Copy_Button22()
        ' Any runtime error jumps to L0, which ends the copy and shows the error message. Buffers
        ' filled before the error keep their new values.
        On Error GoTo L0
        ' Be2 is initialized first, so the beside-road case writes into a fresh record. No other
        ' path writes to it, so any other copy leaves it initialized.
        Be2.Initialize()
        '-----------------------------------------------------
        Array.Clear(el1, 0, el1.Length)
        ' These five buffers are cleared on every copy, so a grid cell left empty keeps the
        ' element type's default (zero or Nothing) instead of the previous copy's value.
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(LayerT, 0, LayerT.Length)
        '-----------------------------------------------------
        Dim d As Object
        ' i is the write index for the buffers. As a fresh Short it starts at 0, and it overflows
        ' past 32767, which raises an error that is handled at L0.
        Dim i As Short
        Dim m As Object
        ' Index 0 or no selection (-1) means copying from the section tables. Any later entry
        ' switches to the insert-layer grids chosen by RightT.
        If cmbInsertLayersR.SelectedIndex = 0 Or cmbInsertLayersR.SelectedIndex = -1 Then
            ' ele5 is set only on this path; the insert-layer path leaves it unchanged.
            ele5 = MyCsng(Elevation1.Text)
            Dim n As Object
            Dim Dif As String
            Dim By As Object
            Dim Table As String
            ' WhichTable2 fills the three locals: Dif selects the case below, Table picks the
            ' columns and slope boxes in the generic case, and By is the grid read there.
            WhichTable2(Table, Dif, By)
            ' Both sides are upper-cased, and Option Compare Text already ignores case, so a Dif
            ' of "Left Ditch" still lands on the first case.
            Select Case UCase(Dif)
                Case UCase("left ditch")
                    ' The left ditch fields come from the L-suffixed text boxes, each parsed with
                    ' MyCsng.
                    ditch9.Leftditch.slopeL = MyCsng(LR.Text)
                    ditch9.Leftditch.slopeR = MyCsng(LL.Text)
                    ditch9.Leftditch.bottom = MyCsng(WidL.Text)
                    ditch9.Leftditch.Depedg = MyCsng(FrSecEdL.Text)
                    ditch9.Leftditch.DepC = MyCsng(DepthLC.Text)
                    ditch9.Leftditch.DepF = MyCsng(DepthLF.Text)
                    ditch9.Leftditch.SLC = MyCsng(SrLC.Text)
                    ditch9.Leftditch.SLF = MyCsng(SrLF.Text)
                    ditch9.Leftditch.SRC = MyCsng(SlLC.Text)
                    ditch9.Leftditch.SRF = MyCsng(SlLF.Text)
                    ditch9.Leftditch.Dist = MyCsng(DisL1.Text)
                    ditch9.Leftditch.dist1 = MyCsng(DisL.Text)
                    ditch9.Leftditch.DistlF = MyCsng(DLF.Text)
                    ditch9.Leftditch.DistF = MyCsng(DisLF.Text)
                    ' Option buttons are stored as 1 when checked and 2 otherwise, so the
                    ' unchecked partner of each pair is 2.
                    If OptSideL.Checked = True Then
                        ditch9.Leftditch.DepFfrom = 1
                    Else
                        ditch9.Leftditch.DepFfrom = 2
                    End If
                    If OptFrDesL.Checked = True Then
                        ditch9.Leftditch.start_Renamed = 1
                    Else
                        ditch9.Leftditch.start_Renamed = 2
                    End If
                    If OptAtDesL.Checked = True Then
                        ditch9.Leftditch.end_Renamed = 1
                    Else
                        ditch9.Leftditch.end_Renamed = 2
                    End If
                    ' Check boxes are stored as 1 only for Checked; Unchecked and Indeterminate
                    ' both give 0.
                    If ChbFl.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ditch9.Leftditch.freeze = 1
                    Else
                        ditch9.Leftditch.freeze = 0
                    End If
                    If ChGrL.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ditch9.Leftditch.CheckEx = 1
                    Else
                        ditch9.Leftditch.CheckEx = 0
                    End If
                    ditch9.Leftditch.offs = MyCsng(OffsL.Text)
                    ditch9.Leftditch.dH = MyCsng(DhL.Text)



                Case UCase("right ditch")
                    ' The right ditch fills the same ditch9.Leftditch record from the R-suffixed
                    ' controls, so a copy holds a single ditch whichever side it came from.
                    ditch9.Leftditch.slopeL = MyCsng(RL.Text)
                    ditch9.Leftditch.slopeR = MyCsng(RR.Text)
                    ditch9.Leftditch.bottom = MyCsng(WidR.Text)
                    ditch9.Leftditch.Depedg = MyCsng(FrSecEdR.Text)
                    ditch9.Leftditch.DepC = MyCsng(DepthRC.Text)
                    ditch9.Leftditch.DepF = MyCsng(DepthRF.Text)
                    ditch9.Leftditch.SLC = MyCsng(SlRC.Text)
                    ditch9.Leftditch.SLF = MyCsng(SlRF.Text)
                    ditch9.Leftditch.SRC = MyCsng(SrRC.Text)
                    ditch9.Leftditch.SRF = MyCsng(SrRF.Text)
                    ditch9.Leftditch.Dist = MyCsng(DisR.Text)
                    ditch9.Leftditch.dist1 = MyCsng(DisR1.Text)
                    ditch9.Leftditch.DistlF = MyCsng(DisRF.Text)
                    ditch9.Leftditch.DistF = MyCsng(DRF.Text)

                    ' Uses the same 1/2 option coding and 1/0 check coding as the left ditch.
                    If OptSideR.Checked = True Then
                        ditch9.Leftditch.DepFfrom = 1
                    Else
                        ditch9.Leftditch.DepFfrom = 2
                    End If
                    If OptFrDesR.Checked = True Then
                        ditch9.Leftditch.start_Renamed = 1
                    Else
                        ditch9.Leftditch.start_Renamed = 2
                    End If
                    If OptAtDesR.Checked = True Then
                        ditch9.Leftditch.end_Renamed = 1
                    Else
                        ditch9.Leftditch.end_Renamed = 2
                    End If
                    If ChbFr.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ditch9.Leftditch.freeze = 1

                    Else
                        ditch9.Leftditch.freeze = 0

                    End If

                    If ChGrR.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ditch9.Leftditch.CheckEx = 1

                    Else
                        ditch9.Leftditch.CheckEx = 0

                    End If

                    ditch9.Leftditch.offs = MyCsng(OffsR.Text)
                    ditch9.Leftditch.dH = MyCsng(DhR.Text)


                Case "BERMA"
                    ' Grid rows 2, 3, 5 and 6 (row 4 is skipped) with columns 1 to 3 fill
                    ' Berma5(1..12) row by row. For example, row 5 column 2 is the third row read,
                    ' so it goes to 2*3+2 = 8.
                    With Berma1
                        .row = 2
                        .col = 1
                        Berma5(1) = .text
                        .row = 2
                        .col = 2
                        Berma5(2) = .text
                        .row = 2
                        .col = 3
                        Berma5(3) = .text
                        .row = 3
                        .col = 1
                        Berma5(4) = .text
                        .row = 3
                        .col = 2
                        Berma5(5) = .text
                        .row = 3
                        .col = 3
                        Berma5(6) = .text
                        .row = 5
                        .col = 1
                        Berma5(7) = .text
                        .row = 5
                        .col = 2
                        Berma5(8) = .text
                        .row = 5
                        .col = 3
                        Berma5(9) = .text
                        .row = 6
                        .col = 1
                        Berma5(10) = .text
                        .row = 6
                        .col = 2
                        Berma5(11) = .text
                        .row = 6
                        .col = 3
                        Berma5(12) = .text
                    End With

                Case "BESIDE ROAD"
                    ' Each of rows 2, 3, 5 and 6 (row 4 skipped) gives one entry 1 to 4 across the
                    ' four Be2 arrays: column 1 distance, 2 width, 3 height, 4 slope.
                    With Beside1
                        .row = 2
                        .col = 1
                        Be2.Bdist(1) = .text
                        .col = 2
                        Be2.Bwidth(1) = .text
                        .col = 3
                        Be2.Bheight(1) = .text
                        .col = 4
                        Be2.Bslope(1) = .text
                        .row = 3
                        .col = 1
                        Be2.Bdist(2) = .text
                        .col = 2
                        Be2.Bwidth(2) = .text
                        .col = 3
                        Be2.Bheight(2) = .text
                        .col = 4
                        Be2.Bslope(2) = .text

                        .row = 5
                        .col = 1
                        Be2.Bdist(3) = .text
                        .col = 2
                        Be2.Bwidth(3) = .text
                        .col = 3
                        Be2.Bheight(3) = .text
                        .col = 4
                        Be2.Bslope(3) = .text
                        .row = 6
                        .col = 1
                        Be2.Bdist(4) = .text
                        .col = 2
                        Be2.Bwidth(4) = .text
                        .col = 3
                        Be2.Bheight(4) = .text
                        .col = 4
                        Be2.Bslope(4) = .text
                    End With

                Case UCase("SideSlopes by road height")
                    With SideSlope
                        ' The reads use TextMatrix(n, column), so they don't depend on .row.
                        ' CopyVar index n equals the grid row, so entries start at 1, and a grid
                        ' with only its header row copies nothing.
                        For n = 1 To SideSlope.Rows - 1
                            .row = CShort(n)
                            CopyVar.height1(n) = .TextMatrix(n, 0)
                            CopyVar.Lslope1(n) = .TextMatrix(n, 1)
                            CopyVar.Lslope2(n) = .TextMatrix(n, 2)
                            CopyVar.Rslope1(n) = .TextMatrix(n, 3)
                            CopyVar.Rslope2(n) = .TextMatrix(n, 4)
                        Next n
                    End With

                Case UCase("Changing SideSlopes")
                    ' Uses the same 12-cell layout as the berm table: rows 2, 3, 5 and 6, columns
                    ' 1 to 3, into EdgeSlopes5(1..12).
                    With EdgeSlopes
                        .row = 2
                        .col = 1
                        EdgeSlopes5(1) = .text
                        .row = 2
                        .col = 2
                        EdgeSlopes5(2) = .text
                        .row = 2
                        .col = 3
                        EdgeSlopes5(3) = .text
                        .row = 3
                        .col = 1
                        EdgeSlopes5(4) = .text
                        .row = 3
                        .col = 2
                        EdgeSlopes5(5) = .text
                        .row = 3
                        .col = 3
                        EdgeSlopes5(6) = .text
                        .row = 5
                        .col = 1
                        EdgeSlopes5(7) = .text
                        .row = 5
                        .col = 2
                        EdgeSlopes5(8) = .text
                        .row = 5
                        .col = 3
                        EdgeSlopes5(9) = .text
                        .row = 6
                        .col = 1
                        EdgeSlopes5(10) = .text
                        .row = 6
                        .col = 2
                        EdgeSlopes5(11) = .text
                        .row = 6
                        .col = 3
                        EdgeSlopes5(12) = .text
                    End With

                Case UCase("References")
                    ' These three kinds are copied by helper routines into their own buffers. The
                    ' barrier helper is also given the current station text.
                    GetUtilSCREEN(CopyUtil)

                Case UCase("land development")
                    GetlandSCREEN(CopyDev)

                Case UCase("safety barriers")
                    GetBarrierScreen(CopyBar, station2.Text)
                Case Else

                    With By
                        ' Generic layer table: every data row of By is visited, and buffer slot i
                        ' equals m - 1, so grid row 5 writes slot 4.
                        For m = 1 To .rows - 1
                            .row = m
                            ' Rows 1 and 81 are skipped for station and elevation only; the cover,
                            ' list and layer columns below are still read for them.
                            If .row <> 1 And .row <> 81 Then
                                .Col = 1
                                If .Text <> "" Then
                                    ' The station text is parsed with MyCsng and passed through
                                    ' makeC. Text that can't be converted raises an error, which
                                    ' ends the copy at L0.
                                    st11(i) = makeC(MyCsng(.Text))
                                End If
                                '-------------------------------------------------------
                                If (Table = "basin1" Or Table = "structure1") And EleDH = 1 And Elevation1.Visible = True Then 'LAYERTABLE
                                    .Col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(.Text)
                                    End If
                                Else ' it is an If/Then/Else statement
                                    .Col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(CDbl(ConvertPoint(.Text)))
                                    End If
                                End If
                            End If
                            '----------------------------same-------------------------
                            If Table = "basin1" Or Table = "structure1" Then
                                ' Columns 4 and 5 feed COVEr5 and List5 only for the basin and
                                ' structure tables.
                                .Col = 4
                                If .Text <> "" Then
                                    COVEr5(i) = CStr(.Text)
                                End If
                                .Col = 5
                                If .Text <> "" Then
                                    List5(i) = CStr(.Text)
                                End If

                            End If
                            '----------------------------1 table---------------------
                            If Table = "structure1" Then
                                ' Column 9 is read into LayerT for the structure table alone.
                                .Col = 9
                                If .Text <> "" Then
                                    LayerT(i) = CStr(.Text)
                                End If
                            End If
                            ' The index advances on every row, including skipped rows 1 and 81, so
                            ' slot and grid row stay aligned. A grid longer than a buffer raises
                            ' an index error that is handled at L0.
                            i = CShort(i + 1)
                        Next m
                    End With
                    ' Each table has its own four slope boxes, read into Slope3 in the order cut
                    ' left, fill left, cut right, fill right. Tables not listed here, such as
                    ' Berma1, leave Slope3 as it was.
                    Select Case Table

                        Case "basin1"
                            Slope3(0) = MyCsng(CutLeft1.Text)
                            Slope3(1) = MyCsng(FillLeft1.Text)
                            Slope3(2) = MyCsng(CutRight1.Text)
                            Slope3(3) = MyCsng(FillRight1.Text)
                            ' The raw CheckState is stored (0 unchecked, 1 checked, 2
                            ' indeterminate). Only the basin table copies closures.
                            CopyClosure.left_Renamed = Closure.CheckState
                            CopyClosure.right_Renamed = ClosureR.CheckState
                        Case "structure1"
                            Slope3(0) = MyCsng(CutLeft2.Text)
                            Slope3(1) = MyCsng(FillLeft2.Text)
                            Slope3(2) = MyCsng(CutRight2.Text)
                            Slope3(3) = MyCsng(FillRight2.Text)

                        Case "Berma1"
                            d = 0

                    End Select

            End Select
        Else
            ' Insert-layer path: i restarts at 0. Only the station and elevation buffers are
            ' written here; cover, list and layer stay cleared.
            i = 0
            ' RightT picks the grid: 0 existing, 1 design, 2 structure. Any other index copies
            ' nothing beyond the cleared buffers.
            Select Case RightT.SelectedIndex
                Case 0
                    With ExistInsertR
                        For m = 1 To ExistInsertR.Rows - 1
                            .row = CShort(m)
                            ' These grids skip rows 1 and 82 (not 81 as in the section tables),
                            ' while i still advances on every row.
                            If Not (.row = 1) And Not (.row = 82) Then
                                .col = 1
                                If .Text <> "" Then
                                    st11(i) = makeC(MyCsng(.Text))
                                End If
                                '-------------------------------------------------------
                                If EleDH = 1 And Elevation1.Visible = True Then 'LAYERTABLE
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(.Text)
                                    End If
                                Else ' it is an If/Then/Else statement
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(CDbl(ConvertPoint(.Text)))
                                    End If
                                End If
                            End If
                            i = CShort(i + 1)
                        Next m
                    End With
                    ' The slope boxes are read with MyCsng, as for the section tables. Only table 0
                    ' sets Slope3, so tables 1 and 2 leave the previous slopes in place.
                    Slope3(0) = MyCsng(txtCLR.Text)
                    Slope3(1) = MyCsng(txtFLR.Text)
                    Slope3(2) = MyCsng(txtRCR.Text)
                    Slope3(3) = MyCsng(txtRFR.Text)
                Case 1

                    With DesInsertR
                        ' Same row walk, skipped rows and column handling as the existing-layer
                        ' grid.
                        For m = 1 To DesInsertR.Rows - 1
                            .row = CShort(m)
                            If Not (.row = 1) And Not (.row = 82) Then
                                .col = 1
                                If .Text <> "" Then
                                    st11(i) = makeC(MyCsng(.Text))
                                End If
                                '-------------------------------------------------------
                                If EleDH = 1 And Elevation1.Visible = True Then 'LAYERTABLE
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(.Text)
                                    End If
                                Else ' it is an If/Then/Else statement
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(CDbl(ConvertPoint(.Text)))
                                    End If
                                End If
                            End If
                            i = CShort(i + 1)
                        Next m
                    End With

                Case 2
                    With StructInsertR
                        ' Same row walk as the other two grids, reading the structure insert grid.
                        For m = 1 To StructInsertR.Rows - 1
                            .row = CShort(m)
                            If Not (.row = 1) And Not (.row = 82) Then
                                .col = 1
                                If .Text <> "" Then
                                    st11(i) = makeC(MyCsng(.Text))
                                End If
                                '-------------------------------------------------------
                                If EleDH = 1 And Elevation1.Visible = True Then 'LAYERTABLE
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(.Text)
                                    End If
                                Else ' it is an If/Then/Else statement
                                    .col = 2
                                    If .Text <> "" Then
                                        el1(i) = CStr(CDbl(ConvertPoint(.Text)))
                                    End If
                                End If
                            End If
                            i = CShort(i + 1)
                        Next m
                    End With

            End Select

        End If
        ' Exit Sub keeps a successful copy from falling through into the error handler below.
        Exit Sub
' Error exit: the copy stops where the error occurred, and the error is reported to the user.
L0:
        d = 0
        ' Only the error text is shown, and the routine then ends without raising the error to its
        ' caller.
        MessageBox.Show(Err.Description)

    End Sub
#End Region

End Class

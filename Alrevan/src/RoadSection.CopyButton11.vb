' Copies the values shown for the current road section out of the form's grids, text boxes and
' check boxes into buffers declared outside this method. When cmbInsertLayersL has nothing or its
' first entry selected, WhichTable decides which page is open and returns its name, a table key
' and the grid to read. Each page then fills its own buffer, or, for the station tables, the
' parallel arrays st11, el1, COVEr5, List5, LayerT and Slope3. Otherwise LeftT picks one of three
' insert grids, whose station and elevation columns go to st11 and el1. Option Compare Text makes
' every string comparison here, including the Select Case on sor and the tests on tabl, ignore
' case.
Option Compare Text
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports stdole

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes no arguments and returns nothing; all results are left in shared buffers, and earlier
    ''' Berma5, EdgeSlopes5, CopyVar, ditch9 or Slope3 values survive unless the chosen case
    ''' overwrites them, since only the arrays below are reset.
    ''' </summary>
    Sub Copy_button11()
        '-------copy pavement
        Dim i As Object
        Dim sor As String
        Dim tabl As String
        Dim j As Short
        Dim HTO As Object
        Be2.Initialize()
        ' The reset matters because empty cells are skipped below; without it an empty cell would
        ' keep the value an earlier copy left at that index instead of being blank.
        Array.Clear(el1, 0, el1.Length)
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(LayerT, 0, LayerT.Length)
        ' SelectedIndex -1 means no item is selected, so an untouched combo is treated like its
        ' first entry and the section page is copied; any other entry copies from an insert grid
        ' instead.
        If (cmbInsertLayersL.SelectedIndex = 0 Or cmbInsertLayersL.SelectedIndex = -1) Then
            ' ele5 is taken only in this mode; the insert-grid branch leaves it unchanged.
            ele5 = Alrevan.MODULE11.MyCsng(ConvertPoint(Elevation1.Text))
            ' WhichTable fills tabl, sor and HTO through its arguments; HTO is a late-bound
            ' Object, so the Rows, row, Col and Text calls in Case Else are resolved only at run
            ' time.
            WhichTable(tabl, sor, HTO) 'find srt file and number of section whit opend srt file
            ' UCase is applied on both sides, but with Option Compare Text the plain "BERMA" and
            ' "BESIDE ROAD" cases also match regardless of case.
            Select Case UCase(sor)
                Case (UCase("left ditch"))
                    ' Both this case and the right ditch case write into ditch9.Leftditch, so that
                    ' single record holds whichever side was copied last.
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
                    ' Each option pair is stored as 1 when its first option is checked and 2
                    ' otherwise, so a pair with neither option checked also counts as 2.
                    If OptSideL.Checked Then ditch9.Leftditch.DepFfrom = 1 Else ditch9.Leftditch.DepFfrom = 2
                    If OptFrDesL.Checked Then ditch9.Leftditch.start_Renamed = 1 Else ditch9.Leftditch.start_Renamed = 2
                    If OptAtDesL.Checked Then ditch9.Leftditch.end_Renamed = 1 Else ditch9.Leftditch.end_Renamed = 2
                    ' CheckState 1 is Checked; an Indeterminate state (2) is stored as 0, the same
                    ' as Unchecked.
                    If ChbFl.CheckState = 1 Then
                        ditch9.Leftditch.freeze = 1
                    Else
                        ditch9.Leftditch.freeze = 0
                    End If
                    If ChGrL.CheckState = 1 Then
                        ditch9.Leftditch.CheckEx = 1
                    Else
                        ditch9.Leftditch.CheckEx = 0
                    End If
                    ditch9.Leftditch.offs = MyCsng(OffsL.Text)
                    ditch9.Leftditch.dH = MyCsng(DhL.Text)
                ' The right-side controls fill the same Leftditch fields, in the same layout as
                ' the left case.
                Case (UCase("right ditch"))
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
                    If OptSideR.Checked Then ditch9.Leftditch.DepFfrom = 1 Else ditch9.Leftditch.DepFfrom = 2
                    If OptFrDesR.Checked Then ditch9.Leftditch.start_Renamed = 1 Else ditch9.Leftditch.start_Renamed = 2
                    If OptAtDesR.Checked Then ditch9.Leftditch.end_Renamed = 1 Else ditch9.Leftditch.end_Renamed = 2
                    If ChbFr.CheckState = 1 Then
                        ditch9.Leftditch.freeze = 1
                    Else
                        ditch9.Leftditch.freeze = 0
                    End If
                    If ChGrR.CheckState = 1 Then
                        ditch9.Leftditch.CheckEx = 1
                    Else
                        ditch9.Leftditch.CheckEx = 0
                    End If
                    ditch9.Leftditch.offs = MyCsng(OffsR.Text)
                    ditch9.Leftditch.dH = MyCsng(DhR.Text)
                ' Cells are read by setting row and col and then reading Text. Rows 2, 3, 5 and 6
                ' with columns 1 to 3 are taken in row-major order, skipping row 4, so index =
                ' (position of the row among the four) * 3 + col; row 5, column 2 is the third row
                ' read, giving 2 * 3 + 2 = 8. Index 0 of Berma5 is not written.
                Case ("BERMA")
                    Dim gird As SDFGrid.SDFlexGrid
                    gird = Berma1
                    gird.row = 2
                    gird.col = 1
                    Berma5(1) = CStr(gird.Text)
                    gird.row = 2
                    gird.col = 2
                    Berma5(2) = CStr(gird.Text)
                    gird.row = 2
                    gird.col = 3
                    Berma5(3) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 1
                    Berma5(4) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 2
                    Berma5(5) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 3
                    Berma5(6) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 1
                    Berma5(7) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 2
                    Berma5(8) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 3
                    Berma5(9) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 1
                    Berma5(10) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 2
                    Berma5(11) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 3
                    Berma5(12) = CStr(gird.Text)
                    gird = Nothing

                ' Uses the same four rows as the berm grid, but here four columns per row go to
                ' separate Be2 arrays indexed 1 to 4 by row, so grid row 5 fills Bdist(3),
                ' Bwidth(3), Bheight(3) and Bslope(3).
                Case ("BESIDE ROAD")
                    Dim gird As SDFGrid.SDFlexGrid
                    gird = Beside1
                    gird.row = 2
                    gird.col = 1
                    Be2.Bdist(1) = CStr(gird.Text)
                    gird.col = 2
                    Be2.Bwidth(1) = CStr(gird.Text)
                    gird.col = 3
                    Be2.Bheight(1) = CStr(gird.Text)
                    gird.col = 4
                    Be2.Bslope(1) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 1
                    Be2.Bdist(2) = CStr(gird.Text)
                    gird.col = 2
                    Be2.Bwidth(2) = CStr(gird.Text)
                    gird.col = 3
                    Be2.Bheight(2) = CStr(gird.Text)
                    gird.col = 4
                    Be2.Bslope(2) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 1
                    Be2.Bdist(3) = CStr(gird.Text)
                    gird.col = 2
                    Be2.Bwidth(3) = CStr(gird.Text)
                    gird.col = 3
                    Be2.Bheight(3) = CStr(gird.Text)
                    gird.col = 4
                    Be2.Bslope(3) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 1
                    Be2.Bdist(4) = CStr(gird.Text)
                    gird.col = 2
                    Be2.Bwidth(4) = CStr(gird.Text)
                    gird.col = 3
                    Be2.Bheight(4) = CStr(gird.Text)
                    gird.col = 4
                    Be2.Bslope(4) = CStr(gird.Text)
                    gird = Nothing

                ' Unlike the fixed-row grids, every row from 1 to Rows-1 is copied. Each CopyVar
                ' array is indexed by grid row, so it must hold at least Rows-1 entries, or the
                ' assignment throws an index error.
                Case (UCase("SideSlopes by road height"))
                    Dim gird As SDFGrid.SDFlexGrid
                    gird = SideSlope
                    For j = 1 To SideSlope.Rows - 1
                        gird.row = j
                        ' Cells are read by coordinates with TextMatrix; columns 0 to 4 go to
                        ' height1, Lslope1, Lslope2, Rslope1 and Rslope2.
                        CopyVar.height1(j) = gird.TextMatrix(j, 0)
                        CopyVar.Lslope1(j) = gird.TextMatrix(j, 1)
                        CopyVar.Lslope2(j) = gird.TextMatrix(j, 2)
                        CopyVar.Rslope1(j) = gird.TextMatrix(j, 3)
                        CopyVar.Rslope2(j) = gird.TextMatrix(j, 4)
                    Next j
                    gird = Nothing

                ' Uses the same 12-cell layout as the berm grid: rows 2, 3, 5 and 6 with columns 1
                ' to 3 map to EdgeSlopes5(1) through EdgeSlopes5(12).
                Case (UCase("Changing SideSlopes"))
                    Dim gird As SDFGrid.SDFlexGrid
                    gird = EdgeSlopes
                    gird.row = 2
                    gird.col = 1
                    EdgeSlopes5(1) = CStr(gird.Text)
                    gird.row = 2
                    gird.col = 2
                    EdgeSlopes5(2) = CStr(gird.Text)
                    gird.row = 2
                    gird.col = 3
                    EdgeSlopes5(3) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 1
                    EdgeSlopes5(4) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 2
                    EdgeSlopes5(5) = CStr(gird.Text)
                    gird.row = 3
                    gird.col = 3
                    EdgeSlopes5(6) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 1
                    EdgeSlopes5(7) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 2
                    EdgeSlopes5(8) = CStr(gird.Text)
                    gird.row = 5
                    gird.col = 3
                    EdgeSlopes5(9) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 1
                    EdgeSlopes5(10) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 2
                    EdgeSlopes5(11) = CStr(gird.Text)
                    gird.row = 6
                    gird.col = 3
                    EdgeSlopes5(12) = CStr(gird.Text)
                    gird = Nothing

                Case (UCase("References"))
                    ' These three pages are copied by helpers that fill CopyUtil, CopyDev and
                    ' CopyBar.
                    GetUtilSCREEN(CopyUtil)

                Case (UCase("land development"))
                    GetlandSCREEN(CopyDev)

                Case (UCase("safety barriers"))
                    ' The parentheses around station2.Text pass it by value, so the helper cannot
                    ' write back into the text box.
                    GetBarrierScreen(CopyBar, (station2.Text))

                Case Else
                    '-----------------------------------------------------EXIST, DES
                    Dim j2 As Short
                    ' j2 starts at 0 and rises on every row, skipped rows included, so grid row j
                    ' always lands at index j-1. Row 5 fills index 4, and rows 1 and 81 leave
                    ' indexes 0 and 80 of st11 and el1 at their cleared values.
                    For j = 1 To HTO.rows - 1
                        HTO.row = j
                        ' Rows 1 and 81 are excluded from station and elevation only; the cover,
                        ' list and layer columns below are still read on those rows.
                        If (HTO.row <> 1 And HTO.row <> 81) Then
                            HTO.Col = 1
                            If HTO.Text <> "" Then
                                ' A non-empty station is converted by MyCsng and passed through
                                ' makeC before being stored as a string; an empty one leaves the
                                ' cleared entry.
                                st11(j2) = CStr(makeC(MyCsng(HTO.Text)))
                                '--------------------choose elevation or height
                                If (tabl = "basin1" Or tabl = "structure1") And (EleDH = 1 And Elevation1.Visible = True) Then
                                    HTO.Col = 2
                                    ' The elevation text goes through ConvertPoint and MyCsng,
                                    ' then back to a string.
                                    el1(j2) = CStr(MyCsng(ConvertPoint(HTO.Text)))
                                Else
                                    HTO.Col = 2
                                    el1(j2) = CStr(MyCsng(ConvertPoint(HTO.Text)))
                                End If
                                '---------------------------------
                            End If
                        End If
                        ' Columns 4 and 5 are read only for the basin1 and structure1 keys; any
                        ' other key leaves COVEr5 and List5 cleared.
                        If tabl = "basin1" Or tabl = "structure1" Then
                            HTO.Col = 4
                            If HTO.Text <> "" Then COVEr5(j2) = CStr(HTO.Text)
                            HTO.Col = 5
                            If HTO.Text <> "" Then List5(j2) = CStr(HTO.Text)
                        End If
                        ' Column 9 is read only for structure1, so for basin1 LayerT stays
                        ' cleared.
                        If tabl = "structure1" Then
                            HTO.Col = 9
                            If HTO.Text <> "" Then LayerT(j2) = CStr(HTO.Text)
                        End If
                        j2 = CShort(j2 + 1)
                    Next j
                    ' Each table copies its four slope boxes into Slope3 in the order CutLeft,
                    ' FillLeft, CutRight, FillRight. For any other table key, Slope3 keeps the
                    ' values it had before.
                    Select Case tabl
                        Case "basin1"
                            Slope3(0) = MyCsng(CutLeft1.Text)
                            Slope3(1) = MyCsng(FillLeft1.Text)
                            Slope3(2) = MyCsng(CutRight1.Text)
                            Slope3(3) = MyCsng(FillRight1.Text)
                            ' Only basin1 stores closure states. Casting CheckState to Short turns
                            ' Unchecked, Checked and Indeterminate into 0, 1 and 2.
                            CopyClosure.left_Renamed = CType(Closure.CheckState, Short)
                            CopyClosure.right_Renamed = CType(ClosureR.CheckState, Short)
                        Case "structure1"
                            Slope3(0) = MyCsng(CutLeft2.Text)
                            Slope3(1) = MyCsng(FillLeft2.Text)
                            Slope3(2) = MyCsng(CutRight2.Text)
                            Slope3(3) = MyCsng(FillRight2.Text)
                    End Select
            End Select
        Else
            ' k is the shared row index for st11 and el1 in this branch, starting at 0 for grid
            ' row 1.
            Dim k As Short = 0
            ' Indexes 0, 1 and 2 choose ExistInsert, DesInsert and StructInsert. Any other index,
            ' -1 included, copies nothing beyond the clearing done at the start.
            Select Case LeftT.SelectedIndex
                Case 0
                    With ExistInsert
                        For i = 1 To .Rows - 1
                            .row = i
                            ' Here rows 1 and 82 are skipped, not rows 1 and 81 as in the section
                            ' tables; k still advances on them, so grid row i maps to index i-1.
                            If .row <> 1 And .row <> 82 Then
                                .col = 1
                                ' Only station and elevation are copied from the insert grids, so
                                ' COVEr5, List5 and LayerT stay cleared in this branch.
                                If .Text <> "" Then st11(k) = CStr(makeC(MyCsng(.Text)))
                                '---------------------
                                If EleDH = 1 And Elevation1.Visible = True Then
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(.Text)
                                Else
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(CDbl(ConvertPoint(.Text)))
                                End If
                                '---------------------
                            End If
                            k = CShort(k + 1)
                        Next i
                    End With
                    ' The slope boxes are read with MyCsng, as for the section tables. Only this
                    ' grid copies slopes; the other two leave Slope3 as it was.
                    Slope3(0) = MyCsng(txtCL.Text)
                    Slope3(1) = MyCsng(txtFL.Text)
                    Slope3(2) = MyCsng(txtRC.Text)
                    Slope3(3) = MyCsng(txtRF.Text)
                ' DesInsert is walked the same way as ExistInsert, but no slope boxes are read for
                ' it.
                Case 1
                    With DesInsert
                        For i = 1 To .Rows - 1
                            .row = i
                            If .row <> 1 And .row <> 82 Then
                                .col = 1
                                If .Text <> "" Then st11(k) = CStr(makeC(MyCsng(.Text)))
                                '---------------------
                                If EleDH = 1 And Elevation1.Visible = True Then
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(.Text)
                                Else
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(CDbl(ConvertPoint(.Text)))
                                End If
                                '---------------------
                            End If
                            k = CShort(k + 1)
                        Next i
                    End With
                ' StructInsert uses the same row walk; LayerT is not filled here, although the
                ' section-table branch fills it for structure1.
                Case 2
                    With StructInsert
                        For i = 1 To .Rows - 1
                            .row = i
                            If .row <> 1 And .row <> 82 Then
                                .col = 1
                                If .Text <> "" Then st11(k) = CStr(makeC(MyCsng(.Text)))
                                '---------------------
                                If EleDH = 1 And Elevation1.Visible = True Then
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(.Text)
                                Else
                                    .col = 2
                                    If .Text <> "" Then el1(k) = CStr(CDbl(ConvertPoint(.Text)))
                                End If
                                '---------------------
                            End If
                            k = CShort(k + 1)
                        Next i
                    End With
            End Select
        End If
    End Sub
End Class

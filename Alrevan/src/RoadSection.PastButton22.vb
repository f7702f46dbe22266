' Pastes previously copied road-section data back into this form's controls and saves it.
' Past_Button22 asks WhichTable2 which part of the section is active and marks the current section
' as changed. It then either fills that part's controls from module-level copy buffers and saves
' through writetoDB, or, when a layer is chosen in cmbInsertLayersR, fills one of three layer
' insert grids and stores it with PutSectLayers. Option Compare Text makes every string comparison
' here case-insensitive, including the Select Case labels.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Every buffer it reads (ditch9, Berma5, Be2, CopyVar, EdgeSlopes5, CopyUtil, CopyDev, st11,
    ''' el1, COVEr5, List5, LayerT, Slope3, CopyClosure) must already hold the copied values.
    ''' </summary>
    Sub Past_Button22()
        ' The Object variables are late-bound, so i and k work as loop counters, and layer and
        ' layer2 can hold whatever WhatTableOfLayer returns.
        Dim i, k, layer, layer2 As Object
        Dim What As String
        Dim WhatTable As String
        ' j indexes the copy arrays from 0 and is raised once per grid row, so grid row i always
        ' reads element i - 1.
        Dim j As Short
        Dim TheTable As Object
        ' What names the active section part and chooses the paste case. WhatTable names the grid
        ' table and controls the extra columns. TheTable is the grid control used by the default
        ' case.
        Call WhichTable2(WhatTable, What, TheTable)
        j = 0
        FLAG10 = True
        ' The section is flagged as updated in the database and in column 15 of SectionsList
        ' before anything is pasted, and this happens whichever branch runs.
        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True
        ' SelectedIndex -1 means nothing is selected. Both that and the first entry mean a
        ' whole-section paste rather than a layer paste.
        If (cmbInsertLayersR.SelectedIndex = 0) Or (cmbInsertLayersR.SelectedIndex = -1) Then
            Select Case UCase(What)
                Case UCase("left ditch")
                    ' The left-ditch text boxes get ditch9.Leftditch values formatted by
                    ' makestring, followed by the check boxes and option pairs.
                    LR.Text = makestring(ditch9.Leftditch.slopeL, False)
                    LL.Text = makestring(ditch9.Leftditch.slopeR, False)
                    WidL.Text = makestring(ditch9.Leftditch.bottom, False)
                    FrSecEdL.Text = makestring(ditch9.Leftditch.Depedg, False)
                    DepthLC.Text = makestring(ditch9.Leftditch.DepC, False)
                    DepthLF.Text = makestring(ditch9.Leftditch.DepF, False)
                    SrLC.Text = makestring(ditch9.Leftditch.SLC, False)
                    SrLF.Text = makestring(ditch9.Leftditch.SLF, False)
                    SlLC.Text = makestring(ditch9.Leftditch.SRC, False)
                    SlLF.Text = makestring(ditch9.Leftditch.SRF, False)
                    DisL1.Text = makestring(ditch9.Leftditch.Dist, False)
                    DisL.Text = makestring(ditch9.Leftditch.dist1, False)
                    DLF.Text = makestring(ditch9.Leftditch.DistlF, False)
                    DisLF.Text = makestring(ditch9.Leftditch.DistF, False)
                    ' A stored value of 1 checks the box. Any other value clears it.
                    If ditch9.Leftditch.freeze = 1 Then ChbFl.CheckState = System.Windows.Forms.CheckState.Checked Else ChbFl.CheckState = System.Windows.Forms.CheckState.Unchecked
                    If ditch9.Leftditch.CheckEx = 1 Then ChGrL.CheckState = System.Windows.Forms.CheckState.Checked Else ChGrL.CheckState = System.Windows.Forms.CheckState.Unchecked
                    ' Each option pair works the same way: a value of 1 selects the first button
                    ' of the pair, and any other value selects the second.
                    If ditch9.Leftditch.DepFfrom = 1 Then OptSideL.Checked = True Else OptEdgeL.Checked = True
                    If ditch9.Leftditch.start_Renamed = 1 Then OptFrDesL.Checked = True Else OptFrStL.Checked = True
                    If ditch9.Leftditch.end_Renamed = 1 Then OptAtDesL.Checked = True Else OptAtStL.Checked = True
                    OffsL.Text = makestring(ditch9.Leftditch.offs, False)
                    DhL.Text = makestring(ditch9.Leftditch.dH, False)
                    ' UpdateDitchl runs after every left-ditch control has been set, so it sees
                    ' the complete pasted set.
                    Call UpdateDitchl()
                Case UCase("right ditch")
                    ' The right-ditch case reads the same ditch9.Leftditch fields as the left case
                    ' and writes them into the right-side controls.
                    RL.Text = makestring(ditch9.Leftditch.slopeL, False)
                    RR.Text = makestring(ditch9.Leftditch.slopeR, False)
                    WidR.Text = makestring(ditch9.Leftditch.bottom, False)
                    FrSecEdR.Text = makestring(ditch9.Leftditch.Depedg, False)
                    DepthRC.Text = makestring(ditch9.Leftditch.DepC, False)
                    DepthRF.Text = makestring(ditch9.Leftditch.DepF, False)
                    SlRC.Text = makestring(ditch9.Leftditch.SLC, False)
                    SlRF.Text = makestring(ditch9.Leftditch.SLF, False)
                    SrRC.Text = makestring(ditch9.Leftditch.SRC, False)
                    SrRF.Text = makestring(ditch9.Leftditch.SRF, False)
                    DisR.Text = makestring(ditch9.Leftditch.Dist, False)
                    DisR1.Text = makestring(ditch9.Leftditch.dist1, False)
                    DisRF.Text = makestring(ditch9.Leftditch.DistlF, False)
                    DRF.Text = makestring(ditch9.Leftditch.DistF, False)
                    If ditch9.Leftditch.freeze = 1 Then ChbFr.CheckState = System.Windows.Forms.CheckState.Checked Else ChbFr.CheckState = System.Windows.Forms.CheckState.Unchecked
                    If ditch9.Leftditch.CheckEx = 1 Then ChGrR.CheckState = System.Windows.Forms.CheckState.Checked Else ChGrR.CheckState = System.Windows.Forms.CheckState.Unchecked
                    If ditch9.Leftditch.DepFfrom = 1 Then OptSideR.Checked = True Else OptEdgeR.Checked = True
                    If ditch9.Leftditch.start_Renamed = 1 Then OptFrDesR.Checked = True Else OptFrStR.Checked = True
                    If ditch9.Leftditch.end_Renamed = 1 Then OptAtDesR.Checked = True Else OptAtStR.Checked = True
                    OffsR.Text = makestring(ditch9.Leftditch.offs, False)
                    DhR.Text = makestring(ditch9.Leftditch.dH, False)
                    Call UpdateDitchR()
                Case "BERMA"
                    With Berma1
                        ' The twelve Berma5 values fill rows 2, 3, 5 and 6, three columns each,
                        ' and row 4 is skipped. For example, index 8 lands at row 5, column 2
                        ' because (8 - 1) \ 3 = 2 picks the third used row and (8 - 1) Mod 3 + 1 =
                        ' 2 gives the column.
                        .row = 2 : .col = 1 : .Text = Berma5(1) : .row = 2 : .col = 2 : .Text = Berma5(2) : .row = 2 : .col = 3 : .Text = Berma5(3) : .row = 3 : .col = 1 : .Text = Berma5(4) : .row = 3 : .col = 2 : .Text = Berma5(5) : .row = 3 : .col = 3 : .Text = Berma5(6) : .row = 5 : .col = 1 : .Text = Berma5(7) : .row = 5 : .col = 2 : .Text = Berma5(8) : .row = 5 : .col = 3 : .Text = Berma5(9) : .row = 6 : .col = 1 : .Text = Berma5(10) : .row = 6 : .col = 2 : .Text = Berma5(11) : .row = 6 : .col = 3 : .Text = Berma5(12)
                    End With
                Case "BESIDE ROAD"
                    With Beside1
                        ' Each Be2 index from 1 to 4 fills one row (2, 3, 5, 6) with distance,
                        ' width, height and slope in columns 1 to 4.
                        .row = 2 : .col = 1 : .Text = Be2.Bdist(1) : .col = 2 : .Text = Be2.Bwidth(1) : .col = 3 : .Text = Be2.Bheight(1) : .col = 4 : .Text = Be2.Bslope(1)
                        .row = 3 : .col = 1 : .Text = Be2.Bdist(2) : .col = 2 : .Text = Be2.Bwidth(2) : .col = 3 : .Text = Be2.Bheight(2) : .col = 4 : .Text = Be2.Bslope(2)
                        .row = 5 : .col = 1 : .Text = Be2.Bdist(3) : .col = 2 : .Text = Be2.Bwidth(3) : .col = 3 : .Text = Be2.Bheight(3) : .col = 4 : .Text = Be2.Bslope(3)
                        .row = 6 : .col = 1 : .Text = Be2.Bdist(4) : .col = 2 : .Text = Be2.Bwidth(4) : .col = 3 : .Text = Be2.Bheight(4) : .col = 4 : .Text = Be2.Bslope(4)
                    End With
                Case UCase("SideSlopes by road height")
                    With SideSlope
                        ' The loop covers every data row below the header, so the CopyVar arrays
                        ' need at least SideSlope.Rows - 1 elements.
                        For k = 1 To SideSlope.Rows - 1
                            .row = k
                            .TextMatrix(k, 0) = CopyVar.height1(k)
                            .TextMatrix(k, 1) = CopyVar.Lslope1(k)
                            .TextMatrix(k, 2) = CopyVar.Lslope2(k)
                            .TextMatrix(k, 3) = CopyVar.Rslope1(k)
                            .TextMatrix(k, 4) = CopyVar.Rslope2(k)
                        Next k
                    End With
                Case UCase("Changing SideSlopes")
                    With EdgeSlopes
                        ' EdgeSlopes5 uses the same twelve-cell layout as Berma5: rows 2, 3, 5 and
                        ' 6, columns 1 to 3.
                        .row = 2 : .col = 1 : .Text = EdgeSlopes5(1) : .row = 2 : .col = 2 : .Text = EdgeSlopes5(2) : .row = 2 : .col = 3 : .Text = EdgeSlopes5(3) : .row = 3 : .col = 1 : .Text = EdgeSlopes5(4) : .row = 3 : .col = 2 : .Text = EdgeSlopes5(5) : .row = 3 : .col = 3 : .Text = EdgeSlopes5(6) : .row = 5 : .col = 1 : .Text = EdgeSlopes5(7) : .row = 5 : .col = 2 : .Text = EdgeSlopes5(8) : .row = 5 : .col = 3 : .Text = EdgeSlopes5(9) : .row = 6 : .col = 1 : .Text = EdgeSlopes5(10) : .row = 6 : .col = 2 : .Text = EdgeSlopes5(11) : .row = 6 : .col = 3 : .Text = EdgeSlopes5(12)
                    End With
                Case UCase("References")
                    Call PutUtilSCREEN(CopyUtil)
                Case UCase("land development")
                    Call PutLandSCREEN(CopyDev)
                Case Else
                    With TheTable
                        ' Setting Rows to 1 and then to 82 discards the old data rows and rebuilds
                        ' 81 empty ones (j = 0 to 80). TopRow 38 scrolls the view to the middle of
                        ' the grid.
                        .rows = 1
                        .rows = 82
                        .TopRow = 38
                        Call Fillnums5(TheTable)
                        For i = 1 To .rows - 1
                            .row = i
                            ' The j = 40 test on its own only makes column 1 current. Text is
                            ' written only when st11(j) is not empty, so blank copy entries leave
                            ' blank rows.
                            If st11(j) <> "" Or j = 40 Then
                                .Col = 1
                                If st11(j) <> "" Then
                                    ' When language is 2, ConvertPoint is applied to both station
                                    ' and elevation. Otherwise both are parsed with MyCsng before
                                    ' makeC formats them.
                                    If language = 2 Then
                                        .Text = ConvertPoint(makeC(st11(j)))
                                        .Col = 2
                                        .Text = makeC(ConvertPoint(el1(j)))
                                    Else
                                        .Text = makeC(MyCsng(st11(j)))
                                        .Col = 2
                                        .Text = makeC(MyCsng(el1(j)))
                                    End If
                                End If
                            End If
                            ' Cover and list values go into columns 4 and 5 only for the basin1
                            ' and structure1 tables. Column 9 (LayerT) is filled only for
                            ' structure1.
                            If WhatTable = "basin1" Or WhatTable = "structure1" Then
                                .Col = 4
                                .Text = COVEr5(j)
                                .Col = 5
                                .Text = List5(j)
                            End If
                            If WhatTable = "structure1" Then
                                .Col = 9
                                .Text = LayerT(j)
                            End If
                            j = j + 1
                        Next i
                    End With
                    Select Case WhatTable
                        Case "basin1"
                            ' Slope3 holds four values in a fixed order: left cut, left fill,
                            ' right cut, right fill.
                            CutLeft1.Text = Slope3(0)
                            FillLeft1.Text = Slope3(1)
                            CutRight1.Text = Slope3(2)
                            FillRight1.Text = Slope3(3)
                            updateallslopes(TheTable)
                            ' TopRow is set to 38 again after updateallslopes, and Redraw is
                            ' switched back on, so the grid repaints at the same scroll position
                            ' as after the fill.
                            TheTable.TopRow = 38
                            TheTable.Redraw = True
                            ' The stored closure values are assigned straight to CheckState. A
                            ' value of 1 checks the box and 0 clears it.
                            Closure.CheckState = CopyClosure.left_Renamed
                            ClosureR.CheckState = CopyClosure.right_Renamed
                        Case "structure1"
                            CutLeft2.Text = Slope3(0)
                            FillLeft2.Text = Slope3(1)
                            CutRight2.Text = Slope3(2)
                            FillRight2.Text = Slope3(3)
                            updateallslopes(TheTable)
                            TheTable.TopRow = 38
                            TheTable.Redraw = True
                    End Select
            End Select
            ' writetoDB runs after every What case in this branch. The layer branch below persists
            ' through PutSectLayers instead.
            Call writetoDB()
        Else
            j = 0
            ' RightT's selected tab picks the target grid: 0 is the existing grid, 1 the design
            ' grid and 2 the structure grid. Any other index fills no grid, but the layer is still
            ' stored below.
            Select Case RightT.SelectedIndex
                Case 0
                    With ExistInsertR
                        .rows = 1 : .rows = 82 : .TopRow = 38
                        Call Fillnums5(ExistInsertR)
                        For i = 1 To .rows - 1
                            .row = i
                            ' This grid uses j = 0 as its extra test where the others use j = 40.
                            ' Either way, only a non-empty st11(j) writes text.
                            If st11(j) <> "" Or j = 0 Then
                                .col = 1
                                If st11(j) <> "" Then
                                    If language = 2 Then
                                        .Text = ConvertPoint(makeC(st11(j)))
                                        .col = 2
                                        .Text = makeC(ConvertPoint(el1(j)))
                                    Else
                                        .Text = makeC(MyCsng(st11(j)))
                                        .col = 2
                                        .Text = makeC(MyCsng(el1(j)))
                                    End If
                                End If
                            End If
                            j = j + 1
                        Next i
                    End With
                    ' Only the existing-ground grid also receives the four Slope3 values,
                    ' formatted by makestring into the right-side slope boxes.
                    txtCLR.Text = makestring(Slope3(0), False)
                    txtFLR.Text = makestring(Slope3(1), False)
                    txtRCR.Text = makestring(Slope3(2), False)
                    txtRFR.Text = makestring(Slope3(3), False)
                    ExistInsertR.Redraw = True
                Case 1
                    With DesInsertR
                        .rows = 1 : .rows = 82 : .TopRow = 38
                        Call Fillnums5(DesInsertR)
                        For i = 1 To .rows - 1
                            .row = i
                            If st11(j) <> "" Or j = 40 Then
                                .col = 1
                                If st11(j) <> "" Then
                                    If language = 2 Then
                                        .Text = ConvertPoint(makeC(st11(j)))
                                        .col = 2
                                        .Text = makeC(ConvertPoint(el1(j)))
                                    Else
                                        .Text = makeC(MyCsng(st11(j)))
                                        .col = 2
                                        .Text = makeC(MyCsng(el1(j)))
                                    End If
                                End If
                            End If
                            j = j + 1
                        Next i
                    End With
                    DesInsertR.Redraw = True
                Case 2
                    With StructInsertR
                        .rows = 1 : .rows = 82 : .TopRow = 38
                        Call Fillnums5(StructInsertR)
                        For i = 1 To .rows - 1
                            .row = i
                            If st11(j) <> "" Or j = 40 Then
                                .col = 1
                                If st11(j) <> "" Then
                                    If language = 2 Then
                                        .Text = ConvertPoint(makeC(st11(j)))
                                        .col = 2
                                        .Text = makeC(ConvertPoint(el1(j)))
                                    Else
                                        .Text = makeC(MyCsng(st11(j)))
                                        .col = 2
                                        .Text = makeC(MyCsng(el1(j)))
                                    End If
                                End If
                            End If
                            j = j + 1
                        Next i
                    End With
                    StructInsertR.Redraw = True
            End Select
            Call WhatTableOfLayer(layer, layer2)
            ' The layer is written under the current Globalvalue, station2's text, the selected
            ' layer name and the tab index. GetSectLayers is then called with the same arguments,
            ' after the write.
            Call PutSectLayers(Globalvalue, layer2, station2.Text, VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), RightT.SelectedIndex)
            Call GetSectLayers(Globalvalue, layer2, station2.Text, VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), RightT.SelectedIndex)
        End If
    End Sub
#End Region
End Class

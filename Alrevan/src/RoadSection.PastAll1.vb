' Copies a stored set of road-section values back onto the RoadSection form and then saves them.
' PastALL1 first flags the current section as updated. It then fills the left and right ditch
' controls, the Basin and Structure_Renamed grids, and the berm, slope, side-slope, guardrail,
' beside and edge-slope displays from form- and module-level arrays and records. Surface and
' subbase layer copies are each passed through a scratch grid and stored under the station in
' station2 with PutSectLayers, then the layer picked in each side's combo box is reloaded for
' display. Option Compare Text makes every string comparison here case-insensitive, including the
' layer-name matches.
Option Compare Text
Option Strict Off
Option Explicit On
Imports SDFGrid
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Transfer to database"
    ''' <summary>
    ''' Takes no parameters and reads all its input from shared state such as ditch9, ditch9s, st11,
    ''' st1S, DesCopyLayers and StructCopyLayers. The order matters: layers are written to storage
    ''' before the visible layer grids are reloaded, and writetoDB runs last.
    ''' </summary>
    Public Sub PastALL1()

    On Error GoTo errs
        Dim v As Short
        Dim i As Object
        Dim K As Object, j As Short
        Dim W, w1 As String
        Dim [variant], H1, itemp As Object
        v = 0
        Flag10 = True
        ' The section is flagged in db before any control changes, and column 15 of the selected
        ' SectionsList row shows the same flag on screen.
        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)

        SectionsList.TextMatrix(SectionsList.row, 15) = True
        'side ditch left
        LL.Text = makestring(ditch9.Leftditch.slopeL, False)
        LR.Text = makestring(ditch9.Leftditch.slopeR, False)
        WidL.Text = makestring(ditch9.Leftditch.bottom, False)
        FrSecEdL.Text = makestring(ditch9.Leftditch.Depedg, False)
        DepthLC.Text = makestring(ditch9.Leftditch.DepC, False)
        DepthLF.Text = makestring(ditch9.Leftditch.DepF, False)
        SlLC.Text = makestring(ditch9.Leftditch.SLC, False)
        SlLF.Text = makestring(ditch9.Leftditch.SLF, False)
        SrLC.Text = makestring(ditch9.Leftditch.SRC, False)
        SrLF.Text = makestring(ditch9.Leftditch.SRF, False)
        DisL.Text = makestring(ditch9.Leftditch.Dist, False)
        DisL1.Text = makestring(ditch9.Leftditch.dist1, False)
        DisLF.Text = makestring(ditch9.Leftditch.DistlF, False)
        DLF.Text = makestring(ditch9.Leftditch.DistF, False)
        If ditch9.Leftditch.freeze = 1 Then
            ChbFl.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChbFl.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ditch9.Leftditch.CheckEx = 1 Then
            ChGrL.CheckState = 1
        Else
            ChGrL.CheckState = 0
        End If
        If ditch9.Leftditch.DepFfrom = 1 Then
            OptSideL.Checked = True
        Else
            OptEdgeL.Checked = True
        End If
        If ditch9.Leftditch.start_Renamed = 1 Then
            OptFrDesL.Checked = True
        Else
            OptFrStL.Checked = True
        End If
        If ditch9.Leftditch.end_Renamed = 1 Then
            OptAtDesL.Checked = True
        Else
            OptAtStL.Checked = True
        End If
        OffsL.Text = makestring(ditch9.Leftditch.offs, False)
        DhL.Text = makestring(ditch9.Leftditch.dH, False)
        'side ditch right
        RL.Text = makestring(ditch9s.Leftditch.slopeL, False)
        RR.Text = makestring(ditch9s.Leftditch.slopeR, False)
        WidR.Text = makestring(ditch9s.Leftditch.bottom, False)
        FrSecEdR.Text = makestring(ditch9s.Leftditch.Depedg, False)
        DepthRC.Text = makestring(ditch9s.Leftditch.DepC, False)
        DepthRF.Text = makestring(ditch9s.Leftditch.DepF, False)
        SlRC.Text = makestring(ditch9s.Leftditch.SLC, False)
        SlRF.Text = makestring(ditch9s.Leftditch.SLF, False)
        SrRC.Text = makestring(ditch9s.Leftditch.SRC, False)
        SrRF.Text = makestring(ditch9s.Leftditch.SRF, False)
        DisR.Text = makestring(ditch9s.Leftditch.Dist, False)
        DisR1.Text = makestring(ditch9s.Leftditch.dist1, False)
        DisRF.Text = makestring(ditch9s.Leftditch.DistlF, False)
        DRF.Text = makestring(ditch9s.Leftditch.DistF, False)
        If ditch9s.Leftditch.freeze = 1 Then
            ChbFr.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ChbFr.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If ditch9s.Leftditch.CheckEx = 1 Then
            ChGrR.CheckState = 1
        Else
            ChGrR.CheckState = 0
        End If
        If ditch9s.Leftditch.DepFfrom = 1 Then
            OptSideR.Checked = True
        Else
            OptEdgeR.Checked = True
        End If
        If ditch9s.Leftditch.start_Renamed = 1 Then
            OptFrDesR.Checked = True
        Else
            OptFrStR.Checked = True
        End If
        If ditch9s.Leftditch.end_Renamed = 1 Then
            OptAtDesR.Checked = True
        Else
            OptAtStR.Checked = True
        End If

        OffsR.Text = makestring(ditch9s.Leftditch.offs, False)
        DhR.Text = makestring(ditch9s.Leftditch.dH, False)
        ' Both ditch refreshes run only after both sides' controls hold the new values.
        UpdateDitchl()
        UpdateDitchR()

        With Basin
            ' Shrinking to one row and then setting 82 rows gives 81 data rows, 1 to 81, for the
            ' loop below. Fillnums5 runs on the regrown grid before any cell is written.
            .Rows = 1
            .Rows = 82
            .TopRow = 38

            Fillnums5((Basin))
            ' Row i reads array index v = i - 1, so row 1 shows st11(0) and row 81 shows st11(80).
            ' Columns 1 and 2 are written only where st11(v) is non-empty, after conversion
            ' through MyCsng, while columns 4 and 5 are written on every row.
            For i = 1 To .Rows - 1
                .row = i
                If st11(v) <> "" Or v = 40 Then
                    .col = 1
                    If st11(v) <> "" Then
                        .Text = makestring(MyCsng(st11(v)), False)
                        .col = 2
                        .Text = makeC(MyCsng(el1(v)))
                    End If
                End If
                .col = 4
                .Text = COVEr5(v)
                .col = 5
                .Text = List5(v)
                v = v + 1
            Next i
        End With


        ' The stored left and right closure values are assigned directly as CheckState values.
        Closure.CheckState = CopyClosure.left_Renamed
        ClosureR.CheckState = CopyClosure.right_Renamed
        'UPDATE SUBBASE
        v = 0
        With Structure_Renamed
            .Rows = 1
            .Rows = 82
            .TopRow = 38

            ' Same rebuild as Basin, with subbase arrays and an extra column 9 filled from LayerT.
            Fillnums5(Structure_Renamed)
            For i = 1 To .Rows - 1
                .row = i
                If st1S(v) <> "" Or v = 40 Then
                    .col = 1
                    If st1S(v) <> "" Then
                        .Text = makestring(MyCsng(st1S(v)), False)
                        .col = 2
                        .Text = makeC(MyCsng(el1S(v)))
                    End If
                End If
                .col = 4
                .Text = COVEr5S(v)
                .col = 5
                .Text = List5S(v)
                .col = 9
                .Text = LayerT(v) 'layer
                v = v + 1
            Next i
        End With
        'main slopes change
        With Berma1
            ' Berma5 entries 1 to 12 fill rows 2, 3, 5 and 6, three cells per row. Entry 7, for
            ' example, lands in row 5, column 1, and row 4 is not written.
            .row = 2
            .col = 1
            .Text = Berma5(1)
            .row = 2
            .col = 2
            .Text = Berma5(2)
            .row = 2
            .col = 3
            .Text = Berma5(3)
            .row = 3
            .col = 1
            .Text = Berma5(4)
            .row = 3
            .col = 2
            .Text = Berma5(5)
            .row = 3
            .col = 3
            .Text = Berma5(6)
            .row = 5
            .col = 1
            .Text = Berma5(7)
            .row = 5
            .col = 2
            .Text = Berma5(8)
            .row = 5
            .col = 3
            .Text = Berma5(9)
            .row = 6
            .col = 1
            .Text = Berma5(10)
            .row = 6
            .col = 2
            .Text = Berma5(11)
            .row = 6
            .col = 3
            .Text = Berma5(12)
        End With
        ' Indices 0 to 3 of Slope3 and Slope3S go to cut-left, fill-left, cut-right and
        ' fill-right, in that order.
        CutLeft1.Text = Slope3(0)
        FillLeft1.Text = Slope3(1)
        CutRight1.Text = Slope3(2)
        FillRight1.Text = Slope3(3)
        CutLeft2.Text = Slope3S(0)
        FillLeft2.Text = Slope3S(1)
        CutRight2.Text = Slope3S(2)
        FillRight2.Text = Slope3S(3)
        With SideSlope
            ' itemp is both the grid row and the CopyVar array index, so each CopyVar array needs
            ' an entry for every data row. Row 0 is never written.
            For itemp = 1 To .Rows - 1
                .row = itemp
                .TextMatrix(itemp, 0) = CopyVar.height1(itemp)
                .TextMatrix(itemp, 1) = CopyVar.Lslope1(itemp)
                .TextMatrix(itemp, 2) = CopyVar.Lslope2(itemp)
                .TextMatrix(itemp, 3) = CopyVar.Rslope1(itemp)
                .TextMatrix(itemp, 4) = CopyVar.Rslope2(itemp)
            Next itemp
        End With
        PutGuardrailscreen(GuardRailCopy)
        With Beside1
        ' Be2 index k fills the k-th of rows 2, 3, 5 and 6, with distance, width, height and slope
        ' in columns 1 to 4.
        .row = 2
        .col = 1
        .Text = Be2.Bdist(1)
        .col = 2
        .Text = Be2.Bwidth(1)
        .col = 3
        .Text = Be2.Bheight(1)
        .col = 4
        .Text = Be2.Bslope(1)
        .row = 3
        .col = 1
        .Text = Be2.Bdist(2)
        .col = 2
        .Text = Be2.Bwidth(2)
        .col = 3
        .Text = Be2.Bheight(2)
        .col = 4
        .Text = Be2.Bslope(2)
        .row = 5
        .col = 1
        .Text = Be2.Bdist(3)
        .col = 2
        .Text = Be2.Bwidth(3)
        .col = 3
        .Text = Be2.Bheight(3)
        .col = 4
        .Text = Be2.Bslope(3)
        .row = 6
        .col = 1
        .Text = Be2.Bdist(4)
        .col = 2
        .Text = Be2.Bwidth(4)
        .col = 3
        .Text = Be2.Bheight(4)
        .col = 4
        .Text = Be2.Bslope(4)
        End With
        ' Same cell layout as Berma1: EdgeSlopes5 entries 1 to 12 go to rows 2, 3, 5 and 6.
        With EdgeSlopes
            .row = 2
            .col = 1
            .Text = EdgeSlopes5(1)
            .row = 2
            .col = 2
            .Text = EdgeSlopes5(2)
            .row = 2
            .col = 3
            .Text = EdgeSlopes5(3)
            .row = 3
            .col = 1
            .Text = EdgeSlopes5(4)
            .row = 3
            .col = 2
            .Text = EdgeSlopes5(5)
            .row = 3
            .col = 3
            .Text = EdgeSlopes5(6)
            .row = 5
            .col = 1
            .Text = EdgeSlopes5(7)
            .row = 5
            .col = 2
            .Text = EdgeSlopes5(8)
            .row = 5
            .col = 3
            .Text = EdgeSlopes5(9)
            .row = 6
            .col = 1
            .Text = EdgeSlopes5(10)
            .row = 6
            .col = 2
            .Text = EdgeSlopes5(11)
            .row = 6
            .col = 3
            .Text = EdgeSlopes5(12)
        End With
        'surface layers
        If ExistLayersRoad(Globalvalue, 1) Then
            ' j stays 0 when no surface layers exist, and the block is then skipped. Because the
            ' loop starts at 1, index 0 of DesCopyLayers is never copied, and an array whose upper
            ' bound is 0 is skipped as well.
            j = 0
            j = UBound(DesCopyLayers)
        End If
        If j > 0 Then
            For H1 = 1 To UBound(DesCopyLayers)
                v = 0
                ' DesInsert serves as a scratch grid here. For each layer it is cleared, filled
                ' from Xsub and Hsub, and passed to PutSectLayers with type 1, so after the loop
                ' it holds the last layer, not necessarily the selected one.
                With DesInsert
                .Rows = 1
                .Rows = 82
                .TopRow = 38
                    Fillnums5((DesInsert))
                    For K = 1 To .Rows - 1
                        .row = K
                        If DesCopyLayers(H1).Xsub(v) <> "" Or v = 40 Then
                            If DesCopyLayers(H1).Xsub(v) <> "" Then
                                .col = 1
                                .Text = makeC(DesCopyLayers(H1).Xsub(v))
                                .col = 2
                                .Text = makeC(DesCopyLayers(H1).Hsub(v))
                            End If
                        End If
                        v = v + 1
                    Next K
                    .Redraw = True
                End With
                PutSectLayers(Globalvalue, (DesInsert), station2.Text, DesCopyLayers(H1).NameL, 1)
                'get radio buttons
                If DesInsert.Visible = True Then
                    ' A layer counts as the left selection only while the left tab is on index 1
                    ' and the combo text equals the layer name. If several layers match, the last
                    ' one wins.
                    If LeftT.SelectedIndex = 1 And GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) = DesCopyLayers(H1).NameL Then
                        W = DesCopyLayers(H1).NameL
                    End If
                End If

                If DesInsertR.Visible = True Then
                    ' Right-side version of the same test. The stored grid contents still come
                    ' from DesInsert, and only the name is remembered for DesInsertR.
                    If RightT.SelectedIndex = 1 And GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex) = DesCopyLayers(H1).NameL Then
                        w1 = DesCopyLayers(H1).NameL
                    End If
                End If
            Next H1
            ' The remembered layer is read back from storage into the visible grid, renumbered and
            ' recomputed. Only the right grid has Redraw set here.
            If W <> "" Then
                GetSectLayers(Globalvalue, (DesInsert), station2.Text, W, 1)
                Fillnums5((DesInsert))
                updateallslopes((DesInsert))
            End If
            If w1 <> "" Then
                GetSectLayers(Globalvalue, (DesInsertR), station2.Text, w1, 1)
                Fillnums5((DesInsertR))
                updateallslopes((DesInsertR))
                DesInsertR.Redraw = True
            End If
        End If
        ' Clearing these keeps a surface-layer selection or count from carrying over into the
        ' subbase block.
        W = ""
        w1 = ""
        j = 0
        'subbase layers
        If ExistLayersRoad(Globalvalue, 2) Then
            j = 0
            j = UBound(StructCopyLayers)
        End If
        If j > 0 Then
            ' Mirrors the surface block for subbase layers, using StructInsert, layer type 2 and
            ' tab index 2.
            For H1 = 1 To UBound(StructCopyLayers)
                v = 0
                With StructInsert
                .Rows = 1
                .Rows = 82
                .TopRow = 38
                    Fillnums5((StructInsert))
                    For K = 1 To .Rows - 1
                        .row = K
                        If StructCopyLayers(H1).Xsub(v) <> "" Or v = 0 Then
                            If StructCopyLayers(H1).Xsub(v) <> "" Then
                                .col = 1
                                .Text = makeC(StructCopyLayers(H1).Xsub(v))
                                .col = 2
                                .Text = makeC(StructCopyLayers(H1).Hsub(v))
                            End If
                        End If
                        v = v + 1
                    Next K
                    .Redraw = True
                End With

                ' Stored with type 2, so GetSectLayers below must be asked for type 2 to read it
                ' back.
                PutSectLayers(Globalvalue, (StructInsert), station2.Text, StructCopyLayers(H1).NameL, 2)
                'get radio buttons
                If StructInsert.Visible = True Then
                    If LeftT.SelectedIndex = 2 And GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) = StructCopyLayers(H1).NameL Then
                        W = StructCopyLayers(H1).NameL
                    End If
                End If
                If StructInsertR.Visible = True Then
                    ' Matched only while the right tab is on index 2 and the right combo shows
                    ' this layer's name.
                    If RightT.SelectedIndex = 2 And GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex) = StructCopyLayers(H1).NameL Then
                        w1 = StructCopyLayers(H1).NameL
                    End If
                End If
            Next H1
            ' The matched subbase layer replaces the scratch contents of StructInsert, then is
            ' renumbered and recomputed for display.
            If W <> "" Then
                GetSectLayers(Globalvalue, (StructInsert), station2.Text, W, 2)
                Fillnums5((StructInsert))
                updateallslopes((StructInsert))
            End If
            If w1 <> "" Then
                GetSectLayers(Globalvalue, (StructInsertR), station2.Text, w1, 2)
                Fillnums5((StructInsertR))
                updateallslopes((StructInsertR))
                StructInsertR.Redraw = True
            End If
        End If

        ' Basin and Structure_Renamed go through an Object variable to updateallslopes only after
        ' all layer storage is done, then are scrolled back to row 38 and repainted.
        [variant] = Basin
        updateallslopes([variant])
        With [variant]
            .TopRow = 38
            .Redraw = True
        End With
        [variant] = Structure_Renamed
        updateallslopes([variant])

        With [variant]
            .TopRow = 38
            .Redraw = True
        End With

        ' Saving happens after every control and layer grid has been refilled, so it sees the
        ' completed form.
        writetoDB()
        Exit Sub
' Error 9 resumes at the next statement, so a subscript out of range skips only the one
' assignment that failed. Any other error number, including 13, is shown and ends the sub, so
' writetoDB is not reached and the fields already filled stay on screen unsaved.
errs:
        If Err.Number = 9 Then
            Resume Next
        End If
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
#End Region
End Class

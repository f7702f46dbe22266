' Copies the road cross-section screen into arrays and structures shared across the class, so the
' whole section can be reproduced later. The buffers are cleared first. Then come the left and
' right ditch fields, the Basin and Structure grids, slope and berm values, side slopes,
' guardrail, beside and edge-slope cells, and finally each named design and structure layer. Every
' grid walk writes only non-empty cells, which is why the clearing has to happen first. A
' type-mismatch error skips just the failing statement, while any other error ends the copy
' part-way.
Option Compare Text
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When checked, the left ditch's end_Renamed is stored as 1; otherwise it is 2.
    ''' </summary>
    Public WithEvents OptAtDesL As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' When checked, the left ditch's start_Renamed is stored as 1; otherwise it is 2.
    ''' </summary>
    Public WithEvents OptFrDesL As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Its text is converted with MyCsng into ditch9.Leftditch.DistlF.
    ''' </summary>
    Public WithEvents DisLF As ExtensionsUI.TextBoxEx

    Public Sub CopyALL1()
        ' Error 13 (type mismatch, e.g. from a non-numeric field) resumes at the following
        ' statement. Any other error jumps to ErrHand and leaves the sub with the buffers partly
        ' filled.
        On Error GoTo ErrHand
        ' Be2 is initialized here, before its Bdist, Bwidth, Bheight and Bslope entries are filled
        ' from Beside1 further down.
        Be2.Initialize()
        Dim it1 As Short
        ' The grid loops below assign a slot only when its cell is non-empty. Without this
        ' clearing, values from an earlier copy would remain in slots whose cells are now blank.
        Array.Clear(el1, 0, el1.Length)
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        Array.Clear(el1S, 0, el1S.Length)
        Array.Clear(COVEr5S, 0, COVEr5S.Length)
        Array.Clear(List5S, 0, List5S.Length)
        Array.Clear(st1S, 0, st1S.Length)
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(LayerT, 0, LayerT.Length)
        ' Both layer arrays are dropped entirely, then regrown with ReDim Preserve only for slots
        ' that have a layer name, so no layer from a previous copy survives.
        Erase RoadSectLayers.DesCopyLayers
        Erase RoadSectLayers.StructCopyLayers
        ' These loop variables are Object, so they are converted with CShort or CInt wherever they
        ' index a grid or array.
        Dim t As Object
        Dim j As Object
        Dim i As Object, k As Object

        ' it1 is the output index into the parallel arrays and is reset to 0 before each grid
        ' walk.
        it1 = 0
        ' The base elevation goes through ConvertPoint before MyCsng, the same conversion the grid
        ' coordinates use.
        ele5 = MyCsng(ConvertPoint(Elevation1.Text))


        'LEFTDITCH
        ditch9.Leftditch.slopeL = MyCsng(LL.Text)
        ' Each left ditch text box is converted with MyCsng into the matching ditch9.Leftditch
        ' member.
        ditch9.Leftditch.slopeR = MyCsng(LR.Text)
        ditch9.Leftditch.bottom = MyCsng(WidL.Text)
        ditch9.Leftditch.Depedg = MyCsng(FrSecEdL.Text)
        ditch9.Leftditch.DepC = MyCsng(DepthLC.Text)
        ditch9.Leftditch.DepF = MyCsng(DepthLF.Text)
        ditch9.Leftditch.SLC = MyCsng(SlLC.Text)
        ditch9.Leftditch.SLF = MyCsng(SlLF.Text)
        ditch9.Leftditch.SRC = MyCsng(SrLC.Text)
        ditch9.Leftditch.SRF = MyCsng(SrLF.Text)
        ditch9.Leftditch.Dist = MyCsng(DisL.Text)
        ditch9.Leftditch.dist1 = MyCsng(DisL1.Text)
        ditch9.Leftditch.DistlF = MyCsng(DisLF.Text)
        ditch9.Leftditch.DistF = MyCsng(DLF.Text)

        ' The option flags are coded 1 when the named button is checked and 2 otherwise.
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

        ' CheckState 1 is Checked, so Unchecked (0) and Indeterminate (2) both store 0.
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


        'RIGHTDITCH
        ditch9s.Leftditch.slopeL = MyCsng(RL.Text)
        ' The right ditch is stored in the Leftditch member of ditch9s, using the same layout and
        ' codes as the left side.
        ditch9s.Leftditch.slopeR = MyCsng(RR.Text)
        ditch9s.Leftditch.bottom = MyCsng(WidR.Text)
        ditch9s.Leftditch.Depedg = MyCsng(FrSecEdR.Text)
        ditch9s.Leftditch.DepC = MyCsng(DepthRC.Text)
        ditch9s.Leftditch.DepF = MyCsng(DepthRF.Text)
        ditch9s.Leftditch.SLC = MyCsng(SlRC.Text)
        ditch9s.Leftditch.SLF = MyCsng(SlRF.Text)
        ditch9s.Leftditch.SRC = MyCsng(SrRC.Text)
        ditch9s.Leftditch.SRF = MyCsng(SrRF.Text)
        ditch9s.Leftditch.Dist = MyCsng(DisR.Text)
        ditch9s.Leftditch.dist1 = MyCsng(DisR1.Text)
        ditch9s.Leftditch.DistlF = MyCsng(DisRF.Text)
        ditch9s.Leftditch.DistF = MyCsng(DRF.Text)

        If OptSideR.Checked = True Then
            ditch9s.Leftditch.DepFfrom = 1
        Else
            ditch9s.Leftditch.DepFfrom = 2
        End If

        If OptFrDesR.Checked = True Then
            ditch9s.Leftditch.start_Renamed = 1
        Else
            ditch9s.Leftditch.start_Renamed = 2
        End If

        If OptAtDesR.Checked = True Then
            ditch9s.Leftditch.end_Renamed = 1
        Else
            ditch9s.Leftditch.end_Renamed = 2
        End If

        ' Freeze and CheckEx follow the left side's rule: 1 only for CheckState 1, otherwise 0.
        If ChbFr.CheckState = 1 Then
            ditch9s.Leftditch.freeze = 1
        Else
            ditch9s.Leftditch.freeze = 0
        End If
        If ChGrR.CheckState = 1 Then
            ditch9s.Leftditch.CheckEx = 1
        Else
            ditch9s.Leftditch.CheckEx = 0
        End If

        ditch9s.Leftditch.offs = MyCsng(OffsR.Text)
        ditch9s.Leftditch.dH = MyCsng(DhR.Text)


        With Basin
            ' it1 advances on every row, including the skipped rows 1 and 81, so grid row k always
            ' lands in slot k-1. For example, row 5 goes to slot 4. Rows 1 and 81 leave slots 0
            ' and 80 without station or elevation, yet their columns 4 and 5 are still copied.
            For k = 1 To .Rows - 1
                .row = CShort(k)
                If .row <> 1 And .row <> 81 Then
                    .col = 1
                    If .Text <> "" Then
                        st11(it1) = makeC(MyCsng(ConvertPoint(.Text)))
                    End If
                    ' Either branch reads column 2 through ConvertPoint and MyCsng and stores the
                    ' number back as a string.
                    If EleDH = 1 And Elevation1.Visible = True Then
                        .col = 2
                        If .Text <> "" Then el1(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                    Else
                        .col = 2
                        If .Text <> "" Then el1(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                    End If
                End If

                .col = 4
                If .Text <> "" Then COVEr5(it1) = .Text
                .col = 5
                If .Text <> "" Then List5(it1) = .Text
                it1 = CShort(it1 + 1)
            Next
        End With


        'CLOSURE
        CopyClosure.left_Renamed = Closure.CheckState
        CopyClosure.right_Renamed = ClosureR.CheckState


        ' structure
        it1 = 0
        ' This follows the Basin walk, with three differences: column 1 skips ConvertPoint, column
        ' 2 is kept as raw text when EleDH is 1 and Elevation1 is visible, and column 9 is also
        ' copied into LayerT.
        With Structure_Renamed
            For k = 1 To .Rows - 1
                .row = CShort(k)
                If .row <> 1 And .row <> 81 Then
                    .col = 1
                    If .Text <> "" Then
                        st1S(it1) = makeC(MyCsng(.Text))
                    End If
                    If EleDH = 1 And Elevation1.Visible = True Then
                        .col = 2
                        If .Text <> "" Then el1S(it1) = .Text
                    Else
                        .col = 2
                        If .Text <> "" Then el1S(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                    End If
                End If

                .col = 4
                If .Text <> "" Then COVEr5S(it1) = .Text
                .col = 5
                If .Text <> "" Then List5S(it1) = .Text
                .col = 9
                If .Text <> "" Then LayerT(it1) = .Text
                it1 = CShort(it1 + 1)
            Next
        End With

        'BERMA PROTECTION
        Slope3(0) = MyCsng(ConvertPoint(CutLeft1.Text))
        ' The Slope3 slots run cut left, fill left, cut right, fill right. Slope3S holds the same
        ' four values from the second set of boxes.
        Slope3(1) = MyCsng(ConvertPoint(FillLeft1.Text))
        Slope3(2) = MyCsng(ConvertPoint(CutRight1.Text))
        Slope3(3) = MyCsng(ConvertPoint(FillRight1.Text))

        Slope3S(0) = MyCsng(ConvertPoint(CutLeft2.Text))
        Slope3S(1) = MyCsng(ConvertPoint(FillLeft2.Text))
        Slope3S(2) = MyCsng(ConvertPoint(CutRight2.Text))
        Slope3S(3) = MyCsng(ConvertPoint(FillRight2.Text))


        ' Grid rows 2, 3, 5 and 6, columns 1 to 3, are flattened row by row into Berma5(1..12),
        ' and row 4 is never read. For example, row 5 column 2 goes to index 8.
        With Berma1


            .row = 2
            .col = 1
            Berma5(1) = .Text

            .row = 2
            .col = 2
            Berma5(2) = .Text

            .row = 2
            .col = 3
            Berma5(3) = .Text

            .row = 3
            .col = 1
            Berma5(4) = .Text

            .row = 3
            .col = 2
            Berma5(5) = .Text

            .row = 3
            .col = 3
            Berma5(6) = .Text

            .row = 5
            .col = 1
            Berma5(7) = .Text

            .row = 5
            .col = 2
            Berma5(8) = .Text

            .row = 5
            .col = 3
            Berma5(9) = .Text

            .row = 6
            .col = 1
            Berma5(10) = .Text

            .row = 6
            .col = 2
            Berma5(11) = .Text


            .row = 6
            .col = 3
            Berma5(12) = .Text


        End With

        With SideSlope
            ' Every row from 1 is copied through TextMatrix. Columns 0 to 4 go into height1,
            ' Lslope1, Lslope2, Rslope1 and Rslope2 at index j.
            For j = 1 To .Rows - 1
                .row = CShort(j)
                CopyVar.height1(CInt(j)) = .TextMatrix(CInt(j), 0)
                CopyVar.Lslope1(CInt(j)) = .TextMatrix(CInt(j), 1)
                CopyVar.Lslope2(CInt(j)) = .TextMatrix(CInt(j), 2)
                CopyVar.Rslope1(CInt(j)) = .TextMatrix(CInt(j), 3)
                CopyVar.Rslope2(CInt(j)) = .TextMatrix(CInt(j), 4)
            Next
        End With

        'GUARDRAIL
        GetGuardRailScreen(GuardRailCopy, CSng(station2.Text))

        ' BESID
        With Beside1

            ' Rows 2, 3, 5 and 6 map to Be2 indices 1 to 4. Columns 1 to 4 map to Bdist, Bwidth,
            ' Bheight and Bslope.
            .row = 2
            .col = 1
            Be2.Bdist(1) = .Text
            .col = 2
            Be2.Bwidth(1) = .Text
            .col = 3
            Be2.Bheight(1) = .Text
            .col = 4
            Be2.Bslope(1) = .Text

            .row = 3
            .col = 1
            Be2.Bdist(2) = .Text
            .col = 2
            Be2.Bwidth(2) = .Text
            .col = 3
            Be2.Bheight(2) = .Text
            .col = 4
            Be2.Bslope(2) = .Text

            .row = 5
            .col = 1
            Be2.Bdist(3) = .Text
            .col = 2
            Be2.Bwidth(3) = .Text
            .col = 3
            Be2.Bheight(3) = .Text
            .col = 4
            Be2.Bslope(3) = .Text

            .row = 6
            .col = 1
            Be2.Bdist(4) = .Text
            .col = 2
            Be2.Bwidth(4) = .Text
            .col = 3
            Be2.Bheight(4) = .Text
            .col = 4
            Be2.Bslope(4) = .Text


        End With


        ' This uses the same 12-cell layout as Berma1: rows 2, 3, 5 and 6 by columns 1 to 3 go
        ' into EdgeSlopes5(1..12).
        With EdgeSlopes
            .row = 2
            .col = 1
            EdgeSlopes5(1) = .Text

            .row = 2
            .col = 2
            EdgeSlopes5(2) = .Text

            .row = 2
            .col = 3
            EdgeSlopes5(3) = .Text

            .row = 3
            .col = 1
            EdgeSlopes5(4) = .Text

            .row = 3
            .col = 2
            EdgeSlopes5(5) = .Text

            .row = 3
            .col = 3
            EdgeSlopes5(6) = .Text

            .row = 5
            .col = 1
            EdgeSlopes5(7) = .Text

            .row = 5
            .col = 2
            EdgeSlopes5(8) = .Text

            .row = 5
            .col = 3
            EdgeSlopes5(9) = .Text

            .row = 6
            .col = 1
            EdgeSlopes5(10) = .Text

            .row = 6
            .col = 2
            EdgeSlopes5(11) = .Text

            .row = 6
            .col = 3
            EdgeSlopes5(12) = .Text


        End With

        ' A slot is handled only if its design layer has a name. The array then grows to index i
        ' with Preserve, and element i is initialized. GetSectLayers fills DesInsert for this
        ' station with type 1, and the grid is copied exactly like Basin. If only slots 2 and 5
        ' are named, the upper bound becomes 5, and elements 0, 1, 3 and 4 are never initialized.
        For i = 1 To 10
            If AllDesignLayers(i).LayerName <> "" Then
                ReDim Preserve RoadSectLayers.DesCopyLayers(i)
                RoadSectLayers.DesCopyLayers(i).Initialize()
                GetSectLayers(Globalvalue, DesInsert, station2.Text, AllDesignLayers(i).LayerName, 1)
                it1 = 0
                With DesInsert
                    For k = 1 To .Rows - 1
                        .row = CShort(k)
                        If .row <> 1 And .row <> 81 Then
                            .col = 1
                            If .Text <> "" Then
                                RoadSectLayers.DesCopyLayers(i).Xsub(it1) = makeC(MyCsng(ConvertPoint(.Text)))
                            End If
                            If EleDH = 1 And Elevation1.Visible = True Then
                                .col = 2
                                If .Text <> "" Then
                                    RoadSectLayers.DesCopyLayers(i).Hsub(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                                End If
                            Else
                                .col = 2
                                If .Text <> "" Then
                                    RoadSectLayers.DesCopyLayers(i).Hsub(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                                End If
                            End If
                        End If

                        it1 = CShort(it1 + 1)
                    Next
                End With


                RoadSectLayers.DesCopyLayers(i).NameL = AllDesignLayers(i).LayerName
            End If
            ' Fillnums5 runs on DesInsert after every slot while it is visible, whether or not
            ' that slot had a layer.
            If DesInsert.Visible = True Then Fillnums5(DesInsert)

            ' This uses type 2 and the Structure grid's conversion rules: column 1 has no
            ' ConvertPoint, and column 2 is raw text when EleDH is 1 and Elevation1 is visible.
            If AllStructureLayers(i).LayerName <> "" Then
                it1 = 0
                ReDim Preserve RoadSectLayers.StructCopyLayers(i)
                RoadSectLayers.StructCopyLayers(i).Initialize()
                GetSectLayers(Globalvalue, StructInsert, station2.Text, AllStructureLayers(i).LayerName, 2)
                With StructInsert
                    For k = 1 To .Rows - 1
                        .row = CShort(k)
                        If .row <> 1 And .row <> 81 Then
                            .col = 1
                            If .Text <> "" Then
                                RoadSectLayers.StructCopyLayers(i).Xsub(it1) = makeC(MyCsng(.Text))
                            End If
                            If EleDH = 1 And Elevation1.Visible = True Then
                                .col = 2
                                If .Text <> "" Then
                                    RoadSectLayers.StructCopyLayers(i).Hsub(it1) = .Text
                                End If
                            Else
                                .col = 2
                                If .Text <> "" Then
                                    RoadSectLayers.StructCopyLayers(i).Hsub(it1) = CStr(MyCsng(ConvertPoint(.Text)))
                                End If
                            End If
                        End If

                        it1 = CShort(it1 + 1)
                    Next
                End With
                RoadSectLayers.StructCopyLayers(i).NameL = AllStructureLayers(i).LayerName

            End If
        Next i
        ' StructInsert is passed to Fillnums5 only once, after all ten slots.
        If StructInsert.Visible = True Then Fillnums5(StructInsert)
        Exit Sub
' Setting t has no effect on the flow here. Only error 13 resumes. Every other error falls through
' to End Sub, so the steps that follow it are skipped.
ErrHand:
        t = 0
        If Err.Number = 13 Then
            Resume Next
        End If
    End Sub
End Class

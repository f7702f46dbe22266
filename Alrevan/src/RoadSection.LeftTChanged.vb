' Switches which editing panels the road-section form shows when the left-side type selector
' changes, and re-applies the right-side selector in the same pass. It reads the general
' parameters and looks up the current section's closure flags in the database. It then redraws any
' ditch or barrier marked as changed, hides every switchable panel, and shows and positions the
' panels for LeftT's index, then those for RightT's index. Both selectors drive the same shared
' panel controls, so the right-side pass runs last and can move or hide what the left pass showed.
' Any runtime error is cleared and execution resumes at the next statement, so one failing step
' does not stop the rest of the layout.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Event Methods"
    ''' <summary>
    ''' Rebuilds the layout from scratch on each call. Apart from the items already held by the
    ''' right-hand combo, the result depends only on the two selectors' indices, the selected
    ''' SectionsList row, the layer arrays and the change flags, not on which panels were visible
    ''' before.
    ''' </summary>
    Public Sub LeftT_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LeftT.SelectedIndexChanged
        ' Every runtime error after this point jumps to changetype1, which clears the error and
        ' resumes at the statement after the one that failed. A failing CShort or recordset call
        ' therefore skips just that step.
        On Error GoTo changetype1
        Dim i
        Dim cancel As Boolean
        Dim param1 As GeneralParameters.Parameters
        ' param1 is passed to readparameters and afterwards supplies the language for
        ' convertstring and the default closure state used when the database holds no value.
        GlobalParams.generalParam.readparameters(param1)
        Right8.Visible = False
        Left8.Visible = False
        Dim count1 As Short = RightT.SelectedIndex
        Dim count2 As Short = RightT.SelectedIndex
        ' Runs the LeftT validation logic directly, with a CancelEventArgs whose Cancel starts as
        ' False, before any panel is changed.
        LeftT_Validating(LeftT, New System.ComponentModel.CancelEventArgs(cancel))

        EdgeSlopes.Visible = False
        LeftSl1.Visible = False
        RightSl1.Visible = False
        LeftSl2.Visible = False
        RightSl2.Visible = False
        TYLEFT.Visible = False
        TYRIGHT.Visible = False
        Dim clrecord As DAO.Recordset
        Dim closur As String
        Dim closurR As String
        Dim st As String
        ' st is column 2 of the selected SectionsList row. An empty value skips the closure lookup
        ' and the left-side barrier fill further down.
        st = SectionsList.TextMatrix(SectionsList.row, 2)
        FrGuard.Visible = False
        BwL.Visible = False
        BwR.Visible = False

        If st <> "" Then
            ' Single quotes in st are doubled so the name stays one SQL string literal; for
            ' example a'b becomes a''b. Only the first record of the result, ordered by indexput,
            ' is read.
            clrecord = ROADS.db.OpenRecordset("select * from " & Globalvalue & "names where st ='" & Replace(st, "'", "''") & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)

            If clrecord.RecordCount > 0 Then

                ' Closure and ClosureR are copied only when not null. Otherwise the strings stay
                ' Nothing, which VB treats as equal to "" in the <> "" tests below, so the
                ' parameter default applies.
                If Not IsDBNull(clrecord.Fields("Closure").Value) Then

                    closur = clrecord.Fields("Closure").Value
                End If
                If Not IsDBNull(clrecord.Fields("ClosureR").Value) Then

                    closurR = clrecord.Fields("ClosureR").Value
                End If

            End If

            ' The recordset is closed whether or not a row was found.
            clrecord.Close()
            clrecord = Nothing

        End If

        'REDRAW DitchLeft IF has been chenged
        If ChangeLDitch = True Then
            ' Each ditch is redrawn once and its flag is cleared, so later selection changes do
            ' not redraw it again until the flag is set elsewhere. The right ditch follows the
            ' same pattern.
            ROADS.UpdateDitchl()
            ChangeLDitch = False
        End If

        'REDRAW DitchRight IF has been chenged
        If ChangeRDitch = True Then
            ROADS.UpdateDitchR()
            ChangeRDitch = False
        End If
        'Mod for guardrails
        FrBarrier.Visible = False 'NOT DELETE THAT
        'END MOD FOR GUARDRAILS

        'Mod. barriers
        If ChangeGuardrails = True Then
            ' Unlike the ditch flags, ChangeGuardrails is not cleared here, so the barrier update
            ' repeats on every selection change while it stays True.
            ROADS.UpdateBarrier(Globalvalue, st)
        End If

        'end mod barriers
        Exist.Visible = False
        Structure_Renamed.Visible = False
        Basin.Visible = False
        Pavement.Visible = False
        Berma1.Visible = False
        SideSlope.Visible = False
        Max5.Visible = False
        ChbFl.Visible = False
        ChbFr.Visible = False
        Right55.Visible = False
        Util.Visible = False
        Land.Visible = False
        Beside1.Visible = False
        DesInsert.Visible = False
        ExistInsert.Visible = False
        StructInsert.Visible = False
        DesInsertR.Visible = False
        ExistInsertR.Visible = False
        StructInsertR.Visible = False
        ColorLayerL.Visible = False
        cmbInsertLayersL.Visible = False
        ExistLayerSR.Visible = False
        ExistLayerSL.Visible = False
        ExistLayerSRR.Visible = False
        ExistLayerSLR.Visible = False
        FrClose.Visible = False
        FrCloseR.Visible = False
        ' Cases 0 to 2 show the Existing G.L., Designed G.L. and Structure layer panels, backed by
        ' AllLayers, AllDesignLayers and AllStructureLayers. NewLayers takes that family (0, 1 or
        ' 2) as its first argument, and as its second argument 0 for the left combo or 1 for the
        ' right.
        Select Case LeftT.SelectedIndex 'LeftT->Left side->Left Window
            Case 0
                ' The layer list comes from NewLayers when layer 0 is named, or when layers 9 and
                ' 10 are both named and visible. Otherwise the combo gets one localized entry, the
                ' main layer name from NameLayerMain and the GL colour swatch, and NewLayers still
                ' runs if layer 1 is named.
                If AllLayers(0).LayerName <> "" Or (AllLayers(9).LayerName <> "" And AllLayers(9).Visible = True And AllLayers(10).LayerName <> "" And AllLayers(10).Visible = True) Then
                    Call NewLayers(0, 0)
                    cmbInsertLayersL.Visible = True
                Else
                    cmbInsertLayersL.Items.Clear()
                    cmbInsertLayersL.Visible = True
                    cmbInsertLayersL.Items.Add(convertstring("Existing G.L.", param1.lang))
                    Call NameLayerMain(0)
                    cmbInsertLayersL.SelectedIndex = 0

                    ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.GL)
                    If AllLayers(1).LayerName <> "" Then
                        Call NewLayers(0, 0)
                    End If
                    ColorLayerL.Visible = True
                End If

                ' Exist is placed 0.66 swidth units right of Butto1. The right-side pass may move
                ' it to Butto2 afterwards.
                Exist.Left = Butto1 + 0.66 * MODULE11.swidth
                Exist.Visible = True
                Exist.BringToFront()
                ' Toolbar1 item 5 is enabled only for left indices 1 and 2, and disabled for every
                ' other case.
                Toolbar1.Items(5).Enabled = False
            Case 1
                LeftSl1.Visible = True
                RightSl1.Visible = True
                If AllDesignLayers(0).LayerName <> "" Then
                    Call NewLayers(1, 0)
                    cmbInsertLayersL.Visible = True
                Else

                    cmbInsertLayersL.Items.Clear()
                    cmbInsertLayersL.Visible = True
                    cmbInsertLayersL.Items.Add(convertstring("Designed G.L.", param1.lang))
                    cmbInsertLayersL.SelectedIndex = 0
                    ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.DL)
                    Call NameLayerMain(1)

                    ColorLayerL.Visible = True
                    If AllDesignLayers(1).LayerName <> "" Then
                        Call NewLayers(1, 0)
                    End If
                End If

                Basin.Visible = True
                Basin.Redraw = True
                Basin.BringToFront()
                LeftSl1.BringToFront()
                RightSl1.BringToFront()
                Toolbar1.Items(5).Enabled = True
                ' The closure frames are pinned to the slope rows and aligned to Basin's right
                ' edge, plus 55. For example, Basin.Left 10, Basin.Width 400 and FrClose.Width 100
                ' give Left 365.
                FrClose.Top = LeftSl1.Top + 1
                FrClose.Visible = True
                FrClose.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                FrCloseR.Top = RightSl1.Top + 3
                FrCloseR.Visible = True
                FrCloseR.Left = Basin.Left + Basin.Width - FrClose.Width + 55

                ' A stored value of 1 checks the box and any other number unchecks it. An empty or
                ' missing value falls back to param1.CloseDesignToExOrStruct. For example, "0"
                ' gives Unchecked.
                If closur <> "" Then
                    If CShort(closur) = 1 Then
                        Closure.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Closure.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    Closure.CheckState = param1.CloseDesignToExOrStruct

                End If
                If closurR <> "" Then
                    If CShort(closurR) = 1 Then
                        ClosureR.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        ClosureR.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    ClosureR.CheckState = param1.CloseDesignToExOrStruct

                End If
            Case 2

                LeftSl2.Visible = True
                RightSl2.Visible = True
                ' Same construction as case 0, using the structure layers and the Color8.sl
                ' swatch.
                If AllStructureLayers(0).LayerName <> "" Then
                    Call NewLayers(2, 0)
                    cmbInsertLayersL.Visible = True
                Else
                    cmbInsertLayersL.Items.Clear()
                    cmbInsertLayersL.Visible = True
                    cmbInsertLayersL.Items.Add(convertstring("Structure", param1.lang))

                    Call NameLayerMain(2)
                    cmbInsertLayersL.SelectedIndex = 0

                    ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.sl)
                    ColorLayerL.Visible = True
                    If AllStructureLayers(1).LayerName <> "" Then
                        Call NewLayers(2, 0)
                    End If
                End If

                Structure_Renamed.Redraw = True
                Structure_Renamed.Visible = True
                Structure_Renamed.BringToFront()
                Toolbar1.Items(5).Enabled = True
            Case 3
                BwL.Visible = True
                ' BwL is placed 22 above Exist when GlobalParams.DPI_Font is 120, and 18 above
                ' otherwise. ChbFl sits 8.66 right of LeftT's right edge and 4 below its top.
                If GlobalParams.DPI_Font = 120 Then
                    BwL.Top = Exist.Top - 22
                Else
                    BwL.Top = Exist.Top - 18
                End If
                BwL.Left = Butto1 + swidth * 1
                ChbFl.Visible = True
                ChbFl.Top = (LeftT.Top) + 4
                ChbFl.Left = LeftT.Left + LeftT.Width + 8.66

                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                'FOR BW DITCH
                ROADS.FillLD("")
                Toolbar1.Items(5).Enabled = False

            ' Mirrors case 3 for the other ditch, using BwR, ChbFr and FillRD.
            Case 4
                BwR.Visible = True
                If GlobalParams.DPI_Font = 120 Then
                    BwR.Top = Exist.Top - 22
                Else
                    BwR.Top = Exist.Top - 18
                End If
                BwR.Left = Butto1 + swidth * 1
                ChbFr.Visible = True
                ChbFr.Top = (LeftT.Top) + 4
                ChbFr.Left = LeftT.Left + LeftT.Width + 8.66
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                ROADS.FillRD("")
                Toolbar1.Items(5).Enabled = False
            Case 5
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                ' From this case on, panels are placed at Butto1 + 0.66, a fixed offset rather
                ' than the swidth multiple used for Exist and BwL.
                Berma1.Left = Butto1 + 0.66
                Berma1.Visible = True
                Call SetBermaCaption()
                Berma1.Redraw = True
                Berma1.BringToFront()
                Toolbar1.Items(5).Enabled = False
            Case 6
                Dim myfactor
                ' myfactor converts the grid's ColWidth values to pixels at 1440 units per inch.
                ' At 96 DPI it is 15.
                myfactor = 1440 / SideSlope.DeviceDpi
                SideSlope.Left = Butto1 + 0.66
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                SideSlope.Visible = True
                SideSlope.BringToFront()
                Right8.Visible = True
                Left8.Visible = True
                ' Both labels share one top, placed 5 above SideSlope.
                Left8.Top = SideSlope.Top - Left8.Height - 5
                Right8.Top = Left8.Top
                ' Left8 starts just past column 0, and Right8 just past columns 0 to 2. At 96 DPI
                ' with widths 1500, 1200 and 900, the offsets from SideSlope.Left are 100+2 = 102
                ' and 100+80+60+2 = 242.
                Left8.Left = SideSlope.Left + SideSlope.ColWidth(0) / myfactor + 2
                Right8.Left = SideSlope.Left + SideSlope.ColWidth(0) / myfactor + SideSlope.ColWidth(1) / myfactor + SideSlope.ColWidth(2) / myfactor + 2
                Toolbar1.Items(5).Enabled = False
            Case 7
                Util.Left = Butto1 + 0.66
                Util.Visible = True
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False
            Case 8
                Land.Visible = True
                ColorLayerL.Visible = False
                Land.Left = Butto1 + 0.66
                Toolbar1.Items(5).Enabled = False
            Case 9
                Beside1.Visible = True
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Beside1.Left = Butto1 + 0.66
                Toolbar1.Items(5).Enabled = False
            Case 10
                EdgeSlopes.Visible = True
                ColorLayerL.Visible = False
                EdgeSlopes.Left = Butto1 + 0.66
                EdgeSlopes.BringToFront()
                Toolbar1.Items(5).Enabled = False
            Case 11
                ' FrGuard is laid directly over Buttons1. FrBarrier takes the client width divided
                ' by 2.9, so a width of 1160 gives 400.
                FrGuard.Visible = True
                FrGuard.Left = Buttons1.Left + 0
                FrGuard.Top = Buttons1.Top + 0
                FrBarrier.Visible = True
                FrBarrier.Left = Butto1 + swidth * 7.33
                FrBarrier.Width = Me.ClientRectangle.Width / 2.9
                FrBarrier.Top = Exist.Top - 18
                'mod barriers
                If st <> "" Then
                    ROADS.FillBarrier(ROADS.Globalvalue, st)
                End If
                'end mod barriers

                FrBarrier.BringToFront()

                Toolbar1.Items(5).Enabled = False
        End Select
        ' The right selector uses the same indices and the same shared panels. Because it runs
        ' second, its positions and visibility override the left pass when both pick the same
        ' panel.
        Select Case RightT.SelectedIndex 'RightT->Left side->Right Window
            Case 0
                Exist.Visible = True
                Exist.BringToFront()
                cmbInsertLayersR.Visible = True
                ' An empty right combo is filled the same way as the left one, with 1 as
                ' NewLayers' side argument. Once it has items, its current selection decides which
                ' controls show.
                If cmbInsertLayersR.Items.Count = 0 Then

                    If AllLayers(0).LayerName <> "" Or (AllLayers(9).LayerName <> "" And AllLayers(9).Visible = True And AllLayers(10).LayerName <> "" And AllLayers(10).Visible = True) Then
                        Call NewLayers(0, 1)

                    Else
                        cmbInsertLayersR.Items.Clear()
                        cmbInsertLayersR.Items.Add(convertstring("Existing G.L.", param1.lang))
                        cmbInsertLayersR.SelectedIndex = 0

                        ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.GL)
                        Call NameLayerMain(0)
                        If AllLayers(1).LayerName <> "" Then
                            Call NewLayers(0, 1)
                        End If
                        ColorLayerR.Visible = True
                    End If
                Else
                    ' Index 0, or no selection (-1), shows the main Exist panel at Butto2. A
                    ' higher index shows the inserted-layer controls and hides Exist unless the
                    ' left selector is also on 0 and still uses it.
                    If cmbInsertLayersR.SelectedIndex <= 0 Then
                        Exist.Left = Butto2 + 0.66 * MODULE11.swidth
                        Exist.Visible = True
                        Exist.BringToFront()
                    Else
                        ExistLayerSRR.Visible = True
                        ExistLayerSLR.Visible = True
                        ColorLayerR.Visible = True
                        ExistInsertR.Visible = True
                        If LeftT.SelectedIndex = 0 Then
                        Else
                            Exist.Visible = False
                        End If

                    End If
                End If

                ' Toolbar2 item 5 follows the same rule as Toolbar1: enabled only for right
                ' indices 1 and 2.
                Toolbar2.Items(5).Enabled = False
            Case 1
                Basin.Visible = True
                Basin.BringToFront()
                cmbInsertLayersR.Visible = True

                If cmbInsertLayersR.Items.Count = 0 Then
                    If AllDesignLayers(0).LayerName <> "" Then
                        Call NewLayers(1, 1)

                    Else

                        cmbInsertLayersR.Items.Clear()
                        cmbInsertLayersR.Items.Add(convertstring("Designed G.L.", param1.lang))
                        cmbInsertLayersR.SelectedIndex = 0
                        Call NameLayerMain(1)
                        ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.DL)
                        If AllDesignLayers(1).LayerName <> "" Then
                            Call NewLayers(1, 1)
                        End If
                        ColorLayerR.Visible = True
                    End If
                Else

                    ' Selecting the main entry moves Basin and both slope rows to Butto2. An
                    ' inserted layer hides them unless the left selector is on 1.
                    If cmbInsertLayersR.SelectedIndex <= 0 Then
                        Basin.Visible = True
                        LeftSl1.Visible = True
                        RightSl1.Visible = True
                        Basin.BringToFront()
                        Basin.Left = Butto2 + 0.66
                        LeftSl1.Left = Butto2 + 0.66
                        RightSl1.Left = Butto2 + 0.66
                    Else
                        ColorLayerR.Visible = True
                        DesInsertR.Visible = True
                        If LeftT.SelectedIndex = 1 Then
                        Else
                            Basin.Visible = False
                            LeftSl1.Visible = False
                            RightSl1.Visible = False

                        End If
                    End If
                End If
                Toolbar2.Items(5).Enabled = True
                ' The closure frames are recomputed here, after Basin may have moved, so they
                ' follow it to the right side.
                FrClose.Top = LeftSl1.Top + 1
                FrClose.Visible = True
                FrClose.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                FrCloseR.Top = RightSl1.Top + 3
                FrCloseR.Visible = True
                FrCloseR.Left = Basin.Left + Basin.Width - FrClose.Width + 55

                ' Same closure mapping as the left pass. When both selectors are on 1, it simply
                ' writes the same values again.
                If closur <> "" Then
                    If CShort(closur) = 1 Then
                        Closure.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Closure.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    Closure.CheckState = param1.CloseDesignToExOrStruct

                End If
                If closurR <> "" Then
                    If CShort(closurR) = 1 Then
                        ClosureR.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        ClosureR.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    ClosureR.CheckState = param1.CloseDesignToExOrStruct

                End If
            Case 2
                Structure_Renamed.Visible = True
                LeftSl2.BringToFront()
                RightSl2.BringToFront()
                cmbInsertLayersR.Visible = True

                If cmbInsertLayersR.Items.Count = 0 Then
                    If AllStructureLayers(0).LayerName <> "" Then
                        Call NewLayers(2, 1)

                    Else
                        cmbInsertLayersR.Items.Clear()
                        cmbInsertLayersR.Items.Add(convertstring("Structure", param1.lang))
                        cmbInsertLayersR.SelectedIndex = 0
                        ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.sl)
                        Call NameLayerMain(2)
                        If AllStructureLayers(1).LayerName <> "" Then
                            Call NewLayers(2, 1)
                        End If

                        ColorLayerR.Visible = True
                    End If
                Else
                    ' Same rule for the structure panel and LeftSl2/RightSl2, which stay visible
                    ' when the left selector is on 2.
                    If cmbInsertLayersR.SelectedIndex <= 0 Then
                        LeftSl2.Visible = True
                        RightSl2.Visible = True
                        Structure_Renamed.Visible = True
                        LeftSl2.Left = Butto2 + 0.66
                        RightSl2.Left = Butto2 + 0.66
                        Structure_Renamed.Left = Butto2 + 0.66
                        Structure_Renamed.BringToFront()
                    Else
                        ColorLayerR.Visible = True
                        StructInsertR.Visible = True
                        If LeftT.SelectedIndex = 2 Then
                        Else
                            LeftSl2.Visible = False
                            RightSl2.Visible = False
                            Structure_Renamed.Visible = False
                        End If
                    End If
                End If

                Toolbar2.Items(5).Enabled = True
            Case 3
                ' Cases 3 and 4 reuse BwL/BwR and the ditch checkboxes, now placed from Butto2 and
                ' beside RightT instead of LeftT.
                BwL.Visible = True
                If GlobalParams.DPI_Font = 120 Then
                    BwL.Top = Exist.Top - 22
                Else
                    BwL.Top = Exist.Top - 18
                End If
                BwL.Left = Butto2 + swidth * 1
                ChbFl.Visible = True
                ChbFl.Top = RightT.Top + 4
                ChbFl.Left = RightT.Left + RightT.Width + 8.66
                BwL.Visible = True
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                ROADS.FillLD("")
                Toolbar2.Items(5).Enabled = False
            Case 4

                BwR.Visible = True
                If GlobalParams.DPI_Font = 120 Then
                    BwR.Top = Exist.Top - 22
                Else
                    BwR.Top = Exist.Top - 18
                End If
                BwR.Left = Butto2 + swidth * 1

                ChbFr.Visible = True
                ChbFr.Top = RightT.Top + 4
                ChbFr.Left = RightT.Left + RightT.Width + 8.66

                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                ROADS.FillRD("")
                Toolbar2.Items(5).Enabled = False
            Case 5
                Berma1.Left = Butto2 + 0.66
                Berma1.Visible = True
                Call SetBermaCaption()
                Berma1.BringToFront()
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            ' Same column alignment as the left pass, measured from SideSlope's new Butto2
            ' position.
            Case 6
                Dim myfactor
                myfactor = 1440 / SideSlope.DeviceDpi
                SideSlope.Left = Butto2 + 0.66
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                SideSlope.Visible = True
                SideSlope.BringToFront()
                Right8.Visible = True
                Left8.Visible = True
                Left8.Top = SideSlope.Top - Left8.Height - 5
                Right8.Top = Left8.Top
                Left8.Left = SideSlope.Left + SideSlope.ColWidth(0) / myfactor + 2
                Right8.Left = SideSlope.Left + SideSlope.ColWidth(0) / myfactor + SideSlope.ColWidth(1) / myfactor + SideSlope.ColWidth(2) / myfactor + 2
                Toolbar2.Items(5).Enabled = False
            Case 7
                Util.Visible = True
                Util.BringToFront()

                Util.Left = Butto2 + 0.66
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            Case 8
                Land.Visible = True
                Land.Left = Butto2 + 0.66
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            Case 9
                Beside1.Visible = True
                Beside1.BringToFront()
                Beside1.Left = Butto2 + 0.66
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            Case 10
                EdgeSlopes.Visible = True
                EdgeSlopes.Left = Butto2 + 0.66
                EdgeSlopes.BringToFront()
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            Case 11
                ' FrGuard is laid over Buttons2 instead of Buttons1. Unlike the left pass,
                ' FillBarrier runs here even when st is empty.
                FrGuard.Visible = True
                FrGuard.Left = Buttons2.Left + 0
                FrGuard.Top = Buttons2.Top + 0
                FrBarrier.Visible = True
                FrBarrier.Left = Butto2 + swidth * 7.33
                FrBarrier.Width = Me.ClientRectangle.Width / 2.9


                FrBarrier.Top = Exist.Top - 18
                'Mod barriers
                ROADS.FillBarrier(ROADS.Globalvalue, st)
                'end mod barriers

                Toolbar2.Items(5).Enabled = False

        End Select
' Normal flow reaches this label after both Select blocks and leaves, so the lines below run only
' when an error jumped to changetype1.
errorhandler:
        Exit Sub
changetype1:
        ' The handler records 5 in i, clears the error and resumes at the statement after the one
        ' that failed.
        i = 5
        Err.Clear()
        Resume Next

    End Sub
#End Region
End Class

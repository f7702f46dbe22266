' Rebuilds the section editor's panels whenever the right-side table selector changes, and lays
' out both sides from the current RightT and LeftT indices. It first runs RightT_Validating, which
' can revert RightT. It then reads the section's closure flags from the names table and saves any
' pending ditch and guardrail edits. Next it hides every shared panel, runs a Select on RightT,
' then a second one on LeftT, which can re-show, move or hide panels the first one touched. State
' shared with the rest of the form includes Globalvalue, WhatTable2, the Change* flags, the
' AllLayers arrays and the Butto1/Butto2/swidth layout values. Option Compare Text makes the
' string comparisons here case-insensitive.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Both sides share one set of panel controls, so every change re-lays out both sides from
    ''' scratch. Indices 0 to 2 show layer panels with an insert-layer combo: captions "Existing
    ''' G.L.", "Designed G.L." and "Structure". Indices 3 and 4 show BwL/BwR, filled by
    ''' FillLD/FillRD. Indices 5 to 10 show Berma1, SideSlope, Util, Land, Beside1 and EdgeSlopes.
    ''' Index 11 shows the guard and barrier frames.
    ''' </summary>
    Public Sub RightT_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RightT.SelectedIndexChanged
        ' Any runtime error jumps to the end of the handler, is shown, and is cleared. Controls changed
        ' before the error keep their new state, and the remaining steps are skipped.
        On Error GoTo UpdateTable_Error
        Dim i As Short
        Dim j As Boolean = False
        Dim parameters As GeneralParameters.Parameters
        Dim cancel As Boolean
        ' Fills the local parameters structure. Its lang field localizes combo captions through
        ' convertstring, and CloseDesignToExOrStruct supplies the default closure state when the
        ' section record has none.
        GlobalParams.generalParam.Readparameters(parameters)
        ' Only index 6 re-shows these two labels, so they start hidden on every change.
        Right8.Visible = False
        Left8.Visible = False
        i = CShort(LeftT.SelectedIndex)

        ' Only indices 3 and 4 re-show these tables.
        BwL.Visible = False
        BwR.Visible = False

        If j = True Then Exit Sub

        ' Must run before anything reads RightT.SelectedIndex. If both selectors point to the same
        ' table and ExistLayersRoad returns 0 for it, RightT is set back to WhatTable2, and both
        ' Selects below lay out the reverted choice.
        Call RightT_Validating(RightT, New System.ComponentModel.CancelEventArgs(cancel))

        Dim rs As DAO.Recordset
        Dim st As String
        Dim Closure, ClosureR As String
        ' Column 2 of the current SectionsList row names the section, and it keys both the
        ' names-table lookup and the barrier calls. When it is empty the lookup is skipped and
        ' Closure/ClosureR stay Nothing, which VB compares equal to "", so the defaults from
        ' parameters are used.
        st = SectionsList.TextMatrix(SectionsList.row, 2)
        If st <> "" Then
            ' The table name is Globalvalue followed by "names". Quotes are doubled so a name such
            ' as A'1 is sent as 'A''1'. Only the first record in indexput order is read.
            rs = db.OpenRecordset("select * from " & Globalvalue & "names where st ='" & Replace(st, "'", "''") & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rs.RecordCount > 0 Then
                ' A Null field leaves the string empty, which later selects the parameter default
                ' instead of a stored flag.
                If Not IsDBNull(rs("Closure").Value) Then Closure = rs("Closure").Value
                If Not IsDBNull(rs("ClosureR").Value) Then ClosureR = rs("ClosureR").Value
            End If
            rs.Close()
            rs = Nothing
        End If
        ' Pending ditch edits are written before the panels are hidden and rebuilt. Each flag is
        ' cleared afterwards so a later change does not write the same edit again.
        If ChangeLDitch = True Then
            UpdateDitchl()
            ChangeLDitch = False
        End If
        If ChangeRDitch = True Then
            UpdateDitchR()
            ChangeRDitch = False
        End If

        FrBarrier.Visible = False
        ' Saves guardrail edits for the same Globalvalue and section as the lookup above, before
        ' FillBarrier may reload the frame further down.
        If ChangeGuardrails = True Then
            UpdateBarrier(Globalvalue, st)
        End If

        ' Hide everything first. Each case below re-shows only its own controls, so nothing from
        ' the previous selection stays on screen.
        EdgeSlopes.Visible = False
        LeftSl1.Visible = False
        RightSl1.Visible = False
        LeftSl2.Visible = False
        RightSl2.Visible = False
        TYLEFT.Visible = False
        TYRIGHT.Visible = False
        Exist.Visible = False
        Structure_Renamed.Visible = False
        Basin.Visible = False
        Pavement.Visible = False
        Berma1.Visible = False
        SideSlope.Visible = False
        Left55.Visible = False
        Right55.Visible = False
        ChbFr.Visible = False
        ChbFl.Visible = False
        Max5.Visible = False
        SideSlope.Visible = False
        Util.Visible = False
        Land.Visible = False
        Beside1.Visible = False
        DesInsert.Visible = False
        ExistInsert.Visible = False
        StructInsert.Visible = False
        ColorLayerR.Visible = False
        cmbInsertLayersR.Visible = False
        DesInsertR.Visible = False
        ExistInsertR.Visible = False
        StructInsertR.Visible = False
        ExistLayerSR.Visible = False
        ExistLayerSL.Visible = False
        ExistLayerSRR.Visible = False
        ExistLayerSLR.Visible = False

        FrClose.Visible = False
        FrCloseR.Visible = False
        FrGuard.Visible = False
        ' At a DPI_Font of 120, the six size boxes get a fixed height of 220 twips. On a 120 DPI
        ' screen that converts to 220 / 1440 × 120 ≈ 18 pixels. Any other DPI_Font value keeps the
        ' designer heights.
        If DPI_Font = 120 Then

            WidL.Height = CInt(VB6.TwipsToPixelsY(220))
            LL.Height = CInt(VB6.TwipsToPixelsY(220))
            LR.Height = CInt(VB6.TwipsToPixelsY(220))
            WidR.Height = CInt(VB6.TwipsToPixelsY(220))
            RL.Height = CInt(VB6.TwipsToPixelsY(220))
            RR.Height = CInt(VB6.TwipsToPixelsY(220))
        End If
        Dim ss As Single
        Dim i1 As Object
        Dim stPadees As String
        ' Right-side panels are placed from Butto2 plus a fraction of swidth. For example, with
        ' Butto2 = 300 and swidth = 100, the offset 0.66 gives Left = CInt(366) = 366.
        Select Case RightT.SelectedIndex
            Case 0
                Exist.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = True
                ' The full layer list is built through NewLayers when the first existing layer has
                ' a name, or when layers 9 and 10 are both named and visible. In this block its
                ' second argument is 1, and the combo it fills here is cmbInsertLayersR. The left
                ' block passes 0.
                If AllLayers(0).LayerName <> "" Or (AllLayers(9).LayerName <> "" And AllLayers(9).Visible = True And AllLayers(10).LayerName <> "" And AllLayers(10).Visible = True) Then
                    Call NewLayers(0, 1)
                Else
                    ' Fallback: the combo gets a single localized entry, which is selected, and
                    ' the colour swatch takes the OLE colour Color8.GL. NewLayers is still called
                    ' if layer 1 has a name.
                    cmbInsertLayersR.Items.Clear()
                    cmbInsertLayersR.Items.Add(convertstring("Existing G.L.", parameters.lang))
                    cmbInsertLayersR.SelectedIndex = 0
                    ColorLayerR.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.GL)
                    Call NameLayerMain(0)
                    If AllLayers(1).LayerName <> "" Then
                        Call NewLayers(0, 1)
                    End If
                    ColorLayerR.Visible = True
                End If
                Exist.Visible = True
                Exist.BringToFront()
                LeftSl2.Visible = False
                RightSl2.Visible = False
                ' Toolbar2 item 5 is enabled only for right indices 1 and 2. Every other right
                ' case disables it.
                Toolbar2.Items(5).Enabled = False

            Case 1
                LeftSl1.Visible = True
                RightSl1.Visible = True
                cmbInsertLayersR.Visible = True
                If AllDesignLayers(0).LayerName <> "" Then
                    Call NewLayers(1, 1)
                Else
                    cmbInsertLayersR.Items.Clear()
                    cmbInsertLayersR.Items.Add(convertstring("Designed G.L.", parameters.lang))
                    cmbInsertLayersR.SelectedIndex = 0

                    ColorLayerR.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.DL)
                    Call NameLayerMain(1)
                    If AllDesignLayers(1).LayerName <> "" Then
                        Call NewLayers(1, 1)
                    End If
                    ColorLayerR.Visible = True
                End If
                LeftSl1.BringToFront()
                RightSl1.BringToFront()
                Basin.Visible = True
                Basin.BringToFront()

                Toolbar2.Items(5).Enabled = True
                ' Both closure frames line up with their slope rows and share one x position past
                ' Basin's right edge. For example, with Basin.Left 366, Basin.Width 400 and
                ' FrClose.Width 120, that is 366 + 400 − 120 + 55 = 701.
                FrClose.Top = LeftSl1.Top + 1
                FrClose.Visible = True
                FrClose.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                FrCloseR.Top = RightSl1.Top + 3
                FrCloseR.Visible = True
                FrCloseR.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                ' A stored "1" checks the box and any other number unchecks it. A non-numeric
                ' value makes CShort raise an error, which jumps to the error block and skips the
                ' rest of the layout. Me. is needed because the local string Closure shadows the
                ' check box of the same name.
                If Closure <> "" Then
                    If CShort(Closure) = 1 Then
                        Me.Closure.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.Closure.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    ' When there is no stored flag, the numeric default is cast straight to a
                    ' CheckState: 0 is unchecked, 1 is checked and 2 is indeterminate.
                    Me.Closure.CheckState = CShort(parameters.CloseDesignToExOrStruct)
                End If
                If ClosureR <> "" Then
                    If CShort(ClosureR) = 1 Then
                        Me.ClosureR.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ClosureR.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    Me.ClosureR.CheckState = CShort(parameters.CloseDesignToExOrStruct)
                End If
            Case 2
                LeftSl2.Visible = True
                RightSl2.Visible = True
                cmbInsertLayersR.Visible = True
                If AllStructureLayers(0).LayerName <> "" Then
                    Call NewLayers(2, 1)
                Else
                    cmbInsertLayersR.Items.Clear()
                    cmbInsertLayersR.Items.Add(convertstring("Structure", parameters.lang))
                    cmbInsertLayersR.SelectedIndex = 0
                    ColorLayerR.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.sl)
                    Call NameLayerMain(2)
                    If AllStructureLayers(1).LayerName <> "" Then
                        Call NewLayers(2, 1)
                    End If
                    ColorLayerR.Visible = True
                End If

                Structure_Renamed.Visible = True
                Structure_Renamed.BringToFront()
                Toolbar2.Items(5).Enabled = True
            ' The table sits above Exist, 22 pixels up at a DPI_Font of 120 and 18 pixels up
            ' otherwise, at Butto2 + swidth. Its check box sits just right of the selector:
            ' RightT.Left + RightT.Width + 8.66, rounded by CInt.
            Case 3 'New Entries-Inclination of Transiction Curve
                BwL.Visible = True
                If DPI_Font = 120 Then
                    BwL.Top = Exist.Top - 22
                Else
                    BwL.Top = Exist.Top - 18
                End If
                BwL.Left = CInt(Butto2 + swidth * 1)
                ChbFl.Visible = True
                ChbFl.Top = RightT.Top + 4
                ChbFl.Left = CInt(RightT.Left + RightT.Width + 8.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                LeftSl2.Visible = False
                RightSl2.Visible = False
                stPadees = ""
                ' Fills BwL, starting from an empty stPadees.
                Call FillLD(stPadees)
                Toolbar2.Items(5).Enabled = False

            Case 4
                BwR.Visible = True
                If DPI_Font = 120 Then
                    BwR.Top = Exist.Top - 22
                Else
                    BwR.Top = Exist.Top - 18
                End If
                BwR.Left = CInt(Butto2 + swidth * 1)
                ChbFr.Visible = True
                ChbFr.Top = RightT.Top + 4
                ChbFr.Left = CInt(RightT.Left + RightT.Width + 8.66)
                LeftSl2.Visible = False
                RightSl2.Visible = False
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                stPadees = ""
                Call FillRD(stPadees)
                Toolbar2.Items(5).Enabled = False


            Case 5
                Berma1.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Berma1.Visible = True
                ' Sets the bench panel's caption after it has been positioned and shown.
                SetBermaCaption()

                Berma1.BringToFront()
                Toolbar2.Items(5).Enabled = False
            Case 6
                ' ss is twips per pixel at the grid's DPI, so ColWidth values are divided by it to
                ' get pixels. At 96 DPI ss is 15, and a 1500-twip column becomes 100 pixels.
                ss = (1440) / SideSlope.DeviceDpi
                SideSlope.Left = CInt(Butto2 + 0.66)
                cmbInsertLayersL.Visible = False
                ColorLayerR.Visible = False
                SideSlope.Visible = True
                SideSlope.BringToFront()
                LeftSl2.Visible = False
                RightSl2.Visible = False
                Right8.Visible = True
                Left8.Visible = True
                ' Both labels sit 5 pixels above the grid. Left8 starts at column 1 and Right8 at
                ' column 3, each 2 pixels in from the column edge.
                Left8.Top = CInt(SideSlope.Top - Left8.Height - 5)
                Right8.Top = Left8.Top
                Left8.Left = CInt(SideSlope.Left + SideSlope.ColWidth(0) / ss + 2)
                Right8.Left = CInt(SideSlope.Left + SideSlope.ColWidth(0) / ss + SideSlope.ColWidth(1) / ss + SideSlope.ColWidth(2) / ss + 2)
                Toolbar2.Items(5).Enabled = False
            Case 7
                Util.Visible = True
                Util.BringToFront()
                Util.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False


            Case 8
                Land.Visible = True
                Land.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False


            Case 9
                Beside1.Visible = True
                Beside1.BringToFront()
                Beside1.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False
            Case 10

                EdgeSlopes.Visible = True
                EdgeSlopes.BringToFront()
                EdgeSlopes.Left = CInt(Butto2 + swidth * 0.66)
                cmbInsertLayersR.Visible = False
                ColorLayerR.Visible = False
                Toolbar2.Items(5).Enabled = False

            Case 11
                ' The guard frame takes the position of Buttons2. FrBarrier takes a share of the
                ' client width, for example 1160 / 2.9 = 400, and is filled for the current
                ' section st.
                FrGuard.Visible = True
                FrGuard.Left = Buttons2.Left
                FrGuard.Top = Buttons2.Top
                FrBarrier.Visible = True
                FrBarrier.Left = CInt(Butto2 + swidth * 0.66)
                FrBarrier.Width = CInt(Me.ClientRectangle.Width / 2.9)
                FrBarrier.Top = Exist.Top - 18
                Call FillBarrier(Globalvalue, st)
                Toolbar2.Items(5).Enabled = False
        End Select

        ' Runs after the right-side layout and reuses the same panels. Unlike the right side, the
        ' left combo is only rebuilt when it is empty. Otherwise the user's layer choice is kept:
        ' an index above 0 shows the insert controls and hides the main panel unless the right
        ' side shows the same table, and index 0 moves the main panel to Butto1.
        Select Case LeftT.SelectedIndex
            Case 0
                Exist.Visible = True
                Exist.BringToFront()
                cmbInsertLayersL.Visible = True
                If cmbInsertLayersL.Items.Count = 0 Then
                    ' Same test as on the right, but NewLayers gets 0 so the left combo is filled.
                    If AllLayers(0).LayerName <> "" Or (AllLayers(9).LayerName <> "" And AllLayers(9).Visible = True And AllLayers(10).LayerName <> "" And AllLayers(10).Visible = True) Then
                        Call NewLayers(0, 0)
                    Else
                        cmbInsertLayersL.Items.Clear()
                        cmbInsertLayersL.Items.Add(convertstring("Existing G.L.", parameters.lang))
                        cmbInsertLayersL.SelectedIndex = 0
                        ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.GL)
                        Call NameLayerMain(0)
                        If AllLayers(1).LayerName <> "" Then
                            Call NewLayers(0, 0)
                        End If
                        ColorLayerL.Visible = True
                    End If

                Else
                    If cmbInsertLayersL.SelectedIndex > 0 Then
                        ColorLayerL.Visible = True
                        ExistLayerSR.Visible = True
                        ExistLayerSL.Visible = True
                        ExistInsert.Visible = True
                        ' Exist stays visible when the right side is also on index 0, because it
                        ' still needs the panel.
                        If RightT.SelectedIndex <> 0 Then Exist.Visible = False
                    Else
                        Exist.Left = CInt(Butto1 + swidth * 0.66)
                        Exist.Visible = True
                        Exist.BringToFront()
                    End If
                End If
                ' As on the right, Toolbar1 item 5 is enabled only for left indices 1 and 2.
                Toolbar1.Items(5).Enabled = False
            Case 1
                Basin.Visible = True
                Basin.BringToFront()
                cmbInsertLayersL.Visible = True
                If cmbInsertLayersL.Items.Count = 0 Then
                    If AllDesignLayers(0).LayerName <> "" Then
                        Call NewLayers(1, 0)
                    Else
                        cmbInsertLayersL.Items.Clear()
                        cmbInsertLayersL.Items.Add(convertstring("Designed G.L.", parameters.lang))
                        cmbInsertLayersL.SelectedIndex = 0
                        ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.DL)
                        Call NameLayerMain(1)
                        If AllDesignLayers(1).LayerName <> "" Then
                            Call NewLayers(1, 0)
                        End If
                        ColorLayerL.Visible = True
                    End If
                Else
                    If cmbInsertLayersL.SelectedIndex > 0 Then
                        ColorLayerL.Visible = True
                        DesInsert.Visible = True
                        ' The design panel and its slope rows stay up only when the right side
                        ' also shows index 1.
                        If RightT.SelectedIndex <> 1 Then
                            Basin.Visible = False
                            LeftSl1.Visible = False
                            RightSl1.Visible = False
                        End If
                    Else
                        Basin.Visible = True
                        Basin.BringToFront()
                        LeftSl1.Visible = True
                        RightSl1.Visible = True
                        LeftSl1.Left = CInt(Butto1 + swidth * 0.66)
                        RightSl1.Left = CInt(Butto1 + swidth * 0.66)
                        Basin.Left = CInt(Butto1 + swidth * 0.66)
                    End If
                End If
                Toolbar1.Items(5).Enabled = True
                ' Same closure-frame layout and flag handling as right index 1. Whichever side
                ' runs last decides the final positions.
                FrClose.Top = LeftSl1.Top + 1
                FrClose.Visible = True
                FrClose.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                FrCloseR.Top = RightSl1.Top + 3
                FrCloseR.Visible = True
                FrCloseR.Left = Basin.Left + Basin.Width - FrClose.Width + 55
                If Closure <> "" Then
                    If CShort(Closure) = 1 Then
                        Me.Closure.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.Closure.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    Me.Closure.CheckState = CShort(parameters.CloseDesignToExOrStruct)
                End If
                If ClosureR <> "" Then
                    If CShort(ClosureR) = 1 Then
                        Me.ClosureR.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Me.ClosureR.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Else
                    Me.ClosureR.CheckState = CShort(parameters.CloseDesignToExOrStruct)
                End If

            Case 2
                Structure_Renamed.BringToFront()
                Structure_Renamed.Visible = True
                cmbInsertLayersL.Visible = True
                If cmbInsertLayersL.Items.Count = 0 Then
                    If AllStructureLayers(0).LayerName <> "" Then
                        Call NewLayers(2, 0)
                    Else
                        cmbInsertLayersL.Items.Clear()
                        cmbInsertLayersL.Items.Add(convertstring("Structure", parameters.lang))
                        cmbInsertLayersL.SelectedIndex = 0
                        ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.sl)
                        Call NameLayerMain(2)
                        If AllStructureLayers(1).LayerName <> "" Then
                            Call NewLayers(2, 0)
                        End If
                        ColorLayerL.Visible = True
                    End If
                Else
                    If cmbInsertLayersL.SelectedIndex > 0 Then
                        ColorLayerL.Visible = True
                        StructInsert.Visible = True
                        ' The structure panel and its slope rows stay up only when the right side
                        ' also shows index 2.
                        If RightT.SelectedIndex <> 2 Then
                            LeftSl2.Visible = False
                            RightSl2.Visible = False
                            Structure_Renamed.Visible = False
                        End If
                    Else
                        LeftSl2.Left = CInt(Butto1 + swidth * 0.66)
                        RightSl2.Left = CInt(Butto1 + swidth * 0.66)
                        Structure_Renamed.Left = CInt(Butto1 + swidth * 0.66)
                        LeftSl2.Visible = True
                        RightSl2.Visible = True
                        Structure_Renamed.BringToFront()
                        Structure_Renamed.Visible = True
                    End If
                End If
                Toolbar1.Items(5).Enabled = True
            Case 3 'New Entries-Inclination of Transiction Curve
                stPadees = ""
                ' Fills BwL before it is shown. It is the same call as on the right, with an empty
                ' stPadees.
                Call FillLD(stPadees)
                BwL.Visible = True
                If DPI_Font = 120 Then
                    BwL.Top = Exist.Top - 22
                Else
                    BwL.Top = Exist.Top - 18
                End If
                ' With swidth 1, BwL sits at Butto1 + swidth. The 22 or 18 pixel offset above
                ' Exist is chosen by DPI_Font.
                BwL.Left = CInt(Butto1 + swidth * 1)
                ChbFl.Visible = True
                ChbFl.Top = LeftT.Top + 4
                ChbFl.Left = CInt(LeftT.Left + LeftT.Width + 8.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False
            Case 4
                BwR.Visible = True
                If DPI_Font = 120 Then
                    BwR.Top = Exist.Top - 22
                Else
                    BwR.Top = Exist.Top - 18
                End If
                BwR.Left = CInt(Butto1 + swidth * 1)
                ChbFr.Visible = True
                ChbFr.Top = RightT.Top + 4
                ChbFr.Left = CInt(LeftT.Left + LeftT.Width + 8.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                stPadees = ""
                Call FillRD(stPadees)
                Toolbar1.Items(5).Enabled = False

            Case 5
                Berma1.Left = CInt(Butto1 + swidth * 0.66)
                Berma1.Visible = True
                Call SetBermaCaption()
                Berma1.BringToFront()
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False
            Case 6
                ' Same conversion and label placement as right index 6, but measured from the grid
                ' at Butto1.
                ss = (1440) / SideSlope.DeviceDpi
                SideSlope.Left = CInt(Butto1 + 0.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                SideSlope.Visible = True
                SideSlope.BringToFront()
                Right8.Visible = True
                Left8.Visible = True
                Left8.Top = CInt(SideSlope.Top - Left8.Height - 5)
                Right8.Top = Left8.Top
                Left8.Left = CInt(SideSlope.Left + SideSlope.ColWidth(0) / ss + 2)
                Right8.Left = CInt(SideSlope.Left + SideSlope.ColWidth(0) / ss + SideSlope.ColWidth(1) / ss + SideSlope.ColWidth(2) / ss + 2)
                Toolbar1.Items(5).Enabled = False
            Case 7
                Util.Visible = True
                Util.Left = CInt(Butto1 + swidth * 0.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False

            Case 8
                Land.Visible = True
                Land.Left = CInt(Butto1 + swidth * 0.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False

            Case 9
                Beside1.Visible = True
                Beside1.Left = CInt(Butto1 + swidth * 0.66)
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                Toolbar1.Items(5).Enabled = False
            Case 10
                EdgeSlopes.Visible = True
                cmbInsertLayersL.Visible = False
                ColorLayerL.Visible = False
                EdgeSlopes.Left = CInt(Butto1 + swidth * 0.66)
                EdgeSlopes.BringToFront()
                Toolbar1.Items(5).Enabled = False
            Case 11
                FrGuard.Visible = True
                FrGuard.Left = Buttons1.Left
                FrGuard.Top = Buttons1.Top
                FrBarrier.Visible = True
                ' The left barrier frame is pushed much further right than the right-side one. For
                ' example, with Butto1 = 50 and swidth = 100, Left = 50 + 733 = 783.
                FrBarrier.Left = CInt(Butto1 + swidth * 7.33)
                FrBarrier.Width = CInt(Me.ClientRectangle.Width / 2.9)
                FrBarrier.Top = Exist.Top - 18

                ' Reloads the barrier data for section st each time index 11 is chosen on the
                ' left.
                Call FillBarrier(Globalvalue, st)
                Toolbar1.Items(5).Enabled = False
        End Select

        ' Leaves before the label so the normal path shows no message.
        Exit Sub
' Reports the error text and clears it. Controls already changed keep their new state, and nothing
' is rolled back.
UpdateTable_Error:
        i1 = 5
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Blocks choosing the same table on both sides when ExistLayersRoad(Globalvalue, index)
    ''' returns 0. In that case RightT reverts to its last accepted index. Otherwise the new index
    ''' is recorded as accepted.
    ''' </summary>
    Public Sub RightT_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles RightT.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim LIndex As Short
        Dim Rindex As Integer

        ' LIndex holds RightT's index and Rindex holds LeftT's.
        LIndex = CShort(RightT.SelectedIndex)
        Rindex = LeftT.SelectedIndex
        ' Example: LeftT is 2, RightT is changed to 2, and ExistLayersRoad returns 0. RightT is
        ' set back to WhatTable2, say 1, and Cancel becomes True. If the call returns a non-zero
        ' value, the shared table is allowed.
        If Rindex = LIndex Then
            If ExistLayersRoad(Globalvalue, LIndex) = 0 Then
                RightT.SelectedIndex = WhatTable2
                Cancel = True
            End If
        End If
        ' Runs after any revert, so WhatTable2 ends up holding whichever index RightT now shows.
        WhatTable2 = CShort(RightT.SelectedIndex)

        ' Writes the result back to the caller's args. In a real Validating event, True keeps
        ' focus on RightT.
        eventArgs.Cancel = Cancel
    End Sub
#End Region
End Class

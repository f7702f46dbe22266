' Handles toolbar clicks, grid key, mouse and Validating events, and colour choices for the
' RoadSection form. Each event is passed to helper routines that store the edited grid contents
' for the current road value (Globalvalue) and the station in station2.Text. Most Validating
' handlers follow one shape: optionally sort the grid with SORTMAIN or Sort88, then push its rows
' through an Update or Put routine. Each Validating handler writes Cancel back as it read it, so
' leaving a grid is never blocked. Edits that count as changes set three update markers together:
' FLAG10, UpdateSectionUpdateField, and True in column 15 of the current SectionsList row. Option
' Compare Text makes every string comparison here case-insensitive, including the Select Case on
' item names and the layer-name checks in the colour handlers.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches Toolbar5 buttons by item name. On Error Resume Next skips a failing step and
    ''' still runs the rest of that case, so RoadLayout_frm still opens if writetoDB raises. The
    ''' language code read from the general parameters is used only by the Loadfrom_button case.
    ''' </summary>
    Private Sub Toolbar5_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar5.ItemClicked
        On Error Resume Next
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim mylang As Int16 = p.lang
        Select Case e.ClickedItem.Name
            Case "layout"
                ' The wait cursor covers writetoDB and UpdateDBSections, which finish before the
                ' modal layout dialog is created; Sender1 is set to ROADSECTION just before that.
                Cursor.Current = Cursors.WaitCursor
                ActiveForm.Refresh()
                writetoDB()
                UpdateDBSections()
                Cursor.Current = Cursors.Default
                Sender1 = "ROADSECTION"
                Dim x As New RoadLayout_frm
                x.ShowDialog()
            Case "News"
                SenDER8 = "Crossections"
                ' When dosntload returns False, the RoadSectConfig default instance is closed
                ' before a fresh instance is created and shown modally.
                If Not dosntload("RoadSectConfig") Then RoadSectConfig.Close()
                Dim x As New RoadSectConfig
                x.ShowDialog()
            Case "TopoClear1"
                ' Tab1 is the road value with "Names" appended. The RoadSend default instance is
                ' closed and retitled before being shown modally with this form as owner.
                Tab1 = Globalvalue & "Names"
                RoadSend.Close()
                RoadSend.Text = "Delete Sections"
                Support.ShowForm(RoadSend, FormShowConstants.Modal, Me)
            Case "Erase_button"
                Erase1()
            Case "Loadfrom_button"
                ' After loading, three handlers are replayed in order with empty event arguments:
                ' the list's Leave, the OK button's Click, then the list's Click. This runs the
                ' same steps as leaving the list, pressing OK and clicking a section.
                LoadFrom(mylang)
                SectionsList_Leave(SectionsList, New System.EventArgs())
                okbutton_Click(okbutton, New System.EventArgs())
                SectionsList_ClickEvent(SectionsList, New System.EventArgs())
            Case "Saveas_button"
                SaveAs1()
            Case "Find"
                RoadSectiFind.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Key handler for the Exist grid. Key code 46 (Delete) in column 0 removes the whole row,
    ''' keeping the row count and row 41 in place. In any other column it only clears the cell.
    ''' Either way the update markers are set.
    ''' </summary>
    Private Sub Exist_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Exist.KeyDownEvent
        Dim myexist As SDFGrid.SDFlexGrid = Exist
        With myexist
            .Redraw = False
            Dim myi As Short
            Select Case e.KeyCode
                'ÄéáãñïöÞ
                Case 46
                    FLAG10 = True
                    UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                    SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
                    .Redraw = False
                    Dim mycurrentrow As Short = .row
                    ' Rows 1 to 40 and 42 onward form two blocks around a fixed row 41. Deleting
                    ' row 10 removes it and inserts a blank at row 1, so rows 1 to 9 shift down
                    ' one and rows 11 onward end where they were. Deleting row 50 shifts the rows
                    ' after it up and inserts a blank at row 81. Row 41 is never removed: its
                    ' cells are blanked and column 0 is reset to "0".
                    If .col = 0 Then
                        If .row <= 40 Then
                            myi = .row
                            .RemoveItem(myi)
                            .AddItem("", 1)
                            Fillnums()
                        ElseIf .row >= 42 Then
                            myi = .row
                            .RemoveItem(myi)
                            .AddItem("", 81)
                            Fillnums()
                        ElseIf .row = 41 Then
                            Dim myh As Integer
                            For myh = 1 To .Cols - 1
                                .TextMatrix(41, myh) = ""
                            Next
                            .TextMatrix(41, 0) = "0"
                        End If
                    Else
                        .Text = ""
                    End If
                    ' The row index goes back to its value before the edit, so the current row
                    ' position does not follow the shifted rows.
                    .row = mycurrentrow
                Case Else
                    ' Outside column 0, codes 45 and 47 to 57, which include the digit keys, set
                    ' the update markers. In column 0, digits or letters A to Z only move the
                    ' current column to 3, and nothing is marked.
                    If Not .col = 0 Then
                        If e.KeyCode >= 45 And e.KeyCode <= 57 Then
                            FLAG10 = True
                            UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                            SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
                        End If
                    Else
                        If ((e.KeyCode >= 45 And e.KeyCode <= 57)) Or ((e.KeyCode >= 65 And e.KeyCode <= 90)) Then
                            .col = 3
                        End If
                    End If
            End Select
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' Exist is sorted and stored only while Name1 holds text; with an empty Name1 the grid is left
    ''' as it is.
    ''' </summary>
    Private Sub Exist_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Exist.Validating
        Dim cancel As Boolean = e.Cancel
        If Not Name1.Text = "" Then
            SORTMAIN(Exist)
            UpdateExist()
        End If
        e.Cancel = cancel
    End Sub

    ''' <summary>
    ''' Over any column other than 4, the CostT overlay is hidden and DontSort is cleared;
    ''' Structure_Renamed_Validating reads DontSort to decide whether to sort.
    ''' </summary>
    Private Sub TpDes_MouseMoveEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseMoveEventArgs) Handles TpDes.MouseMoveEvent
        If Not TpDes.col = 4 Then
            DontSort = False
            CostT.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Stores TpDes through UpdateTypicalD, then switches its redraw back on.
    ''' </summary>
    Private Sub TpDes_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles TpDes.Validating
        Dim cancel As Boolean = e.Cancel
        UpdateTypicalD()
        TpDes.Redraw = True
        e.Cancel = cancel
    End Sub

    ''' <summary>
    ''' For button value 2, FLG1 is set to 1, the Co overlay is hidden and focus moves to Basin. The
    ''' grid's click handler is then run directly, so this button gets ordinary click processing
    ''' with FLG1 raised.
    ''' </summary>
    Private Sub Basin_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Basin.MouseDownEvent
        If e.Button = 2 Then
            FLG1 = 1
            Co.Visible = False
            Basin.Focus()
            Basin_ClickEvent(Basin, New System.EventArgs())
        End If
    End Sub

    Private Sub Basin_MouseMoveEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseMoveEventArgs) Handles Basin.MouseMoveEvent
        If Not Basin.col = 4 Then Co.Visible = False
    End Sub

    ''' <summary>
    ''' Only switches redraw back on; no grid data is stored here.
    ''' </summary>
    Private Sub Basin_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Basin.Validating
        Dim Cancel As Boolean = e.Cancel

        Basin.Redraw = True
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' GetlandSCREEN fills a RoadLayout.Develop record from the screen. PutLand stores it under the
    ''' current road at the station parsed from station2.Text through ConvertPoint and MyCsng.
    ''' </summary>
    Private Sub Land_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Land.Validating
        Dim Cancel As Boolean = e.Cancel
        Dim p As RoadLayout.Develop
        GetlandSCREEN(p)
        PutLand(Globalvalue, MyCsng(ConvertPoint(station2.Text)), p)
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Same guard as Exist: the grid is sorted and stored only when Name1 is not empty.
    ''' </summary>
    Private Sub Pavement_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Pavement.Validating
        Dim Cancel As Boolean = e.Cancel

        If Not Name1.Text = "" Then
            SORTMAIN(Pavement)
            UpdatePavement()
        End If
        e.Cancel = Cancel
    End Sub

    Private Sub Berma1_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Berma1.Validating
        Dim Cancel As Boolean = e.Cancel

        UpdateBerma()
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Dispatches ToolStrip1 buttons under On Error Resume Next. UTIL5 and AttachLine open the same
    ''' RoadUtil form and differ only in the Sender1 value set before it is created. SuperEle saves
    ''' the grids before showing RoadSuper, and InterP runs interpolate8 followed by
    ''' UpdateAllUpdateColumns with False.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        On Error Resume Next
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim mylang As Int16 = p.lang
        Select Case e.ClickedItem.Name
            Case "UTIL5"
                Sender1 = "roadutil"
                Dim x As New RoadUtil
                x.Show()
            Case "AttachLine"
                Sender1 = "attachlines"
                Dim x As New RoadUtil
                x.Show()
            Case "SuperEle"
                writetoDB()
                UpdateDBSections()
                RoadSuper.Show()
            Case "InterP"
                interpolate8()
                UpdateAllUpdateColumns(False)
            Case "Statusbutton"
                ' Menu_Options_Selected is assigned before the Options form is created and shown
                ' modally, so the value is already set when that form starts.
                Menu_Options_Selected = Options_Selected.Grid_cross
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "Layersb"
                Dim x As New LayersManager
                x.ShowDialog()
            Case "UpdateDesign"
                UpdateDesignByStructureSublayers()
        End Select
    End Sub

    ''' <summary>
    ''' attachditch opens RoadUtil the same way as the ToolStrip1 utility buttons, with Sender1 set
    ''' to "attachditch".
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "QuickSect"
                QuickSectionsView()
            Case "attachditch"
                Sender1 = "attachditch"
                Dim x As New RoadUtil
                x.Show()
        End Select
    End Sub

    ''' <summary>
    ''' TypicalList is sorted with Sort88 instead of SORTMAIN, and nothing else is stored.
    ''' </summary>
    Private Sub TypicalList_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles TypicalList.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        Sort88(TypicalList)
        EventArgs.Cancel = Cancel
    End Sub

    Private Sub EdgeSlopes_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles EdgeSlopes.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        UpdateEdgeSlopes()
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Colour picker for the "Existing G.L." layer; a cancelled dialog changes nothing, and the
    ''' colour panel is hidden either way. The chosen colour is kept as an OLE colour in Color8.GL
    ''' and copied to a side's layer swatch when that side's combo shows this layer. It is then
    ''' applied to Pic and saved through WriteColoreS, and the drawing is zoomed to extents and
    ''' regenerated.
    ''' </summary>
    Private Sub btnColorExisting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorExisting.Click
        If Not ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            btnColorExisting.BackColor = ColorDialog1.Color
            Color8.GL = ColorTranslator.ToOle(btnColorExisting.BackColor)
            If cmbInsertLayersL.SelectedItem = "Existing G.L." Then ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.GL)
            If cmbInsertLayersR.SelectedItem = "Existing G.L." Then ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.GL)
            SetColor1((Pic))
            WriteColoreS(Color8)
            Me.Pic.ZoomExtents()
            Pic.Regen()
        End If
        PanelColors.Visible = False
    End Sub

    ''' <summary>
    ''' Same steps as the existing-layer picker, for "Designed G.L." and Color8.DL.
    ''' </summary>
    Private Sub btnColorDesign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorDesign.Click
        If Not ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            btnColorDesign.BackColor = ColorDialog1.Color
            Color8.DL = ColorTranslator.ToOle(btnColorDesign.BackColor)
            If cmbInsertLayersL.SelectedItem = "Designed G.L." Then ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.DL)
            If cmbInsertLayersR.SelectedItem = "Designed G.L." Then ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.DL)
            SetColor1((Pic))
            WriteColoreS(Color8)
            If cmbInsertLayersR.SelectedItem = "Existing G.L." Then ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.GL)
            Me.Pic.ZoomExtents()
            Pic.Regen()
        End If
        PanelColors.Visible = False
    End Sub

    ''' <summary>
    ''' Same steps for the "Structure" layer and Color8.sl.
    ''' </summary>
    Private Sub btnColorStructure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorStructure.Click
        If Not ColorDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            btnColorStructure.BackColor = ColorDialog1.Color
            Color8.sl = ColorTranslator.ToOle(btnColorStructure.BackColor)
            If cmbInsertLayersL.SelectedItem = "Structure" Then ColorLayerL.BackColor = ColorTranslator.FromOle(Color8.sl)
            If cmbInsertLayersR.SelectedItem = "Structure" Then ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.sl)
            SetColor1((Pic))
            WriteColoreS(Color8)
            Me.Pic.ZoomExtents()
            Pic.Regen()
        End If
        PanelColors.Visible = False
    End Sub


    Private Sub BtnColorClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorClose.Click
        PanelColors.Visible = False
    End Sub

    Private Sub Beside1_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Beside1.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        UpdateBeside()
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Overlays stay visible over column 4 or 8; elsewhere CostT and cmbLayersName are hidden and
    ''' DontSort is cleared.
    ''' </summary>
    Private Sub TpStruc_MouseMoveEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseMoveEventArgs) Handles TpStruc.MouseMoveEvent
        If Not TpStruc.col = 4 And Not TpStruc.col = 8 Then
            DontSort = False
            CostT.Visible = False
            cmbLayersName.Visible = False
        End If

    End Sub

    Private Sub TpStruc_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles TpStruc.Validating
        Dim Cancel As Boolean = EventArgs.Cancel

        UpdateTypicalS()
        TpStruc.Redraw = True
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' cmbUtil stays visible only in column 6 and is hidden in any other column.
    ''' </summary>
    Private Sub Util_MouseMoveEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseMoveEventArgs) Handles Util.MouseMoveEvent
        If Not Util.col = 6 Then
            cmbUtil.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fillnum10 renumbers the grid before GetUtilSCREEN reads its rows into the RoadSect.Utilit
    ''' record. PutUtil then stores that record at the current station.
    ''' </summary>
    Private Sub Util_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Util.Validating
        Dim cancel As Boolean = EventArgs.Cancel
        Dim p As RoadSect.Utilit
        Fillnum10(Util)
        GetUtilSCREEN(p)
        PutUtil(Globalvalue, MyCsng(ConvertPoint(station2.Text)), p)
        EventArgs.Cancel = cancel
    End Sub

    ''' <summary>
    ''' Left-side designed layer grid. Stepping the row down one and back leaves the current row
    ''' unchanged, and row 81 is excluded from the step. After sorting, the layer name from
    ''' cmbInsertLayersL and index 1 are passed only when LeftT shows tab 1; otherwise p stays
    ''' Nothing and p1 stays 0. PutSectLayers stores the grid, GetSectLayers reloads it and
    ''' Fillnums5 renumbers the reloaded rows.
    ''' </summary>
    Private Sub DesInsert_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles DesInsert.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        If Not DesInsert.row = 81 Then
            DesInsert.row = DesInsert.row + 1
            DesInsert.row = DesInsert.row - 1
        End If
        DesInsert.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(DesInsert)
        DesInsert.Redraw = True
        If LeftT.SelectedIndex = 1 Then
            p1 = LeftT.SelectedIndex
            p = cmbInsertLayersL.Text
        End If
        PutSectLayers(Globalvalue, DesInsert, station2.Text, p, p1)
        GetSectLayers(Globalvalue, DesInsert, station2.Text, p, p1)
        Fillnums5(DesInsert)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Unlike the designed and structure grids, this grid is only sorted and stored, with no reload
    ''' or renumbering. The layer name is passed when LeftT shows tab 0, and p1 is 0 either way.
    ''' </summary>
    Private Sub ExistInsert_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles ExistInsert.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        ExistInsert.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(ExistInsert)
        ExistInsert.Redraw = True
        If LeftT.SelectedIndex = 0 Then
            p1 = LeftT.SelectedIndex
            p = cmbInsertLayersL.Text
        End If
        PutSectLayers(Globalvalue, ExistInsert, station2.Text, p, p1)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Toggles the block of columns 4 to 8 when rows 1 to 81 of column 4 or 9 are selected. If
    ''' column 4 is hidden, it takes back column 9's width while columns 5 to 8 stay at zero.
    ''' Otherwise column 9 takes column 4's width and columns 4 to 8 are set to zero. Any error is
    ''' cleared and ignored.
    ''' </summary>
    Private Sub Structure_Renamed_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles Structure_Renamed.MouseDownEvent
        On Error GoTo ErrorHandler
        With Structure_Renamed
            If .row = 1 And .RowSel = 81 And (.col = 4 Or .col = 9) Then
                If .ColWidth(4) = 0 Then
                    .ColWidth(4) = .ColWidth(9)
                Else
                    .ColWidth(9) = .ColWidth(4)
                    .ColWidth(4) = 0
                    .ColWidth(5) = 0
                    .ColWidth(6) = 0
                    .ColWidth(7) = 0
                    .ColWidth(8) = 0
                End If
            End If
        End With
        Exit Sub
ErrorHandler:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Left-side structure counterpart of DesInsert_Validating, using tab index 2.
    ''' </summary>
    Private Sub StructInsert_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles StructInsert.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        If Not StructInsert.row = 81 Then
            StructInsert.row = StructInsert.row + 1
            StructInsert.row = StructInsert.row - 1
        End If
        StructInsert.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(StructInsert)
        StructInsert.Redraw = True
        If LeftT.SelectedIndex = 2 Then
            p1 = LeftT.SelectedIndex
            p = cmbInsertLayersL.Text
        End If
        PutSectLayers(Globalvalue, StructInsert, station2.Text, p, p1)
        GetSectLayers(Globalvalue, StructInsert, station2.Text, p, p1)
        Fillnums5(StructInsert)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Cost is hidden away from column 4 and Strlay away from column 9; DontSort is cleared in
    ''' either case.
    ''' </summary>
    Private Sub Structure_Renamed_MouseMoveEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseMoveEventArgs) Handles Structure_Renamed.MouseMoveEvent
        If Not Structure_Renamed.col = 4 Then
            DontSort = False
            Cost.Visible = False
        End If
        If Not Structure_Renamed.col = 9 Then
            DontSort = False
            Strlay.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' With Name1 set, sorts and stores Structure_Renamed unless DontSort is True, in which case it
    ''' only stores. Cost and Strlay are hidden before sorting, and the current row is saved and
    ''' restored around the update while redraw is off. Nothing happens when Name1 is empty.
    ''' </summary>
    Private Sub Structure_Renamed_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles Structure_Renamed.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        Dim j As Short
        If Not Name1.Text = "" And DontSort = False Then
            j = Structure_Renamed.row
            Structure_Renamed.Redraw = False
            Cost.Visible = False
            Strlay.Visible = False
            SORTMAIN(Structure_Renamed)
            UpdateStructure()
            Structure_Renamed.row = j
            Structure_Renamed.Redraw = True

        ElseIf Not Name1.Text = "" Then
            j = Structure_Renamed.row
            Structure_Renamed.Redraw = False

            UpdateStructure()
            Structure_Renamed.row = j
            Structure_Renamed.Redraw = True
        End If

        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Right-side counterpart of ExistInsert_Validating, using RightT tab 0 and cmbInsertLayersR.
    ''' </summary>
    Private Sub ExistInsertR_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles ExistInsertR.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        ExistInsertR.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(ExistInsertR)
        ExistInsertR.Redraw = True
        If RightT.SelectedIndex = 0 Then
            p1 = RightT.SelectedIndex
            p = cmbInsertLayersR.Text
        End If
        PutSectLayers(Globalvalue, ExistInsertR, station2.Text, p, p1)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Right-side counterpart of StructInsert_Validating, using RightT tab 2 and cmbInsertLayersR.
    ''' </summary>
    Private Sub StructInsertR_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles StructInsertR.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        If Not StructInsertR.row = 81 Then
            StructInsertR.row = StructInsertR.row + 1
            StructInsertR.row = StructInsertR.row - 1
        End If
        StructInsertR.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(StructInsertR)
        StructInsertR.Redraw = True
        If RightT.SelectedIndex = 2 Then
            p1 = RightT.SelectedIndex
            p = cmbInsertLayersR.Text
        End If
        PutSectLayers(Globalvalue, StructInsertR, station2.Text, p, p1)
        GetSectLayers(Globalvalue, StructInsertR, station2.Text, p, p1)
        Fillnums5(StructInsertR)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Right-side counterpart of DesInsert_Validating, using RightT tab 1 and cmbInsertLayersR.
    ''' </summary>
    Private Sub DesInsertR_Validating(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles DesInsertR.Validating
        Dim Cancel As Boolean = EventArgs.Cancel
        If Not DesInsertR.row = 81 Then
            DesInsertR.row = DesInsertR.row + 1
            DesInsertR.row = DesInsertR.row - 1
        End If
        DesInsertR.Redraw = False
        Dim p As String
        Dim p1 As Short
        SORTMAIN(DesInsertR)
        DesInsertR.Redraw = True
        If RightT.SelectedIndex = 1 Then
            p1 = RightT.SelectedIndex
            p = cmbInsertLayersR.Text
        End If
        PutSectLayers(Globalvalue, DesInsertR, station2.Text, p, p1)
        GetSectLayers(Globalvalue, DesInsertR, station2.Text, p, p1)
        Fillnums5(DesInsertR)
        EventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Counts the distinct LONgDES rows for the current road. From that count it sets NoDes and
    ''' CSele and the visibility of Elevation1 and Elevation2. Any error exits the routine without
    ''' further changes.
    ''' </summary>
    Sub WhatCols()

        On Error GoTo Encountered_Error

        Dim rslong As DAO.Recordset
        Dim qdf As DAO.QueryDef
        ' A temporary unnamed query definition takes the road value as the pRoad parameter, so the
        ' value is bound instead of written into the SQL text.
        qdf = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road=pRoad ORDER BY INDEXPUT")
        qdf.Parameters("pRoad").Value = Globalvalue
        rslong = qdf.OpenRecordset

        qdf.Close()
        qdf = Nothing

        ' Moving to the last record makes DAO's RecordCount cover the whole recordset, since
        ' before that it counts only visited records. An empty result skips the move and leaves
        ' RecordCount at 0.
        If Not rslong.EOF Then rslong.MoveLast()
        ' A road with exactly one row gives RecordCount 1, which fails the test. NoDes then
        ' becomes True, CSele False and both elevation controls are hidden. Two or more rows give
        ' the opposite settings.
        If Not rslong.RecordCount > 1 Then
            NoDes = True
            SectionsList.row = 0
            SectionsList.col = 1

            ' The SectionsList header gets its format string only when header cell (0, 1) is
            ' empty, so existing header text is kept; both branches apply the same format.
            If SectionsList.Text = "" Then
                SectionsList.FormatString = ("<   |Name       |< Station               |<      ")

            End If
            Elevation2.Visible = False
            Elevation1.Visible = False
            CSele = False
        Else
            NoDes = False
            SectionsList.row = 0
            SectionsList.col = 1

            If SectionsList.Text = "" Then
                SectionsList.FormatString = ("<   |Name       |< Station               |<      ")

            End If
            Elevation2.Visible = True
            Elevation1.Visible = True
            CSele = True
        End If


        rslong.Close()
        rslong = Nothing

        Exit Sub

Encountered_Error:
        Exit Sub


    End Sub

    ''' <summary>
    ''' A right-click on the form itself hides the colour panel.
    ''' </summary>
    Private Sub RoadSection_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then PanelColors.Visible = False
    End Sub

    ''' <summary>
    ''' A click in column 0 toggles a "*" mark in that cell.
    ''' </summary>
    Private Sub SectionsList_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles SectionsList.MouseDownEvent
        If SectionsList.col = 0 Then
            If SectionsList.Text = "*" Then SectionsList.Text = "" Else SectionsList.Text = "*"
        End If
    End Sub

    ''' <summary>
    ''' Returns at once while fromfilll is True, so none of the update markers below are set in that
    ''' state. Checked enables DhL and OffsL and Unchecked disables them, while the indeterminate
    ''' state leaves them as they are. Any change that passes the guard sets the update markers and
    ''' ChangeLDitch.
    ''' </summary>
    Private Sub ChGrL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If fromfilll Then Return
        Select Case ChGrL.CheckState
            Case System.Windows.Forms.CheckState.Checked
                DhL.Enabled = True
                OffsL.Enabled = True
            Case System.Windows.Forms.CheckState.Unchecked
                DhL.Enabled = False
                OffsL.Enabled = False
        End Select
        FLAG10 = True
        UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
        ChangeLDitch = True
    End Sub

    ''' <summary>
    ''' Releasing the right button passes ChGrL to SendForAll.
    ''' </summary>
    Private Sub ChGrL_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then SendForAll(ChGrL)
    End Sub
End Class

' Handles layer selection and row editing for the road-section grids on this form. When the left
' layer list changes, cmbInsertLayersL_SelectedIndexChanged swaps the base grid of the tab
' selected in LeftT (Exist, Basin or Structure_Renamed) for its insert-layer grid at the same
' position. It also sets the colour swatch from the layer tables and loads the chosen layer's data
' for the station in station2. The context-menu handlers edit the grid that raised them and treat
' row 41 as a fixed segment '0' between rows 1–40 and rows 42 onward. Deletes and inserts keep the
' row count unchanged by adding or dropping a row at the outer end of the same half, so row 41
' never moves. Most delete handlers also mark the current section as changed.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reacts to a new choice in the left layer list for the tab selected in LeftT. List index 0
    ''' means the base grid; any other index names a layer whose insert grid takes the base grid's
    ''' place. Row ends up holding the grid that later receives the section data from
    ''' RoadSectLayers.GetSectLayers.
    ''' </summary>
    Private Sub cmbInsertLayersL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInsertLayersL.SelectedIndexChanged
        ' Row is typed Object and stays Nothing in the branches that return tabs 0 and 2 to their
        ' base grid; those paths never reach GetSectLayers, because the list index is 0 there.
        Dim Row As Object
        Dim i As Object


        ' With Resume Next, a failing statement is skipped and the handler carries on, so one bad
        ' lookup or grid call does not stop the rest of the layout update.
        On Error GoTo ERR_Renamed
        ' Runs the list's validation handler first, with Cancel starting as False, before any grid
        ' is switched.
        cmbInsertLayersL_Validating(cmbInsertLayersL, New System.ComponentModel.CancelEventArgs(False))

        Select Case LeftT.SelectedIndex
            Case 0
                If cmbInsertLayersL.SelectedIndex <> 0 Then

                    ' Exist stays visible only when the right side is also on tab 0 with list
                    ' index 0; otherwise it is hidden so ExistInsert takes its place.
                    If RightT.SelectedIndex = 0 And cmbInsertLayersR.SelectedIndex = 0 Then
                        Exist.Visible = True
                    ElseIf LeftT.SelectedIndex = 0 And cmbInsertLayersL.SelectedIndex > 0 Then
                        Exist.Visible = False
                    End If
                    ' ExistInsert gets Exist's top and the left offset Butto1 + 0.66 * swidth,
                    ' which every grid in this handler uses, so the swap happens in place. The two
                    ' slope grids move to the same left edge.
                    ExistInsert.Top = Exist.Top
                    ExistInsert.Left = Butto1 + 0.66 * swidth
                    ExistLayerSR.Left = Butto1 + 0.66 * swidth
                    ExistLayerSL.Left = Butto1 + 0.66 * swidth
                    ExistInsert.Visible = True

                    ' Under Option Compare Text, this comparison and the name matches below ignore
                    ' case. SlopeStrip always takes its colour from AllLayers(9) instead of from a
                    ' name search.
                    If VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) = "SlopeStrip" Then
                        ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(RoadSect.AllLayers(9).layercolor)
                    Else
                        ' Scans AllLayers 0 to 30 without leaving early, so if two entries share a
                        ' name, the later one sets the colour. With no match, the swatch keeps its
                        ' previous colour.
                        For i = 0 To 30
                            If RoadSect.AllLayers(i).LayerName = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) Then
                                ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(RoadSect.AllLayers(i).layercolor)
                            End If
                        Next i
                    End If

                    ' Scrolls the grid so that row 38 is the first visible row, which puts segment
                    ' row 41 near the top of the view.
                    ExistInsert.TopRow = 38
                    ExistInsert.Redraw = True
                    cmbInsertLayersL.Visible = True
                    ColorLayerL.Visible = True

                    ' Order matters here: the first two calls run while PreLayerName still holds
                    ' the previously shown layer, and only then is PreLayerName replaced by the
                    ' new selection. An empty PreLayerName, on the first choice or after returning
                    ' to index 0, skips the calls that use the old name.
                    If PreLayerName <> "" Then
                        RoadSectLayers.getSlopeLayerScreen(SlopeExistL, 0)
                        RoadSectLayers.PutSlopeLayerE(SlopeExistL, station2.Text, PreLayerName)
                        PreLayerName = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
                    Else
                        PreLayerName = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
                    End If

                    ' Loads the newly chosen layer's slope data for the station in station2 into
                    ' SlopeExistL and then puts it on screen.
                    RoadSectLayers.GetSlopeLayerE(SlopeExistL, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex))
                    RoadSectLayers.PutSlopeLayerScreen(SlopeExistL, 0)
                    ExistLayerSL.Visible = True
                    ExistLayerSR.Visible = True
                    Row = ExistInsert
                Else
                    ExistLayerSL.Visible = False
                    ExistLayerSR.Visible = False
                    ExistInsert.Visible = False
                    ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.GL)
                    ColorLayerL.Visible = True
                    Exist.Left = Butto1 + 0.66 * swidth
                    Exist.Visible = True
                    Exist.Redraw = True
                    cmbInsertLayersL.Visible = True
                    PreLayerName = ""
                End If
            ' Design tab: Basin and its two slope grids give way to DesInsert unless the right
            ' side is on the design tab with its base grid.
            Case 1
                If cmbInsertLayersL.SelectedIndex <> 0 Then
                    If RightT.SelectedIndex = 1 And cmbInsertLayersR.SelectedIndex = 0 Then
                        Basin.Visible = True
                        LeftSl1.Visible = True
                        RightSl1.Visible = True
                    Else
                        Basin.Visible = False
                        LeftSl1.Visible = False
                        RightSl1.Visible = False
                    End If

                    DesInsert.Top = Basin.Top
                    DesInsert.Left = Butto1 + 0.66 * swidth
                    DesInsert.TopRow = 38
                    DesInsert.Visible = True
                    DesInsert.Redraw = True
                    ' Searches AllDesignLayers from 1 to 10 and stops at the first name match,
                    ' unlike the existing-layer search, where the last match wins.
                    For i = 1 To 10
                        If RoadSect.AllDesignLayers(i).LayerName = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) Then
                            ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(RoadSect.AllDesignLayers(i).layercolor)
                            Exit For
                        End If
                    Next
                    LeftT.Visible = False
                    cmbInsertLayersL.Visible = False
                    LeftT.Visible = True
                    cmbInsertLayersL.Visible = True
                    ColorLayerL.Visible = True
                Else
                    DesInsert.Visible = False
                    ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.DL)
                    ColorLayerL.Visible = True
                    LeftSl1.Left = Butto1 + 0.66 * swidth
                    RightSl1.Left = Butto1 + 0.66 * swidth
                    Basin.Left = Butto1 + 0.66 * swidth
                    Basin.Visible = True
                    Basin.Redraw = True

                    LeftSl1.Visible = True
                    RightSl1.Visible = True
                End If

                ' Unlike on the other tabs, Row is set to DesInsert here whether or not a layer is
                ' chosen.
                Row = DesInsert
            ' Structure tab: the same pattern with Structure_Renamed, LeftSl2/RightSl2 and
            ' StructInsert. It searches AllStructureLayers 1 to 10 and falls back to the Color8.sl
            ' swatch.
            Case 2

                If cmbInsertLayersL.SelectedIndex <> 0 Then
                    If RightT.SelectedIndex = 2 And cmbInsertLayersR.SelectedIndex = 0 Then
                        Structure_Renamed.Visible = True
                        LeftSl2.Visible = True
                        RightSl2.Visible = True
                    Else
                        Structure_Renamed.Visible = False
                        LeftSl2.Visible = False
                        RightSl2.Visible = False
                    End If

                    StructInsert.Top = Structure_Renamed.Top
                    StructInsert.Left = Butto1 + 0.66 * swidth
                    StructInsert.TopRow = 38
                    For i = 1 To 10
                        If RoadSect.AllStructureLayers(i).LayerName = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) Then
                            ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(RoadSect.AllStructureLayers(i).layercolor)
                            Exit For
                        End If
                    Next i
                    StructInsert.Visible = True
                    ColorLayerL.Visible = True
                    StructInsert.Redraw = True

                    Row = StructInsert
                Else
                    ColorLayerL.Visible = True
                    ColorLayerL.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.sl)
                    LeftSl2.Left = Butto1 + 0.66 * swidth
                    RightSl2.Left = Butto1 + 0.66 * swidth
                    Structure_Renamed.Left = Butto1 + 0.66 * swidth
                    StructInsert.Visible = False
                    Structure_Renamed.Visible = True
                    Structure_Renamed.Redraw = True
                    LeftSl2.Visible = True
                    RightSl2.Visible = True
                End If

        End Select

        ' Section data is fetched only when a station is entered and a real layer is chosen. Index
        ' -1 (no selection) and index 0 (base grid) both skip it.
        If station2.Text <> "" Then

            If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 Then

                RoadSectLayers.GetSectLayers(Globalvalue, Row, station2.Text, cmbInsertLayersL.Text, LeftT.SelectedIndex)
            End If
            ' Tab 0 gets no slope recalculation. The design grid runs updateallslopes, and the
            ' structure grid also runs updatebyslope with False; each is followed by a redraw.
            If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 And LeftT.SelectedIndex <> 0 Then

                Select Case LeftT.SelectedIndex
                    Case 1
                        updateallslopes(DesInsert)
                        DesInsert.Redraw = True
                    Case 2
                        updateallslopes(StructInsert)
                        updatebyslope(StructInsert, False)
                        StructInsert.Redraw = True
                End Select
            End If

        End If


        Exit Sub
ERR_Renamed:
        Resume Next

    End Sub
    ''' <summary>
    ''' Deletes the selected row of DesInsert while keeping the row count and segment row 41 fixed.
    ''' For row 40 or less, a blank is added at row 1, so the rows above shift down: deleting 35
    ''' moves rows 1–34 to 2–35. For row 42 or more, the blank goes in at 81 and the rows below
    ''' shift up: deleting 50 moves rows 51–81 to 50–80. Row 41 is never removed; only its cells are
    ''' blanked.
    ''' </summary>
    Private Sub DesInsert_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles DesInsert.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short

        ' Any exception ends the handler silently, and rows already removed or added stay as they
        ' are.
        Try
            Row = DesInsert
            ' Marks the section as changed before editing. FLAG10 is set,
            ' ROADS.UpdateSectionUpdateField gets True for CurrentSect, and column 15 of the
            ' selected SectionsList row is set to "True".
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            ' FLAG5 is set only by the design and structure delete handlers, not by the
            ' existing-layer ones.
            FLAG5 = True

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            ' The current row was saved first so that the selection can return to the same index
            ' after the rows move.
            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                ' Clearing starts at column 1, so column 0 of row 41 keeps its content.
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD
            Row.row = YCORD

            ' This only drops the local reference; the grid control itself stays on the form.
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same deletion rule as DesInsert_mnuDeleteRowEvent, including FLAG5 and the section-change
    ''' marking, applied to DesInsertR.
    ''' </summary>
    Private Sub DesInsertR_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles DesInsertR.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short

        Try
            Row = DesInsertR
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            FLAG5 = True

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD
            Row.row = YCORD

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same row-shifting rule on Exist and marks the section as changed, but does not set
    ''' FLAG5. The selection is restored once at the end.
    ''' </summary>
    Private Sub Exist_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Exist.mnuDeleteRowEvent
        'Existing table:

        'DESCRIPTION:   This procedure removes the current row and adds a new blank row to the bottom
        '               of the table.


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid

        Dim i As Short
        Try
            Row = Exist
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            ' yy holds the selected row before the grid changes and is used only to restore the
            ' selection.
            yy = Row.row

            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If

            Row.row = yy

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same deletion rule for ExistInsert; it marks the section as changed but, like Exist, leaves
    ''' FLAG5 alone.
    ''' </summary>
    Private Sub ExistInsert_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles ExistInsert.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short

        Try
            Row = ExistInsert
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same deletion rule for ExistInsertR, with section-change marking and without FLAG5.
    ''' </summary>
    Private Sub ExistInsertR_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles ExistInsertR.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short

        Try
            Row = ExistInsertR
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD

            Row = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Unlike the insert-grid handlers, this one touches no flags and does not update SectionsList;
    ''' only the Pavement grid changes.
    ''' </summary>
    Private Sub Pavement_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Pavement.mnuDeleteRowEvent
        'Pavement table: Removes a row from the pavement grid and adds a blank row to the bottom

        'DESCRIPTION:   This procedure removes the selected rows and adds a blank row to the bottom of the table.
        '               Call sub "Fillnums()" to properly number the rows in the Pavement table.

        Dim yy As Object
        Dim Row As SDFGrid.SDFlexGrid


        Dim i As Short

        Try

            Row = Pavement

            ' yy is typed Object here, and the row index goes back to Row.row from it at the end;
            ' RemoveItem gets i converted with CInt.
            yy = Row.row

            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(CInt(i))
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(CInt(i))
                ' The blank for the lower half goes in at index 80, not at 81 as in the
                ' insert-grid handlers.
                Row.AddItem("", 80)
                Fillnums()

            ElseIf Row.row = 41 Then

                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If

            Row.row = yy

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same deletion rule as DesInsert_mnuDeleteRowEvent, with FLAG5 and section-change marking,
    ''' applied to StructInsert.
    ''' </summary>
    Private Sub StructInsert_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles StructInsert.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short
        Try
            Row = StructInsert
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            FLAG5 = True

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD
            Row.row = YCORD

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same deletion rule for StructInsertR, with FLAG5 and section-change marking.
    ''' </summary>
    Private Sub StructInsertR_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles StructInsertR.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim YCORD As Short
        Dim i As Short

        Try
            Row = StructInsertR
            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            FLAG5 = True

            '-----NOTE: 'Row.Row' is the same as 'Row.row' ----------------
            YCORD = Row.row

            If Row.row <= 40 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                yy = Row.row
                Row.RemoveItem(yy)
                Row.AddItem("", 81)
                Fillnums()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If
            Row.row = YCORD

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inserts a blank row at the selected index without changing the row count. Selecting row 30
    ''' drops row 1, moves rows 2–30 up to 1–29 and puts the blank at 30; rows from 31 on stay put.
    ''' Selecting row 50 drops row 81, moves rows 50–80 down to 51–81 and puts the blank at 50. On
    ''' row 41, a message refuses the insert.
    ''' </summary>
    Private Sub Structure_Renamed_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Structure_Renamed.mnuInsertRowEvent
        'Structure table: Inserts a blank row in the table
        Dim yy As Short
        Dim i As Short
        Dim Row As SDFGrid.SDFlexGrid


        Try
            Row = Structure_Renamed
            ' Redraw is off while rows are removed and re-added, and it is switched back on after
            ' the selection is restored.
            Row.Redraw = False

            yy = Row.row
            If Row.row <= 40 Then
                i = Row.row
                ' Between these two calls every later row sits one index lower, segment row 41
                ' included; AddItem at i pushes it back to 41.
                Row.RemoveItem(1)
                Row.AddItem("", i)
                Fillnums()

            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(81)
                Row.AddItem("", i)
                Fillnums()
            ElseIf Row.row = 41 Then
                ' Row 41 is refused, so nothing is removed or added and the selection stays on row
                ' 41.
                MsgBox("A New row cannot be inserted on segment '0'.", MsgBoxStyle.Exclamation, AppVerName)
            End If

            Row.row = yy
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Marks the section as changed and sets FLAG5, then applies the usual deletion rule. The blank
    ''' for the lower half is added at index 80, as in the Pavement handler.
    ''' </summary>
    Private Sub Structure_Renamed_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Structure_Renamed.mnuDeleteRowEvent
        'Combine table: Removes a row from the currently selected combined table grid and adds a blank row to the bottom


        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid
        Dim cc As Short
        Dim i As Short

        Try

            FLAG10 = True
            Call ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

            FLAG5 = True

            Row = Structure_Renamed

            yy = Row.row

            If Row.row <= 40 Then
                cc = Row.row
                Row.RemoveItem(cc)
                Row.AddItem("", 1)
                Fillnums()
            ElseIf Row.row >= 42 Then
                cc = Row.row
                Row.RemoveItem(cc)
                Row.AddItem("", 80)
                Fillnums()

            ElseIf Row.row = 41 Then

                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i
            End If

            Row.row = yy

            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes with the same half-based rule but renumbers with FillNums1 instead of Fillnums. It
    ''' adds the lower-half blank at index 80 and sets no section-change flags.
    ''' </summary>
    Private Sub TpDes_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TpDes.mnuDeleteRowEvent
        'Design table: Removes a row from the currently selected design table grid and adds a blank row to the bottom

        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid


        Dim i As Short

        Try
            Row = TpDes
            yy = Row.row
            If Row.row <= 40 Then

                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 1)
                FillNums1()
            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 80)
                FillNums1()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i

            End If

            Row.row = yy
            ' Redraw is set True here even though this handler never switched it off.
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected row of TpStruc. Rows 1–40 get a blank at row 1, rows 42 onward get a
    ''' blank at index 80, and row 41 only has its cells from column 1 cleared. Renumbering uses
    ''' FillNums1, and no section-change flags are set.
    ''' </summary>
    Private Sub TpStruc_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TpStruc.mnuDeleteRowEvent

        Dim yy As Short
        Dim Row As SDFGrid.SDFlexGrid


        Dim i As Short

        Try
            Row = TpStruc
            yy = Row.row
            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 1)
                FillNums1()
            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(i)
                Row.AddItem("", 80)
                FillNums1()

            ElseIf Row.row = 41 Then
                For i = 1 To Row.Cols - 1
                    Row.set_TextMatrix(41, i, "")
                Next i

            End If

            Row.row = yy
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same insert rule as Structure_Renamed_mnuInsertRowEvent, applied to Basin: the top row is
    ''' dropped for the upper half, row 81 for the lower half, and row 41 is refused.
    ''' </summary>
    Private Sub Basin_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Basin.mnuInsertRowEvent
        'Basin table: Inserts a blank row in the table
        Dim yy As Short
        Dim i As Short
        Dim Row As SDFGrid.SDFlexGrid


        Try
            Row = Basin
            Row.Redraw = False

            yy = Row.row
            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(1)
                Row.AddItem("", i)
                Fillnums()

            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(81)
                Row.AddItem("", i)
                Fillnums()
            ElseIf Row.row = 41 Then
                MsgBox("A New row cannot be inserted on segment '0'.", MsgBoxStyle.Exclamation, AppVerName)
            End If

            Row.row = yy
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same insert rule for DesInsert. The blank takes the selected index, and the row at 1 or 81
    ''' is dropped to keep the count.
    ''' </summary>
    Private Sub DesInsert_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles DesInsert.mnuInsertRowEvent
        'Design table: Inserts a blank row in the design table at the current position
        Dim i As Short
        Dim Row As SDFGrid.SDFlexGrid


        Try
            Row = DesInsert
            Row.Redraw = False

            ' The selected row is saved in yy, which has no declaration in this method, and put
            ' back after the insert.
            yy = Row.row
            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(1)
                Row.AddItem("", i)
                Fillnums()

            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(81)
                Row.AddItem("", i)
                Fillnums()
            ElseIf Row.row = 41 Then
                MsgBox("A New row cannot be inserted on segment '0'.", MsgBoxStyle.Exclamation, AppVerName)
            End If

            Row.row = yy
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same insert rule for DesInsertR, with Redraw held off during the change and the selection
    ''' put back afterwards.
    ''' </summary>
    Private Sub DesInsertR_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles DesInsertR.mnuInsertRowEvent
        'Design table: Inserts a blank row in the design table at the current position
        Dim i As Short
        Dim Row As SDFGrid.SDFlexGrid


        Try
            Row = DesInsertR
            Row.Redraw = False

            yy = Row.row
            If Row.row <= 40 Then
                i = Row.row
                Row.RemoveItem(1)
                Row.AddItem("", i)
                Fillnums()

            ElseIf Row.row >= 42 Then
                i = Row.row
                Row.RemoveItem(81)
                Row.AddItem("", i)
                Fillnums()
            ElseIf Row.row = 41 Then
                MsgBox("A New row cannot be inserted on segment '0'.", MsgBoxStyle.Exclamation, AppVerName)
            End If

            Row.row = yy
            Row.Redraw = True
            Row = Nothing
        Catch ex As Exception

        End Try
    End Sub
End Class

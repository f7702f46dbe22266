' Handles the keyboard, context-menu and toolbar events of a form whose SDFlexGrid tables hold
' station and elevation rows, and whose toolbars clear, copy or refill those tables. Edits of any
' kind set shared markers (FLAG10, FLAG5, flagChange, FlagChange3, each grid's Change and
' RoadsVAList.MyChange), which other code reads to notice changes and to save the grids on exit.
' Any handler that inserts or removes rows calls Fillnum10 on that grid afterwards. Most handlers
' turn Redraw off before changing a grid and back on at the end, so the grid repaints once. The
' "Get21" toolbar action fetches wall, road and longitudinal data through a fixed chain of calls
' and writes the results into up to three grids.
Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the selected row of the Utilities grid, but never lets it shrink below one data row.
    ''' For example, with Rows = 2 and row 1 selected, the row is kept and its columns 1 to 6 are
    ''' blanked instead.
    ''' </summary>
    Private Sub Utilities_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Utilities.mnuDeleteRowEvent
        'must take into consideration if selected row is last row

        Dim mySt As String

        Try
            Utilities.Redraw = False
            ' Both change markers are set before any edit, so even a clear-only path counts as a
            ' change.
            FlagChange3 = 1
            flagChange = True

            mySt = Utilities.Text

            ' Row 1 is handled alone and then jumps straight to the label last, skipping the
            ' last-row check below.
            If Utilities.row = 1 Then
                If Utilities.Rows > 2 Then
                    Utilities.RemoveItem(Utilities.row)
                    Call Fillnum10(Utilities)

                Else
                    Utilities.col = 1
                    Utilities.Text = ""

                    Utilities.col = 2
                    Utilities.Text = ""

                    Utilities.col = 3
                    Utilities.Text = ""

                    Utilities.col = 4
                    Utilities.Text = ""

                    Utilities.col = 5
                    Utilities.Text = ""

                    Utilities.col = 6
                    Utilities.Text = ""


                End If
                GoTo last
            End If

            ' On the last row the code does not remove anything: a blank item is added at index
            ' Rows - 1, and the cells in columns 1 to 6 of the current row are then blanked one
            ' column at a time.
            If Utilities.row = Utilities.Rows - 1 Then
                Utilities.AddItem("", Utilities.Rows - 1)
                Utilities.col = 1
                Utilities.Text = ""

                Utilities.col = 2
                Utilities.Text = ""

                Utilities.col = 3
                Utilities.Text = ""
                Utilities.col = 4
                Utilities.Text = ""
                Utilities.col = 5
                Utilities.Text = ""
                Utilities.col = 6
                Utilities.Text = ""
            Else
                Utilities.RemoveItem(Utilities.row)
                Call Fillnum10(Utilities)
            End If
last:
            ' Drawing is turned back on only here; any exception is caught and ignored by the
            ' empty Catch.
            Utilities.Redraw = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inserts a blank row in the Topo1 grid from its context menu and keeps the selection visible.
    ''' </summary>
    Private Sub Topo1_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Topo1.mnuInsertRowEvent

        Try
            'must take into consideration if selected row is last row
            Topo1.col = 1
            ' On the last row the blank item is appended and the selection moves down onto it. Any
            ' other row gets the blank item inserted at its own index.
            If Topo1.row = Topo1.Rows - 1 Then
                Topo1.AddItem("")
                Topo1.row = Topo1.row + 1
                Call Fillnum10(Topo1)
            Else
                Topo1.AddItem("", Topo1.row)
                Call Fillnum10(Topo1)
            End If

            With Topo1

                ' Scrolls one row down when the selection sits strictly between row 1 and the last
                ' row and TopRow >= row - 7. For example, with TopRow 3 and row 9, TopRow becomes
                ' 4.
                If .row < Topo1.Rows - 1 And .row > 1 Then
                    If .TopRow >= .row - 7 Then
                        .TopRow = .TopRow + 1
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same insert as the Topo1 handler, but on the last row the blank item goes in at index 0, and
    ''' the scroll test uses &lt;= and = instead of &lt; and &gt;=.
    ''' </summary>
    Private Sub Topo_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Topo.mnuInsertRowEvent

        Try
            'must take into consideration if selected row is last row

            Topo.col = 1
            If Topo.row = Topo.Rows - 1 Then
                Topo.AddItem("", 0)
                Topo.row = Topo.row + 1
                Call Fillnum10(Topo)

            Else
                Topo.AddItem("", Topo.row)
                Call Fillnum10(Topo)
            End If
            With Topo

                If .row <= Topo.Rows - 1 And .row > 1 Then
                    ' The scroll happens only when TopRow is exactly seven rows above the selected
                    ' row.
                    If .TopRow = .row - 7 Then
                        .TopRow = .TopRow + 1
                    End If
                End If
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter-key navigation for the two-column basin grid. Column 1 moves to column 2, column 2
    ''' moves to column 1 of the next row, and column 0 inserts a blank row. Any other key only
    ''' toggles Redraw.
    ''' </summary>
    Private Sub sdflexBasin_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles sdflexBasin.KeyPressEvent
        Dim i, row As Short

        Dim SDFlex As SDFGrid.SDFlexGrid

        SDFlex = sdflexBasin
        SDFlex.Redraw = False

        Select Case EventArgs.KeyAscii
            Case 13

                ' The row is saved so that, after an insert at column 0, the selection can be put
                ' back on the same row index.
                row = SDFlex.row

                ' This path leaves through Exit Sub, so it must turn Redraw back on itself and
                ' skips the row restore below.
                If SDFlex.col = 2 Then
                    SDFlex.col = 1
                    ' On the last row the column still switches to 1, but the row does not move.
                    If SDFlex.row < (SDFlex.Rows - 1) Then
                        SDFlex.row = SDFlex.row + 1
                        ' Keeps the new row on screen: when it is exactly seven rows below TopRow,
                        ' the view scrolls one row.
                        If SDFlex.TopRow = SDFlex.row - 7 Then
                            SDFlex.TopRow = SDFlex.TopRow + 1
                        End If
                    End If
                    SDFlex.Redraw = True
                    Exit Sub
                ElseIf SDFlex.col = 1 Then
                    SDFlex.col = 2
                ElseIf SDFlex.col = 0 Then
                    i = SDFlex.row
                    SDFlex.AddItem("", i)
                    Call Fillnum10(sdflexBasin)
                End If

                SDFlex.row = row

        End Select
        SDFlex.Redraw = True
        SDFlex = Nothing

    End Sub
    ''' <summary>
    ''' Turns the basin grid's drawing back on whenever validation runs. The incoming Cancel value
    ''' is written back unchanged, so this handler never vetoes validation.
    ''' </summary>
    Private Sub sdflexBasin_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles sdflexBasin.Validating
        Dim cancel_ As Boolean

        cancel_ = e.Cancel

        Me.sdflexBasin.Redraw = True

        e.Cancel = cancel_

    End Sub

    ''' <summary>
    ''' Marks the elevations grid as changed for editing keys: Delete, Backspace, and key codes 45
    ''' to 57 (which include the top-row digit keys D0 to D9) outside column 0. Escape only
    ''' refocuses the grid.
    ''' </summary>
    Private Sub sdflexElevations_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles sdflexElevations.KeyDownEvent
        Dim i, row As Short
        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete

                Dim sdflex As SDFGrid.SDFlexGrid

                sdflex = sdflexElevations
                sdflex.Redraw = False
                ' Only FLAG10 is set for Delete, while Backspace and typed keys also set FLAG5.
                FLAG10 = True
                Me.sdflexElevations.Change = True  'now it's used to save grid at exit
                ' it is used also to find new change
                Call Fillnum10(sdflexElevations)
                ' Assigning the row to itself reselects the current row after Fillnum10 has run.
                row = sdflex.row
                sdflex.row = row
                sdflex = Nothing

                Me.sdflexElevations.Redraw = True

            Case System.Windows.Forms.Keys.Escape
                Me.sdflexElevations.Focus()

            Case System.Windows.Forms.Keys.Back
                Me.sdflexElevations.Change = True  'now it's used to save grid at exit
                ' it is used also to find new change
                FLAG5 = True
                FLAG10 = True

            Case Else
                If Me.sdflexElevations.col <> 0 Then
                    ' Comparison binds tighter than And, so this reads as (KeyCode >= 45) And
                    ' ((KeyCode <= 57) = True). Typing in the header column 0 is ignored.
                    If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 = True Then
                        Me.sdflexElevations.Change = True  'now it's used to save grid at exit
                        ' it is used also to find new change
                        FLAG10 = True
                        FLAG5 = True

                    End If
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Enter-key navigation for the elevations grid, identical to the basin handler: it moves
    ''' between columns 1 and 2 and inserts a blank row when Enter is pressed in column 0.
    ''' </summary>
    Private Sub sdflexElevations_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles sdflexElevations.KeyPressEvent
        Dim row, i As Short
        Dim sdflex As SDFGrid.SDFlexGrid

        sdflex = sdflexElevations
        sdflex.Redraw = False

        Select Case e.KeyAscii
            Case 13

                row = sdflex.row

                ' Column 2 sends the cursor to column 1 of the next row and exits early with
                ' Redraw restored. On the last row only the column changes.
                If sdflex.col = 2 Then
                    sdflex.col = 1
                    If sdflex.row < (sdflex.Rows - 1) Then
                        sdflex.row = sdflex.row + 1
                        If sdflex.TopRow = sdflex.row - 7 Then
                            sdflex.TopRow = sdflex.TopRow + 1
                        End If
                    End If
                    sdflex.Redraw = True
                    Exit Sub
                ElseIf sdflex.col = 1 Then
                    sdflex.col = 2
                ElseIf sdflex.col = 0 Then
                    i = sdflex.row
                    sdflex.AddItem("", i)
                    Call Fillnum10(sdflexElevations)
                End If

                sdflex.row = row

        End Select
        sdflex.Redraw = True
        sdflex = Nothing
    End Sub

    ''' <summary>
    ''' Marks the existing-data grid as changed. Delete sets FLAG10 and calls Fillnum10 with drawing
    ''' suspended, and key codes 45 to 57 typed outside column 0 set the same markers. Unlike the
    ''' elevations handler, FLAG5 is never touched.
    ''' </summary>
    Private Sub sdflexExist_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles sdflexExist.KeyDownEvent

        Dim sdflex As SDFGrid.SDFlexGrid
        Dim mybox
        Dim i, row As Short

        sdflex = Me.sdflexExist

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Delete
                Me.sdflexExist.Change = True  'now it's used to save grid at exit
                ' it is used also to find new change
                FLAG10 = True

                sdflex.Redraw = False



                Call Fillnum10(sdflexExist)


                ' Reassigning the row reselects the current row once Fillnum10 has finished.
                row = sdflex.row
                sdflex.row = row
                sdflex.Redraw = True

            Case Else
                If Me.sdflexExist.col <> 0 Then
                    If e.KeyCode >= 45 And e.KeyCode <= 57 = True Then
                        Me.sdflexExist.Change = True  'now it's used to save grid at exit
                        ' it is used also to find new change
                        FLAG10 = True
                    End If
                End If
        End Select
        sdflex = Nothing
    End Sub
    ''' <summary>
    ''' Enter-key navigation for the existing-data grid, with the same column 1 to 2 and column 2 to
    ''' next-row cycle and the same blank-row insert in column 0.
    ''' </summary>
    Private Sub sdflexExist_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles sdflexExist.KeyPressEvent
        Dim i, row As Short
        Dim sdflex As SDFGrid.SDFlexGrid

        sdflex = Me.sdflexExist
        sdflex.Redraw = False
        Select Case e.KeyAscii
            Case 13

                row = sdflex.row

                ' Early exit path: it restores Redraw itself because the common restore at the end
                ' is skipped.
                If sdflex.col = 2 Then
                    sdflex.col = 1
                    If sdflex.row < (sdflex.Rows - 1) Then
                        sdflex.row = sdflex.row + 1
                        If sdflex.TopRow = sdflex.row - 7 Then
                            sdflex.TopRow = sdflex.TopRow + 1
                        End If
                    End If
                    sdflex.Redraw = True
                    Exit Sub
                ElseIf sdflex.col = 1 Then
                    sdflex.col = 2
                ElseIf sdflex.col = 0 Then
                    i = sdflex.row
                    sdflex.AddItem("", i)
                    Call Fillnum10(Me.sdflexExist)
                End If

                sdflex.row = row

        End Select
        sdflex.Redraw = True
        sdflex = Nothing
    End Sub

    ''' <summary>
    ''' Marks the wall-data grid and RoadsVAList as changed. Delete calls Fillnum10 with drawing
    ''' suspended. Typed keys count as changes for codes 45 to 57, letters 65 to 90 (A to Z) and 113
    ''' (F2), in any column.
    ''' </summary>
    Private Sub sdflexWallData_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles sdflexWallData.KeyDownEvent
        Dim SDFlex As SDFGrid.SDFlexGrid
        Dim row As Short

        SDFlex = Me.sdflexWallData

        Select Case EventArgs.KeyCode
            Case System.Windows.Forms.Keys.Delete
                FLAG10 = True

                SDFlex.Redraw = False
                Me.sdflexWallData.Change = True  'now it's used to save grid at exit
                ' it is used also to find new change
                Call Fillnum10(Me.sdflexWallData)
                RoadsVAList.MyChange = True


            Case Else
                ' Comparison binds tighter than And and Or, so each range reads as (low test) And
                ' (high test), and the three groups are joined by Or.
                If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 = True _
                    Or EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90 = True _
                    Or EventArgs.KeyCode = 113 Then
                    Me.sdflexWallData.Change = True
                    RoadsVAList.MyChange = True
                End If
        End Select
        ' Redraw is set True for every key, even though only the Delete branch turned it off.
        SDFlex.Redraw = True
        SDFlex = Nothing
    End Sub

    ''' <summary>
    ''' Enter handling for the wall-data grid: in column 0 of a data row it inserts a blank row at
    ''' the current index, and then in every case it moves the selection one row down.
    ''' </summary>
    Private Sub sdflexWallData_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles sdflexWallData.KeyPressEvent
        Dim SDFlex As SDFGrid.SDFlexGrid
        Dim i As Short
        SDFlex = Me.sdflexWallData

        Select Case EventArgs.KeyAscii
            Case 13
                ' Row 0 is excluded, so Enter on the header row never inserts.
                If Me.sdflexWallData.col = 0 And SDFlex.row <> 0 Then
                    SDFlex.Redraw = False
                    SDFlex.AddItem("", SDFlex.row)
                    SDFlex.Change = True



                    Call Fillnum10(Me.sdflexWallData)
                End If
                i = SDFlex.row

                ' On the last row the selection stays put. Otherwise it moves down, and the view
                ' scrolls one row when the new row is exactly seven below TopRow.
                If SDFlex.row < SDFlex.Rows - 1 Then
                    SDFlex.row = SDFlex.row + 1
                    If SDFlex.TopRow = SDFlex.row - 7 Then
                        SDFlex.TopRow = SDFlex.TopRow + 1
                    End If
                End If
                SDFlex.Redraw = True
        End Select
        SDFlex = Nothing

    End Sub

    ''' <summary>
    ''' Dispatches toolbar items by name. Errors jump to err_, which only resets the cursor.
    ''' </summary>
    Private Sub Toolbar1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar1.ItemClicked
        On Error GoTo err_
        Dim i As Short
        Select Case e.ClickedItem.Name
            Case "TopoClear"
                Call TopoClear5()
            Case "Get1"
                Call Get11()
            Case "copy_st"
                ' Setting rows to 1 first drops every data row of obd, then resizing to ObT.rows
                ' gives it the same row count as the source.
                obd.rows = 1
                obd.rows = ObT.rows
                ' Copies columns 0 to 2 of each data row. Row 0 is not copied, and when ObT has
                ' only one row the loop does not run.
                For i = 1 To ObT.rows - 1
                    ObT.row = i
                    obd.row = i

                    ObT.Col = 0
                    obd.Col = 0
                    obd.Text = ObT.Text


                    ObT.Col = 1
                    obd.Col = 1
                    obd.Text = ObT.Text


                    ObT.Col = 2
                    obd.Col = 2
                    obd.Text = ObT.Text


                Next i

                flagChange = True   'done this for the exit
                FlagChange3 = 1

            Case "Get2"

                Cursor.Current = Cursors.WaitCursor

                ' With Sel3 at index 0, getsub is called with the project's .g, .dor and .dri file
                ' names and the handler returns at once. Any other index only resets the cursor
                ' and sets flagChange.
                If RoadsVAList.Sel3.SelectedIndex = 0 Then
                    Call getsub(project & ".g", project & ".dor", project & ".dri")
                    Exit Sub
                End If


                Cursor.Current = Cursors.Default

                flagChange = True
                Exit Sub


        End Select
        Cursor.Current = Cursors.Default

        Exit Sub
err_:
        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Routes each design toolbar button to its routine by item name; names not listed do nothing.
    ''' </summary>
    Private Sub ToolbarDES_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolbarDES.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Pick"
                Call Pickm()
            Case "DesClear"
                Call DesClear5()
            Case "DhCMD"
                Call DhCMD5()
            Case "ArcThru"
                Call ArcThru5()
            Case "Ucs51"
                Call Ucs5()
            Case "Ucs"
                Call RoadVerticalDesignSlopes()
        End Select
    End Sub
    ''' <summary>
    ''' Enter-key navigation for Topo1. In column 0 it moves to column 1 and inserts a blank row, at
    ''' index 0 when on the last row and at the current index otherwise. In data columns it
    ''' alternates between columns 1 and 2 and moves down a row after column 2.
    ''' </summary>
    Private Sub Topo1_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Topo1.KeyPressEvent
        Select Case e.KeyAscii
            Case 13

                If Topo1.col = 0 Then
                    Topo1.col = 1


                    If Topo1.row = Topo1.Rows - 1 Then
                        Topo1.AddItem("", 0)
                        Topo1.row = Topo1.row + 1
                        Call Fillnum10(Topo1)

                    Else
                        Topo1.AddItem("", Topo1.row)
                        Call Fillnum10(Topo1)

                    End If
                Else
                    ' The second-to-last row is handled first: column 2 moves to column 1 of the
                    ' last row, and column 1 moves to column 2.
                    If Topo1.row = Topo1.Rows - 2 And Topo1.col = 2 Then
                        Topo1.col = 1
                        Topo1.row = Topo1.row + 1
                    ElseIf Topo1.row = Topo1.Rows - 2 And Topo1.col = 1 Then
                        Topo1.col = 2
                    Else
                        If Topo1.col = 1 Then
                            Topo1.col = 2
                        Else
                            ' On the last row, Enter from column 2 stays on that row and only
                            ' returns to column 1.
                            If Topo1.row <> Topo1.Rows - 1 Then
                                Topo1.row = Topo1.row + 1
                            End If
                            Topo1.col = 1
                        End If

                    End If
                End If

                With Topo1

                    ' Same scroll rule as the insert-row menu: strictly between row 1 and the last
                    ' row, and TopRow >= row - 7.
                    If .row < Topo1.Rows - 1 And .row > 1 Then
                        If .TopRow >= .row - 7 Then
                            .TopRow = .TopRow + 1
                        End If
                    End If
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Wall-data toolbar: "EraseWallDataRow" removes the selected grid row, and "EraseWallData"
    ''' erases the stored wall table and its drawing after confirmation. The parameters are read
    ''' first so the messages use the configured language.
    ''' </summary>
    Private Sub toolbarWallData_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolbarWallData.ItemClicked
        Dim MyParameters As GeneralParameters.Parameters
        generalParam.readparameters(MyParameters)

        Dim mybox
        Dim SDFlexGrid1 As SDFGrid.SDFlexGrid

        SDFlexGrid1 = Me.sdflexWallData
        SDFlexGrid1.Redraw = False
        Select Case e.ClickedItem.Name
            Case "EraseWallDataRow"
                ' With two rows or fewer the grid is cut back to one row and then regrown to two.
                ' This leaves a single blank data row under the header instead of removing the
                ' last one.
                If SDFlexGrid1.Rows > 2 Then
                    SDFlexGrid1.RemoveItem(SDFlexGrid1.row)
                Else
                    SDFlexGrid1.Rows = 1
                    SDFlexGrid1.Rows = 2

                End If

                FLAG10 = True

                Me.sdflexWallData.Change = True  'now it's used to save grid at exit
                ' it is used also to find new change
                Call Fillnum10(Me.sdflexWallData)
                RoadsVAList.MyChange = True

            Case "EraseWallData"
                mybox = MsgBox(convertstring("About to erase section's", MyParameters.lang) & " " & convertstring("Wall data", MyParameters.lang) & " !! ", MsgBoxStyle.OkCancel, convertstring("Warning!", MyParameters.lang))
                ' Only OK deletes the walldata table and calls EraseFromDrawing(True, False,
                ' False). ProgressBarFinish runs whether or not the user confirmed.
                If mybox = vbOK Then
                    Call DeleteTable("walldata")
                    Call RoadsVAList.EraseFromDrawing(True, False, False)
                End If
                ProgressBarFinish()
        End Select
        SDFlexGrid1.Redraw = True
        SDFlexGrid1 = Nothing

    End Sub


    ''' <summary>
    ''' Topography toolbar: "TopoClear1" empties the table picked in cmbTopo after a Yes/No prompt,
    ''' and "Get21" builds elevation data for the selected wall and loads it into the grids.
    ''' </summary>
    Private Sub toolbarTopo_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolbarTopo.ItemClicked
        On Error GoTo errExit
        Dim i As Short
        Dim WallNumSingle As String
        Dim myBox As Object
        Dim sect_name, WallName, WallTxt, WallSpecial As String
        Dim ProjectMap As Short
        Dim flagalert As Object

        Dim myParam As GeneralParameters.Parameters
        generalParam.readparameters(myParam)

        Dim L2W25(1) As Single, L1W25(1) As Single

        Select Case e.ClickedItem.Name
            Case "TopoClear1"

                flagalert = True

                ' The combo index and the FormatWall parameter together pick the table name and
                ' its caption. For example, FormatWall = 1 with index 2 gives wallEXIST, "Existing
                ' G.L". Index 1 always maps to wallDES.
                Select Case (cmbTopo.SelectedIndex)
                    Case 0
                        If myParam.FormatWall = 0 Then
                            WallName = "wallEXIST"
                            WallTxt = "Existing G.L"
                        Else
                            WallName = "wallfrontdes"
                            WallTxt = "Front G.L"
                        End If

                    Case 1
                        WallName = "wallDES"
                        If myParam.FormatWall = 0 Then
                            WallTxt = "Designed G.L"
                        Else
                            WallTxt = "Back G.L"
                        End If

                    Case 2
                        If myParam.FormatWall = 0 Then
                            WallName = "WALLELEV"
                            WallTxt = "Road level"
                        Else
                            WallName = "wallEXIST"
                            WallTxt = "Existing G.L"
                        End If
                End Select

                ' DeleteTable runs only on Yes. The caption is inserted untranslated between the
                ' two translated fragments.
                If MsgBox(convertstring("Are you sure you want to delete all data from", myParam.lang) & " " & WallTxt & " " & convertstring("table?", myParam.lang), vbYesNo + MsgBoxStyle.Critical + vbQuestion, convertstring("Warning!", myParam.lang)) = vbYes Then
                    DeleteTable(WallName)
                End If
                Cursor.Current = Cursors.Default

                flagalert = False

            Case "Get21"
                Dim Fixtw6() As String
                Dim SectionPathos6() As Single
                Dim SectionWall6 As Short

                ' Globalvalue is passed in before it is reassigned below, so SectArray works from
                ' the previously selected wall.
                Call SectArray(Globalvalue, Fixtw6, SectionPathos6, SectionWall6, True)

                i = 0

                WallNumSingle = RoadsVAList.SelectedWall()

                Dim WhichWall2 As New RoadWich

                ' The RoadWich dialog is shown modally. Its result is read through W25, and the
                ' value -55 stops the action before any data is fetched.
                WhichWall2.WhichWall2.BringToFront()
                WhichWall2.ShowDialog()


                If W25 = -55 Then
                    Exit Select
                End If

                ' GetWallGlobal fills the wall name, special value, section name and project map
                ' for the selected wall. The name then becomes the new Globalvalue used by every
                ' later call.
                Call GetWallGlobal(WallNumSingle, WallName, WallSpecial, sect_name, ProjectMap, 0)
                Walls2.SpecialValue = WallSpecial

                Globalvalue = WallName

                ' GetSect4 reloads section data only when kiam5 is empty or its first entry's
                ' RoadName differs from the trimmed section name, so repeat requests for the same
                ' road reuse the loaded data.
                If Not (kiam5) Is Nothing Then
                    If Trim(sect_name) <> kiam5(0).RoadName Then
                        Call GetSect4(Globalvalue, 0)
                    End If
                Else
                    Call GetSect4(Globalvalue, 0)
                End If

                Dim WallSectionRoadName() As String
                Dim WallSectionPathos(), WallSectionFinalPathos() As Double
                Dim WallSectionZ(), WallSectionHigh(), WallSectionHorzFac() As Single
                Dim WallSectionFlagSpecial As Short

                ' The output arrays of each call feed the next: road data, then wall data (paths,
                ' Z6, Fixtw7), then longitudinal elevations.
                Call GEtRoadData(WallSectionRoadName, WallSectionPathos, WallSectionFinalPathos, WallSectionZ, WallSectionHigh, WallSectionHorzFac, WallSectionFlagSpecial, Globalvalue, False, "")


                Dim ProjectDor, ProjectCor, Projecttri As String
                ProjectDor = project & ".g"
                ProjectCor = project & ".cor"
                Projecttri = project & ".tri"
                'get Side
                Dim Side As Short
                Side = Side5
                'then get Wall Data
                Dim FinalPath5(), FinalPath6() As Double
                Dim Z6() As Single
                Dim Fixtw7 As Short
                Call GEtWallData(WallSectionRoadName, FinalPath5, FinalPath6, WallSectionZ, Z6, WallSectionHorzFac, Fixtw7, Walls2.SpecialValue)
                'then get longitudinal data
                Dim VerticalLines As Short
                VerticalLines = 5


                Dim TotalElevationArray(), BottomArray() As Single
                Dim FinalElevationCount As Short
                Dim SlopeNum As Short

                ' First longitudinal pass, read from the project's .g, .cor and .tri files into
                ' TotalElevationArray and BottomArray.
                Call GetLongData(FinalPath5, FinalPath6, WallSectionZ, Z6, WallSectionHorzFac, Fixtw7, i, TotalElevationArray, BottomArray, FinalElevationCount, ProjectDor, ProjectCor, Projecttri, VerticalLines, SlopeNum, "")

                'Data of wall 2
                ProjectDor = project & ".g"
                ProjectCor = project & ".dor"
                Projecttri = project & ".dri"

                Dim FinalElevationCount2 As Short
                Dim TotalElevationArray2() As Single, BottomArray2() As Single

                ' The second pass uses the .dor and .dri files and runs only when the .dor file
                ' exists. Otherwise the second arrays stay unassigned.
                If Len(Dir(ProjectCor)) > 0 Then

                    Call GetLongData(FinalPath5, FinalPath6, WallSectionZ, Z6, WallSectionHorzFac, Fixtw7, i, TotalElevationArray2, BottomArray2, FinalElevationCount2, ProjectDor, ProjectCor, Projecttri, VerticalLines, SlopeNum, "")
                End If

                Dim RoadLevelFlag As Short
                ' RoadLevelWall = 0 derives the road level from the side value alone. Any other
                ' setting computes it from the wall paths and heights; both write L2W25 and L1W25.
                If myParam.RoadLevelWall = 0 Then
                    Call RoadLevel(Side, L2W25, L1W25, RoadLevelFlag)
                Else
                    Call RoadLevel2(FinalPath5, FinalPath6, WallSectionZ, Z6, WallSectionHorzFac, Fixtw7, L2W25, L1W25, RoadLevelFlag)
                End If

                ' W25 chooses what is loaded: 0 loads the first pass into the table chosen in
                ' cmbTopo, and 1 loads the second pass. 2 loads the road level, or both passes
                ' when FormatWall is not 0. 3 loads all three tables, but only when FormatWall =
                ' 0.
                Select Case W25
                    Case 0
                        Call FillTable(cmbTopo.SelectedIndex, TotalElevationArray, BottomArray)
                        sdflexExist.Change = True
                    Case 1
                        Call FillTable(cmbTopo.SelectedIndex, TotalElevationArray2, BottomArray2)
                        sdflexBasin.Change = True
                    Case 2
                        If myParam.FormatWall = 0 Then
                            Call FillTable(cmbTopo.SelectedIndex, L2W25, L1W25)
                        Else
                            Call FillTable(0, TotalElevationArray, BottomArray)
                            Call FillTable(1, TotalElevationArray2, BottomArray2)
                        End If

                        sdflexElevations.Change = True
                    Case 3
                        If myParam.FormatWall = 0 Then
                            Call FillTable(0, TotalElevationArray, BottomArray)
                            Call FillTable(1, TotalElevationArray2, BottomArray2)
                            Call FillTable(2, L2W25, L1W25)
                        End If
                        sdflexExist.Change = True
                        sdflexBasin.Change = True
                        sdflexElevations.Change = True
                End Select


                ' The basin grid is kept at two rows or more, so it always has a data row under
                ' its header.
                If sdflexBasin.Rows = 1 Then
                    sdflexBasin.Rows = 2
                End If

                ' All four grids go through Fillnum10 after the load, whichever tables were
                ' actually filled.
                Call Fillnum10(sdflexExist)
                Call Fillnum10(sdflexBasin)
                Call Fillnum10(sdflexElevations)
                Call Fillnum10(sdflexWallData)

                ' The progress bar is forced to 100 before ProgressBarFinish, both here and on the
                ' error path below.
                My.Forms.ew.ProgressBar.Value = 100
                Call ProgressBarFinish()
                Cursor.Current = Cursors.Default

            Case ""

        End Select

        Exit Sub
' Any error stops the action: the progress bar is finished, the cursor reset and the error shown.
errExit:
        My.Forms.ew.ProgressBar.Value = 100
        Call ProgressBarFinish()
        Cursor.Current = Cursors.Default

        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        myBox = 0
        flagalert = False


    End Sub


End Class

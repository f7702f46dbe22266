' Partial form code that runs the coordinate-list toolbar: one click handler reads the clicked
' button's Name and calls the matching action, several of which are defined here (clear, insert,
' freeze, save, erase, select all, locate). The edits keep two parallel collections in step, the
' visible currentCoorList rows and currentPointsList, by applying each change to the ListView and
' then to the points list at the same index. Before a change, the prior row text goes to the undo
' store through AddRowToUndo, or, for large block erases, is written straight into the tundo/dundo
' random-access file. Block_mode decides whether an action covers every selected row or only the
' first one.
Imports Autodesk.AutoCAD.Interop
Imports System.Math
Imports System.IO
Imports SDFAutoGrid


Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatch goes by the clicked button's Name, so renaming a button silently disconnects it.
    ''' Any exception from an action is reported here.
    ''' </summary>
    Private Sub ToolbarTopo_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolbarTopo.ItemClicked
        Try
            ' Runs before any dispatch, including clicks whose Name matches no Case, so every
            ' toolbar click resets the AutoCAD command state first.
            ResetAcadCommand()
            Select Case e.ClickedItem.Name
                Case "Clearall"
                    ClearAllPoints()
                Case "Insert"
                    InsertRow()
                Case "Freeze"
                    FreezeRow()
                Case "Saveas"
                    SaveToFile()
                Case "Erasee"
                    EraseCurrentRow()
                Case "Markall"
                    MarkaAllLines()
                Case "Locate"
                    LocatePointOnDrawing()
                Case "LoadFrom"
                    LoadFromFile()
                Case "Copy"
                    CopyCoorLine()
                Case "Paste"
                    PasteCoorLine()
                Case "Status"
                    ShowOptions()
                Case "Plush"
                    AddHeight()
                Case "Sort"
                    SortCoorLines()
                Case "Undo"
                    UndoAction()
                Case "Find"
                    FindDialog()
                Case "Autonumbers"
                    Autonumber()
                Case "Exchange"
                    ExchangeXY()
                Case "dH"
                    ChangeHeightAction()
                Case "Update"
                    UpdateBlocksRotation()
                Case "Report"
                    CoordinatesReport()
                Case "Locatetable"
                    LocateTableOnDWG()
                Case "FilterNames"
                    FilterCoordinatesText()
                Case "NewSystem"
                    NewCoordinatesSystem()
            End Select
        Catch ex As Exception
            ' Exceptions from the called actions land here, so they show only their message and
            ' leave the list as the action left it.
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation, then empties the list and points list and leaves a single blank,
    ''' selected row.
    ''' </summary>
    Private Sub ClearAllPoints()
        Dim pg As GeneralParameters.Parameters
        Dim answer As MsgBoxResult

        generalParam.readparameters(pg)
        answer = MsgBox(convertstring("All coordinates will be erased!", pg.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", pg.lang))
        If answer = MsgBoxResult.Cancel Then Exit Sub

        ' In virtual mode the Items collection cannot be edited, so the virtual size is dropped to
        ' zero and virtual mode is switched off before the ordinary Items API is used below.
        If currentCoorList.VirtualMode Then
            currentCoorList.VirtualListSize = 0
            currentCoorList.Invalidate()
            currentCoorList.VirtualMode = False
        Else
            currentCoorList.Items.Clear()
        End If

        ' The list is never left with zero rows: a blank row is added to both the ListView and
        ' currentPointsList so later actions always have a selected row and index 0.
        currentCoorList.Items.Add("")
        currentCoorList.Items(0).Selected = True
        currentPointsList.Clear()
        AddRowToTDlist(currentCoorList.Items(0), currentPointsList)

        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
        End If

        ClearCoorDeal()
        ' The label format is "current row:row count", here one blank row out of one.
        lblLinesItems.Text = " 1:1"
    End Sub


    ''' <summary>
    ''' Inserts a blank row above the first selected row, in both the ListView and the points list
    ''' at the same index.
    ''' </summary>
    Private Sub InsertRow()
        Try
            ' Insertion is not supported in virtual mode; the click does nothing.
            If currentCoorList.VirtualMode Then Exit Sub
            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                cil(LayersName("Topopointsnames")) = True
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                cil(LayersName("Designpointsnames")) = True
            End If

            ' With no selection this lookup throws, and the empty Catch below turns the click into
            ' a no-op.
            Dim currentIndex As Integer = currentCoorList.SelectedIndices.Item(0)

            ' Undo code 2 is recorded with the index before the insert, so the undo entry points
            ' at the new blank row.
            AddRowToUndo(2, currentIndex, "", currentSurface)
            currentCoorList.Items.Insert(currentIndex, "")
            InsertRowToTDlist(currentCoorList.Items(currentIndex), currentIndex, currentPointsList)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Toggles the "&lt;Fr.&gt;" prefix on a row's first-column text: unfrozen rows gain it, frozen
    ''' rows lose it.
    ''' </summary>
    Private Sub FreezeRow()
        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
        End If
        Dim lstr As String
        Dim astr As String
        Dim i As Integer
        ' In block mode each selected row is toggled on its own, so a mixed selection flips each
        ' row's state rather than making all rows the same.
        If Block_mode.CheckState = CheckState.Checked Then
            ' Codes 3 and 4 surround the per-row code 0 records of this block operation.
            AddRowToUndo(3, 0, "", currentSurface)
            For i = 0 To currentCoorList.Items.Count - 1
                If currentCoorList.Items.Item(i).Selected = True Then
                    lstr = currentCoorList.Items.Item(i).Text
                    If Microsoft.VisualBasic.Strings.Left(lstr, 5) <> "<Fr.>" Then
                        ' Leading spaces are stripped before the prefix is added, e.g. "  P12"
                        ' becomes "<Fr.>P12"; removing the prefix later gives back "P12", not the
                        ' spaced text.
                        While Microsoft.VisualBasic.Strings.Left(lstr, 1) = " "
                            lstr = Microsoft.VisualBasic.Strings.Right(lstr, Len(lstr) - 1)
                        End While
                        lstr = "<Fr.>" & lstr
                    Else
                        lstr = Microsoft.VisualBasic.Strings.Right(lstr, Len(lstr) - 5)
                    End If
                    ' The whole line is captured before Text changes, so the undo record holds the
                    ' pre-toggle state.
                    MakeCoorlistLine(currentCoorList.Items(i), astr)
                    AddRowToUndo(0, i, astr, currentSurface)
                    currentCoorList.Items(i).Text = lstr
                    UpdateRowToTDlist(currentCoorList.Items.Item(i), currentPointsList, i)
                End If
            Next i
            AddRowToUndo(4, 0, "", currentSurface)
        Else
            ' Outside block mode only the first selected row is toggled; with no selection this
            ' throws and the toolbar handler shows the message.
            i = currentCoorList.SelectedIndices.Item(0)
            lstr = currentCoorList.Items.Item(i).Text
            If Microsoft.VisualBasic.Strings.Left(lstr, 5) <> "<Fr.>" Then
                While Microsoft.VisualBasic.Strings.Left(lstr, 1) = " "
                    lstr = Microsoft.VisualBasic.Strings.Right(lstr, Len(lstr) - 1)
                End While
                lstr = "<Fr.>" & lstr
            Else
                lstr = Microsoft.VisualBasic.Strings.Right(lstr, Len(lstr) - 5)
            End If
            MakeCoorlistLine(currentCoorList.Items(i), astr)
            AddRowToUndo(0, i, astr, currentSurface)
            currentCoorList.Items.Item(i).Text = lstr
            UpdateRowToTDlist(currentCoorList.Items.Item(i), currentPointsList, i)
        End If
    End Sub


    ''' <summary>
    ''' Lets the user pick a file and format, then passes the list to the writer chosen by the
    ''' dialog's 1-based FilterIndex.
    ''' </summary>
    Private Sub SaveToFile()
        Dim ky As Short
        Dim nm As String
        Dim answer As Integer
        Dim wlt As String
        Dim pg As GeneralParameters.Parameters
        generalParam.readparameters(pg)
        Try
            If IsNothing(lastFileName) Then lastFileName = ""
            If Block_mode.CheckState = CheckState.Checked Then
                ' In block mode the writers receive CShort(CheckState), which is 1 for Checked, so
                ' only the selected block is saved.
                answer = MsgBox(convertstring("Block mode is on", pg.lang) & vbLf & convertstring("Saving only block section", pg.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", pg.lang))
                If answer = MsgBoxResult.Cancel Then Exit Sub
            End If
            SaveFileDialog1.Title = convertstring("Save as text file", pg.lang)
            SaveFileDialog1.Filter = "Text Files (*.txt)|" &
                                     "*.txt|" &
                                     "Reg Files (*.Reg)|" &
                                     "*.reg|" &
                                     "Area,Job Files (*.Are,*.Job)|" &
                                     "*.are;*.job|" &
                                     "Med Files (*.med)|" &
                                     "*.med|" &
                                     "Topcon700/HP48 Files (*.Rw5)|" &
                                     "*.rw5|" &
                                     "Topcon700/720/7000 (*.xyz/*.*)|" &
                                     "*.xyh;*.*|" &
                                     "Reg for mapit (*.Reg)|" &
                                     "*.reg|" &
                                     "Leica gsi format (*.*)|" &
                                     "*.*|" &
                                     "Leica gre format 16bit (*.*)|" &
                                     "*.*|" &
                                     "Leica gre format 8bit (*.*)|" &
                                     "*.*|" &
                                     "Sokkia CRD (*.crd*)|" &
                                     "*.crd|" &
                                     "NTS600 (*.dat)|" &
                                     "*.dat|" &
                                     "Reg for Idan (*.Reg)|;"
            SaveFileDialog1.FileName = lastFileName
            SaveFileDialog1.InitialDirectory = lastDirect
            ' With pg.ASCI equal to 1 the dialog opens on the third filter, the Area/Job pair,
            ' which maps to convertciviltogeo below.
            If pg.ASCI = 1 Then
                SaveFileDialog1.FilterIndex = 3
            Else
                SaveFileDialog1.FilterIndex = 1
            End If

            wlt = pg.coordinates
            ' A non-empty pg.coordinates setting overrides lastDirect, so the remembered folder is
            ' used only when that setting is blank.
            If wlt <> "" Then SaveFileDialog1.InitialDirectory = wlt
            If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            ky = SaveFileDialog1.FilterIndex
            nm = SaveFileDialog1.FileName
            lastFileName = nm
            If lastFileName <> "" Then
                ' The directory is the file name minus its last GetDir(lastFileName)+1 characters,
                ' kept only when more than two characters remain.
                If Len(lastFileName) - GetDir(lastFileName) > 2 Then
                    lastDirect = Microsoft.VisualBasic.Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
                End If
            End If
            ' Closes every open VB file number so the writer below can open its own without a
            ' number clash.
            FileClose()
            Cursor.Current = Cursors.WaitCursor

            Select Case ky
                Case 1
                    SaveCoorToTxt(SaveFileDialog1.FileName, currentCoorList, currentPointsList, CShort(Block_mode.CheckState))
                Case 2
                    ConvertTxttoReg(nm)
                Case 3
                    convertciviltogeo(CShort(LayersName("Topopointsnames")), nm, CShort(Block_mode.CheckState))
                Case 4
                    ConvertTOMED(SaveFileDialog1.FileName)
                Case 5
                    SaveASRw5(SaveFileDialog1.FileName)
                Case 6
                    saveasTOPCON700(SaveFileDialog1.FileName, currentCoorList, currentPointsList, CShort(Block_mode.CheckState))
                Case 7
                    SaveCoorForMapit(SaveFileDialog1.FileName, currentCoorList, currentPointsList, CShort(Block_mode.CheckState))
                ' The three Leica filters share one writer; ky is passed so it can tell gsi (8)
                ' from the 16-bit (9) and 8-bit (10) gre layouts.
                Case 8, 9, 10
                    SaveLeicaFormat(SaveFileDialog1.FileName, currentCoorList, currentPointsList, ky, CShort(Block_mode.CheckState))
                Case 11
                    ConvertToCRD(nm)
                Case 12
                    NTS660MeasureSet(nm, CShort(Block_mode.CheckState))
                Case 13
                    SaveIdanFormat(SaveFileDialog1.FileName, currentCoorList, currentPointsList, ky, CShort(Block_mode.CheckState))
            End Select

        Catch ex As Exception
            ' On success the wait cursor is not reset here; only the error path restores the
            ' default cursor.
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Removes the selected row, or in block mode every selected row, from the list and points
    ''' list, records undo data and reselects a nearby row.
    ''' </summary>
    Private Sub EraseCurrentRow()

        Dim undofile As String
        Dim undoco As Integer
        Dim udt As GlobalStructures.UndoField
        ' Any runtime error jumps to if_er, which restores the cursor, closes file 10 and hides
        ' progress before showing the message.
        On Error GoTo if_er

        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
            ' Each surface has its own undo file and counter; undoco is the last record number
            ' used in that file.
            undofile = AppPath & "\tundo"
            undoco = tundoc
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
            undofile = AppPath & "\dundo"
            undoco = dundoc
        End If

        Dim rowIndex As Integer
        If currentCoorList.SelectedItems.Count > 0 Then
            rowIndex = currentCoorList.SelectedIndices.Item(0)
        Else
            Exit Sub
        End If

        If Block_mode.CheckState = CheckState.Checked Then
            Cursor.Current = Cursors.WaitCursor
            ' Above 3000 rows, rows are removed from the points list only and the ListView is
            ' rebuilt in one AddRange, avoiding per-row ListView removals; unlike the smaller-list
            ' path, nothing is written to the undo file here.
            If currentCoorList.Items.Count > 3000 Then
                Dim p As Integer
                Dim c As Integer = 0
                Dim pt As Single
                Dim ptadd As Single
                percent = 0
                ew.ProgressBar.Value = percent
                ew.ProgressBar.Visible = True
                ' The first pass spreads 90 percent over all rows, but only selected rows advance
                ' it; the rebuild pass below divides the remainder among the surviving points.
                ptadd = 90 / currentCoorList.Items.Count
                For p = 0 To currentCoorList.Items.Count - 1
                    If currentCoorList.Items.Item(p).Selected = True Then
                        percent = percent + ptadd
                        ew.ProgressBar.Value = percent
                        ' c is the row's position in the shrinking points list: each removal
                        ' shifts later points down, so c is held back. Rows 0–4 with 1 and 2
                        ' selected remove index 1 twice, then c is 1 at row 3.
                        RemoveRowTDlist(c, currentPointsList)
                        c = c - 1
                    End If
                    c = c + 1
                Next
                Dim currItem As ListViewItem
                pt = (100 - percent) / currentPointsList.Count
                currentCoorList.Items.Clear()
                Dim itemlist As New List(Of ListViewItem)
                ew.Refresh()
                For Each point As TDpoints In currentPointsList
                    percent += pt
                    ew.ProgressBar.Value = percent
                    ' Each survivor becomes a fresh ListViewItem, so the rebuilt list follows
                    ' currentPointsList order.
                    FromTDPlisttoCoorlist(point, currItem)
                    itemlist.Add(currItem)
                Next
                Me.Refresh()

                currentCoorList.BeginUpdate()
                currentCoorList.Items.AddRange(itemlist.ToArray)
                currentCoorList.EndUpdate()

                lblLinesItems.Text = "1:" & Trim(currentCoorList.Items.Count)
            Else
                Dim i As Integer = 0
                Dim lineStr As String
                Dim fact As Single
                percent = 0
                ew.ProgressBar.Value = percent
                ew.ProgressBar.Visible = True
                ' Progress advances on every row checked, selected or not, so it reaches 100 after
                ' a full pass.
                fact = 100 / currentCoorList.Items.Count
                AddRowToUndo(3, 0, "", currentSurface)
                If currentSurface = GlobalEnums.SurfacesType.Topography Then
                    ' The counter is taken again after the AddRowToUndo call, so the direct writes
                    ' below continue from its current value.
                    undoco = tundoc
                ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                    undoco = dundoc
                End If
                FileClose(10)
                ' Record length equals the UndoField size, so record number undoco addresses one
                ' whole undo entry.
                FileOpen(10, undofile, OpenMode.Random, , , Len(udt))
                While i <= currentCoorList.Items.Count - 1
                    percent += fact
                    ew.ProgressBar.Value = percent
                    If currentCoorList.Items.Item(i).Selected Then
                        MakeCoorlistLine(currentCoorList.Items(i), lineStr)
                        currentCoorList.Items.RemoveAt(i)
                        RemoveRowTDlist(i, currentPointsList)
                        udt.Action = 1
                        udt.linen = i
                        udt.strng = lineStr
                        undoco += 1
                        ' Each removed row gets action 1, its index at removal time and its full
                        ' line text, written one past the previous record.
                        FilePut(10, udt, undoco)
                        ' Stepping i back re-checks the row that just moved into position i;
                        ' without it, adjacent selected rows would be skipped.
                        i = i - 1
                    End If
                    i = i + 1
                End While
                FileClose(10)
                If currentSurface = GlobalEnums.SurfacesType.Topography Then
                    ' The counter is written back so AddRowToUndo and later undo steps see the
                    ' records added above.
                    tundoc = undoco
                ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                    dundoc = undoco
                End If
                AddRowToUndo(4, 0, "", currentSurface)
            End If

            ' A blank row is added when every row was erased, so both collections keep at least
            ' one row.
            If currentCoorList.Items.Count = 0 Then
                currentCoorList.Items.Add("")
                AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
            End If
            ' The original first-selected index is reselected, or the last row when the list got
            ' shorter than that index.
            If rowIndex <= currentCoorList.Items.Count - 1 Then
                currentCoorList.Items.Item(rowIndex).Selected = True
            Else
                currentCoorList.Items.Item(currentCoorList.Items.Count - 1).Selected = True
            End If

            Cursor.Current = Cursors.Default
        Else
            Dim lineText As String
            Dim astr As String

            If rowIndex > -1 Then
                MakeCoorlistLine(currentCoorList.Items(rowIndex), lineText)
                astr = lineText
            End If

            If rowIndex > -1 Then
                AddRowToUndo(1, rowIndex, astr, currentSurface)
            End If
            ' Non-block erase works on the first selected row only; the undo record (code 1) holds
            ' its text and index.
            currentCoorList.Items.RemoveAt(rowIndex)
            RemoveRowTDlist(rowIndex, currentPointsList)
            If currentCoorList.Items.Count = 0 Then
                currentCoorList.Items.Add("")
                AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
            End If
        End If
        ' Final clamp and reselect for both modes, then the entry fields are refilled from the
        ' selected row.
        If rowIndex >= currentCoorList.Items.Count Then rowIndex = currentCoorList.Items.Count - 1
        currentCoorList.Items.Item(rowIndex).Selected = True
        If currentCoorList.SelectedIndices.Item(0) > -1 And currentCoorList.SelectedIndices.Item(0) < currentCoorList.Items.Count Then
            MakeCoorDealFromListItem(currentCoorList.Items.Item(rowIndex))
        End If
        ' Label shows the 1-based current row and the new row count, e.g. " 4:120".
        lblLinesItems.Text = " " & (rowIndex + 1).ToString() & ":" & Trim(currentCoorList.Items.Count)
        percent = 0
        ProgressBarFinish()
        Exit Sub
if_er:
        Cursor.Current = Cursors.Default
        percent = 0
        FileClose(10)
        ProgressBarFinish()
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' Selects every row, so block-mode actions then apply to the whole list.
    ''' </summary>
    Private Sub MarkaAllLines()
        SelectAllRows()
    End Sub


    ''' <summary>
    ''' Passes the line built by MakeCoorlistLineFromCoorDeal to a14Locatebutton to find that point
    ''' in the drawing.
    ''' </summary>
    Private Sub LocatePointOnDrawing()
        a14Locatebutton(MakeCoorlistLineFromCoorDeal())
    End Sub

End Class

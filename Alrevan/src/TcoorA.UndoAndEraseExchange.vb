' Edits a list of coordinate rows shown in Coorlist and kept in step with the parallel Tpontslist
' collection. The code mirrors each insert, update or removal on one list onto the other by index,
' through AddRowToTDlist, InsertRowToTDlist, updateRowToTDlist and RemoveRowTDlist. Most edits log
' the previous row text through addtundo before changing it, and undofrac applies such entries by
' action code: 0 replaces, 1 inserts, 2 removes. After a change the Topopointsnames layer flag in
' cil is set and CoorDealBuilder refreshes from the selected row, while KeyDown routes Ctrl
' shortcuts to the button handlers.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class TcoorA
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

#End Region
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Applies one undo entry at row linen using the stored text strng. Any runtime error jumps to
	''' erx, so the sub returns silently. For example, case 2 on a one-row list leaves linen at -1
	''' after clamping, and Item(-1) throws.
	''' </summary>
	Public Sub undofrac(ByVal Action As Short, ByVal linen As Integer, ByVal strng As String)
		Dim newitem(5) As String
		On Error GoTo erx
		Select Case Action
			Case 0
				' A replace aimed past the last row does nothing, so stale entries cannot grow the
				' list.
				If Coorlist.Items.Count - 1 >= linen Then
					Coorlist.Items.Item(linen).Selected = True
					Coorlist.EnsureVisible(linen)
                    makeListitems(RTrim(strng), Coorlist.Items.Item(linen))
					Call CoorDealBuilder(Coorlist.Items(linen))
					Call updateRowToTDlist(Coorlist.Items(linen), Tpontslist, Coorlist.Items.Item(linen).Index)
					cil(LayersName("Topopointsnames")) = True
				End If

			Case 1
				Dim newitemword As New ListViewItem(newitem)
                makeListitems(RTrim(strng), newitemword)
				' The visible row is inserted first and then mirrored into Tpontslist at the same
				' index, which keeps the two lists aligned.
				Coorlist.Items.Insert(linen, newitemword)
				Call InsertRowToTDlist(newitemword, linen, Tpontslist)
				Coorlist.Items.Item(linen).Selected = True
				Coorlist.EnsureVisible(linen)
				Call CoorDealBuilder(Coorlist.Items(linen))
				cil(LayersName("Topopointsnames")) = True
			Case 2
				If Coorlist.Items.Count - 1 >= linen Then
					Coorlist.Items.RemoveAt(linen)
					Call RemoveRowTDlist(linen, Tpontslist)
					' After removing the last row, selection moves to the new last row. Removing
					' row 4 of 5 gives linen 4, which is clamped to 3.
					If linen > Coorlist.Items.Count - 1 Then linen = Coorlist.Items.Count - 1
					Coorlist.Items.Item(linen).Selected = True
					Coorlist.EnsureVisible(linen)
					Call CoorDealBuilder(Coorlist.Items(linen))
					cil(LayersName("Topopointsnames")) = True
				End If
		End Select
		Exit Sub
erx:
    End Sub


    Private Sub Block_mode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Block_mode.CheckStateChanged
        Dim x As Object
        ' Leaving block mode clears every selection so later single-row actions work only on the
        ' row the user picks next.
        If Block_mode.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            For x = 0 To Coorlist.Items.Count - 1
                Coorlist.Items(x).Selected = False
            Next
        End If
    End Sub

    Private Sub clearall_button_Click()
        Dim response As MsgBoxResult
        Dim PrjParameters As GeneralParameters.Parameters
        generalParam.readparameters(PrjParameters)
        response = MsgBox(convertstring("All coordinates will be erased!", PrjParameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", PrjParameters.lang))
        If response = MsgBoxResult.Cancel Then
            Exit Sub
        Else

            ' Both lists are emptied together, then one blank row is added to each so the list
            ' never stays empty and row 0 can be selected.
            Coorlist.Items.Clear()
            Tpontslist.Clear()
            cil(LayersName("Topopointsnames")) = True
            Coorlist.Items.Add("")
            Call AddRowToTDlist(Coorlist.Items(0), Tpontslist)
            Coorlist.Items.Item(0).Selected = True

            ClearCoorDeal()
            ' Resets the position display to "row:total" for the single blank row.
            Lines_show.Text = " 1:1"

        End If
    End Sub

    Private Sub Command2_Click()
        Dim r As New Anum
        ' Opens the Anum dialog with its sender text set to "Topo".
        r.sender.Text = "Topo"
        r.ShowDialog()
    End Sub

    Private Sub Coorlist_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Coorlist.Click
        ' Str pads positive numbers with a leading space, so the third of ten rows shows " 3:10".
        Lines_show.Text = Str(Coorlist.FocusedItem.Index + 1) & ":" & Trim(Coorlist.Items.Count)
    End Sub

    Private Sub Coorlist_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Coorlist.Enter
        If Coorlist.Items.Count > 0 Then
            ' Keeps a blank row at the end of the list. Entering the list appends one to both
            ' lists only when the last row already holds text.
            If Trim(Coorlist.Items(Coorlist.Items.Count - 1).Text.ToString) <> "" Then
                Coorlist.Items.Add("")
                Call AddRowToTDlist(Coorlist.Items(Coorlist.Items.Count - 1), Tpontslist)
            End If
        End If
    End Sub

    Private Sub Coorlist_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Coorlist.KeyDown
        ' Any error, such as FocusedItem being Nothing, skips to L and the key is ignored.
        On Error GoTo L
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Down
                ' The focused item still points at the old row when KeyDown runs, so the detail
                ' view is built from the neighbour the arrow key will move to.
                If Coorlist.FocusedItem.Index < Coorlist.Items.Count - 1 Then
                    Call CoorDealBuilder(Coorlist.Items(Coorlist.FocusedItem.Index + 1))
                End If
            Case System.Windows.Forms.Keys.Up
                If Coorlist.FocusedItem.Index > 0 Then
                    Call CoorDealBuilder(Coorlist.Items(Coorlist.FocusedItem.Index - 1))
                End If
            ' Each shortcut fires only with Ctrl held. The second key in each Case is an
            ' alternative key for the same action.
            Case System.Windows.Forms.Keys.F10, System.Windows.Forms.Keys.Y
                If eventArgs.Control Then Erase_button_Click()
            Case System.Windows.Forms.Keys.F, System.Windows.Forms.Keys.NumPad6
                If eventArgs.Control Then Freeze_button_Click()
            Case System.Windows.Forms.Keys.A, System.Windows.Forms.Keys.NumPad1
                If eventArgs.Control Then Markallbutton_Click()
            Case System.Windows.Forms.Keys.N, System.Windows.Forms.Keys.Decimal
                If eventArgs.Control Then insert_button_click()
            Case System.Windows.Forms.Keys.L, System.Windows.Forms.Keys.Separator
                If eventArgs.Control Then Locate_button_Click()
            Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.NumPad3
                If eventArgs.Control Then copy_button_click()
            Case System.Windows.Forms.Keys.V, System.Windows.Forms.Keys.F7
                If eventArgs.Control Then paste_button_click()
            Case System.Windows.Forms.Keys.K, System.Windows.Forms.Keys.Add
                If eventArgs.Control Then
                    If Block_mode.CheckState = System.Windows.Forms.CheckState.Checked Then
                        Block_mode.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Else
                        Block_mode.CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                End If
            Case System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.F11
                If eventArgs.Control Then undobutton_Click()
            Case System.Windows.Forms.Keys.T, System.Windows.Forms.Keys.F5
                ' Ctrl+T calls delete_all, opens Config and selects the first 50 characters of its
                ' fromc control.
                If eventArgs.Control Then
                    delete_all()
                    VB6.ShowForm(Config, 0, Me)
                    CObj(Config.Controls("fromc")).SelectionStart = 0
                    CObj(Config.Controls("fromc")).SelectionLength = 50
                End If
            Case System.Windows.Forms.Keys.Enter
                Dim cur As Short
                cur = Coorlist.SelectedIndices(0)
                ' Enter on the last row appends a blank row to both lists and moves the selection
                ' and focus to it. On any other row it moves to the next row.
                If cur = Coorlist.Items.Count - 1 Then
                    Coorlist.Items.Add("")
                    AddItemtoTDlist("", "", "", "", "", Tpontslist)
                    cil(LayersName("Topopointsnames")) = True
                    Coorlist.Items(cur).Selected = False
                    Coorlist.Items(Coorlist.Items.Count - 1).Selected = True
                    Coorlist.FocusedItem = Coorlist.Items(Coorlist.Items.Count - 1)
                    Coorlist.EnsureVisible(Coorlist.Items.Count - 1)
                    Call CoorDealBuilder(Coorlist.Items(Coorlist.Items.Count - 1))
                Else
                    If cur < Coorlist.Items.Count - 1 Then
                        Coorlist.Items(cur).Selected = False
                        Coorlist.Items(cur + 1).Selected = True
                        Coorlist.FocusedItem = Coorlist.Items(cur + 1)
                        Call CoorDealBuilder(Coorlist.Items(cur + 1))
                    End If
                End If
        End Select
L:
    End Sub

    Private Sub Covermode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Sends focus back to the coordinate list.
        Coorlist.Focus()

    End Sub

	Private Sub Erase_button_Click()
		Dim line As String
		Dim i As Integer

        Dim k As String
        On Error GoTo there_err
        cil(LayersName("Topopointsnames")) = True
        Dim v As Integer
        Dim MyUndoFld As undofield
        Dim stepfr As Single
        Dim cfr As Integer
        Dim newitems(5) As String
        Dim newitem(5) As String
        ' v is the first selected row. With nothing selected there is nothing to erase.
        If Coorlist.SelectedItems.Count > 0 Then
            v = Coorlist.SelectedIndices(0)
        Else
            Exit Sub
        End If
        If Block_mode.CheckState = System.Windows.Forms.CheckState.Checked Then
            Cursor.Current = Cursors.WaitCursor
            ' Large lists take a faster route. Rows are removed from Tpontslist only, and Coorlist
            ' is then rebuilt from it in one AddRange inside BeginUpdate/EndUpdate. Removing
            ' ListView items one by one is avoided here. This route writes no undo entries.
            If Coorlist.Items.Count > 3000 Then
                percent = 0
                ew.ProgressBar.Value = percent
                ew.ProgressBar.Visible = True
                ' The removal pass fills up to 90 percent of the progress bar, and the rebuild
                ' takes the rest.
                stepfr = 90 / Coorlist.Items.Count
                cfr = 0
                For i = 0 To Coorlist.Items.Count - 1
                    If Coorlist.Items(i).Selected Then
                        percent = percent + stepfr
                        ew.ProgressBar.Value = percent
                        RemoveRowTDlist(cfr, Tpontslist)
                        ' cfr tracks the current index in the shrinking Tpontslist. With rows 1
                        ' and 2 selected out of 0..4, both removals happen at index 1, and cfr is
                        ' 2 when row 3 is reached.
                        cfr = cfr - 1
                    End If
                    cfr = cfr + 1
                Next i
                stepfr = (100 - percent) / Tpontslist.Count
                Coorlist.Items.Clear()
                Dim newitemword As ListViewItem
                Dim itemlistTobeInserted As New List(Of ListViewItem)

                ew.Refresh()

                For Each dadosTopoponto As TDpoints In Tpontslist
                    percent = percent + stepfr
                    ew.ProgressBar.Value = percent

                    FromTDPlisttoCoorlist(dadosTopoponto, newitemword)
                    itemlistTobeInserted.Add(newitemword)

                Next
                Me.Refresh()
                Coorlist.BeginUpdate()
                Coorlist.Items.AddRange(itemlistTobeInserted.ToArray)

                Coorlist.EndUpdate()
                Lines_show.Text = "1:" & Trim(Coorlist.Items.Count)

            Else

                i = 0
                percent = 0
                ew.ProgressBar.Value = percent
                ew.ProgressBar.Visible = True
                ' The smaller-list route removes selected rows in place and logs one undo record
                ' per row. The records are written straight into the random-access file tundo at
                ' record number tundoc, between addtundo(3) and addtundo(4) calls.
                stepfr = 100 / Coorlist.Items.Count
                addtundo(3, 0, "")

                FileClose(10)
                FileOpen(10, AppPath & "\tundo", OpenMode.Random, , , Len(MyUndoFld))
                Do While i <= Coorlist.Items.Count - 1
                    percent = percent + stepfr
                    ew.ProgressBar.Value = percent
                    If Coorlist.Items(i).Selected Then
                        Call MakeCoorlistLine(Coorlist.Items.Item(i), line)
                        Coorlist.Items.RemoveAt(i)
                        RemoveRowTDlist(i, Tpontslist)
                        ' Action 1 makes undofrac reinsert the saved line at linen. linen is the
                        ' index after earlier removals in this pass, so with rows 2 and 3 selected
                        ' both records hold 2.
                        MyUndoFld.Action = 1
                        MyUndoFld.linen = i
                        MyUndoFld.strng = line
                        tundoc = tundoc + 1
                        FilePut(10, MyUndoFld, tundoc)

                        ' i is stepped back after a removal because the next row has shifted into
                        ' slot i.
                        i = i - 1
                    End If
                    i = i + 1
                Loop

                FileClose(10)
                addtundo(4, 0, "")
            End If

            ' Restores the single blank row if everything was erased.
            If Coorlist.Items.Count = 0 Then
                Coorlist.Items.Add("")
                Call AddRowToTDlist(Coorlist.Items(0), Tpontslist)
            End If
            If v <= Coorlist.Items.Count - 1 Then
                Coorlist.Items(v).Selected = True
            Else
                Coorlist.Items(Coorlist.Items.Count - 1).Selected = True
            End If
            Cursor.Current = Cursors.Default
        Else

            ' Single-row mode logs an insert entry with the row's text, so undo puts the row back
            ' at index v.
            If v > -1 Then
                Call MakeCoorlistLine(Coorlist.Items(v), k)
            End If
            If v > -1 Then
                addtundo(1, v, k)
            End If
            Coorlist.Items.RemoveAt(v)
            RemoveRowTDlist(v, Tpontslist)
            If Coorlist.Items.Count = 0 Then
                Coorlist.Items.Add("")
                Call AddRowToTDlist(Coorlist.Items(0), Tpontslist)
            End If
        End If
        ' Clamps the selection to the new last row when the erased row was at the end.
        If v > Coorlist.Items.Count - 1 Then v = Coorlist.Items.Count - 1
        Coorlist.Items.Item(v).Selected = True
        If Coorlist.SelectedIndices(0) > -1 And Coorlist.SelectedIndices(0) < Coorlist.Items.Count Then
            Call CoorDealBuilder(Coorlist.Items.Item(v))
        End If
        Lines_show.Text = " " & (v + 1).ToString & ":" & Trim(Coorlist.Items.Count)
        percent = 0
        ProgressBarFinish()
        Exit Sub
' On error the cursor, progress bar and undo file 10 are reset so a later erase can reopen the
' file.
there_err:
        Cursor.Current = Cursors.Default
        percent = 0
        FileClose(10)
        ProgressBarFinish()
    End Sub

	Private Sub Exchange_Click()
		Dim tempt As String
		Dim yt, xt As String
		Dim line As String
		Dim vettt As System.Windows.Forms.ListViewItem ' Define Object
        Dim PrjParameters As GeneralParameters.Parameters
        generalParam.readparameters(PrjParameters)
        Dim response As Short
        response = MsgBox(convertstring("About to replace X with Y in coordinates", PrjParameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", PrjParameters.lang))
		' A result of 2 is MsgBoxResult.Cancel.
		If response = 2 Then Exit Sub
		Cursor.Current = Cursors.WaitCursor
        Dim i As Integer
        printstatus(convertstring("Exchanging X,Y...", PrjParameters.lang), -1)
        gSEEKCODE = True

        ' When sst is 0, sst and send are set to 41 and 51 and saved before the loop.
        If PrjParameters.sst = 0 Then
            PrjParameters.sst = 41
            PrjParameters.send = 51
            generalParam.writeparameters(PrjParameters)

        End If
        For i = 0 To Coorlist.Items.Count - 1
            ' coor_find is followed by reads of findn, findx, findY and findh for this row. Rows
            ' whose findx or findY equals -5000.555 are left unchanged.
            Call coor_find(Coorlist.Items(i))
            If (findx <> -5000.555) And (findY <> -5000.555) Then
                ' A findh of -5000 is passed on as an empty string. Any other value is formatted
                ' through makeC.
                If findh = -5000 Then
                    tempt = ""
                Else
                    tempt = makeC(findh)
                End If

                ' The row is rebuilt with Y in the X position and X in the Y position. The old
                ' line is logged as a replace entry so undo restores it.
                Call makepoint(findn, makeNum(findY), makeNum(findx), makeNum(tempt), vettt, gCOD)
                Call MakeCoorlistLine(Coorlist.Items(i), line)
                addtundo(0, i, line)
                Coorlist.Items(i) = vettt
                Call updateRowToTDlist(Coorlist.Items(i), Tpontslist, i)
                cil(LayersName("Topopointsnames")) = True
                ' Escape is polled on each row. Stopping here keeps the rows already swapped, and
                ' each of them has its own undo entry.
                If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                    gSEEKCODE = False
                    Cursor.Current = Cursors.Default
                    printstatus("", -1)
                    Exit Sub
                End If
            End If
        Next i
        ' Refreshes the detail view from the selected row once all rows are done.
        If Coorlist.SelectedIndices.Count > 0 Then Call CoorDealBuilder(Coorlist.Items(Coorlist.SelectedIndices(0)))
        gSEEKCODE = False
        printstatus("", -1)
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub find_button_Click()
        ' Opens the find form and sets its lookin field to "Topo".
        VB6.ShowForm(Findform_Renamed, 0, Me)

        Findform_Renamed.lookin.Text = "Topo"
    End Sub

    Private Sub Freeze_button_Click()
        Dim i As Integer
        Dim T As String
        Dim line As String
        ' Toggles the "<Fr.>" prefix on the row text. Leading spaces are stripped before the
        ' prefix is added, so "  P12" becomes "<Fr.>P12", and "<Fr.>P12" goes back to "P12".
        If Block_mode.CheckState <> System.Windows.Forms.CheckState.Checked Then
            i = Coorlist.SelectedIndices(0)
            T = Coorlist.Items(i).Text
            If Microsoft.VisualBasic.Left(T, 5) <> "<Fr.>" Then
                Do While Microsoft.VisualBasic.Left(T, 1) = " "
                    T = Microsoft.VisualBasic.Right(T, Len(T) - 1)
                Loop
                T = "<Fr.>" & T
            Else
                T = Microsoft.VisualBasic.Right(T, Len(T) - 5)
            End If
            ' The old line is logged as a replace entry before the text changes, so undo restores
            ' the previous prefix state.
            Call MakeCoorlistLine(Coorlist.Items(i), line)
            addtundo(0, i, line)
            Coorlist.Items.Item(i).Text = T
            cil(LayersName("Topopointsnames")) = True
            Call updateRowToTDlist(Coorlist.Items.Item(i), Tpontslist, i)
        Else
            ' Block mode toggles each selected row on its own, so mixed rows flip in opposite
            ' directions. The per-row entries sit between addtundo(3) and addtundo(4).
            addtundo(3, 0, "")
            For i = 0 To Coorlist.Items.Count - 1
                If Coorlist.Items(i).Selected Then
                    T = Coorlist.Items(i).Text
                    If Microsoft.VisualBasic.Left(T, 5) <> "<Fr.>" Then
                        Do While Microsoft.VisualBasic.Left(T, 1) = " "
                            T = Microsoft.VisualBasic.Right(T, Len(T) - 1)
                        Loop
                        T = "<Fr.>" & T
                    Else
                        T = Microsoft.VisualBasic.Right(T, Len(T) - 5)
                    End If
                    Call MakeCoorlistLine(Coorlist.Items(i), line)
                    addtundo(0, i, line)
                    Coorlist.Items.Item(i).Text = T
                    cil(LayersName("Topopointsnames")) = True
                    Call updateRowToTDlist(Coorlist.Items.Item(i), Tpontslist, i)
                End If
            Next
            addtundo(4, 0, "")
        End If
    End Sub


#End Region
End Class

' Applies keys typed in the coordinate editor boxes to the rows of Coorlist. CoordealKeyDown moves
' the selection on Up, Down and Enter and moves focus on Space and Tab. In block mode it also
' handles Backspace and Delete. CoordealKeyPress handles printable characters, again only in block
' mode. Both use the same batch loop: the editor box's current caret and selection are replayed on
' the matching column of every selected row through MakeEditableString or MakeInsertString. The
' row's earlier line is written as an undo record through file number 10, and the row is then
' passed to updateRowToTDlist with Tpontslist.
Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Says which editor box raised the key. X through Angle equal the SubItems index of the
    ''' matching Coorlist column (1 to 5), while Name edits the item's own Text.
    ''' </summary>
    Private Enum CooldealType
        Name = 0
        X = 1
        Y = 2
        Z = 3
        Code = 4
        Angle = 5
    End Enum

    ''' <summary>
    ''' Handles a key-down from one editor box. Navigation keys change the selected Coorlist row and
    ''' reload or clear the editor. Backspace and Delete in block mode edit the same column of every
    ''' selected row. Any exception closes file 10 and is otherwise swallowed.
    ''' </summary>
    Private Sub CoordealKeyDown(ByVal KeyCode As Short, ByVal coordealType As CooldealType, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Used both to size the random-access records of the undo file and as the record written
        ' for each edited row.
        Dim myundo As undofield
        Try
            ' Outside block mode, Backspace and Delete are left to the text box itself, so they
            ' change only the editor and not the list rows.
            If KeyCode = Keys.Back And Me.Block_mode.CheckState = 0 Then Exit Sub
            If KeyCode = Keys.Delete And Me.Block_mode.CheckState = 0 Then Exit Sub
            ' Focus moves Name, X, Y, Z, Code, Angle; Angle has no next box. Space and Tab are not
            ' in the key filter below, so the method exits right after moving focus.
            If KeyCode = Keys.Space Or KeyCode = Keys.Tab Then
                Select Case coordealType
                    Case CooldealType.Name
                        CoordealX.Focus()
                    Case CooldealType.X
                        CoordealY.Focus()
                    Case CooldealType.Y
                        CoordealZ.Focus()
                    Case CooldealType.Z
                        CoordealCode.Focus()
                    Case CooldealType.Code
                        CoordealAngle.Focus()
                End Select

            End If

            ' Every key not named in this list returns here, so only the listed codes reach the
            ' Select below, and of those only Up, Down, Back, Delete and Enter have a case.
            If KeyCode <> Keys.Back And KeyCode <> Keys.Enter And KeyCode <> Keys.Up _
               And KeyCode <> Keys.Down And KeyCode <> Keys.Delete And KeyCode <> Keys.Y _
               And KeyCode <> Keys.Y + 32 And KeyCode <> Keys.F And KeyCode <> Keys.F + 32 _
               And KeyCode <> Keys.A And KeyCode <> Keys.A + 32 And KeyCode <> Keys.N _
               And KeyCode <> Keys.N + 32 And KeyCode <> Keys.L And KeyCode <> Keys.Y + 32 _
               And KeyCode <> Keys.L + 32 And KeyCode <> Keys.A + 32 And KeyCode <> Keys.C + 32 _
               And KeyCode <> Keys.V And KeyCode <> Keys.V + 32 And KeyCode <> Keys.K _
               And KeyCode <> Keys.K + 32 _
               And KeyCode <> Keys.Z And KeyCode <> Keys.Z + 32 And KeyCode <> Keys.T _
               And KeyCode <> Keys.T + 32 Then Exit Sub

            Dim co As Short
            Dim i As Integer
            Select Case KeyCode
                Case Keys.Up
                    ' SelectedIndices(0) throws when no row is selected; the Catch below then ends
                    ' the call quietly.
                    co = Me.Coorlist.SelectedIndices(0)
                    If co > 0 Then
                        ' Suppressing the key press keeps the text box from also acting on the
                        ' arrow key.
                        e.SuppressKeyPress = True
                        Me.Coorlist.Items(co - 1).Selected = True
                        Me.Coorlist.FocusedItem = Me.Coorlist.Items(co - 1)
                        ' The editor boxes are refilled from the row that just became selected, so
                        ' further typing applies to it.
                        CoorDealBuilder(Coorlist.Items(co - 1))
                        ' The old row is cleared only after the new one is selected, so exactly
                        ' one selected row moves up by one.
                        Me.Coorlist.Items(co).Selected = False
                        Me.Coorlist.EnsureVisible(co - 1)
                    End If
                Case Keys.Down
                    co = Me.Coorlist.SelectedIndices(0)
                    ' On the last row Down does nothing, and the key is not suppressed.
                    If co < Me.Coorlist.Items.Count - 1 Then
                        e.SuppressKeyPress = True
                        Me.Coorlist.Items(co + 1).Selected = True
                        Me.Coorlist.FocusedItem = Me.Coorlist.Items(co + 1)
                        CoorDealBuilder(Coorlist.Items(co + 1))
                        Me.Coorlist.Items(co).Selected = False
                        Me.Coorlist.EnsureVisible(co + 1)
                    End If
                Case Keys.Back
                    ' Sets the cil entry for the index LayersName gives for "Topopointsnames"
                    ' before any rows change.
                    cil(LayersName("Topopointsnames")) = True
                    If Me.Block_mode.CheckState = 1 Then
                        Dim undoMod As Boolean
                        ' With more than 10000 rows, undo is skipped: no addtundo markers and no
                        ' records are written, though the undo file is still opened and closed.
                        If Me.Coorlist.Items.Count > 10000 Then
                            undoMod = True
                        End If
                        ' The addtundo calls with 3 before the loop and 4 after it bracket the
                        ' batch of per-row records written in between.
                        If Not undoMod Then addtundo(3, 0, "")
                        ' Closing file number 10 first keeps FileOpen from failing when the number
                        ' was left open.
                        FileClose(10)
                        ' Random mode with a record length of Len(myundo) lets FilePut address
                        ' each undo record by its number tundoc.
                        FileOpen(10, AppPath + "\tundo", OpenMode.Random, , , Len(myundo))
                        Dim tempname As String
                        For i = 0 To Me.Coorlist.Items.Count - 1
                            If Me.Coorlist.Items(i).Selected Then
                                ' Unlike the Delete case, rows whose name text is empty are left
                                ' untouched by Backspace.
                                If Not Me.Coorlist.Items(i).Text = "" Then
                                    ' tempname is handed to MakeCoorlistLine before the edit, and
                                    ' its contents become the undo string for this row.
                                    MakeCoorlistLine(Me.Coorlist.Items(i), tempname)

                                    ' The same SelectionStart and SelectionLength from the editor
                                    ' box are applied to every selected row, even when rows differ
                                    ' in length.
                                    If coordealType = CooldealType.Name Then
                                        Me.Coorlist.Items(i).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).Text,
                                                             CoordealName.SelectionStart, CoordealName.SelectionLength, _
                                                             Keys.Back)
                                    End If

                                    If coordealType = CooldealType.X Then
                                        Me.Coorlist.Items(i).SubItems.Item(1).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(1).Text,
                                                             CoordealX.SelectionStart, CoordealX.SelectionLength,
                                                             Keys.Back)
                                    End If

                                    If coordealType = CooldealType.Y Then
                                        Me.Coorlist.Items(i).SubItems.Item(2).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(2).Text,
                                                             CoordealY.SelectionStart, CoordealY.SelectionLength,
                                                             Keys.Back)
                                    End If

                                    If coordealType = CooldealType.Z Then
                                        Me.Coorlist.Items(i).SubItems.Item(3).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(3).Text,
                                                             CoordealZ.SelectionStart, CoordealZ.SelectionLength,
                                                             Keys.Back)
                                    End If

                                    If coordealType = CooldealType.Code Then
                                        Me.Coorlist.Items(i).SubItems.Item(4).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(4).Text,
                                                             CoordealCode.SelectionStart, CoordealCode.SelectionLength,
                                                             Keys.Back)
                                    End If

                                    If coordealType = CooldealType.Angle Then
                                        Me.Coorlist.Items(i).SubItems.Item(5).Text =
                                          MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(5).Text,
                                                             CoordealAngle.SelectionStart, CoordealAngle.SelectionLength,
                                                             Keys.Back)
                                    End If

                                    If Not undoMod Then
                                        myundo.Action = 0
                                        myundo.linen = i
                                        myundo.strng = tempname
                                        ' tundoc is raised before the write, so records follow on
                                        ' from the last number; with tundoc at 7 this row goes to
                                        ' record 8.
                                        tundoc = tundoc + 1
                                        FilePut(10, myundo, tundoc)
                                    End If

                                    ' Keeps Tpontslist in step with the edited row at the same
                                    ' index i.
                                    updateRowToTDlist(Me.Coorlist.Items(i), Tpontslist, i)

                                End If
                            End If
                        Next i
                        FileClose(10)
                        If Not undoMod Then addtundo(4, 0, "")
                    End If
                    ' Exit Sub ends the call here, so the edited rows keep their selection and the
                    ' editor is not reloaded.
                    Exit Sub


                ' Same batch as Backspace, except that rows with an empty name are edited too.
                Case Keys.Delete
                    cil(LayersName("Topopointsnames")) = True
                    If Me.Block_mode.CheckState = 1 Then
                        Dim undoMod As Boolean
                        If Me.Coorlist.Items.Count > 10000 Then
                            undoMod = True
                        End If
                        If Not undoMod Then addtundo(3, 0, "")
                        FileClose(10)
                        FileOpen(10, AppPath + "\tundo", OpenMode.Random, , , Len(myundo))
                        Dim tempname As String
                        For i = 0 To Me.Coorlist.Items.Count - 1
                            If Me.Coorlist.Items(i).Selected Then

                                MakeCoorlistLine(Me.Coorlist.Items(i), tempname)

                                If coordealType = CooldealType.Name Then
                                    Me.Coorlist.Items(i).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).Text, CoordealName.SelectionStart,
                                                         CoordealName.SelectionLength, Keys.Delete)
                                End If

                                If coordealType = CooldealType.X Then
                                    Me.Coorlist.Items(i).SubItems.Item(1).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(1).Text,
                                                         CoordealX.SelectionStart, CoordealX.SelectionLength,
                                                         Keys.Delete)
                                End If

                                If coordealType = CooldealType.Y Then
                                    Me.Coorlist.Items(i).SubItems.Item(2).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(2).Text,
                                                         CoordealY.SelectionStart, CoordealY.SelectionLength,
                                                         Keys.Delete)
                                End If

                                If coordealType = CooldealType.Z Then
                                    Me.Coorlist.Items(i).SubItems.Item(3).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(3).Text,
                                                         CoordealZ.SelectionStart, CoordealZ.SelectionLength,
                                                         Keys.Delete)
                                End If

                                If coordealType = CooldealType.Code Then
                                    Me.Coorlist.Items(i).SubItems.Item(4).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(4).Text,
                                                         CoordealCode.SelectionStart, CoordealCode.SelectionLength,
                                                         Keys.Delete)
                                End If

                                If coordealType = CooldealType.Angle Then
                                    Me.Coorlist.Items(i).SubItems.Item(5).Text =
                                      MakeEditableString(Me.Coorlist.Items(i).SubItems.Item(5).Text,
                                                         CoordealAngle.SelectionStart, CoordealAngle.SelectionLength,
                                                         Keys.Delete)
                                End If

                                If Not undoMod Then
                                    myundo.Action = 0
                                    myundo.linen = i
                                    myundo.strng = tempname
                                    tundoc = tundoc + 1
                                    FilePut(10, myundo, tundoc)
                                End If

                                updateRowToTDlist(Me.Coorlist.Items(i), Tpontslist, i)

                            End If
                        Next i

                        FileClose(10)
                        If Not undoMod Then addtundo(4, 0, "")
                    End If
                    Exit Sub

                Case Keys.Enter
                    ' Enter is suppressed so the text box does not act on it; the focused row, not
                    ' the selection, decides where to go.
                    e.SuppressKeyPress = True
                    cil(LayersName("Topopointsnames")) = True
                    Dim mI As Integer
                    ' FocusedItem is Nothing when no row has focus; the resulting exception is
                    ' caught below.
                    mI = Me.Coorlist.FocusedItem.Index
                    ' On the last row a new empty row is appended and registered with
                    ' AddRowToTDlist. Selection and focus move to it, the editor is cleared, and
                    ' the caret goes to the name box.
                    If Me.Coorlist.FocusedItem.Index = Me.Coorlist.Items.Count - 1 Then
                        Me.Coorlist.Items.Add("")
                        AddRowToTDlist(Me.Coorlist.Items(mI + 1), Tpontslist)
                        Me.Coorlist.Items(mI).Selected = False
                        Me.Coorlist.FocusedItem = Me.Coorlist.Items(Me.Coorlist.Items.Count - 1)
                        Me.Coorlist.Items(mI + 1).Selected = True
                        ClearCoorDeal()
                        CoordealName.Focus()
                    Else
                        If Me.Coorlist.FocusedItem.Index < Me.Coorlist.Items.Count - 1 Then
                            Me.Coorlist.Items(mI).Selected = False

                            ' A next row with a name is loaded into the editor through
                            ' CoorDealBuilder. An empty next row gets a cleared editor instead, so
                            ' no stale values remain.
                            If Not Me.Coorlist.Items(mI + 1).Text = "" Then
                                Me.Coorlist.Items(mI + 1).Selected = True
                                Me.Coorlist.EnsureVisible(mI + 1)
                                Me.Coorlist.FocusedItem = Me.Coorlist.Items(mI + 1)
                                CoorDealBuilder(Coorlist.Items(mI + 1))
                                CoordealName.Focus()

                            Else

                                Me.Coorlist.Items(mI + 1).Selected = True
                                Me.Coorlist.EnsureVisible(mI + 1)
                                Me.Coorlist.FocusedItem = Me.Coorlist.Items(mI + 1)
                                ClearCoorDeal()

                                CoordealName.Focus()

                            End If

                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Closes the undo file when an exception interrupts a batch, so file number 10 is not
            ' left open.
            FileClose(10)
        End Try

    End Sub

    ''' <summary>
    ''' Handles a typed character in block mode. The character is inserted at the editor's caret or
    ''' replaces its selection in the same column of every selected row, with the same undo
    ''' bracketing and per-row records as the key-down batch.
    ''' </summary>
    Private Sub CoordealKeyPress(ByVal KeyAscii As Short, ByVal coordealType As CooldealType)
        Dim myundo As undofield
        Select Case KeyAscii

            ' Accepts codes 32 to 126 and 160 to 250; every other code falls to the empty Case
            ' Else and is ignored.
            Case 32 To 126, 160 To 250
                cil(LayersName("Topopointsnames")) = True
                ' Outside block mode nothing here runs, so the text box handles the character
                ' alone.
                If Me.Block_mode.CheckState = 1 Then
                    Dim undoMod As Boolean
                    If Me.Coorlist.Items.Count > 10000 Then
                        undoMod = True
                    End If
                    If Not undoMod Then addtundo(3, 0, "")
                    FileClose(10)
                    FileOpen(10, AppPath + "\tundo", OpenMode.Random, , , Len(myundo))
                    Dim i As Integer
                    Dim tempi As String
                    Dim tempname As String
                    ' The key code becomes a one-character string for MakeInsertString.
                    tempi = Chr(KeyAscii)

                    For i = 0 To Me.Coorlist.Items.Count - 1
                        If Me.Coorlist.Items(i).Selected Then
                            MakeCoorlistLine(Me.Coorlist.Items(i), tempname)

                            ' As in the key-down batch, the column is chosen by the box that
                            ' raised the key, and the editor box's caret and selection are reused
                            ' for each row.
                            If coordealType = CooldealType.Name Then
                                Me.Coorlist.Items(i).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).Text, tempi,
                                                   CoordealName.SelectionStart, CoordealName.SelectionLength)
                            End If

                            If coordealType = CooldealType.X Then
                                Me.Coorlist.Items(i).SubItems.Item(1).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).SubItems.Item(1).Text, tempi,
                                                   CoordealX.SelectionStart, CoordealX.SelectionLength)
                            End If

                            If coordealType = CooldealType.Y Then
                                Me.Coorlist.Items(i).SubItems.Item(2).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).SubItems.Item(2).Text,
                                                   tempi, CoordealY.SelectionStart, CoordealY.SelectionLength)
                            End If

                            If coordealType = CooldealType.Z Then
                                Me.Coorlist.Items(i).SubItems.Item(3).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).SubItems.Item(3).Text,
                                                   tempi, CoordealZ.SelectionStart, CoordealZ.SelectionLength)
                            End If

                            If coordealType = CooldealType.Code Then
                                Me.Coorlist.Items(i).SubItems.Item(4).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).SubItems.Item(4).Text,
                                                   tempi, CoordealCode.SelectionStart, CoordealCode.SelectionLength)
                            End If

                            If coordealType = CooldealType.Angle Then
                                Me.Coorlist.Items(i).SubItems.Item(5).Text =
                                  MakeInsertString(Me.Coorlist.Items(i).SubItems.Item(5).Text,
                                                   tempi, CoordealAngle.SelectionStart, CoordealAngle.SelectionLength)
                            End If

                            If Not undoMod Then
                                myundo.Action = 0
                                myundo.linen = i
                                myundo.strng = tempname
                                tundoc = tundoc + 1
                                FilePut(10, myundo, tundoc)
                            End If

                            updateRowToTDlist(Me.Coorlist.Items(i), Tpontslist, i)

                        End If
                    Next
                    FileClose(10)
                    If Not undoMod Then addtundo(4, 0, "")
                End If

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Returns text with a Backspace or Delete applied at the given caret and selection. A
    ''' non-empty selection is removed whatever the key. Spaces are then stripped. Any exception
    ''' yields an empty string.
    ''' </summary>
    Private Function MakeEditableString(ByVal text As String, ByVal selectionStart As Short, _
                                        ByVal selectionLength As Short, ByVal KeyCode As Short) As String
        Try
            Dim newText As String
            If selectionLength > 0 Then
                ' Keeps the part before and after the selection; for "12345" with start 1 and
                ' length 2 this is "1" & "45" = "145".
                newText = Strings.Left(text, selectionStart) & Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
            Else
                Select Case KeyCode
                    Case Keys.Delete
                        ' With the caret at or past the end, Delete leaves the text unchanged.
                        ' Otherwise one character after the caret is dropped; for "12345" at 2
                        ' this is "12" & "45" = "1245".
                        If Len(text) - selectionStart <= 0 Then
                            newText = text
                        Else
                            newText = Strings.Left(text, selectionStart) &
                                      Strings.Right(text, Len(text) - selectionStart - 1 - selectionLength)
                        End If
                    Case Keys.Back
                        ' At position 0 Backspace changes nothing. Otherwise the character before
                        ' the caret is dropped; for "12345" at 2 this is "1" & "345" = "1345".
                        If selectionStart = 0 Then
                            newText = text
                        Else
                            newText = Strings.Left(text, selectionStart - 1) &
                                      Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
                        End If
                End Select
            End If

            ' Every space is removed, so row values never keep blanks from an edit.
            newText = newText.Replace(" ", "")

            MakeEditableString = newText

        Catch ex As Exception
            MakeEditableString = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns text with insertChar placed at the caret or in place of the selection. A result over
    ''' 11 characters is rejected in favour of the original text. Spaces are then stripped. Any
    ''' exception yields an empty string.
    ''' </summary>
    Private Function MakeInsertString(ByVal text As String, ByVal insertChar As String, _
                                      ByVal selectionStart As Short, ByVal selectionLength As Short) As String
        Dim newText As String
        Try

            If selectionStart = 0 And selectionLength = 0 Then
                newText = insertChar & text
            Else
                ' For "1234", "9", start 2 and length 1: "12" & "9" & Right by 4-2-1=1 gives
                ' "1294".
                newText = Strings.Left(text, selectionStart) & insertChar & _
                          Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
            End If

            ' The 11-character limit is checked before spaces are stripped. An 11-character value
            ' that gains one more character is therefore returned unchanged.
            If newText.Length > 11 Then
                newText = text
            End If

            ' Typing a space therefore adds nothing. "12" with a space inserted at 1 becomes "1 2"
            ' and then "12", though a selected range is still removed.
            newText = newText.Replace(" ", "")

            MakeInsertString = newText

        Catch ex As Exception
            MakeInsertString = String.Empty
        End Try
    End Function

End Class

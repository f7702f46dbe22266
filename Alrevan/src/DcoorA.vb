' A form for editing design points, shown as rows of name, X, Y, Z and code in the Coorlist
' ListView. Every insert, update or removal on Coorlist is mirrored by index into the Dpontslist
' collection through the MyTopo row methods, so that row i of one always matches entry i of the
' other. Rows are loaded from the project ".dco" file on Load, appended from converted text files
' by Loadfrom, and written out in several fixed layouts by Saveas. Edits write undo records,
' either through adddundo or by FilePut into the random-access "dundo" file, and action-3/action-4
' records bracket the records of one multi-row edit. undobutton_Click reads those records
' backwards and hands each one to undofrac. When the Block_mode box is checked, most edits apply
' to every selected row instead of only the focused one.
Option Explicit On

Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class DcoorA
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' While True, CoordealTextChanged returns at once, so text written into the Coordeal boxes is
	''' neither copied back into the focused row nor logged for undo.
	''' </summary>
	Public CoorDealNotChange As Boolean

    ''' <summary>
    ''' Replays one undo record. Action 0 rewrites row linen from strng, action 1 inserts a row
    ''' built from strng at linen (reversing a delete), and action 2 removes row linen (reversing an
    ''' insert). Each branch also updates Dpontslist at the same index, then reloads the Coordeal
    ''' boxes from the affected row. Any other action value does nothing.
    ''' </summary>
    Sub undofrac(ByVal Action As Short, ByVal linen As Short, ByVal strng As String)
        ' Six empty strings give the new item a text cell plus five subitems before makeListitems
        ' fills them from the stored line.
        Dim newitm(5) As String
        Dim selecteditem As Short

        ' Any runtime error jumps to the end and abandons this record without a message.
        On Error GoTo error1
        selecteditem = CShort(Coorlist.SelectedIndices(0))
        Select Case Action
            Case 0
                ' A record whose row index is past the end of the list is ignored rather than
                ' raising an error.
                If Coorlist.Items.Count - 1 >= linen Then
                    Coorlist.Items(linen).Selected = True
                    Coorlist.EnsureVisible(linen)
                    acad.makeListitems(RTrim(strng), Coorlist.Items.Item(linen))
                    TopographyGeometry.CoorDealBuilder(Coorlist.Items(linen))
                    MyTopo.updateRowToTDlist(Coorlist.Items(linen), Dpontslist, linen)
                    ' Every edit in this form sets this same cil entry, keyed by the
                    ' "Designpointsnames" layer name, to True.
                    cil(LayersName.Item("Designpointsnames")) = True
                End If
            Case 1
                Dim tempListItem As ListViewItem
                tempListItem = New ListViewItem(newitm)
                acad.makeListitems(RTrim(strng), tempListItem)
                ' Insert raises an error when linen is greater than the row count, which ends the
                ' replay at error1.
                Coorlist.Items.Insert(linen, tempListItem)
                MyTopo.InsertRowToTDlist(tempListItem, linen, Dpontslist)
                Coorlist.Items(linen).Selected = True
                Coorlist.EnsureVisible(linen)
                TopographyGeometry.CoorDealBuilder(Coorlist.Items(linen))
                cil(LayersName.Item("Designpointsnames")) = True
            Case 2
                If Coorlist.Items.Count - 1 >= linen Then
                    Coorlist.Items.RemoveAt(linen)
                    MyTopo.RemoveRowTDlist(linen, Dpontslist)
                    ' If the removed row was the last one, the selection moves to the new last
                    ' row. For example, removing row 4 of 5 leaves 4 rows, so linen becomes 3. An
                    ' emptied list gives -1, and the next line's error ends the replay.
                    If linen > Coorlist.Items.Count - 1 Then linen = CShort(Coorlist.Items.Count - 1)
                    Coorlist.Items(linen).Selected = True
                    Coorlist.EnsureVisible(linen)
                    TopographyGeometry.CoorDealBuilder(Coorlist.Items(linen))
                    cil(LayersName.Item("Designpointsnames")) = True
                End If
        End Select
error1:

    End Sub

	''' <summary>
	''' Unchecking block mode deselects every row. Hiding the list during the loop avoids repainting
	''' it once for each row.
	''' </summary>
	Private Sub Block_mode_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Block_mode.CheckStateChanged
		Dim i
		
		If Block_mode.CheckState = 0 Then
			Coorlist.Visible = False
			For i = 0 To Coorlist.Items.Count - 1
				Coorlist.Items.Item(i).Selected = False
			Next 
			Coorlist.Visible = True
		End If
	End Sub
	
	''' <summary>
	''' Opens the Anum dialog modally after setting its sender control's text to "Design".
	''' </summary>
	Private Sub Command2_Click()
		
		Dim tanum As New Anum
		
		tanum.sender.Text = "Design"
		tanum.ShowDialog()
	End Sub
	
	''' <summary>
	''' When the list gains focus and its last row has non-blank text, a blank row is appended to
	''' both lists, leaving an empty line at the bottom to type into. An empty list is left
	''' unchanged.
	''' </summary>
	Private Sub Coorlist_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Coorlist.Enter
		
		If Coorlist.Items.Count > 0 Then
			If Trim(Coorlist.Items.Item(Coorlist.Items.Count - 1).Text.ToString) <> "" Then
				Coorlist.Items.Add("")
				MyTopo.AddRowToTDlist(Coorlist.Items(Coorlist.Items.Count - 1), Dpontslist)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Swaps X and Y for every row after an OK/Cancel confirmation. coor_find loads the row into
	''' the shared findn, findx, findY and findh values, and the line is rebuilt with the Y text and
	''' the X text passed to makepointstr in the order north_str, dept_str. Holding Esc stops the
	''' pass, and rows already processed keep their swapped values.
	''' </summary>
	Private Sub Exchange_Click()
		
		Dim w As String
		Dim dept_str As String
		Dim north_str As String
        Dim nprnt As String
        Dim tt As Short

        Dim fv As New GeneralParameters.Parameters()
		
		GlobalParams.generalParam.readparameters(fv)
        ' MsgBox returns 2 when Cancel is pressed.
        tt = CShort(MsgBox(convertstring("About to replace X with Y in coordinates", fv.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", fv.lang)))
		
		If tt = 2 Then Exit Sub
		Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		
        Dim i As Integer
		Call somefunc.printstatus(convertstring("Exchanging X,Y...", fv.lang), -1)
		' gSEEKCODE stays True while the rows are processed. It is set back to False both when Esc
		' stops the loop and after the loop finishes.
		gSEEKCODE = True
		
        ' A code start column of 0 is replaced by the defaults 41 (start) and 51 (end), and these
        ' are saved back to the parameters.
        If fv.sst = 0 Then
            fv.sst = 41
            fv.send = 51
            GlobalParams.generalParam.writeparameters(fv)
        End If
        For i = 0 To Coorlist.Items.Count - 1
            Call coor_find(Coorlist.Items.Item(i))
            ' Rows for which coor_find left findx or findY at -5000.555 are skipped unchanged. A
            ' height of -5000.0 is written as an empty height field.
            If findx <> -5000.555 And findY <> -5000.555 Then
                dept_str = makeC(findx)
                north_str = makeC(findY)
                If findh = -5000.0# Then
                    w = ""
                Else
                    w = makeC(findh)
                End If
                makepointstr(findn, north_str, dept_str, w, nprnt, "", False)
                ' Places the code at a fixed column. The line is padded with fv.send spaces, gCOD
                ' is written starting at column fv.sst, and trailing blanks are trimmed. For
                ' example, a 30-character line with sst 41 is padded to 81 characters, a code "AB"
                ' fills columns 41-42, and RTrim leaves 42 characters.
                If gCOD <> "" Then
                    nprnt = nprnt & Space(fv.send)
                    Mid(nprnt, fv.sst, Len(gCOD)) = gCOD
                    nprnt = RTrim(nprnt)
                End If
                ' Outside topo block mode, makepointstandard also receives the NameY/NameX/NameRot
                ' and EleY/EleX/EleRot values as strings along with the line.
                If Not fv.Topo_Blocks_Mode Then
                    Dim nameYStr As String = CStr(NameY)
                    Dim nameXStr As String = CStr(NameX)
                    Dim nameRotStr As String = CStr(NameRot)
                    Dim eleYStr As String = CStr(EleY)
                    Dim eleXStr As String = CStr(EleX)
                    Dim eleRotStr As String = CStr(EleRot)
                    makepointstandard(nprnt, nameYStr, nameXStr, nameRotStr, eleYStr, eleXStr, eleRotStr)
                End If
                acad.makeListitems(nprnt, Coorlist.Items.Item(i))
                MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                cil(LayersName.Item("Designpointsnames")) = True
                ' A negative GetAsyncKeyState result means key code 27 (Esc) is held at that
                ' moment, so the user can stop the pass between two rows.
                If GetAsyncKeyState(27) < 0 Then
                    gSEEKCODE = False
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                    Call printstatus("", -1)
                    Exit Sub
                End If
            End If
        Next i
        gSEEKCODE = False
        Call printstatus("", -1)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Shows the find form modelessly, owned by this form, and sets its "lookin" control to
	''' "Design".
	''' </summary>
	Private Sub find_button_Click()
		
		VB6.ShowForm(Findform_Renamed, 0, Me)
		Findform_Renamed.Controls("lookin").Text = "Design"
	End Sub
	
    ''' <summary>
    ''' Selects every row. The list is hidden during the loop so that it repaints once instead of
    ''' once per row.
    ''' </summary>
    Private Sub Markallbutton_Click()

        Dim i As Integer

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Coorlist.Visible = False
        For i = 0 To Coorlist.Items.Count - 1
            Coorlist.Items.Item(i).Selected = True
        Next
        Coorlist.Visible = True
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Lays out the form: the Coordeal strip sits under the toolbar, Coorlist sits under the strip,
    ''' and FrameBox sits to the right of Coorlist. For example, with a 40-pixel toolbar and a
    ''' 30-pixel strip, Coorlist starts at y = 70 and FrameBox at y = 32. The late-bound Created
    ''' check skips layout before the form exists, and any exception is swallowed.
    ''' </summary>
    Private Sub DcoorA_Resize(ByVal sender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
        Try
            If sender.created Then
                Dim toolbarHeight As Integer = ToolbarDesign.Height
                Dim coordDealHeight As Integer = toolbarHeight + Me.Coordeal.Height
                Dim frameBoxTop As Integer = toolbarHeight - 8
                Coordeal.SetBounds(1, toolbarHeight, Me.ClientRectangle.Width - FrameBox.Width - 22, Me.Coordeal.Height)
                Coorlist.SetBounds(0, coordDealHeight, Me.ClientRectangle.Width - FrameBox.Width - 20, Me.ClientRectangle.Height - GlobalParams.captionPanelHeight - coordDealHeight)
                FrameBox.SetBounds(Me.Coorlist.Width + 10, frameBoxTop, FrameBox.Width, Me.ClientRectangle.Height - GlobalParams.captionPanelHeight - frameBoxTop)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the literal 1 together with the mode box, this form and its list to
    ''' acad.TcoorDcooroptions whenever the mode selection changes.
    ''' </summary>
    Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ModeBox.SelectedIndexChanged
        Call acad.TcoorDcooroptions(CShort(1), ModeBox, Me, Coorlist)
    End Sub

    ''' <summary>
    ''' Inserts each stored line from lclipboard(1) to lclipboard(lclipcount), starting at position
    ''' e. Each inserted row is then selected. All of the paste's undo records sit between an
    ''' action-3 record and an action-4 record, so a single undo removes the whole paste.
    ''' </summary>
    Sub paste_button_click()
        Dim i, e As Short
        Dim newitm(5) As String
        Dim groupOpened As Boolean = False

        Try
            ' The pasted lines come from the lclipboard array, not the system clipboard; the
            ' system clipboard is emptied here.
            My.Computer.Clipboard.Clear()
            Call adddundo(3, 0, "")
            ' groupOpened records that the action-3 record has been written, so the Catch block
            ' can still write the closing action-4 record and keep the undo group balanced.
            groupOpened = True
            ' With a single row the paste goes to position 0; otherwise it starts at the focused
            ' row.
            If Coorlist.Items.Count = 1 Then
                e = 0
            Else
                e = CShort(Coorlist.FocusedItem.Index)
            End If
            For i = 1 To lclipcount
                ' Logs an action-2 record for the currently selected index, which undofrac replays
                ' as a removal of that row.
                Call adddundo(2, Coorlist.SelectedIndices(0), lclipboard(i))
                Dim tempListItem As ListViewItem
                tempListItem = New ListViewItem(newitm)
                acad.makeListitems(lclipboard(i), tempListItem)
                Coorlist.Items.Insert(e, tempListItem)
                MyTopo.InsertRowToTDlist(tempListItem, e, Dpontslist)
                cil(LayersName.Item("Designpointsnames")) = True
                ' After the insert at e, the row that was at e has moved to e + 1. It is
                ' deselected, the new row is selected, and e advances so that the next line lands
                ' below it. For example, pasting 2 lines at e = 3 puts them at rows 3 and 4, and
                ' the old row 3 ends at row 5.
                Coorlist.Items.Item(e + 1).Selected = False
                Coorlist.Items.Item(e).Selected = True
                e = CShort(e + 1)
            Next i
            ' The counter reads " 1:" followed by the new row count.
            Lines_show.Text = " 1:" & Trim(CStr(Coorlist.Items.Count))
            Call adddundo(4, 0, "")
            groupOpened = False
        Catch ex As System.Exception
            If groupOpened Then Call adddundo(4, 0, "")
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppVerName)
        End Try
    End Sub


    ''' <summary>
    ''' Copies rows into lclipboard starting at index 1, each as " C" plus the row's line without
    ''' leading blanks. In block mode every selected row is copied; otherwise only the focused row
    ''' is.
    ''' </summary>
    Sub copy_button_click()
        On Error GoTo error2
        lclipcount = 0
        Array.Clear(lclipboard, 0, lclipboard.Length)
        Dim j As Short
        Dim line As String
        If Block_mode.CheckState = 1 Then
            For j = 0 To Coorlist.Items.Count() - 1
                If Coorlist.Items.Item(j).Selected = True Then
                    lclipcount = CShort(lclipcount + 1)
                    TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(j), line)
                    lclipboard(lclipcount) = " C" & LTrim(line)
                End If
            Next j
        Else
            lclipcount = CShort(lclipcount + 1)
            TopographyGeometry.MakeCoorlistLine(Coorlist.FocusedItem, line)
            lclipboard(lclipcount) = " C" & LTrim(line)
        End If

        Exit Sub
' Error 9 (subscript out of range) and error 91 grow lclipboard to lclipcount + 50 and rerun the
' failing statement. For example, an 11th line arriving when the upper bound is 10 grows the array
' to 60 and is then stored. Any other error ends the copy silently.
error2:
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve lclipboard(lclipcount + 50)
                Resume
        End Select
    End Sub
	
	
	''' <summary>
	''' After confirmation, empties both lists and adds back one blank row, so the list is never
	''' left without a row. The Coordeal boxes are cleared as well. No undo record is written.
	''' </summary>
	Private Sub clearall_button_Click()
		Dim tt
		Dim ffv As New GeneralParameters.Parameters()
		Dim cprompt As String
		
		GlobalParams.generalParam.readparameters(ffv)
		cprompt = convertstring("All coordinates will be erased!", ffv.lang)
		
		tt = MsgBox(cprompt, MsgBoxStyle.OkCancel, convertstring("Warning!", ffv.lang))
		
		If tt = 2 Then Exit Sub
		cil(LayersName.Item("Designpointsnames")) = True
		Coorlist.Items.Clear()
        Dpontslist.Clear()
        Coorlist.Items.Add("")
        MyTopo.AddRowToTDlist(Coorlist.Items(0), Dpontslist)
        Coorlist.Items.Item(0).Selected = True
        Call acad.ClearCoorDeal()
		Lines_show.Text = " 1:1"
	End Sub
	
	''' <summary>
	''' Forwards the list, the block-mode box and the literal 1 to TD_dH.
	''' </summary>
	Private Sub dH_Click()
		Call TD_dH(Coorlist, Block_mode, 1)
	End Sub
	
    ''' <summary>
    ''' Deletes rows in one of three ways. In block mode with more than 3000 rows, the selected
    ''' entries are removed from Dpontslist only, and Coorlist is then rebuilt from what remains,
    ''' with no undo records. In block mode with fewer rows, each row is removed in place and logged
    ''' as an action-1 record inside an action-3/action-4 group. Outside block mode, only the
    ''' selected row is removed, with one action-1 record.
    ''' </summary>
    Private Sub Erase_button_Click()
        Dim temp_line As String
        Dim deleteline As String
        Dim i As Integer
        Dim ldundo As undofield
        Dim selectedindex As Integer
        On Error GoTo error2

        cil(LayersName.Item("Designpointsnames")) = True
        ' If no row is selected this raises an error, and error2 only restores the cursor and the
        ' progress bar.
        selectedindex = Coorlist.SelectedIndices(0)
        If Block_mode.CheckState = 1 Then
            Dim percentadd As Single
            Dim block_opration_test As Integer
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            If Coorlist.Items.Count > 3000 Then
                percent = 0
                ew.ProgressBar.Value = CInt(percent)
                ew.ProgressBar.Visible = True
                ' The removal pass moves the bar by 90/Count for each selected row, and the
                ' rebuild then spreads the rest up to 100 over the remaining points. For example,
                ' with 4000 rows each selected row adds 0.0225.
                percentadd = CSng(90 / Coorlist.Items.Count)
                block_opration_test = 0
                For i = 0 To Coorlist.Items.Count - 1
                    If Coorlist.Items(i).Selected = True Then
                        percent = percent + percentadd
                        ew.ProgressBar.Value = CInt(percent)
                        ' block_opration_test tracks the Dpontslist index of row i. Each removal
                        ' shifts later entries down, so it is decremented here and incremented
                        ' below, a net change of zero. For rows 0 to 4 with rows 1 and 2 selected,
                        ' both removals happen at index 1, and row 3 is then reached at index 2.
                        MyTopo.RemoveRowTDlist(block_opration_test, Dpontslist)
                        block_opration_test = block_opration_test - 1
                    End If
                    block_opration_test = block_opration_test + 1
                Next
                percentadd = CSng(100 - percent) / Dpontslist.Count
                Coorlist.Items.Clear()
                Dim newList As New List(Of ListViewItem)
                ew.Refresh()
                ' Each remaining point is turned back into a ListViewItem. All items are then
                ' added in one AddRange inside BeginUpdate/EndUpdate, so the list repaints only
                ' once.
                For Each item As TDpoints In Dpontslist
                    percent = percent + percentadd
                    ew.ProgressBar.Value = CInt(percent)
                    Dim templItm As ListViewItem
                    Call MyTopo.FromTDPlisttoCoorlist(item, templItm)
                    newList.Add(templItm)
                Next
                Me.Refresh()
                Coorlist.BeginUpdate()
                Coorlist.Items.AddRange(newList.ToArray)
                Coorlist.EndUpdate()
                Lines_show.Text = "1:" & Trim(CStr(Coorlist.Items.Count))
            Else
                selectedindex = Coorlist.FocusedItem.Index
                i = 0
                percent = 0
                ew.ProgressBar.Value = CInt(percent)
                ew.ProgressBar.Visible = True
                percentadd = CSng(100 / Coorlist.Items.Count)
                Call adddundo(3, 0, "")
                ' File number 10 is closed in case it was left open, then "dundo" is opened as
                ' random access with the undofield record length. Each record goes to position
                ' tundoc, which is advanced before every put.
                FileClose(10)
                FileOpen(10, AppPath & "\dundo", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(ldundo))
                Do While i <= Coorlist.Items.Count - 1
                    percent = percent + percentadd
                    ew.ProgressBar.Value = CInt(percent)
                    If Coorlist.Items.Item(i).Selected Then
                        Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), temp_line)
                        ' After RemoveAt, i is decremented so the same index is checked again,
                        ' since it now holds the next row. Each record stores the index at the
                        ' time of removal, so replaying backwards restores the order. For example,
                        ' deleting B and C from A,B,C logs 1 twice, and undo reinserts C at 1 and
                        ' then B at 1, giving A,B,C.
                        Coorlist.Items.RemoveAt(i)
                        MyTopo.RemoveRowTDlist(i, Dpontslist)
                        ldundo.Action = 1
                        ldundo.linen = i
                        ldundo.strng = temp_line
                        tundoc = tundoc + 1
                        FilePut(10, ldundo, tundoc)
                        i = i - 1
                    End If
                    i = i + 1
                Loop
                FileClose(10)
                Call adddundo(4, 0, "")
            End If
            ' A list emptied by the delete gets one blank row back.
            If Coorlist.Items.Count = 0 Then
                Coorlist.Items.Add("")
                MyTopo.AddRowToTDlist(Coorlist.Items(0), Dpontslist)
            End If
            ' The selection returns to the old index if it still exists, and otherwise goes to the
            ' last row.
            If selectedindex <= Coorlist.Items.Count - 1 Then
                Coorlist.Items(selectedindex).Selected = True
            Else
                Coorlist.Items.Item(Coorlist.Items.Count - 1).Selected = True
            End If
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Else
            If selectedindex > -1 Then
                Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items(selectedindex), deleteline)
                temp_line = deleteline
            End If
            If selectedindex > -1 Then
                Call adddundo(1, selectedindex, temp_line)
            End If
            ' Both removedesignpoint and RemoveRowTDlist receive the same index, keeping the two
            ' lists aligned.
            Call removedesignpoint(selectedindex)
            MyTopo.RemoveRowTDlist(selectedindex, Dpontslist)
            If Coorlist.Items.Count = 0 Then
                Coorlist.Items.Add("")
                MyTopo.AddRowToTDlist(Coorlist.Items(0), Dpontslist)
            End If

        End If
        ' Clamps to the last row. For example, erasing row 4 of 5 leaves 4 rows, so the selection
        ' becomes row 3.
        If selectedindex >= Coorlist.Items.Count Then selectedindex = Coorlist.Items.Count - 1
        Coorlist.Items(selectedindex).Selected = True
        If Coorlist.FocusedItem.Index > -1 Then
            Call TopographyGeometry.CoorDealBuilder(Coorlist.Items(selectedindex))
        End If
        ' The counter shows the 1-based position and the row count, for example " 4:4".
        Lines_show.Text = " " & (selectedindex + 1).ToString & ":" & Trim(CStr(Coorlist.Items.Count))
        Coorlist.Refresh()
        percent = 0
        ProgressBarFinish()
        Exit Sub
error2:
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        percent = 0
        ProgressBarFinish()
    End Sub

    ''' <summary>
    ''' Applies fonts and column widths, then fills both lists from the project ".dco" file. Each
    ''' line is truncated to 52 characters and split on spaces, with runs of blanks collapsed.
    ''' Tokens 0 to 4 become the name, X, Y, Z and code columns.
    ''' </summary>
    Private Sub DcoorA_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim fline As String
        Dim i As Object
        ' If the ".dco" file is missing, error1 creates it empty and retries the open. Other
        ' errors skip the failing statement through Resume Next.
        On Error GoTo error1

        Dim par As New GeneralParameters.Parameters()
        GlobalParams.generalParam.readparameters(par)

        Dim parse As String()
        Dim dumpstr(5) As String
        Dim c As Short
        Dim K As Short
        Dim post_str As String
        Dim postx As String
        Dim posty As String
        Dim postz As String
        Dim postk As String
        Dim n As Object = 0
        ' If the selected index changes, SelectedIndexChanged fires, which calls
        ' acad.TcoorDcooroptions.
        ModeBox.SelectedIndex = 0

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' The point size is the form's font size plus DPI_Scale / 30. For example, 8.25 with a
        ' DPI_Scale of 120 gives 12.25, in bold.
        Dim finalFontCoorDeal As New Font(Coordeal.Font.FontFamily, Me.Font.Size + GlobalParams.DPI_Scale / 30, FontStyle.Bold, GraphicsUnit.Point, CType(1, Byte), True)
        ' Turning AutoSize off and back on around the image size change makes the toolbar measure
        ' itself again with the new scaling.
        ToolbarDesign.AutoSize = False
        ToolbarDesign.ImageScalingSize = GlobalParams.imageScalingSize
        ToolbarDesign.AutoSize = True
        Coordeal.Font = finalFontCoorDeal
        Coorlist.Font = finalFontCoorDeal
        CoordealName.Font = finalFontCoorDeal
        CoordealX.Font = finalFontCoorDeal
        CoordealY.Font = finalFontCoorDeal
        CoordealZ.Font = finalFontCoorDeal
        CoordealCode.Font = finalFontCoorDeal
        CoordealAngle.Font = finalFontCoorDeal
        ModeBox.Font = GlobalParams.fontModeBox
        ' The name, X, Y and Z columns take the width of the name box, and the code column and the
        ' sixth column take the width of the code box.
        Coorlist.Columns(0).Width = CoordealName.Width
        Coorlist.Columns(1).Width = CoordealName.Width
        Coorlist.Columns(2).Width = CoordealName.Width
        Coorlist.Columns(3).Width = CoordealName.Width
        Coorlist.Columns(4).Width = CoordealCode.Width
        Coorlist.Columns(5).Width = CoordealCode.Width
        FileOpen(1, project & ".dco", OpenMode.Input)
        i = Int(LOF(1) / 40)
        ' Toolbar item 29, counted by position in the toolbar, is enabled only when
        ' Design_Blocks_Mode is False.
        If par.Design_Blocks_Mode = False Then
            ToolbarDesign.Items.Item(29).Enabled = True
        Else
            ToolbarDesign.Items.Item(29).Enabled = False
        End If
        Dim tsTest As ToolStripOverride = New ToolStripOverride
        ToolbarDesign.Renderer = tsTest

        Do While Not EOF(1)
            fline = LineInput(1)
            If Len(fline) > 52 Then fline = Strings.Left(fline, 52)
            parse = Split(fline, " ")
            dumpstr = New String(5) {}
            c = 0
            ' Only lines containing at least one space are used, since a single token or an empty
            ' line splits into an array whose upper bound is 0. For example, "P1" alone is
            ' skipped.
            If UBound(parse) > 0 Then
                For K = 0 To UBound(parse)
                    If parse(K) <> "" Then
                        ' dumpstr has six slots (0 to 5). A seventh non-empty token raises error
                        ' 9, which Resume Next skips, so extra tokens are dropped.
                        dumpstr(c) = parse(K)
                        c = CShort(c + 1)
                    End If
                Next K
                post_str = dumpstr(0)
                postx = CStr(dumpstr(1))
                posty = CStr(dumpstr(2))
                postz = CStr(dumpstr(3))
                postk = CStr(dumpstr(4))
                Dim tempListItem As ListViewItem
                tempListItem = New ListViewItem(post_str)
                tempListItem.SubItems.Add(postx)
                tempListItem.SubItems.Add(posty)
                tempListItem.SubItems.Add(postz)
                tempListItem.SubItems.Add(postk)
                Coorlist.Items.Add(tempListItem)
                MyTopo.AddRowToTDlist(tempListItem, Dpontslist)
            End If
        Loop
        ' An empty or fully skipped file still leaves one blank row in both lists.
        If Coorlist.Items.Count = 0 Then
            Coorlist.Items.Add("")
            MyTopo.AddRowToTDlist(Coorlist.Items(0), Dpontslist)
        End If
        FileClose(1)
        ' The last row starts out selected.
        Coorlist.Items(Coorlist.Items.Count - 1).Selected = True
        Coorlist.Items(Coorlist.SelectedIndices(0)).Selected = True
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Exit Sub
' Error 53 (file not found): an empty ".dco" file is created, and Resume retries the open, which
' then reads nothing.
error1:
        Select Case Err.Number
            Case 53
                FileClose(1)
                FileOpen(1, project & ".dco", OpenMode.Output)
                FileClose(1)
                Resume
        End Select
        Resume Next


    End Sub

    ''' <summary>
    ''' Toggles the "&lt;Fr.&gt;" prefix on the name. Without the prefix, leading spaces are
    ''' stripped and the prefix is added; with it, the first five characters are removed. For
    ''' example, "  P12" becomes "&lt;Fr.&gt;P12", and "&lt;Fr.&gt;P12" becomes "P12". The old line
    ''' is logged as an action-0 record before the change.
    ''' </summary>
    Private Sub Freeze_button_Click()
        Dim newline As String
        Dim temp_line As String
        Dim i As Short

        If Block_mode.CheckState = 1 Then
            ' In block mode, every toggled row is logged inside one action-3/action-4 group, so
            ' one undo restores them all.
            Call adddundo(3, 0, "")
            For i = 0 To CShort(Coorlist.Items.Count - 1)
                If Coorlist.Items(i).Selected Then
                    newline = Coorlist.Items.Item(i).Text
                    If Strings.Left(newline, 5) <> "<Fr.>" Then
                        Do While Strings.Left(newline, 1) = " "
                            newline = Strings.Right(newline, Len(newline) - 1)
                        Loop
                        newline = "<Fr.>" & newline
                    Else
                        newline = Strings.Right(newline, Len(newline) - 5)
                    End If
                    TopographyGeometry.MakeCoorlistLine(Coorlist.Items(i), temp_line)
                    Call adddundo(0, i, temp_line)
                    Coorlist.Items.Item(i).Text = newline
                    MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                    cil(LayersName.Item("Designpointsnames")) = True
                End If
            Next i
            Call adddundo(4, 0, "")
        Else
            i = CShort(Coorlist.FocusedItem.Index)
            newline = Coorlist.Items.Item(i).Text
            If Strings.Left(newline, 5) <> "<Fr.>" Then
                Do While Strings.Left(newline, 1) = " "
                    newline = Strings.Right(newline, Len(newline) - 1)
                Loop
                newline = "<Fr.>" & newline
            Else
                newline = Strings.Right(newline, Len(newline) - 5)
            End If
            TopographyGeometry.MakeCoorlistLine(Coorlist.Items(i), temp_line)
            Call adddundo(0, i, temp_line)
            Coorlist.Items.Item(i).Text = newline
            cil(LayersName.Item("Designpointsnames")) = True
            MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
        End If
    End Sub

    ''' <summary>
    ''' Converts the chosen file into a temporary "tmp1" file under AppPath, according to the filter
    ''' index, and parses it into rows. The rows are appended to both lists. Every raw line of
    ''' "tmp1" is also appended to the project ".dco" file, and "tmp1" is deleted at the end.
    ''' </summary>
    Private Sub Loadfrom_button_Click()
        Dim temp_line As String
        Dim i As Object
        Dim delement As String
        Dim sdummy As New VB6.FixedLengthString(80)

        Dim post_str As String
        Dim postx As String
        Dim posty As String
        Dim postz As String
        Dim postk As String

        Dim parse As String()
        Dim dumpstr(5) As String
        Dim c As Short
        Dim K As Short

        On Error GoTo error1

        If IsNothing(lastFileName) = True Then lastFileName = ""

        OpenFileDialog1.Title = "Load from text file"
        OpenFileDialog1.Filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|Area\Job Files (*.Are,*.Job)|*.are;*.job|Med Files(*.Med)|*.med|Topcon700/HP48 Files (*.Rw5)|*.rw5|Topcon700(2)(*.xyz)|*.xyz;*.*"
        OpenFileDialog1.Filter = OpenFileDialog1.Filter & "|Leica data (*.gsi/*.gif/*.gre)|*.gsi;*.gif;*.gre|Sokkia CRD(*.crd)|*.crd"

        OpenFileDialog1.FileName = lastFileName

        Dim par As New GeneralParameters.Parameters()
        GlobalParams.generalParam.readparameters(par)
        delement = par.coordinates
openDialog:
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        lastFileName = OpenFileDialog1.FileName
        ' lastDirect keeps the path with the last GetDir(lastFileName) + 1 characters removed.
        lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        Dim mType As Short = CShort(OpenFileDialog1.FilterIndex)
        ' Filter 7 is the Leica entry in the filter string; it is decoded directly by
        ' Decode_LeicaGsi16_POS_OBS and never goes through "tmp1".
        If mType = 7 Then
            Decode_LeicaGsi16_POS_OBS(OpenFileDialog1.FileName)
            Exit Sub
        End If

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
200:
        dcoor.Refresh()
        ew.Refresh()
        ' Filter 3 (Area/Job) goes through convertgeotocivil1.
        If mType = 3 Then
            convertgeotocivil1(OpenFileDialog1.FileName, AppPath & "\tmp1")
        Else
            ' Any file ending in "med" is rewritten line by line through an 80-character fixed
            ' string. Characters 7-8 are blanked and copied to columns 40-41, and a space is then
            ' inserted after column 18, which moves those copied characters to 41-42. A Med filter
            ' choice with another extension falls through to the other branches.
            If Trim(UCase(Strings.Right(OpenFileDialog1.FileName, 3))) = Trim(UCase("med")) Then
                FileClose(2)
                FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input)
                FileClose(3)
                FileOpen(3, AppPath & "\tmp1", OpenMode.Output)
                Do Until EOF(2)
                    If EOF(2) Then Exit Do
                    sdummy.Value = LineInput(2)
                    temp_line = Mid(sdummy.Value, 7, 2)
                    Mid(sdummy.Value, 7, 2) = "  "
                    Mid(sdummy.Value, 40, 2) = temp_line
                    sdummy.Value = Strings.Left(sdummy.Value, 18) & " " & Mid(sdummy.Value, 19)
                    PrintLine(3, sdummy.Value)
                Loop
                FileClose(2)
                FileClose(3)
            Else
                ' Filter 5 uses ConvertRAWtoXY, 6 uses convert700 and 8 uses Med1. Any other
                ' filter copies the file to "tmp1" unchanged.
                If mType = 5 Then
                    ConvertRAWtoXY(OpenFileDialog1.FileName, AppPath & "\" & "tmp1")
                Else
                    If mType = 6 Then
                        convert700(OpenFileDialog1.FileName, AppPath & "\" & "tmp1")
                    Else
                        If mType = 8 Then
                            Med1(OpenFileDialog1.FileName, AppPath & "\tmp1")
                        Else
                            FileClose(2, 3, 1, 4)
                            FileCopy(OpenFileDialog1.FileName, AppPath & "\" & "tmp1")
                        End If
                    End If
                End If
            End If
        End If
        ' When DecimalComma is set, commas in "tmp1" are turned into periods before parsing.
        If DecimalComma Then ConvertFileCommatoPeriod(AppPath & "\" & "tmp1")
        Dim newItemList As New List(Of ListViewItem)
        FileClose(1)
        FileClose(2)
        FileOpen(1, AppPath & "\tmp1", OpenMode.Input)
        ' The project file is opened for Append, so loaded lines are added after the existing ones
        ' exactly as read, before any splitting.
        FileOpen(2, project & ".dco", OpenMode.Append)
        Do
            delement = LineInput(1)
            ' Files whose names end in "csv" are split on commas; all others are split on spaces.
            If LCase(Strings.Right(Trim(lastFileName), 3)) = "csv" Then
                parse = Split(delement, ",")
            Else
                parse = Split(delement, " ")
            End If

            dumpstr = New String(5) {}
            c = 0
            ' As in Load, only lines with more than one element are turned into rows. The line is
            ' still written to the project file below either way.
            If UBound(parse) > 0 Then
                For K = 0 To UBound(parse)
                    If parse(K) <> "" Then
                        dumpstr(c) = parse(K)
                        c = CShort(c + 1)
                    End If
                Next K
                post_str = dumpstr(0)
                postx = CStr(dumpstr(1))
                posty = CStr(dumpstr(2))
                postz = CStr(dumpstr(3))
                postk = CStr(dumpstr(4))
                Dim tempListItem As ListViewItem
                tempListItem = New ListViewItem(post_str)
                tempListItem.SubItems.Add(postx)
                tempListItem.SubItems.Add(posty)
                tempListItem.SubItems.Add(postz)
                tempListItem.SubItems.Add(postk)
                newItemList.Add(tempListItem)
                MyTopo.AddRowToTDlist(tempListItem, Dpontslist)
                i = i + 1
            End If
            i = i + 1
            cil(LayersName.Item("Designpointsnames")) = True
            PrintLine(2, delement)
        Loop Until EOF(1) = True
        FileClose(1)
        FileClose(2)
        Kill(AppPath & "\tmp1")
        Coorlist.BeginUpdate()
        Coorlist.Items.AddRange(newItemList.ToArray)
        newItemList = Nothing
        Coorlist.EndUpdate()        '*** End the update.
        ' Above 6000 rows, the dpn, dpe, dpc, Dpcr and Dmillim parameters are set to 0 and saved.
        If Coorlist.Items.Count > 6000 Then
            GlobalParams.generalParam.readparameters(par)
            par.dpn = 0
            par.dpe = 0
            par.dpc = 0
            par.Dpcr = 0
            par.Dmillim = 0
            GlobalParams.generalParam.writeparameters(par)
        End If
        If Coorlist.Items.Count = 0 Then
            Coorlist.Items.Add("")
            MyTopo.AddRowToTDlist(Coorlist.Items(0), Dpontslist)
            cil(LayersName.Item("Designpointsnames")) = True
        End If

        ' The first row is selected after a load.
        Coorlist.Items(0).Selected = True

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Exit Sub
error1:
        ' Rows parsed before the error are already in Dpontslist, so they are added to Coorlist
        ' too, keeping the two lists the same length.
        If newItemList IsNot Nothing Then
            Coorlist.Items.AddRange(newItemList.ToArray)
            newItemList = Nothing
        End If
        ' Error 53 shows "File not found", and any other error shows its text. Both reopen the
        ' file dialog.
        Select Case Err.Number
            Case 53
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                GlobalParams.generalParam.readparameters(par)
                MsgBox(convertstring("File not found", par.lang), MsgBoxStyle.Information, convertstring("Error message", par.lang))
                Resume openDialog
        End Select
        MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, convertstring("Error Message", par.lang))
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Resume openDialog
    End Sub

	''' <summary>
	''' Passes a line built from the current Coordeal boxes to acad.a14Locatebutton.
	''' </summary>
	Private Sub Locate_button_Click()
		
		Call acad.a14Locatebutton(acad.MakeCoorlistLineFromCoorDeal())
	End Sub
	
    ''' <summary>
    ''' Fills in Z for the focused row, or for every selected non-blank row in block mode. Surfaces
    ''' are tried in order: ObjptrRoad, ObjptrPlanes, ObjptrDesign, and then the multi-surface topo
    ''' height. A result of 0, or one that prints as "-99999.99", counts as no height. Each changed
    ''' row is logged as an action-0 record holding its old line.
    ''' </summary>
    Private Sub plush_Click()
        Dim lvItm As ListViewItem
        Dim forZGet As Single
        Dim zv1 As Single
        On Error GoTo error2

        Dim temp_line As String
        Dim lowestlevel As Single
        Dim fv As New GeneralParameters.Parameters()
        Dim prn As String
        Dim i As Short
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        GlobalParams.generalParam.readparameters(fv)
        prn = convertstring("Adding heights...", fv.lang)
        Call printstatus(prn, -1)
        If Block_mode.CheckState = 1 Then
            For i = 0 To CShort(Coorlist.Items.Count - 1)
                If Coorlist.Items(i).Selected Then
                    If Trim(Coorlist.Items.Item(i).Text) <> "" Then
                        ' In block mode the point comes from Dpontslist(i); the single-row path
                        ' below reads the ListView item with coor_find.
                        CoorFindFromList(Dpontslist(i))
                        forZGet = GetHeightDll3(ObjptrRoad, findx, findY, 0, 0, 10)
                        If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                            forZGet = GetHeightDll3(ObjptrPlanes, findx, findY, 0, 0, 10)
                            If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                                forZGet = GetHeightDll3(ObjptrDesign, findx, findY, 1, 0, 10)
                                If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                                    forZGet = GetTopoHeightMultiSurface(findx, findY)
                                    ' A design height d becomes d / 100 + lh. A topo height h is
                                    ' first turned into (h - lh) * 100, so the same step gives h
                                    ' back. For example, with lh = 100, a design value of 250
                                    ' becomes 102.5, while a topo height of 98.3 becomes -170 and
                                    ' then 98.3 again.
                                    forZGet = (forZGet - lh) * 100
                                End If
                                forZGet = forZGet / 100 + lh
                            End If
                        End If

                        ' If there is still no height, computelevel is used. A lowestlevel equal
                        ' to zv1 counts as none, and otherwise lowestlevel becomes the height.
                        If forZGet = -5000.0# Or forZGet = 0 Then
                            Call computelevel(findx, findY, zv1, lowestlevel, 0)
                            If lowestlevel = zv1 Then lowestlevel = -5000.0#
                            If lowestlevel <> -5000.0# Then
                                forZGet = lowestlevel
                            End If
                        End If

                        ' A new item is built from the name, X, Y and the new height, with an
                        ' empty last argument.
                        Call makepoint(findn, makeNum(findx), makeNum(findY), makeNum(forZGet), lvItm, "")
                        Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), temp_line)
                        Call adddundo(0, i, temp_line)
                        ' The row is replaced with the new item, and Dpontslist is updated at the
                        ' same index.
                        Coorlist.Items.Item(i) = lvItm
                        Coorlist.Items.Item(i).Selected = True
                        MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                    End If
                End If
            Next i
            cil(LayersName.Item("Designpointsnames")) = True
        Else
            i = CShort(Coorlist.FocusedItem.Index)
            If i > -1 Then
                lvItm = Coorlist.Items.Item(i)
                If Trim(lvItm.Text) <> "" Then
                    coor_find(lvItm)

                    forZGet = GetHeightDll3(ObjptrRoad, findx, findY, 0, 0, 10)
                    If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                        forZGet = GetHeightDll3(ObjptrPlanes, findx, findY, 0, 0, 10)
                        If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                            forZGet = GetHeightDll3(ObjptrDesign, findx, findY, 1, 0, 10)
                            If forZGet = 0 Or CStr(forZGet) = "-99999.99" Then
                                forZGet = GetTopoHeightMultiSurface(findx, findY)
                                forZGet = (forZGet - lh) * 100
                            End If
                            forZGet = forZGet / 100 + lh
                        End If
                    End If
                    If forZGet = -5000.0# Or forZGet = 0 Then
                        Call computelevel(findx, findY, zv1, lowestlevel, 0)
                        If lowestlevel = zv1 Then lowestlevel = -5000.0#
                        If lowestlevel <> -5000.0# Then
                            forZGet = lowestlevel
                        End If
                    End If

                    Call makepoint(findn, makeNum(findx), makeNum(findY), makeNum(forZGet), lvItm, "")
                    Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), temp_line)
                    Call adddundo(0, i, temp_line)
                    Coorlist.Items.Item(i) = lvItm
                    MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                    cil(LayersName.Item("Designpointsnames")) = True
                End If
            End If
        End If
        ' The Coordeal boxes are reloaded from the first selected row, if there is one.
        If Coorlist.SelectedIndices.Count > 0 Then Call TopographyGeometry.CoorDealBuilder(Coorlist.Items(Coorlist.SelectedIndices(0)))
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        prn = ""
        Call printstatus(prn, -1)
        Exit Sub
' Any error restores the cursor and status line and shows the error text. Rows changed before the
' error keep their new heights.
error2:
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Call printstatus("", -1)
        MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error message")
    End Sub

	Private Sub printbutton_Click()
		
	End Sub
	
	''' <summary>
	''' Writes the points to a file in the format chosen by filter index: 1 all files, 2 Reg, 3
	''' Area/Job, 4 Med, 5 Rw5, 6 Topcon700, 7 Reg for mapit, 8 to 10 Leica, 11 CRD. In block mode,
	''' after a confirmation, only selected rows are written. Row i of Coorlist is taken to match
	''' entry i of Dpontslist.
	''' </summary>
	Private Sub Saveas_button_Click()
		Dim prn_str1 As String
		Dim k As Short
		Dim create_file As Short
		Dim dummy As String
		Dim nprnt_str As String
		Dim prnline As String
		Dim DEV_DEPT As String
		Dim i As Integer
		
		Dim strline As New List(Of String)
		On Error GoTo error2
		Dim parrr As New GeneralParameters.Parameters()
		GlobalParams.generalParam.readparameters(parrr)
		If IsNothing(lastFileName) = True Then lastFileName = ""
		
		If Block_mode.CheckState = 1 Then
			If MsgBox(convertstring("Block mode is on,", parrr.lang) & vbLf & convertstring("Saving only block section", parrr.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", parrr.lang)) = 2 Then Exit Sub
		End If
100: 
		SaveFileDialog1.Title = convertstring("Save as text file", parrr.lang)
		SaveFileDialog1.Filter = "All Files (*.*)|*.*|Reg Files (*.Reg)|*.reg|Area,Job Files (*.Are,*.Job)|*.are;*.job|Med Files (*.med)|*.med|Topcon700/HP48 Files (*.Rw5)|*.rw5|Topcon700 (*.xyh)|*.xyh|Reg for mapit (*.Reg)|*.reg|Leica gsi format (*.*)|*.*|Leica gre format 16bit (*.*)|*.*|Leica gre format 8bit (*.*)|*.*|Sokkia CRD (*.crd)|*.crd;"
		SaveFileDialog1.FileName = lastFileName
		SaveFileDialog1.InitialDirectory = lastDirect
		
		' When ASCI is 1 the dialog opens on filter 3; otherwise it opens on filter 1.
		If parrr.ASCI = 1 Then
			SaveFileDialog1.FilterIndex = 3
		Else
			SaveFileDialog1.FilterIndex = 1
		End If
		'
		prnline = parrr.coordinates
		' A non-empty coordinates folder in the parameters replaces lastDirect as the starting
		' folder.
		If prnline <> "" Then
			SaveFileDialog1.InitialDirectory = prnline
		End If
		
		
		If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then
			Exit Sub
		End If
		lastFileName = SaveFileDialog1.FileName
		If lastFileName <> "" Then
			lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
		End If
		
		create_file = 1
		k = CShort(SaveFileDialog1.FilterIndex)
		DEV_DEPT = SaveFileDialog1.FileName
		' The Reg choice gets its name from cut_point applied to the chosen path, followed by
		' ".Reg".
		If k = 2 Then DEV_DEPT = cut_point(DEV_DEPT) & ".Reg"
		
		' Checks whether the file exists. If it does, the open succeeds and the overwrite question
		' follows, and Cancel goes back to the dialog at 100. If it does not, the open fails, and
		' error2 resumes at 901 because create_file is still 1.
		FileOpen(1, DEV_DEPT, OpenMode.Input)
		FileClose()
		If MsgBox(convertstring("File name already exist!, overwrite?", parrr.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", parrr.lang)) = 2 Then GoTo 100
901: 
		FileClose()
		' Clearing create_file stops later errors from being taken as a missing file.
		create_file = 0
		Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		Select Case k
			Case 2
				Call ConvertTxttoReg(DEV_DEPT)
			Case 3
				Call convertciviltogeo(CShort(LayersName.Item("Designpointsnames")), DEV_DEPT, Block_mode.CheckState)
			Case 4
				Call ConvertTOMED(DEV_DEPT)
			Case 5
				Call SaveASRw5(SaveFileDialog1.FileName)
			Case 6
				Call saveasTOPCON700(SaveFileDialog1.FileName, Coorlist, Dpontslist, Block_mode.CheckState)
			' The three Leica layouts number each written point from 1 with cnt, and
			' tcoor.MakeLeicaFormat builds the line from that number and the filter index. Points
			' whose findx stays -5000.555 are skipped and not counted.
			Case 8, 9, 10
				Dim cnt As Object = 0
				FileOpen(1, DEV_DEPT, OpenMode.Output)
				If Block_mode.CheckState = 1 Then
					For i = 0 To Dpontslist.Count - 1
						If Coorlist.Items.Item(i).Selected = True Then
							CoorFindFromList(Dpontslist(i))
							If findx <> -5000.555 Then
								cnt = cnt + 1
								prn_str1 = tcoor.MakeLeicaFormat(cnt, k)
								PrintLine(1, prn_str1)
							End If
						End If
					Next
				Else
					For i = 0 To Dpontslist.Count - 1
						CoorFindFromList(Dpontslist(i))
						If findx <> -5000.555 Then
							cnt = cnt + 1
							prn_str1 = tcoor.MakeLeicaFormat(cnt, k)
							PrintLine(1, prn_str1)
						End If
					Next
				End If
				FileClose()
			Case 11
				ConvertToCRD(SaveFileDialog1.FileName)
			' Reached by filters 1 and 7. Each valid point becomes a 50-character line that is
			' collected in strline and written in one call at the end.
			Case Else
				If Block_mode.CheckState = 1 Then
					For i = 0 To Dpontslist.Count - 1
						If Coorlist.Items.Item(i).Selected = True Then
							If k = 1 Or k = 2 Or k = 7 Then
								CoorFindFromList(Dpontslist(i))
								If findx <> -5000.555 Then
									' Layout for filter 7: the first six characters of the name go
									' in columns 4-9, and X, Y and Z are right-aligned in columns
									' 11-20, 21-30 and 31-40, with Z blank when findh is -5000.0.
									' The code starts at column 45.
									If k = 7 Then
										prn_str1 = Space(50)
										If Len(findn) > 0 Then Mid(prn_str1, 4, 6) = Strings.Left(findn, 6)
										dummy = makestring(CDbl(findx), False)
										' A value longer than ten characters makes Space fail on a
										' negative count, which ends the save through error2 with
										' a message.
										dummy = Space(10 - Len(dummy)) & dummy
										Mid(prn_str1, 11, 10) = dummy
										dummy = makestring(CDbl(findY), False)
										dummy = Space(10 - Len(dummy)) & dummy
										Mid(prn_str1, 21, 10) = dummy
										If findh <> -5000.0# Then
											dummy = makestring(CDbl(findh), False)
										Else
											dummy = ""
										End If
										nprnt_str = Space(10)
										nprnt_str = RSet(dummy, Len(nprnt_str))
										Mid(prn_str1, 31, 10) = nprnt_str
										If gCOD <> "" Then Mid(prn_str1, 45, 5) = Trim(gCOD)
									Else
										' Layout for filter 1: the name is right-aligned in
										' columns 1-6, and X, Y and Z go in columns 11-40 as
										' above.
										prn_str1 = Space(50)
										If Len(findn) > 0 Then
											dummy = Strings.Left(findn, 6)
											If Len(findn) < 6 Then dummy = Space(6 - Len(dummy)) & dummy
											Mid(prn_str1, 1, 6) = dummy
										End If
										dummy = makestring(CDbl(findx), False)
										dummy = Space(10 - Len(dummy)) & dummy
										Mid(prn_str1, 11, 10) = dummy
										dummy = makestring(CDbl(findY), False)
										dummy = Space(10 - Len(dummy)) & dummy
										Mid(prn_str1, 21, 10) = dummy
										If findh <> -5000.0# Then
											dummy = makestring(CDbl(findh), False)
										Else
											dummy = ""
										End If
										dummy = Space(10 - Len(dummy)) & dummy
										Mid(prn_str1, 31, 10) = dummy
										' The shared gCOD itself is cut to two characters. It is
										' then written so that it ends at column 2, over the first
										' name columns. For example, name "12" with code "AB"
										' gives "AB  12".
										If Len(gCOD) >= 2 Then gCOD = Strings.Left(gCOD, 2)
										If gCOD <> "" Then Mid(prn_str1, 3 - Len(gCOD), Len(gCOD)) = Trim(gCOD)
									End If
									strline.Add(prn_str1)
								End If
							Else
								strline.Add(prn_str1)
							End If
						End If
					Next
				Else
					For i = 0 To Dpontslist.Count - 1
						If k = 1 Or k = 2 Or k = 7 Then
							CoorFindFromList(Dpontslist(i))
							If findx <> -5000.555 Then
								
								If k = 7 Then
									prn_str1 = Space(50)
									If Len(findn) > 0 Then Mid(prn_str1, 4, 6) = Strings.Left(findn, 6)
									dummy = makestring(CDbl(findx), False)
									dummy = Space(10 - Len(dummy)) & dummy
									Mid(prn_str1, 11, 10) = dummy
									dummy = makestring(CDbl(findY), False)
									dummy = Space(10 - Len(dummy)) & dummy
									Mid(prn_str1, 21, 10) = dummy
									If findh <> -5000.0# Then
										dummy = makestring(CDbl(findh), False)
									Else
										dummy = ""
									End If
									nprnt_str = Space(10)
									nprnt_str = RSet(dummy, Len(nprnt_str))
									Mid(prn_str1, 31, 10) = nprnt_str
									If gCOD <> "" Then Mid(prn_str1, 45, 5) = Trim(gCOD)
								Else
									prn_str1 = Space(50)
									If Len(findn) > 0 Then
										dummy = Strings.Left(findn, 6)
										If Len(findn) < 6 Then dummy = Space(6 - Len(dummy)) & dummy
										Mid(prn_str1, 1, 6) = dummy
									End If
									dummy = makestring(CDbl(findx), False)
									dummy = Space(10 - Len(dummy)) & dummy
									Mid(prn_str1, 11, 10) = dummy
									dummy = makestring(CDbl(findY), False)
									dummy = Space(10 - Len(dummy)) & dummy
									Mid(prn_str1, 21, 10) = dummy
									If findh <> -5000.0# Then
										dummy = makestring(CDbl(findh), False)
									Else
										dummy = ""
									End If
									dummy = Space(10 - Len(dummy)) & dummy
									Mid(prn_str1, 31, 10) = dummy
									If Len(gCOD) >= 2 Then gCOD = Strings.Left(gCOD, 2)
									If gCOD <> "" Then Mid(prn_str1, 3 - Len(gCOD), Len(gCOD)) = Trim(gCOD)
								End If
								strline.Add(prn_str1)
							End If
						Else
							strline.Add(prn_str1)
						End If
					Next
				End If
				' WriteAllLines replaces any existing file contents.
				File.WriteAllLines(DEV_DEPT, strline.ToArray)
		End Select
		
		GoTo 500
error2: 
		' After 901, create_file is 0, so any later error other than 32755 closes the file, shows
		' its message and ends the save at 500.
		If create_file = 1 Then Resume 901
		' Error 32755 skips to 500 without a message. Any other later error closes all open files
		' and shows its description.
		If Err.Number = 32755 Then Resume 500
		FileClose()
		MsgBox(Err.Description, MsgBoxStyle.Critical, convertstring("Warning!", parrr.lang))
500: 
		Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		Exit Sub
	End Sub
	
    ''' <summary>
    ''' Sorts every point by name after confirmation, using a bubble sort on Dpontslist with
    ''' adjacent swaps. Coorlist is then rebuilt from the sorted entries with five columns. The sort
    ''' costs n(n-1)/2 comparisons, about 50 million for 10000 points. No undo record is written.
    ''' </summary>
    Private Sub Sortbutton_Click()
        Dim conf As Double
        Dim fr As Single
        Dim par As New GeneralParameters.Parameters()
        GlobalParams.generalParam.readparameters(par)
        conf = MsgBox(convertstring("All coordinates will be sorted!", par.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", par.lang))
        If conf = 2 Then Exit Sub

        Dim prn As String = convertstring("Sorting...", par.lang)
        Call printstatus(prn, -1)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' The progress bar is shown only above 2000 points. Each outer pass adds 99/Count to it.
        If Dpontslist.Count > 2000 Then ew.ProgressBar.Visible = True
        fr = CSng(99 / Dpontslist.Count)
        percent = 0
        Application.DoEvents()
        ' The loop counters are Doubles and are converted with CInt for each index.
        For i As Double = 0 To Dpontslist.Count - 1
            ew.ProgressBar.Value = CInt(percent)
            percent = percent + fr
            For n As Double = 0 To Dpontslist.Count - i - 2
                If Dpontslist(CInt(n)).name > Dpontslist(CInt(n + 1)).name Then
                    Call SWAP(Dpontslist(CInt(n)), Dpontslist(CInt(n + 1)))
                End If
            Next
        Next
        Coorlist.Items.Clear()
        Dim newList As New List(Of ListViewItem)
        For i As Double = 0 To Dpontslist.Count - 1
            Dim lvItm As New ListViewItem(Dpontslist(CInt(i)).name)
            lvItm.SubItems.Add(Dpontslist(CInt(i)).x)
            lvItm.SubItems.Add(Dpontslist(CInt(i)).y)
            lvItm.SubItems.Add(Dpontslist(CInt(i)).z)
            lvItm.SubItems.Add(Dpontslist(CInt(i)).code)
            newList.Add(lvItm)
        Next
        Coorlist.BeginUpdate()
        Coorlist.Items.AddRange(newList.ToArray)
        Coorlist.EndUpdate()
        ew.ProgressBar.Value = 0
        ProgressBarFinish()
        Call printstatus("", -1)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
	
    ''' <summary>
    ''' In block mode, asks for confirmation and returns on Cancel. Otherwise it only clears
    ''' Sender1.
    ''' </summary>
    Private Sub SSCommand1_Click()


        Dim conf As Object
        Dim fv As New GeneralParameters.Parameters()
        GlobalParams.generalParam.readparameters(fv)
        If Block_mode.CheckState = 1 Then
            conf = MsgBox(convertstring("Block mode is on,", fv.lang) & vbLf & convertstring("Sending only block section", fv.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", fv.lang))
            If conf = 2 Then Exit Sub
        End If
        Sender1 = ""
    End Sub
	

	''' <summary>
	''' Inserts a blank row at the focused position in both lists. It logs an action-2 record so
	''' that undo removes the row again.
	''' </summary>
	Public Sub insert_button_click()
		Dim jk As Object
		
		jk = Coorlist.FocusedItem.Index
		Coorlist.Items.Insert(CInt(jk), "")
        MyTopo.InsertRowToTDlist(Coorlist.Items.Item(CInt(jk)), CInt(jk), Dpontslist)
        Call adddundo(2, CInt(jk), "")
        cil(LayersName.Item("Designpointsnames")) = True
	End Sub
	
	''' <summary>
	''' Pops one record, at position dundoc, from the "dundo" file and replays it. If the record is
	''' an action-4 group end, earlier records keep being read and replayed until an action-3 record
	''' or position 0 is reached. For example, records 3,1,1,4 at positions 5-8 with dundoc = 8
	''' replay positions 7, 6 and 5, where the action-3 record matches no case in undofrac. dundoc
	''' is then left at 4.
	''' </summary>
	Private Sub undobutton_Click()
		Dim ldundo As undofield
		Dim Action As Short
		Dim linen As Short
		Dim strng As String
		
		On Error GoTo error1
		If dundoc > 0 Then
			cil(LayersName.Item("Designpointsnames")) = True
			FileClose(11)
			FileOpen(11, AppPath & "\dundo", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(ldundo))
			FileGet(11, ldundo, dundoc)
			Action = ldundo.Action
			linen = CShort(ldundo.linen)
			strng = CStr(ldundo.strng)
			dundoc = dundoc - 1
			' All selection is cleared before any record is replayed.
			Coorlist.SelectedItems.Clear()
			If Action <> 4 Then
				Call undofrac(Action, linen, strng)
			Else
				Do While Action <> 3 And dundoc > 0
					FileGet(11, ldundo, dundoc)
					Action = ldundo.Action
					linen = CShort(ldundo.linen)
					strng = CStr(ldundo.strng)
					dundoc = dundoc - 1
					Call undofrac(Action, linen, strng)
				Loop 
				Coorlist.Items(Coorlist.SelectedIndices(0)).Selected = True
			End If
			FileClose(11)
		End If
        Exit Sub
error1:
	End Sub
	
	''' <summary>
	''' Runs only in topo block mode. When tcoor's list holds more than 10000 rows, the user must
	''' confirm first. The scan itself uses this form's Coorlist.
	''' </summary>
	Private Sub UpdateBlocksRotation()
		' This sub is to be executed when buittounupdate is clicked.  Scans the drawing for
		' Design points and updates the rotation angle in the coordinate Listview
		Dim Parameters As New GeneralParameters.Parameters()
		GlobalParams.generalParam.readparameters(Parameters)
		If Parameters.Topo_Blocks_Mode = True Then
			If tcoor.Coorlist.Items.Count > 10000 Then
				Dim Question As Short = CShort(MsgBox(convertstring("According to the current size of project,", Parameters.lang) & vbLf & convertstring("Updating the block's rotation will need a lot of system's resources", Parameters.lang) & vbLf & convertstring("and therefore might take a long time.", Parameters.lang) & vbLf & convertstring("Press 'OK' to continue or 'Cancel' to abort.", Parameters.lang), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, AppVerName))
				If Question = MsgBoxResult.Ok Then
					Call ScanBlocksInDrawing(Coorlist, BLOCKS_SCAN.FOR_DEIGN_UPDATE)
				End If
			Else
				Call ScanBlocksInDrawing(Coorlist, BLOCKS_SCAN.FOR_DEIGN_UPDATE)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Keyboard shortcuts for the list. Up and Down reload the Coordeal boxes from the row the
	''' focus is about to move to. Letter and function keys act only with Ctrl. Enter moves to the
	''' next row, or appends a blank row when on the last one. Any error is silently ignored.
	''' </summary>
	Private Sub Coorlist_KeyDown(ByVal sender As Object, ByVal EventArgs As System.Windows.Forms.KeyEventArgs) Handles Coorlist.KeyDown
		On Error GoTo error1
		Select Case EventArgs.KeyCode
			Case Keys.Down
				If Coorlist.FocusedItem.Index < Coorlist.Items.Count - 1 Then
					TopographyGeometry.CoorDealBuilder(Coorlist.Items(Coorlist.FocusedItem.Index + 1))
				End If
			Case Keys.Z, Keys.F11
				If EventArgs.Control Then undobutton_Click()
			Case Keys.Up
				If Coorlist.FocusedItem.Index > 0 Then
					TopographyGeometry.CoorDealBuilder(Coorlist.Items(Coorlist.FocusedItem.Index - 1))
				End If
			Case Keys.Y, Keys.F10
				If EventArgs.Control Then Erase_button_Click()
			Case Keys.F, Keys.NumPad6
				If EventArgs.Control Then Freeze_button_Click()
			Case Keys.A, Keys.NumPad1
				If EventArgs.Control Then Markallbutton_Click()
			Case Keys.N, Keys.Decimal
				If EventArgs.Control Then insert_button_click()
			Case Keys.L, Keys.Separator
				If EventArgs.Control Then Locate_button_Click()
			Case Keys.C, Keys.NumPad3
				If EventArgs.Control Then copy_button_click()
			Case Keys.V, Keys.F7
				If EventArgs.Control Then paste_button_click()
			' Ctrl+K or Ctrl+Add toggles block mode. Turning it off deselects every row through
			' Block_mode_CheckStateChanged.
			Case Keys.K, Keys.Add
				If EventArgs.Control Then
					If Block_mode.CheckState = 1 Then
						Block_mode.CheckState = 0
					Else
						Block_mode.CheckState = 1
					End If
				End If
			' Ctrl+T or Ctrl+F5 calls delete_all, then shows Config modelessly with the first 50
			' characters of its "fromc" control selected.
			Case Keys.T, Keys.F5
				If EventArgs.Control Then
					delete_all()
					VB6.ShowForm(Config, 0, Me)
					CObj(Config.Controls("fromc")).SelectionStart = 0
					CObj(Config.Controls("fromc")).SelectionLength = 50
				End If
			Case Keys.Enter
				Dim lastSel As Short
				lastSel = CShort(Coorlist.SelectedIndices(0))
				If lastSel = Coorlist.Items.Count - 1 Then
					Coorlist.Items.Add("")
					' On the last row, a blank entry is added to Dpontslist through
					' AddItemtoTDlist with five empty fields, and the focus moves to the new row.
					MyTopo.AddItemtoTDlist("", "", "", "", "", Dpontslist)
					cil(LayersName.Item("Designpointsnames")) = True
					Coorlist.Items.Item(lastSel).Selected = False
					Coorlist.Items.Item(Coorlist.Items.Count - 1).Selected = True
					Coorlist.FocusedItem = Coorlist.Items.Item(Coorlist.Items.Count - 1)
					
					Coorlist.EnsureVisible(Coorlist.Items.Count - 1)
					TopographyGeometry.CoorDealBuilder(Coorlist.Items.Item(Coorlist.Items.Count - 1))
				Else
					If lastSel < Coorlist.Items.Count - 1 Then
						Coorlist.Items.Item(lastSel).Selected = False
						Coorlist.Items.Item(lastSel + 1).Selected = True
						Coorlist.FocusedItem = Coorlist.Items.Item(lastSel + 1)
						TopographyGeometry.CoorDealBuilder(Coorlist.Items.Item(lastSel + 1))
					End If
				End If
		End Select
error1:
	End Sub
	
	Private Sub Coorlist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coorlist.Click
		' Str puts a leading space before a positive number, so the third of 10 rows shows "
		' 3:10".
		Lines_show.Text = Str(Coorlist.FocusedItem.Index + 1) & ":" & Trim(CStr(Coorlist.Items.Count))
	End Sub
	
	Private Sub ToolbarDesign_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolbarDesign.ItemClicked
		' Errors raised inside a called handler that has no error trap of its own come back here
		' and are skipped.
		On Error Resume Next
		Select Case e.ClickedItem.Name
			Case "Clearall"
				Call clearall_button_Click()
			Case "Insert"
				Call insert_button_click()
			Case "Freeze"
				Call Freeze_button_Click()
			Case "Saveas"
				Call Saveas_button_Click()
			Case "Erasee"
				Call Erase_button_Click()
			Case "Markall"
				Call Markallbutton_Click()
			Case "Locate"
				Call Locate_button_Click()
			Case "Loadfrom"
				Call Loadfrom_button_Click()
			Case "Copy"
				Call copy_button_click()
			Case "Status"
				' Sets Menu_Options_Selected to 400 before showing the Options dialog modally, and
				' disposes the dialog when it closes.
				Menu_Options_Selected = 400
				frmOptions = New Options()
				frmOptions.ShowDialog()
				frmOptions.Dispose()
			Case "Plush"
				Call plush_Click()
			Case "Print"
				Call printbutton_Click()
			Case "Paste"
				Call paste_button_click()
			Case "Sort"
				Call Sortbutton_Click()
			Case "Distomat"
				Call SSCommand1_Click()
			Case "Undo"
				Call undobutton_Click()
			Case "Find"
				Call find_button_Click()
			Case "Autonumbers"
				Call Command2_Click()
			Case "Exchange"
				Call Exchange_Click()
			Case "dH"
				Call dH_Click()
			Case "Update" 'The "Update" toolbar..
				Call UpdateBlocksRotation()
			Case "Filtertext"
				Call Filter_Text_Standard_Mode(SurfacesType.Design)
		End Select
	End Sub
	
	Private Sub Coorlist_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Coorlist.MouseClick
		
		Try
			If Coorlist.FocusedItem.Index <> -1 Then
				TopographyGeometry.CoorDealBuilder(Coorlist.FocusedItem)
			End If
		Catch ex As System.Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Unselected cells use the default drawing. Selected cells get a gray fill with black text, 2
	''' pixels down and 3 - DPI_Scale/24 pixels across. For example, a DPI_Scale of 48 gives an
	''' offset of 1. Drawing errors are swallowed.
	''' </summary>
	Private Sub Coorlist_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles Coorlist.DrawSubItem
		Try
			If Not e.Item.Selected Then
				e.DrawDefault = True
			Else
				e.Graphics.FillRectangle(Brushes.Gray, e.Bounds)
				Dim Font As System.Drawing.Font = Coorlist.Font
				Dim _textSpace As Short = 2
				Dim _textWidth As Short = CShort(3 - (GlobalParams.DPI_Scale / 24))
				System.Windows.Forms.TextRenderer.DrawText(e.Graphics, e.SubItem.Text, Font, New System.Drawing.Point(e.Bounds.Left + _textWidth, e.Bounds.Top + _textSpace), Color.Black)
			End If
		Catch ex As System.Exception
		End Try
	End Sub
	
	Private Sub Coorlist_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Coorlist.MouseEnter
		' Owner drawing starts only once the mouse first enters the list; until then the default
		' look is used.
		Coorlist.OwnerDraw = True
	End Sub
	
	''' <summary>
	''' Each of the six Coordeal boxes sends its text changes to CoordealTextChanged, tagged with
	''' the field it edits.
	''' </summary>
	Private Sub CoordealName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealName.TextChanged
		Call CoordealTextChanged(CooldealType.Name)
	End Sub
	
	Private Sub CoordealX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealX.TextChanged
		Call CoordealTextChanged(CooldealType.X)
	End Sub
	
	Private Sub CoordealY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealY.TextChanged
		Call CoordealTextChanged(CooldealType.Y)
	End Sub
	
	Private Sub CoordealZ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealZ.TextChanged
		Call CoordealTextChanged(CooldealType.Z)
	End Sub
	
	Private Sub CoordealCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealCode.TextChanged
		Call CoordealTextChanged(CooldealType.Code)
	End Sub
	
	Private Sub CoordealAngle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordealAngle.TextChanged
		Call CoordealTextChanged(CooldealType.Angle)
	End Sub
	
	''' <summary>
	''' Each box passes its key code and its field to CoordealKeyDown, together with the event args
	''' so that arrow and Enter keys can be suppressed.
	''' </summary>
	Private Sub CoordealName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealName.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.Name, e)
	End Sub
	
	Private Sub CoordealX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealX.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.X, e)
	End Sub
	
	Private Sub CoordealY_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealY.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.Y, e)
	End Sub
	
	Private Sub CoordealZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealZ.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.Z, e)
	End Sub
	
	Private Sub CoordealCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealCode.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.Code, e)
	End Sub
	
	Private Sub CoordealAngle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealAngle.KeyDown
		Dim keyCode As Short = CShort(e.KeyCode)
		Call CoordealKeyDown(keyCode, CooldealType.Angle, e)
	End Sub
	
	Private Sub CoordealName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealName.KeyPress
		' The typed character's code is passed with the field to CoordealKeyPress.
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.Name)
	End Sub
	
	Private Sub CoordealX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealX.KeyPress
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.X)
	End Sub
	
	Private Sub CoordealY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealY.KeyPress
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.Y)
	End Sub
	
	Private Sub CoordealZ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealZ.KeyPress
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.Z)
	End Sub
	
	Private Sub CoordealCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealCode.KeyPress
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.Code)
	End Sub
	
	Private Sub CoordealAngle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealAngle.KeyPress
		Dim keyCode As Short = CShort(Asc(e.KeyChar))
		Call CoordealKeyPress(keyCode, CooldealType.Angle)
	End Sub
	
	''' <summary>
	''' Used only outside block mode. Compares the focused row's line with a line built from all the
	''' Coordeal boxes, and when they differ it logs the old line as an action-0 record. It then
	''' copies only the edited field into the row and updates Dpontslist. Each change that alters
	''' the row writes its own record. Any exception is swallowed.
	''' </summary>
	Private Sub CoordealTextChanged(ByVal coordealType As CooldealType)
		If CoorDealNotChange Then Exit Sub
        Dim slineb As String
        Dim sline As String
        Try
			' With no focused row, row 0 is focused first. On an empty list this throws, and the
			' Catch block ends the call.
			If Coorlist.FocusedItem Is Nothing Then Coorlist.Items(0).Focused = True
			
			If Coorlist.FocusedItem.Index > -1 Then
				TopographyGeometry.MakeCoorlistLine(Coorlist.FocusedItem, slineb)
			End If
			sline = acad.MakeCoorlistLineFromCoorDeal()
			If Block_mode.CheckState = 0 Then
				If slineb <> sline Then
					If Coorlist.FocusedItem.Index > -1 Then
						Call adddundo(0, Coorlist.FocusedItem.Index, slineb)
						' A row holding only its text cell gets four empty subitems, so that
						' subitems 1 to 4 exist before they are assigned.
						If Coorlist.FocusedItem.SubItems.Count = 1 Then
							Coorlist.FocusedItem.SubItems.Add("")
							Coorlist.FocusedItem.SubItems.Add("")
							Coorlist.FocusedItem.SubItems.Add("")
							Coorlist.FocusedItem.SubItems.Add("")
						End If
						Select Case coordealType
							Case CooldealType.Name
								Coorlist.FocusedItem.Text = CoordealName.Text
							Case CooldealType.X
								' Commas are replaced by periods in X, Y and Z. The Angle box has
								' no case here, so its changes never reach the row.
								Coorlist.FocusedItem.SubItems(1).Text = CoordealX.Text.Replace(",", ".")
							Case CooldealType.Y
								Coorlist.FocusedItem.SubItems(2).Text = CoordealY.Text.Replace(",", ".")
							Case CooldealType.Z
								Coorlist.FocusedItem.SubItems(3).Text = CoordealZ.Text.Replace(",", ".")
							Case CooldealType.Code
								Coorlist.FocusedItem.SubItems(4).Text = CoordealCode.Text
						End Select
						MyTopo.updateRowToTDlist(Coorlist.FocusedItem, Dpontslist, Coorlist.FocusedItem.Index)
					End If
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Outside block mode, Backspace and Delete return at once, leaving editing to the text box and
	''' CoordealTextChanged. Space or Tab moves focus to the next box in the order Name, X, Y, Z,
	''' Code, Angle. Only the listed navigation and shortcut keys get past the long filter. Up and
	''' Down move the selected row, and Enter moves to the next row or appends a blank one.
	''' </summary>
	Private Sub CoordealKeyDown(ByVal KeyCode As Short, ByVal coordealType As CooldealType, ByVal e As System.Windows.Forms.KeyEventArgs)
		Dim selectedindex As Short
        Dim ndexos As String
        Dim i As Integer
		Dim ldundo As undofield
        Dim block_opration_test As Boolean
		
		Try
			If KeyCode = System.Windows.Forms.Keys.Back And Block_mode.CheckState = 0 Then
				Exit Sub
			End If
			If (KeyCode = System.Windows.Forms.Keys.Delete) And (Block_mode.CheckState = 0) Then
				Exit Sub
			End If
			If KeyCode = System.Windows.Forms.Keys.Space Or KeyCode = System.Windows.Forms.Keys.Tab Then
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
			
			If KeyCode <> System.Windows.Forms.Keys.Back And KeyCode <> System.Windows.Forms.Keys.Enter And KeyCode <> System.Windows.Forms.Keys.Up And KeyCode <> System.Windows.Forms.Keys.Down And KeyCode <> System.Windows.Forms.Keys.Delete And KeyCode <> System.Windows.Forms.Keys.Y And KeyCode <> System.Windows.Forms.Keys.F10 And KeyCode <> System.Windows.Forms.Keys.F And KeyCode <> System.Windows.Forms.Keys.NumPad6 And KeyCode <> System.Windows.Forms.Keys.A And KeyCode <> System.Windows.Forms.Keys.NumPad1 And KeyCode <> System.Windows.Forms.Keys.N And KeyCode <> System.Windows.Forms.Keys.Decimal And KeyCode <> System.Windows.Forms.Keys.L And KeyCode <> System.Windows.Forms.Keys.F10 And KeyCode <> System.Windows.Forms.Keys.Separator And KeyCode <> System.Windows.Forms.Keys.NumPad1 And KeyCode <> System.Windows.Forms.Keys.NumPad3 And KeyCode <> System.Windows.Forms.Keys.V And KeyCode <> System.Windows.Forms.Keys.F7 And KeyCode <> System.Windows.Forms.Keys.K And KeyCode <> System.Windows.Forms.Keys.Add And KeyCode <> System.Windows.Forms.Keys.Z And KeyCode <> System.Windows.Forms.Keys.F11 And KeyCode <> System.Windows.Forms.Keys.T And KeyCode <> System.Windows.Forms.Keys.F5 Then
				Exit Sub
			End If
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Up
					selectedindex = CShort(Coorlist.SelectedIndices(0))
					If selectedindex > 0 Then
						' SuppressKeyPress stops the text box from also handling the arrow key.
						' The list selection and the Coordeal boxes move to the row above.
						e.SuppressKeyPress = True
						Coorlist.Items.Item(selectedindex - 1).Selected = True
						Coorlist.FocusedItem = Coorlist.Items.Item(selectedindex - 1)
						TopographyGeometry.CoorDealBuilder(Coorlist.Items.Item(selectedindex - 1))
						Coorlist.Items.Item(selectedindex).Selected = False
						Coorlist.EnsureVisible(selectedindex - 1)
					End If
				Case System.Windows.Forms.Keys.Down
					selectedindex = CShort(Coorlist.SelectedIndices(0))
					If selectedindex < Coorlist.Items.Count - 1 Then
						e.SuppressKeyPress = True
						Coorlist.Items.Item(selectedindex + 1).Selected = True
						Coorlist.FocusedItem = Coorlist.Items.Item(selectedindex + 1)
						TopographyGeometry.CoorDealBuilder(Coorlist.Items.Item(selectedindex + 1))
						Coorlist.Items.Item(selectedindex).Selected = False
						Coorlist.EnsureVisible(selectedindex + 1)
					End If
				Case System.Windows.Forms.Keys.Back
					cil(LayersName.Item("Designpointsnames")) = True
					' In block mode, Backspace is applied to the chosen field of every selected
					' row with non-empty text, at the caret or selection of the box being edited.
					' Above 10000 rows, no undo group or records are written for the change.
					If Block_mode.CheckState = 1 Then
                        If Coorlist.Items.Count > 10000 Then
                            block_opration_test = True
                        End If
                        If block_opration_test <> True Then
                            Call adddundo(3, 0, "")
                        End If
                        FileClose(10)
						FileOpen(10, AppPath & "\dundo", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(ldundo))
						For i = 0 To Coorlist.Items.Count - 1
							If Coorlist.Items.Item(i).Selected = True Then
                                If Coorlist.Items.Item(i).Text <> "" Then
                                    Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), ndexos)
                                    Select Case coordealType
                                        Case CooldealType.Name
                                            Coorlist.Items.Item(i).Text = MakeEditableString(Coorlist.Items.Item(i).Text, CShort(CoordealName.SelectionStart), CShort(CoordealName.SelectionLength), System.Windows.Forms.Keys.Back)
                                        Case CooldealType.X
                                            Coorlist.Items.Item(i).SubItems(1).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(1).Text, CShort(CoordealX.SelectionStart), CShort(CoordealX.SelectionLength), System.Windows.Forms.Keys.Back)
                                        Case CooldealType.Y
                                            Coorlist.Items.Item(i).SubItems(2).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(2).Text, CShort(CoordealY.SelectionStart), CShort(CoordealY.SelectionLength), System.Windows.Forms.Keys.Back)
                                        Case CooldealType.Z
                                            Coorlist.Items.Item(i).SubItems(3).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(3).Text, CShort(CoordealZ.SelectionStart), CShort(CoordealZ.SelectionLength), System.Windows.Forms.Keys.Back)
                                        Case CooldealType.Code
                                            Coorlist.Items.Item(i).SubItems(4).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(4).Text, CShort(CoordealCode.SelectionStart), CShort(CoordealCode.SelectionLength), System.Windows.Forms.Keys.Back)
                                    End Select
                                    If block_opration_test <> True Then
                                        ldundo.Action = 0
                                        ldundo.linen = i
                                        ldundo.strng = ndexos
                                        tundoc = tundoc + 1
                                        FilePut(10, ldundo, tundoc)
                                    End If

                                    MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                                End If
                            End If
						Next
						FileClose(10)
                        If block_opration_test <> True Then Call adddundo(4, 0, "")
					End If
				Case System.Windows.Forms.Keys.Delete
					cil(LayersName.Item("Designpointsnames")) = True
					' Delete works like Backspace, except that it acts on rows with empty text
					' too, and a name is edited only when it has more than one character.
					If Block_mode.CheckState = 1 Then
                        If Coorlist.Items.Count > 10000 Then
                            block_opration_test = True
                        End If
                        If block_opration_test <> True Then
                            Call adddundo(3, 0, "")
                        End If
                        FileClose(10)
						FileOpen(10, AppPath & "\dundo", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(ldundo))
						For i = 0 To Coorlist.Items.Count - 1
							If Coorlist.Items.Item(i).Selected = True Then
								Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), ndexos)
								Select Case coordealType
									Case CooldealType.Name
                                        If Coorlist.Items.Item(i).Text.Length > 1 Then
                                            Coorlist.Items.Item(i).Text = MakeEditableString(Coorlist.Items.Item(i).Text, CShort(CoordealName.SelectionStart), CShort(CoordealName.SelectionLength), System.Windows.Forms.Keys.Delete)
                                        End If
									Case CooldealType.X
										Coorlist.Items.Item(i).SubItems(1).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(1).Text, CShort(CoordealX.SelectionStart), CShort(CoordealX.SelectionLength), System.Windows.Forms.Keys.Delete)
									Case CooldealType.Y
										Coorlist.Items.Item(i).SubItems(2).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(2).Text, CShort(CoordealY.SelectionStart), CShort(CoordealY.SelectionLength), System.Windows.Forms.Keys.Delete)
									Case CooldealType.Z
										Coorlist.Items.Item(i).SubItems(3).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(3).Text, CShort(CoordealZ.SelectionStart), CShort(CoordealZ.SelectionLength), System.Windows.Forms.Keys.Delete)
									Case CooldealType.Code
										Coorlist.Items.Item(i).SubItems(4).Text = MakeEditableString(Coorlist.Items.Item(i).SubItems(4).Text, CShort(CoordealCode.SelectionStart), CShort(CoordealCode.SelectionLength), System.Windows.Forms.Keys.Delete)
								End Select
                                If block_opration_test <> True Then
                                    ldundo.Action = 0
                                    ldundo.linen = i
                                    ldundo.strng = ndexos
                                    tundoc = tundoc + 1
                                    FilePut(10, ldundo, tundoc)
                                End If

                                MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                            End If
						Next
						FileClose(10)
                        If block_opration_test <> True Then Call adddundo(4, 0, "")
					End If
				Case System.Windows.Forms.Keys.Enter
					e.SuppressKeyPress = True
					cil(LayersName.Item("Designpointsnames")) = True
					Dim selecteditem As Integer = Coorlist.FocusedItem.Index
					' Enter on the last row appends a blank row to both lists, selects it, clears
					' the Coordeal boxes and returns the focus to the name box.
					If Coorlist.FocusedItem.Index = Coorlist.Items.Count - 1 Then
						Coorlist.Items.Add("")
						MyTopo.AddRowToTDlist(Coorlist.Items(CInt(selecteditem + 1)), Dpontslist)
						Coorlist.Items(selecteditem).Selected = False
						Coorlist.FocusedItem = Coorlist.Items(Coorlist.Items.Count - 1)
						Coorlist.Items.Item(selecteditem + 1).Selected = True
						acad.ClearCoorDeal()
						CoordealName.Focus()
					Else
                        If (Coorlist.FocusedItem.Index) < (Coorlist.Items.Count - 1) Then
                            Coorlist.Items(selecteditem).Selected = False
                            ' A following row with text is loaded into the Coordeal boxes. A blank
                            ' following row clears the boxes instead.
                            If Coorlist.Items(selecteditem + 1).Text <> "" Then
                                Coorlist.Items.Item(selecteditem + 1).Selected = True
                                Coorlist.EnsureVisible(selecteditem + 1)
                                Coorlist.FocusedItem = Coorlist.Items.Item(selecteditem + 1)
                                TopographyGeometry.CoorDealBuilder(Coorlist.Items(selecteditem + 1))
                                CoordealName.Focus()
                            Else
                                Coorlist.Items.Item(selecteditem + 1).Selected = True
                                acad.ClearCoorDeal()
                                CoordealName.Focus()
                            End If
                        End If
					End If
			End Select
		Catch ex As Exception
		End Try
		
	End Sub
	
	''' <summary>
	''' Handles typing only in block mode. Each printable character (codes 32-126 or 160-250) is
	''' inserted into the chosen field of every selected row at the box's caret, with each changed
	''' row logged as an action-0 record. Above 10000 rows no undo is written. Outside block mode
	''' nothing happens here.
	''' </summary>
	Private Sub CoordealKeyPress(ByVal KeyAscii As Short, ByVal coordealType As CooldealType)
        Dim newstr As String
        Dim ndexos As String
        Dim i As Integer
        Dim banane(5) As String
		Dim ldundo As undofield
        Dim block_opration_test As Boolean
		
		Select Case KeyAscii
			Case 32 To 126, 160 To 250
				cil(LayersName.Item("Designpointsnames")) = True
				If Block_mode.CheckState = 1 Then
                    If Coorlist.Items.Count > 10000 Then block_opration_test = True
					If block_opration_test <> True Then Call adddundo(3, 0, "")
					FileClose(10)
					FileOpen(10, AppPath & "\dundo", OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(ldundo))
					newstr = Chr(KeyAscii)
					For i = 0 To Coorlist.Items.Count - 1
						' The line is built before the edit for every row, selected or not, but
						' only selected rows use it as their undo text.
						Call TopographyGeometry.MakeCoorlistLine(Coorlist.Items.Item(i), ndexos)
						If Coorlist.Items.Item(i).Selected Then
                            Select Case coordealType
                                Case CooldealType.Name
                                    Coorlist.Items.Item(i).Text = MakeInsertString(Coorlist.Items.Item(i).Text, newstr, CShort(CoordealName.SelectionStart), CShort(CoordealName.SelectionLength))
                                Case CooldealType.X
                                    Coorlist.Items.Item(i).SubItems(1).Text = MakeInsertString(Coorlist.Items.Item(i).SubItems(1).Text, newstr, CShort(CoordealX.SelectionStart), CShort(CoordealX.SelectionLength))
                                Case CooldealType.Y
                                    Coorlist.Items.Item(i).SubItems(2).Text = MakeInsertString(Coorlist.Items.Item(i).SubItems(2).Text, newstr, CShort(CoordealY.SelectionStart), CShort(CoordealY.SelectionLength))
                                Case CooldealType.Z
                                    Coorlist.Items.Item(i).SubItems(3).Text = MakeInsertString(Coorlist.Items.Item(i).SubItems(3).Text, newstr, CShort(CoordealZ.SelectionStart), CShort(CoordealZ.SelectionLength))
                                Case CooldealType.Code
                                    Coorlist.Items.Item(i).SubItems(4).Text = MakeInsertString(Coorlist.Items.Item(i).SubItems(4).Text, newstr, CShort(CoordealCode.SelectionStart), CShort(CoordealCode.SelectionLength))
                            End Select
                            If block_opration_test <> True Then
                                ldundo.Action = 0
                                ldundo.linen = i
                                ldundo.strng = ndexos
                                tundoc = tundoc + 1
                                FilePut(10, ldundo, tundoc)
                            End If

                            MyTopo.updateRowToTDlist(Coorlist.Items(i), Dpontslist, i)
                        End If
					Next
					FileClose(10)
                    If block_opration_test <> True Then Call adddundo(4, 0, "")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Removes text at the edit box's caret position from another row's text. A selection removes
    ''' the selected span, Delete removes the character after the caret, and Backspace removes the
    ''' one before. All spaces are then stripped. Any exception returns an empty string.
    ''' </summary>
    Private Function MakeEditableString(ByVal text As String, ByVal selectionStart As Short, ByVal selectionLength As Short, ByVal KeyCode As Short) As String
        Dim newString As String
        Try
            If selectionLength > 0 Then
                ' For "12345" with start 1 and length 2, this keeps "1" and the last 2 characters,
                ' giving "145". Math.Max keeps the Right count from going negative when this row
                ' is shorter than the box text.
                newString = Strings.Left(text, selectionStart) + Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
            Else
                Select Case KeyCode
                    Case System.Windows.Forms.Keys.Delete
                        ' For "12345" with start 2, Delete gives "12" + "45" = "1245". With the
                        ' caret at or past the end, the text is unchanged.
                        If Len(text) - selectionStart > 0 Then
                            newString = Strings.Left(text, selectionStart) + Strings.Right(text, Len(text) - selectionStart - 1 - selectionLength)
                        Else
                            newString = text
                        End If
                    Case System.Windows.Forms.Keys.Back
                        If selectionStart = 0 Then
                            newString = text
                        Else
                            ' For "12345" with start 2, Backspace gives "1" + "345" = "1345". At
                            ' start 0 the text is unchanged.
                            newString = Strings.Left(text, selectionStart - 1) + Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
                        End If
                End Select
            End If
            newString = newString.Replace(" ", "")
        Catch ex As Exception
            newString = String.Empty
        End Try
        Return newString
    End Function

    ''' <summary>
    ''' Inserts insertChar at the caret position, replacing any selected span, then strips all
    ''' spaces. A result longer than 11 characters, counted before the spaces are stripped, is
    ''' rejected and the original text is kept. Any exception returns an empty string.
    ''' </summary>
    Private Function MakeInsertString(ByVal text As String, ByVal insertChar As String, ByVal selectionStart As Short, ByVal selectionLength As Short) As String
        Dim newString As String
        Try
            If selectionStart = 0 Then
                ' At position 0 the character is only prepended, so a selection that starts at 0
                ' is not replaced. For example, "123" becomes "9123".
                newString = insertChar + text
            Else
                ' For "123" with start 1 and length 1, inserting "9" gives "1" + "9" + "3" =
                ' "193".
                newString = Strings.Left(text, selectionStart) + insertChar + Strings.Right(text, Math.Max(0, Len(text) - selectionStart - selectionLength))
            End If
            If newString.Length > 11 Then
                newString = text
            End If
            newString = newString.Replace(" ", "")
        Catch ex As Exception
            newString = String.Empty
        End Try
        Return newString

    End Function

    ''' <summary>
    ''' Names the Coordeal box being edited. X, Y, Z and Code, with values 1 to 4, are also the
    ''' subitem indices written for those fields. Name writes the item text, and Angle has no column
    ''' case in the editing routines.
    ''' </summary>
    Private Enum CooldealType As Integer
        Name = 0
        X = 1
        Y = 2
        Z = 3
        Code = 4
        Angle = 5
    End Enum
End Class

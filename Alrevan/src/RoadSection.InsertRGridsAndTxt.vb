' Event handlers for the road section form: a utility-type picker, layer and cost pickers, the
' right-hand existing and structure point grids, the slope/dH sub-grids, the slope text boxes,
' guard-rail copy/paste/erase, and the command bar. Both point grids treat row 41 as a fixed
' divider between a block of rows 1–40 and a block from row 42 up, and their row edits keep the
' row count constant. Each edit that changes point data sets FLAG10, calls
' UpdateSectionUpdateField and writes True into column 15 of the current SectionsList row, so the
' section counts as modified. The send-to handlers pass their target through the shared nameLayer
' and typeLayer fields and reset them after SendForAll. Option Compare Text makes the string
' comparisons in this file case-insensitive.
Option Compare Text
Imports SDFGrid
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Writes the picked utility type into column 6 of the Util row held in GlRow and a matching
	''' detail into column 7. It then hides the picker and gives focus back to the grid.
	''' </summary>
	Private Sub cmbUtil_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUtil.SelectedIndexChanged
		'------------------------------------------------
        Dim savedRow As Short 'LOCAL VARIABLE
        OpenFileDialog1.FileName = ""
		' GlRow is read rather than Util.row, so the target row is whichever row the picker was
		' opened for.
		savedRow = GlRow
		Util.row = savedRow
		If savedRow > 1 And savedRow < Util.Rows Then
			Util.row = Util.row - 1
			Util.row = Util.row + 1
		ElseIf savedRow = 1 Then 
			Util.row = Util.row + 1
		ElseIf savedRow = Util.Rows Then 
			Util.row = Util.row - 1
		End If 
		' Whatever the branches above did to the current row, it is set back to savedRow before
		' the selected type is written.
		Util.row = savedRow 
		Select Case cmbUtil.SelectedIndex
			Case 0
				' UtilRowBlockClick records the edited row for every choice, so later code can
				' tell which Util row last got a type.
				UtilRowBlockClick = Util.row
                Util.set_TextMatrix(Util.row, 6, GetItemString(cmbUtil, cmbUtil.SelectedIndex))
                Util.set_TextMatrix(Util.row, 7, "")
			Case 1
				' Choice 1 asks for a DWG file and stores its full path in column 7.
				OpenFileDialog1.FileName = "" 
				OpenFileDialog1.Title = "Import DWG" 
				OpenFileDialog1.Filter = "DWG (*.dwg)|*.DWG"
				OpenFileDialog1.InitialDirectory = lastDirect
                OpenFileDialog1.FilterIndex = 1
                OpenFileDialog1.ShowDialog()
                ' If Can5 is True, the handler returns here before anything is written, so columns
                ' 6 and 7 keep their old values and the picker stays visible.
                If Can5 = True Then Exit Sub
				Dim DWGPath As String
                DWGPath = OpenFileDialog1.FileName
				' Keeps the leading part of the path, dropping GetDir(DWGPath) characters plus
				' one; e.g. a 20-character path with GetDir returning 8 keeps the first 11
				' characters. An empty path leaves lastDirect unchanged.
				If DWGPath <> "" Then lastDirect = Microsoft.VisualBasic.Left(DWGPath, Len(DWGPath) - GetDir(DWGPath) - 1)
				Util.set_TextMatrix(Util.row, 6, GetItemString(cmbUtil, cmbUtil.SelectedIndex))
				Util.set_TextMatrix(Util.row, 7, OpenFileDialog1.FileName)
				UtilRowBlockClick = Util.row 
			' Choices 2 to 4 need no file, so column 7 gets a fixed label instead of a path.
			Case 2
				UtilRowBlockClick = Util.row
				Util.set_TextMatrix(Util.row, 6, GetItemString(cmbUtil, cmbUtil.SelectedIndex))
                Util.set_TextMatrix(Util.row, 7, "Break point")
			Case 3
				UtilRowBlockClick = Util.row
                Util.set_TextMatrix(Util.row, 6, GetItemString(cmbUtil, cmbUtil.SelectedIndex))
                Util.set_TextMatrix(Util.row, 7, "Edges")
			Case 4
				UtilRowBlockClick = Util.row 
				Util.set_TextMatrix(Util.row, 6, GetItemString(cmbUtil, cmbUtil.SelectedIndex))
                Util.set_TextMatrix(Util.row, 7, "Ed. attachment")
		End Select 
		Util.Redraw = True 
		Util.Focus() 
		cmbUtil.Visible = False 
	End Sub
    ''' <summary>
    ''' Copies the picked layer name into column 8 of the Sender11 row held in GlRow, then hides the
    ''' picker.
    ''' </summary>
    Private Sub CostLayer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLayersName.SelectedIndexChanged
        'Retrieving the Value of Selected Combo item in the Cell
        On Error GoTo ErrHandler
        With Sender11
            ' FLG1 = 1 suppresses exactly one change event: it is cleared and the handler returns
            ' without touching the grid.
            If FLG1 = 1 Then
                FLG1 = 0
                Exit Sub
            End If
            .Col = 8
            .row = GlRow
            ' Row 41 takes the CostT text instead of the combo text, and only when its first
            ' character is 6; e.g. "6 x" is copied, while "5 x" or an empty box clears the cell.
            If GlRow = 41 Then
                If Val(Microsoft.VisualBasic.Left(CostT.Text, 1)) = 6.0# Then
                    .Text = CostT.Text
                Else
                    .Text = ""
                End If
            Else
                .Text = cmbLayersName.Text
            End If
            ' The combo is then synced to whatever ended up in the cell, including the blank
            ' written for row 41.
            cmbLayersName.Text = .Text
            Sender11.SetFocus()
            .SetFocus()
            DontSort = False
            cmbLayersName.Visible = False
            ' prevrow remembers the row just edited.
            prevrow = GlRow
        End With
' Any error jumps here and ends the handler without a message, possibly leaving the picker
' visible.
ErrHandler: 
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Handles Delete and typing on the existing-points grid; Redraw is off during the edit and
    ''' back on at the end.
    ''' </summary>
    Private Sub ExistInsertR_KeyDownEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFlexGrid.KeyDownEventArgs) Handles ExistInsertR.KeyDownEvent
        '----------------------------------------------------------
        Dim XX, Q As Short 'LOCAL VARIABLES
        With ExistInsertR
            .Redraw = False
            Select Case EventArgs.KeyCode
                Case System.Windows.Forms.Keys.Delete
                    ' Delete always marks the section modified, even on an empty cell.
                    FLAG10 = True
                    'UPDATE SECTION'S FIELD IN THE DATABASE
                    UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                    SectionsList.set_TextMatrix(SectionsList.row, 15, True)
                    XX = .row
                    ' Column 0 deletes a whole row. Upper-block rows are removed and a blank row
                    ' is inserted at row 1, e.g. deleting row 10 moves rows 1–9 down one and row
                    ' 41 stays in place.
                    If .col = 0 Then 'LINES
                        If .row <= 40 Then
                            Q = .row
                            .RemoveItem(.row)
                            .AddItem("", 1)
                            Fillnums()
                        ' Lower-block rows are removed and a blank row is added at row 81, so rows
                        ' below the deleted one move up and the block keeps its size.
                        ElseIf .row >= 42 Then
                            Q = .row
                            .RemoveItem(.row)
                            .AddItem("", 81)
                            Fillnums()
                        ' Row 41 is never removed; its cells are blanked and column 0 is reset to
                        ' "0".
                        ElseIf .row = 41 Then
                            For Q = 1 To .Cols - 1
                                .set_TextMatrix(41, Q, "")
                            Next Q
                            .set_TextMatrix(41, 0, "0")
                        End If
                    Else
                        .Text = ""
                    End If
                    ' Restores the cursor row after RemoveItem and AddItem have moved rows.
                    .row = XX
                Case Else
                    If .col = 0 Then
                        ' Key codes 48–57 are the top-row digits and 65–90 the letters. The range
                        ' starts at 45, so Insert and Help also count. Typing any of these in
                        ' column 0 moves the cursor to column 3.
                        If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then .col = 3
                    Else
                        ' In the other columns only codes 45–57 mark the section modified; letters
                        ' leave it unmarked.
                        If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Then 'ENTER ONLY NUMBERS
                            FLAG10 = True
                            'UPDATE SECTION'S FIELD IN THE DATABASE
                            UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                            SectionsList.set_TextMatrix(SectionsList.row, 15, True)
                        End If
                    End If
            End Select
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' Enter moves through the row's cells, advancing to column 1 of the next row after column 2.
    ''' In column 0 it inserts a blank row at the cursor.
    ''' </summary>
    Private Sub ExistInsertR_KeyPressEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFlexGrid.KeyPressEventArgs) Handles ExistInsertR.KeyPressEvent
        Dim Q, TCR As Short 'LOCAL VARIABLES
        With ExistInsertR
            .Redraw = False
            'MODIFIED TO SUPPORT THE NEW SIMPLE GRID
            Select Case EventArgs.KeyAscii
                Case System.Windows.Forms.Keys.Enter
                    TCR = .row
                    If .col = 2 Then
                        .col = 1
                        If .row < .Rows - 1 Then
                            .row = .row + 1
                            ' Scrolls one row down once the cursor reaches 7 rows below the top;
                            ' e.g. TopRow 5 and new row 12 gives TopRow 6.
                            If .TopRow = .row - 7 Then
                                .TopRow = .TopRow + 1
                            End If
                        End If
                        ' Leaves before the row restore at the end, so the cursor keeps its new
                        ' row.
                        .Redraw = True
                        Exit Sub
                    End If
                    If .col = 1 Then 'SLOPE
                        .col = 2
                    ElseIf .col = 0 Then 'LOCSTATE
                        ' An upper-block insert removes row 1 and adds a blank at the cursor row,
                        ' so rows above it move up one and row 41 stays fixed.
                        If .row <= 40 Then
                            Q = .row
                            .RemoveItem(1)
                            .AddItem("", Q)
                            Fillnums()
                        ' A lower-block insert removes row 81 and adds a blank at the cursor row,
                        ' so rows below it move down one; on row 41 nothing changes.
                        ElseIf .row >= 42 Then
                            Q = .row
                            .RemoveItem(81)
                            .AddItem("", Q)
                            Fillnums()
                        End If
                    End If
                    .row = TCR

                Case Else
            End Select
            .Redraw = True
        End With
    End Sub

  
    ''' <summary>
    ''' Sends this grid's elements to a layer through SendForAll, using type 0.
    ''' </summary>
    Private Sub ExistInsertR_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExistInsertR.mnuSendto
        'SENDS ELEMENTS ON A SPECIFIC LAYER
        If RightT.SelectedIndex = 0 Then
            ' The layer name is taken only when tab 0 is showing and an entry after the first is
            ' selected. Otherwise nameLayer keeps its current value, which is "" after any earlier
            ' send from this file.
            If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> -1 Then _
                    nameLayer = GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex)
        End If
        typeLayer = 0
        SendForAll(ExistInsertR)
        ' The shared fields are reset after every send so that the next call does not reuse this
        ' target.
        nameLayer = "" : typeLayer = -1 '(-1) USED FOR ALL LAYER NAMES NOT EXISTIN ALREADY
    End Sub
    ''' <summary>
    ''' Writes the chosen layer into column 9 of the current Structure_Renamed row and hides the
    ''' picker.
    ''' </summary>
    Private Sub Strlay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Strlay.SelectedIndexChanged
        Call Structure_Renamed.set_TextMatrix(Structure_Renamed.row, 9, Strlay.Text)
        Strlay.Visible = False
    End Sub

    ''' <summary>
    ''' Same Delete and typing rules as the existing-points grid, applied to the structure grid.
    ''' </summary>
    Private Sub StructInsertR_KeyDownEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFlexGrid.KeyDownEventArgs) Handles StructInsertR.KeyDownEvent
        '----------------------------------------------------------
        Dim Q, XX As Short 'LOCAL VARIABLES
        With StructInsertR
            .Redraw = False
            Select Case EventArgs.KeyCode
                Case System.Windows.Forms.Keys.Delete
                    FLAG10 = True
                    'UPDATE SECTION'S FIELD IN THE DATABASE
                    UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                    SectionsList.set_TextMatrix(SectionsList.row, 15, True)
                    XX = .row
                    ' Row 41 is blanked rather than removed, and each removal is paired with an
                    ' insert so the block sizes hold.
                    If .col = 0 Then 'LOCSTATE
                        If .row <= 40 Then
                            Q = .row
                            .RemoveItem(.row)
                            .AddItem("", 1)
                            Fillnums()
                        ElseIf .row >= 42 Then
                            Q = .row
                            .RemoveItem(.row)
                            .AddItem("", 81)
                            Fillnums()
                        ElseIf .row = 41 Then
                            For Q = 1 To .Cols - 1
                                .set_TextMatrix(41, Q, "")
                            Next Q
                            .set_TextMatrix(41, 0, "0")
                        End If
                    Else
                        .Text = ""
                    End If
                    .row = XX
                    .row = XX 'UP
                Case Else
                    If .col = 0 Then
                        If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then .col = 3
                    Else
                        If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Then 'ENTER ONLY NUMBERS
                            FLAG10 = True
                            'UPDATE SECTION'S FIELD IN THE DATABASE
                            UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
                            SectionsList.set_TextMatrix(SectionsList.row, 15, True)
                        End If
                    End If
            End Select
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' Enter moves through Z, dH and slope. Each step recomputes through updatebyslope and
    ''' updateallslopes, in an order that depends on the column being left.
    ''' </summary>
    Private Sub StructInsertR_KeyPressEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFlexGrid.KeyPressEventArgs) Handles StructInsertR.KeyPressEvent
        '--------------------------------------------------------------
        Dim HF As Short 'LOCAL VARIABLES
        With StructInsertR
            .Redraw = False
            Select Case EventArgs.KeyAscii
                Case System.Windows.Forms.Keys.Enter
                    ' yy is a shared field, not a local, so it holds the last row Enter was
                    ' pressed on in this grid.
                    yy = .row
                    If .col = 3 Then 'SLOPE
                        'SEE IF THE DH CAN BE CHANGED AFTER THE SLOPE CHANGE
                        updatebyslope(StructInsertR, False)
                        updateallslopes(StructInsertR)
                        .col = 1
                        ' The first row and the last row are never left by this move. In between,
                        ' rows above 41 step upward when EleDH is 1, and every other row steps
                        ' down.
                        If .row < .Rows - 1 And .row > 1 Then
                            If .row < 41 And EleDH = 1 Then
                                .row = .row - 1
                                ' Scrolls up one row when the cursor moves just above the top
                                ' visible row.
                                If .TopRow = .row + 1 Then
                                    .TopRow = .TopRow - 1
                                End If
                            Else
                                .row = .row + 1
                                ' Scrolls down once the cursor is 7 rows below the top, the same
                                ' rule as the other grid.
                                If .TopRow = .row - 7 Then
                                    .TopRow = .TopRow + 1
                                End If
                            End If
                        End If
                        .Redraw = True
                        ' Returns without restoring yy, so the moved cursor stays where it is.
                        Exit Sub
                    End If
                    If .col = 2 Then 'DH
                        .col = 3
                        updateallslopes(StructInsertR)
                    ElseIf .col = 1 Then 'Z
                        updateallslopes(StructInsertR)
                        updatebyslope(StructInsertR, False)
                        .col = 2
                    ElseIf .col = 0 Then 'LOCSTATE
                        ' Inserts a blank row at the cursor, with the same block rules as the
                        ' existing-points grid.
                        If .row <= 40 Then
                            HF = .row
                            .RemoveItem(1)
                            .AddItem("", HF)
                            Fillnums()
                        ElseIf .row >= 42 Then
                            HF = .row
                            .RemoveItem(81)
                            .AddItem("", HF)
                            Fillnums()
                        End If
                    End If


                    .row = yy

                Case Else
            End Select
            .Redraw = True
        End With
    End Sub
    ''' <summary>
    ''' Same as the existing grid's send-to, but for tab 2 and layer type 2.
    ''' </summary>
    Private Sub StructInsertR_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StructInsertR.mnuSendto
        'SENDS ELEMENTS ON A SPECIFIC LAYER
        If RightT.SelectedIndex = 2 Then
            If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> -1 Then _
                    nameLayer = GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex)
        End If
        typeLayer = 2
        SendForAll(StructInsertR)
        nameLayer = "" : typeLayer = -1 '(-1) USED FOR ALL LAYER NAMES NOT EXISTIN ALREADY
    End Sub


    ''' <summary>
    ''' Stores the current guard-rail screen in GuardRailCopy, which PasteGuardRail reads back, so a
    ''' copy must come before a paste. Errors are dropped silently.
    ''' </summary>
    Private Sub CopyGuardrail()
        On Error GoTo ErrHandler
        Call GetGuardRailScreen(GuardRailCopy, 0)
        Exit Sub

ErrHandler: 
        'User pressed the Cancel button
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes GuardRailCopy back onto the screen; any error ends the call without a message.
    ''' </summary>
    Public Sub PasteGuardRail()
        On Error GoTo ErrHandler
        Call PutGuardrailscreen(GuardRailCopy)
        Exit Sub
ErrHandler: 
        'User pressed the Cancel button
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears the guard-rail grids only after the user confirms with OK; Cancel changes nothing.
    ''' </summary>
    Private Sub EraseGuradrail()
        On Error GoTo ErrHandler
        Dim i, RetVal As Short
        RetVal = MsgBox("About to erase current  section's guard rails data!", MsgBoxStyle.OkCancel, "Warning")
        If RetVal = MsgBoxResult.Ok Then
            SdFlexGrid1.Refresh()
            ' Cutting to 1 row drops every data row while keeping the header row; growing back to
            ' 9 gives 8 blank rows, each labelled "1:".
            SdFlexGrid1.Rows = 1
            SdFlexGrid1.Rows = 9
            For i = 1 To 8
                SdFlexGrid1.set_TextMatrix(i, 0, "1:")
            Next i
            ' The width grid is rebuilt the same way, with 3 blank rows numbered 1 to 3.
            Wwidth.Rows = 1
            Wwidth.Rows = 4
            For i = 1 To 3
                Wwidth.set_TextMatrix(i, 0, i)
            Next i
            According.Checked = True
        End If
        Exit Sub
ErrHandler: 
        'User pressed the Cancel button
        Exit Sub
    End Sub
    ''' <summary>
    ''' When tpdeskey is set, a dH typed in column 2 is refused if column 1 of that row already
    ''' holds a slope other than "0".
    ''' </summary>
    Private Sub TpDes_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpDes.LeaveCell
        Dim XRowCl As Short
        On Error GoTo ErrLeaveCell
        'SUBGRIDS LEAVECELL EVENT
        'TESTING IF IS ALLOWED TO CHANGE A VALUE
        If tpdeskey = True Then
            With TpDes
                If .col = 2 Then
                    If .Text <> "" Then
                        XRowCl = .row
                        If .get_TextMatrix(XRowCl, 1) <> "0" And .get_TextMatrix(XRowCl, 1) <> "" Then
                            'YOU MUST HAVE SLOPE
                            MsgBox("Please, enter slope instead of dH!", MsgBoxStyle.Exclamation, AppVerName)
                            .Text = ""
                            ' Returning here leaves tpdeskey True, so the check runs again on the
                            ' next cell leave.
                            Exit Sub
                        End If
                    End If
                End If
            End With
            tpdeskey = False
        End If
ErrLeaveCell: 
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Same check as TpDes, but "0.00" also counts as no slope; e.g. a slope of "0.00" lets a dH
    ''' stay here, while TpDes would refuse it.
    ''' </summary>
    Private Sub TpStruc_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TpStruc.LeaveCell
        Dim XRowCl As Short
        On Error GoTo ErrLeaveCell
        'SUBGRIDS LEAVECELL EVENT
        'TESTING IF IS ALLOWED TO CHANGE A VALUE
        If tpstruckey = True Then
            With TpStruc
                If .col = 2 Then
                    If .Text <> "" Then
                        XRowCl = .row
                        If .get_TextMatrix(XRowCl, 1) <> "0" And .get_TextMatrix(XRowCl, 1) <> "0.00" And .get_TextMatrix(XRowCl, 1) <> "" Then
                            'YOU MUST HAVE SLOPE
                            MsgBox("Please, enter slope instead of dH!", MsgBoxStyle.Exclamation, AppVerName)
                            .Text = ""
                            Exit Sub
                        End If
                    End If
                End If
            End With
            tpstruckey = False
        End If
ErrLeaveCell: 
        On Error GoTo 0
    End Sub
	''' <summary>
	''' Enter moves focus along the left boxes, txtCL to txtFL to txtRC to txtRF and back to txtCL.
	''' Other keys pass through unchanged.
	''' </summary>
	Private Sub txtCL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCL.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtFL.Focus() 

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub txtCL_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtCL.MouseDown
        ' MouseButtons.Left is &H100000 and Right is &H200000, so integer division gives 1 and 2
        ' and a right click yields 2.
        Dim Button As Short = eventArgs.Button \ &H100000
        ' Shift, Control and Alt are &H10000, &H20000 and &H40000, so this gives 1, 2 and 4,
        ' summed when several are held.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		' Layer stays Nothing unless tab 0 is selected. An empty or non-numeric box sends
		' nothing.
		If Button = 2 AndAlso IsNumeric(txtCL.Text) Then
			If LeftT.SelectedIndex = 0 Then Layer = cmbInsertLayersL.Text
            ' The box value goes to SendSlopeLayerForAll as a Single; e.g. "1.5" is sent as 1.5.
            SendSlopeLayerForAll(txtCL, Layer, CSng(txtCL.Text))
		End If
	End Sub

	''' <summary>
	''' Enter moves focus along the right boxes, txtCLR to txtFLR to txtRCR to txtRFR and back to
	''' txtCLR.
	''' </summary>
	Private Sub txtCLR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCLR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtFLR.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Right-click sends the box value with the layer from cmbInsertLayersR, which is used only
	''' when tab 0 of RightT is showing.
	''' </summary>
	Private Sub txtCLR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtCLR.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtCLR.Text) Then
			If RightT.SelectedIndex = 0 Then Layer = cmbInsertLayersR.Text
            SendSlopeLayerForAll(txtCLR, Layer, CSng(txtCLR.Text))
		End If
	End Sub

	''' <summary>
	''' Same right-click send as txtCL, for the txtFL value.
	''' </summary>
	Private Sub txtFL_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFL.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtFL.Text) Then
			If LeftT.SelectedIndex = 0 Then Layer = cmbInsertLayersL.Text
            SendSlopeLayerForAll(txtFL, Layer, CSng(txtFL.Text))
		End If
	End Sub
	Private Sub txtFLR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFLR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtRCR.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Same right-click send as txtCLR, for the txtFLR value.
	''' </summary>
	Private Sub txtFLR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtFLR.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtFLR.Text) Then
			If RightT.SelectedIndex = 0 Then Layer = cmbInsertLayersR.Text
            SendSlopeLayerForAll(txtFLR, Layer, CSng(txtFLR.Text))
		End If
	End Sub

	''' <summary>
	''' Same right-click send as txtCL, for the txtRC value.
	''' </summary>
	Private Sub txtRC_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtRC.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtRC.Text) Then
			If LeftT.SelectedIndex = 0 Then Layer = cmbInsertLayersL.Text
            SendSlopeLayerForAll(txtRC, Layer, CSng(txtRC.Text))
		End If
	End Sub
	Private Sub txtRCR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRCR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtRFR.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Same right-click send as txtCLR, for the txtRCR value.
	''' </summary>
	Private Sub txtRCR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtRCR.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtRCR.Text) Then
			If RightT.SelectedIndex = 0 Then Layer = cmbInsertLayersR.Text
            SendSlopeLayerForAll(txtRCR, Layer, CSng(txtRCR.Text))
		End If
	End Sub
	''' <summary>
	''' Same right-click send as txtCL, for the txtRF value.
	''' </summary>
	Private Sub txtRF_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtRF.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtRF.Text) Then
			If LeftT.SelectedIndex = 0 Then Layer = cmbInsertLayersL.Text
            SendSlopeLayerForAll(txtRF, Layer, CSng(txtRF.Text))
		End If
	End Sub

	Private Sub txtRFR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRFR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtCLR.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Same right-click send as txtCLR, for the txtRFR value.
	''' </summary>
	Private Sub txtRFR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtRFR.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim Layer As String
		If Button = 2 AndAlso IsNumeric(txtRFR.Text) Then
			If RightT.SelectedIndex = 0 Then Layer = cmbInsertLayersR.Text
            SendSlopeLayerForAll(txtRFR, Layer, CSng(txtRFR.Text))
		End If
	End Sub

	Private Sub txtFL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFL.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtRC.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub txtRC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRC.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtRF.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub txtRF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRF.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then txtCL.Focus() 
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Dispatches command bar buttons by control ID; IDs not listed, and ID 21, do nothing.
	''' </summary>
	Private Sub CommandBars1_Execute(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBars1.Execute
		On Error GoTo ExecuteError

		Select Case e.control.ID
			Case 11
				' Save goes to SaveProject or SaveExtract depending on which screen opened this
				' form; any other SenderOfCross value saves nothing.
				Select Case SenderOfCross
					Case 1 'from Longitudinal Profile
						SaveProject()
					Case 2 'From One dim Sections
						SaveExtract()
				End Select 
			Case 22 'Print to scale when printing
				' The section data is written to the database before the scale dialog opens, so
				' printing works from saved data.
				flagutil = False 'TO AVOID UPDATE OF ESTIMATIONS
				Cursor.Current = Cursors.WaitCursor
				writetoDB()
				'SAVE SECTION DATA TO DB
				UpdateDBSections()
				Cursor.Current = Cursors.Default
				'END SAVE
                WallSect1 = 0
                PrintSect = 2
                LongOrCross = False
                DxfSectC = True
                Basin.Redraw = True
                Dim rsc As New RoadScale
                ' ShowDialog blocks until the dialog closes, and the dialog is disposed
                ' afterwards.
                rsc.ShowDialog()
                rsc.Activate()
                rsc.Dispose()

			Case 20
				' Resets colours, puts both scrollbars back to 0, then zooms to the full drawing
				' and regenerates it.
				SetColor1(Pic)
				VScroll1.Value = 0
				HScroll1.Value = 0
				Pic.ZoomExtents() 
				Pic.Regen(0)
			Case 23 'Set colors of pen
				SetLayersColors()
			Case 21 'FIND SECTION NUMBER
		End Select
		Exit Sub
' Any error restores the cursor, is reported and ends the handler.
ExecuteError: 
		Cursor.Current = Cursors.Default
		MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
	End Sub

    ''' <summary>
    ''' Loads the stored colours into Color8 and shows them as the button colours on the colours
    ''' panel, placed at (170, 33).
    ''' </summary>
    Public Sub SetLayersColors()
        On Error GoTo ErrHandler
        ReadCOLOReS(Color8)
        PanelColors.Location = New System.Drawing.Point(170, 33)
        ' The stored values are OLE colours, so each one is converted before it becomes a
        ' BackColor.
        btnColorExisting.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.GL)
        btnColorDesign.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.DL)
        btnColorStructure.BackColor = System.Drawing.ColorTranslator.FromOle(Color8.sl)
        PanelColors.Visible = True
        Exit Sub
' An error before the panel is made visible leaves it hidden, and no message is shown.
ErrHandler: 
        'User pressed Cancel button
        Exit Sub
    End Sub

#End Region 
End Class

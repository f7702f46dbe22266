' Event handlers and helpers for a typical-sections form, built around the TypicalList grid, the
' Util grid and the TYR* text boxes. Moving through TypicalList with the arrow keys reads the
' row's column 11 key into station3, loads Tbasin1 into TpDes and Tstructure1 into TpStruc, and
' redraws the section; Delete on column 0 removes grid rows or that key's database records. INDEX6
' numbers the "r" keys given to new rows and is saved as params.TypicIndex. Edits in Util and the
' TYR* boxes set FLAG10, call UpdateSectionUpdateField and put True in column 15 of SectionsList.
' Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Left-side section inputs; Clear1 blanks them along with RR, DisR and the other right-side
	''' boxes.
	''' </summary>
	Public WithEvents RL As ExtensionsUI.TextBoxEx
	Public WithEvents DhL As ExtensionsUI.TextBoxEx
	Public WithEvents SrLF As ExtensionsUI.TextBoxEx
	Public WithEvents SlLF As ExtensionsUI.TextBoxEx
	Public WithEvents DLF As ExtensionsUI.TextBoxEx
	Public WithEvents SrLC As ExtensionsUI.TextBoxEx
	Public WithEvents DisL1 As ExtensionsUI.TextBoxEx
	Public WithEvents SlLC As ExtensionsUI.TextBoxEx
	Public WithEvents DisL As ExtensionsUI.TextBoxEx
	Public WithEvents DepthLF As ExtensionsUI.TextBoxEx
	Public WithEvents DepthLC As ExtensionsUI.TextBoxEx
	Public WithEvents FrSecEdL As ExtensionsUI.TextBoxEx
	Public WithEvents WidL As ExtensionsUI.TextBoxEx
	Public WithEvents LR As ExtensionsUI.TextBoxEx
	Public WithEvents LL As ExtensionsUI.TextBoxEx
	
	Private Sub TypicalList_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles TypicalList.KeyDownEvent
		Dim INDEX, cl As Short
		Dim answr As Object
		
		Dim params As GeneralParameters.Parameters
		' Parameters are read first so params.lang is available for the translated warning texts.
		GlobalParams.GeneralParam.readparameters(params)
		Select Case EventArgs.KeyCode
			Case 46
				' The column is saved and put back around Fillnum10, so the column 0 test below
				' uses the column the user was on.
				cl = TypicalList.col
				Fillnum10(TypicalList)
				TypicalList.col = cl
				If TypicalList.col = 0 Then
					' From here on, errors are ignored, except that a failed database delete is reported.
					On Error Resume Next
					TypicalList.Focus()
					If block.CheckState Then
						answr = MsgBox(convertstring("About to erase all selected sections", params.lang), MsgBoxStyle.OkCancel, convertstring("Warning", params.lang))
						If answr = MsgBoxResult.Cancel Then Exit Sub
						' The block is the row range selected in TypicalList itself, as in EraseEx.
						Dim r1 As Short = TypicalList.row, r2 As Short = TypicalList.RowSel
						' The last row (Rows - 1) is never erased; with Rows = 10, selecting row 9
						' alone erases nothing.
						If r1 = r2 Then
							If r1 = TypicalList.Rows - 1 Then
							Else
								EraseRowEx(r1)
							End If
							TypicalList_ClickEvent(TypicalList, New System.EventArgs())
						Else
							If r1 < r2 Then
								' Rows are erased from the higher index down, so if EraseRowEx
								' removes a row, the indexes still to be visited do not shift; r1
								' = 3, r2 = 5 erases 5, 4, 3.
								For INDEX = r2 To r1 Step -1
									If INDEX = TypicalList.Rows - 1 Then
									Else
										EraseRowEx(INDEX)
									End If
								Next 
							ElseIf r1 > r2 Then 
								' Selection made upward (row above RowSel); the same descending
								' walk, but the cursor row is moved to each index first.
								For INDEX = r1 To r2 Step -1
									TypicalList.row = INDEX
									If INDEX = TypicalList.Rows - 1 Then
									Else
										EraseRowEx(INDEX)
									End If
								Next 
							End If
						End If
					Else
						TypicalList.col = 11
						Dim INITIAL As String = TypicalList.Text
						Clear1()
						Dim TABLE As Object = Globalvalue & "Tstructure1"
						Err.Clear()
						' The records are keyed on station3's text, the section's column 11 key;
						' single quotes are doubled so a key like r'1 becomes 'r''1' inside the
						' SQL literal.
						db.Execute("delete * from  " & TABLE & " where  st='" & Replace(Trim(station3.Text), "'", "''") & "'; ")
						' If the first delete fails, Tbasin1 is left untouched and the grid is
						' reloaded through the click handler.
						If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, convertstring("Warning", params.lang)) : TypicalList_ClickEvent(TypicalList, New System.EventArgs()) : Exit Sub
						TABLE = Globalvalue & "Tbasin1"
						db.Execute("delete * from  " & TABLE & " where  st='" & Replace(Trim(station3.Text), "'", "''") & "'; ")
						If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, convertstring("Warning", params.lang)) : TypicalList_ClickEvent(TypicalList, New System.EventArgs()) : Exit Sub
						Clear1()
						' Only row 0 has its 12 cells blanked; middle rows and the last row keep
						' their grid text after the records are gone.
						If Not (TypicalList.row = TypicalList.Rows - 1) And (TypicalList.row <> 0) Then
							
						ElseIf TypicalList.row = 0 Then 
							For i As Short = 0 To 11
								TypicalList.col = i
								TypicalList.Text = ""
							Next 
						End If
						TypicalList_ClickEvent(TypicalList, New System.EventArgs())
					End If
					
				End If
			Case 43 To 57
				' Key codes 43 to 57 in column 2 set FLAG5.
				If TypicalList.col = 2 Then FLAG5 = True
		End Select
	End Sub
	
	''' <summary>
	''' Enter adds a row and gives each new blank row the key "r" &amp; INDEX6 in column 11,
	''' incrementing INDEX6 first, so with INDEX6 = 4 the next key is r5; the counter is then
	''' written back to params.TypicIndex.
	''' </summary>
	Private Sub TypicalList_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles TypicalList.KeyPressEvent
		Dim c1 As Short
		Dim params As GeneralParameters.Parameters
		On Error GoTo k
		GlobalParams.GeneralParam.readparameters(params)
		With TypicalList
			c1 = .col

			Select Case EventArgs.KeyAscii
				Case 13
					Fillnum10(TypicalList)
					' Sorting happens only when Enter is pressed in column 1.
					If .col = 1 Then Sort88(TypicalList)
					' On the next-to-last row two keys can be handed out: one for the current row
					' if column 11 is blank, and one for the row below.
					If .row = .Rows - 2 Then
						.AddItem("", 0)
						If .TextMatrix(.row, 11) = "" Then
							INDEX6 = INDEX6 + 1
							.col = 11
							.Text = "r" & INDEX6
							.col = c1
						End If
						.row = .row + 1
						INDEX6 = INDEX6 + 1
						.col = 11
						.Text = "r" & INDEX6
						.col = c1
					Else
						.AddItem("", .row)
						If .TextMatrix(.row, 11) = "" Then
							INDEX6 = INDEX6 + 1
							.col = 11
							.Text = "r" & INDEX6
							.col = c1
							.row = .row + 1
						End If
					End If

					' Keeps the cursor within five rows of the top visible row.
					If .row >= .TopRow + 5 Then .TopRow = .TopRow + 1
				Case 43 To 57
					If .col = 2 Then FLAG5 = True
					.Redraw = True
				Case Else
					.Redraw = True
			End Select

		End With
		' Reached only without an error; the k label exits without saving, so an INDEX6 increment
		' made before the error is not stored.
		params.TypicIndex = INDEX6
		GlobalParams.GeneralParam.writeparameters(params)
		Exit Sub
k:
		Dim answr As Object = 0
	End Sub
	
	''' <summary>
	''' Reloads the section only while the Up or Down arrow is physically held (GetAsyncKeyState
	''' negative), and only when the row differs from the last one loaded (row1).
	''' </summary>
	Private Sub TypicalList_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.RowColChange
		Dim c As Object
		Dim c1, row6 As Short
		If GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Up) < 0 Then
			c1 = TypicalList.col
			row6 = TypicalList.row
			If row1 = TypicalList.row Then Exit Sub
			row1 = TypicalList.row
			TypicalList.col = 0
			' Text comparison, so a case-only difference in the section name does not trigger a
			' reload.
			If CurrentSect <> Trim(TypicalList.Text) Then
				SND = 5
				Clear1()
				CurrentSect = TypicalList.Text
				Name1.Text = CurrentSect
				station3.Text = TypicalList.TextMatrix(TypicalList.row, 11)
				TypicalList.col = 0
				station2.Text = TypicalList.Text
				CurrentSect = station2.Text
				Me.Text = "Typical sections - Section's number : " & CurrentSect
				FillSidesTYP()
				CurrentRow.Text = CStr(TypicalList.row)
				Dim grid As Object
				Dim TABLE As String = "Tbasin1"
				grid = TpDes
				' Tbasin1 fills TpDes and Tstructure1 fills TpStruc, both through FillAllTbls2 on
				' the same db.
				FillAllTbls2(db, TABLE, grid)
				FillSidesTYP()
				grid.Redraw = True
				TABLE = "Tstructure1"
				grid = TpStruc
				FillAllTbls2(db, TABLE, grid)
				ShowTypical()
				grid.Redraw = True
				' The loading steps move the grid cursor, so the saved column and row are put
				' back.
				TypicalList.col = c1
				TypicalList.row = row6
				TypicalList.Redraw = True
			End If
		End If
	End Sub
	
	Private Sub TypicalList_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.SelChange
		PaintROW(TypicalList, (2), (0))
	End Sub
	
	''' <summary>
	''' Enter moves focus along TYRCUT, TYRFILL, TYLCUT; any other key marks the current section as
	''' changed in the database and in SectionsList column 15.
	''' </summary>
	Private Sub TYRCUT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYRCUT.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			TYRFILL.Focus()
		Else
			FLAG10 = True
			UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
			SectionsList.TextMatrix(SectionsList.row, 15) = True
		End If
		' The character goes back unchanged, so Handled is set only when the typed character is
		' code 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Same as TYRCUT, along the chain TYRCUT1, TYRFILL1, TYLCUT1.
	''' </summary>
	Private Sub TYRCUT1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYRCUT1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			TYRFILL1.Focus()
		Else
			FLAG10 = True
			UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
			SectionsList.TextMatrix(SectionsList.row, 15) = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub TYRFILL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYRFILL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
			TYLCUT.Focus()
		Else
			FLAG10 = True
			UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
			SectionsList.TextMatrix(SectionsList.row, 15) = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub TYRFILL1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TYRFILL1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
			TYLCUT1.Focus()
		Else
			FLAG10 = True
			UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
			SectionsList.TextMatrix(SectionsList.row, 15) = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Column 1 shows its own text as the tooltip; column 6 shows column 7's text and hides the
	''' combo box.
	''' </summary>
	Private Sub Util_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Util.ClickEvent
		With Util
			If .col = 1 Then
				.ToolTipText = .Text
			ElseIf .col = 6 Then 
				ToolTip1.SetToolTip(Util, .TextMatrix(.row, 7))
				cmbUtil.Visible = False
			Else
				.ToolTipText = ""
			End If
		End With
	End Sub
	
	''' <summary>
	''' Double-clicking column 6 lays cmbUtil over the cell. Cell positions are in twips (1440 per
	''' inch), so at 96 DPI TWIPSPERPIXEL is 15 and a CellTop of 300 twips becomes 20 pixels, less 3
	''' to line up the box.
	''' </summary>
	Private Sub Util_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Util.DblClick
		Try
			If Util.col = 6 Then
				Dim TWIPSPERPIXEL As Single
				TWIPSPERPIXEL = 1440 / Util.DeviceDpi
				' GlRow records which Util row the combo box is editing.
				GlRow = Util.row
				cmbUtil.Visible = True
				cmbUtil.Top = (Util.Top + Util.CellTop / TWIPSPERPIXEL) - 3
				cmbUtil.Left = Util.Left + Util.CellLeft / TWIPSPERPIXEL
				cmbUtil.SelectedIndex = -1
				cmbUtil.Width = Util.CellWidth / TWIPSPERPIXEL - 19
				cmbUtil.Visible = True
				Util.col = 1
				cmbUtil.BringToFront()
			Else
				Util.Focus()
				cmbUtil.Visible = False
			End If
		Catch ex As Exception

		End Try
	End Sub
	
	''' <summary>
	''' The row is stored first and restored at the end, so these branches leave the cursor on the
	''' same row.
	''' </summary>
	Private Sub Util_KeyDownEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Util.KeyDownEvent
		Dim row1 As Short
		row1 = Util.row
		Fillnum10(Util)
		With Util
			Select Case EventArgs.KeyCode
				Case 46
					Fillnum10(Util)
					FLAG10 = True
					UpdateSectionUpdateField(CurrentSect, (True), Globalvalue, db)
					SectionsList.TextMatrix(SectionsList.row, 15) = True
					.Redraw = False
					' Deleting in column 6 clears both column 6 and its column 7 companion, and
					' UtilRowBlockClick records the row.
					If .col = 6 Then
						.TextMatrix(row1, 6) = ""
						.TextMatrix(row1, 7) = ""
						UtilRowBlockClick = row1
					ElseIf .col = 0 And .Rows = 2 Then 
						.col = 0
					End If
				' Codes 16, 189, 8 and 27 are ignored.
				Case 16, 189, 8, 27
				Case Else
					' Outside column 0, codes 45 to 57 mark the section as changed and set FLAG5;
					' in column 0 a digit or letter sends the cursor to column 8.
					If Util.col <> 0 Then
						If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 Then
							FLAG10 = True
							UpdateSectionUpdateField(CurrentSect, (True), Globalvalue, db)
							SectionsList.TextMatrix(SectionsList.row, 15) = True
							FLAG5 = True
						End If
					Else
						If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 Or EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90 Then
							Util.col = 8
						End If
					End If
			End Select
			.row = row1
			.Redraw = True
		End With
	End Sub
	
	''' <summary>
	''' Enter steps across a row from column 1 to column 6, then to column 1 of the next row,
	''' scrolling once that row is seven or more rows below the top.
	''' </summary>
	Private Sub Util_KeyPressEvent(ByVal Sender As Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Util.KeyPressEvent
		With Util
			UnameChange = True
			Select Case EventArgs.KeyAscii
				Case 13
					If .col = 6 Then
						If (Util.col = 6) Then
							If Util.row < Util.Rows - 1 Then
								Util.row = Util.row + 1
								Util.col = 1
								If Util.row >= Util.TopRow + 7 Then
									Util.TopRow = Util.TopRow + 1
									Util.Refresh()
								End If
							End If
						Else
							.col = 1
							If .row <> .Rows - 1 Then .row = .row + 1
							Fillnum10(Util)
						End If
						Exit Sub
					Else
						If .col = 5 Then
							.col = 6
							Fillnum10(Util)
						ElseIf .col = 4 Then 
							.col = 5
							Fillnum10(Util)
						ElseIf .col = 3 Then 
							.col = 4
						ElseIf .col = 2 Then 
							.col = 3
						ElseIf .col = 1 Then 
							.col = 2
						ElseIf .col = 0 Then 
						End If
						' Enter in column 0 adds a row; on the next-to-last row it inserts at
						' index 0 and moves the cursor down one.
						If Util.row = Util.Rows - 2 And .col = 0 Then
							Util.AddItem("", 0)
							Util.row = Util.row + 1
						Else
							If Util.col = 0 Then
								Util.AddItem("", Util.row)
							End If
						End If
						Fillnum10(Util)
						Util.Redraw = True
					End If
			End Select
		End With
	End Sub
	
	''' <summary>
	''' Maps the current Util column to a field name in colL, puts the row, value, column 1 name and
	''' column 2 offset into shared variables, and passes them to GetUtilSCREEN and SendForAll.
	''' </summary>
	Private Sub UTIL_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Util.mnuSendto
		roww = Util.row
		Vall8 = Util.Text
		Coll8 = Util.TextMatrix(Util.row, 1)
		colL = ""
		Cursor.Current = System.Windows.Forms.Cursors.Default
		Select Case Util.col
			Case 0 To 0
			Case 1
				colL = "name1"
			Case 2
				colL = "offset"
			Case 3
				colL = "elev"
			Case 4
				colL = "depth"
			Case 5
				colL = "diam"
			Case 6
				colL = "block"
		End Select
		
		roww = Util.row
		If Util.col = 6 Then
			' For column 6 the value sent is column 7's text, the same text shown as its tooltip.
			Vall8 = Util.TextMatrix(Util.row, 7)
		Else
			Vall8 = Util.Text
		End If
		Coll8 = Util.TextMatrix(Util.row, 1)
		offsetUtil = Util.TextMatrix(Util.row, 2)
		GetUtilSCREEN(CopyUtil)
		' Column 3 (elev) is captured but not passed to SendForAll.
		If Util.col = 3 Then
		Else
			SendForAll(Util)
		End If
	End Sub
	
	Private Sub VScroll1_Change(ByVal newScrollValue As Integer)
		Pic.VerticalScroll(newScrollValue)
	End Sub
	
	''' <summary>
	''' The result comes back through ROW5, not the return value. A positive xx5 scans column 1 from
	''' row 42 to row 80 for the first empty cell; if none is empty, ROW5 ends at 81. Zero gives 41.
	''' A negative value simulates Enter at row 40, column 0, on Basin or Structure_Renamed and
	''' gives 40.
	''' </summary>
	Public Function FindRow(ByRef ob1 As Object, ByRef xx5 As Single, ByRef ROW5 As Short) As Object
		ob1.Col = 1
		If xx5 > 0 Then
			For INDEX As Object = 42 To 80
				
				ob1.row = INDEX
				If ob1.Text = "" Then
					ROW5 = ob1.row
					Exit For
				Else
					ob1.row = ob1.row + 1
					ROW5 = ob1.row
				End If
			Next 
		Else
			If xx5 = 0 Then
				ROW5 = 41
			Else
				ob1.row = 40
				ob1.Col = 0
				' ob1's name chooses the grid that gets the simulated Enter; any name other than
				' basin goes to Structure_Renamed.
				If UCase(ob1.Name) = UCase("basin") Then
					Basin_KeyPressEvent(Basin, New SDFGrid.SDFlexGrid.KeyPressEventArgs((13)))
				Else
					Structure_Renamed_KeyPressEvent(Structure_Renamed, New SDFGrid.SDFlexGrid.KeyPressEventArgs((13)))
				End If
				ROW5 = 40
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Each grid is cut to one row and regrown to 82, so rows 0 to 81 exist (FindRow uses rows 40
	''' to 81), and its view is scrolled to row 38. The side text boxes are then blanked and
	''' Fillnums runs.
	''' </summary>
	Public Sub Clear1()
		Exist.Redraw = False
		Basin.Redraw = False
		Structure_Renamed.Redraw = False
		TpDes.Rows = 1
		TpDes.Rows = 82
		TpDes.TopRow = 38
		TpStruc.Rows = 1
		TpStruc.Rows = 82
		TpStruc.TopRow = 38
		Exist.Rows = 1
		Exist.Rows = 82
		Exist.TopRow = 38
		Basin.Rows = 1
		Basin.Rows = 82
		Basin.TopRow = 38
		Basin.Refresh()
		Structure_Renamed.Rows = 1
		Structure_Renamed.Rows = 82
		Structure_Renamed.TopRow = 38
		LL.Text = ""
		LR.Text = ""
		DisL.Text = ""
		DisL1.Text = ""
		WidL.Text = ""
		RL.Text = ""
		RR.Text = ""
		DisR.Text = ""
		DisR1.Text = ""
		WidR.Text = ""
		DepthLF.Text = ""
		DepthLC.Text = ""
		DepthRF.Text = ""
		DepthRC.Text = ""
		FrSecEdL.Text = ""
		FrSecEdR.Text = ""
		SlLC.Text = ""
		SrLC.Text = ""
		SlRF.Text = ""
		SrRF.Text = ""
		DRF.Text = ""
		DhR.Text = ""
		DLF.Text = ""
		SlLF.Text = ""
		SrLF.Text = ""
		DhL.Text = ""
		Fillnums()
	End Sub
	
	''' <summary>
	''' With or without an error, the command bars are laid out again, ctlPictureBox is taken off
	''' the form and its image cleared.
	''' </summary>
	Public Sub SetColorsFromLayers(ByRef index1 As Short)
		On Error GoTo L01
		Dim color As Object = index1
		Select Case index1
			Case 7
				color = Color8.GL
			Case 8
				color = Color8.DL
			Case 9
				color = Color8.sl
		End Select

		CommandBars1.RecalcLayout()
		CommandBars1_ResizeEvent(CommandBars1, New EventArgs)
		Me.Controls.Remove((ctlPictureBox))
		ctlPictureBox.Image = Nothing
		Exit Sub
L01: 
		Me.Controls.Remove((ctlPictureBox))
		ctlPictureBox.Image = Nothing
	End Sub

	''' <summary>
	''' Sets Max5 over SideSlope column 0, Left55 over columns 1 and 2, and Right55 over columns 3
	''' and 4. The last two assignments chain them edge to edge: with SideSlope.Left = 100 and
	''' ColWidth(0) = 60, Max5.Left rounds to 100, its width to 60, and Left55 starts at 160.
	''' </summary>
	Public Sub Order5()
		On Error GoTo k2
		SideSlope.Refresh()

		Left55.Left = SideSlope.Left + SideSlope.ColWidth(0)
		Left55.Width = CInt(SideSlope.ColWidth(1) + SideSlope.ColWidth(2) + 0.6)
		Right55.Left = CInt(SideSlope.Left + SideSlope.ColWidth(0) + SideSlope.ColWidth(1) + SideSlope.ColWidth(2) + 0.33)
		Right55.Width = SideSlope.ColWidth(3) + SideSlope.ColWidth(4)
		Max5.Left = SideSlope.Left + 0.33
		Max5.Width = SideSlope.ColWidth(0) - 0.33
		Max5.Visible = True
		Left55.Left = Max5.Left + Max5.Width
		Right55.Left = Left55.Left + Left55.Width

		Exit Sub
' A layout error leaves the labels as they are and exits.
k2:
		Dim wid55 As Object = 0

	End Sub

End Class

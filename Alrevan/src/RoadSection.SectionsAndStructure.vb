' Handles grid events for the cross-section editor. When arrow keys move the section list to
' another row, the handler reloads that section's name, station, elevation, side,
' exist/structure/basin, utility and land data, then draws it in a mode stored on the road's
' roadslist record. The structure grid handlers float a Cost or Strlay editor over columns 4 or 9,
' and flag the section as changed on editing keys through FLAG5, FLAG10, list column 15 and
' UpdateSectionUpdateField. GlRow, set when a column-4 cell is entered, tells the Enter handler
' where to place Cost. Structure rows are treated as two blocks split at row 41.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
	
	Private Sub SectionsList_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.RowColChange
		Dim Rs As GeneralParameters.Parameters
		Dim Utility As Utilit
		Dim Land As Develop
		' Any error ends the handler with a message; a failure partway leaves the screen
		' partly reloaded.
		On Error GoTo L0
		' GetAsyncKeyState returns a negative value while a key is held, so this runs only for
		' rows reached with Down or Up; a row change by mouse reloads nothing.
		If GetAsyncKeyState(System.Windows.Forms.Keys.Down) < 0 Or GetAsyncKeyState(System.Windows.Forms.Keys.Up) < 0 Then
			Dim Rows As Short
			Dim Col As Short
			Dim Found As Object
			Found = CBool(False)
			Col = SectionsList.col
			Rows = SectionsList.row
			' row1 keeps the last handled row, so repeated events for the same row return at once.
			If row1 = SectionsList.row Then Exit Sub
			row1 = SectionsList.row
			' The grid's Text follows the current column: column 1 is read for the name, 2 for the
			' station and 3 for the elevation; the user's column is put back afterwards.
			SectionsList.col = 1
			If CurrentSect <> VB.Trim(SectionsList.Text) Then
				SND = 5
				CurrentSect = SectionsList.Text
				Name1.Text = CurrentSect
				SectionsList.col = 2
				station2.Text = MyCsng(ConvertPoint(SectionsList.Text))
				Me.Text = "Cross sections - Section's Name : " & CurrentSect
				CurrentRow.Text = CStr(SectionsList.row)
				Name1.Visible = True
				If NoDes = False Then
					SectionsList.col = 3
					Elevation1.Text = SectionsList.Text
					Me.Text = "Cross sections - Section's Name : " & CurrentSect & "   /Elevation: " & makestring(CDbl(MyCsng(SectionsList.Text)), False)
				End If
				FillSides()
				Clear1()
				FillAllTbls(db, "exist1", Exist)
				FillAllTbls(db, "STRUCTURE1", Structure_Renamed)
				FillAllTbls(db, "BASIN1", Basin)
				SectionsList.col = Col
				FillRD("")
				FillLD("")
				updateallslopes(Basin)
				updateallslopes(Structure_Renamed)
				' Shrinking Util to one row and growing it back to eight drops the previous
				' section's utility rows before new values are written.
				Util.Rows = 1
				Util.Rows = 8
				GetUtil(Globalvalue, MyCsng(ConvertPoint(station2.Text)), Utility)
				PutUtilSCREEN(Utility)
				Fillnum10(Util)
				GetLand(Globalvalue, MyCsng(ConvertPoint(station2.Text)), Land)
				PutLandSCREEN(Land)
				' Single quotes in the road name are doubled so they cannot end the SQL string
				' literal.
				Rs5 = db.OpenRecordset("select  * from roadslist WHERE roadname='" & VB.Replace(VB.Trim(RoadNames(Roadselect.Text)), "'", "''") & "'")
				' dese picks the drawing: 0 uses Drawsect. Null is filled from the general
				' parameters' DesOrE and saved, so with DesOrE 1 it stores 1 and calls
				' DrawsectE(Tab). Any other value uses DrawsectE, and a null Tab is first saved as
				' "110".
				If Not IsDBNull(Rs5.Fields("dese").Value) AndAlso Rs5.Fields("dese").Value = 0 Then
					Drawsect()
				Else
					If IsDBNull(Rs5.Fields("dese").Value) Then
						GlobalParams.generalParam.readparameters(Rs)
						Rs5.Edit()
						Rs5.Fields("dese").Value = Rs.DesOrE
						Rs5.Update()
						Select Case Rs.DesOrE
							Case 0
								Drawsect()
							Case 1
								DrawsectE(Rs5.Fields("Tab").Value)
						End Select
					Else
						If Not (IsDBNull(Rs5.Fields("Tab").Value)) Then
							DrawsectE(Rs5.Fields("Tab").Value)
						Else
							Rs5.Edit()
							Rs5.Fields("Tab").Value = "110"
							Rs5.Update()
							DrawsectE("110")
						End If
					End If
				End If
				Rs5.Close()
			End If
			' Runs even when the section did not change: the view's scroll, zoom and row paint are
			' reset on every arrow move to a new row.
			SectionsList.col = Col
			VScroll1.Value = 0
			HScroll1.Value = 0
			Pic.ZoomExtents()
			Pic.Regen(0)
			PaintROW(SectionsList, 2, 0)
		End If
		
		Exit Sub
L0:
		MsgBox(Err.Description)
	End Sub
	Private Sub SectionsList_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.SelChange
	End Sub
	Private Sub SideSlope_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SideSlope.mnuSendto
		roww = SideSlope.row
		Dim I As Object
		With SideSlope
			' Each data row's five columns (height, two left slopes, two right slopes) go into the
			' CopyVar arrays at the same index before SendForAll.
			For I = 1 To .Rows - 1
				.row = I
				CopyVar.height1(I) = .TextMatrix(I, 0)
				CopyVar.Lslope1(I) = .TextMatrix(I, 1)
				CopyVar.Lslope2(I) = .TextMatrix(I, 2)
				CopyVar.Rslope1(I) = .TextMatrix(I, 3)
				CopyVar.Rslope2(I) = .TextMatrix(I, 4)
			Next I
		End With
		SendForAll(SideSlope)
	End Sub
	Private Sub Structure_Renamed_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.ClickEvent
		Dim fineRow As Object
		If Structure_Renamed.row <> 0 Then fineRow = True Else fineRow = False
		' For a column-4 cell starting with 5 or 6, the tooltip shows column 5 of that row; the
		' column is switched briefly to read it.
		If (VB.Left(Structure_Renamed.Text, 1) = "5" Or VB.Left(Structure_Renamed.Text, 1) = "6") And Structure_Renamed.col = 4 Then
			Structure_Renamed.col = 5
			Structure_Renamed.ToolTipText = Structure_Renamed.Text
			Structure_Renamed.col = 4
		Else
			Structure_Renamed.ToolTipText = ""
		End If
	End Sub
	Private Sub Structure_Renamed_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.DblClick
		Try
			Dim GridScale As Single
			If Structure_Renamed.col = 4 Then
				' 1440 twips per inch over the DPI gives twips per pixel, converting cell
				' positions to pixels; at 96 DPI the scale is 15, so CellTop 300 becomes 20.
				GridScale = (1440 / Structure_Renamed.DeviceDpi)
				GlRow = Structure_Renamed.row
				' DontSort stays True while the Cost editor is open and is cleared when another
				' column is double-clicked.
				DontSort = True
				Cost.Top = Structure_Renamed.Top + Structure_Renamed.CellTop / GridScale - 3
				Cost.Left = Structure_Renamed.Left + Structure_Renamed.CellLeft / GridScale
				Cost.Width = (Structure_Renamed.CellWidth / GridScale) - 19
				Cost.Visible = True
				Cost.BringToFront()
				Strlay.Visible = False
			ElseIf Structure_Renamed.col = 9 Then
				GridScale = (1440 / Structure_Renamed.DeviceDpi)
				Strlay.Visible = True
				Strlay.Top = Structure_Renamed.Top + Structure_Renamed.CellTop / GridScale - 3
				Strlay.Left = Structure_Renamed.Left + Structure_Renamed.CellLeft / GridScale
				Strlay.Width = (Structure_Renamed.CellWidth / GridScale) - 19
				Strlay.Visible = True
				Strlay.BringToFront()
				Cost.Visible = False
				DontSort = False
			Else
				Structure_Renamed.Focus()
				Cost.Visible = False
				DontSort = False
				Strlay.Visible = False
			End If
		Catch ex As Exception

		End Try
	End Sub
	Private Sub Structure_Renamed_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Structure_Renamed.EnterCell
		If Structure_Renamed.col = 4 Then GlRow = Structure_Renamed.row
	End Sub
	Private Sub Structure_Renamed_KeyDownEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Structure_Renamed.KeyDownEvent
		' Redraw is off during the edit and turned back on at the end to avoid flicker.
		Structure_Renamed.Redraw = False
		Select Case EventArgs.KeyCode
			Case System.Windows.Forms.Keys.Delete
				FLAG10 = True
				UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
				SectionsList.TextMatrix(SectionsList.row, 15) = True
				FLAG5 = True
				With Structure_Renamed
					Dim Row As Short
					Dim Col As Short

					' Col holds the current row here and is written back at the end.
					Col = .row
					' In column 0, Delete keeps both blocks the same size. Deleting row 10 removes
					' it and inserts a blank at row 1, so rows 1-9 shift down and rows 11-40 stay
					' put. Rows from 42 get their blank at row 80. Row 41 is cleared instead, with
					' its column 0 reset to "0".
					If .col = 0 Then
						If Not (.row > 40) Then
							Row = .row
							.RemoveItem(Row)
							.AddItem("", 1)
							Fillnums()
						ElseIf Not .row < 42 Then
							Row = .row
							.RemoveItem(Row)
							.AddItem("", 80)
							Fillnums()
						ElseIf .row = 41 Then
							For I As Integer = 1 To .Cols - 1
								.TextMatrix(41, I) = ""
							Next
							.TextMatrix(41, 0) = "0"
						End If
					Else
						' In any other column, Delete only blanks the current cell.
						.Text = ""
					End If
					.row = Col

				End With

			Case System.Windows.Forms.Keys.Escape
				Cost.Visible = False
				Strlay.Visible = False
				Structure_Renamed.Focus()
			' These keys flag the section as changed without editing the grid here.
			Case System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys.ShiftKey, 189
				FLAG10 = True
				UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
				SectionsList.TextMatrix(SectionsList.row, 15) = True
				FLAG5 = True
			Case Else
				If Structure_Renamed.col <> 0 Then
					' Codes 45 to 57 include the digit keys; in column 0 a digit or letter jumps
					' to column 7 instead.
					If EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57 Then
						FLAG5 = True
						FLAG10 = True
						UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
						SectionsList.TextMatrix(SectionsList.row, 15) = True
					End If
				Else
					If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= Asc("A") And EventArgs.KeyCode <= Asc("Z")) Then
						Structure_Renamed.col = 7
					End If
				End If
		End Select

		Structure_Renamed.Redraw = True

	End Sub
	Public Sub Structure_Renamed_KeyPressEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Structure_Renamed.KeyPressEvent
		Dim t As Short
		With Structure_Renamed
			.Redraw = False
			Select Case EventArgs.KeyAscii
				' Enter moves across columns 1, 2, 3 and recomputes slopes at each step.
				Case System.Windows.Forms.Keys.Enter
					Dim Row As Short
					Row = .row
					If .col = 3 Then
						updatebyslope(Structure_Renamed, False)
						updateallslopes(Structure_Renamed)
						.col = 1
						' From column 3 the row moves down, or up for rows 2-40 when EleDH is 1.
						' TopRow scrolls by one when the new row would leave view.
						If .row < .Rows - 1 And .row > 1 Then
							If .row < 41 And EleDH = 1 Then
								.row = .row - 1
								If .TopRow = .row + 1 Then
									.TopRow = .TopRow - 1
								End If
							Else
								.row = .row + 1
								If .TopRow = .row - 7 Then
									.TopRow = .TopRow + 1
								End If
							End If
						End If
						.Redraw = True
						' Returns before the row is restored below, so the move stays.
						Exit Sub
					ElseIf .col = 2 Then
						.col = 3
						updateallslopes(Structure_Renamed)
					ElseIf .col = 1 Then
						updateallslopes(Structure_Renamed)
						updatebyslope(Structure_Renamed, False)
						.col = 2
					ElseIf .col = 0 Then
						' Column 0 removes row 1, or row 81 for the lower block, and inserts a
						' blank at the current row, keeping each block's row count.
						If Not (.row > 40) Then
							t = .row
							.RemoveItem(1)
							.AddItem("", t)
							Fillnums()
						ElseIf Not .row < 42 Then
							t = .row
							.RemoveItem(81)
							.AddItem("", t)
							Fillnums()
						End If
					' Opens Cost on the row saved in GlRow; the Tab keystroke moves focus on from
					' the grid.
					ElseIf .col = 4 And Structure_Renamed.row <> 41 Then
						Structure_Renamed.row = GlRow
						Cost.Visible = True
						DontSort = True
						Dim GridScale As Single
						GridScale = (1440 / Structure_Renamed.DeviceDpi)
						Cost.Top = Structure_Renamed.Top + Structure_Renamed.CellTop / GridScale - 3
						Cost.Left = Structure_Renamed.Left + Structure_Renamed.CellLeft / GridScale
						Cost.Width = (Structure_Renamed.CellWidth / GridScale) - 19
						System.Windows.Forms.SendKeys.Send("{Tab}")
						Cost.BringToFront()
					End If
					' Every Enter path except the column-3 move leaves the grid on its starting
					' row.
					.row = Row
			End Select
			.Redraw = True
		End With
	End Sub
End Class

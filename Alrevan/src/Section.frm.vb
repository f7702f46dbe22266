' Responds to a road being picked in Roadselect1 by reading that road's settings from the
' roadslist table, filling the TypicalList grid from the road's own Tnames table and restoring the
' selection of the lc list. It then writes the current road back through GlobalParams. Key
' handlers on the StructInsert grid delete or shift rows inside two blocks split at row 41. They
' also mark the current section as changed, both in the database and in column 15 of SectionsList.
' Other handlers set that update column, find the last filled value in Exist, and place the Co
' combo over column 4 of the Basin grid.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
	Public WithEvents StructInsert As SDFGrid.SDFlexGrid
	
	Public Sub Roadselect1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect1.SelectedIndexChanged
		
		'saves the indexes of the combos and indexes of relative tables
Dim myparameters As GeneralParameters.Parameters
Dim ADODB As Object
Dim K As Object
Dim FFF As Short
		
On Error GoTo Errorhandler

        ' INDEX6 starts from the stored TypicIndex, grows for each grid row that gets a generated
        ' name below, and is written back at the end.
        GlobalParams.generalParam.readparameters(myparameters)
		INDEX6 = (myparameters.TypicIndex)
		
		Pic.Clear()

        ' The road name is mapped through RoadNames and trimmed, and its single quotes are doubled
        ' so the SQL literal stays valid.
        ADODB = db.OpenRecordset("select * from roadslist WHERE roadname='" & Replace(Trim(RoadNames(Roadselect1.Text)), "'", "''") & "'")

        ' Only a project whose folder name, the text after the last backslash, is "prototype" uses
        ' the stored parameters. Other projects split the road's param text: characters 1, 2 and 3
        ' each give one value, and everything from character 4 on goes to STEP6. For example,
        ' "1102.5" yields "1", "1", "0" and "2.5".
        If Mid(trueproject, InStrRev(trueproject, "\") + 1) = "prototype" Then
            EACH0 = myparameters.Attach6
            Each1 = myparameters.Each1
            EaCH2 = myparameters.EaCH2
            STEP6 = myparameters.Step1
        Else
            If Not IsDBNull(ADODB.fields("param").value) Then
                EACH0 = MyCsng(Mid(ADODB.fields("param").value, 1, 1))
                Each1 = MyCsng(Mid(ADODB.fields("param").value, 2, 1))
                EaCH2 = MyCsng(Mid(ADODB.fields("param").value, 3, 1))
                STEP6 = MyCsng(Mid(ADODB.fields("param").value, 4))
            End If
        End If
		
		' A road without a dese value gets the DesOrE default saved into its record.
		If Not IsDBNull(ADODB.fields("dese").value) Then
			K = 0
		Else
			ADODB.edit()
            ADODB.fields("dese").value = myparameters.DesOrE
			ADODB.update()
		End If
		
		FFF = EleDH
        TypicalList.Visible = True
		TypicalList.BringToFront()
        ' Globalvalue becomes the prefix of the Tnames table name and the key of the second
        ' roadslist query. With no record it keeps its previous value.
        If ADODB.RecordCount > 0 Then
            Globalvalue = ADODB.Fields(0).Value
        End If
		ADODB.Close()
		ADODB = Nothing
		AddToDB()
		CreateTypical(Globalvalue)
		TypicalList.row = 1
		TypicalList.col = 1
		GetLength(dist2)
Dim c As Object
		c = Nothing
Dim b1 As String
Dim A1 As Object
		b1 = Trim(Globalvalue) & "Tnames"
		A1 = db.CreateQueryDef("", "select distinct *  from " & b1 & "  ORDER BY INDEXPUT")
		c = A1.OpenRecordset
        ' DAO counts only visited records, so moving to the last record makes RecordCount the full
        ' number of records.
        If c.RecordCount > 0 Then c.MoveLast() : c.MoveFirst()
		A1.Close()
		A1 = Nothing
		AddTosmooth()
Dim ii As Object
Dim i As Short
		With TypicalList
			.Rows = 1
			' With zero or one record, the grid gets a single row holding 0 and the dist2 text.
			' Records whose field 2 is null are skipped but still passed by MoveNext.
			If c.RecordCount > 1 Then
				For ii = 0 To c.RecordCount - 1
					If Not IsDBNull(c.Fields(2).value) Then
						.Rows = .Rows + 1
						.row = .Rows - 1
						.col = 1
						If Not IsDBNull(c.Fields(0).value) Then
							.Text = c.Fields(0).value
						End If
						.col = 2
						If Not IsDBNull(c.Fields(1).value) Then
							.Text = c.Fields(1).value
						End If
						.col = 0
						For i = 3 To 11
							.col = i
							If Not IsDBNull(c.Fields(i).value) Then
								.Text = c.Fields(i).value
							End If
							' An empty column 11 gets a generated name: with INDEX6 at 5 the row
							' gets "r6".
							If .TextMatrix(.row, 11) = "" And i = 11 Then INDEX6 = INDEX6 + 1 : .TextMatrix(.row, 11) = "r" & CStr(INDEX6)
						Next i
					End If
					c.MoveNext()
				Next ii
			Else
				If .Rows = 1 Then .Rows = 2

				.TextMatrix(1, 1) = CStr(0)
				.TextMatrix(1, 2) = dist2.Text
			End If
			' Guarantees the grid ends with an empty row by appending one when the last row's
			' column 1 is filled.
			If .Rows = 1 Then .Rows = 2
			.row = .Rows - 1
			.col = 1
			If .Text <> "" Then .AddItem("")
			.col = 1
		End With
		
		c.Close()
		c = Nothing
		
		TypicalList.row = 1
		' Selecting row 1 and calling the click handler directly loads the first typical as if the
		' user had clicked it.
		TypicalList_ClickEvent(TypicalList, New System.EventArgs())
		
		ADODB = db.OpenRecordset("select * from roadslist  where road='" & Replace(Globalvalue, "'", "''") & "' ")
		
Dim cmbEx As String
		If Not IsDBNull(ADODB.fields("ExtractLayer").value) Then
			cmbEx = ADODB.fields("ExtractLayer").value
		End If
		ADODB.Close()
		ADODB = Nothing
		
Dim index As Object
		For index = 0 To lc.Items.Count - 1
			lc.SetSelected(index, False)
		Next index
		If cmbEx <> "" Then
Dim j As Object
Dim K0 As Object
			' ExtractLayer holds comma-separated names, and a name is matched only when a comma
			' follows it. K0 starts at zero, so the first name begins at character 1; for "A,B,"
			' both A and B are selected.
			For j = 1 To Len(cmbEx)
				If Mid(cmbEx, j, 1) = "," Then
					For index = 0 To lc.Items.Count - 1
						If Trim(VB6.GetItemString(lc, index)) = Trim(Mid(cmbEx, (K0 + 1), (((j - K0) - 1)))) Then lc.SetSelected(index, True)
					Next index
					K0 = j
				End If
			Next j
		End If
		CurrentRoad = Roadselect1.SelectedIndex
		currentroadname = VB6.GetItemString(Roadselect1, CurrentRoad)
		myparameters.currentroadname = currentroadname
		myparameters.CurrentRoad1 = CurrentRoad
		myparameters.TypicIndex = INDEX6
		GlobalParams.generalParam.writeparameters(myparameters)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
Errorhandler: 
		' Any failing statement is skipped and execution continues after it.
		Resume Next
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub StructInsert_KeyDownEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles StructInsert.KeyDownEvent
		
		'if we press del it deletes one row
Dim rw As Short
Dim RWW As Short
Dim CF As Short
		
		With StructInsert
			.Redraw = False
			CF = EventArgs.KeyCode
			Select Case CF
				' Delete marks the section as changed before editing. In column 0, a row in 1–40
				' is removed and a blank row is inserted at row 1. A row from 42 on gets its blank
				' inserted at row 81, so each block keeps its row count. Row 41 is only cleared,
				' with "0" in column 0. In other columns only the cell is emptied.
				Case System.Windows.Forms.Keys.Delete 'Delete keys
					FLAG10 = True
					UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
					SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
					
					RWW = .row
					If .col = 0 Then
						If .row <= 40 Then
							rw = .row
							.RemoveItem(rw)
							.AddItem("", 1)
							Fillnums()
						ElseIf .row >= 42 Then 
							rw = .row
							.RemoveItem(rw)
							.AddItem("", 81)
							Fillnums()
						ElseIf .row = 41 Then
Dim J As Integer
							For J = 1 To .Cols - 1
								.TextMatrix(41, (J)) = ""
							Next J
							.TextMatrix(41, 0) = "0"
						End If
					Else
						.Text = ""
					End If
					.row = RWW
					.row = RWW
				Case Else
					If .col = 0 Then
						' Key codes 45–57 and 65–90 typed in column 0 move entry to column 3. In
						' other columns, codes 45–57 mark the section as changed.
						If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Or (EventArgs.KeyCode >= 65 And EventArgs.KeyCode <= 90) Then .col = 3
					Else
						If (EventArgs.KeyCode >= 45 And EventArgs.KeyCode <= 57) Then
							FLAG10 = True
							UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
							SectionsList.TextMatrix(SectionsList.row, 15) = CStr(True)
						End If
					End If
			End Select
			.Redraw = True
		End With
	End Sub
	
	Private Sub StructInsert_KeyPressEvent(ByVal Sender As System.Object, ByVal EventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles StructInsert.KeyPressEvent
Dim K As Short
Dim rw As Short
		
		With StructInsert
			.Redraw = False
			K = EventArgs.KeyAscii
			Select Case K
				' Return steps across columns 1, 2 and 3. From column 3, after the slope updates,
				' it moves up when the row is above 41 and EleDH is 1, otherwise down. TopRow
				' scrolls when the new row would leave the seven visible rows. This branch exits
				' early, so it skips the restore to yy.
				Case System.Windows.Forms.Keys.Return
					yy = .row
					If .col = 3 Then
						updatebyslope(StructInsert, False)
						updateallslopes(StructInsert)
						
						.col = 1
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
						Exit Sub
					ElseIf .col = 2 Then 
						.col = 3
						updateallslopes(StructInsert)
					ElseIf .col = 1 Then 
						updateallslopes(StructInsert)
						updatebyslope(StructInsert, False)
						.col = 2
					ElseIf .col = 0 Then 
						' In column 0, Return removes row 1 or row 81 and inserts a blank at the
						' current row, shifting that block's contents down by one.
						If .row <= 40 Then
							rw = .row
							.RemoveItem(1)
							.AddItem("", rw)
							Fillnums()
						ElseIf .row >= 42 Then 
							rw = .row
							.RemoveItem(81)
							.AddItem("", rw)
							Fillnums()
						End If
					End If
					.row = yy
				Case Else
			End Select
			.Redraw = True
		End With
	End Sub
	Private Sub StructInsert_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StructInsert.mnuSendto
		If LeftT.SelectedIndex = 2 Then
			' A layer name is taken only on tab 2 and only when the combo's selection is past the
			' first item. typeLayer 2 and nameLayer hold only during SendForAll and are reset
			' afterwards.
			If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 Then nameLayer = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
		End If
		typeLayer = 2
		SendForAll(StructInsert)
		nameLayer = ""
		typeLayer = -1
	End Sub

	
	Public Sub UpdateAllUpdateColumns(ByRef update_Renamed As Boolean)
On Error GoTo Errorhandler
Dim A As Object
		For A = 1 To SectionsList.Rows - 1
			SectionsList.TextMatrix(A, 15) = CStr(update_Renamed)
		Next A
		Exit Sub
Errorhandler: 
		Debug.Print(Err.Description)
	End Sub
	
	''' <summary>
	''' Indexes 1 to numC of rows are read, and an entry equal to 2 marks the SectionsList row of
	''' the same index.
	''' </summary>
	Public Sub UpdateUpdateColumn(ByRef numC As Short, ByRef rows() As Short)
On Error GoTo Errorhandler
Dim A As Object
		
		For A = 1 To numC
			If rows(A) = 2 Then
				SectionsList.TextMatrix(A, 15) = CStr(True)
			End If
		Next A
		Exit Sub
Errorhandler: 
		Debug.Print(Err.Description)
	End Sub
''' <summary>
''' Scans column 1 of Exist upward from the last row and stores the first non-empty value in
''' MaxTopo, then leaves the grid on column 0.
''' </summary>
Public Function LastTopo() As Object
		Exist.row = Exist.Rows - 1
		Exist.col = 1
Dim K As Object
		For K = 1 To Exist.Rows - 1
			If Exist.Text <> "" Then
				MaxTopo = MyCsng(MyCsng(Exist.Text))
				Exit For
			Else
				Exist.row = Exist.row - 1
			End If
		Next K
		Exist.col = 0
	End Function
	Public Sub Basin_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.ClickEvent
Dim ValueExist As Object
		
		If Basin.row <> 0 Then
			ValueExist = True
		Else
			ValueExist = False
		End If
		' In column 4, a cell starting with 5 or 6 shows the column 5 text as its tooltip.
		If (VB.Left(Basin.Text, 1) = "5" Or VB.Left(Basin.Text, 1) = "6") And Basin.col = 4 Then
			Basin.col = 5
			Basin.ToolTipText = Basin.Text
			Basin.col = 4
		Else
			Basin.ToolTipText = ""
			Exit Sub
		End If
	End Sub
	

	
	Private Sub Basin_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.DblClick
		Try
			If Basin.col = 4 Then
Dim parX As Single
				' parX is twips per pixel. At 96 DPI it is 15, so a CellLeft of 1500 twips places
				' the combo 100 pixels in.
				parX = 1440 / Basin.DeviceDpi
				GlRow = Basin.row
				Co.Visible = True
				DontSort = True
				Co.Top = Basin.Top + Basin.CellTop / parX - 3
				Co.Left = Basin.Left + Basin.CellLeft / parX
				
				' The combo's selected index is the first character of the cell, and GlRow records
				' which row it edits.
				Co.SelectedIndex = MyCsng(VB.Left(Basin.Text, 1))
				Co.Width = Basin.CellWidth / parX - 19
				Co.Visible = True
				Basin.col = 1
				Co.BringToFront()
			Else
				Basin.Focus()
				FLG1 = 1
				Co.Visible = False
				DontSort = False
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub Basin_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Basin.EnterCell
		' Keeps GlRow on the row whose column 4 was last entered.
		If Basin.col = 4 Then GlRow = Basin.row
	End Sub
End Class

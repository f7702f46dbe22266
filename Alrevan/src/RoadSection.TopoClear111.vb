' Option Compare Text makes every string "=" and "<>" in this file case-insensitive, including the
' "SlopeStrip" test and the column-11 code checks. The code does three jobs for the road section
' form: it empties the data of the tab chosen in LeftT and saves that state, it loads a .tml
' template into the selected typical section, and it saves the current tables as a .tml template.
' Loading and saving share lastFileName and lastDirect, so each dialog opens where the other last
' left off. Both also set Senders to 1 before they move data.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Empties the tab picked by LeftT after the user confirms, then recounts and stores the
	''' emptied state. When an insert layer is picked in cmbInsertLayersL, only that layer's grid is
	''' emptied. Otherwise the tab's main grid is emptied and every layer is refilled.
	''' </summary>
	Public Sub TopoCLEAR111()
		' A failing statement reports its error and leaves the sub, so a failed delete or grid
		' call does not reach Fillnums and writetoDB.
		On Error GoTo EndSub
		Dim ExistText, DesText As String
		Dim i As Object
		Dim j, Response As Object
		Dim TableName As String
		Dim EqCode As Object
		Dim AppArray(80) As Single
		Dim RetArrayDestination(80) As Single
		Dim Back As Object
		Dim Params As GeneralParameters.Parameters
		' Params supplies .lang, which convertstring uses to translate the warning texts.
		generalParam.readparameters(Params)
		With Params
			' Index 0 and -1 both mean no particular layer is selected, so those cases take their
			' label from WhichTable instead of the combo item.
			If (cmbInsertLayersL.SelectedIndex <> 0) And (cmbInsertLayersL.SelectedIndex <> -1) Then
				ExistText = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
			Else
				Call WhichTable(DesText, ExistText, EqCode)
			End If
			' Nothing is deleted or reset unless the user answers OK. Cancel leaves both the form
			' and the database as they were.
			Response = MsgBox(convertstring("About to erase current  section's", .lang) & "  " & ExistText & "  data  !! ", MsgBoxStyle.OkCancel, convertstring("warning", .lang))
			If Response = MsgBoxResult.Ok Then 
				TableName = Globalvalue & DesText
				' The row delete runs only when there is a station and no layer is selected. That
				' is also the only path where WhichTable was called, so TableName is built from
				' DesText only after that call.
				If (station2.Text) _
									<> "" And (cmbInsertLayersL.SelectedIndex = 0 Or cmbInsertLayersL.SelectedIndex = -1) Then
					
					' Single quotes in the station are doubled so the SQL literal stays intact.
					' For example, station 12'5 is matched as '12''5' against the trimmed st
					' column.
					db.Execute("delete * from  " & TableName & " where trim(st)=" & " '" & Replace(Trim(station2.Text), "'", "''") & "'")
				End If
				Select Case LeftT.SelectedIndex
					
					Case 0
						If (cmbInsertLayersL.SelectedIndex <> 0) _
										And Not (cmbInsertLayersL.SelectedIndex = - 1) Then
							' Setting Rows to 1 and then back to 82 discards the contents of every
							' row after the first. TopRow 38 then scrolls the view to that row.
							ExistInsert.Rows = 1
							ExistInsert.Rows = 82
							ExistInsert.TopRow = 38
							If VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex) = "SlopeStrip" Then
								
							End If
							' By this point the grid is already emptied, so PutSectLayers gets an
							' empty grid along with the station, the layer name and the tab index
							' as a Short.
							PutSectLayers(Globalvalue, ExistInsert, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex), CShort(LeftT.SelectedIndex))
						Else 
							Exist.Rows = 1
							Exist.Rows = 82
							Exist.TopRow = 38
						End If
					Case 1
						If (cmbInsertLayersL.SelectedIndex <> 0) _
										And Not (cmbInsertLayersL.SelectedIndex = - 1) Then
							DesInsert.Rows = 1
							DesInsert.Rows = 82
							DesInsert.TopRow = 38
							PutSectLayers(Globalvalue, DesInsert, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex), CShort(LeftT.SelectedIndex))
						Else 
							Basin.Rows = 1
							Basin.Rows = 82
							Basin.TopRow = 38
							
							' Index 0 is the "no layer" entry, so the loop starts at 1. With 4
							' items, j runs 1, 2, 3. DesInsert is emptied before each call, so no
							' layer sees rows left over from the previous one.
							For j = 1 To cmbInsertLayersL.Items.Count - 1
								DesInsert.Rows = 1
								DesInsert.Rows = 82
								DesInsert.TopRow = 38
								PutSectLayers(Globalvalue, DesInsert, station2.Text, VB6.GetItemString(cmbInsertLayersL, j), CShort(LeftT.SelectedIndex))
							Next 
							' The cut and fill boxes for this tab are cleared too, so they do not
							' show figures for the emptied grids.
							CutLeft1.Text = ""
							FillLeft1.Text = ""
							CutRight1.Text = ""
							FillRight1.Text = ""
						End If
					Case 2
						If (cmbInsertLayersL.SelectedIndex <> 0) _
										And Not (cmbInsertLayersL.SelectedIndex = - 1) Then
							StructInsert.Rows = 1
							StructInsert.Rows = 82
							StructInsert.TopRow = 38
							PutSectLayers(Globalvalue, StructInsert, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex), CShort(LeftT.SelectedIndex))
						Else 
							Structure_Renamed.Rows = 1
							Structure_Renamed.Rows = 82
							Structure_Renamed.TopRow = 38
							
							' This loop works the same way as the one for tab 1, but on
							' StructInsert. Each layer from index 1 onward gets a freshly emptied
							' grid.
							For j = 1 To cmbInsertLayersL.Items.Count - 1
								StructInsert.Rows = 1
								StructInsert.Rows = 82
								StructInsert.TopRow = 38
								PutSectLayers(Globalvalue, StructInsert, station2.Text, VB6.GetItemString(cmbInsertLayersL, j), CShort(LeftT.SelectedIndex))
							Next 
							CutLeft2.Text = ""
							CutRight2.Text = ""
							FillLeft2.Text = ""
							FillRight2.Text = ""
						End If
					Case 3
						LL.Text = ""
						LR.Text = ""
						WidL.Text = ""
						DisL.Text = ""
						DisL1.Text = ""
						DisLF.Text = ""
						DepthLC.Text = ""
						DepthLF.Text = ""
						DhL.Text = ""
						OffsL.Text = ""
						SlLC.Text = ""
						SlLF.Text = ""
						SrLC.Text = ""
						SrLF.Text = ""
						FrSecEdL.Text = ""
						DLF.Text = ""
						' AppArray and RetArrayDestination are local arrays of 81 Singles (indexes
						' 0 to 80). They start at zero and are reused across the eight FillDes
						' calls, and case 4 repeats the same sequence.
						Call FillDes(AppArray, RetArrayDestination, 1, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 2, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 3, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 5, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 79, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 78, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 77, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 75, Basin, Structure_Renamed)
						' This flag records that the left ditch was cleared. Case 4 sets the
						' matching right-side flag.
						ChangeLDitchInCross = True
						
					Case 4
						RL.Text = ""
						RR.Text = ""
						WidR.Text = ""
						DisR.Text = ""
						DisR1.Text = ""
						DisRF.Text = ""
						DepthRC.Text = ""
						DepthRF.Text = ""
						DhR.Text = ""
						OffsR.Text = ""
						SlRC.Text = ""
						SlRF.Text = ""
						SrRC.Text = ""
						SrRF.Text = ""
						FrSecEdR.Text = ""
						DRF.Text = ""
						Call FillDes(AppArray, RetArrayDestination, 1, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 2, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 3, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 5, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 79, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 78, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 77, Basin, Structure_Renamed)
						Call FillDes(AppArray, RetArrayDestination, 75, Basin, Structure_Renamed)
						ChangeRDitchInCross = True
						
					Case 5
						' Setting row and col selects a cell, and Text then writes into that cell.
						' Only rows 2, 3, 5 and 6, columns 1 to 3, are blanked, so every other row
						' keeps its contents.
						Berma1.row = 2
						For i = 1 To 3
							Berma1.col = i
							Berma1.Text = ""
						Next 
						Berma1.row = 3
						For i = 1 To 3
							Berma1.col = i
							Berma1.Text = ""
						Next 
						Berma1.row = 5
						For i = 1 To 3
							Berma1.col = i
							Berma1.Text = ""
						Next 
						Berma1.row = 6
						For i = 1 To 3
							Berma1.col = i
							Berma1.Text = ""
						Next 
					Case 6
						' Shrinking to one row and growing back empties all data rows. SideSlope
						' ends with 6 rows and Util with 8.
						SideSlope.Rows = 1
						SideSlope.Rows = 6
						
					Case 7
						Util.Rows = 1
						Util.Rows = 8
					Case 8
						' Only columns 1 and 2 of rows 1 to 3 are blanked.
						Land.TextMatrix(1, 1) = ""
						Land.TextMatrix(1, 2) = ""
						Land.TextMatrix(2, 1) = ""
						Land.TextMatrix(2, 2) = ""
						Land.TextMatrix(3, 1) = ""
						Land.TextMatrix(3, 2) = ""
					Case 9
						' This clears the same rows as Berma1, 2, 3, 5 and 6, but across four
						' columns.
						Beside1.row = 2
						For i = 1 To 4
							Beside1.col = i
							Beside1.Text = ""
						Next 
						Beside1.row = 3
						For i = 1 To 4
							Beside1.col = i
							Beside1.Text = ""
						Next 
						Beside1.row = 5
						For i = 1 To 4
							Beside1.col = i
							Beside1.Text = ""
						Next 
						Beside1.row = 6
						For i = 1 To 4
							Beside1.col = i
							Beside1.Text = ""
						Next 
					Case 10
						EdgeSlopes.row = 2
						For i = 1 To 3
							EdgeSlopes.col = i
							EdgeSlopes.Text = ""
						Next 
						EdgeSlopes.row = 3
						For i = 1 To 3
							EdgeSlopes.col = i
							EdgeSlopes.Text = ""
						Next 
						EdgeSlopes.row = 5
						For i = 1 To 3
							EdgeSlopes.col = i
							EdgeSlopes.Text = ""
						Next 
						EdgeSlopes.row = 6
						For i = 1 To 3
							EdgeSlopes.col = i
							EdgeSlopes.Text = ""
						Next 
				End Select
				' These calls run after whichever case was taken, so the emptied grids are
				' recounted first and then written out by writetoDB.
				Fillnums()
				writetoDB()
				Basin.Redraw = True
				Structure_Renamed.Redraw = True
				Pavement.Redraw = True
				Exist.Redraw = True
				StructInsert.Redraw = True
				DesInsert.Redraw = True
				ExistInsert.Redraw = True
			End If
		End With
		Exit Sub
EndSub: 
		' The error is reported and the sub leaves, so the grids' Redraw settings are not restored
		' on this path.
		MsgBox(Err.Description, MsgBoxStyle.Critical)
		Exit Sub
		Back = 0
	End Sub
	''' <summary>
	''' Loads a chosen template file into the selected typical section, stores it, and reselects the
	''' row that was active before.
	''' </summary>
	Public Sub LoadFromEx()
		On Error GoTo EndSub
		Dim Answer, i As String
		Dim Sect As SectAll2
		Dim NewSect As NewSectAll2
		Dim SS As Short
		Senders = 1
		Senders = 1
		' If the current row's column-11 code is empty or the same as the row above, FILLcODE runs
		' before anything is loaded.
		If (TypicalList.TextMatrix(CInt(TypicalList.row), 11)) _
						= "" Or (TypicalList.TextMatrix(TypicalList.row - 1, 11)) = (TypicalList.TextMatrix(TypicalList.row, 11)) Then FILLcODE()
		' SS holds the current row so the same row can be reselected once the list is rebuilt.
		SS = TypicalList.row
		OpenFileDialog1.FileName = ""
		OpenFileDialog1.Filter = "Roads Template (*.Tml)|*.tml"
		OpenFileDialog1.FilterIndex = 2
		lastDirect = AppPath & "\Templates"
		OpenFileDialog1.InitialDirectory = lastDirect
		If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			sFileName = OpenFileDialog1.FileName
			Answer = Microsoft.VisualBasic.Right(sFileName, 3)
			lastFileName = sFileName
			' lastDirect keeps the leading part of the path, dropping GetDir's count plus one
			' character. For example, with a 10-character path and a count of 5, it keeps 10 - 5 -
			' 1 = 4 characters.
			lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
			Me.Refresh()
			Me.Refresh()
			' The template is read and placed only when FilterIndex reads 1. writetoDB2 and the
			' refresh below run either way.
			If OpenFileDialog1.FilterIndex = 1 Then
				' cut_point's result is the name passed to ReadTemplate. SaveEx appends ".tml" to
				' the same kind of result when it checks whether a file exists.
				i = cut_point(sFileName)
				Call ReadTemplate(Sect, NewSect, i)
				Call PutSec(Sect, NewSect, 5)
			End If
			' After the data is stored, the old row is restored and the click handler is fired by
			' hand, so the views that depend on the selection reload from it.
			writetoDB2()
			UpdateDBTPSections()
			TpStruc.Redraw = True
			TypicalList.row = SS
			
			Call TypicalList_ClickEvent(TypicalList, New System.EventArgs())
			
			' The progress bar on the ew form is set to full before ProgressBarFinish runs.
			My.Forms.ew.ProgressBar.Value = 100
			Call ProgressBarFinish()
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End If
		Exit Sub
EndSub: 
		MsgBox(Err.Description, MsgBoxStyle.Critical)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Builds a section from the current tables and writes it as a .tml template, asking before it
	''' overwrites an existing file.
	''' </summary>
	Public Sub SaveEx()
		Dim answer As String
		Dim respon As Object
		On Error GoTo endsub
		Dim Sect As SectAll2
		Dim NewSect As NewSectAll2
		' Both structures are initialised before GetSec fills them.
		Sect.Initialize()
		NewSect.Initialize()
		Dim Params As GeneralParameters.Parameters
		generalParam.readparameters(Params)
		With Params
' If the user declines to overwrite, control returns to this label and the save dialog opens
' again.
Line2: 
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			SaveFileDialog1.FileName = ""
			SaveFileDialog1.Title = convertstring("Save tables as typical section", .lang) & "  " & convertstring("file", .lang) & " "
			SaveFileDialog1.Filter = "Typical section (*.Tml)|*.tml"
			SaveFileDialog1.FilterIndex = 1
			SaveFileDialog1.FileName = lastFileName
			SaveFileDialog1.InitialDirectory = lastDirect
			' Cancel leaves before anything is written, and lastFileName and lastDirect stay
			' unchanged.
			If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
			lastFileName = SaveFileDialog1.FileName
			lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
			answer = cut_point(SaveFileDialog1.FileName)
			' Dir returns an empty string when no file matches, so a non-empty result means a file
			' with that name already exists.
			If Dir(answer & ".tml", FileAttribute.Normal) <> "" Then
				respon = MsgBox(convertstring("File name already exist!,overwrite?", .lang), MsgBoxStyle.YesNo, convertstring("Warning!", .lang))
				If respon = MsgBoxResult.No Then GoTo Line2
			End If
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			Me.Refresh()
			Senders = 1
			If SaveFileDialog1.FilterIndex = 1 Then
				answer = cut_point(SaveFileDialog1.FileName)
				Call GetSec(Sect, NewSect)
				' NewFormat is set after GetSec has filled Sect, just before the template is
				' written.
				Sect.NewFormat = True
				
				Call writetemplate(Sect, NewSect, answer)
			End If
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		End With
		Exit Sub
		
EndSub: 
		' Error 53 (file not found) resumes at the next statement. Code 32755 restores the cursor,
		' closes all files opened with FileOpen and leaves. Any other code restores the cursor,
		' reports the error and leaves.
		Select Case Err.Number 
			Case 53
				Resume Next
			Case 32755
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				FileClose()
				Exit Sub
			Case Else
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				MsgBox(Err.Description, MsgBoxStyle.Critical)
				Exit Sub
		End Select
	End Sub
End Class

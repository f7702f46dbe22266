' Builds and reports per-section data for a road: Put2t places label strings into column 4 of the
' obd grid next to matching station values; FillNodikur fills the section name and station arrays
' through SectArray and resets the NoDikur and NoSlopeStrip flag arrays to False at that size;
' FillNodikurShow reads those flags and writes a bordered text report to file channel 7, then
' shows it in greport. FillNodikurShow indexes the flag arrays from 1 to nry, so it expects
' FillNodikur to have run first with the same nry.
Option Explicit On

Partial Module ROADS
	Sub Put2t(ByRef t22() As String, ByRef st22() As Single)
		Dim ii As Object
		Dim counter As Short
		Dim found As Boolean
		Dim indx As Short
		On Error GoTo L0
		With obd
			For ii = 1 To obd.rows - 1
				' Column 4 is blanked on every row first, so rows that receive no label end up
				' empty.
				obd.TextMatrix(ii, 4) = ""
			Next ii
			' Labels are placed only when the grid's name is "design", in any letter case;
			' otherwise the column is just cleared.
			If UCase(.Name) = UCase("design") Then
				For ii = 1 To obd.rows - 1
					.row = ii
					' Rows whose label gives zero from PortVal are skipped.
					If PortVal(t22(ii)) <> 0 Then
						If Single.Parse(.TextMatrix(ii, 1)) = st22(ii) Then
							obd.TextMatrix(ii, 4) = t22(ii)
						Else
							' The row's own station does not match, so the first row whose column
							' 1 equals the wanted station gets the label instead. Blank column 1
							' cells are not parsed.
							For counter = 1 To obd.rows - 1
								If obd.TextMatrix(counter, 1) <> "" Then
									If st22(ii) = Single.Parse(obd.TextMatrix(counter, 1)) Then
										found = True
										indx = counter
										Exit For
									End If
								End If
							Next counter
							If found Then
								.TextMatrix(indx, 4) = t22(ii)
								found = False
							Else
								' With no matching station, the label stays on its own row only
								' when the arrays are exactly as long as the grid.
								If UBound(st22) = .rows - 1 Then
									.TextMatrix(ii, 4) = t22(ii)
								Else
									.TextMatrix(ii, 4) = ""
								End If
							End If
						End If
					End If
				Next ii
			End If
		End With
		Exit Sub
L0:
		' Error 9 (subscript out of range) grows both arrays to the grid's last row index, keeping
		' their contents. Resume Next then moves on to the statement after the one that failed,
		' for this and any other error.
		If Err.Number = 9 Then
			ReDim Preserve t22(obd.rows - 1)
			ReDim Preserve st22(obd.rows - 1)
		End If
		Resume Next
	End Sub
	Public Sub FillNodikur(ByRef Name1() As String, ByRef St1() As Single, ByRef nry As Short, Optional ByRef Road As String = "", Optional ByRef withstar As Boolean = False)
		If Road = "" Then
			Road = Globalvalue
		End If
		' Road falls back to Globalvalue when empty; because it is ByRef, the caller's variable
		' receives that value too.
		SectArray(Road, Name1, St1, nry, withstar)
		ReDim NoDikur(nry, 2)
		ReDim NoSlopeStrip(nry)
	End Sub
	Public Sub FillNodikurShow(ByRef Name1() As String, ByRef St1() As Single, ByRef nry As Short)
		On Error GoTo L1
		Dim i As Object
		Dim Outstr1 As String
		Dim Outstr2 As String
		Dim word1 As Object
		Dim word2 As Object
		Dim myprm As GeneralParameters.Parameters
		Dim j As Object
		Dim outstrarr() As String
		Dim slopestrip As Boolean
		ReDim outstrarr(nry)
		' Outstr1 collects the names flagged in NoDikur(i, 1), which the report prints as the left
		' side, and Outstr2 collects those in NoDikur(i, 2), the right side, as " , "-separated
		' lists.
		For i = 1 To nry
			If NoDikur(i, 1) Then
				If word1 = False Then
					Outstr1 = Outstr1 & Name1(i)
				Else
					Outstr1 = Outstr1 & " , " & Name1(i)
				End If
				word1 = True
			End If
			If NoSlopeStrip(i) Then
				outstrarr(i) = Name1(i)
				slopestrip = True
			End If
		Next i
		' The trailing comma gives every name a closing comma, so the split loop below finds each
		' one, the last included.
		If word1 = True Then
			Outstr1 = Outstr1 & ","
		End If
		For i = 1 To nry
			If NoDikur(i, 2) Then
				If word2 = False Then
					Outstr2 = Outstr2 & Name1(i)
				Else
					Outstr2 = Outstr2 & " , " & Name1(i)
				End If
				word2 = True
			End If
		Next i
		If word2 = True Then
			Outstr2 = Outstr2 & ","
		End If
		' No unclosed side and no slope-strip problem means no file and no dialog.
		If Outstr1 = "" And Outstr2 = "" And slopestrip = False Then Exit Sub
		On Error GoTo L0
		GlobalParams.generalParam.readparameters(myprm)
		Dim repexist As Boolean = dosntload("greport")
		If repexist = False Then greport.Close()
		'--------------
		FileClose(7)
		FileOpen(7, project & ".rd6", OpenMode.Output)
		stre1 = " +-------------------+-------------------+"
		stre2 = " |                   |                   |"
		If myprm.lang = 1 Then
			stre3 = " |     צד שמאל       |     צד ימין       |"
		Else
			stre3 = " |   Left side       |    Right side     |"
		End If
		If myprm.lang = 1 Then
			PrintLine(7, " אין סגירת דיקורים   ")
		Else
			PrintLine(7, " Unclosed sections")
		End If
		PrintLine(7)
		PrintLine(7, stre1)
		PrintLine(7, stre2)
		PrintLine(7, stre3)
		PrintLine(7, stre1)
		Dim place1, place2 As Object
		Dim str1 As String
		place1 = 1 : place2 = 1
		' word2 and word1 now hold comma positions. For example, with Outstr1 "A , B," the first
		' pass finds the comma at 3 and takes "A"; place1 becomes 4, and the next pass finds 7 and
		' takes "B". Each name is padded or cut to 10 characters and set at column 3 (left) or 23
		' (right).
		For i = 1 To nry
			str1 = stre2
			word2 = InStr(place1, Outstr1, ",")
			word1 = InStr(place2, Outstr2, ",")
			If word2 <> 0 Or word1 <> 0 Then
				If word2 <> 0 Then
					j = Space(10)
					j = LSet(Trim(Mid(Outstr1, place1, word2 - place1)), Len(j))
					Mid(str1, 3, 10) = j
				End If
				If word1 <> 0 Then
					j = Space(10)
					j = LSet(Trim(Mid(Outstr2, place2, word1 - place2)), Len(j))
					Mid(str1, 23, 10) = j
				End If
				PrintLine(7, str1)
			End If
			If word2 <> 0 Then
				place1 = word2 + 1
			End If
			If word1 <> 0 Then
				place2 = word1 + 1
			End If
		Next i
		PrintLine(7, stre1)
		PrintLine(7)
		PrintLine(7)
		If slopestrip = True Then
			stre1 = " +------------------+"
			stre2 = " |                  |"
			If myprm.lang = 1 Then
				stre3 = " |      שם חתך      |"
			Else
				stre3 = " |   Section name   |"
			End If
			If myprm.lang = 1 Then
				PrintLine(7, " בעיות בשיפועי מדרגות")
			Else
				PrintLine(7, " SlopeStrips problems")
			End If
			PrintLine(7)
			PrintLine(7, stre1)
			PrintLine(7, stre3)
			PrintLine(7, stre1)
			For i = 1 To nry
				str1 = stre2
				If NoSlopeStrip(i) Then
					j = Space(10)
					j = LSet(Trim(outstrarr(i)), Len(j))
					Mid(str1, 5, 10) = j
					PrintLine(7, str1)
				End If
			Next i
			PrintLine(7, stre1)
		End If
		PrintLine(7, "***")
		FileClose(7)
		loader = 16
		If slopestrip = True Then
			greport.Text = "Misclosure and SlopeStrips Report"
		Else
			greport.Text = "Misclosure Report"
		End If
		greport.ShowDialog()
		greport.Listnew.Focus()
		Exit Sub
L0:
		' Any error while writing the report closes channel 7 and shows the error text.
		j = 0
		FileClose(7)
		MsgBox(Err.Description)
		Exit Sub
L1:
		' An error before the report starts ends the sub without a message.
		j = 0
	End Sub

End Module

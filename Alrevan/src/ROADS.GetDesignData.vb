' Fills the caller's profile arrays from one of several design grids, chosen by WhatAmi: 0 reads
' Longtdu.Design, 1 and 2 read Longtdu.Design1, 3 reads nothing, and any other value reads
' Longtdu.AlternativeDes. Cells are read through the grid's shared row and col cursor, so every
' read sets both first. num2 returns the count of points, which are stored from index 1. The error
' handler lets bad cells be skipped and lets full arrays grow.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS
	
    
    Public Sub getdesigndata(ByRef lh() As Single, ByRef h() As Single, ByRef t2() As Single, ByRef num2 As Short, ByVal WhatAmi As Short, ByRef diam1() As Single, ByRef type1() As String, ByRef FirstIndex As Short, ByRef gaswallthick() As Single)
        Dim paras As GeneralParameters.Parameters
        Dim curg As Single
		Dim nextg As Single
		Dim m As Single
		Dim my1 As Single
		Dim my2 As Single
		Dim prevg As Single
		Dim prevx As Single
		'clear them
		On Error GoTo errorhandling
		' num2 rises only for rows with both column 1 and column 2 filled, so index 0 is never a
		' point.
		num2 = 0
		If Not lh Is Nothing Then
			Array.Clear(lh, 0, lh.Length)
		End If
		If h Is Nothing = False Then
			Array.Clear(h, 0, h.Length)
		End If
		If t2 Is Nothing = False Then
			Array.Clear(t2, 0, t2.Length)
		End If
		generalParam.readparameters(paras)
        Dim tempgrid As SDFGrid.SDFlexGrid
        Dim nrows As Short
        Dim I As Short
        If RoadsVAList.Sel3.SelectedIndex = 0 Then
            Call DelEmpty(Longtdu.Design)
        End If
		' A Gasstart of 0 counts as unset and becomes 1, so FirstIndex is then 1.
		If Longtdu.Gasstart = 0 Then
			Longtdu.Gasstart = 1
		End If
		FirstIndex = Longtdu.Gasstart
		
		Select Case WhatAmi
			Case 0
				tempgrid = Longtdu.Design
				generalParam.readparameters(paras)
				'redim the arrays
				ReDim lh(tempgrid.Rows - 1)
				ReDim h(tempgrid.Rows - 1)
				ReDim t2(tempgrid.Rows - 1)
				ReDim diam1(tempgrid.Rows - 1)
				ReDim type1(tempgrid.Rows - 1)
				ReDim gaswallthick(tempgrid.Rows - 1)
				nrows = tempgrid.Rows - 1
				For I = 1 To nrows
					tempgrid.row = I
					tempgrid.col = 1
					If tempgrid.Text = "" Then
					Else
						tempgrid.col = 2
						' A row with column 1 but an empty column 2 adds no point. Its column 4
						' value overwrites t2 of the latest point, or t2(0) if no point exists
						' yet.
						If tempgrid.Text = "" Then
							tempgrid.col = 4
							t2(num2) = MyCsng(tempgrid.Text)
						Else
							tempgrid.col = 1
							num2 = num2 + 1
							lh(num2) = MyCsng(tempgrid.Text)
							tempgrid.col = 2
							h(num2) = MyCsng(tempgrid.Text)
							
							If GlobalGas = 1 Then
								tempgrid.col = 5
								' m keeps the last non-empty column 5 value, so later rows with an
								' empty diameter still have one for the "d" case below.
								If tempgrid.Text = "" Then
								Else
									m = MyCsng(tempgrid.Text)
								End If
								diam1(num2) = MyCsng(tempgrid.Text)
								tempgrid.col = 6
								type1(num2) = tempgrid.Text
								If tempgrid.TextMatrix(tempgrid.row, 7) = "" Then
								Else
									gaswallthick(num2) = tempgrid.TextMatrix(tempgrid.row, 7)
								End If
							End If
							If GlobalGas = 1 Then
								tempgrid.col = 4
								If tempgrid.TextMatrix(tempgrid.row, 4) = "" Then
									tempgrid.col = 4
									t2(num2) = MyCsng(tempgrid.Text)
								Else
									' A column 4 value marked with d or D is a multiple of the
									' diameter. The last character is dropped and the number is
									' scaled by column 5, or by m, times 0.0254. For example, "3D"
									' with diameter 10 gives 3 × 10 × 0.0254 = 0.762.
									If InStr(1, tempgrid.Text, "d") Or InStr(1, tempgrid.Text, "D") Then
										If tempgrid.TextMatrix(tempgrid.row, 5) = "" Then
											t2(num2) = MyCsng(CDbl(Left(tempgrid.TextMatrix(tempgrid.row, 4), Len(tempgrid.TextMatrix(tempgrid.row, 4)) - 1)) * m * 0.0254)
										Else
											t2(num2) = MyCsng(CDbl(Left(tempgrid.TextMatrix(tempgrid.row, 4), Len(tempgrid.TextMatrix(tempgrid.row, 4)) - 1)) * MyCsng(tempgrid.TextMatrix(tempgrid.row, 5)) * 0.0254)
										End If
									Else
										tempgrid.col = 4
										t2(num2) = MyCsng(tempgrid.Text)
									End If
								End If
							Else
								' With RT2 = 1, column 4 is read. Otherwise column 6 is read, and
								' an empty or "0" value falls back to column 4.
								If paras.RT2 = 1 Then
									tempgrid.col = 4
								Else
									tempgrid.col = 6
								End If
								If (tempgrid.Text <> "") And (tempgrid.Text <> "0") Then
									t2(num2) = MyCsng(tempgrid.Text)
								Else
									tempgrid.col = 4
									t2(num2) = MyCsng(tempgrid.Text)
								End If
							End If
						End If
						
						' On interior rows only, t2 of the current point is scaled by the change
						' in slope. my1 is the slope from the previous row and my2 the slope to
						' the next row. For rows (0,0), (10,1) and (20,3), my1 = 0.1 and my2 =
						' 0.2, so t2 is multiplied by 0.1. When the column 1 difference is zero,
						' the earlier slope is kept.
						If paras.RT2 = 1 And GlobalGas = 0 Then
							If I > 1 And I < tempgrid.Rows - 1 Then
								tempgrid.row = I - 1
								tempgrid.col = 2
								prevx = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								prevg = MyCsng(tempgrid.Text)
								tempgrid.row = I
								tempgrid.col = 2
								curg = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								nextg = MyCsng(tempgrid.Text)
								If nextg - prevg <> 0 Then
									my1 = (curg - prevx) / (nextg - prevg)
								End If
								tempgrid.row = I
								tempgrid.col = 2
								prevx = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								prevg = MyCsng(tempgrid.Text)
								tempgrid.row = I + 1
								tempgrid.col = 2
								curg = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								nextg = MyCsng(tempgrid.Text)
								If nextg - prevg <> 0 Then
									my2 = (curg - prevx) / (nextg - prevg)
								End If
								t2(num2) = t2(num2) * Math.Abs(my2 - my1)
							End If
						End If
					End If
				Next I
			' Every row becomes a point with no empty checks. Only lh and h are filled, so the
			' other arrays keep their cleared or passed-in contents.
			Case 1, 2
				tempgrid = Longtdu.Design1
				'redim the arrays
				ReDim lh(tempgrid.Rows - 1)
				ReDim h(tempgrid.Rows - 1)
				nrows = tempgrid.Rows - 1
				For I = 1 To nrows
					tempgrid.row = I
					tempgrid.col = 1
					tempgrid.col = 2
					tempgrid.col = 1
					num2 = num2 + 1
					lh(num2) = MyCsng(tempgrid.Text)
					tempgrid.col = 2
					h(num2) = MyCsng(tempgrid.Text)
				Next I
			' The arrays stay as cleared above and num2 stays 0.
			Case 3
			Case Else
				' Same row rules as case 0, without the diameter, type and wall thickness columns.
				tempgrid = Longtdu.AlternativeDes
				'redim the arrays
				ReDim lh(tempgrid.Rows - 1)
				ReDim h(tempgrid.Rows - 1)
				ReDim t2(tempgrid.Rows - 1)
				generalParam.readparameters(paras)
				nrows = tempgrid.Rows - 1
				For I = 1 To nrows
					tempgrid.row = I
					tempgrid.col = 1
					If tempgrid.Text = "" Then
					Else
						tempgrid.col = 2
						If tempgrid.Text = "" Then
							tempgrid.col = 4
							t2(num2) = MyCsng(tempgrid.Text)
						Else
							tempgrid.col = 1
							num2 = num2 + 1
							lh(num2) = MyCsng(tempgrid.Text)
							tempgrid.col = 2
							h(num2) = MyCsng(tempgrid.Text)
							If paras.RT2 = 1 Then
								tempgrid.col = 4
							Else
								tempgrid.col = 6
							End If
							If (tempgrid.Text <> "") And (tempgrid.Text <> "0") Then
								t2(num2) = MyCsng(tempgrid.Text)
							Else
								tempgrid.col = 4
								t2(num2) = MyCsng(tempgrid.Text)
							End If
						End If
						
						If paras.RT2 = 1 And GlobalGas = 0 Then
							If I > 1 And I < tempgrid.Rows - 1 Then
								tempgrid.row = I - 1
								tempgrid.col = 2
								prevx = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								prevg = MyCsng(tempgrid.Text)
								tempgrid.row = I
								tempgrid.col = 2
								curg = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								nextg = MyCsng(tempgrid.Text)
								If nextg - prevg <> 0 Then
									my1 = (curg - prevx) / (nextg - prevg)
								End If
								tempgrid.row = I
								tempgrid.col = 2
								prevx = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								prevg = MyCsng(tempgrid.Text)
								tempgrid.row = I + 1
								tempgrid.col = 2
								curg = MyCsng(tempgrid.Text)
								tempgrid.col = 1
								nextg = MyCsng(tempgrid.Text)
								If nextg - prevg <> 0 Then
									my2 = (curg - prevx) / (nextg - prevg)
								End If
								t2(num2) = t2(num2) * Math.Abs(my2 - my1)
							End If
						End If
					End If
				Next I
		End Select
		Exit Sub
errorhandling: 
		Select Case VB.Err.Number
			' The failing statement is skipped, so a non-numeric cell leaves that entry at its
			' current value.
			Case 13 ' Type mismatch.
				Resume Next
			Case 9, 91 ' Array bounds exceeded.
				' All six arrays grow to num2 + 20 with their contents kept. Resume then retries
				' the statement that failed.
				ReDim Preserve lh(num2 + 20)
				ReDim Preserve h(num2 + 20)
				ReDim Preserve t2(num2 + 20)
				ReDim Preserve diam1(num2 + 20)
				ReDim Preserve type1(num2 + 20)
				ReDim Preserve gaswallthick(num2 + 20)
				Resume 
		End Select
    End Sub
End Module

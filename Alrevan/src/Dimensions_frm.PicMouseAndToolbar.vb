' Handles the wall dimensions form's drawing view, its erase buttons and its list of typical
' sections. When either mode box is on index 1 or 2, a click on the DXF view writes a station and
' elevation into the ob1 grid, and mouse moves draw a crossbox from the last entered point. Lastx1
' and Lasty1 hold that point, with -5000.55 meaning there is none, and new1 records whether the
' crossbox has been started since the last leave or scroll. The erase buttons clear the Dimen grid
' and delete the matching database rows. Clicking a TypicalList row reloads that section's
' dimensions and redraws the view from wall.dxf.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6.Support
Imports VB = Microsoft.VisualBasic
Partial Friend Class Dimensions_frm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Sets Lastx1 and Lasty1 from the ob1 grid, but only in mode 1 or 2. It keeps the grid's
	''' current column and restores it at the end.
	''' </summary>
	Function LastVal5(ByRef ob1 As Object) As Object
		On Error GoTo LastVal5Error
		If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox1.SelectedIndex = 1 Or Modebox1.SelectedIndex = 2 Then
			Dim i, p1, p2, a1, col1 As Object
			With ob1
				col1 = .Col
				If p1 Then
					.Col = 1
					Lastx1 = GlobalStringFunctions.ConvertPoint(.Text)
					.Col = 2
					If .Text <> "" Then
						' When ROADS.EleDH is 1 and RoadSection.Elevation1 is visible, the grid
						' holds a height above Elevation1, so that value is added to give the
						' elevation.
						If ROADS.EleDH = 1 And RoadSection.Elevation1.Visible Then
							Lasty1 = GlobalStringFunctions.ConvertPoint(.Text) + GlobalStringFunctions.ConvertPoint(RoadSection.Elevation1.Text)
						Else
							Lasty1 = GlobalStringFunctions.ConvertPoint(.Text)
						End If
					End If
				Else
					' Walks upward from row rows-2 and stops at the first row whose columns 1 and
					' 2 are both filled. Each row with an empty column 1 that it passes resets the
					' point to the -5000.55 marker.
					.row = .rows - 2
					.Col = 1
					For i = 1 To .rows - 2
						.Col = 1
						If .Text <> "" Then
							Lastx1 = GlobalStringFunctions.ConvertPoint(.Text)
							.Col = 2
							If .Text <> "" Then
								If ROADS.EleDH = 1 And RoadSection.Elevation1.Visible Then
									Lasty1 = GlobalStringFunctions.ConvertPoint(.Text) + GlobalStringFunctions.ConvertPoint(RoadSection.Elevation1.Text)
								Else
									Lasty1 = GlobalStringFunctions.ConvertPoint(.Text)
								End If
								Exit For
							End If
						Else
							Lastx1 = -5000.55
							Lasty1 = -5000.55
						End If
						.row = .row - 1
					Next i
				End If
				.Col = col1
			End With
		End If
		Exit Function
LastVal5Error: 
		' Error 13 (type mismatch) skips only the failing statement. Any other error leaves the
		' function.
		If Err.Number = 13 Then Resume Next
		Exit Function
		
	End Function
	
	
	Private Sub HScroll1_Change(ByVal newScrollValue As Integer)
		' Resetting new1 makes the next mouse move start the crossbox again from the last point,
		' in the scrolled drawing coordinates.
		Pic.HorizontalScroll((newScrollValue))
		new1 = False
	End Sub
	
	
	
	
	Private Sub Pic_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic.Leave
		Dim Z As Object
		' Leaving the view also resets new1, so the crossbox restarts when the mouse comes back.
		new1 = False
		Z = Pic.GetCurrentZoom(Left1, top1, Right1, bottom1)
	End Sub
	
	
	Private Sub pic_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseDownEvent) Handles Pic.MouseDownEvent
		On Error GoTo ErrHandlerq
		Dim Std As Short
		Dim cont As Boolean
		If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox1.SelectedIndex = 1 Or Modebox1.SelectedIndex = 2 Then
			Xuu = eventArgs.x
			Yuu = eventArgs.y
			' Button 2 does nothing in mode 1 or 2.
			If eventArgs.Button <> 2 Then
				Dim X As Single = Pic.IntToRealX(eventArgs.x)
				If Modebox.SelectedIndex = 1 Or Modebox1.SelectedIndex = 1 Then
					Dim g As Single = Pic.IntToRealX(eventArgs.x)
					RoadLongt.OnLong(Station, ele, nele, g, Ground)
					' In mode 1 the clicked Y is replaced by the drawing Y of Ground minus
					' Walls.Wbas2. Ground comes from RoadLongt.OnLong at the clicked station, so
					' the point lands on that level. Only the second assignment takes effect.
					eventArgs.y = Pic.CvtY((Ground - Walls.Wbas2) * 10)
					eventArgs.y = Pic.CvtY(Ground - Walls.Wbas2)
					Lasty1 = Ground
					
					LastTopo()
					LastVal5(ob1)
					xx = eventArgs.x
					yy = eventArgs.y
					' Closes the crossbox that Pic_MouseMoveEvent opened, unless no previous point
					' exists.
					If Lastx1 <> -5000.55 Then Pic.ZoomEnd()
					Xuu = eventArgs.x
					Yuu = eventArgs.y
					Exchange = True
					cont = False
					If Not cont Then
						' cont is False here, so the row always comes from FindRow, which looks it
						' up by the clicked station X.
						FindRow(ob1, X, Std)
						ob1.row = Std
					Else
						ob1.row = ob1.row + 1
					End If
					ob1.Col = 1
					Xuu = Pic.IntToRealX(eventArgs.x)
					
					Lastx1 = Xuu
					ob1.Text = GlobalStringFunctions.makestring(CDbl(Xuu), False)
					
					ob1.Col = 2
					Yuu = Pic.IntToRealY(eventArgs.y)
					' Column 2 stores the elevation, which is drawing Y plus Wbas2. For example,
					' with Wbas2 = 100, a click at drawing Y 2.5 stores 102.5.
					ob1.Text = GlobalStringFunctions.makeC((Yuu + Walls.Wbas2))
					
					If cont Then StopInsert5 = True : cont = False : Pic.ZoomEnd()
					' Lasty1 keeps that elevation form. Pic_MouseMoveEvent subtracts Wbas2 again,
					' turning 102.5 back into 2.5, before calling CvtY.
					Lasty1 = GlobalStringFunctions.makeC((Yuu + Walls.Wbas2))
				Else
					' In mode 2 a click zooms on the last point instead of entering data, then the
					' zoom function is set back to ZoomIn.
					Pic.ZoomInitiate(Lastx1, Lasty1)
					Pic.ZoomEnd()
					Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.jgDxfZoomIn
				End If
			End If
		Else
			Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.jgDxfZoomIn
			Pic.OnTheSpotZoom(eventArgs.x, eventArgs.y, eventArgs.Button)
		End If
		Exit Sub
' Any error ends the handler without a message.
ErrHandlerq: 
	End Sub
	
	Private Sub Pic_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseMoveEvent) Handles Pic.MouseMoveEvent
		On Error Resume Next
		Dim j0, i, ElevationLabel, StationLabel As Object
		' The section is drawn 1:1 (i : j0), as the clicks read it: elevation = drawing Y + Wbas2.
		i = 1 : j0 = 1
		If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox1.SelectedIndex = 1 Or Modebox1.SelectedIndex = 2 Then
			If Lastx1 <> -5000.55 Then
				' On the first move after new1 was reset, the zoom function switches to crossbox
				' and anchors the box at the last point. Each later move only updates the
				' feedback.
				If Not new1 Then
					new1 = True
					Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.jgDxfZoomCrossBox
					xx = (Pic.CvtX(Lastx1))
					yy = (Pic.CvtY(Lasty1 - Walls.Wbas2))
					' xx > -5000 keeps the -5000.55 marker from anchoring a box.
					If xx > -5000 Then Pic.ZoomInitiate((xx), (yy))
				End If
				Pic.ZoomFeedback(eventArgs.x, eventArgs.y)
			End If
		End If
		StationLabel.Caption = GlobalStringFunctions.makestring(Pic.IntToRealX(eventArgs.x), False)
		ElevationLabel.Caption = GlobalStringFunctions.makestring(Pic.IntToRealY(eventArgs.y) / 10 + Walls.Wbas2, False)
		If i / j0 <> 0 Then
			CoordCross.Text = "Station: "
			CoordCross.Text = CoordCross.Text & GlobalStringFunctions.makestring(Pic.IntToRealX(eventArgs.x), False) & ", "
			CoordCross.Text = CoordCross.Text & "Elevation: "
			CoordCross.Text = CoordCross.Text & GlobalStringFunctions.makestring(Pic.IntToRealY(eventArgs.y) / (i / j0) + Walls.Wbas2, False)
		End If
	End Sub
	
	Private Sub Toolbar3_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Erase_button.Click, Erase_All.Click
		Dim Button As System.Windows.Forms.ToolStripItem = eventSender
		Dim [iS], rw, Ans As Object
		Dim T As GeneralParameters.Parameters
		Dim i As Object
		Dim un As String
		On Error GoTo 10
		GlobalParams.generalParam.readparameters(T)
        Select Case Button.Name
            ' If the user cancels, this case simply ends without erasing anything.
            Case "Erase_button"
                DontDat = True
                Ans = MsgBox(MODULE11.convertstring("About to erase current Wall", T.lang) & " " & MODULE11.convertstring("Dimentions", T.lang) & "  " & MODULE11.convertstring("data", T.lang) & " !! ", MsgBoxStyle.OkCancel, MODULE11.convertstring("Warning!", T.lang))
                If Ans = MsgBoxResult.Ok Then
                    With Dimen
                        For rw = 2 To (.Rows - 1)
                            ' Row 7 of Dimen is never cleared. Only rows 2 to Rows-1 are emptied.
                            If rw <> 7 Then
                                .row = rw
                                For [iS] = 1 To 4
                                    .TextMatrix(rw, [iS]) = ""
                                Next [iS]
                            End If
                        Next rw
                        un = "walldimen"
                        ' Quotes in the wall name and station are doubled so they stay inside the
                        ' SQL string literals. Only this wall's rows for the current station are
                        ' deleted.
                        ROADS.db.Execute("delete * from " & un & " where wall='" & Replace(Walls2.SpecialValue, "'", "''") & "' and st='" & Replace(Trim(station3.Text), "'", "''") & "' ")
                    End With
                    ' Row 1 is cleared instead of removed, so the list always keeps one data row
                    ' under its header.
                    If TypicalList.row <> 1 Then
                        TypicalList.RemoveItem(TypicalList.row)
                    Else
                        For i = 0 To 5
                            TypicalList.TextMatrix(1, i) = ""
                        Next i
                    End If
                    un = Walls2.SpecialValue & "Wallnames"
                    ROADS.db.Execute("delete * from " & un & " where secindex='" & Replace(Trim(station3.Text), "'", "''") & "' ")
                End If
            Case "Erase_All"
                Ans = MsgBox(MODULE11.convertstring("About to erase current Wall", T.lang) & " " & MODULE11.convertstring("Dimentions", T.lang) & "  " & MODULE11.convertstring("data", T.lang) & " !! ", MsgBoxStyle.OkCancel, MODULE11.convertstring("Warning!", T.lang))
                If Ans = MsgBoxResult.Ok Then
                    With Dimen
                        For rw = 2 To (.Rows - 1)
                            If rw <> 7 Then
                                .row = rw
                                ' Erase_All clears only columns 1 and 2, while Erase_button clears
                                ' columns 1 to 4.
                                For [iS] = 1 To 2
                                    .TextMatrix(rw, [iS]) = ""
                                Next [iS]
                            End If
                        Next rw
                        un = "walldimen"
                        ROADS.db.Execute("delete * from " & un & " where wall='" & Replace(Walls2.SpecialValue, "'", "''") & "' ")
                    End With
                    ' Setting Rows to 1 and then 2 drops every entry and leaves one empty data
                    ' row.
                    TypicalList.Rows = 1
                    TypicalList.Rows = 2
                    un = Walls2.SpecialValue & "Wallnames"
                    ' No WHERE clause is used, so every row of this wall's Wallnames table is
                    ' deleted.
                    ROADS.db.Execute("delete * from " & un & " ")
                Else
                    Exit Sub
                End If
		End Select
		Exit Sub
10: 
		[iS] = 0
		' On error 3078 the handler calls Walls2.CreateWalls and Walls2.CreateWA2. Resume Next
		' then continues after the failing statement, so that statement is not retried.
		If Err.Number = 3078 Then Walls2.CreateWalls() : Walls2.CreateWA2()
		Resume Next
	End Sub
	
    Public Sub TypicalList_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.ClickEvent
		Dim Ind, Ind2, ANSim, j As Object
		Dim T As GeneralParameters.Parameters
		Dim X1, Y1 As Single
		Dim ANS$ = ""
		Dim FrontCr1(4), FrontCr2(4), FRONTst(4) As String
		Dim forepage0(4), forepage1(4), forepage2(4) As Single
		Dim FrontLevel1(4), FrontLevel2(4) As String
		Dim FrontGradoL(4), frontgardoR(4) As String
		Dim frontGLbase(4) As String
		Dim MaxGrad() As Single
		Dim nefront As Short
		On Error GoTo 10
		Dim Dummy() As String
		GlobalParams.generalParam.readparameters(T)
		PaintROW(TypicalList, 2, 0)
		' Grid repainting is held off until the end, and the error handler turns it back on too.
		TypicalList.Redraw = False
		Fillnum10new(TypicalList)
		' Column 5 of the clicked row holds the station. It goes into station3, which the erase
		' buttons also use as their key.
		station3.Text = TypicalList.TextMatrix(TypicalList.row, 5)
		ANS = station3.Text
		Ind2 = TypicalList.Text
		With Dimen
			For Ind = 2 To (.Rows - 1)
				If Ind <> 7 Then
					.row = Ind
					For Ind2 = 1 To 2
						.TextMatrix(Ind, Ind2) = ""
					Next Ind2
				End If
			Next Ind
		End With
		' The front arrays are declared with bound 4, so each has five slots, numbered 0 to 4.
		' GetWall22 fills them and they are passed on to Wdimension.
		GetWall22(FrontCr1, FrontCr2, FRONTst, FrontLevel1, FrontLevel2, forepage0, forepage1, forepage2, FrontGradoL, frontgardoR, frontGLbase)
		SectArray(Globalvalue, Dummy, MaxGrad, nefront, False)
		' Columns 1 and 2 are strings that are converted to Single here. If they are empty or not
		' numeric, error 13 skips the assignment.
		X1 = (TypicalList.TextMatrix(TypicalList.row, 1))
		Y1 = (TypicalList.TextMatrix(TypicalList.row, 2))
		Wdimension(X1, Y1, FrontCr1, FrontCr2, FRONTst, FrontLevel1, FrontLevel2, forepage0, forepage1, forepage2)
        ' The view is loaded from wall.dxf in the application folder only after Wdimension has
        ' been called.
        Pic.filename = AppPath & "\wall.dxf"

        Pic.Regen(0)
        Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.jgDxfZoomIn
        VScroll1.Value = 0
        ' Both scrollbars are reset and the drawing is zoomed to its extents, so the whole wall
        ' fits the view.
        HScroll1.Value = 0

        Pic.ZoomExtents()
        Pic.Regen(0)
		Pic.Refresh(1)
		SetColor1()
		TypicalList.Redraw = True
		Exit Sub
10: 
		ANSim = 0
		' Type mismatches resume straight away. Other errors re-enable grid redraw first, then
		' resume at the next statement.
		If Err.Number = 13 Then Resume Next
		TypicalList.Redraw = True
		Resume Next
	End Sub

End Class

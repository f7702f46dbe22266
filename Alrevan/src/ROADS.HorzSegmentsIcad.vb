' Runs one interactive horizontal-alignment editing command, chosen by A8, inside the host CAD
' document. It builds curves, clothoids or fillets between lines and arcs that the user picks.
' Most cases collect entities through HorzSegmentSelect and read numbers and an optional side
' point from the document's Utility prompts. They then pass these, with the drawing scale, to a
' RoadCenterLine fitting routine that reports its outcome in Res. On success a case deletes the
' ObjectsDel entries it replaces and imports PART_CL.DXF from AppPath. Failure codes become
' message boxes passed through convertstring with the configured language.
Partial Module ROADS
	''' <summary>
	''' A8 selects the command by matching a horzat member. A value that matches no case leaves Res
	''' at 0, so no message appears. The function never assigns its own name, so every path returns
	''' False, including cancels and successes.
	''' </summary>
	Function HorzSegmentsIcad(ByRef A8 As Short) As Boolean
		' This handler covers only the statements up to the parameter read. From the first On
		' Error Resume Next onward, runtime errors are skipped and execution continues with the
		' next statement.
		On Error GoTo problem
		Dim LineA As RoadEXTRAC.Rline, LineB As RoadEXTRAC.Rline, ArcA As RoadCenterLine.arcs, ArcB As RoadCenterLine.arcs
		Dim SnapString As String
		Dim SSname As Object, Res As Short, Cltin As Single, Rd As Single, Cltout As Single
		Dim Cltin2 As Single
		Dim Cltin3 As Single, PartLine As RoadCenterLine.PartCL
		Dim VVV As Object, Answ As String, Cen(2) As Double
		Dim scal As Single, ArcLine As RoadEXTRAC.Rline, NoArc As RoadCenterLine.arcs
		Dim par1 As GeneralParameters.Parameters
		Dim SelAnswer As String, SelObj As Object, SelIdx() As Short, SelObjs() As Object
		Dim PickX As Double, PickY As Double, PtX As Double, PtY As Double
		Dim Dirc As Short, OkCode As Object

		PartLine.Initialize()


		' par1 is filled by readparameters. Its ScaTA gives the scale handed to every fit routine,
		' and its lang selects the message text.
		GlobalParams.generalParam.readparameters(par1)
		scal = MODULE11.scale_c(par1.ScaTA)
		On Error Resume Next
		' Looking up a missing layer raises an error, which Resume Next turns into a nonzero
		' Err.Number. The next branch therefore adds HorzEdit the first time and reuses it on
		' later runs.
		SSname = MODULE11.icadDoc.Layers("HorzEdit")
		If Err.Number <> 0 Then
			SSname = MODULE11.icadDoc.Layers.Add("HorzEdit")
		End If
		' HorzEdit is made active and switched on, so entities created by this command land on a
		' visible layer.
		MODULE11.icadDoc.activelayer = SSname
		MODULE11.icadDoc.Layers.Item("HorzEdit").layeron = True
		RestoreACADWindow(10)
		On Error Resume Next
		Err.Clear()
		' GetAsyncKeyState returns a negative Short while Escape (virtual key 27) is held. A
		' cancel at this moment resets the cursor and progress bar and leaves before any prompt.
		If GetAsyncKeyState(27) < 0 Then
			printstatus("<Cancel>", -1)
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			ew.ProgressBar.Value = 100
			ProgressBarFinish()
			Exit Function
		End If
		Select Case A8
			Case horzat.LineSelect
				' This case only performs the selection. Its answer is not checked and Res stays
				' 0, so the closing message block stays silent.
				HorzSegmentSelect("Select line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
			Case horzat.Lineline
				Err.Clear()
				' Picks are numbered in order, 1 and then 2. On success this case deletes
				' ObjectsDel(1) and ObjectsDel(2), matching the two picks.
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				' An "exit" answer ends the command before any number is requested or the drawing
				' is changed.
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' getstring returns text that is converted implicitly to Single. An empty reply
				' (the <0> default) or non-numeric text fails the conversion; the error is skipped
				' and Cltin keeps its initial 0. Example: pressing Enter gives 0, typing 60 gives
				' 60.
				Cltin = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. in:<0> ")
				If EscPress() Then Exit Function
				' The radius prompt shows no default, but an empty reply still leaves Rd at 0, and
				' that value is passed on unchanged.
				Rd = MODULE11.icadDoc.Utility.getstring(False, "Enter radius: ")
				If EscPress() Then Exit Function
				Cltout = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. out:<0> ")
				If EscPress() Then Exit Function
				' A side point is requested only when the two lines intersect. Otherwise PickX and
				' PickY keep their initial 0, and the fit routine receives (0, 0).
				If RoadCenterLine.Intersect(LineA, LineB) Then
					MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
					MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
					VVV = MODULE11.icadDoc.Utility.GetPoint
					If EscPress() Then Exit Function
					' GetPoint returns an array whose elements 0 and 1 are the picked X and Y; the
					' Z value is not used.
					PickX = VVV(0) : PickY = VVV(1)
				End If
				' Res is the only result channel: the routine writes it by reference, and every
				' branch below depends on it.
				RoadCenterLine.Line_Line_Curve(Res, LineA, LineB, Cltin, Rd, Cltout, scal, PickX, PickY, 0)
				If Res = OkCode Then
					' The picked lines are removed first; the new part is then brought in from
					' PART_CL.DXF in the application folder.
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						' Under BricsCAD the PART_CL block definition is deleted before the
						' import. If no such block exists, the error from Delete is skipped.
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineToReCurve
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' This case collects one clothoid length and a radius, whereas Lineline asks for
				' separate in and out lengths.
				Cltin = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto.:<0>")
				If EscPress() Then Exit Function
				Rd = MODULE11.icadDoc.Utility.getstring(False, "Enter radius: ")
				If EscPress() Then Exit Function
				If RoadCenterLine.Intersect(LineA, LineB) Then
					MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
					MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
					VVV = MODULE11.icadDoc.Utility.GetPoint
					If EscPress() Then Exit Function
					PickX = VVV(0) : PickY = VVV(1)
				End If
				RoadCenterLine.Line_Line_ReCurve(Res, LineA, LineB, Cltin, Rd, scal, PickX, PickY, 0)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineRadiusRecurve
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' Only a radius is entered here; Line_Line_Fit_Cloto_Rad receives no clothoid
				' lengths.
				Rd = MODULE11.icadDoc.Utility.getstring(False, "Enter radius: ")
				If EscPress() Then Exit Function
				If RoadCenterLine.Intersect(LineA, LineB) Then
					MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
					MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
					VVV = MODULE11.icadDoc.Utility.GetPoint
					If EscPress() Then Exit Function
					PickX = VVV(0) : PickY = VVV(1)
				End If
				RoadCenterLine.Line_Line_Fit_Cloto_Rad(Res, LineA, LineB, Rd, scal, PickX, PickY)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineClothoidLength
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' Clothoid in and out lengths are entered here without a radius.
				Cltin = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. in:<0> ")
				If EscPress() Then Exit Function
				Cltout = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. out:<0> ")
				If EscPress() Then Exit Function
				If RoadCenterLine.Intersect(LineA, LineB) Then
					MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
					MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
					VVV = MODULE11.icadDoc.Utility.GetPoint
					If EscPress() Then Exit Function
					PickX = VVV(0) : PickY = VVV(1)
				End If
				RoadCenterLine.Line_Line_Fit_Cloto_Len(Res, LineA, LineB, Cltin, Cltout, scal, PickX, PickY)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineReCloto
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				Rd = MODULE11.icadDoc.Utility.getstring(False, "Enter radius: ")
				If EscPress() Then Exit Function
				If RoadCenterLine.Intersect(LineA, LineB) Then
					MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
					MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
					VVV = MODULE11.icadDoc.Utility.GetPoint
					If EscPress() Then Exit Function
					PickX = VVV(0) : PickY = VVV(1)
				End If
				RoadCenterLine.Line_Line_Fit_ReCloto(Res, LineA, LineB, Rd, scal, PickX, PickY)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineArcline
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				' The arc pick fills ArcA through the third argument, and this is the arc later
				' passed to the fit routine.
				SelAnswer = HorzSegmentSelect("Select arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 3, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' Line-arc-line asks for no numbers and no side point; the fit works from the
				' three picked entities and the scale alone.
				RoadCenterLine.Line_Arc_Line_Fit_Cloto(Res, LineA, LineB, ArcA, scal)
				If Res = OkCode Then
					' All three picks are replaced on success.
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete() : ObjectsDel(3).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LinearcReCloto
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 3, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				RoadCenterLine.Line_Arc_Line_Fit_ReCloto(Res, LineA, LineB, ArcA, scal)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete() : ObjectsDel(3).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.ArcToArcToCloto
				SelAnswer = HorzSegmentSelect("Select first arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				' Both arc picks pass ArcLine for the line output, but their arc data goes into
				' separate variables, ArcA and ArcB.
				SelAnswer = HorzSegmentSelect("Select second arc", ArcLine, ArcB, SelObj, SelIdx, SelObjs, "arc", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' Cltin2 belongs to arc 1 and Cltin to arc 2. They are passed between ArcA and
				' ArcB in that order.
				Cltin2 = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. out (1):<0> ")
				If EscPress() Then Exit Function
				Cltin = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. in (2):<0> ")
				If EscPress() Then Exit Function
				RoadCenterLine.Arc_Arc_Fit_Tangent(Res, ArcA, Cltin2, Cltin, ArcB, scal)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.ArcToArcRadCloto
				SelAnswer = HorzSegmentSelect("Select first arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second arc", ArcLine, ArcB, SelObj, SelIdx, SelObjs, "arc", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' A single length is entered here; an empty reply leaves Cltin3 at 0.
				Cltin3 = MODULE11.icadDoc.Utility.getstring(False, "Enter length:<0> ")
				If EscPress() Then Exit Function
				RoadCenterLine.Arc_Arc_Fit_Tangent_Len(Res, ArcA, ArcB, Cltin3, scal)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineToPointToCloto
				' This case picks an arc and then a free point with GetPoint. No EscPress check
				' follows the point pick.
				SelAnswer = HorzSegmentSelect("Select first arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				MODULE11.icadDoc.Utility.prompt("Pick point" & Chr(13) & Chr(10))
				VVV = MODULE11.icadDoc.Utility.GetPoint
				PtX = VVV(0) : PtY = VVV(1)
				RestoreACADWindow(100)
				Err.Clear()
				Cltin = MODULE11.icadDoc.Utility.getstring(False, "Enter cloto. out (1):<0> ")
				If EscPress() Then Exit Function
				RoadCenterLine.Arc_Point_Fit_Tangent(Res, PtX, PtY, Cltin, ArcA, scal)
				If Res = OkCode Then
					' Only the single arc pick is deleted on success.
					ObjectsDel(1).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.ArcToPointFit
				SelAnswer = HorzSegmentSelect("Select line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				' The point is always requested here, with no intersection test. The EscPress
				' check comes only after the point has been read.
				MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
				MODULE11.icadDoc.Utility.prompt("PICK POINT" & Chr(13) & Chr(10))
				VVV = MODULE11.icadDoc.Utility.GetPoint
				PtX = VVV(0) : PtY = VVV(1)
				RestoreACADWindow(100)
				Err.Clear()
				If EscPress() Then Exit Function
				RoadCenterLine.LineEdge_Point_FitArc(Res, LineA, scal, PtX, PtY)
				' On success nothing that was picked is deleted; the imported part is added beside
				' the picked line.
				If Res = OkCode Then
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineToRadiusFit
				SelAnswer = HorzSegmentSelect("Select line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				Rd = MODULE11.icadDoc.Utility.getstring(False, "Enter radius: ")
				If EscPress() Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' With only one line involved, the side point is requested unconditionally after
				' the radius.
				MODULE11.icadDoc.Utility.InitializeUserInput(120, "Pick side")
				MODULE11.icadDoc.Utility.prompt("Pick side" & Chr(13) & Chr(10))
				VVV = MODULE11.icadDoc.Utility.GetPoint
				PtX = VVV(0) : PtY = VVV(1)
				If EscPress() Then Exit Function
				RoadCenterLine.LineEdge_Radius_FitArc(Res, LineA, Rd, scal, PtX, PtY)
				If Res = OkCode Then
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.LineorArcToLineorArcFit
				SelAnswer = HorzSegmentSelect("Select first line", LineA, NoArc, SelObj, SelIdx, SelObjs, "line", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second line", LineB, NoArc, SelObj, SelIdx, SelObjs, "line", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				If EscPress() Then Exit Function
				' No numbers or points are asked for; the fit uses the two picked lines and the
				' scale.
				RoadCenterLine.LineEdge_Line_FitArc(Res, LineA, LineB, scal)
				If Res = OkCode Then
					' Only the second pick is deleted on success, so the first line stays in the
					' drawing.
					ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox(convertstring("Can't create requested segment", par1.lang), , AppVerName)
				End If
			Case horzat.FilletArcToArc
				SelAnswer = HorzSegmentSelect("Select first arc", ArcLine, ArcA, SelObj, SelIdx, SelObjs, "arc", 1, False, 0)
				If SelAnswer = "exit" Then Exit Function
				SelAnswer = HorzSegmentSelect("Select second arc", ArcLine, ArcB, SelObj, SelIdx, SelObjs, "arc", 2, False, 0)
				If SelAnswer = "exit" Then Exit Function
				RestoreACADWindow(100)
				Err.Clear()
				' The loop repeats until the reply is C or A in either letter case. An empty reply
				' ends the command, and any other text prompts again.
				While 1
					' Under BricsCAD the reply is read through icadDoc; otherwise it is read
					' through the active document of acadapp.
					If MODULE11.BricscadVersion Then
						SnapString = MODULE11.icadDoc.Utility.getstring(False, "Direction (ClockWiseS/Anticlockwise): ")
					Else
						SnapString = MODULE11.acadapp.ActiveDocument.Utility.getstring(False, "Direction (ClockWiseS/Anticlockwise): ")
					End If

					SnapString = UCase(SnapString)
					If SnapString <> "C" And SnapString <> "A" Then
						If SnapString = "" Then
							Exit Function
						End If
					Else
						Exit While
					End If
				End While
				' Dirc combines the chosen direction with which arc is smaller. Example: radii 50
				' and 80 with C give -1 and with A give 1; radii 80 and 50 with C give 1. Equal
				' radii take the Else branch.
				If ArcA.r < ArcB.r Then
					If SnapString = "C" Then
						Dirc = -1
					Else
						Dirc = 1
					End If
				Else
					If SnapString = "C" Then
						Dirc = 1
					Else
						Dirc = -1
					End If
				End If
				' Both arcs and the signed direction go to the fit; no clothoid lengths are
				' entered for this case.
				RoadCenterLine.Arc_Arc_Fit_Cloto(Res, ArcA, ArcB, scal, Dirc)
				If Res = OkCode Then
					ObjectsDel(1).Delete() : ObjectsDel(2).Delete()
					Answ = AppPath + "\PART_CL.DXF"
					If MODULE11.BricscadVersion Then
						MODULE11.icadDoc.blocks("PART_CL").Delete()
						somefunc.AcadImport(Answ, Cen, 1)
					Else
						somefunc.AcadImport(Answ, Cen, 1)
					End If
				ElseIf Res = 1 Then
					MsgBox("Can't create requested segment", , AppVerName)
				End If
		End Select
		' This block runs after every case, including successful ones. Only codes 2 to 5 produce a
		' message here; other values pass silently.
		Select Case Res
			Case 2
				MsgBox(convertstring("Line not selected", par1.lang), , AppVerName)
			Case 3
				MsgBox(convertstring("No radius or no selected arc", par1.lang), , AppVerName)
			Case 4
				MsgBox(convertstring("Cloto. in - Cloto. out overlap", par1.lang), , AppVerName)
			Case 5
				MsgBox(convertstring("Tangent not on line", par1.lang), , AppVerName)
		End Select
		' Normal exit, which keeps execution out of the handler below.
		Exit Function
' Reached only through the handler set at the top. It sets a local to 0 and lets the function end
' with its default False result.
problem:
		Dim errornumber
		errornumber = 0
	End Function
End Module

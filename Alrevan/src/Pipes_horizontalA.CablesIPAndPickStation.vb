' Draws a pipeline's path, moves its cable center rows between the cables_center table and the
' GridRoad grid, saves two text box values into the pipe's pipes_list row, and runs an interactive
' station-picking loop in the CAD host. Each database routine first finds pipes_id in pipes_list
' by the pipe name, doubling any single quote inside the SQL literal, and then queries child
' tables by that id. UpdateCablesIP deletes the pipe's existing cables_center rows before
' inserting the grid rows again, so the grid becomes the whole stored set. Most errors end in a
' message box or are cleared without notice.
Imports DAO
Imports SDFGrid

Partial Friend Class Pipes_horizontalA
	Inherits System.Windows.Forms.Form

	Private Sub SSCommand2_Click()

		On Error GoTo err_

		Dim i As Object
		Dim ptype As Short
		Dim pid As Integer
		Dim centerx(), centery() As Double
		Dim nShp As Short
		Dim drawFlag As Boolean
		Dim readparam As GeneralParameters.Parameters
		' Read first so that readparam.Piptype can stand in when the pipe row has no pipes_type.
		GlobalParams.generalParam.readparameters(readparam)

		' Manholes are updated from the list box before anything is read, so the polyline below
		' reflects that update.
		Updatemanholes(Me.listmanholes, Me.pipesname, pipesdb, GlobalEnums.PipelineType.Drainage, StartCount.Text)
		ew.ProgressBar.Value = 0
		ew.ProgressBar.Visible = False

		Dim rsPipe, rsShapes As Object
		rsPipe = pipesdb.CreateQueryDef("", "select * from pipes_list WHERE pipes_name='" & Replace(Me.pipesname, "'", "''") & "'")
		rsShapes = rsPipe.OpenRecordset
		If rsShapes.RecordCount = 0 Then rsShapes.Close() : Exit Sub
		rsShapes.MoveFirst()
		pid = rsShapes.Fields("pipes_id").Value
		If Not IsDBNull(rsShapes.Fields("pipes_type").Value) Then
			ptype = rsShapes.Fields("pipes_type").Value
		Else
			ptype = readparam.Piptype 'set to default
		End If
		rsShapes.Close()
		' Type 3 pipes are drawn through their cable centers; every other type is drawn through
		' its manholes in ascending station order.
		If ptype = 3 Then 'คสล
			rsPipe = pipesdb.CreateQueryDef("", "select * FROM cables_center WHERE pipes_id=" & pid)
			rsShapes = rsPipe.OpenRecordset
			If rsShapes.RecordCount = 0 Then rsShapes.Close() : Exit Sub
			' DAO counts only the records already visited, so moving to the last record makes
			' RecordCount the full row count before it sizes the arrays.
			rsShapes.MoveLast(0)
			rsShapes.MoveFirst()
			nShp = rsShapes.RecordCount
			' The arrays hold nShp + 1 slots: slot 0 stays unused and records fill slots 1 to
			' nShp.
			ReDim centerx(nShp)
			ReDim centery(nShp)
			For i = 1 To nShp
				' A record with a null coordinate leaves its slot at 0, but the count passed on is
				' still nShp. For example, with 3 records and a null middle one, slot 2 stays (0,
				' 0). One complete record is enough to set drawFlag.
				If Not IsDBNull(rsShapes.Fields("center_x").Value) And Not IsDBNull(rsShapes.Fields("center_y").Value) Then
					centerx(i) = rsShapes.Fields("center_x").Value
					centery(i) = rsShapes.Fields("center_y").Value
					drawFlag = True
				End If
				rsShapes.MoveNext()
			Next i
			rsShapes.Close()
			If drawFlag Then showpolyline(centerx, centery, nShp, 0)
		Else
			rsPipe = pipesdb.CreateQueryDef("", "select * FROM manholes WHERE pipes_id=" & pid & " ORDER BY manholes_st ASC")

			rsShapes = rsPipe.OpenRecordset
			If rsShapes.RecordCount = 0 Then rsShapes.Close() : Exit Sub
			rsShapes.MoveLast(0)
			rsShapes.MoveFirst()
			nShp = rsShapes.RecordCount
			ReDim centerx(nShp)
			ReDim centery(nShp)

			For i = 1 To nShp
				If Not IsDBNull(rsShapes.Fields("manholes_x").Value) And Not IsDBNull(rsShapes.Fields("manholes_y").Value) Then
					centerx(i) = rsShapes.Fields("manholes_x").Value
					centery(i) = rsShapes.Fields("manholes_y").Value
					drawFlag = True
				End If
				rsShapes.MoveNext()
			Next i
			rsShapes.Close()
			If drawFlag Then showpolyline(centerx, centery, nShp, 0)
		End If

		Exit Sub
err_:
		MsgBox(Err.Description)
	End Sub
	Public Sub RestorecablesIP(ByRef Name_Renamed As String)
		Dim n As Object
		' Removing row 1 Rows − 2 times leaves the header plus one row. For example, Rows = 5
		' gives three removals and leaves Rows = 2.
		For n = 2 To GridRoad.Rows - 1
			GridRoad.RemoveItem(1)
		Next n

		' The remaining data row is blanked in columns 0, 1, 3 and 4; column 2 is left as it was.
		GridRoad.set_TextMatrix(1, 0, "")
		GridRoad.set_TextMatrix(1, 1, "")
		GridRoad.set_TextMatrix(1, 3, "")
		GridRoad.set_TextMatrix(1, 4, "")
		On Error GoTo err_

		Dim rs2, rs1, pipeid, rs3 As Object
		rs3 = pipesdb.CreateQueryDef("", "select distinct pipes_id from pipes_list WHERE pipes_name='" & Replace(Name_Renamed, "'", "''") & "'")
		rs2 = rs3.OpenRecordset
		If rs2.RecordCount = 0 Then Exit Sub
		rs2.MoveFirst()
		pipeid = rs2.Fields("pipes_id").Value
		rs2.Close()
		rs2 = Nothing
		rs1 = pipesdb.CreateQueryDef("", "select * FROM cables_center WHERE pipes_id=" & pipeid)
		rs3 = rs1.OpenRecordset
		' A move to the last record makes RecordCount complete; with no records, the loop below
		' does not run and the grid keeps one blank row.
		If rs3.RecordCount <> 0 Then
			rs3.MoveLast()
			rs3.MoveFirst()
		End If

		Dim I As Short
		For I = 1 To rs3.RecordCount
			If GridRoad.Rows <= I + 1 Then
				GridRoad.AddItem("", CShort(0))
			End If

			If Not IsDBNull(rs3.Fields("IP").Value) Then
				GridRoad.set_TextMatrix(CInt(I), 0, rs3.Fields("IP").Value)
			End If

			If Not IsDBNull(rs3.Fields("radius").Value) Then
				GridRoad.set_TextMatrix(CInt(I), 1, rs3.Fields("radius").Value)
			End If

			If Not IsDBNull(rs3.Fields("center_x").Value) Then
				GridRoad.set_TextMatrix(CInt(I), 3, rs3.Fields("center_x").Value)
			End If
			If Not IsDBNull(rs3.Fields("center_y").Value) Then
				GridRoad.set_TextMatrix(CInt(I), 4, rs3.Fields("center_y").Value)
			End If
			rs3.MoveNext()
		Next I
		rs3.Close()
		rs3 = Nothing
		rs1 = Nothing
		rs2 = Nothing
		Exit Sub

err_:
		MsgBox(Err.Description)
	End Sub
	''' <summary>
	''' Returns 1 after the grid is saved and 0 when the name matches no pipe. On an error the
	''' message is shown and the result stays at its default, 0.
	''' </summary>
	Public Function UpdateCablesIP(ByRef Name_Renamed As String) As Short

		On Error GoTo err_

		Dim rs2, pipeid As Object
		Dim s As DAO.Recordset
		Dim i As Object
		Dim tempQuerydef As QueryDef
		tempQuerydef = pipesdb.CreateQueryDef("", "select distinct pipes_id from pipes_list WHERE pipes_name='" & Replace(Name_Renamed, "'", "''") & "'")

		s = tempQuerydef.OpenRecordset
		If s.RecordCount = 0 Then
			UpdateCablesIP = 0
			s.Close()
			Exit Function
		End If
		s.MoveFirst()
		pipeid = s.Fields("pipes_id").Value
		s.Close()
		' The resolved id is also stored in Currentpipe.
		Currentpipe = pipeid
		tempQuerydef = pipesdb.CreateQueryDef("", "select * FROM cables_center WHERE pipes_id=" & pipeid)
		rs2 = tempQuerydef.OpenRecordset
		If rs2.RecordCount <> 0 Then
			rs2.MoveLast(0)
			rs2.MoveFirst()
			' Every existing cables_center row for this pipe is deleted first, so the inserts
			' below replace the pipe's old set.
			For i = 1 To rs2.RecordCount
				rs2.Delete()
				rs2.MoveNext()
			Next i
		End If


		'updatesheet
		Dim Pname() As String
		Dim pnum As Integer
		' Pname receives pnum point names at indexes 0 to pnum − 1, in the same order as
		' Dpontslist.
		fillPointsName(Dpontslist, Pname, pnum)
		For i = 1 To GridRoad.Rows - 1
			If GridRoad.get_TextMatrix(CInt(i), 0) <> "" Then
				For j = 0 To pnum - 1
					' Names match after trimming and ignoring case. CoorFindFromList sets findx
					' and findY, and −5000.555 in either one means no coordinate, so the search
					' goes on to later names. The first usable match overwrites columns 3 and 4.
					If UCase(Trim(GridRoad.get_TextMatrix(CInt(i), 0))) = UCase(Trim(Pname(j))) Then
						CoorFindFromList(Dpontslist.Item(j))
						If findx <> -5000.555 And findY <> -5000.555 Then
							GridRoad.set_TextMatrix(CInt(i), 3, CStr(findx))
							GridRoad.set_TextMatrix(CInt(i), 4, CStr(findY))
							Exit For
						End If
					End If
				Next j
			End If
		Next i

		For i = 1 To GridRoad.Rows - 1
			' A row is saved when it has an IP name or a numeric X; its other fields are written
			' only when they are numeric.
			If GridRoad.get_TextMatrix(CInt(i), 0) <> "" Or IsNumeric(GridRoad.get_TextMatrix(CInt(i), 3)) Then
				rs2.AddNew()
				If GridRoad.get_TextMatrix(CInt(i), 0) <> "" Then
					rs2.Fields("IP").Value = GridRoad.get_TextMatrix(CInt(i), 0)
				End If
				If GridRoad.get_TextMatrix(CInt(i), 1) <> "" And IsNumeric(GridRoad.get_TextMatrix(CInt(i), 1)) Then
					rs2.Fields("radius").Value = makestring(PortVal((GridRoad.get_TextMatrix(CInt(i), 1))), 0)
				End If

				If GridRoad.get_TextMatrix(CInt(i), 3) <> "" And IsNumeric(GridRoad.get_TextMatrix(CInt(i), 3)) Then
					rs2.Fields("center_x").Value = makestring(PortVal((GridRoad.get_TextMatrix(CInt(i), 3))), 0)
				End If
				If GridRoad.get_TextMatrix(CInt(i), 4) <> "" And IsNumeric(GridRoad.get_TextMatrix(CInt(i), 4)) Then
					rs2.Fields("center_y").Value = makestring(PortVal((GridRoad.get_TextMatrix(CInt(i), 4))), 0)
				End If

				' Each new row is tied back to the pipe so that RestorecablesIP can load it again.
				rs2.Fields("pipes_id").Value = pipeid
				rs2.Update(1)

			End If
		Next i

		rs2.Close()
		rs2 = Nothing
		tempQuerydef = Nothing
		UpdateCablesIP = 1
		Exit Function

err_:
		MsgBox(Err.Description)
		If Not rs2 Is Nothing Then rs2.Close()
	End Function
	Private Sub rtPref_Leave( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs)

		On Error GoTo err_

		' MHpref1 is updated even when the database write fails, because errors here are cleared
		' without a message.
		MHpref1 = rtPref.Text
		Dim pipename As String
		pipename = Combo1.Text
		Rs = pipesdb.OpenRecordset("select * from pipes_list where pipes_name = '" & Replace(pipename, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)

		If Rs.RecordCount > 0 Then
			Rs.Edit()
			If MHpref1 = "" Then
				Rs.Fields(7).Value = ""
			Else
				Rs.Fields(7).Value = MHpref1
			End If

			Rs.Update()
		End If
		Rs.Close()

		Exit Sub

err_:
		Err.Clear()
	End Sub

	Private Sub StartCount_Leave( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs)

		On Error GoTo err_

		If Not IsNumeric(StartCount.Text) Then
			StartCount.Text = ""
			Exit Sub
		Else
			' CShort rounds the value, so "12.6" is saved as 13. Text that is not numeric blanks
			' the box and is not saved.
			StartCount.Text = CShort(StartCount.Text)
		End If

		Dim pipename As String

		pipename = Combo1.Text
		Rs = pipesdb.OpenRecordset("select * from pipes_list where pipes_name = '" & Replace(pipename, "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)

		If Rs.RecordCount > 0 Then
			Rs.Edit()
			Rs.Fields("mhprefnew").Value = StartCount.Text

			Rs.Update()
		End If
		Rs.Close()

' No Exit Sub comes before this label, so a successful save also passes through Err.Clear.
err_:
		Err.Clear()
	End Sub
	Public Sub PickStation()
		Dim dist As Single
		Dim sid As Short
		Dim a As Object
		Dim readparam As GeneralParameters.Parameters
		Dim Complete_flag As Boolean

		Dim i As Object
		Dim pstartx(3), pstarty(3) As Double
		Dim dPmsg As String

		On Error GoTo err_
		Dim strKey As String

		GlobalParams.generalParam.readparameters(readparam)
		' With no positive maximum set, a pick distance of 20 is used.
		If readparam.MaxPickDist > 0 Then
			dist = readparam.MaxPickDist
		Else
			dist = 20
		End If

		dPmsg = "Click the station on the pipeline"
		' The first point must be picked before the loop starts; if it fails, nothing else runs.
		i = a14pickpoint(pstartx, dPmsg)
		If i = True Then
			a = True
			pipesname = Combo1.Text
			Do Until Complete_flag

				If a = True Then
					' sid > 0 means the pick lies on the pipeline; dist is then shown as the
					' station, rounded to 2 places.
					OnPipeline(pipesname, Nothing, Nothing, dist, sid)
					If sid > 0 Then
						dPmsg = "Station: " & System.Math.Round(dist, 2) & "/Click the next station on the pipeline/(Esc)nd:"
						If BricscadVersion Then
						Else
							'For AutoCAD to catch escape key and still using Mousedown function
							On Error Resume Next
							' Flag 128 lets the next pick accept typed input in place of a point.
							acadapp.ActiveDocument.Utility.InitializeUserInput(128)
							a = a14pickpoint(pstartx, dPmsg)
							If Not a Then
								' With this error code, Escape being held cancels and resets the
								' mode box and cursor; otherwise the routine just exits.
								If Err.Number = -2147352567 Then
									If GetAsyncKeyState(Keys.Escape) <> 0 Then
										printstatus("<Cancel>", CObj( - 1))
										modebox.SelectedIndex = 0
										System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
										Complete_flag = True
										Exit Sub
									Else
										Exit Sub
									End If
								End If
								If Err.Description = "User input is a keyword" Or Err.Number = -2147467259 Then

                                    If BricscadVersion Then
                                        strKey = icadDoc.Utility.GetInput
                                    Else
                                        strKey = acadapp.ActiveDocument.Utility.GetInput
                                    End If


									' "C" keeps picking and "A" ends the loop. Any other input
									' leaves a False, which ends the loop on the next pass.
									Select Case UCase(strKey)
										Case "C"
											a = True

										Case "A"
											Complete_flag = True
									End Select

								Else
									If Err.Number = -2147352567 Then
										If GetAsyncKeyState(Keys.Escape) <> 0 Then
											printstatus("<Cancel>", CObj( - 1))
											modebox.SelectedIndex = 0
											System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
											Complete_flag = True
											Exit Sub
										Else
										End If
									End If
								End If
							End If
						End If
					Else
						' A pick that does not hit the pipeline ends the loop.
						Complete_flag = True
						a = False
					End If
				Else
					Complete_flag = True
				End If

			Loop
		End If
		Exit Sub

err_:

		' Escape with this code cancels the same way as in the loop; other errors are cleared and
		' the routine resumes at the next statement.
		Select Case Err.Number
			Case -2147352567
				If GetAsyncKeyState(Keys.Escape) <> 0 Then
					printstatus("<Cancel>", CObj( - 1))
					modebox.SelectedIndex = 0
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
					Exit Sub
				Else
					Resume Next
				End If
			Case Else

		End Select
		Err.Clear()
		Resume Next
	End Sub

End Class

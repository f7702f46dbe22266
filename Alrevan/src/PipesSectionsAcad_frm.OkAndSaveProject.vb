' Event handlers and routines for a pipeline sections form: grid keyboard handling, smoothing
' options, valve settings, the OK action that stores the grids and redraws the section, and
' project saving. The grids listmanholes, listtopo, listdesign and listcables keep a header in row
' 0 and data in rows 1 to Rows - 2. okbutton_Click reads the grids, writes them to pipesdb, works
' out the drawing range and then redraws. RangeChange is set by key presses in listtopo, and the
' OK action reads it and then clears it. SaveProject closes pipesdb before copying and deleting
' project files, and it reopens pipesdb on success and on most errors.
Imports SDFGrid
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    Private Sub listmanholes_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles listmanholes.Leave
        ' Leaving the grid runs the same handler as leaving a cell, so the last edited cell is
        ' handled even when focus moves to another control.
        listmanholes_LeaveCell(listmanholes, New EventArgs())
    End Sub

    ''' <summary>
    ''' Inserts a blank row. When the cursor is on the last data row (Rows - 2), the row is added
    ''' with index 0 and the cursor moves down one row. In any other case the row is inserted at the
    ''' cursor's index. Any error ends the routine with no message.
    ''' </summary>
    Private Sub listmanholes_mnuIns()
        On Error GoTo Err_

        If listmanholes.row = listmanholes.Rows - 2 Then
            listmanholes.AddItem("", 0)
            listmanholes.row = CShort(listmanholes.row + 1)
        Else
            listmanholes.AddItem("", listmanholes.row)
        End If

        Exit Sub
Err_:
    End Sub

    Private Sub listtopo_KeyPressEvent(ByVal sender As Object, ByVal e As SDFlexGrid.KeyPressEventArgs) Handles listtopo.KeyPressEvent
        Dim intReturn As Short

        On Error GoTo Err_

        ' Any key press marks the range as changed. okbutton_Click reads this flag to decide
        ' whether to recompute the range from the surfaces.
        RangeChange = True
        intReturn = e.KeyAscii
        Select Case intReturn
            Case System.Windows.Forms.Keys.Enter 'return

                ' Enter in column 1 moves to column 0 of the next row. On the last row the cursor
                ' stays where it is.
                If listtopo.col = 1 Then

                    If listtopo.row < listtopo.Rows - 1 Then
                        listtopo.row = CShort(listtopo.row + 1)
                        listtopo.col = 0
                    End If
                    Exit Sub
                End If


                ' Enter in any other column inserts a blank row, with the same rule as
                ' listmanholes_mnuIns.
                If listtopo.row = listtopo.Rows - 2 Then
                    listtopo.AddItem("", 0)
                    listtopo.row = CShort(listtopo.row + 1)
                Else
                    listtopo.AddItem("", listtopo.row)
                End If

                Exit Sub

        End Select

Err_:
    End Sub

	Private Sub okbutton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnOk.Click
		Dim i As Short
		Dim pipeID As Integer
		Dim param As GeneralParameters.Parameters
		Dim param_ As GeneralParameters.Parameters
		Dim TopoGraff() As Single
		Dim TopoGraff2() As Single
		Dim DesignGraff() As Single
		Dim DesignGraff2() As Single
		Dim leftrange As Single
		Dim rightrange As Single
		Dim TopoLevel As Short
		Dim DesignLevel As Short
		Dim VALVES() As PipesDorot.Valve
		Dim VALVES_cnt As Short

		On Error GoTo Err_

		' This copy of the parameters is changed below and saved. Its PipesManualValves value is
		' also what decides at the end whether valves are copied back to the design table.
		generalParam.readparameters(param)

		RestoreACADPipelinesWindow(0)

		' The scale factor is the length scale divided by the height scale, for example 1000 / 100
		' = 10.
		hfactor = txbScaleLength.Text.ToInteger() / txbScaleHeight.Text.ToInteger()
		If CurPipeType = 2 Then

			' Walks data rows 1 to Rows - 2. A row is incomplete when column 3 or 4 is empty, or,
			' from the second data row on and only when row 1 column 1 holds text, when column 5
			' is empty. The cursor is then moved onto that row and its column is changed away and
			' back.
			For i = 0 To listdesign.Rows - 3
				If listdesign.get_TextMatrix(i + 1, 3) = "" Or listdesign.get_TextMatrix(i + 1, 4) = "" Or (i >= 1 And listdesign.get_TextMatrix(1, 1) <> "" And listdesign.get_TextMatrix(i + 1, 5) = "") Then
					' Type Valve Column
					If listdesign.col = 5 Then
						listdesign.row = i + 1
						listdesign.col = 3
						listdesign.col = 5
						listdesign.col = 4 ' thickness Valve Column
						listdesign.col = 5 ' Type Valve manual Column
					Else
						If listdesign.col = 4 Then ' thickness Valve Column
							listdesign.row = i + 1
							listdesign.col = 3
							listdesign.col = 4
						Else
							If listdesign.col = 3 Then ' Distance Column
								listdesign.row = i + 1
								listdesign.col = 4
								listdesign.col = 3
							End If
						End If
					End If
				End If
			Next

			' When no maximum valve spacing is stored, defaults are filled in: 600 and a third of
			' it (200) in inches, or 2000 and 670 in millimetres.
			If param.MetricSystem = 0 Then
				If param.pipesMaxDistanceBetweenValve = 0 Then
					' inches
					param.pipesMaxDistanceBetweenValve = makestring(600, False)
					param.pipesMinDistanceBetweenValve = makestring(param.pipesMaxDistanceBetweenValve / 3, False)
				End If
			Else
				If param.pipesMaxDistanceBetweenValve = 0 Then
					' millimeters
					param.pipesMaxDistanceBetweenValve = makestring(2000, False)
					param.pipesMinDistanceBetweenValve = makestring(670, False)
				End If
			End If
		Else
			If CurPipeType = 3 Then
				For i = 0 To listcables.Rows - 3
					' An empty column 3 leaves the cursor at column 2 of that row. An empty column
					' 5 only moves the cursor when column 5 is already current.
					If listcables.get_TextMatrix(i + 1, 3) = "" Then
						listcables.row = i + 1
						listcables.col = 3
						listcables.col = 2
                    ElseIf listcables.get_TextMatrix(i + 1, 5) = "" Then
                        If listcables.col = 5 Then
                            listcables.row = i + 1
                            listcables.col = 4
                            listcables.col = 5
                        End If
					End If
				Next
			Else
				For i = 0 To listmanholes.Rows - 3
					' Same test as the design grid, using columns 4, 6 and 7. The cursor ends on
					' column 4 if that was current, and on column 6 otherwise.
					If listmanholes.get_TextMatrix(i + 1, 4) = "" Or listmanholes.get_TextMatrix(i + 1, 6) = "" Or (i >= 1 And listmanholes.get_TextMatrix(1, 1) <> "" And listmanholes.get_TextMatrix(i + 1, 7) = "") Then
						If listmanholes.col = 4 Then
							listmanholes.row = i + 1
							listmanholes.col = 6
							listmanholes.col = 4
						Else
							listmanholes.row = i + 1
							listmanholes.col = 4
							listmanholes.col = 6
						End If
					End If
				Next
			End If
		End If


		' An exact "0" in either scale box resets the scales to 100 and 1000, which makes the
		' factor 10.
		If txbScaleHeight.Text = "0" Or txbScaleLength.Text = "0" Then
			txbScaleHeight.Text = CStr(100)
			txbScaleLength.Text = CStr(1000)
			hfactor = txbScaleLength.Text.ToInteger() / txbScaleHeight.Text.ToInteger()
		End If


		'----- UPDATE SCALES -------
		param.SchPip = CSng(txbScaleHeight.Text)
		param.ScaPip = CSng(txbScaleLength.Text)
		' Scales are saved before the pipeline name is checked, so they are kept even when nothing
		' else is stored.
		generalParam.writeparameters(param)

		If cmbPipelineName.Text = "" Then
			Exit Sub
		End If


		' The smoothing mode is stored as Option2's state. The manhole and ground tables are then
		' written to the database before the ground point counts are read back.
		pipeID = GetpipesID(pipesdb, pipesname, False)

		Call SetSmoothMode(pipeID, Option2.Checked)


        Call UpdatemanholesDetails(pipesdb, pipesname, True)


        Call UpdateGround(pipesdb, pipesname, CShort(combo_topo.SelectedIndex), True)
        ' TopoLevel and DesignLevel receive the point counts of the topography (0) and design (1)
        ' surfaces. These counts choose every branch below.
        GetdatGroundNum(pipesdb, pipeID, TopoLevel, 0)
        GetdatGroundNum(pipesdb, pipeID, DesignLevel, 1)

		' A second copy is read after the database updates. The pipesCompupeAirValve checks below
		' use this copy.
		generalParam.readparameters(param_)

		' With no topography points and fewer than two design points, GetVerticaltopo is called
		' first.
		If TopoLevel = 0 And DesignLevel < 2 Then
			Call GetVerticaltopo(pipesdb, "Existing", cmbPipelineName.Text, True)
		End If

		Call GetdatGround(pipesdb, pipeID, TopoLevel, TopoGraff, TopoGraff2, SurfacesType.Topography)
		Call GetdatGround(pipesdb, pipeID, DesignLevel, DesignGraff, DesignGraff2, SurfacesType.Design)

		If RangeChange = True Then
			If TopoLevel <> 0 Or DesignLevel <> 0 Then

				' find_range gets the surface that has points as its first set, so design comes
				' first when topography is empty.
				If TopoLevel = 0 Then

					Call find_range(DesignGraff, DesignGraff2, DesignLevel, TopoGraff, TopoGraff2, TopoLevel, leftrange, rightrange)


				Else
					Call find_range(TopoGraff, TopoGraff2, TopoLevel, DesignGraff, DesignGraff2, DesignLevel, leftrange, rightrange)

				End If

				RangeFrom = leftrange
				' The right end is rounded to two decimals, for example 123.456 gives 123.46.
				RangeTo = CSng(Format(rightrange, "0.00"))
				Dist.Text = CStr(RangeTo)

			Else
				' With no surface points, the range end comes from column 1 of the last data row
				' of listdesign, but only when air valves are computed. Otherwise the distance box
				' is cleared.
				If param_.pipesCompupeAirValve = 1 Then
					If TopoLevel = 0 Then
						RangeTo = MyCsng(listdesign.get_TextMatrix(listdesign.Rows - 2, 1))
						Dist.Text = CStr(RangeTo)
					End If
				Else
					Dist.Text = ""
				End If
			End If
		Else

			' Without a pending range change, water pipes with computed air valves keep the
			' design-grid range. Any other case recomputes the range and checks it against the
			' distance box.
			If param_.pipesCompupeAirValve = 1 And CurPipeType = 2 Then

				If TopoLevel = 0 Then
					RangeTo = MyCsng(listdesign.get_TextMatrix(listdesign.Rows - 2, 1))
					Dist.Text = CStr(RangeTo)
				End If
			Else
				If TopoLevel = 0 Then
					Call find_range(DesignGraff, DesignGraff2, DesignLevel, TopoGraff, TopoGraff2, TopoLevel, leftrange, rightrange)

				Else
					Call find_range(TopoGraff, TopoGraff2, TopoLevel, DesignGraff, DesignGraff2, DesignLevel, leftrange, rightrange)

				End If


				RangeFrom = leftrange
				RangeTo = CSng(rightrange.Format("0.00"))

				' A non-numeric distance box raises an error here, which jumps to Err_
				' and skips the drawing steps. An empty box counts as changed.
				If Dist.Text = "" OrElse Single.Parse(Dist.Text) <> RangeTo Then
					' Flags that the vertical range differs from the value in the distance box.
					FlagVerChanged = True
				End If

				RightRange = RangeTo
				Dist.Text = CStr(RangeTo)
			End If

		End If

		' Cleared so the next OK follows the unchanged path unless listtopo gets keys again.
		RangeChange = False


		percent = 99
		ew.ProgressBar.Value = CInt(percent)

		' The section is redrawn when either surface has more than one point. For water pipes with
		' computed air valves, the valve list is first rebuilt from the design grid and stored for
		' the pipe.
		If TopoLevel > 1 Or DesignLevel > 1 Then

			If CurPipeType = 2 And param_.pipesCompupeAirValve = 1 Then
				' If a list of valves (in 'listDesign' table) has not been changed -
				' fill out an array of available valves - 'VALVES' by the manholes table fields defined valves parameters.
				Call ValvesFromListDesign(VALVES, VALVES_cnt, True)

				Call UpdateValvesInDB(VALVES, VALVES_cnt, pipeID, True)

			End If

			' After drawing a water pipe, valves go back into the design table unless manual
			' valves were set in the first parameter copy.
			Call DrawPipeAcad(CurPipeType, pipeID, True)
			If CurPipeType = 2 Then
                If param.PipesManualValves = 0 Then Call UpdateValvesInDesignTable(pipeID)
			End If
		Else
			' With no usable surface, drawing happens only when air valves are computed and the
			' range end is not zero.
			If param_.pipesCompupeAirValve = 1 And RangeTo <> 0 Then
				Call ValvesFromListDesign(VALVES, VALVES_cnt, True)
				Call UpdateValvesInDB(VALVES, VALVES_cnt, pipeID, True)

				Call DrawPipeAcad(CurPipeType, pipeID, True)
                If param.PipesManualValves = 0 Then Call UpdateValvesInDesignTable(pipeID)
			End If
		End If

		If CurPipeType = 2 Then
			Call FillWaterGround(pipesdb, True)
		End If

		percent = 0
		ew.ProgressBar.Value = 100

		Call ProgressBarFinish()

		Exit Sub
' Any error skips the remaining steps. The progress bar is still finished.
Err_:
		percent = 0
		ew.ProgressBar.Value = 100
		Call ProgressBarFinish()
	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option1.CheckedChanged
        ' Only the option that becomes checked acts. Both option handlers store Option2's state,
        ' applied to all pipes when SmoothAll is checked and otherwise to the current pipe.
        If eventSender.Checked Then

            Dim i As Integer

            On Error GoTo Err_
            If SmoothAll.CheckState = 1 Then
                Call UpdateSmoothToAllPipes(Option2.Checked)
            Else
                i = GetpipesID(pipesdb, pipesname, False)
                Call SetSmoothMode(i, Option2.Checked)
            End If
            Exit Sub
Err_:
        End If
    End Sub

	Private Sub Option2_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option2.CheckedChanged
		Try
			If eventSender.Checked Then


				Dim i As Integer

				' Nothing is stored while no pipes database is open. Any exception is ignored.
				If Not IsNothing(pipesdb) Then

					If SmoothAll.CheckState = 1 Then
						Call UpdateSmoothToAllPipes(Option2.Checked)
					Else
						i = GetpipesID(pipesdb, pipesname, False)
						Call SetSmoothMode(i, Option2.Checked)
					End If

				End If
			End If

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Moves the valve cells, columns 13 to 17, from one design row to another and then clears the
	''' source. If both indexes are the same, the row ends with these cells empty.
	''' </summary>
	Private Sub MoveValveInDesignGrid(ByRef firstind As Short, ByRef secondind As Short)
		On Error GoTo Err_

		listdesign.set_TextMatrix(secondind, 13, listdesign.get_TextMatrix(firstind, 13))
		listdesign.set_TextMatrix(secondind, 14, listdesign.get_TextMatrix(firstind, 14))
		listdesign.set_TextMatrix(secondind, 15, listdesign.get_TextMatrix(firstind, 15))
		listdesign.set_TextMatrix(secondind, 16, listdesign.get_TextMatrix(firstind, 16))
		listdesign.set_TextMatrix(secondind, 17, listdesign.get_TextMatrix(firstind, 17))

        listdesign.set_TextMatrix(firstind, 13, "")
		listdesign.set_TextMatrix(firstind, 14, "")
		listdesign.set_TextMatrix(firstind, 15, "")
		listdesign.set_TextMatrix(firstind, 16, "")
		listdesign.set_TextMatrix(firstind, 17, "")

        Exit Sub
Err_:
	End Sub

	Private Sub Print_button_Click()
		' The flag is set before the form is shown, so it is already in place when that form
		' opens.
		gPipesPrintSect = True
		ShowForm(PipesDXF, 0, Me)
	End Sub

	Public Sub SaveProject()
		Dim i, firstdisk As Object
		Dim n As Short
		Dim dbClosed As Boolean
		Dim param As GeneralParameters.Parameters

		On Error GoTo Err_

		' The comparison ignores case. A project named noname in the application folder is never
		' saved, and neither is one whose manhole grid has only its header row.
		If UCase(trueproject) <> UCase(AppPath & "\noname") Then

			If listmanholes.Rows = 1 Then
				Exit Sub
			End If

			' The progress bar is shown only for saves started by the user, not for autosaves.
			If Not AutoSaveProcess = True Then
				ew.ProgressBar.Visible = True
				ew.ProgressBar.Value = 5
				percent = 5
			End If

			Call UpdateGround(pipesdb, pipesname, CShort(combo_topo.SelectedIndex), True)
			percent = 7
			ew.ProgressBar.Value = CInt(percent)

			' Grid data and the manhole count are written before the database is closed. The
			' parameters read here also decide the backup step later.
			n = UpdatemanholesDetails(pipesdb, pipesname, True)

			generalParam.readparameters(param)
			param.MNcount = CShort(MNcount)
			generalParam.writeparameters(param)

			' The database is closed before the file steps. dbClosed tells the error handler
			' whether it must reopen it.
			pipesdb.Close()
			dbClosed = True


            Call savetcoor()


            Call savedcoor()

            ' The drawing is saved only when a14 is set and the file name after the last backslash
            ' is not "prototype", for example ...\prototype is skipped.
            If a14 And Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then

                Call saveACAD14dwg(trueproject, AcadVersionSaveAs.None)
            End If

            percent = 60

            Call filescopy()


            ' Deletes, one time only, the project files whose extensions are listed in fileslist
            ' from the item "l2" to the end. The .bor, .cap and .par files are handled the same
            ' way.
            If PresenceLOL = False Then
                For i = 0 To ew.fileslist.Items.Count - 1
                    If Compatibility.VB6.GetItemString(ew.fileslist, i) = "l2" Then firstdisk = i : Exit For
                Next
                For i = firstdisk To ew.fileslist.Items.Count - 1
                    Kill(trueproject & "." & Compatibility.VB6.GetItemString(ew.fileslist, i))
                Next
                PresenceLOL = True
            End If
            If PresenceCAR = False Then Kill(trueproject & ".bor") : Kill(trueproject & ".cap") : Kill(trueproject & ".par") : PresenceCAR = True

			' saving a backup copy of the project

			If param.SaveBackupProject Then
                ew.SaveBackupProj()
            End If

			ew.projectcopy(project, trueproject)


			ws = Nothing
			db = Nothing

			' The database is reopened from project & ".pip" so the form can go on using pipesdb
			' after the save.
			ws = DAODBEngine_definst.Workspaces.Item(0)
			pipesdb = ws.OpenDatabase(project & ".pip")
			dbClosed = False


			percent = 0


			Call ProgressBarFinish()
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		End If

		Exit Sub
Err_:
		' Error 53 is "file not found", which Kill raises for a missing file. Resume Next skips
		' that deletion and the save continues.
		If Err.Number = 53 Then
			Resume Next
		End If

		' On any other error, the database is reopened if it was closed, so pipesdb stays usable.
		If dbClosed Then
			ws = DAODBEngine_definst.Workspaces.Item(0)
			pipesdb = ws.OpenDatabase(project & ".pip")
		End If

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		percent = 0
		Call ProgressBarFinish()

	End Sub

	Private Sub SSCommand1_Click()
		Dim txt1, txt2, txt3 As String
		Dim param As GeneralParameters.Parameters


		Try
			generalParam.readparameters(param)
			' Language 3 shows the warning in Spanish. No is the default button.
			If param.lang = 3 Then
				txt1 = " Respecto de borrar todos los datos del nivel básico"
				txt2 = "Están usted seguro  ?"
				txt3 = "Advertencia"
			Else
				txt1 = "About to erase all Ground Level's data !"
				txt2 = "Are you sure ?"
				txt3 = "Warning"
			End If

			' message
			If MsgBoxResult.Yes = MsgBox(txt1 & vbCrLf & vbCrLf & txt2, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.MsgBoxSetForeground, txt3) Then

				' On Yes, the topography grid is cut back to its header plus one blank row. Only
				' the grid is changed here.
				listtopo.Rows = 2
				listtopo.set_TextMatrix(1, 0, "")
				listtopo.set_TextMatrix(1, 1, "")
				listtopo.set_TextMatrix(1, 2, "")


			End If

		Catch ex As Exception
		End Try
	End Sub

	Private Sub SSCommand2_Click()
		pipes_dh.Label_dh.Visible = False
		pipes_dh.Text_dh.Visible = False
		ShowForm(pipes_dh, 0, Me)
	End Sub

	Private Sub Statusbutton_Click()

		' The selector value is set before either dialog opens. Cable pipes (type 3) get the
		' manhole sizes dialog and all other types get the options dialog.
		Menu_Options_Selected = 903

        If CurPipeType = 3 Then
            Dim f As New PipesSectionsManholesSizes()
            f.ShowDialog()
        Else
            frmOptions = New Options()
            frmOptions.ShowDialog()
        End If

    End Sub

	Private Sub SmoothAll_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SmoothAll.CheckStateChanged

		On Error GoTo Err_
		' Checking the box applies the current smoothing mode to all pipes. Unchecking it changes
		' nothing already stored.
		If SmoothAll.CheckState = 1 Then '  1: Checked       0: Unchecked      2: Indeterminate
			Call UpdateSmoothToAllPipes(Option2.Checked)
		End If

Err_:
	End Sub

	Private Sub Valvesmanual_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Valvesmanual.CheckStateChanged
        Dim param As GeneralParameters.Parameters

        On Error GoTo Err_

        generalParam.readparameters(param)

        ' The check state is stored as a number, 0, 1 or 2. okbutton_Click reads it to decide
        ' whether valves are written back to the design table.
        param.PipesManualValves = CShort(Valvesmanual.CheckState)

        generalParam.writeparameters(param)

        Exit Sub
Err_:
    End Sub

    Public Sub CalcRange(ByVal row As Short)
        Dim prjFile As String
        Dim prjName As String
        Dim prjUnits As String
        Dim prjInfo As String
        Dim UpEnd As Short
        Dim Slope As Double
        Dim NewHeight As Double
        Dim SecondHeight As Double
        Dim tempoffset As Integer
        Dim offset As Double
        Dim SecondOffset As Double
        Dim SmallHeight As Double
        Dim CalcHeight As Double
        Dim SmallInd As Integer
        Dim i, WSide, FirstInd, SecondInd As Integer

        ' calculate range section against the slope

        i = row
        FirstInd = -1
        ' find last one....in bottom

        Try
            ' Scans upward from the row above the edited row to find the nearest row whose columns
            ' 6 and 2 are both numeric. That row becomes the anchor.
            For WSide = i - 1 To 1 Step -1
                If (listmanholes.get_TextMatrix(WSide, 6) = "" And listmanholes.get_TextMatrix(WSide, 7) <> "") Then
                    SecondInd = WSide
                End If

                'If the deep is in line ' stop nulling
                If ((listmanholes.get_TextMatrix(WSide, 6) <> "" And IsNumeric(listmanholes.get_TextMatrix(WSide, 6))) And (listmanholes.get_TextMatrix(WSide, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(WSide, 2)))) Then
                    FirstInd = WSide
                    Exit For
                End If

            Next

            Getdatproject(pipesdb, prjFile, prjName, prjUnits, UpEnd, prjInfo, True, CurPipeType)


            ' Only runs when an anchor exists with at least one row between it and the edited row.
            ' The edited row's column 4 is the target and column 2 is its distance.
            If (FirstInd <> i - 1 And FirstInd <> -1) Then
                ' still 2 pipes exist bottom

                ' first calculate from the last changed point (row) the depth
                ' of last result (at the last item)
                SmallHeight = listmanholes.get_TextMatrix(i, 4).ToSingle3()

                CalcHeight = listmanholes.get_TextMatrix(i, 2).ToSingle3()
                offset = 0

                ' The anchor's step is its column 7 slope divided by 100 when PortVal of column 5
                ' is 0, and otherwise column 5. This applies only when Keepslope is set and the
                ' anchor is not row 1 or SmallInd. In every other case column 5 is used.
                If Keepslope And FirstInd <> SmallInd And FirstInd <> 1 Then
                    If PortVal(listmanholes.get_TextMatrix(FirstInd, 5)) = 0 Then
                        offset = (listmanholes.get_TextMatrix(FirstInd, 7).ToSingle3() / 100) ' slope in percents to be multiplied by the distance to the
                        'next point
                    Else
                        offset = listmanholes.get_TextMatrix(FirstInd, 5).ToSingle3() ' slope in meters per 100 meters to multiplied to thickness

                    End If
                Else
                    offset = listmanholes.get_TextMatrix(FirstInd, 5).ToSingle3() ' slope in meters per 100 meters to multiplied to thickness
                End If

                SecondOffset = listmanholes.get_TextMatrix(FirstInd, 4).ToSingle3() + offset
                SecondHeight = listmanholes.get_TextMatrix(FirstInd, 2).ToSingle3()
                tempoffset = CInt(GetManholeSize(listmanholes.get_TextMatrix(i, 13)))


                ' A result of -1 from GetManholeSize is treated as 1.
                If tempoffset = -1 Then
                    tempoffset = 1
                End If


                If UpEnd = 0 Then
                    ' Worked example with UpEnd = 0: target 3.0, anchor height 2.0 with step 0,
                    ' distances 150 and 50. Slope = (3.0 - 2.0) / 100 * 100 = 1 percent.
                    Slope = (SmallHeight - SecondOffset) / (CalcHeight - SecondHeight) * 100
                Else
                    Slope = (SmallHeight - SecondOffset) / (CalcHeight - SecondHeight - ((row - 1) * tempoffset)) * 100
                End If

                ' Each row down to the edited one gets the common slope, and its height is carried
                ' forward from the previous row. In the example, an intermediate row at distance
                ' 100 gets 2.5 and the edited row gets back exactly 3.0 when all steps are 0.
                For WSide = FirstInd + 1 To i

                    listmanholes.set_TextMatrix(WSide, 7, CStr(Slope))

                    'calculate the distance to the height
                    If listmanholes.get_TextMatrix(WSide, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(WSide, 2)) Then

                        CalcHeight = listmanholes.get_TextMatrix(WSide, 2).ToSingle3()


                        ' The manhole size always comes from the edited row's column 13, not from
                        ' the row being filled.
                        tempoffset = CInt(GetManholeSize(listmanholes.get_TextMatrix(i, 13)))


                        If tempoffset = -1 Then
                            tempoffset = 1
                        End If

                        If UpEnd = 0 Then
                            NewHeight = (Slope / 100) * (CalcHeight - SecondHeight) + SecondOffset
                        Else
                            NewHeight = (Slope / 100) * (CalcHeight - SecondHeight - tempoffset) + SecondOffset
                        End If

                        listmanholes.set_TextMatrix(WSide, 4, CStr(NewHeight))

                        tempoffset = CInt(GetManholeSize(listmanholes.get_TextMatrix(i, 13)))


                        If tempoffset = -1 Then
                            tempoffset = 1
                        End If

                        'calculate the distance to the height
                        If UpEnd = 0 Then
                            ' Column 7 is recomputed from the new height, and the write is skipped
                            ' when the distance difference is zero.
                            If (CalcHeight - SecondHeight <> 0) Then listmanholes.set_TextMatrix(WSide, 7, CStr(((NewHeight - SecondOffset) / (CalcHeight - SecondHeight)) * 100))

                        Else
                            If CalcHeight - SecondHeight - tempoffset <> 0 Then listmanholes.set_TextMatrix(WSide, 7, CStr(((NewHeight - SecondOffset) / (CalcHeight - SecondHeight - tempoffset)) * 100))
                        End If

                        ' Section slope (2,5cm/m)
                        offset = 0

                        If Keepslope = True Then
                            If PortVal(listmanholes.get_TextMatrix(WSide, 5)) = 0 Then
                                offset = (listmanholes.get_TextMatrix(WSide, 7).ToSingle3() / 100) ' slope in percents to be multiplied by the distance to the
                                'next point
                            Else
                                offset = listmanholes.get_TextMatrix(WSide, 5).ToSingle3() ' slope in meters per 100 meters to multiplied to thickness

                            End If
                        Else
                            offset = PortVal(listmanholes.get_TextMatrix(WSide, 5)) ' slope in meters per 100 meters to multiplied to thickness
                        End If

                        ' DF - corrected height
                        If listmanholes.get_TextMatrix(WSide, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(WSide, 4)) And listmanholes.get_TextMatrix(WSide, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(WSide, 15)) Then listmanholes.set_TextMatrix(WSide, 6, CStr(listmanholes.get_TextMatrix(WSide, 15).ToSingle3() - listmanholes.get_TextMatrix(WSide, 4).ToSingle3()))

                        ' Column 6 was just set to column 15 minus the new column 4 when both are
                        ' numeric. The next segment starts from this height plus the row's own
                        ' step.
                        SecondOffset = NewHeight + offset

                        SecondHeight = listmanholes.get_TextMatrix(WSide, 2).ToSingle3()
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class

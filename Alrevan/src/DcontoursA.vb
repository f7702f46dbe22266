' Keeps a design border as a list of named points in Coorlist, with coordinates in the parallel
' arrays dca_x and dca_y, where list item i holds its point in array slot i+1 and slot 0 is
' unused. Points arrive by typed input, by the pick, locate and selection modes, or from a
' fixed-column .dis file. The border is read from project.dca when the form loads and written back
' when it closes, along with the form's options through GeneralParameters. Apply closes the
' border, passes it to bw to build design contours, recreates the Dll3 object and switches layers.
' dca_lastx and dca_lasty hold the last point, and -5000.55 there means no point yet.
Imports AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles
Imports AxDXFINPRO51Lib
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class DcontoursA
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Asks the user to confirm, then empties the name list and resets the last point to the
	''' sentinel. The coordinate arrays are left as they are, so later points simply overwrite their
	''' slots.
	''' </summary>
	Private Sub Clearallbutton_Click()
		Dim parameters As GeneralParameters.Parameters
		generalParam.readparameters(parameters)
		If MsgBox(convertstring("About to erase borders!", parameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", parameters.lang)) = MsgBoxResult.Cancel Then Exit Sub
		Coorlist.Items.Clear()
		dca_lastx = -5000.55
		dca_lasty = -5000.55
		Modebox.SelectedIndex = 0
		Coorlist.Focus()
		Coordeal.Focus()
	End Sub

	Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
		Close_Pane()
		DContours.Close()
	End Sub

    ''' <summary>
    ''' Only Return with non-blank text is handled. a14keydown_press gets the list, both arrays and
    ''' the last point, so it can add the entry to all of them. Any exception is swallowed, so a bad
    ''' entry changes nothing visible here.
    ''' </summary>
    Private Sub Coordeal_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Coordeal.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Try
            Dim XX As String = Trim(Coordeal.Text)
            If KeyCode = System.Windows.Forms.Keys.Return And XX <> "" Then
                a14keydown_press(Coordeal, Coorlist, dca_x, dca_y, Nothing, Nothing, dca_lastx, dca_lasty, Dpontslist)
            End If
        Catch ex As Exception
        End Try
    End Sub

	''' <summary>
	''' In a14 mode the work is passed to a14erasepoint. Otherwise the last list item is removed.
	''' Time is the count before removal, so the removed point sits in slot Time and the new last
	''' point in slot Time-1. For example, with three items, item 2 (slot 3) goes and the last point
	''' becomes slot 2.
	''' </summary>
	Private Sub erasebutton_Click()
		Dim Time As Short
		If a14 Then
			a14erasepoint(Coorlist, dca_x, dca_y, Nothing, Nothing, "UNUSED")
		Else
			Time = Coorlist.Items.Count
			' With no last point recorded, nothing is removed.
			If dca_lastx = -5000.55 Then Exit Sub
			Coorlist.Items.RemoveAt(Time - 1)
			' Removing the only point leaves the border empty, so the last point goes back to the
			' sentinel.
			If Time = 1 Then
				dca_lastx = -5000.55
				dca_lasty = -5000.55
			Else
				' CurrentPolyline gets the removed segment, from slot Time back to slot Time-1.
				CurrentPolyline(dca_x(Time), dca_y(Time), dca_x(Time - 1), dca_y(Time - 1))
				dca_lastx = dca_x(Time - 1)
				dca_lasty = dca_y(Time - 1)
			End If
			Coorlist.Focus()
			Coordeal.Focus()
		End If
	End Sub

	''' <summary>
	''' project.dca holds pairs of lines, a point name and then its coordinates. Each pair fills the
	''' slot equal to the list count after the name is added. The handler under L1 grows the arrays
	''' on demand: error 9 (subscript out of range) or 91 adds ten slots past Time and retries the
	''' failing statement, and error 53 (file not found) skips it.
	''' </summary>
	Private Sub DcontoursA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Time As Short
		On Error GoTo L1
		checker(4) = 0
        ToolDcontours.AutoSize = False
        ToolDcontours.ImageScalingSize = imageScalingSize
        ToolDcontours.AutoSize = True
        Modebox.Font = fontModeBox
        ToolDcontours.Renderer = New ToolStripOverride()
        dca_lastx = -5000.55
        dca_lasty = -5000.55
		If Dir(project & ".dca") <> "" Then
			' Channel 1 is shared with other routines, so it is closed before reuse.
			FileClose(1)
			FileOpen(1, project & ".dca", OpenMode.Input)
			Coorlist.Items.Clear()
			Dim line As String
			Do Until EOF(1)
				Input(1, line)
				Coorlist.Items.Add(line)
				Time = Coorlist.Items.Count
				If Not EOF(1) Then
					Input(1, line)
					' Each point line holds x and y written by PrintLine with a run of spaces
					' between them (one to fourteen, to the next print zone). The first piece of
					' the split on single spaces is therefore x and the last is y, whatever the run
					' length.
					Dim parts() As String = Split(Trim(line), " ")
					dca_x(Time) = parts(0)
					dca_y(Time) = parts(UBound(parts))
				End If
			Loop
			FileClose(1)
			' An empty file still leaves one item, the Extents placeholder.
			If Coorlist.Items.Count = 0 Then Coorlist.Items.Add("Extents")
			Dim parameters As GeneralParameters.Parameters
			generalParam.readparameters(parameters)
			' A border whose first item is the translated Extents name gets no last point.
			' Otherwise the last slot becomes the last point and the last item is selected. For
			' example, four names give Time=4, the last point from dca_x(4) and selected index 3.
			If Coorlist.Items(0) = convertstring("Extents", parameters.lang) Then Time = 0
			If Time > 0 Then
				dca_lastx = dca_x(Time)
				dca_lasty = dca_y(Time)
				Coorlist.SetSelected(Time - 1, True)
				Coorlist.SelectedIndex = Time - 1
			End If
		End If
		checker(4) = 0
		Modebox.SelectedIndex = 0
		Dim parameter As GeneralParameters.Parameters
		generalParam.readparameters(parameter)
		' A stored level of 0 counts as unset and shows index 3.
		If parameter.Smoothlevel = 0 Then
			LevelSmooth.SelectedIndex = 3
		Else
			LevelSmooth.SelectedIndex = parameter.Smoothlevel
		End If
		Triangles.CheckState = parameter.dcst
		shrink.CheckState = parameter.Dshrink
		smooth.CheckState = parameter.dcsc
		Border.CheckState = parameter.DBorder
		TriOnly.CheckState = parameter.DTriOnly
		' Zero values show as the translated None or Default text instead of a number.
		If parameter.Dmil = 0 Then
			mil.Text = convertstring("None", parameter.lang)
		Else
			mil.Text = Str(PortVal(parameter.Dmil))
		End If
		If parameter.dci = 0 Then
			intervals.Text = convertstring("Default", parameter.lang)
		Else
			intervals.Text = parameter.dci
		End If
		Exit Sub
L1:
		Select Case Err.Number
			Case &H35
				Resume Next
			Case 9, &H5B
				ReDim Preserve dca_x(Time + 10)
				ReDim Preserve dca_y(Time + 10)
				Resume
		End Select
	End Sub

	''' <summary>
	''' Writes the border in the pair format that the Load handler reads: each name, then the
	''' coordinates from slot index+1. It then shrinks both arrays to a single slot and stores the
	''' check boxes, interval, mil value and smoothing level. On error 9 the arrays grow by ten
	''' slots past Time and the print is retried.
	''' </summary>
	Private Sub DcontoursA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim Time As Object
		On Error GoTo L1
		' An empty list is saved as the Extents placeholder so the file never has zero pairs.
		If Coorlist.Items.Count = 0 Then Coorlist.Items.Add("Extents")
		FileClose(1)
		FileOpen(1, project & ".dca", OpenMode.Output)
		For Time = 0 To Coorlist.Items.Count - 1
			PrintLine(1, Coorlist.Items.Item(Time))
			' Arrays still at one slot mean no point was ever stored, so each name is written with
			' 0 0.
			If UBound(dca_x) = 0 Then
				PrintLine(1, "0", "0")
			Else
				PrintLine(1, dca_x(Time + 1), dca_y(Time + 1))
			End If
		Next
		FileClose(1)
		' Shrinking to slot 0 makes the next session start from empty arrays, and any write to
		' slot 1 then raises error 9 so the arrays grow.
		ReDim dca_x(0)
		ReDim dca_y(0)
		checker(4) = 0
		Dim parameters As GeneralParameters.Parameters
		generalParam.readparameters(parameters)
		parameters.dcst = Triangles.CheckState
		parameters.dci = PortVal(intervals.Text)
		parameters.Dshrink = shrink.CheckState
		parameters.Dmil = PortVal(mil.Text)
		parameters.dcsc = smooth.CheckState
		parameters.DBorder = Border.CheckState
		parameters.Smoothlevel = LevelSmooth.SelectedIndex
		parameters.DTriOnly = TriOnly.CheckState
		generalParam.writeparameters(parameters)
		Exit Sub
L1:
		Select Case Err.Number
			Case &H9
				ReDim Preserve dca_x(Time + 10)
				ReDim Preserve dca_y(Time + 10)
				Resume
			Case &H35
				Resume Next
		End Select
	End Sub

    ''' <summary>
    ''' Runs the full design update. It checks that topography exists and warns if design layers are
    ''' on. It rewrites the .g file, closes the border, reads the interval and mil values, and calls
    ''' bw. It then rebuilds the Dll3 object from .dor and .dri, sets the contour and triangle
    ''' layers, handles extra heights and refreshes. Any error jumps to L0, which closes every file
    ''' and ends the progress bar.
    ''' </summary>
    Private Sub btnApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnApply.Click

		Dim color1 As Object
		Dim lookup As Object
		Dim line As Object
		Dim two_longs1 As two_longs
		Dim PP() As Cbordertype
		On Error GoTo L0
		Dim parameters As GeneralParameters.Parameters
		generalParam.readparameters(parameters)
		parameters.Smoothlevel = LevelSmooth.SelectedIndex
		generalParam.writeparameters(parameters)
		' Nx of zero is taken to mean no topography, so nothing is changed.
		If Nx = 0 Then
			MsgBox(convertstring("No topography has been computed", parameters.lang), MsgBoxStyle.YesNo + MsgBoxStyle.AbortRetryIgnore, "Error message")
			Exit Sub
		End If
		Dim result As Object
		If isLayerOn(LayersName("Designplanes")) = 1 Or isLayerOn(LayersName("Designcontours0")) = 1 Then
			result = MsgBox(convertstring("About to make changes in design!", parameters.lang), MsgBoxStyle.OkCancel, "Warning!")
			If result = MsgBoxResult.Cancel Then Exit Sub
		End If
		ew.ProgressBar.Value = 0
		ew.ProgressBar.Visible = True
		percent = 1
		Refresh()
		Cursor.Current = Cursors.WaitCursor
		printstatus(convertstring("Creating layer...", parameters.lang), -1)

		FileClose(1)
		' Copies first_number into second_number in every two_longs record of the .g file.
		' recordstep is one twenty-fourth of the record count, so the bar climbs about 24 steps
		' before being set to 26. For example, 2400 records give a step of 100, and each hundredth
		' record adds one percent.
		FileOpen(1, project & ".g", OpenMode.Random, , , Len(two_longs1))
		Dim recordstep As Integer = CInt(LOF(1) / Len(two_longs1) / 24)
		For i As Integer = 1 To LOF(1) / Len(two_longs1) Step 1
			FileGet(1, two_longs1, i)
			two_longs1.second_number = two_longs1.first_number
			FilePut(1, two_longs1, i)
			If ((i Mod recordstep) = 0) Then
				If percent > 100 Then percent = 100
				ew.ProgressBar.Value = CInt(percent)
				percent = percent + 1
			End If
		Next
		FileClose(1)
		ew.ProgressBar.Value = 26
		Dim item As Object
        Dim didUserWantsOverwriteManualHeights As Boolean
        Dim object2 = Coorlist.Items.Count
		If object2 = 0 Then Coorlist.Items.Add(convertstring("Extents", parameters.lang))
		' Only a real border is closed here, not the Extents placeholder. With fewer than three
		' points the handler returns before any contour work, though the .g rewrite above has
		' already run.
		If object2 <> 0 And Coorlist.Items.Item(0) <> convertstring("Extents", parameters.lang) Then
			If object2 < 3 Then Return
			findx = dca_x(1)
			findY = dca_y(1)
            ' An open border is closed by appending a copy of the first point under the first
            ' item's name. For example, A, B, C becomes A, B, C, A. Arrays that end at the last
            ' point (as pick mode leaves them) grow by the one slot.
            If findx <> dca_x(object2) Or findY <> dca_y(object2) Then
                item = 1
                object2 = object2 + 1
                If UBound(dca_x) < object2 Then ReDim Preserve dca_x(object2) : ReDim Preserve dca_y(object2)
                dca_x(object2) = findx
                dca_y(object2) = findY
                dca_lastx = findx
                dca_lasty = findY
                Coorlist.Items.Add(Coorlist.Items(0))
                Coorlist.SetSelected(Coorlist.Items.Count - 1, True)
                Coorlist.SelectedIndex = Coorlist.Items.Count - 1
                If dca_lastx <> -5000.55 And dca_lasty <> -5000.55 Then CurrentPolyline(dca_x(object2 - 1), dca_y(object2 - 1), findx, findY)
            End If
        End If

		Modebox.SelectedIndex = 0
		checker(4) = 0

        ' The interval is read from the intervals control on the DContours form. A non-number, or
        ' any value outside 0.1 to 10, becomes 0 and the box shows Default. For example, 15 gives
        ' 0.
        If IsNumeric(DContours.Controls("intervals").Text) Then
            intensity = DContours.Controls("intervals").Text
        Else
            intensity = 0
        End If

        If intensity < 0.1 Or intensity > 10 Then
            DContours.Controls("intervals").Text = convertstring("Default", parameters.lang)
            intensity = 0
        End If

        ' A mil value that converts to 0 is shown as None.
        If PortVal(mil.Text) = 0 Then mil.Text = "None"

		DContours.Refresh()
		generalParam.readparameters(parameters)
		' num is 0 for the Extents placeholder, and otherwise it is the item count, including any
		' closing point appended above.
		If Coorlist.Items.Item(0) = convertstring("Extents", parameters.lang) Then
			lookup = 0
		Else
			lookup = Coorlist.Items.Count
		End If
		ReDim PP(1)
		PP(1).num = lookup
		' CopyArray gives bw its own arrays, so bw does not work on dca_x and dca_y directly.
		PP(1).X = VB6.CopyArray(dca_x)
		PP(1).Y = VB6.CopyArray(dca_y)
        ' bw's Boolean result decides below whether the contour layers are switched on or all
        ' turned off.
        didUserWantsOverwriteManualHeights = bw(PP, LayersName("Designcontours0"), intensity, parameters.Dcla, layersScaleIndex(LayersName("Designcontours0")), Triangles.CheckState, shrink.CheckState, 0, PortVal(mil.Text), False, smooth.CheckState, Border.CheckState, TriOnly.CheckState)


        ' Any earlier Dll3 object is destroyed first, so ObjptrDesign never holds a stale handle
        ' when the new one is created.
        If ObjptrDesign <> 0 Then
            DestroyDll3(ObjptrDesign)
            ObjptrDesign = 0
        End If
        ObjptrDesign = CreateDll3()
		line = LoadDataAndCreateCellsDll3(ObjptrDesign, project & ".dor", project & ".dri")

        If TriOnly.CheckState <> CheckState.Checked Then
            If didUserWantsOverwriteManualHeights Then
                For counter As Integer = 0 To 4
                    ' Covers the five contour layers that follow Designcontours0. A layer is
                    ' switched on only when its Dcla entry has Unused = 0 and waschanged marks it.
                    ' Any other layer is switched off.
                    If parameters.Dcla(counter).Unused = 0 And waschanged(counter) Then
                        isLayerOn(LayersName("Designcontours0") + counter) = 1
                        cil(LayersName("Designcontours0") + counter) = True
                    Else
                        isLayerOn(LayersName("Designcontours0") + counter) = 0
                    End If
                Next counter
                If a14 And cil(LayersName("Designcontours0")) = False Then cil(LayersName("Designcontours0")) = True
                If a14 Then cil(LayersName("Designtriangles")) = True
                If Triangles.CheckState = CheckState.Checked Then
                    isLayerOn(LayersName("Designtriangles")) = 1
                Else
                    ' Layer files are named project.l plus the layer number. The triangle layer
                    ' file is deleted when triangles are not wanted.
                    If Dir(project & ".l" & Trim(Str(LayersName("Designtriangles")))) <> "" Then Kill(project & ".l" & Trim(Str(LayersName("Designtriangles"))))
                    isLayerOn(LayersName("Designtriangles")) = 0
                End If
                If isLayerOn(LayersName("Designplanes")) = 1 Then cil(LayersName("Designplanes")) = True
                ' With dce = 1, heights are added to the contours and the height file is reordered
                ' when that succeeds. Otherwise each existing layer file for statussender+0 to +4
                ' is converted to 2D, using statussender's current value.
                If parameters.dce = 1 Then
                    statussender = LayersName("Designcontours0")
                    If addcontoursheight((smooth.CheckState)) = True Then ReorderFileHeight()
                Else
                    For counter As Integer = 0 To 4
                        Dim BmsFile As String = project & ".l" & Trim(Str(statussender + counter))
                        Dim trFile As String = ".l" & Trim(Str(statussender + counter))
                        If Dir(BmsFile) <> "" Then Convert3DPolyTo2D(trFile)
                    Next counter
                End If
            Else
                ' Turns off seven layers from Designcontours0 onward.
                For color1 = 0 To 6
                    isLayerOn(LayersName("Designcontours0") + color1) = 0
                Next color1
            End If
            ' The border is saved again so that a closing point appended above is kept in
            ' project.dca.
            If Coorlist.Items.Count > 1 Then
                FileClose(1)
                FileOpen(1, project & ".dca", OpenMode.Output)
                For line = 0 To Coorlist.Items.Count - 1
                    PrintLine(1, Coorlist.Items.Item(line))
                    PrintLine(1, dca_x(line + 1), dca_y(line + 1))
                Next
                FileClose(1)
            End If
        Else
            cil(LayersName("Designtriangles")) = True
            If Triangles.CheckState = CheckState.Checked Then
                isLayerOn(LayersName("Designtriangles")) = 1
            Else
                If Dir(project & ".l" & Trim(Str(LayersName("Designtriangles")))) <> "" Then Kill(project & ".l" & Trim(Str(LayersName("Designtriangles"))))
                isLayerOn(LayersName("Designtriangles")) = 0
            End If
        End If

        ''Addicional Heights
        Dim his As Integer
        ' Saved extra topography heights, stored in arrays from 1 to pointscount, are added back
        ' and the height file is reordered. When saving is off, the stored heights are deleted
        ' instead.
        If parameters.SaveAddTopoHeights Then
            Dim X() As Double
            Dim Y() As Double
            Dim H() As Double
            Dim code() As Double
            Dim pointscount As Short
            somefunc.GetAddHeightsData(X, Y, H, code, pointscount, 1)
            If pointscount > 0 Then
                For his = 1 To pointscount
                    Addheights2(X(his), Y(his), H(his), code(his))
                Next
            End If
            ReorderFileHeight()
        Else
            somefunc.DeleteAddedHeightsFromDB(1)
        End If

		UpdateLayers()
		percent = ew.ProgressBar.Value
		ACADrefresh("")
		Cursor.Current = Cursors.Default
		Exit Sub
' FileClose with no argument closes every open file, so channel 1 is released whatever step
' failed.
L0:
		FileClose()
		Cursor.Current = Cursors.Default
		ProgressBarFinish()
	End Sub

	''' <summary>
	''' Loads the first border of a .dis file. Each line carries x, y, height and a border number in
	''' fixed columns taken from the parameters. Points are named Bor1, Bor2 and so on. An open
	''' border is closed by appending its first point. Error 9 or 91 adds twenty slots and retries,
	''' error 53 offers to pick another file, and any other error ends the load quietly.
	''' </summary>
	Private Sub load_Click()
		Dim newp As Object
		Dim line As String
		Dim startl As Short
		Dim f7 As Short
		Dim Time As Short
		Dim recording As GeneralParameters.Parameters
		On Error GoTo L1
L0:
		OpenFileDialog1.FileName = ""
		OpenFileDialog1.Title = "Open"
		OpenFileDialog1.Filter = "Dis files (*.Dis)|*.dis"
		OpenFileDialog1.FilterIndex = 1
		OpenFileDialog1.FileName = lastFileName
		OpenFileDialog1.InitialDirectory = lastDirect
		If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
			lastFileName = OpenFileDialog1.FileName
			lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
		Else
			Exit Sub
		End If
		Dim XX As String = cut_point(OpenFileDialog1.FileName)
		XX = XX & ".dis"
		FileClose(1)
		' Opening and closing at once makes a missing file raise error 53 before the current
		' border is cleared below, so Cancel leaves it intact.
		FileOpen(1, XX, OpenMode.Input)
		FileClose(1)
		generalParam.readparameters(recording)
		Cursor.Current = Cursors.WaitCursor
		printstatus(convertstring("Analayzing Dis file...", recording.lang), -1)
		' Any unset column range falls back to 11-20 for x, 21-30 for y, 31-40 for height and
		' 41-50 for the number. An end column before its start becomes start+9. For example, start
		' 5 with end 3 gives end 14.
		If recording.xst <= 0 Then recording.xst = 11
		If recording.xend <= 0 Then recording.xend = 20
		If recording.xend < recording.xst Then recording.xend = recording.xst + 9
		If recording.yst <= 0 Then recording.yst = 21
		If recording.yend <= 0 Then recording.yend = 30
		If recording.yend < recording.yst Then recording.yend = recording.yst + 9
		If recording.hest <= 0 Then recording.hest = 31
		If recording.heend <= 0 Then recording.heend = 40
		If recording.heend < recording.hest Then recording.heend = recording.hest + 9
		If recording.nost <= 0 Then recording.nost = 41
		If recording.noend <= 0 Then recording.noend = 50
		If recording.noend < recording.nost Then recording.noend = recording.nost + 9
		' Cut back to slot 0, so the first store into slot 1 raises error 9 and the handler grows
		' both arrays.
		ReDim dca_x(0)
		ReDim dca_y(0)
		dca_lastx = -5000.55
		dca_lasty = -5000.55
		Coorlist.Items.Clear()
		FileClose(1)
		FileOpen(1, XX, OpenMode.Input)
		line = LineInput(1)
		' The first line's number field names the border. Reading stops at end of file or at the
		' first line whose number differs; that line starts the next border and is not stored.
		startl = PortVal(Mid(line, recording.nost, recording.noend - recording.nost + 1))
		f7 = startl
		Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
		Time = Coorlist.Items.Count
		findx = PortVal(Mid(line, recording.xst, recording.xend - recording.xst + 1))
		findY = PortVal(Mid(line, recording.yst, recording.yend - recording.yst + 1))
		dca_x(Time) = findx
		dca_y(Time) = findY
		dca_lastx = findx
		dca_lasty = findY
		Do Until EOF(1) Or startl <> f7
			line = LineInput(1)
			f7 = PortVal(Mid(line, recording.nost, recording.noend - recording.nost + 1))
			If startl <> f7 Then Exit Do
			Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
			Time = Coorlist.Items.Count
			findx = PortVal(Mid(line, recording.xst, recording.xend - recording.xst + 1))
			findY = PortVal(Mid(line, recording.yst, recording.yend - recording.yst + 1))
			dca_x(Time) = findx
			dca_y(Time) = findY
			dca_lastx = findx
			dca_lasty = findY
		Loop
		FileClose(1)
		' Closes the loaded border when the last point differs from the first. For example, points
		' P, Q, R become P, Q, R, P.
		If (dca_x(1) <> dca_x(Time)) Or (dca_y(1) <> dca_y(Time)) Then
			Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
			Time = Coorlist.Items.Count
			findx = dca_x(1)
			findY = dca_y(1)
			dca_x(Time) = findx
			dca_y(Time) = findY
			dca_lastx = findx
			dca_lasty = findY
		End If
		Cursor.Current = Cursors.Default
		Dim message As String = ""
		printstatus(message, -1)
		Coordeal.Focus()
		Exit Sub
L1:
		Select Case Err.Number
			Case 9, 91
				ReDim Preserve dca_x(Time + 20)
				ReDim Preserve dca_y(Time + 20)
				Resume
			Case &H35
				newp = MsgBox(convertstring("File not found!", recording.lang), MsgBoxStyle.OkCancel, convertstring("Error message", recording.lang))
				If newp = MsgBoxResult.Cancel Then Exit Sub
				Resume L0
			Case &H7FD3
				Resume Next
			Case Else
				FileClose(1)
				Cursor.Current = Cursors.Default
				message = ""
				printstatus(message, -1)
				Exit Sub
		End Select
	End Sub

	''' <summary>
	''' Index 2 starts pick mode and index 1 locate mode, both after removing an untranslated
	''' Extents placeholder. Index 3 starts selection mode. Index 0 only brings the CAD window back.
	''' Every exception is swallowed.
	''' </summary>
	Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.SelectedIndexChanged
		Dim oBDy As Boolean
		Dim filter(7) As Short
		Dim FilterData(7) As Object
		Try
            RestoreACADWindow(100)
            Select Case Modebox.SelectedIndex
                Case 2    'Pick Mode
                    If Coorlist.Items.Count > 0 AndAlso Coorlist.Items.Item(0) = "Extents" Then Coorlist.Items.Clear()

                    AcadCommnadsMode.CommandPickMode(ParentControlType.designContours, Coorlist, dca_x, dca_y, Nothing, Nothing, dca_lastx, dca_lasty, "Pick point/Close/(Esc)nd:", "Close", oBDy, True, LayersName("Designpointsnames"))

                Case 1    'Locate Mode
                    RestoreACADWindow(1)
                    If Coorlist.Items.Count > 0 AndAlso Coorlist.Items.Item(0) = "Extents" Then Coorlist.Items.Clear()
                    AcadCommnadsMode.CommandLocateMode(ParentControlType.designContours, Coorlist, dca_x, dca_y, Nothing, Nothing, dca_lastx, dca_lasty, oBDy, "Pick point/Close/(Esc)nd:", "Close", True)
                Case 3    'selection
                    ' The filter pairs group code -4 (operator) with 0 (entity type), so the
                    ' selection takes only LWPOLYLINE or POLYLINE entities.
                    filter(0) = -4 : FilterData(0) = "<or"
                    filter(1) = -4 : FilterData(1) = "<and"
                    filter(2) = 0 : FilterData(2) = "LWPOLYLINE"
                    filter(3) = -4 : FilterData(3) = "and>"
                    filter(4) = -4 : FilterData(4) = "<and"
                    filter(5) = 0 : FilterData(5) = "POLYLINE"
                    filter(6) = -4 : FilterData(6) = "and>"
                    filter(7) = -4 : FilterData(7) = "or>"
                    AcadCommnadsMode.CommandSelectMode(ParentControlType.designContours, dca_x, dca_y, Nothing, dca_lastx, dca_lasty, True, filter, FilterData)
            End Select
        Catch ex As Exception
		End Try
	End Sub

    ''' <summary>
    ''' Inserts the name at the given index while that index is inside the list, and appends it
    ''' otherwise. For example, with three items, index 3 appends.
    ''' </summary>
    Public Sub UpadatePickMode(ByVal pointName As String, ByVal selectedIndex As Short)
		Try
            If selectedIndex < Coorlist.Items.Count Then
                Coorlist.Items.Insert(selectedIndex, pointName)
            Else
                Coorlist.Items.Add(pointName)
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Works like UpadatePickMode, then selects the matching row in surfaceFrm.
	''' </summary>
	Public Sub UpadateLocateMode(ByVal pointName As String, ByVal selectedIndex As Short, ByVal findPointIndex As Integer)
		Dim m_row_str As String
		Try
            If selectedIndex < Coorlist.Items.Count Then
                Coorlist.Items.Insert(selectedIndex, pointName)
            Else
                Coorlist.Items.Add(pointName)
            End If
            surfaceFrm.SelectedRowByIndex(findPointIndex, False)
        Catch ex As Exception
		End Try
    End Sub

	''' <summary>
	''' Replaces the whole border with the j points that UpdateSelectModeGeneric returns. The arrays
	''' are sized to exactly j, each point is named &lt;Noname&gt;, and the last item is selected.
	''' Heights go into the local H and are not kept. The last point is stored in lastx and lasty.
	''' </summary>
	Public Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
		Dim color1 As Object
		Dim x_array() As Double
		Dim y_array() As Double
		Dim startl() As Single
		Dim H() As Single
		Dim j As Short
		Try
			UpdateSelectModeGeneric(pselection, closepoly, x_array, y_array, startl, j)
			If Coorlist IsNot Nothing Then Coorlist.Items.Clear()
			ReDim dca_x(j)
			ReDim dca_y(j)
			ReDim H(j)
			Dim limit As Short = j
			For color1 = 1 To limit
				If Coorlist IsNot Nothing Then Coorlist.Items.Add("<Noname>")
				dca_x(color1) = x_array(color1)
				dca_y(color1) = y_array(color1)
				H(color1) = startl(color1)
			Next
			lastx = dca_x(j)
			lasty = dca_y(j)
			If Coorlist IsNot Nothing Then Coorlist.SelectedIndex = j - 1
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Called when a mode finishes. The mode's arrays are taken only when it left a last point. If
	''' closing was asked for, a line from the last point back to the first is drawn in model space,
	''' the first item's name is appended, and the first point is copied into the new last slot. The
	''' previous active layer is then restored with errors ignored. Finally the mode box goes back
	''' to index 0.
	''' </summary>
	Public Sub ModeBoxClose(ByVal closepoly As Boolean, ByVal m_dca_x() As Double, ByVal m_dca_y() As Double, ByVal m_dca_lastx As Double, ByVal m_dca_lasty As Double)
        Dim second As Object
        Dim Name As Object
        Dim layer_color As Double()
        Dim pointdum As Double()
        ReDim layer_color(2)
        ReDim pointdum(2)

        dca_lastx = m_dca_lastx
        dca_lasty = m_dca_lasty
        If dca_lastx <> -5000.55 Then
            dca_x = m_dca_x
            dca_y = m_dca_y
        End If

        If closepoly = True And dca_lastx <> -5000.55 Then

            Name = Coorlist.Items.Item(0)
            pointdum(0) = dca_x(1)
            pointdum(1) = dca_y(1)
            layer_color(0) = dca_lastx
            layer_color(1) = dca_lasty


            If BricscadVersion Then
                Dim Layer As String = icadDoc.activelayer.Name
                SetUnused()
                second = icadDoc.ModelSpace.AddLine(layer_color, pointdum)
                second.update()
                icadDoc.Regen(0)
                On Error Resume Next
                icadDoc.activelayer = icadDoc.Layers.Item(Layer)
            Else
                Dim Layer As String = acadapp.ActiveDocument.activelayer.Name
                SetUnused()
                second = acadapp.ActiveDocument.ModelSpace.AddLine(layer_color, pointdum)
                On Error Resume Next
                acadapp.ActiveDocument.activelayer = acadapp.ActiveDocument.Layers.Item(Layer)
            End If

            Coorlist.Items.Add(Name)
            Coorlist.SelectedIndex = Coorlist.Items.Count - 1
            Dim polyLenght As Short = Coorlist.Items.Count
            ' The new count equals the slot of the appended item, because item i lives in slot
            ' i+1.
            dca_x(polyLenght) = dca_x(1)
            dca_y(polyLenght) = dca_y(1)
            dca_lastx = dca_x(1)
            dca_lasty = dca_y(1)
        End If

        Modebox.SelectedIndex = 0
    End Sub

	''' <summary>
	''' Closes the border the same way Apply does, without running the contour work. It needs at
	''' least three points. Error 9 adds twenty slots past f7 and retries, since the closing point
	''' may fall past the end of the arrays.
	''' </summary>
	Private Sub Setbutton_Click()
		Dim object1 As Object
		On Error GoTo L0

		Dim f7 As Short = Coorlist.Items.Count
		If f7 < 3 Then Exit Sub
		findx = dca_x(1)
		findY = dca_y(1)
        If findx <> dca_x(f7) Or findY <> dca_y(f7) Then
            object1 = 1
            f7 = f7 + 1
            dca_x(f7) = findx
            dca_y(f7) = findY
            dca_lastx = findx
            dca_lasty = findY
            Coorlist.Items.Add(Coorlist.Items(0))
            Coorlist.SetSelected(Coorlist.Items.Count - 1, True)
            Coorlist.SelectedIndex = Coorlist.Items.Count - 1
            If dca_lastx <> -5000.55 And dca_lasty <> -5000.55 Then CurrentPolyline(dca_x(f7 - 1), dca_y(f7 - 1), findx, findY)
        End If
		Modebox.SelectedIndex = 0
		checker(4) = 0
		Exit Sub
L0:
		Select Case Err.Number
			Case &H9
				ReDim Preserve dca_x(f7 + 20)
				ReDim Preserve dca_y(f7 + 20)
				Resume
		End Select
	End Sub

	''' <summary>
	''' Draws one line per consecutive pair of slots, so four points give three lines. It does
	''' nothing for an empty list or the Extents placeholder. The active layer is restored
	''' afterwards. Any error before that ends the routine silently.
	''' </summary>
	Private Sub ShowBorder()
		Dim first As Object
		Dim length As Object
		Dim Time As Short
		Dim startP(2) As Double, endP(2) As Double
		Dim first1 As Object
		On Error GoTo L0
		If Coorlist.Items.Count = 0 Or Coorlist.Items.Item(0) = "Extents" Then Exit Sub
		Time = Coorlist.Items.Count
		startP(2) = 0
		endP(2) = 0
		If BricscadVersion Then
			Dim Layer As String
			Layer = icadDoc.activelayer.Name
			SetUnused()
			For length = 1 To Time - 1
				startP(0) = dca_x(length)
				startP(1) = dca_y(length)
				endP(0) = dca_x(length + 1)
				endP(1) = dca_y(length + 1)
				first = icadDoc.ModelSpace.AddLine(icadApp.Library.CreatePoint(startP(0), startP(1), 0), icadApp.Library.CreatePoint(endP(0), endP(1), 0))
			Next
			On Error Resume Next
			icadDoc.activelayer = icadDoc.Layers.Item(Layer)
			first.update()
			icadDoc.Regen(0)
		Else
			Dim Layer As String
			Layer = acadapp.ActiveDocument.activelayer.Name
			SetUnused()
			For length = 1 To Time - 1
				startP(0) = dca_x(length)
				startP(1) = dca_y(length)
				endP(0) = dca_x(length + 1)
				endP(1) = dca_y(length + 1)
				first1 = acadapp.ActiveDocument.ModelSpace.AddLine((startP), (endP))
			Next
			On Error Resume Next
			acadapp.ActiveDocument.activelayer = acadapp.ActiveDocument.Layers.Item(Layer)
			first1.update()
		End If
		Exit Sub
L0:
	End Sub

	''' <summary>
	''' checker(43) guards against re-entry while a height line is being added, and it is cleared
	''' again on both exit paths. Only in a14 mode, and only when getline returns True, is the
	''' height added and optionally saved. The four contour layers are then marked for redraw.
	''' </summary>
	Private Sub Pickmode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pickmode.CheckStateChanged
		Dim point2 As Double
		Dim point1 As Double
		Dim point4 As Double
		Dim point3 As Double
		Dim enter As Short
		If checker(43) = 1 Then Exit Sub
		On Error GoTo L0
		Dim parameters As GeneralParameters.Parameters
		generalParam.readparameters(parameters)
		checker(43) = 1
		If a14 = True Then
			If getline(point1, point2, point3, point4) Then
				Addheights2((point1), (point2), (point3), (point4))
				If parameters.SaveAddDesHeights Then
					enter = 1
					somefunc.SetAddHeightsData((point1), (point2), (point3), (point4), enter)
				End If
				cil(LayersName("Designcontours0")) = True
				cil(LayersName("Designcontours1")) = True
				cil(LayersName("Designcontours2")) = True
				cil(LayersName("Designcontours3")) = True
				ReorderFileHeight()
				UpdateLayers()
				Dim message As String = ""
				ACADrefresh(message)
			End If
		End If
		checker(43) = 0
		Exit Sub
L0:
		checker(43) = 0
	End Sub

    ''' <summary>
    ''' Dispatches by toolbar item name with errors ignored. Display calls the Pickmode handler
    ''' directly with a new EventArgs.
    ''' </summary>
    Private Sub ToolDcontours_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolDcontours.ItemClicked

        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "Load"
                Call load_Click()
            Case "Delete"
                Call erasebutton_Click()
            Case "Clearall"
                Call Clearallbutton_Click()
            Case "Showb"
                Call ShowBorder()
            Case "Status"
                menu_options_selected = 401
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "Setc"
                Call Setbutton_Click()
            Case "Display"
                Call Pickmode_CheckStateChanged(Pickmode, New System.EventArgs())
        End Select
    End Sub

End Class

' Lets the user build a border polygon for topographic contours and then generates the contour,
' triangle and related layers inside it. Border point names live in Coorlist and their coordinates
' in tca_x and tca_y, where list item k pairs with array index k + 1 and index 0 is not used; a
' first item of "Extents" means no border. tca_lastx and tca_lasty hold the last entered point,
' and -5000.55 means there is none. The points are read from the project's .tca file on load and
' come from typed entries, from the CAD pick, locate and select modes, or from a .dis file. They
' are closed back to their first point and written back to .tca on close and after generation. The
' layer button passes the border to bw, rebuilds the triangle object from the .cor and .tri files,
' and updates layer visibility and change flags.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class TcontoursA
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Empties the border after the user confirms, and Cancel changes nothing. tca_x and tca_y keep
	''' their values, but the sentinel in tca_lastx and tca_lasty marks that there is no last point.
	''' </summary>
	Private Sub Clearallbutton_Click()
		Dim params As GeneralParameters.Parameters
		generalParam.readparameters(params)
		If MsgBox(convertstring("About to erase borders!", params.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", params.lang)) = MsgBoxResult.Cancel Then Exit Sub
		Coorlist.Items.Clear()
		tca_lastx = -5000.55
		tca_lasty = -5000.55
		' Index 0 is the idle mode: Modebox_SelectedIndexChanged starts no CAD command for it.
		Modebox.SelectedIndex = 0
		Coorlist.Focus()
		Coordeal.Focus()
	End Sub

	''' <summary>
	''' Closes the CAD pane before Tcontours itself is closed.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
		Call Close_Pane()
		Tcontours.Close()
	End Sub

	Private Sub Coordeal_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Coordeal.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim text As String
		Dim temp1() As String
		Dim temp() As Single
		Dim params As GeneralParameters.Parameters
		generalParam.readparameters(params)

		On Error GoTo LocalErrorHandler
		text = Trim(Coordeal.Text)
		' Only Enter with non-blank text hands the entry to a14keydown_press, together with the
		' list, both coordinate arrays and the last point; other keys and blank entries do
		' nothing.
		If KeyCode = System.Windows.Forms.Keys.Enter And text <> "" Then
			Call a14keydown_press(Coordeal, Coorlist, tca_x, tca_y, temp, temp1, tca_lastx, tca_lasty, Tpontslist)
		End If

		Exit Sub
' Any error only restores the default cursor, leaving the list and arrays in whatever state they
' had reached.
LocalErrorHandler:
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

	Private Sub erasebutton_Click()
		Call a14erasepoint(Coorlist, tca_x, tca_y, Nothing, Nothing, "UNUSED")
    End Sub

    ''' <summary>
    ''' Restores the border from the .tca file, then restores the checkboxes, smoothing level and
    ''' text boxes from the saved parameters.
    ''' </summary>
    Private Sub TcontoursA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim params As GeneralParameters.Parameters
        Dim text As String

        On Error GoTo LocalErrorHandler

        ToolTcontours.AutoSize = False
        ToolTcontours2.AutoSize = False
        ToolTcontours.ImageScalingSize = GlobalParams.imageScalingSize
        ToolTcontours2.ImageScalingSize = GlobalParams.imageScalingSize
        ToolTcontours.AutoSize = True
        ToolTcontours2.AutoSize = True
        Modebox.Font = fontModeBox

        generalParam.readparameters(params)
        tca_lastx = -5000.55
        tca_lasty = -5000.55
        Dim tempo() As String
        Dim i As Short
        ' The .tca file holds pairs of lines: a point name, then its x and y printed in two print
        ' zones by PrintLine. If the file is missing, reading is skipped and the list keeps
        ' whatever it already holds.
        If Dir(project & ".tca") <> "" Then

            ' Channel 1 is closed first, because FileOpen fails on a file number that is still
            ' open, and other methods here use the same channel.
            FileClose(1)
            FileOpen(1, project & ".tca", OpenMode.Input)
            Coorlist.Items.Clear()
            ' The arrays start with indices 0 to 20. The name count i serves as the 1-based index
            ' for the coordinate line read after that name.
            ReDim tca_x(20), tca_y(20)

            i = 0
            ' A trailing name with no coordinate line is still added to the list, but it gets no
            ' coordinates.
            Do While Not EOF(1)
                Input(1, text)
                Coorlist.Items.Add((text))
                i = i + 1
                If Not EOF(1) Then
                    Input(1, text)
                    ' The line is split on single spaces and only the first and last pieces are
                    ' kept, so blank pieces from the padding between the two numbers (one to
                    ' fourteen spaces, to the next print zone) are ignored.
                    tempo = Split(Trim(text), " ")
                    ' i is a 1-based index, so growth is needed once it passes Length - 1. Errors
                    ' 9 and 91 in the handler below also grow the arrays to i + 10 and retry the
                    ' failing assignment.
                    If i > tca_x.Length - 1 Then
                        tca_x.Resize(i + 10)
                        tca_y.Resize(i + 10)
                    End If

                    tca_x(i) = CDbl(tempo(0))
                    tca_y(i) = CDbl(tempo(UBound(tempo)))
                End If
            Loop

            FileClose(1)

            ' An empty file still leaves one item, so the list is never empty after loading; this
            ' item holds the untranslated word.
            If Coorlist.Items.Count = 0 Then
                Coorlist.Items.Add("Extents")
            End If

            ' When the first item is the translated "Extents" there is no border, so i becomes 0
            ' and no last point or selection is restored. Example: a file with four named points
            ' gives i = 4, takes the last point from tca_x(4) and tca_y(4), and selects list item
            ' 3.
            If Coorlist.Items.Item(0) = convertstring("Extents", params.lang) Then i = 0
            If i > 0 Then
                tca_lastx = tca_x(i)
                tca_lasty = tca_y(i)
                Coorlist.SetSelected(i - 1, True)
                Coorlist.SelectedIndex = i - 1
            End If

        End If

LoadSettings:
        checker(1) = 0
        ToolTcontours.Renderer = New ToolStripOverride()
        ToolTcontours2.Renderer = New ToolStripOverride()

        Modebox.SelectedIndex = 0
        generalParam.readparameters(params)
        Triangles.CheckState = params.tcst
        shrink.CheckState = params.TShrink
        ' A stored smoothing level of 0 is shown as list index 3 instead.
        If params.Smoothlevel = 0 Then
            LevelSmooth.SelectedIndex = 3
        Else
            LevelSmooth.SelectedIndex = params.Smoothlevel
        End If

        smooth.CheckState = params.tcsc
        Border.CheckState = params.TBorder
        TriOnly.CheckState = params.TriOnly
        ' Zero is shown as the translated word None; layer_Click puts None back in the box
        ' whenever PortVal of its text gives 0.
        If params.Tmil = 0 Then
            mil.Text = convertstring("None", params.lang)
        Else
            mil.Text = PortVal(params.Tmil)
        End If
        ' A zero interval is shown as the translated word Default; layer_Click treats any
        ' non-numeric interval text as 0.
        If params.tci = 0 Then
            intervals.Text = convertstring("Default", params.lang)
        Else
            intervals.Text = params.tci
        End If
        Exit Sub

LocalErrorHandler:
        ' Error 53 (file not found) skips to the settings. Errors 9 and 91 come from writing past
        ' the end of a coordinate array, or into one that is not set, so both arrays grow to i +
        ' 10 and the failing line runs again. Any other error sets the first strip's renderer and
        ' ends the load without the remaining settings.
        Select Case Err.Number
            Case 53
                Resume LoadSettings
            Case 9, 91
                ReDim Preserve tca_x(i + 10), tca_y(i + 10)
                Resume
            Case Else
                ToolTcontours.Renderer = New ToolStripOverride()
        End Select
    End Sub

	''' <summary>
	''' Saves the border to the .tca file and the form's options to the parameters, then clears the
	''' shared coordinate arrays.
	''' </summary>
	Private Sub TcontoursA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim params As GeneralParameters.Parameters

		On Error GoTo LocalErrorHandler

		generalParam.readparameters(params)
		' An empty list is saved as a single Extents entry, so the file always holds at least one
		' name and coordinate pair.
		If Coorlist.Items.Count = 0 Then Coorlist.Items.Add("Extents")

		FileClose(1)

		FileOpen(1, project & ".tca", OpenMode.Output)
		Dim i As Integer
		' List item i pairs with array index i + 1. When the arrays are Nothing, every point is
		' written as 0 0.
		For i = 0 To Coorlist.Items.Count - 1
			PrintLine(1, GetItemString(Coorlist, i))
			If tca_x Is Nothing Then PrintLine(1, "0", "0") Else PrintLine(1, tca_x(i + 1), tca_y(i + 1))
		Next

		FileClose(1)
		tca_x = Nothing
		tca_y = Nothing
		checker(1) = 0
		params.tcst = Triangles.CheckState
		params.TShrink = shrink.CheckState
		params.tci = PortVal(intervals.Text)
		params.Tmil = PortVal(mil.Text)
		params.tcsc = smooth.CheckState
		params.TBorder = Border.CheckState
		params.Smoothlevel = LevelSmooth.SelectedIndex
		params.TriOnly = TriOnly.CheckState
		generalParam.writeparameters(params)
		Tcontours.Hide()

ClosedExit:
		Exit Sub

LocalErrorHandler:
		' If the arrays are shorter than the list, error 9 grows them to i + 10 and retries the
		' same PrintLine; the new slots are 0, so those points are saved as 0 0. Error 53, or any
		' other error, ends the method without saving the settings.
		Select Case Err.Number
			Case 9
                ReDim Preserve tca_x(i + 10), tca_y(i + 10)
                Resume
			Case 53
				Resume ClosedExit
		End Select
	End Sub

    Private Sub Intervals_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles intervals.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Pressing D in the interval box replaces its text with the untranslated word Default.
        If KeyCode = System.Windows.Forms.Keys.D Then
            intervals.Text = "Default"
        End If
    End Sub

    ''' <summary>
    ''' Generates the contours. It closes the border, checks the interval and passes the border to
    ''' bw. It then rebuilds the triangle object, sets layer flags, replays added heights and
    ''' rewrites the .tca file.
    ''' </summary>
    Private Sub layer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles layer.Click
        Dim i As Object
        Dim params As GeneralParameters.Parameters
        Dim returnvalues As Boolean
        Dim sflag As Single
        Dim x1(), y1(), z1(), zadd() As Double
        Dim NofControlPoints As Short
        Dim itemsCoorlist As Object
        Dim CtrlObjectType As Short
        Dim end1 As Object
        Dim indexStart, layerStart, ob As Object
        Dim bd As Boolean

        On Error GoTo LocalErrorHandler

        Call ResetAcadCommand()
        TriDist = 0

        generalParam.readparameters(params)
        params.Smoothlevel = LevelSmooth.SelectedIndex
        generalParam.writeparameters(params)
        itemsCoorlist = Coorlist.Items.Count
        ' itemsCoorlist stays 0 after the placeholder is added, so the border-closing block below
        ' is skipped for an empty list.
        If itemsCoorlist = 0 Then Coorlist.Items.Add(convertstring("Extents", params.lang))
        If itemsCoorlist <> 0 And Coorlist.Items(0) <> convertstring("Extents", params.lang) Then
            ' A real border needs at least three points; with fewer, the method ends without
            ' generating anything.
            If itemsCoorlist < 3 Then Exit Sub
            findx = tca_x(1)
            findY = tca_y(1)
            ' If the last point differs from the first, the first point is appended as a closing
            ' point and a line is drawn for the closing segment. Arrays that end at the last point
            ' (as pick mode leaves them) grow by the one slot.
            If findx <> tca_x(itemsCoorlist) Or findY <> tca_y(itemsCoorlist) Then
                indexStart = 1
                itemsCoorlist = itemsCoorlist + 1
                If UBound(tca_x) < itemsCoorlist Then ReDim Preserve tca_x(itemsCoorlist), tca_y(itemsCoorlist)
                tca_x(itemsCoorlist) = findx
                tca_y(itemsCoorlist) = findY
                tca_lastx = findx
                tca_lasty = findY
                Coorlist.Items.Add(Coorlist.Items.Item(0))
                Coorlist.SetSelected(Coorlist.Items.Count - 1, True)
                Coorlist.SelectedIndex = Coorlist.Items.Count - 1
                If tca_lastx <> -5000.55 And tca_lasty <> -5000.55 And Not layerStart Then
                    CurrentPolyline(tca_x(itemsCoorlist - 1), tca_y(itemsCoorlist - 1), findx, findY)
                End If
            End If
        End If
        Modebox.SelectedIndex = 0
        checker(1) = 0
        ' The interval is read from Tcontours.intervals. Non-numeric text gives 0, and any value
        ' outside 0.1 to 10 is replaced by Default with 0 passed to bw. Example: 2.5 stays 2.5,
        ' while 25 becomes Default and 0.
        If IsNumeric(Tcontours.intervals.Text) = False Then sflag = 0 Else sflag = Tcontours.intervals.Text
        If sflag < 0.1 Or sflag > 10 Then
            Tcontours.intervals.Text = "Default"
            sflag = 0
        End If
        If PortVal(mil.Text) = 0 Then mil.Text = "None"
        Cursor.Current = Cursors.WaitCursor
        Tcontours.Refresh()
        generalParam.readparameters(params)
        ' end1 is the number of border points handed to bw: 0 for Extents, otherwise the list
        ' count including any closing point just added.
        If Coorlist.Items.Item(0) = convertstring("Extents", params.lang) Then
            end1 = 0
        Else
            end1 = Coorlist.Items.Count
        End If
        ' Borders is declared with upper bound 1 and only Borders(1) is filled; the arrays are
        ' copied whole, with index 0 included.
        Dim Borders(1) As Cbordertype
        Borders(1).num = end1
        ArrayCopy(Of Double)(tca_x, Borders(1).X)
        ArrayCopy(Of Double)(tca_y, Borders(1).Y)
        ew.ProgressBar.Value = 1
        ew.ProgressBar.Visible = True
        returnvalues = bw(Borders, LayersName("Topocontours0"), sflag, params.Tcla, layersScaleIndex(LayersName("Topocontours0")), Triangles.CheckState, shrink.CheckState, 0, PortVal(mil.Text), False, smooth.CheckState, Border.CheckState, TriOnly.CheckState)
        ' If bw reports failure, the progress bar is finished and the method ends. The triangle
        ' object, the layer flags and the .tca file are left as they were.
        If returnvalues = False Then
            Call ProgressBarFinish()
            Exit Sub
        End If

        ' Any previous triangle object is destroyed before a new one is created, so ObjptrTopo
        ' refers to a single object. That object is then loaded from the project's .cor and .tri
        ' files.
        If ObjptrTopo <> 0 Then
            DestroyDll3(ObjptrTopo)
            ObjptrTopo = 0
        End If
        ObjptrTopo = CreateDll3()
        Dim i3dToposolid As Integer = ObjptrTopo

        Dim cor As String = project & ".cor"
        Dim tri As String = project & ".tri"
        i = LoadDataAndCreateCellsDll3(i3dToposolid, cor, tri)

        ' Outside triangles-only mode, each of the five contour layers is shown only if its class
        ' in params.Tcla is not marked unused and waschanged(ob) is set. The triangles-only branch
        ' below skips the waschanged test.
        If TriOnly.CheckState <> System.Windows.Forms.CheckState.Checked Then
            If returnvalues = True Then
                For ob = 0 To 4
                    If params.Tcla(ob).Unused = 0 And waschanged(ob) Then
                        isLayerOn(LayersName("Topocontours0") + ob) = 1
                        If a14 Then cil(LayersName("Topocontours0") + ob) = True
                    Else
                        isLayerOn(LayersName("Topocontours0") + ob) = 0
                    End If
                Next
                If a14 And cil(LayersName("Topocontours0")) = False Then cil(LayersName("Topocontours0")) = True
                If a14 Then cil(LayersName("Topotriangles")) = True
                ' When triangles are not wanted, the triangle layer's file (project.l plus the
                ' layer number) is deleted and the layer is hidden.
                If Triangles.CheckState = System.Windows.Forms.CheckState.Checked Then
                    isLayerOn(LayersName("Topotriangles")) = 1
                Else
                    If Dir(project & ".l" & Trim(Str(LayersName("Topotriangles")))) <> "" Then Kill(project & ".l" & Trim(Str(LayersName("Topotriangles"))))
                    isLayerOn(LayersName("Topotriangles")) = 0
                End If
                If isLayerOn(LayersName("topoplanes")) = 1 Then cil(LayersName("topoplanes")) = True
                If isLayerOn(LayersName("Designplanes")) = 1 Then cil(LayersName("Designplanes")) = True
                ' With params.tce = 1, heights are added to the contours and the height file is
                ' reordered. Otherwise, each of the five contour layer files that exists is
                ' converted from 3D to 2D, with layer numbers counted from statussender.
                If params.tce = 1 Then
                    statussender = LayersName("Topocontours0")
                    If addcontoursheight(CShort(smooth.CheckState)) Then ReOrderFileHeight()
                Else
                    For ob = 0 To 4
                        Dim path1, path2 As String
                        path1 = project & ".l" & Trim(Str(statussender + ob))
                        path2 = ".l" & Trim(Str(statussender + ob))
                        If Dir(path1) <> "" Then Convert3DPolyTo2D(path2)
                    Next
                End If
            Else
                For ob = 0 To 6
                    isLayerOn(LayersName("Topocontours0") + ob) = 0
                Next
                MODULE11.Borders = Nothing
            End If
            ' The closed border is written back to .tca in the same name-then-coordinates layout
            ' as the close handler, but only when the list has more than one item.
            If Coorlist.Items.Count > 1 Then
                FileClose(1)
                FileOpen(1, project & ".tca", OpenMode.Output)
                For ob = 0 To Coorlist.Items.Count - 1
                    PrintLine(1, GetItemString(Coorlist, ob))
                    PrintLine(1, tca_x(ob + 1), tca_y(ob + 1))
                Next
                FileClose(1)
            End If
        Else
            If a14 Then cil(LayersName("Topotriangles")) = True
            If Triangles.CheckState = System.Windows.Forms.CheckState.Checked Then
                isLayerOn(LayersName("Topotriangles")) = 1
            Else
                If Dir(project & ".l" & Trim(Str(LayersName("Topotriangles")))) <> "" Then
                    Kill(project & ".l" & Trim(Str(LayersName("Topotriangles"))))
                End If
                isLayerOn(LayersName("Topotriangles")) = 0
            End If

            For ob = 0 To 4
                If params.Tcla(ob).Unused = 0 Then
                    isLayerOn(LayersName("Topocontours0") + ob) = 1
                    If a14 Then cil(LayersName("Topocontours0") + ob) = True
                Else
                    isLayerOn(LayersName("Topocontours0") + ob) = 0
                End If
            Next
        End If

        ' The flow direction, watershed and paint layers are flagged as changed and set to -1 in
        ' isLayerOn, a value distinct from the 1 and 0 this form uses for on and off.
        cil(LayersName("FlowDirection")) = True
        isLayerOn(LayersName("FlowDirection")) = -1
        cil(LayersName("WaterShed")) = True
        isLayerOn(LayersName("WaterShed")) = -1
        cil(LayersName("paint")) = True
        isLayerOn(LayersName("paint")) = -1
        Dim addTopoDirection, streamBeds, addTopoColor As Short
        addTopoColor = params.TopoPaint
        addTopoDirection = params.TopoAddDirection
        streamBeds = params.TopoStreamBeds
        ' AddToTopoA runs only when at least one of painting, flow direction or stream beds is
        ' enabled in the parameters.
        If addTopoColor = 1 Or addTopoDirection = 1 Or streamBeds = 1 Then
            bd = CBool(smooth.CheckState)
            AddToTopoA(addTopoColor, addTopoDirection, streamBeds, sflag, bd)
        End If

        ' Stored control heights are replayed through Addheights2 once the new surface exists,
        ' reading the 1-based arrays up to NofControlPoints. When saving is off, the stored
        ' heights for object type 0 are deleted instead.
        If params.SaveAddTopoHeights Then
            CtrlObjectType = 0
            Call GetAddHeightsData(x1, y1, z1, zadd, NofControlPoints, CtrlObjectType)
            If NofControlPoints > 0 Then
                Dim ii As Object
                For ii = 1 To NofControlPoints
                    Call Addheights2(x1(ii), y1(ii), z1(ii), zadd(ii))
                Next
            End If
            Call ReOrderFileHeight()
        Else
            CtrlObjectType = 0
            Call DeleteAddedHeightsFromDB(CtrlObjectType)
        End If

        PaintLines = Nothing
        NumPaintlines = 0
        Call UpdateLayers()
        percent = ew.ProgressBar.Value
        Dim argxargy2 As String = ""
        Call ACADrefresh(argxargy2)
        Cursor.Current = Cursors.Default
        Dim statusmsg As String = ""
        Call printstatus(statusmsg, 0)
        Exit Sub

' On any error the cursor is restored, every open file is closed and the status line is cleared;
' layer flags already set stay set.
LocalErrorHandler:
        Cursor.Current = Cursors.Default
        FileClose()
        Dim stmp As String = ""
        Call printstatus(stmp, 0)
    End Sub

    ''' <summary>
    ''' Imports one border from a fixed-column .dis file. Only the run of lines carrying the same
    ''' point number as the first line is read, and the border is closed if it does not end at its
    ''' first point.
    ''' </summary>
    Private Sub load_Click()
        Dim file2 As String
        Dim params As GeneralParameters.Parameters
        Dim test As Object
        Dim statustext As String
        Dim smooth1 As Short
        Dim LineNumber, LineNumber_Last As Short
        Dim text As String

        On Error GoTo LocalErrorHandler
        generalParam.readparameters(params)


' This label lets a file-not-found error show the open dialog again.
LocalErrorHandler2:
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = convertstring("Open", params.lang)
        OpenFileDialog1.Filter = "Dis files (*.Dis)|*.dis"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = eworks.lastFileName
        OpenFileDialog1.InitialDirectory = eworks.lastDirect
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        file2 = cut_point(OpenFileDialog1.FileName) & ".dis"

        eworks.lastFileName = file2
        eworks.lastDirect = Strings.Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)
        FileClose(1)
        ' The file is opened and closed once only to test that it exists. Error 53 here goes to
        ' the handler, where Cancel reopens the dialog and OK ends the method.
        FileOpen(1, file2, OpenMode.Input)
        FileClose(1)
        Cursor.Current = Cursors.WaitCursor

        statustext = convertstring("Analayzing Dis file...", params.lang)
        printstatus(statustext, -1)
        ' The column ranges for x, y, height and point number default to 11-20, 21-30, 31-40 and
        ' 41-50. A range whose end lies before its start becomes ten characters long; for example,
        ' xst = 15 with xend = 12 gives xend = 24.
        If params.xst <= 0 Then params.xst = 11
        If params.xend <= 0 Then params.xend = 20
        If params.xend < params.xst Then params.xend = params.xst + 9
        If params.yst <= 0 Then params.yst = 21
        If params.yend <= 0 Then params.yend = 30
        If params.yend < params.yst Then params.yend = params.yst + 9
        If params.hest <= 0 Then params.hest = 31
        If params.heend <= 0 Then params.heend = 40
        If params.heend < params.hest Then params.heend = params.hest + 9
        If params.nost <= 0 Then params.nost = 41
        If params.noend <= 0 Then params.noend = 50
        If params.noend < params.nost Then params.noend = params.nost + 9

        ' The arrays are set to Nothing, so the first coordinate write raises error 91; the
        ' handler grows them to LineNumber + 20 and retries, and later overruns (error 9) grow
        ' them the same way. Example: point 1 creates indices 0 to 21, and point 22 grows them to
        ' 0 to 42.
        tca_x = Nothing
        tca_y = Nothing
        tca_lastx = -5000.55
        tca_lasty = -5000.55
        Coorlist.Items.Clear()
        FileClose(1)
        FileOpen(1, file2, OpenMode.Input)
        text = LineInput(1)
        ' smooth1 keeps the first line's point number, which every later line of this border must
        ' match.
        smooth1 = PortVal(Mid(text, params.nost, params.noend - params.nost + 1))
        LineNumber_Last = smooth1
        ' Names are Bor plus the 1-based position in the list, so LineNumber equals the array
        ' index of the new point.
        Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
        LineNumber = Coorlist.Items.Count
        findx = PortVal(Mid(text, params.xst, params.xend - params.xst + 1))
        findY = PortVal(Mid(text, params.yst, params.yend - params.yst + 1))
        tca_x(LineNumber) = findx
        tca_y(LineNumber) = findY
        tca_lastx = findx
        tca_lasty = findY
        ' The loop stops at the first line whose number differs from the first line's; that line
        ' starts the next border and is not added. Example: point numbers 5, 5, 5, 7 give three
        ' border points.
        Do While Not EOF(1) And smooth1 = LineNumber_Last
            text = LineInput(1)
            LineNumber_Last = PortVal(Mid(text, params.nost, params.noend - params.nost + 1))
            If smooth1 <> LineNumber_Last Then Exit Do
            Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
            LineNumber = Coorlist.Items.Count
            findx = PortVal(Mid(text, params.xst, params.xend - params.xst + 1))
            findY = PortVal(Mid(text, params.yst, params.yend - params.yst + 1))
            tca_x(LineNumber) = findx
            tca_y(LineNumber) = findY
            tca_lastx = findx
            tca_lasty = findY
        Loop
        FileClose(1)
        ' If the last point read differs from the first, a closing item Bor<n+1> is appended with
        ' the first point's coordinates.
        If tca_x(1) <> tca_x(LineNumber) Or tca_y(1) <> tca_y(LineNumber) Then
            Coorlist.Items.Add("Bor" & Trim(Str(Coorlist.Items.Count + 1)))
            LineNumber = Coorlist.Items.Count
            findx = tca_x(1)
            findY = tca_y(1)
            tca_x(LineNumber) = findx
            tca_y(LineNumber) = findY
            tca_lastx = findx
            tca_lasty = findY
        End If
        Cursor.Current = Cursors.Default

        Exit Sub

LocalErrorHandler:
        ' Errors 9 and 91 grow the arrays and retry. Error 32755, or OK on the file-not-found
        ' message, ends the method. Any other error closes channel 1 and restores the cursor.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tca_x(LineNumber + 20), tca_y(LineNumber + 20)
                Resume
            Case 53
                test = MsgBox(convertstring("File not found!", params.lang), MsgBoxStyle.OkCancel, convertstring("Error message", params.lang))
                If test = MsgBoxResult.Cancel Then Resume LocalErrorHandler2
            Case 32755
            Case Else
                FileClose(1)
                Cursor.Current = Cursors.Default
        End Select
    End Sub

	''' <summary>
	''' Starts a CAD input command for the chosen mode: 2 picks points, 1 locates points, and 3
	''' selects an existing polyline; index 0 starts nothing.
	''' </summary>
	Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.SelectedIndexChanged
        Dim params As GeneralParameters.Parameters
        Dim nui_selection(7) As Short
        Dim alValue(7) As Object
        generalParam.readparameters(params)

        Select Case Modebox.SelectedIndex
            Case 2
                Call RestoreACADWindow(100)
                ' In the pick and locate modes an Extents placeholder is removed first, so the
                ' first picked point becomes list item 0.
                If Coorlist.Items.Count > 0 Then If Coorlist.Items.Item(0) = convertstring("Extents", params.lang) Then Coorlist.Items.Clear()
                AcadCommnadsMode.CommandPickMode(ParentControlType.topographyContours, Coorlist, tca_x, tca_y, Nothing, Nothing, tca_lastx, tca_lasty, "Pick point/Close/(Esc)nd:", "Close", False, True, LayersName("Topopointsnames").ToString())
            Case 1
                Call RestoreACADWindow(100)
                If Coorlist.Items.Count > 0 Then If Coorlist.Items.Item(0) = convertstring("Extents", params.lang) Then Coorlist.Items.Clear()
                AcadCommnadsMode.CommandLocateMode(ParentControlType.topographyContours, Coorlist, tca_x, tca_y, Nothing, Nothing, tca_lastx, tca_lasty, False, "Pick point/Close/(Esc)nd:", "Close", False)
            Case 3
                Call RestoreACADWindow(100)
                ' The eight code and value pairs form a CAD selection filter, in which group code
                ' -4 entries are logical operators and group code 0 entries are entity types. Only
                ' LWPOLYLINE or POLYLINE objects can be chosen.
                nui_selection(0) = -4
                alValue(0) = "<or"
                nui_selection(1) = -4
                alValue(1) = "<and"
                nui_selection(2) = 0
                alValue(2) = "LWPOLYLINE"
                nui_selection(3) = -4
                alValue(3) = "and>"
                nui_selection(4) = -4
                alValue(4) = "<and"
                nui_selection(5) = 0
                alValue(5) = "POLYLINE"
                nui_selection(6) = -4
                alValue(6) = "and>"
                nui_selection(7) = -4
                alValue(7) = "or>"
                AcadCommnadsMode.CommandSelectMode(ParentControlType.topographyContours, tca_x, tca_y, Nothing, tca_lastx, tca_lasty, True, nui_selection, alValue)
        End Select
    End Sub

    ''' <summary>
    ''' Puts a picked point's name at selectedIndex, or appends it when the index is at or past the
    ''' end; any exception is ignored. Example: with 3 items, index 1 inserts before the old second
    ''' item and index 3 appends.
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
    ''' Inserts the name the same way as UpadatePickMode, then selects row findPointIndex in
    ''' surfaceFrm. An exception in either step ends the method quietly, so an insertion already
    ''' made stays.
    ''' </summary>
    Public Sub UpadateLocateMode(ByVal pointName As String, ByVal selectedIndex As Short, ByVal findPointIndex As Integer)
        Try
            If selectedIndex < Coorlist.Items.Count Then
                Coorlist.Items.Insert(selectedIndex, pointName)
            Else
                Coorlist.Items.Add(pointName)
            End If
            surfaceFrm.SelectedRowByIndex(findPointIndex, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the border with the vertices of a selected polyline, which UpdateSelectModeGeneric
    ''' returns in 1-based arrays with countPoly entries.
    ''' </summary>
    Public Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
        Dim tempx(), tempy() As Double
        Dim tempz() As Single
        Dim zvalues() As Single
        Dim countPoly As Short
        Dim i As Short

        Try
            Call UpdateSelectModeGeneric(pselection, closepoly, tempx, tempy, tempz, countPoly)

            If Not Coorlist Is Nothing Then
                Coorlist.Items.Clear()
            End If

            ' The arrays get indices 0 to countPoly, keeping index 0 empty, and each vertex is
            ' listed under the name <Noname>.
            ReDim tca_x(countPoly), tca_y(countPoly)
            ReDim zvalues(countPoly)
            For i = 1 To countPoly
                If Not Coorlist Is Nothing Then Coorlist.Items.Add("<Noname>")

                tca_x(i) = tempx(i)
                tca_y(i) = tempy(i)
                zvalues(i) = tempz(i)
            Next

            ' The last vertex goes to lastx and lasty, not to tca_lastx and tca_lasty.
            lastx = tca_x(countPoly)
            lasty = tca_y(countPoly)

            If Not Coorlist Is Nothing Then
                ' With countPoly = 0 this sets the index to -1, which leaves no item selected.
                Coorlist.SelectedIndex = countPoly - 1
            End If

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ends a pick or locate command by adopting the arrays and last point it collected. When
    ''' closepoly is set, it also draws and stores a closing segment back to the first point.
    ''' </summary>
    Public Sub ModeBoxClose(ByVal closepoly As Boolean, ByVal m_tca_x() As Double, ByVal m_tca_y() As Double, ByVal m_tca_lastx As Double, ByVal m_tca_lasty As Double)
        Dim ponew1 As Object
        Dim temp As String
        Dim temp1(2), temp2(2) As Double

        tca_lastx = m_tca_lastx
        tca_lasty = m_tca_lasty
        ' A sentinel last point means nothing was entered, so the form's existing arrays are kept.
        If tca_lastx = -5000.55 Then
        Else
            tca_x = m_tca_x
            tca_y = m_tca_y
        End If
        ' Closing needs a real last point. The line runs from the last point to point 1; SetUnused
        ' is called before it is added, and the layer that was active beforehand is restored
        ' afterwards.
        If (closepoly = True And tca_lastx <> -5000.55) Then
            temp = Coorlist.Items.Item(0)
            temp2(0) = tca_x(1)
            temp2(1) = tca_y(1)
            temp1(0) = tca_lastx
            temp1(1) = tca_lasty
            Dim activeLayerObj As Object
            If BricscadVersion Then
                activeLayerObj = icadDoc.activelayer.Name
                SetUnused()
                ponew1 = icadDoc.ModelSpace.AddLine(temp1, temp2)
                ponew1.update()
                icadDoc.Regen(CShort(0))
                icadDoc.activelayer = icadDoc.Layers.Item(activeLayerObj)
            Else
                activeLayerObj = acadapp.ActiveDocument.activelayer
                SetUnused()
                ponew1 = acadapp.ActiveDocument.ModelSpace.AddLine(temp1, temp2)
                ew.CtlAutoCAD1.SetActiveLayer(activeLayerObj.name, activeLayerObj.color)
            End If
            ' The first point's name is repeated as the closing item, and the array slot at the
            ' new item count gets point 1's coordinates; that slot must already exist in the
            ' adopted arrays.
            Coorlist.Items.Add(temp)
            Coorlist.SelectedIndex = Coorlist.Items.Count - 1
            Dim itemp As Short = Coorlist.Items.Count
            tca_x(itemp) = tca_x(1)
            tca_y(itemp) = tca_y(1)
            tca_lastx = tca_x(1)
            tca_lasty = tca_y(1)
        End If
        ' Returning Modebox to index 0 leaves the input mode.
        Modebox.SelectedIndex = 0
    End Sub

	''' <summary>
	''' Closes the border without generating anything, using the same logic as the start of
	''' layer_Click and needing at least three points. Example: four points whose last differs from
	''' the first get a fifth item named like the first, stored at index 5 with point 1's
	''' coordinates. Error 9 from that write grows the arrays to itemsCoorlist + 20 and retries.
	''' </summary>
	Private Sub Setbutton_Click()
		Dim drawnLine As Object
		Dim itemsCoorlist As Short
		Dim ponew1 As Object
		On Error GoTo LocalErrorHandler
		On Error GoTo LocalErrorHandler
		itemsCoorlist = Coorlist.Items.Count
		If itemsCoorlist < 3 Then Exit Sub
		findx = tca_x(1)
		findY = tca_y(1)
		If findx <> tca_x(itemsCoorlist) Or findY <> tca_y(itemsCoorlist) Then
			ponew1 = 1
			itemsCoorlist = itemsCoorlist + 1
			tca_x(itemsCoorlist) = findx
			tca_y(itemsCoorlist) = findY
			tca_lastx = findx
			tca_lasty = findY
			Coorlist.Items.Add(Coorlist.Items.Item(0))
			Coorlist.SetSelected(Coorlist.Items.Count - 1, True)
			Coorlist.SelectedIndex = Coorlist.Items.Count - 1
			If tca_lastx <> -5000.55 And tca_lasty <> -5000.55 And Not drawnLine Then
				CurrentPolyline(tca_x(itemsCoorlist - 1), tca_y(itemsCoorlist - 1), findx, findY)
			End If
		End If
		Modebox.SelectedIndex = 0
		checker(1) = 0
		Exit Sub
LocalErrorHandler:
		Select Case Err.Number
			Case 9
				ReDim Preserve tca_x(itemsCoorlist + 20), tca_y(itemsCoorlist + 20)
				Resume
		End Select
	End Sub

	''' <summary>
	''' Draws the border in CAD as separate lines between consecutive points at Z = 0, and draws
	''' nothing for an empty list or Extents. Example: five items give four lines, from 1-2 through
	''' 4-5.
	''' </summary>
	Private Sub SSCommand2_Click()
		Dim opoly1, opoly2 As Object
		Dim itemsCoorlist As Short
		Dim i As Object
		Dim start(2), final(2) As Double
		Dim params As GeneralParameters.Parameters
		Dim layername As String
		On Error GoTo LocalErrorHandler
		generalParam.readparameters(params)
		If Coorlist.Items.Count = 0 Or GetItemString(Coorlist, 0) = convertstring("Extents", params.lang) Then Exit Sub
		itemsCoorlist = Coorlist.Items.Count
		start(2) = 0
		final(2) = 0

		If BricscadVersion Then
            layername = icadDoc.activelayer.Name

            SetUnused()
            For i = 1 To itemsCoorlist - 1
                start(0) = tca_x(i)
                start(1) = tca_y(i)
                final(0) = tca_x(i + 1)
                final(1) = tca_y(i + 1)
                opoly1 = icadDoc.ModelSpace.AddLine(start, final)
            Next
            ' From here on errors are ignored, so restoring the active layer still runs. With a
            ' single point no line exists, and the failing update call on the unset object is
            ' passed over.
            On Error Resume Next
            icadDoc.activelayer = icadDoc.Layers.Item(layername)
            opoly1.update()
            icadDoc.Regen(CShort(0))
        Else
            layername = acadapp.ActiveDocument.activelayer.Name
            SetUnused()
            For i = 1 To itemsCoorlist - 1
                start(0) = tca_x(i)
                start(1) = tca_y(i)
                final(0) = tca_x(i + 1)
                final(1) = tca_y(i + 1)
                opoly2 = acadapp.ActiveDocument.ModelSpace.AddLine(start, final)
            Next
            On Error Resume Next
            acadapp.ActiveDocument.activelayer = acadapp.ActiveDocument.Layers.Item(layername)
            opoly2.update()
        End If
LocalErrorHandler:
	End Sub

	''' <summary>
	''' Adds one extra height from the values getline returns, and only when a14 is set. The height
	''' is stored for replay by layer_Click when SaveAddTopoHeights is on. All five contour layers
	''' are then flagged as changed, the height file is reordered and the CAD view is refreshed.
	''' </summary>
	Private Sub Pickmode_Click()
		Dim p3, p2, p1, p0 As Double
		Dim params As GeneralParameters.Parameters
		Dim CtrlObjectType As Short

		On Error GoTo LocalErrorHandler

		generalParam.readparameters(params)
		checker(43) = 1
		If a14 Then
			If getline(p1, p2, p0, p3) Then
                Call Addheights2(p1, p2, p0, p3)
				If params.SaveAddTopoHeights Then
					CtrlObjectType = 0
                    Call SetAddHeightsData(p1, p2, p0, p3, CtrlObjectType)
				End If
				cil(LayersName("Topocontours0")) = True
				cil(LayersName("Topocontours1")) = True
				cil(LayersName("Topocontours2")) = True
				cil(LayersName("Topocontours3")) = True
				cil(LayersName("Topocontours4")) = True
                ReOrderFileHeight()
                UpdateLayers()
                Dim tmp As String = ""
                ACADrefresh(tmp)
			End If
		End If
		Exit Sub

LocalErrorHandler:
	End Sub

	''' <summary>
	''' Routes clicks from the first tool strip by item name. On Error Resume Next makes any error
	''' that escapes a called handler continue here instead of propagating.
	''' </summary>
	Private Sub ToolTcontours_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Load.Click, Setb.Click, Status.Click, Show1.Click, Display.Click, Delete.Click, Clearall.Click
		Dim button1 As System.Windows.Forms.ToolStripItem = eventSender
		On Error Resume Next
		Select Case button1.Name
			Case "Load"
                load_Click()
			Case "Setb"
				Call Setbutton_Click()
			Case "Status"
                ' Opens the options dialog modally, after setting Menu_Options_Selected to 301.
                Menu_Options_Selected = 301
                frmOptions = New Options
                frmOptions.ShowDialog()
			Case "Show1"
                SSCommand2_Click()
			Case "Clearall"
				Call Clearallbutton_Click()
			Case "Delete"
                erasebutton_Click()
			Case "Display"
                Pickmode_Click()
		End Select
	End Sub

	''' <summary>
	''' Regenerates flow directions. It prepares the flow layer's DXF table and opens its file for
	''' appending on channel 3, turns on and flags both the flow and watershed layers, and deletes
	''' the old watershed file. StreamBeds then gets the flow file path and layer name, and the
	''' progress bar ends at 100.
	''' </summary>
	Private Sub FlowDirection()
		Dim flowresult As Object
		Dim filelayer, layervar As String
		Dim flowfileF As String
		On Error GoTo LocalErrorHandler
		' Layer files are named project.l followed by the layer number, and layer names are LAYER
		' followed by the same number.
		flowfileF = project & ".l" & (LayersName("FlowDirection"))
		layervar = "LAYER" & (LayersName("FlowDirection"))
		Dxftable(LayersName("FlowDirection"))
		FileClose(3)
		FileOpen(3, flowfileF, OpenMode.Append)
		isLayerOn(LayersName("FlowDirection")) = 1
		cil(LayersName("FlowDirection")) = True

		isLayerOn(LayersName("WaterShed")) = 1
		cil(LayersName("WaterShed")) = True
		filelayer = project & ".l" & (LayersName("WaterShed"))
		If Dir(filelayer) <> "" Then Kill(filelayer)
		Call StreamBeds(flowfileF, layervar)
		Dim argxargy2 As String = ""
		Call ACADrefresh(argxargy2)
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        Exit Sub
' Any error ends the method without refreshing the view or finishing the progress bar.
LocalErrorHandler:
		flowresult = 0
	End Sub

	''' <summary>
	''' Regenerates watersheds. It opens the watershed file on channel 4 and the flow file on
	''' channel 3, both for appending, turns on both layers, and passes both paths and layer names
	''' to StreamBeds2. Unlike FlowDirection, neither file is deleted first.
	''' </summary>
	Private Sub WaterShed()
		Dim waterfile As String
		Dim layerwater As String
		Dim flowfileW As String
		Dim layerflowF As String
		On Error GoTo LocalErrorHandler
		waterfile = project & ".l" & (LayersName("WaterShed"))
		layerwater = "LAYER" & (LayersName("WaterShed"))
		Dxftable(LayersName("WaterShed"))
		FileClose(4)
		FileOpen(4, waterfile, OpenMode.Append)
		isLayerOn(LayersName("WaterShed")) = 1
		cil(LayersName("WaterShed")) = True
		flowfileW = project & ".l" & (LayersName("FlowDirection"))
		layerflowF = "LAYER" & (LayersName("FlowDirection"))
		Dxftable(LayersName("FlowDirection"))
		FileClose(3)
		FileOpen(3, flowfileW, OpenMode.Append)
		isLayerOn(LayersName("FlowDirection")) = 1
		cil(LayersName("FlowDirection")) = True
		Call StreamBeds2(flowfileW, layerflowF, waterfile, layerwater)

		Dim argxargy2 As String = ""
		Call ACADrefresh(argxargy2)
		Exit Sub

LocalErrorHandler:
		Call Err()
	End Sub

	''' <summary>
	''' Routes the second tool strip's flow and Water items; other items do nothing.
	''' </summary>
	Private Sub ToolTcontours2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolTcontours2.ItemClicked
		Dim toolstripbutton As System.Windows.Forms.ToolStripItem = e.ClickedItem
		Select Case toolstripbutton.Name
			Case "flow"
                FlowDirection()
			Case "Water"
				Call WaterShed()
		End Select
	End Sub
End Class

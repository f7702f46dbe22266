' Edits a border polygon of named points for a general earthworks computation, keeps it in the
' shared ewborders structure, and starts the grid report and the drawing of its table. On load the
' border is read from the project's .br1 file and the grid options from the general parameters; on
' close both are written back in the same layout. Points come in through Modebox picking or
' polyline selection, which UpdateSelectMode and ModeBoxClose copy into ewborders. The Delete tool
' removes points and local_close closes the polygon before a report. Edits to the border or the
' grid inputs clear the computed check box, so reportbutton_Click recomputes instead of showing
' the last report.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility


Imports AutoCAD
Imports System.Runtime.InteropServices

Friend Class EwgenA
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set when the NewSystem box changes, so FormClosed writes IsEwAccurateSystem back only when
	''' that setting was toggled; the assignment in Load also sets it if it changes the box.
	''' </summary>
	Dim ParamSystemChange As Boolean
    ''' <summary>
    ''' Language code of the last report; a different language clears computed so the report is
    ''' rebuilt with strings in that language.
    ''' </summary>
    Dim PrevLanguage As Short = 0


	''' <summary>
	''' 1-based point names shared by Modebox_SelectedIndexChanged, UpdateSelectMode and
	''' ModeBoxClose; slot 0 is not used.
	''' </summary>
	Public tnames() As String
	''' <summary>
	''' Returns False (the default) with fewer than three points or on any error other than 9, and
	''' True when the border is already closed or has just been closed. If the last point differs
	''' from point 1, a copy of point 1 is appended, the closing segment is drawn and its name is
	''' listed. Example: points A, B, C with C unlike A give num 4 and the list A, B, C, A.
	''' </summary>
	Private Function local_close() As Boolean
		On Error GoTo read_err
		With ewborders
			If .num < 3 Then Exit Function
			If .points(1).X <> .points(.num).X Or .points(1).Y <> .points(.num).Y Then
				.num = .num + 1
				.points(.num).X = .points(1).X
				.points(.num).Y = .points(1).Y

				.points(.num).Name = .points(1).Name
                ' Draws the segment from the former last point back to point 1.
                CurrentPolyline((.points(.num - 1).X), (.points(.num - 1).Y), (.points(1).X), (.points(1).Y))
                Coorlist.Items.Add(.points(.num).Name)
			End If
		End With
		local_close = True
		Exit Function
read_err:
		Select Case Err.Number
			Case 9
				' Error 9 (subscript out of range) means the array has no slot for the new point,
				' so it grows by 50 slots and Resume retries the failing statement.
				ReDim Preserve ewborders.points(ewborders.num + 50)
				Resume
			Case Else
				Exit Function
		End Select
	End Function
	
    ''' <summary>
    ''' After confirmation, empties the border and resets the list to the single localized Extents
    ''' entry. reportbutton_Click accepts that entry without a closed border, and ModeBoxClose does
    ''' not copy it into ewborders.
    ''' </summary>
    Private Sub Command1_Click()
        Dim M_Str As String
        Dim Answer As Short
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        M_Str = convertstring("All borders will be erased!", param.lang)
        Answer = MsgBox(M_Str, vbOKCancel, convertstring("Warning!", param.lang))
        If Answer = vbCancel Then Exit Sub

        With ewborders
            .num = 0
            .points = Nothing
        End With
        Coorlist.Items.Clear()

        Call Coorlist.Items.Add(convertstring("Extents", param.lang))
        computed.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub
    ''' <summary>
    ''' Checks that the project's .erp report exists and holds a recognized report, counts its
    ''' lines, sizes a table from them and, once an insertion point is picked, draws it with
    ''' ewgrid_dxftable.
    ''' </summary>
    Private Sub Command2_Click()
        Dim tab, M_Str As String
        Dim numberoftabs As Integer
        Dim Answer As Object
        Dim M_Height, cellheight As Single
        Dim tabscale As Single
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        On Error GoTo errocom
        ' Text height follows the GeneralEW layer scale; when no scale index is set, scale_check
        ' derives one from the width and height of EXTENTS_MAX.
        If layersScaleIndex(LayersName.Item("GeneralEW")) < 1 Then
            tabscale = scale_check((EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed), _
             (EXTENTS_MAX.Top - EXTENTS_MAX.bottom))
        Else
            tabscale = scale_c(layersScaleIndex(LayersName.Item("GeneralEW")))
        End If
        ' Example: tabscale 500 gives text height 2 and row height 3, so a 40-line report makes a
        ' table 120 high and 154 wide (77 × 2).
        M_Height = 0.004 * tabscale
        cellheight = M_Height * 1.5
        tabh = 0#
        Cursor.Current = Cursors.WaitCursor
        Answer = 0
        FileClose(1)
        FileOpen(1, project & ".erp", OpenMode.Input)
        Do While Not EOF(1)
            tab = LineInput(1)
            tabh = tabh + 1
            ' Only the second line is tested: characters 3 to 9 must match one of three accepted
            ' headings, otherwise the file is treated as holding no computed report.
            If tabh = 2 Then
                Select Case Mid(tab, 3, 7)
                    Case "General", "עבודות ", "Terrapl"
                    Case Else
                        Cursor.Current = Cursors.Default
                        Answer = MsgBox(convertstring("No report has been computed", param.lang), MsgBoxStyle.Information, "Error message")
                        FileClose(1)
                        Exit Sub
                End Select
            End If
        Loop
        FileClose(1)
        Cursor.Current = Cursors.Default
        ' tabh first holds the line count and is then turned into the table height.
        numberoftabs = tabh
        tabh = tabh * cellheight
        tabw = 77 * M_Height
        If a14tablepick(tabX, tabY) Then
            Dim ewtable As Short = LayersName.Item("EWtable")
            Call ewgrid_dxftable(ewtable, (numberoftabs))
        End If

        Exit Sub
errocom:
        Select Case Err.Number
            ' Error 53 (file not found) means no report file has been written yet.
            Case 53
                Answer = MsgBox(convertstring("No report has been computed", param.lang), MsgBoxStyle.Information, "Error message")
                Cursor.Current = Cursors.Default
            Case Else
                Cursor.Current = Cursors.Default
                FileClose(1)
                Answer = MsgBox(Err.Description, MsgBoxStyle.Critical, "Error message")
        End Select
    End Sub
	
	''' <summary>
	''' Removes points from the border. When a14 is set, the coordinates and names go to
	''' a14erasepoint together with the list, and the new count is taken from the list size.
	''' Otherwise CurrentPolyline is called with the last segment, the last list entry is dropped
	''' and the selection moves to the new last entry.
	''' </summary>
	Private Sub Command3_Click()
        Dim i As Object
        Dim bCol() As Double
        Dim bRow() As Double
        Dim bInt As Single()
        Dim bStr() As String

        If a14 Then
            With ewborders
                If .num > 0 Then

                    ' The arrays get num+1 slots so they can be indexed 1..num like
                    ' ewborders.points; bInt is passed unfilled.
                    ReDim Preserve bCol(.num)
                    ReDim Preserve bRow(.num)
                    ReDim Preserve bInt(.num)
                    ReDim Preserve bStr(.num)

                    For i = 1 To .num
                        bCol(i) = .points(i).X
                        bRow(i) = .points(i).Y
                        bStr(i) = .points(i).Name
                    Next i

                    a14erasepoint(Coorlist, bCol, bRow, bInt, bStr)
                    ' The copy-back relies on a14erasepoint leaving the arrays in list order, with
                    ' as many remaining points as the list has items.
                    .num = Coorlist.Items.Count
                    For i = 1 To .num
                        .points(i).X = bCol(i)
                        .points(i).Y = bRow(i)
                        .points(i).Name = bStr(i)
                    Next i
                End If
            End With
        Else
            With ewborders
                If .num > 0 Then
                    ' A single point has no segment, so only its list entry and the count are
                    ' dropped.
                    If .num = 1 Then
                    Else
                        CurrentPolyline(.points(.num).X, .points(.num).Y, .points(.num - 1).X, .points(.num - 1).Y)
                    End If
                    With Coorlist
                        .Items.RemoveAt(.Items.Count - 1)
                        .SelectedIndex = .Items.Count - 1
                    End With
                    .num = .num - 1
                End If
            End With
        End If
        stcut.Focus()
        computed.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub
	
	''' <summary>
	''' Stores the accurate-borders choice in the parameters at once, not only when the form closes.
	''' </summary>
	Private Sub BordersByAcc_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles BordersByAcc.CheckStateChanged
		Dim p As Object
		Dim param As GeneralParameters.Parameters

		On Error GoTo intsyserr0
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked

        GlobalParams.generalParam.readparameters(param)

        param.CompGridBorByAccurate = BordersByAcc.CheckState
        GlobalParams.generalParam.writeparameters(param)


        Exit Sub

intsyserr0:
		p = Err.Number
    End Sub
	
	Private Sub dH_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles dH.TextChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
	End Sub
	
	Private Sub Exitbutton_Click(eventSender As Object, eventArgs As EventArgs) Handles Exitbutton.Click
		Close_Pane()
		Ewgen.Close()
	End Sub
	
    ''' <summary>
    ''' Restores the grid options from the general parameters, resets Modebox and the computed flag,
    ''' then reads the border from the .br1 file: a count, then X, Y and a name for each point. A
    ''' missing file (error 53) leaves an empty border; any other error ends loading silently,
    ''' wherever it occurs.
    ''' </summary>
    Private Sub EwgenA_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Dim param As GeneralParameters.Parameters
        Dim f As Object
        Dim count2 As Short

        f = False
        On Error GoTo read_gw

        GlobalParams.generalParam.readparameters(param)

        ToolEwgeneral.AutoSize = False
        ToolEwgeneral.ImageScalingSize = GlobalParams.imageScalingSize
        ToolEwgeneral.AutoSize = True
        Modebox.Font = GlobalParams.fontModeBox

        ToolEwgeneral.Renderer = New ToolStripOverride
        NewSystem.CheckState = param.IsEwAccurateSystem
        Fullgrid.CheckState = param.ewgnfg
        Xsteps.Text = param.ewgnx
        Ysteps.Text = param.ewgny
        BordersByAcc.CheckState = param.CompGridBorByAccurate
        checker(31) = 0
        Modebox.SelectedIndex = 0
        computed.CheckState = System.Windows.Forms.CheckState.Unchecked
        With ewborders
            ' The border is cleared first so that a missing or empty file leaves no earlier points
            ' behind.
            .points = Nothing
            .num = 0
            FileClose(1)
            FileOpen(1, project & ".br1", OpenMode.Input)
            Input(1, .num)
            If .num > 0 Then
                ' num+1 slots keep indices 1..num usable, matching the 1-based loops elsewhere.
                ReDim Preserve .points(.num)
                Coorlist.Items.Clear()
                For count2 = 1 To .num
                    Input(1, .points(count2).X)
                    Input(1, .points(count2).Y)
                    Input(1, .points(count2).Name)
                    Call Coorlist.Items.Add(.points(count2).Name)
                Next count2
            End If
            FileClose(1)
        End With
read_end:
        Exit Sub

read_gw:
        Select Case Err.Number
            Case 53
                Resume read_end
            Case Else 'Just in Case of other errors
                Exit Sub
        End Select
    End Sub
	
	''' <summary>
	''' Saves the grid options to the parameters and writes the border to .br1 as a count line
	''' followed by one line per point, the layout Load reads. Then it clears ewborders and closes
	''' greport when it is loaded. Error 53 is skipped with Resume Next; any other error ends the
	''' method and skips the remaining steps.
	''' </summary>
	Private Sub EwgenA_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        Dim count2 As Short
        Dim param As GeneralParameters.Parameters

        On Error GoTo intsyserr0
        GlobalParams.generalParam.readparameters(param)


        'Saving gw3 File
        param.ewgnfg = Fullgrid.CheckState
        param.ewgnx = PortVal(Xsteps.Text)
        param.ewgny = PortVal(Ysteps.Text)
        param.CompGridBorByAccurate = BordersByAcc.CheckState

        ' Written only if NewSystem was toggled during this session.
        If ParamSystemChange = True Then
            param.IsEwAccurateSystem = NewSystem.CheckState
        End If
        GlobalParams.generalParam.writeparameters(param)

        With ewborders
            FileClose(1)
            FileOpen(1, project & ".br1", OpenMode.Output)
            PrintLine(1, .num)
            For count2 = 1 To .num
                With ewborders.points(count2)
                    PrintLine(1, .X, .Y, (.Name))
                End With
            Next count2
            FileClose(1)
        End With
        With ewborders
            .points = Nothing
            .num = 0
        End With
        Call somefunc.printstatus("", -1)
        If dosntload("greport") Then Exit Sub
        greport.Close()
        Exit Sub

intsyserr0:
        Select Case Err.Number
            Case 53
                Resume Next
            Case Else 'Just in Case of other errors
                Exit Sub
        End Select
    End Sub
	
	''' <summary>
	''' With full grid on, dH is hidden and cleared and NewSystem takes its place. BordersByAcc is
	''' placed 20 twips below NewSystem and enabled only while NewSystem is unchecked. With full
	''' grid off, dH and its label return and both check boxes are hidden.
	''' </summary>
	Private Sub fullgrid_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles Fullgrid.CheckStateChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		If Fullgrid.CheckState = System.Windows.Forms.CheckState.Checked Then
			Label2.Visible = False
			dH.Visible = False
			dH.Text = ""
			NewSystem.Left = VB6.TwipsToPixelsX(80)
			NewSystem.Top = Label2.Top
			NewSystem.Visible = True
			BordersByAcc.Left = NewSystem.Left
			BordersByAcc.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(NewSystem.Top) + VB6.PixelsToTwipsY(NewSystem.Height) + 20)
			If NewSystem.CheckState = System.Windows.Forms.CheckState.Checked Then
				
				BordersByAcc.Enabled = False
			Else
				BordersByAcc.Enabled = True
			End If
			BordersByAcc.Visible = True
		Else
			NewSystem.Visible = False
			Label2.Visible = True
			dH.Visible = True
			BordersByAcc.Visible = False
		End If
	End Sub
	
    ''' <summary>
    ''' Copies the border into 1-based arrays with ten spare slots, then starts an interactive
    ''' command for the chosen mode: index 1 picks points one at a time and index 2 selects a
    ''' polyline. Index 0 only copies the arrays.
    ''' </summary>
    Private Sub Modebox_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Modebox.SelectedIndexChanged

        Dim count As Integer
        Dim FilterType(7) As Short
        Dim FilterValue(7) As Object
        Dim PointsX() As Double
        Dim PointsY() As Double
        Dim Bintos() As Single
        Dim lastx2, lasty2 As Double
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        RestoreACADWindow(100)
        ReDim PointsX(ewborders.num + 10)
        ReDim PointsY(ewborders.num + 10)
        ReDim tnames(ewborders.num + 10)
        For count = 1 To ewborders.num
            PointsX(count) = ewborders.points(count).X
            PointsY(count) = ewborders.points(count).Y
            tnames(count) = ewborders.points(count).Name
        Next count
        Select Case Modebox.SelectedIndex
            Case 1
                If Coorlist.Items.Count > 0 Then
                    ' A leading Extents entry is removed before picking, so the list holds only
                    ' picked names.
                    If Coorlist.Items.Item(0) = convertstring("Extents", param.lang) Then Coorlist.Items.Clear()
                End If

                Call AcadCommands.AcadCommnadsMode.CommandPickMode(AcadCommands.ParentControlType.earthworksGeneral, Coorlist, PointsX, PointsY, Bintos, tnames, lastx2, lasty2, "Pick point/Close/(Esc)nd:", "Close", False, True, LayersName.Item("Designpointsnames"))
            Case 2
                ' The selection filter uses DXF group codes, -4 for the bracketing operators and 0
                ' for the entity type, so it accepts either LWPOLYLINE or POLYLINE entities.
                FilterType(0) = -4
                FilterValue(0) = "<or"
                FilterType(1) = -4
                FilterValue(1) = "<and"
                FilterType(2) = 0
                FilterValue(2) = "LWPOLYLINE"
                FilterType(3) = -4
                FilterValue(3) = "and>"

                FilterType(4) = -4
                FilterValue(4) = "<and"
                FilterType(5) = 0
                FilterValue(5) = "POLYLINE"
                FilterType(6) = -4
                FilterValue(6) = "and>"
                FilterType(7) = -4
                FilterValue(7) = "or>"

                Call AcadCommands.AcadCommnadsMode.CommandSelectMode(AcadCommands.ParentControlType.earthworksGeneral, PointsX, PointsY, Bintos, lastx2, lasty2, True, FilterType, FilterValue)
        End Select
    End Sub
	
    ''' <summary>
    ''' Gets the vertices of the selected polyline from UpdateSelectModeGeneric and lists each
    ''' vertex as &lt;Noname&gt;. The list entries are copied into tnames, and everything is passed
    ''' to ModeBoxClose with closepoly False, so no closing line is drawn here. The last vertex
    ''' becomes lastx and lasty. Any exception is swallowed, so a failure before ModeBoxClose leaves
    ''' ewborders unchanged.
    ''' </summary>
    Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
        Dim PointsX() As Double
        Dim PointsY() As Double
        Dim Bintos() As Single
        Dim pCount As Short
        Dim count As Integer

        Try
            AcadCommands.UpdateSelectModeGeneric(pselection, closepoly, PointsX, PointsY, Bintos, pCount)

            If Not (Coorlist Is Nothing) Then Coorlist.Items.Clear()

            For count = 1 To pCount
                If Not (Coorlist Is Nothing) Then Coorlist.Items.Add("<Noname>")
            Next count
            lastx = PointsX(pCount)
            lasty = PointsY(pCount)

            If Not (Coorlist Is Nothing) Then Coorlist.SelectedIndex = pCount - 1

            With Coorlist
                If .Items.Count > 0 Then
                    ReDim Preserve tnames(.Items.Count)
                    For count = 1 To .Items.Count
                        tnames(count) = Coorlist.Items.Item(count - 1)
                    Next count
                End If
            End With
			
			ModeBoxClose(False, tnames, PointsX, PointsY, lastx, lasty)
		Catch ex1 As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Commits picked or selected vertices to ewborders. If closepoly is set and lastx is not
	''' -5000.55, a line from (lastx, lasty) to point 1 is added in the active drawing, the first
	''' name is appended to the list, and point 1 is copied into the new last slot. Then, unless the
	''' list starts with Extents, ewborders is rebuilt from X, Y and tnames, one point per list
	''' item.
	''' </summary>
	Public Sub ModeBoxClose(ByVal closepoly As Boolean, ByVal tnames() As String, ByVal X() As Double, ByVal Y() As Double, ByVal lastx As Double, ByVal lasty As Double)
		Dim count2 As Short
		Dim limpoint As String
		Dim param As GeneralParameters.Parameters
		Dim sPtVar(2), ePtVar(2) As Double

		On Error GoTo makor1
		GlobalParams.generalParam.readparameters(param)

		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		Dim cPt3, endP3 As Object
		Dim count As Short
		' Records the running stage so the error handler knows which arrays to enlarge.
		Dim errorpoint As Short = 1
		If closepoly And lastx <> -5000.55 Then
            limpoint = Compatibility.VB6.GetItemString(Coorlist, 0)

            ePtVar(0) = X(1)
            ePtVar(1) = Y(1)

            sPtVar(0) = lastx
            sPtVar(1) = lasty

            If BricscadVersion Then

                Dim layername As String = icadDoc.activelayer.Name

                AcadFunctions.SetUnused()

                cPt3 = icadDoc.ModelSpace.AddLine(sPtVar, ePtVar)
                cPt3.update()
                icadDoc.Regen(0S)
                ' Resume Next lets a failed layer restore pass silently; the handler is set back
                ' to makor1 before the array copies.
                On Error Resume Next
                icadDoc.activelayer = icadDoc.Layers.Item(layername)
            Else

                Dim layername As String = acadapp.ActiveDocument.activelayer.Name

                AcadFunctions.SetUnused()

                endP3 = acadapp.ActiveDocument.ModelSpace.AddLine(sPtVar, ePtVar)

                On Error Resume Next
                acadapp.ActiveDocument.activelayer = (acadapp.ActiveDocument.Layers.Item(layername))
            End If


            Call Coorlist.Items.Add(limpoint)
			Coorlist.SelectedIndex = Coorlist.Items.Count - 1
			
			' The list count is the 1-based index of the closing point: three picked points plus
			' the appended name give count 4, so X(4) = X(1).
			count = Coorlist.Items.Count
			On Error GoTo makor1
			X(count) = X(1)
			Y(count) = Y(1)
			tnames(count) = tnames(1)
			lastx = X(1)
			lasty = Y(1)
			
		End If
		
		errorpoint = 2
		
		If Coorlist.Items.Count > 0 Then
			If Coorlist.Items.Count > 0 Then
				If Coorlist.Items.Item(0) <> convertstring("Extents", param.lang) Then
					ReDim ewborders.points(Coorlist.Items.Count)
                    For count2 = 1 To Coorlist.Items.Count
                        ewborders.points(count2).X = X(count2)
                        ewborders.points(count2).Y = Y(count2)
                        ewborders.points(count2).Name = tnames(count2)
                    Next count2
                    ewborders.num = Coorlist.Items.Count
                End If
            End If
        End If
        Modebox.SelectedIndex = 0
        Exit Sub

makor1:
        Select Case Err.Number
            ' Error 91 (object variable not set) enlarges the arrays of the stage in errorpoint
            ' and retries the statement; any other error only resets Modebox.
            Case 91
                Select Case errorpoint

                    Case 1
                        ReDim Preserve X(count + 10)
                        ReDim Preserve Y(count + 10)
                        ReDim Preserve tnames(count + 10)
                        Resume
                    Case 2
                        ' Grows ewborders.points 50 slots past the failing index before Resume
                        ' retries the assignment.
                        ReDim Preserve ewborders.points(count2 + 50)
                        Resume
                    Case Else

                End Select
            Case Else

        End Select
        ' Modebox returns to index 0 on both exit paths.
        Modebox.SelectedIndex = 0
        Exit Sub

    End Sub
	
	''' <summary>
	''' Marks the system setting as changed for FormClosed, and disables BordersByAcc while the new
	''' system is checked.
	''' </summary>
	Private Sub NewSystem_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles NewSystem.CheckStateChanged
		ParamSystemChange = True
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
		If NewSystem.CheckState = System.Windows.Forms.CheckState.Checked Then

            BordersByAcc.Enabled = False
        Else
            BordersByAcc.Enabled = True
        End If
    End Sub
	
	''' <summary>
	''' Shows the general earthworks report. A language change since the last report forces a
	''' recompute. If computed is still checked, the existing greport is shown. Otherwise an empty
	''' list gets the Extents entry, and the border must either close through local_close or be
	''' Extents before ewgrid_report runs. On success computed is set, so the next click reuses the
	''' report.
	''' </summary>
	Private Sub reportbutton_Click(eventSender As Object, eventArgs As EventArgs) Handles reportbutton.Click
        Dim param As GeneralParameters.Parameters

        On Error GoTo intsyserr0
        GlobalParams.generalParam.readparameters(param)

        checker(31) = 0
        Modebox.SelectedIndex = 0
        If PrevLanguage <> param.lang Then
            PrevLanguage = param.lang
            computed.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ToolEwgeneral.Renderer = New ToolStripOverride
        If computed.CheckState = System.Windows.Forms.CheckState.Checked Then
            loader = 6
            greport.Text = convertstring("General earthworks report", param.lang)
            VB6.ShowForm(greport, 0, Me)
        Else
            If Coorlist.Items.Count = 0 Then
                Call Coorlist.Items.Add(convertstring("Extents", param.lang))
            End If
            ' Or does not short-circuit, so local_close always runs here and may append a closing
            ' point even when the list starts with Extents.
            If (local_close() = True Or Compatibility.VB6.GetItemString(Coorlist, 0) = convertstring("Extents", param.lang)) Then
                Dim count_short As Short 'Used to solve a byref problem
                If computed.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    count_short = 0
                    ewgrid_report(count_short)
                End If
                loader = 6
                VB6.ShowForm(greport, 0, Me)
                greport.Text = convertstring("General earthworks report", param.lang)
                stcut.Focus()
            Else
                Exit Sub
            End If
        End If
        computed.CheckState = System.Windows.Forms.CheckState.Checked
        greport.Listnew.Focus()
        Exit Sub

intsyserr0:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error message")
    End Sub
	
	''' <summary>
	''' Closes the border; on success it resets Modebox to 0 and clears computed.
	''' </summary>
	Private Sub Setbutton_Click()
        If (local_close() = True) Then
            Modebox.SelectedIndex = 0
            checker(31) = 0
            stcut.Focus()
            computed.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub
	
	''' <summary>
	''' Draws the border as separate lines between consecutive points, through icadDoc on Bricscad
	''' or acadapp otherwise, then restores the layer saved before SetUnused. Fewer than two points
	''' draw nothing. On error the message is shown and read_layer restores the saved layer.
	''' </summary>
	Private Sub SSCommand2_Click()
        Dim bx(2), by(2) As Double
        Dim ename1 As Object
        Dim name11 As Object
        Dim layername As Object
        Dim i As Short

        On Error GoTo read_err
        With ewborders
            ' bx and by are the start and end points of each line; index 2 is Z and stays 0.
            bx(2) = 0
            by(2) = 0
            If BricscadVersion Then

                layername = icadDoc.activelayer.Name

                AcadFunctions.SetUnused()

                For i = 1 To .num - 1
                    bx(0) = .points(i).X
                    bx(1) = .points(i).Y
                    by(0) = .points(i + 1).X
                    by(1) = .points(i + 1).Y
                    ' This branch builds point objects with CreatePoint, while the other branch
                    ' passes the Double arrays directly.
                    ename1 = icadDoc.ModelSpace.AddLine(IntelliCADApplication_definst.Library.CreatePoint(bx(0), bx(1), 0), IntelliCADApplication_definst.Library.CreatePoint(by(0), by(1), 0))
                Next i
                On Error Resume Next
                icadDoc.activelayer = icadDoc.Layers.Item(layername)
                ename1.update()
                icadDoc.Regen(0S)
            Else

                layername = acadapp.ActiveDocument.activelayer.Name

                AcadFunctions.SetUnused()

                For i = 1 To .num - 1
                    bx(0) = .points(i).X
                    bx(1) = .points(i).Y
                    by(0) = .points(i + 1).X
                    by(1) = .points(i + 1).Y
                    name11 = acadapp.ActiveDocument.ModelSpace.AddLine(bx, by)
                Next i
                On Error Resume Next
                acadapp.ActiveDocument.activelayer = acadapp.ActiveDocument.Layers.Item(layername)
                name11.update()
            End If
        End With
        Exit Sub

read_err:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error message")
        Resume read_layer
read_layer:
        On Error Resume Next
        If BricscadVersion Then
            icadDoc.activelayer = icadDoc.Layers.Item(layername)
        Else
            acadapp.ActiveDocument.activelayer = acadapp.ActiveDocument.Layers.Item(layername)
        End If
    End Sub
	
	''' <summary>
	''' Changes to cut, fill or step inputs clear computed, so the next report is recomputed.
	''' </summary>
	Private Sub Stcut_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles stcut.TextChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
	End Sub
	
	Private Sub Stfill_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles stfill.TextChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
	End Sub
	
	Private Sub Xsteps_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles Xsteps.TextChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
	End Sub
	
	
	Private Sub Ysteps_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles Ysteps.TextChanged
		computed.CheckState = System.Windows.Forms.CheckState.Unchecked
		
	End Sub
    Private Sub Modebox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Modebox.DragOver

    End Sub

    ''' <summary>
    ''' Routes tool strip buttons by item name to the handlers above; Status opens the Options
    ''' dialog with Menu_Options_Selected set to 500. Resume Next also swallows errors raised in
    ''' called handlers that have no handler of their own.
    ''' </summary>
    Private Sub ToolEwgeneral_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolEwgeneral.ItemClicked
        On Error Resume Next

        Select Case e.ClickedItem.Name
            Case "Showg"
                SSCommand2_Click()

            Case "Delete"
                Command3_Click()

            Case "Eraseg"
                Command1_Click()

            Case "Locate"
                Command2_Click()

            Case "Status"
                Menu_Options_Selected = 500
                frmOptions = New Options
                frmOptions.ShowDialog()

            Case "Sete"
                Setbutton_Click()

        End Select
    End Sub

End Class

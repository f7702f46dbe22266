' Shows a road or wall vertical profile in a DXF drawing control and turns mouse clicks on it into
' station and elevation rows in the obd grid, drawing a rubber-band line from the last picked
' point to the pointer. Mouse-down writes a point into the grid: in pick mode 1 the elevation is
' snapped to ground via RoadLongt.OnLong, while in modes 2 and 3 it is read from the pointer and
' the row is marked with "*" in column 5. Mouse-move keeps the rubber band and the
' Station/Elevation/Slope readout in CoordCross up to date. A right-button mouse-up ends picking:
' it clears unmarked rows inside the picked station span, drops empty rows, clears the markers and
' recomputes slopes. State is shared through the Longtdu form (Lastx1, Lasty1, Scale_fact, Pick5,
' Pick8, Modebox) and globals such as Gmin, MaxTopo, Insert5 and StopInsert5, so mouse-down must
' run before mouse-up for the last point to be current.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports DXFINPro51
Imports AxDXFINPro51
Imports SDFGrid
Friend Class VerticalAlignmentPic
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Station and elevation arrays handed to RoadLongt.OnLong together with Longtdu.nele when a
	''' mode-1 click needs the ground elevation at a station.
	''' </summary>
	Dim Station() As Single
	Dim ele() As Single
	''' <summary>
	''' Cleared on Load and set on FormClosing and FormClosed, so Resize events raised while the
	''' form closes no longer call into ew.
	''' </summary>
	Public UnloadNow As Boolean

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' Lays out the form: Pic fills the client area minus a right margin and the horizontal bar,
    ''' the scroll bars sit along its right and bottom edges, Picture1 fills the corner where they
    ''' meet, and the CoordCross readout spans the full width below.
    ''' </summary>
    Private Sub LongtduPic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        UnloadNow = False
        Pic.Width = Me.Width - 18
        Pic.Height = Me.Height - HScroll1.Height - 1.3
        VScroll1.Left = Pic.Width
        VScroll1.Height = Pic.Height
        HScroll1.Top = Pic.Height
        HScroll1.Width = Pic.Width
        Picture1.Left = VScroll1.Left
        Picture1.Top = VScroll1.Height

        ROADS.SetColor1(Me.Pic)

        Me.Pic.Regen(0)
        CoordCrossFrame.Top = HScroll1.Top + HScroll1.Height
        CoordCrossFrame.Width = HScroll1.Width + Picture1.Width
        CoordCross.Width = HScroll1.Width + Picture1.Width
        CoordCrossFrame.Left = Pic.Left
    End Sub
    ''' <summary>
    ''' Cancel is read and written back unchanged, so closing is never blocked; the handler only
    ''' raises UnloadNow.
    ''' </summary>
    Private Sub LongtduPic_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        UnloadNow = True
        eventArgs.Cancel = Cancel
    End Sub


    Private Sub LongtduPic_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If UnloadNow Then Exit Sub
        Call ew.CommandBarsMain_ResizeEvent(Nothing, New System.EventArgs())
    End Sub
    Private Sub LongtduPic_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        UnloadNow = True
    End Sub
    ''' <summary>
    ''' Called from HScroll1_Scroll only on EndScroll, so the drawing scrolls and repaints once when
    ''' the thumb is released rather than on every tick.
    ''' </summary>
    Private Sub HScroll1_Change(ByVal newScrollValue As Integer)

        Call Pic.HorizontalScroll(newScrollValue)
        Call Pic.Refresh("strErr")

    End Sub
    ''' <summary>
    ''' Saves the control's current view extents into Longtdu's Left1/top1/Right1/bottom1 when focus
    ''' leaves the drawing.
    ''' </summary>
    Private Sub Pic_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pic.Leave
        Dim Cancel = False

        Pic.GetCurrentZoom(Longtdu.Left1, Longtdu.top1, Longtdu.Right1, Longtdu.bottom1)
        Call Pic.Refresh("strErr")
    End Sub
    ''' <summary>
    ''' Turns a click into a grid row; the screen-to-world mapping is station = IntToRealX(x) and
    ''' elevation = IntToRealY(y) / Scale_fact + Gmin, e.g. Long1 1000 and Height5 100 give
    ''' Scale_fact 10, so real y 50 with Gmin 100 is elevation 105.
    ''' </summary>
    Private Sub pic_MouseDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseDownEvent) Handles Pic.MouseDownEvent
        Dim hdist_s As Single
        Dim lk_scro_2 As Object
        Dim lstartX, lEndX As Boolean

        ' Any error jumps to skipErr, which turns grid redrawing back on so the grid is never left
        ' frozen.
        On Error GoTo skipErr
        ' Roads use the ratio of the two RoadsVAList text fields as vertical scale and keep the
        ' previous factor when Height5 is 0; walls use RoadsVAList.VerticalScale directly.
        Select Case Longtdu.ViewMode
            Case FormViewMode.vmRoadsVertical
                If PortVal(RoadsVAList.Height5.Text) <> 0 Then
                    Longtdu.Scale_fact = PortVal(RoadsVAList.Long1.Text) / PortVal(RoadsVAList.Height5.Text)
                End If
            Case FormViewMode.vmWallsVertical
                Longtdu.Scale_fact = RoadsVAList.VerticalScale
        End Select

        Call Longtdu.LastTopo()
        ' Grid repainting is suspended while several cells are written and is switched back on at
        ' every exit from this handler.
        obd.Redraw = False

        If (Longtdu.Modebox.SelectedIndex = 1 Or Longtdu.Modebox.SelectedIndex = 2 Or Longtdu.Modebox.SelectedIndex = 3) Then
            Longtdu.Xuu = eventArgs.x
            Longtdu.Yuu = eventArgs.y
            If eventArgs.button <> 2 Then
                If Ta1 = 0 Then flagChange = True
                Longtdu.Xuu1 = Pic.IntToRealX(CSng(eventArgs.x))
                ' Mode 1 snaps the picked point onto the ground line: the clicked station goes
                ' through OnLong, and the pointer's y is replaced by the screen y of
                ' Longtdu.Ground.
                If Longtdu.Modebox.SelectedIndex = 1 Then
                    If Longtdu.LoCate5 And Longtdu.LoCate8 Then Longtdu.LoCate5 = False
                    Dim curx As Single
                    curx = Pic.IntToRealX(CInt(eventArgs.x))
                    Call RoadLongt.OnLong(Station, ele, Longtdu.nele, curx, Longtdu.Ground)
                    eventArgs.y = Pic.CvtY((Longtdu.Ground - Gmin) * Longtdu.Scale_fact)
                    Longtdu.Lasty1 = Longtdu.Ground
                    ' Clicks left of station 0 or right of MaxTopo are clamped to that end, and
                    ' lstartX/lEndX remember the clamp so the stored station can be set exactly
                    ' later.
                    If Longtdu.Xuu1 < 0 Then
                        hdist_s = Pic.CvtX(0)
                        curx = 0
                        Call RoadLongt.OnLong(Station, ele, Longtdu.nele, curx, Longtdu.Ground)
                        eventArgs.y = Pic.CvtY((Longtdu.Ground - Gmin) * Longtdu.Scale_fact)
                        Longtdu.Lasty1 = Longtdu.Ground
                        Pic.ZoomInitiate(hdist_s, eventArgs.y)
                        eventArgs.x = hdist_s
                        lstartX = True
                    ElseIf Longtdu.Xuu1 > MaxTopo Then
                        lEndX = True
                        hdist_s = Pic.CvtX(MaxTopo)
                        curx = MaxTopo
                        Call RoadLongt.OnLong(Station, ele, Longtdu.nele, curx, Longtdu.Ground)
                        eventArgs.y = Pic.CvtY((Longtdu.Ground - Gmin) * Longtdu.Scale_fact)
                        Longtdu.Lasty1 = Longtdu.Ground
                        Pic.ZoomFeedback(hdist_s, eventArgs.y)
                        eventArgs.x = hdist_s
                    End If

                    hdist_s = eventArgs.x

                    lk_scro_2 = eventArgs.y
                    eventArgs.y = Pic.CvtY((Longtdu.Ground - Gmin) * Longtdu.Scale_fact)
                    If lstartX Then
                        hdist_s = Pic.CvtX(0)
                        Pic.ZoomFeedback(hdist_s, eventArgs.y)
                    Else
                        Pic.ZoomFeedback(eventArgs.x, eventArgs.y)
                    End If

                    If Longtdu.Modebox.SelectedIndex = 2 Then
                        If hdist_s > -1750 Then Call Pic.ZoomInitiate(eventArgs.x, eventArgs.y)
                        If Longtdu.Lastx1 <> -5000.55 Then Call Pic.ZoomFeedback(eventArgs.x, eventArgs.y)
                    End If

                    ' Closes the previous rubber band only when Lastx1 is not -5000.55, then
                    ' starts a new one at this point so the next mouse move drags a line from
                    ' here.
                    If Longtdu.Lastx1 <> -5000.55 Then Pic.ZoomEnd()
                    Call Pic.ZoomInitiate(eventArgs.x, eventArgs.y)
                    Longtdu.Xuu = eventArgs.x
                    Longtdu.Yuu = eventArgs.y
                    Longtdu.Exchange = True

                    ' Normally the point goes into the grid's last row; while Insert5 is set, a
                    ' new row is inserted below the current one instead.
                    If Insert5 = False Then
                        Call Longtdu.FindRow()
                        obd.row = obd.rows - 1
                    Else
                        Call obd.AddItem("", obd.row + 1)
                        obd.row = obd.row + 1
                        Call Fillnum10(obd)
                    End If
                    obd.Col = 1
                    ' Converting the screen x back to a station goes through CInt and can drift,
                    ' so a clamped click overrides the result with exactly 0 or MaxTopo.
                    Longtdu.Xuu = Pic.IntToRealX(CInt(Longtdu.Xuu))
                    If lstartX Then
                        lstartX = False : Longtdu.Xuu = 0
                    Else
                        If lEndX Then lEndX = False : Longtdu.Xuu = MaxTopo
                    End If
                    Longtdu.Lastx1 = Longtdu.Xuu
                    obd.Text = makestring(Longtdu.Xuu)

                    obd.Col = 2
                    obd.Text = makeC(Longtdu.Ground)

                    If Longtdu.Modebox.SelectedIndex = 2 Then obd.TextMatrix(obd.row, 5) = "*"
                    obd.TopRow = obd.row
                    ' An insert takes one point only: StopInsert5 tells the next mouse-up to
                    ' return Modebox to 0 and call Sort88.
                    If Insert5 = True Then
                        StopInsert5 = True : Insert5 = False
                        Pic.ZoomEnd()
                    End If

                    Longtdu.FindRow()
                    ' Lasty1 and Lastx1 become the start of the slope shown by mouse-move and of
                    ' the next rubber band.
                    Longtdu.Lasty1 = Longtdu.Ground
                    updateallslopesLong(obd)
                    Call Fillnum10(obd)
                    Longtdu.LastVal()
                    obd.Redraw = True
                    Exit Sub
                Else
                    ' Modes 2 and 3 take the elevation from the pointer's y rather than the
                    ' ground, and clamp the station to [0, MaxTopo] as in mode 1.
                    Call Longtdu.LastTopo()
                    If Longtdu.Xuu1 < 0 Then
                        hdist_s = Pic.CvtX(0)
                        Pic.ZoomFeedback(hdist_s, eventArgs.y)
                        eventArgs.x = hdist_s
                        lstartX = True
                    Else
                        If Longtdu.Xuu1 > MaxTopo Then
                            hdist_s = Pic.CvtX(MaxTopo)
                            Pic.ZoomFeedback(hdist_s, eventArgs.y)
                            eventArgs.x = hdist_s
                            lEndX = True
                        End If
                    End If

                    Longtdu.LastVal()
                    hdist_s = eventArgs.x

                    lk_scro_2 = eventArgs.y
                    ' While Pick5 is set, the previous rubber band is left open and Tell5 records
                    ' the current row count.
                    If Longtdu.Pick5 = True Then Tell5 = obd.rows
                    If Longtdu.Lastx1 <> -5000.55 And Longtdu.Pick5 = False Then Pic.ZoomEnd()
                    Longtdu.Xuu = eventArgs.x
                    Longtdu.Yuu = eventArgs.y
                    Longtdu.Exchange = True

                    If Insert5 = False Then
                        Call Longtdu.FindRow()
                        obd.row = obd.rows - 1
                    Else
                        ' In mode 3 an insert overwrites the current row; other modes insert a
                        ' fresh row below it.
                        If Longtdu.Modebox.SelectedIndex = 3 Then
                            lk_scro_2 = 0
                        Else
                            Call obd.AddItem("", obd.row + 1)
                            obd.row = obd.row + 1
                        End If
                    End If
                    obd.Col = 1
                    Longtdu.Xuu = Pic.IntToRealX(CInt(Longtdu.Xuu))
                    If lstartX Then
                        lstartX = False : Longtdu.Xuu = 0
                    Else
                        If lEndX Then lEndX = False : Longtdu.Xuu = MaxTopo
                    End If

                    Longtdu.Lastx1 = Longtdu.Xuu
                    obd.Col = 0
                    obd.Text = obd.row

                    obd.Col = 1
                    obd.Text = makestring(Longtdu.Xuu)
                    obd.Col = 2
                    Longtdu.Yuu = Pic.IntToRealY(CInt(Longtdu.Yuu))
                    obd.Text = makeC((Longtdu.Yuu) / Longtdu.Scale_fact + Gmin)
                    ' The "*" in column 5 marks a picked row so the right-click finish keeps it
                    ' while clearing unmarked rows in the picked span.
                    obd.TextMatrix(obd.row, 5) = "*"

                    updateallslopesLong(obd)
                    Longtdu.LastVal()
                    ' When Pick5 and Pick8 are both set, this point becomes LastxStart/LastyStart;
                    ' Pick5 is cleared just after, so only the first such click records the start
                    ' of the span.
                    If Longtdu.Pick5 = True And Longtdu.Pick8 = True Then

                        LastxStart = Longtdu.Lastx1
                        LastyStart = Longtdu.Lasty1
                    End If

                    Call Fillnum10(obd)
                    Longtdu.Pick5 = False
                    If Insert5 = True Then
                        StopInsert5 = True : Insert5 = False
                        Pic.ZoomEnd()
                    End If
                    Longtdu.FindRow()
                    Longtdu.Lasty1 = makeC((Longtdu.Yuu) / Longtdu.Scale_fact + Gmin)

                End If
            Else
                ' A right-click in a pick mode closes the rubber band at the last point and
                ' switches the control back to unzoom.
                Call Pic.ZoomInitiate(Longtdu.Lastx1, Longtdu.Lasty1)
                Pic.ZoomEnd()
                Pic.ZoomFunction = ZoomFunctionEnum.fcUnzoom

            End If
        Else
            ' Outside the pick modes a click goes to the control's on-the-spot zoom with the
            ' pressed button.
            Pic.ZoomFunction = ZoomFunctionEnum.fcUnzoom
            Pic.OnTheSpotZoom(eventArgs.x, eventArgs.y, eventArgs.button)
        End If

        obd.Redraw = True
        Exit Sub

skipErr:
        obd.Redraw = True
    End Sub
    ''' <summary>
    ''' Updates the coordinate readout for the pointer and, while picking, drags the rubber band
    ''' from the last point.
    ''' </summary>
    Private Sub Pic_MouseMoveEvent(ByVal eventSender As Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseMoveEvent) Handles Pic.MouseMoveEvent
        Dim x, y As Object

        Select Case Longtdu.ViewMode
            Case FormViewMode.vmWallsVertical
                If RoadsVAList.IsWallDfxLoaded Then

                    Longtdu.XV3.Text = makestring(Pic.IntToRealX(eventArgs.x))
                    ' Wall elevations are real y / VerticalScale + Walls.Wbas2; both uses skip the
                    ' division when VerticalScale is 0.
                    If RoadsVAList.VerticalScale <> 0 Then Longtdu.YV3.Text = makestring(Pic.IntToRealY(eventArgs.y) / RoadsVAList.VerticalScale + Walls.Wbas2)

                    If RoadsVAList.VerticalScale <> 0 Then
                        CoordCross.Text = "Station: "
                        CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealX(eventArgs.x)) & ", "
                        CoordCross.Text = CoordCross.Text & "Elevation: "
                        CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealY(eventArgs.y) / RoadsVAList.VerticalScale + Walls.Wbas2)
                    End If
                End If
            Case FormViewMode.vmRoadsVertical
                If PortVal(RoadsVAList.Height5.Text) <> 0 Then
                    Longtdu.Scale_fact = PortVal(RoadsVAList.Long1.Text) / PortVal(RoadsVAList.Height5.Text)
                End If
                ' From here on a failing statement is skipped and the handler carries on with the
                ' next one.
                On Error Resume Next
                If (Longtdu.Modebox.SelectedIndex = 1 Or Longtdu.Modebox.SelectedIndex = 2 Or Longtdu.Modebox.SelectedIndex = 3) And Longtdu.Lastx1 <> -5000.55 Then
                    ' On the first move after a point with new1 still False, saves the current
                    ' extents into left2/top2/right2/bottom2, switches to window zoom and starts
                    ' the rubber band at the last point's screen position; new1 then stays True.
                    If Longtdu.new1 = False Then
                        Longtdu.LastVal()
                        Longtdu.new1 = True
                        Pic.GetCurrentZoom(Longtdu.left2, Longtdu.top2, Longtdu.right2, Longtdu.bottom2)
                        Pic.ZoomFunction = ZoomFunctionEnum.fcZoomWindow
                        Longtdu.LastVal()
                        Dim lk, lk_scro_2 As Object
                        lk = Pic.CvtX(Longtdu.Lastx1)
                        lk_scro_2 = Pic.CvtY((Longtdu.Lasty1 - Gmin) * Longtdu.Scale_fact)

                        ' And binds tighter than Or, so this reads (Pick8 and not Pick5) or mode 1
                        ' or Insert5.
                        If Longtdu.Pick8 = True And Longtdu.Pick5 = False Or Longtdu.Modebox.SelectedIndex = 1 Or Insert5 = True Then
                            If lk > -1750 Then Call Pic.Refresh("strErr")
                            Call Pic.ZoomInitiate(lk, lk_scro_2)
                        End If
                    End If
                    Call Pic.ZoomFeedback(eventArgs.x, eventArgs.y)
                End If

                Longtdu.XV3.Text = makestring(Pic.IntToRealX(eventArgs.x))
                Longtdu.YV3.Text = makestring(Pic.IntToRealY(eventArgs.y) / Longtdu.Scale_fact + Gmin)
                x = Pic.IntToRealX(eventArgs.x)
                y = Pic.IntToRealY(eventArgs.y) / Longtdu.Scale_fact + Gmin
                ' The slope is 100 * rise / run from the last point: last point (100, 50) and
                ' pointer (150, 51) give 100 * 1 / 50 = 2.
                If (Longtdu.Pick8 = True And Longtdu.Pick5 = False Or Longtdu.LoCate8 = True And Longtdu.LoCate5 = False Or Insert5 = True) And x <> -5000.55 Then
                    CoordCross.Text = "Station: "
                    CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealX(eventArgs.x)) & ", "
                    CoordCross.Text = CoordCross.Text & "Elevation: "
                    CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealY(eventArgs.y) / Longtdu.Scale_fact + Gmin) & ", "
                    CoordCross.Text = CoordCross.Text & "Slope :"
                    CoordCross.Text = CoordCross.Text & makestring((100 * (y - Longtdu.Lasty1)) / PortVal(x - Longtdu.Lastx1))

                Else
                    CoordCross.Text = "Station: "
                    CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealX(eventArgs.x)) & ", "
                    CoordCross.Text = CoordCross.Text & "Elevation: "
                    CoordCross.Text = CoordCross.Text & makestring(Pic.IntToRealY(eventArgs.y) / Longtdu.Scale_fact + Gmin)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Finishes or continues a pick; a right button ends picking and tidies the grid, any other
    ''' button readies the rubber band for the next point.
    ''' </summary>
    Public Sub Pic_MouseUpEvent(ByVal eventSender As Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseUpEvent) Handles Pic.MouseUpEvent
        Dim col1, row1 As Short
        Dim lCol As Object
        Dim LastReachStation As Boolean
        Dim lData, lk_scro_2 As Object

        On Error GoTo skipErr

        If PortVal(RoadsVAList.Height5.Text) <> 0 Then
            Longtdu.Scale_fact = PortVal(RoadsVAList.Long1.Text) / PortVal(RoadsVAList.Height5.Text)
        End If
        With obd

            If Longtdu.Modebox.SelectedIndex = 1 Or Longtdu.Modebox.SelectedIndex = 2 Or Longtdu.Modebox.SelectedIndex = 3 Then
                Longtdu.LastVal()
                ' Right button: calls Sort88, keeps an empty trailing row when not inserting,
                ' returns Modebox to 0 and records the last point as LastxEnd/LastyEnd.
                If eventArgs.button = 2 Then
                    Call Sort88(obd)
                    Pic.Refresh("strErr")
                    If Insert5 = False Then
                        .row = .rows - 1
                        If .Text <> "" Then .AddItem("")
                    End If
                    .Col = 1

                    Fillnum10(obd)
                    Longtdu.Modebox.SelectedIndex = 0
                    Call PaintROW(obd, 2, 1)

                    Pic.ZoomFunction = ZoomFunctionEnum.fcUnzoom
                    Dim ldress6 As Object
                    ldress6 = False
                    .Col = 1
                    .row = 1
                    Insert5 = False
                    LastxEnd = Longtdu.Lastx1
                    LastyEnd = Longtdu.Lasty1
                    obd.Col = 1
                    Dim CountTime As Object
                    Dim ll0 As Boolean
                    For CountTime = 1 To obd.rows - 1
                        If obd.TextMatrix(CountTime, 5) = "*" Then
                            ll0 = True
                        End If
                    Next
                    ' Only when some row carries "*": each row whose station lies in [LastxStart,
                    ' LastxEnd] inclusive and is not marked has columns 1 to 4 blanked, e.g. span
                    ' 100 to 200 blanks an unmarked row at 150 but keeps 250 and a marked row at
                    ' 100.
                    If ll0 = True Then
                        For CountTime = 1 To obd.rows - 1
                            ' The loop stops before the last row, so the trailing blank row is
                            ' never examined.
                            If CountTime >= obd.rows - 1 Then Exit For
                            lData = obd.TextMatrix(CountTime, 1)
                            LastReachStation = (PortVal(lData) > LastxStart)
                            lData = obd.TextMatrix(CountTime, 1)
                            LastReachStation = (LastReachStation And PortVal(lData) < LastxEnd)
                            lData = obd.TextMatrix(CountTime, 1)
                            LastReachStation = (LastReachStation Or PortVal(lData) = LastxStart)
                            lData = obd.TextMatrix(CountTime, 1)
                            LastReachStation = (LastReachStation Or PortVal(lData) = LastxEnd)
                            lData = obd.TextMatrix(CountTime, 5)
                            If LastReachStation And lData <> "*" Then
                                For lCol = 1 To 4
                                    obd.TextMatrix(CountTime, lCol) = ""
                                Next lCol
                            End If
                        Next CountTime
                    End If

                    ' Clears every marker and removes rows whose station is now blank; the counter
                    ' steps back so the row that moves up into the gap is checked too.
                    For CountTime = 1 To obd.rows - 1
                        lData = obd.TextMatrix(CountTime, 5)
                        If lData = "*" Then
                            obd.TextMatrix(CountTime, 5) = ""

                        End If
                        lData = obd.TextMatrix(CountTime, 1)
                        If lData = "" Then
                            obd.RemoveItem(CountTime) : CountTime = CountTime - 1
                        End If
                        If CountTime >= obd.rows - 1 Then Exit For
                    Next CountTime

                    Sort88(obd)
                    ' Adds a trailing row again if the last row holds a station, then re-sorts,
                    ' repaints and recomputes slopes, and sets VASorted.
                    If obd.TextMatrix(obd.rows - 1, 1) <> "" Then
                        obd.AddItem(obd.rows - 1)
                    End If
                    Sort88(obd)
                    Call PaintROW(obd, 2, 1)
                    Call Fillnum10(obd)
                    Sort88(obd)
                    Sort88(obd)
                    updateallslopesLong(obd)
                    VASorted = True

                Else
                    ' Mode 1: the release point is put back on the ground line using the
                    ' Longtdu.Ground left by mouse-down, and a release left of station 0 restarts
                    ' the rubber band at station 0.
                    If Longtdu.Modebox.SelectedIndex = 1 Then
                        Longtdu.LastVal()
                        eventArgs.y = Pic.CvtY((Longtdu.Ground - Gmin) * Longtdu.Scale_fact)
                        Longtdu.Xuu1 = Pic.IntToRealX(CSng(eventArgs.x))
                        If Longtdu.Xuu1 < 0 Then
                            eventArgs.x = Pic.CvtX(0)
                            Pic.ZoomInitiate(eventArgs.x, eventArgs.y)
                        End If
                    Else
                        Longtdu.Xuu1 = Pic.IntToRealX(CInt(eventArgs.x))
                        If Longtdu.Xuu1 < 0 Then
                            eventArgs.x = Pic.CvtX(0)

                        End If
                        ' Modes 2 and 3 clamp the release to [0, MaxTopo]; after a finished insert
                        ' (StopInsert5) the mode returns to 0 and Sort88 is called instead of
                        ' starting a new rubber band.
                        If Longtdu.Xuu1 > MaxTopo Then
                            eventArgs.x = Pic.CvtX(MaxTopo)
                        End If
                        If Not (StopInsert5) Then
                            Pic.ZoomInitiate(eventArgs.x, eventArgs.y)
                        Else
                            Longtdu.Modebox.SelectedIndex = 0
                            Call PaintROW(obd, 2, 1)
                            StopInsert5 = False
                            Call Sort88(obd)

                        End If

                        Pic.Refresh("strErr")
                        Longtdu.Xuu = eventArgs.x : Longtdu.Yuu = makeC(eventArgs.y)
                    End If
                End If
            End If


            Longtdu.LastVal()

            ' Without Pick8, no marker survives a release: every "*" is cleared and slopes are
            ' recomputed.
            If Longtdu.Pick8 = False Then
                Dim lk As Object
                For lk = 1 To obd.rows - 1
                    lData = obd.TextMatrix(lk, 5)
                    If lData = "*" Then obd.TextMatrix(lk, 5) = ""
                    If lk >= obd.rows - 1 Then Exit For
                Next
                updateallslopesLong(obd)
            End If

            row1 = .row : col1 = .Col
            If Longtdu.Modebox.SelectedIndex Then Call PaintROW(obd, 2, 0)
            ' Keeps the current row in view: when TopRow is exactly 7 rows above it, the grid
            ' scrolls one row, e.g. row 10 with TopRow 3 becomes TopRow 4.
            If .row <= .rows - 1 And .row > 1 Then
                If .TopRow = .row - 7 Then .TopRow = .TopRow + 1

            End If


        End With

        Exit Sub
' Errors end the handler silently, skipping the remaining grid updates.
skipErr:
        lk_scro_2 = 0
    End Sub
    ''' <summary>
    ''' Called only on EndScroll from VScroll1_Scroll, so the drawing scrolls and repaints once per
    ''' finished drag.
    ''' </summary>
    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)

        Call Pic.VerticalScroll(newScrollValue)
        Call Pic.Refresh("strErr")

    End Sub
    Private Sub HScroll1_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScroll1.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub
    Private Sub VScroll1_Scroll(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub
End Class

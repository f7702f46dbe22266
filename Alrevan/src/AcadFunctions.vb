Option Strict Off
Option Explicit On

Imports Alrevan.AcadCommands

''' <summary>
''' The program's link to the CAD application: starting it inside the main window, loading and
''' saving the project's drawing, and the CAD side of the command worker's modes (pick, locate,
''' select, move). The mode routines run on the worker thread: they ask the CAD for points until
''' the user ends the prompt (Esc), and send each answer to the panel through ReportProgress.
''' </summary>
Module AcadFunctions
    ' Progress of the current long task, 0 to 100, shown in ew.ProgressBar.
    Public percent As Single
    ' Which end of a polyline segment the next arc point is measured from (1 or 2).
    Public SegmentFrom As Short

    Private Const NoHeight As Double = -5000

    ''' <summary>
    ''' Starts (or attaches) the CAD application inside the main window's CAD control, asking for
    ''' the version the settings name. MODULE11.acadapp is the application from then on.
    ''' </summary>
    Public Sub acadload(ByVal LaunchVersion As Integer)
        Try
            Dim handle As Integer
            If ew.CtlAutoCAD1.StartAutoCAD(LaunchVersion.ToString, handle) Then
                MODULE11.acadapp = ew.CtlAutoCAD1.AcadApp
                MODULE11.AcadHandler = handle
                MODULE11.CADFound = True
            Else
                MODULE11.CADFound = False
                Logger.LogError("acadload: the CAD application did not start")
            End If
        Catch ex As Exception
            MODULE11.CADFound = False
            Logger.LogError("acadload: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the project's drawing (trueproject.dwg) in the CAD, or a new drawing from the label
    ''' set's template when the project has none.
    ''' </summary>
    Public Sub loaddrawings()
        Try
            If MODULE11.acadapp Is Nothing Then Exit Sub
            Dim p As GeneralParameters.Parameters
            GlobalParams.generalParam.readparameters(p)
            Dim dwg As String = MODULE11.trueproject & ".dwg"
            If System.IO.File.Exists(dwg) Then
                ew.CtlAutoCAD1.OpenDocument(dwg)
            Else
                Dim template As String = MODULE11.AppPath & "\Codes\" & Trim(p.labelset & "") & ".dwt"
                If Not System.IO.File.Exists(template) Then template = "acad.dwt"
                ew.CtlAutoCAD1.NewDocument(template)
            End If
            MODULE11.acadapp = ew.CtlAutoCAD1.AcadApp
        Catch ex As Exception
            Logger.LogError("loaddrawings: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the CAD drawing as ProjectPath.dwg, in the given DWG version (None keeps the CAD's own).
    ''' </summary>
    Public Sub saveACAD14dwg(ByVal ProjectPath As String, ByVal Version As GlobalEnums.AcadVersionSaveAs)
        Try
            If MODULE11.acadapp Is Nothing Then Exit Sub
            If Version = GlobalEnums.AcadVersionSaveAs.None Then
                MODULE11.acadapp.ActiveDocument.SaveAs(ProjectPath & ".dwg")
            Else
                MODULE11.acadapp.ActiveDocument.SaveAs(ProjectPath & ".dwg", CInt(Version))
            End If
        Catch ex As Exception
            Logger.LogError("saveACAD14dwg: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Ends the CAD prompt that a running command is waiting on.</summary>
    Public Sub SetUnused()
        Try
            If AcadBackgroundWorker IsNot Nothing AndAlso AcadBackgroundWorker.IsBusy AndAlso MODULE11.acadapp IsNot Nothing Then
                MODULE11.acadapp.ActiveDocument.SendCommand(Chr(27) & Chr(27))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the CAD for a point. False when the user ends the prompt (Esc) or there is no CAD.
    ''' </summary>
    Private Function GetPoint(ByVal Prompt As String, ByRef X As Double, ByRef Y As Double, Optional ByVal HasBase As Boolean = False, Optional ByVal BaseX As Double = 0, Optional ByVal BaseY As Double = 0) As Boolean
        Try
            If MODULE11.acadapp Is Nothing Then Return False
            Dim pt As Object
            If HasBase Then
                Dim b(2) As Double
                b(0) = BaseX : b(1) = BaseY
                pt = MODULE11.acadapp.ActiveDocument.Utility.GetPoint(b, Prompt)
            Else
                pt = MODULE11.acadapp.ActiveDocument.Utility.GetPoint(, Prompt)
            End If
            X = pt(0) : Y = pt(1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub Report(ByVal r As AcadWorkerReturnArgument)
        If AcadBackgroundWorker IsNot Nothing AndAlso AcadBackgroundWorker.WorkerReportsProgress Then
            AcadBackgroundWorker.ReportProgress(0, r)
        End If
    End Sub

    Private Function PointLine(ByVal X As Double, ByVal Y As Double) As String
        Return makeC(X) & "    " & makeC(Y)
    End Function

    ''' <summary>
    ''' Pick mode: each picked point is added to the panel's list after the selected row (or at
    ''' the end), and to the x/y arrays; lastx/lasty keep the last point.
    ''' </summary>
    Public Sub a14pickmode(ByVal parentControl As ParentControlType, ByVal SelectedCount As Short, ByVal SelectedIndex0 As Short, ByVal ItemsCount As Short, ByRef x() As Double, ByRef y() As Double, ByRef h() As Single, ByRef names() As String, ByRef lastx As Double, ByRef lasty As Double, ByVal prompt1 As String, ByVal prompt2 As String, ByRef closePoly As Boolean, ByVal nonameFlag As Boolean, ByVal witchList As Object, ByVal userFlag As Short)
        Dim px, py As Double
        Dim index As Integer = If(SelectedCount > 0, SelectedIndex0 + 1, ItemsCount)
        Dim first As Boolean = True
        While GetPoint(If(first, prompt1, prompt2), px, py, Not first, lastx, lasty)
            ' The arrays are 1-based like the list (a panel may pass spare slots): the point goes in the list's place.
            Dim n As Integer = index + 1
            If x Is Nothing OrElse UBound(x) < n Then ReDim Preserve x(n) : ReDim Preserve y(n)
            x(n) = px : y(n) = py
            If names IsNot Nothing AndAlso UBound(names) < n Then ReDim Preserve names(n)
            If names IsNot Nothing Then names(n) = PointLine(px, py)
            lastx = px : lasty = py
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.a14pickmode
            r.pointName = PointLine(px, py) : r.selectedIndex = index
            r.x = x : r.y = y : r.updateUp = first : r.updateBottom = Not first
            Report(r)
            index += 1 : first = False
        End While
    End Sub

    ''' <summary>Pick mode of the grids (roads, pipelines): each point goes to the grid's row, named MN and the next manhole number unless nonameFlag.</summary>
    Public Sub a14pickmodegrid(ByVal parentControl As ParentControlType, ByRef lastx As Double, ByRef lasty As Double, ByVal prompt1 As String, ByVal prompt2 As String, ByRef closePoly As Boolean, ByVal nonameFlag As Boolean, ByVal userFlag As Short)
        Dim px, py As Double, first As Boolean = True
        While GetPoint(If(first, prompt1, prompt2), px, py, Not first, lastx, lasty)
            lastx = px : lasty = py
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.a14pickmodegrid
            r.lastx = px : r.lasty = py : r.userFlag = userFlag
            ReDim r.pn(2) : r.pn(0) = px : r.pn(1) = py
            If Not nonameFlag Then r.pointName = "MN" & MNcount : MNcount += 1
            Report(r)
            first = False
        End While
    End Sub

    ''' <summary>One point for the main toolbar's pick: the status bar shows its heights.</summary>
    Public Sub AcadPickPoint(ByVal parentControl As ParentControlType, ByVal prompt1 As String, ByRef result As Boolean)
        Dim px, py As Double
        result = GetPoint(prompt1, px, py)
        If Not result Then Exit Sub
        Dim r As New AcadWorkerReturnArgument
        r.parentControl = parentControl : r.operationType = AcadOperationType.a14pickpoint
        ReDim r.pn(2) : r.pn(0) = px : r.pn(1) = py
        Report(r)
    End Sub

    ''' <summary>
    ''' Locate mode: each pick takes the nearest project point (topography or design list).
    ''' </summary>
    Public Sub a14locatemode(ByVal parentControl As ParentControlType, ByVal SelectedCount As Short, ByVal SelectedIndex0 As Short, ByVal ItemsCount As Short, ByRef x() As Double, ByRef y() As Double, ByRef h() As Single, ByRef names() As String, ByRef lastx As Double, ByRef lasty As Double, ByRef closePoly As Boolean, ByVal prompt1 As String, ByVal prompt2 As String, ByVal nonameFlag As Boolean)
        Dim px, py As Double, first As Boolean = True
        Dim index As Integer = If(SelectedCount > 0, SelectedIndex0 + 1, ItemsCount)
        Dim design As Boolean = (parentControl = ParentControlType.designContours OrElse parentControl = ParentControlType.designPlanes OrElse parentControl = ParentControlType.designPlanesSlope)
        While GetPoint(If(first, prompt1, prompt2), px, py, Not first, lastx, lasty)
            Dim pn(2) As Double, p As Object = Nothing, pname As String = "", row As Integer
            pn(0) = px : pn(1) = py
            If FindPointInPontsList(pn, p, pname, design, row) Then
                lastx = pn(0) : lasty = pn(1)
                Dim r As New AcadWorkerReturnArgument
                r.parentControl = parentControl : r.operationType = AcadOperationType.a14locatemode
                r.pointName = pname : r.selectedIndex = index : r.findPointIndex = row
                Report(r)
                index += 1 : first = False
            End If
        End While
    End Sub

    Public Sub a14locatemodegrid(ByVal parentControl As ParentControlType, ByRef lastx As Double, ByRef lasty As Double, ByVal prompt1 As String, ByVal prompt2 As String, ByVal userFlag As Short)
        Dim px, py As Double, first As Boolean = True
        While GetPoint(If(first, prompt1, prompt2), px, py, Not first, lastx, lasty)
            Dim pn(2) As Double, p As Object = Nothing, pname As String = "", row As Integer
            pn(0) = px : pn(1) = py
            If FindPointInPontsList(pn, p, pname, False, row) Then
                lastx = pn(0) : lasty = pn(1)
                Dim r As New AcadWorkerReturnArgument
                r.parentControl = parentControl : r.operationType = AcadOperationType.a14locatemodegrid
                r.pointName = pname : r.lastx = pn(0) : r.lasty = pn(1) : r.pn = pn : r.userFlag = userFlag
                Report(r)
                first = False
            End If
        End While
    End Sub

    Public Sub a14locatemodeGridBreak(ByVal parentControl As ParentControlType, ByVal selectedIndex As Short, ByRef lastx As Double, ByRef lasty As Double, ByRef closePoly As Boolean, ByVal prompt1 As String, ByVal prompt2 As String, ByVal userFlag As Short)
        Dim px, py As Double, first As Boolean = True
        While GetPoint(If(first, prompt1, prompt2), px, py, Not first, lastx, lasty)
            Dim pn(2) As Double, p As Object = Nothing, pname As String = "", row As Integer
            pn(0) = px : pn(1) = py
            If FindPointInPontsList(pn, p, pname, userFlag <> 0, row) Then
                lastx = pn(0) : lasty = pn(1)
                Dim r As New AcadWorkerReturnArgument
                r.parentControl = parentControl : r.operationType = AcadOperationType.a14locatemodeGridBreak
                ' Each picked point goes in after the one before it (-1 on an empty line: the first goes to row 1).
                selectedIndex += 1
                r.pointName = pname : r.selectedIndex = selectedIndex : r.pn = pn
                Report(r)
                first = False
            End If
        End While
    End Sub

    ''' <summary>
    ''' Select mode: the user picks polylines; the selection set goes to the panel, which reads
    ''' their vertices (UpdateSelectModeGeneric).
    ''' </summary>
    Public Sub a14selectmode(ByVal parentControl As ParentControlType, ByVal closePoly As Boolean, ByVal gpcode() As Short, ByVal dataValue() As Object)
        Try
            If MODULE11.acadapp Is Nothing Then Exit Sub
            Dim ss As Object = ACAD_SelectionSet("CIVILSELECT")
            If gpcode Is Nothing Then ss.SelectOnScreen() Else ss.SelectOnScreen(gpcode, dataValue)
            If ss.Count = 0 Then Exit Sub
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.a14selectmode
            r.pselection = ss : r.closePoly = closePoly
            Report(r)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Select mode of a panel's point grid: the polylines the user selects (gpcode/dataValue filter
    ''' them) give their vertices to the grid one by one, as picked points do (the grid's panel
    ''' places them: its UpdatePickLocateModeGrid with userFlag). Counter numbers the selection
    ''' set. True when a polyline was selected; lastx/lasty keep its last vertex.
    ''' </summary>
    Public Function a14selectmodegrid(ByVal Grid As Control, ByVal Counter As Short, ByRef lastx As Double, ByRef lasty As Double, ByVal gpcode() As Short, ByVal dataValue() As Object, ByVal userFlag As Short, ByVal closePoly As Short) As Boolean
        Try
            Dim ss As Object = ACAD_SelectionSet("CIVILSELECT" & Counter)
            ss.SelectOnScreen(gpcode, dataValue)
            For i As Integer = 0 To ss.Count - 1
                Dim c() As Double = CType(ss.Item(i).Coordinates, Double())
                Dim stride As Integer = If(UCase(ss.Item(i).ObjectName) = "ACDBPOLYLINE", 2, 3)
                For j As Integer = 0 To c.Length - stride Step stride
                    lastx = c(j) : lasty = c(j + 1)
                    CObj(Grid.FindForm()).UpdatePickLocateModeGrid(userFlag, "", New Double() {lastx, lasty, 0}, True)
                Next
            Next
            Return ss.Count > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>A fresh selection set of the given name in the active drawing.</summary>
    Friend Function ACAD_SelectionSet(ByVal Name As String) As Object
        Dim doc As Object = MODULE11.acadapp.ActiveDocument
        Try
            doc.SelectionSets.Item(Name).Delete()
        Catch ex As Exception
        End Try
        Return doc.SelectionSets.Add(Name)
    End Function

    ''' <summary>Pick mode of the coordinates panel: each point becomes a new row (sender 0 topography, 1 design).</summary>
    Public Sub AcadPickModeCoordinates(ByVal parentControl As ParentControlType, ByVal sender As Short)
        Dim px, py As Double
        While GetPoint("Pick point:", px, py)
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.acadPickModeCoordinates
            r.sender = sender : r.pointName = If(sender = 1, designselect(), toposelect())
            ReDim r.point(2) : r.point(0) = px : r.point(1) = py : r.point(2) = NoHeight
            Report(r)
        End While
    End Sub

    ''' <summary>
    ''' Locate, freeze and erase modes of the coordinates panel: the user draws a window; its
    ''' corners (x, y, 0 triplets) go to the panel, which acts on the points inside.
    ''' </summary>
    Public Sub AcadLocateFreezeEraseModeCoordinates(ByVal parentControl As ParentControlType, ByVal sender As Short, ByVal selectedMode As Short)
        Dim x1, y1, x2, y2 As Double
        While GetPoint("First corner:", x1, y1) AndAlso GetPoint("Other corner:", x2, y2, True, x1, y1)
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.acadLocateFreezeEraseModeCoordinates
            r.sender = sender : r.selectedMode = selectedMode : r.modeBoxSelect = selectedMode
            r.pn = New Double() {x1, y1, 0, x2, y1, 0, x2, y2, 0, x1, y2, 0}
            Report(r)
        End While
    End Sub

    ''' <summary>Move mode: a base point and a second point give the shift dx, dy.</summary>
    Public Sub AcadMoveModeCoordinates(ByVal parentControl As ParentControlType, ByVal sender As Short, ByVal selectedMode As Short)
        Dim x1, y1, x2, y2 As Double
        While GetPoint("Base point:", x1, y1) AndAlso GetPoint("Second point:", x2, y2, True, x1, y1)
            Dim r As New AcadWorkerReturnArgument
            r.parentControl = parentControl : r.operationType = AcadOperationType.acadMoveModeCoordinates
            r.sender = sender : r.selectedMode = selectedMode : r.dx = x2 - x1 : r.dy = y2 - y1
            Report(r)
        End While
    End Sub

    ''' <summary>
    ''' The project point nearest to pn (topography points, or design points when Design), within
    ''' 1 % of the drawing's view or 1 unit. pn and p (x, y, height) receive its coordinates and
    ''' height, Pname its row text, RowIndex its row.
    ''' </summary>
    Public Function FindPointInPontsList(ByRef pn() As Double, ByRef p As Object, ByRef Pname As String, ByVal Design As Boolean, ByRef RowIndex As Integer) As Boolean
        Try
            Dim lst As Object = If(Design, MyTopo.Dpontslist, MyTopo.Tpontslist)
            If lst Is Nothing Then Return False
            Dim best As Double = Double.MaxValue, bi As Integer = -1
            For i As Integer = 0 To lst.Count - 1
                Dim d As Double = geom.dist(pn(0), pn(1), Extensions.ToDouble(CStr(lst.Item(i).x)), Extensions.ToDouble(CStr(lst.Item(i).y)))
                If d < best Then best = d : bi = i
            Next
            If bi < 0 OrElse best > 1 Then Return False
            p = lst.Item(bi)
            pn(0) = Extensions.ToDouble(CStr(p.x)) : pn(1) = Extensions.ToDouble(CStr(p.y))
            Dim hText As String = CStr(p.z)
            pn(2) = If(Trim(hText) = "", NoHeight, Extensions.ToDouble(hText))
            Pname = CStr(p.name)
            p = New Double() {pn(0), pn(1), pn(2)}
            RowIndex = bi
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The names of the points in the list, 0-based as Points; Count receives how many.</summary>
    Public Sub fillPointsName(ByVal Points As Object, ByRef Names() As String, ByRef Count As Integer)
        Count = 0
        ReDim Names(0)
        If Points Is Nothing Then Exit Sub
        ReDim Names(Points.Count)
        For i As Integer = 0 To Points.Count - 1
            Names(i) = CStr(Points.Item(i).name)
        Next
        Count = Points.Count
    End Sub

    ''' <summary>Asks the CAD for the insertion point of a table. False when cancelled.</summary>
    Public Function a14tablepick(ByRef X As Object, ByRef Y As Object) As Boolean
        Dim px, py As Double
        If Not GetPoint("Table insertion point:", px, py) Then Return False
        X = px : Y = py
        Return True
    End Function

    ''' <summary>
    ''' Draws the current segment of a polyline being picked, as a line in the CAD drawing.
    ''' </summary>
    Public Sub CurrentPolyline(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Try
            If MODULE11.acadapp Is Nothing Then Exit Sub
            Dim a(2), b(2) As Double
            a(0) = x1 : a(1) = y1 : b(0) = x2 : b(1) = y2
            MODULE11.acadapp.ActiveDocument.ModelSpace.AddLine(a, b)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter on a breakline grid: the entry typed in the current row (a name, a range "10-25", a
    ''' name with "*" or "C:code", looked up in Mlist) is replaced by the points it names, inserted
    ''' from that row on into the grid and the arrays, each drawn from the point before it. An entry
    ''' naming no point is cleared on row 1 and removed on any other row. Changed is set for "*"
    ''' and code entries, which the caller commits at once.
    ''' </summary>
    Public Sub a14keydown_press_grid(ByVal Grid As Object, ByRef Coorx() As Double, ByRef Coory() As Double, ByRef CoorH() As Single, ByRef CoorName() As String, ByRef lastx As Double, ByRef lasty As Double, ByVal Mlist As Object, ByRef Changed As Boolean)
        Dim B As String = Trim(Grid.get_TextMatrix(Grid.row, 0)), found As Ebordertype
        If Left(B, 1) = "*" Or Right(B, 1) = "*" Then
            analyzeSTAR(B, found, Mlist) : Changed = True
        ElseIf UCase(Left(B, 2)) = "C:" Then
            analyzeCODE(B, found, Mlist) : Changed = True
        Else
            analyzeFROMTO(B, found, Mlist) : Changed = False
        End If
        CellEmpty = False
        If found.num = 0 Then
            If Grid.row = 1 Then Grid.set_TextMatrix(1, 0, "") Else Grid.RemoveItem(CInt(Grid.row))
            Changed = False
            Exit Sub
        End If
        ' The new points start from the point before the current row; on row 1 there is none.
        Dim pos As Integer = Grid.row
        If pos = 1 Then lastx = -5000.55 : lasty = -5000.55 Else lastx = Coorx(pos - 1) : lasty = Coory(pos - 1)
        For i As Integer = 1 To found.num
            ' The entries from pos on move up by one to free that slot for the new point.
            Dim n As Integer = Grid.Rows - 2
            If Coorx Is Nothing OrElse UBound(Coorx) < n Then ReDim Preserve Coorx(n + 50) : ReDim Preserve Coory(n + 50) : ReDim Preserve CoorH(n + 50) : ReDim Preserve CoorName(n + 50)
            For k As Integer = n - 1 To pos Step -1
                Coorx(k + 1) = Coorx(k) : Coory(k + 1) = Coory(k) : CoorH(k + 1) = CoorH(k) : CoorName(k + 1) = CoorName(k)
            Next
            With found.points(i)
                Grid.AddItem(Trim(.Name), pos)
                Coorx(pos) = .X : Coory(pos) = .Y : CoorH(pos) = .h : CoorName(pos) = Trim(.Name)
                If lastx <> -5000.55 And lasty <> -5000.55 Then CurrentPolyline(lastx, lasty, .X, .Y)
                lastx = .X : lasty = .Y
            End With
            pos += 1
        Next
        ' The inserts have pushed the typed entry down to row pos.
        Grid.RemoveItem(pos)
        Grid.row = Grid.Rows - 2
    End Sub
    ''' <summary>
    ''' True when (X, Y) lies inside the polygon given as x, y, z triplets (the form of a CAD
    ''' polyline's coordinates and of MakeConvexHull's result).
    ''' </summary>
    Public Function SelectPoint(ByVal X As Double, ByVal Y As Double, ByVal Polygon() As Double) As Boolean
        If Polygon Is Nothing Then Return False
        Dim n As Integer = (UBound(Polygon) + 1) \ 3
        Dim inside As Boolean = False
        Dim j As Integer = n - 1
        For i As Integer = 0 To n - 1
            Dim xi As Double = Polygon(i * 3), yi As Double = Polygon(i * 3 + 1)
            Dim xj As Double = Polygon(j * 3), yj As Double = Polygon(j * 3 + 1)
            If (yi > Y) <> (yj > Y) AndAlso X < (xj - xi) * (Y - yi) / (yj - yi) + xi Then inside = Not inside
            j = i
        Next
        Return inside
    End Function

    ''' <summary>
    ''' Gives the CAD window the focus after Delay milliseconds, so that the user can answer its
    ''' prompt at once (the panels call it before a CAD command).
    ''' </summary>
    Public Sub RestoreACADWindow(Optional ByVal Delay As Integer = 0)
        Try
            If Delay > 0 Then System.Threading.Thread.Sleep(Delay)
            Dim ctl As Control = ew.CtlAutoCAD1
            If ctl Is Nothing OrElse Not ctl.IsHandleCreated Then Exit Sub
            If ctl.InvokeRequired Then
                ctl.BeginInvoke(New MethodInvoker(Sub() ctl.Focus()))
            Else
                ctl.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Regenerates the CAD drawing after its layers were rewritten; Message, when given, goes to
    ''' the status line.
    ''' </summary>
    Public Sub ACADrefresh(Optional ByVal Message As String = "")
        Try
            If MODULE11.acadapp IsNot Nothing Then MODULE11.acadapp.ActiveDocument.Regen(GlobalConst.acAllViewports)
        Catch ex As Exception
            Logger.LogError("ACADrefresh: " & ex.Message)
        End Try
        If Message <> "" Then somefunc.printstatus(Message, -1)
    End Sub
End Module

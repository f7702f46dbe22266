' Keeps the form's coordinate list view and the points list (currentPointsList, maintained through
' MyTopo) in step as rows are added, edited, selected, removed, clipped and undone. Loading a
' coordinate file fills the points list, and the view is then built from it either as ordinary
' rows or, in read-only mode, as a virtual list whose rows come from
' currentCoorList_RetrieveVirtualItem. Edits write the row into the view first and then push the
' same row into the points list at the same index, so both must keep identical row order. Undo
' records go to random-access files whose counters (tundoc, dundoc) are shared with undofrac,
' which replays them.
Imports Alrevan.MODULE11
Imports Alrevan.GeneralParameters
Imports Alrevan.TopographySurface
Imports Alrevan.TopographyGeometry
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class TopographySurface_frm
    Inherits Form


    ''' <summary>
    ''' In block mode, types one printable character into the chosen column of every selected row at
    ''' once. The caret position is taken from the matching edit box. Each row's text before the
    ''' edit is saved as an undo record, so undofrac can later restore it.
    ''' </summary>
    Private Sub CoordealKeyPress(ByVal KeyAscii As Short, ByVal coordealType As CooldealType)
        Dim undofile As String
        Dim undocount As Integer

        ' Picks the undo file and its record counter for the active surface, and sets the cil flag
        ' for that surface's point-names layer.
        If currentSurface = GlobalEnums.SurfacesType.Topography Then

            cil(LayersName.Item("Topopointsnames")) = True
            undofile = AppPath & "\tundo"
            undocount = tundoc
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then

            cil(LayersName.Item("Designpointsnames")) = True
            undofile = AppPath & "\dundo"
            undocount = dundoc
        End If

        Select Case KeyAscii

            ' Only these key codes are handled: 32 to 126 and 160 to 250. Any other key leaves the
            ' rows unchanged.
            Case 32 To 126, 160 To 250

                If Block_mode.CheckState = CheckState.Checked Then
                    Dim hugefile As Boolean
                    Dim u As GlobalStructures.UndoField
                    ' Lists with more than 10,000 rows skip all undo writes, both the bracketing
                    ' AddRowToUndo calls and the per-row records. The edit itself still goes
                    ' through.
                    If currentCoorList.Items.Count > 10000 Then
                        hugefile = True
                    End If

                    ' Called with 3 before the per-row records and with 4 after them, so the rows
                    ' written in between are bracketed by these two calls.
                    If Not hugefile Then AddRowToUndo(3, 0, "", currentSurface)
                    FileClose(10)
                    ' The record length comes from the UndoField structure, so each FilePut below
                    ' writes one whole UndoField at the record number given.
                    FileOpen(10, undofile, OpenMode.Random, , , Len(u))
                    Dim sc As String
                    Dim irow As Integer
                    sc = Chr(KeyAscii)

                    For irow = 0 To currentCoorList.Items.Count - 1
                        If currentCoorList.Items(irow).Selected Then
                            Dim strng As String
                            ' Captures the row's text before it is changed, so the undo record
                            ' holds the old value.
                            MakeCoorlistLine(currentCoorList.Items(irow), strng)
                            ' Maps each column to its cell: Name is the item text, and X, Y, Z,
                            ' Code and Angle are SubItems 1 to 5.
                            Select Case coordealType

                                Case CooldealType.Name

                                    currentCoorList.Items(irow).Text = MakeInsertString(currentCoorList.Items(irow).Text, sc, CoordealName.SelectionStart, CoordealName.SelectionLength)
                                Case CooldealType.X

                                    currentCoorList.Items(irow).SubItems(1).Text = MakeInsertString(currentCoorList.Items(irow).SubItems(1).Text, sc, CoordealX.SelectionStart, CoordealX.SelectionLength)
                                Case CooldealType.Y

                                    currentCoorList.Items(irow).SubItems(2).Text = MakeInsertString(currentCoorList.Items(irow).SubItems(2).Text, sc, CoordealY.SelectionStart, CoordealY.SelectionLength)
                                Case CooldealType.Z

                                    currentCoorList.Items(irow).SubItems(3).Text = MakeInsertString(currentCoorList.Items(irow).SubItems(3).Text, sc, CoordealZ.SelectionStart, CoordealZ.SelectionLength)
                                Case CooldealType.Code

                                    currentCoorList.Items(irow).SubItems(4).Text = MakeInsertString(currentCoorList.Items(irow).SubItems(4).Text, sc, CoordealCode.SelectionStart, CoordealCode.SelectionLength)
                                Case CooldealType.Angle

                                    currentCoorList.Items(irow).SubItems(5).Text = MakeInsertString(currentCoorList.Items(irow).SubItems(5).Text, sc, CoordealAngle.SelectionStart, CoordealAngle.SelectionLength)
                            End Select
                            If Not hugefile Then
                                ' Action 0 is the kind that undofrac replays by rewriting row
                                ' linen from strng.
                                u.Action = 0
                                u.linen = irow
                                u.strng = strng
                                ' The counter is raised before FilePut, so records are numbered
                                ' from 1 and undocount always equals the last record written.
                                undocount += 1
                                FilePut(10, u, undocount)
                            End If
                            MyTopo.UpdateRowToTDlist(currentCoorList.Items(irow), currentPointsList, irow)
                        End If
                    Next

                    FileClose(10)

                    ' Stores the advanced counter back into the surface's shared counter, so the
                    ' next undo write appends after these records.
                    If currentSurface = GlobalEnums.SurfacesType.Topography Then
                        tundoc = undocount
                    ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                        dundoc = undocount
                    End If

                    If Not hugefile Then AddRowToUndo(4, 0, "", currentSurface)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Adds the item to the view and the same item to the points list, so both grow by one row at
    ''' the same index.
    ''' </summary>
    Public Sub AddRowToList(ByVal value As ListViewItem)

        currentCoorList.Items.Add(value)
        MyTopo.AddRowToTDlist(value, currentPointsList)

    End Sub

    ''' <summary>
    ''' Adds a row that has only a name, selects it while keeping other selections, and records an
    ''' action-2 undo entry. Any exception is swallowed, so a failure is silent.
    ''' </summary>
    Public Sub AddRowToList(ByVal text As String)

        Try

            Dim NewPoint As New ListViewItem(text)
            AddRowToList(NewPoint)

            SelectedRowByIndex(currentCoorList.Items.Count - 1, True)
            Dim strng As String
            MakeCoorlistLine(currentCoorList.Items(currentCoorList.Items.Count - 1), strng)
            ' Items.Count here is the count after the add, which is one more than the new row's
            ' index.
            AddRowToUndo(2, currentCoorList.Items.Count, strng, currentSurface)


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a row in the column order name, X, Y, Z, code. A Z of -999 gives an empty height cell
    ''' instead of a number.
    ''' </summary>
    Public Sub AddRowToList(ByVal Pname As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Single, Optional ByVal code As String = "")

        Try

            Dim NewPoint As New ListViewItem(Pname)
            NewPoint.SubItems.Add(makeC(X))
            NewPoint.SubItems.Add(makeC(Y))
            If Z = -999 Then
                NewPoint.SubItems.Add("")
            Else
                NewPoint.SubItems.Add(makeC(Z))
            End If
            NewPoint.SubItems.Add(code)
            AddRowToList(NewPoint)

            SelectedRowByIndex(currentCoorList.Items.Count - 1, True)
            Dim strng As String
            MakeCoorlistLine(currentCoorList.Items(currentCoorList.Items.Count - 1), strng)
            AddRowToUndo(2, currentCoorList.Items.Count, strng, currentSurface)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds many rows to the view only. Unlike AddRowToList, it does not touch the points list, so
    ''' callers must keep that list in step themselves.
    ''' </summary>
    Public Sub AddRangeRows(ByVal itemsList As List(Of ListViewItem))

        ' BeginUpdate and EndUpdate stop the list from redrawing once per item during the bulk
        ' add.
        currentCoorList.BeginUpdate()
        currentCoorList.Items.AddRange(itemsList.ToArray)
        currentCoorList.EndUpdate()

        SetCountRowsRange()

    End Sub

    ''' <summary>
    ''' Fills the topography or design list directly, whichever surface is passed. Any other surface
    ''' value adds nothing.
    ''' </summary>
    Friend Sub AddRangeRowsBySurface(ByVal itemsList As List(Of ListViewItem), surfaceType As GlobalEnums.SurfacesType)

        Select Case surfaceType
            Case GlobalEnums.SurfacesType.Topography
                CoorListTopo.BeginUpdate()
                CoorListTopo.Items.AddRange(itemsList.ToArray)
                CoorListTopo.EndUpdate()
            Case GlobalEnums.SurfacesType.Design
                CoorListDesign.BeginUpdate()
                CoorListDesign.Items.AddRange(itemsList.ToArray)
                CoorListDesign.EndUpdate()
        End Select

        ' The count label always reads currentCoorList, so it shows the active surface's list even
        ' when the other list was filled.
        SetCountRowsRange()
    End Sub

    Public Sub SetCountRowsRange()

        ' Shows the row range as " 1:N". For example, 250 rows give " 1:250".
        lblLinesItems.Text = " " + "1:" & Trim$(currentCoorList.Items.Count)

    End Sub

    ''' <summary>
    ''' Loads a coordinate file into the points list and rebuilds the view from it. With no path
    ''' given, it uses the project name plus ".tco" for topography or ".dco" for design.
    ''' </summary>
    Friend Sub AddCoorLinesToListView(Optional ByVal coorFilePath As String = "")

        Try

            If coorFilePath = "" Then

                If currentSurface = GlobalEnums.SurfacesType.Topography Then
                    coorFilePath = project + ".tco"

                ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then

                    coorFilePath = project + ".dco"

                End If

            End If

            ' Replaces currentPointsList entirely. CheckPointsDispalyMode then rebuilds the view
            ' from it, so any old view rows are discarded.
            currentPointsList = LoadPointsFromFileToList(coorFilePath, currentSurface)
            CheckPointsDispalyMode()

            SetCountRowsRange()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Decides between an editable list and a read-only virtual list from the point count, then
    ''' fills the view to match. Parameters are read first because the prompt text and the later
    ''' write both depend on them.
    ''' </summary>
    Private Sub CheckPointsDispalyMode()

        Dim Value As List(Of ListViewItem) = New List(Of ListViewItem)()
        isReadOnlyMode = False
        Dim pointsCount = currentPointsList.Count
        Try

            Dim params As Parameters
            Dim mes As String

            generalParam.readparameters(params)

            ' Between 100,000 and 500,000 points (both limits exclusive), the user is asked.
            ' Read-only is chosen only if the message form sets gMessageFormReadOnlyMode. A count
            ' of exactly 100,000 or exactly 500,000 gets no prompt and stays editable.
            If currentPointsList.Count > 100000 And currentPointsList.Count < 500000 Then

                If params.Topo_Blocks_Mode = False Then
                    mes = "Your file contain more than 100,000 points." + vbLf +
                             "The points will be displayed on your drawing in 'Standard mode'." + vbLf +
                         "We strongly recommend switching your method of work to 'Read only' to benefit faster performances." + vbLf + "Pay attention: In 'Read-only' mode you won't be able by no means to edit your points."
                Else
                    mes = "Your file contain more than 100,000 points." + vbLf +
                         "We strongly recommend switching your method of work to 'Read only' to benefit faster performances." + vbLf + "Pay attention: In 'Read-only' mode you won't be able by no means to edit your points."
                End If
                ' The flag value tells the shared MessageForm which dialog to show: 46 here, and
                ' 47 for the forced case below.
                gMessageFormFlag = 46

                message = New MessageForm(mes)
                message.ShowDialog()

                If gMessageFormReadOnlyMode Then
                    isReadOnlyMode = True
                End If

            ElseIf currentPointsList.Count > 500000 Then

                mes = "Your file contain more than 100,000 points." + vbLf + "In order to enjoy fast performance, the data will be displayed in 'Read only' mode." + vbLf + "Please note: you will Not be able to make any editing changes in the coordinates window."
                gMessageFormFlag = 47
                message = New MessageForm(mes)
                message.ShowDialog()
                isReadOnlyMode = True
            End If

            ' isReadOnlyMode can only be set when the count is over 100,000. So this branch builds
            ' ordinary rows unless read-only was chosen or forced.
            If pointsCount < 100000 Or Not isReadOnlyMode Then


                For i = 0 To pointsCount - 1
                    Dim newPoint As ListViewItem
                    ' Converts each point into a list row. The result is added in bulk below, so
                    ' the view is redrawn only once.
                    MyTopo.FromTDPlisttoCoorlist(currentPointsList.Item(i), newPoint)
                    Value.Add(newPoint)
                Next

                currentCoorList.Items.Clear()
                currentCoorList.BeginUpdate()
                currentCoorList.Items.AddRange(Value.ToArray)
                currentCoorList.EndUpdate()

                ' An empty file still leaves one blank row, added to both the view and the points
                ' list, so there is always a row to type into.
                If currentCoorList.Items.Count = 0 Then
                    currentCoorList.Items.Add("")
                    MyTopo.AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
                End If
            Else
                ' Virtual mode keeps no items. The view asks for each visible row through
                ' currentCoorList_RetrieveVirtualItem, using the VirtualListSize rows set here.
                currentCoorList.Items.Clear()
                currentCoorList.VirtualMode = True
                currentCoorList.VirtualListSize = currentPointsList.Count
                ' Turns block mode off and zeroes tce, tpn and tpe. It then saves these settings,
                ' so the change lasts beyond this load.
                params.Topo_Blocks_Mode = False
                params.tce = 0
                params.tpn = 0
                params.tpe = 0
                generalParam.writeparameters(params)

            End If
            ' Read-only mode disables the editing tools. Editable mode enables them again.
            ToolBarIconsEnabled(Not isReadOnlyMode)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns the editing toolbar buttons, the mode box and the block-mode box on or off together.
    ''' The buttons are looked up by key, so each key must exist on ToolbarTopo.
    ''' </summary>
    Private Sub ToolBarIconsEnabled(ByVal isBoolean As Boolean)

        ToolbarTopo.Items("Insert").Enabled = isBoolean
        ToolbarTopo.Items("Erasee").Enabled = isBoolean
        ToolbarTopo.Items("Markall").Enabled = isBoolean
        ToolbarTopo.Items("Copy").Enabled = isBoolean
        ToolbarTopo.Items("Paste").Enabled = isBoolean
        ToolbarTopo.Items("Status").Enabled = isBoolean
        ToolbarTopo.Items("Freeze").Enabled = isBoolean
        ToolbarTopo.Items("Autonumbers").Enabled = isBoolean
        ToolbarTopo.Items("Sort").Enabled = isBoolean
        ToolbarTopo.Items("Plush").Enabled = isBoolean
        ToolbarTopo.Items("Exchange").Enabled = isBoolean
        ToolbarTopo.Items("dH").Enabled = isBoolean
        ToolbarTopo.Items("FilterNames").Enabled = isBoolean
        ToolbarTopo.Items("Update").Enabled = isBoolean
        ToolbarTopo.Items("Undo").Enabled = isBoolean
        ToolbarTopo.Items("Find").Enabled = isBoolean
        ToolbarTopo.Items("Report").Enabled = isBoolean
        ToolbarTopo.Items("Locatetable").Enabled = isBoolean
        ToolbarTopo.Items("NewSystem").Enabled = isBoolean
        ModeBox.Enabled = isBoolean
        Block_mode.Enabled = isBoolean

    End Sub


    ''' <summary>
    ''' Replaces the row at index with a newly built row and writes it into the points list at the
    ''' same index. A Z of -999 gives an empty height cell.
    ''' </summary>
    Public Sub UpdatePointsListAndCoorList(ByVal index As Integer, ByVal Pname As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Single, ByVal code As String)
        Try

            Dim newRow As New ListViewItem(Pname)
            newRow.SubItems.Add(makeC(X))
            newRow.SubItems.Add(makeC(Y))
            If Z = -999 Then
                newRow.SubItems.Add("")
            Else
                newRow.SubItems.Add(makeC(Z))
            End If
            newRow.SubItems.Add(code)
            currentCoorList.Items(index) = newRow
            MyTopo.UpdateRowToTDlist(newRow, currentPointsList, index)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the height into the last row, not the selected one. On an empty list the index is -1,
    ''' the exception is swallowed, and nothing changes.
    ''' </summary>
    Public Sub UpdateHeightInRowAndCoorList(ByVal value As Single)

        Try
            Dim selIndex = currentCoorList.Items.Count - 1
            currentCoorList.Items(selIndex).SubItems(3).Text = (value).ToString
            MyTopo.UpdateRowToTDlist(currentCoorList.Items(selIndex), currentPointsList, selIndex)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes the height into the given row's Z cell (SubItem 3) and copies the whole row into the
    ''' points list.
    ''' </summary>
    Public Sub UpdateHeightInRowAndCoorList(ByVal index As Integer, ByVal value As Single)

        Try

            currentCoorList.Items(index).SubItems(3).Text = (value).ToString
            MyTopo.UpdateRowToTDlist(currentCoorList.Items(index), currentPointsList, index)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Selects and focuses a row and scrolls it into view. Unless isMultiSelection is set, other
    ''' selections are cleared first. The edit boxes are then filled from the row, and a bad index
    ''' is silently ignored.
    ''' </summary>
    Public Sub SelectedRowByIndex(ByVal rowIndex As Integer, ByVal isMultiSelection As Boolean)

        Try

            If Not isMultiSelection Then currentCoorList.SelectedItems.Clear()
            currentCoorList.Items(rowIndex).Selected = True
            currentCoorList.Items(rowIndex).Focused = True
            currentCoorList.EnsureVisible(rowIndex)
            MakeCoorDealFromListItem(currentCoorList.Items(rowIndex))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hides the list while selecting every row, so it does not redraw after each item. It shows
    ''' the list again afterwards.
    ''' </summary>
    Public Sub SelectAllRows()

        Cursor.Current = Cursors.WaitCursor
        currentCoorList.Visible = False
        For irw As Integer = 0 To currentCoorList.Items.Count - 1

            currentCoorList.Items(irw).Selected = True

        Next
        currentCoorList.Visible = True
        Cursor.Current = Cursors.Default

    End Sub

    Public Sub ClearSelectedItems()
        currentCoorList.SelectedItems.Clear()
    End Sub

    Public Sub ClearSelectedItemByIndex(ByVal index As Integer)
        currentCoorList.Items(index).Selected = False
    End Sub

    ''' <summary>
    ''' Moves the selection to selectedIndex and records an action-2 undo entry for that row's
    ''' current text. It also flags the current surface's point-names layer.
    ''' </summary>
    Public Sub UpdateMoveActionItems(ByVal selectedIndex As Short)

        Try

            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                cil(LayersName.Item("Topopointsnames")) = True
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                cil(LayersName.Item("Designpointsnames")) = True
            End If

            ' Deselects the previously focused row, so the single selection made below is the only
            ' one left.
            If Not IsNothing(currentCoorList.FocusedItem) Then currentCoorList.Items(currentCoorList.FocusedItem.Index).Selected = False

            Dim strng As String

            MakeCoorlistLine(currentCoorList.Items(selectedIndex), strng)
            AddRowToUndo(2, currentCoorList.Items.Count, strng, currentSurface)
            SelectedRowByIndex(selectedIndex, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clips points with convex hulls. The points in the list are hulled, and each coordinate line
    ''' in the temp file tmp1 is tested against that hull. Lines inside the hull are copied to the
    ''' project's .tmp2 file, which then replaces tmp1. If the user chooses exclusion instead, list
    ''' rows outside the file points' hull are removed.
    ''' </summary>
    Private Sub ClipIntersectionArea()
        Dim convexHullArray() As LandXml.PointsTD
        Dim convexHullPointsCount As Integer
        Dim index As Integer
        Dim hullPolygon() As Double
        Dim filePolygon() As Double
        Dim filePointsArray() As LandXml.PointsTD
        Dim filePointsCount As Integer
        Dim params As Parameters
        Dim ExcludingQuestion As Boolean
        Dim excludeIntersectionPoints As Boolean

        On Error GoTo ErrClose

        Dim column As Integer
        Dim point As Short
        Dim currentLine As String
        Dim i As Integer
        Dim copyPointsArray() As LandXml.PointsTD
        Dim convexHullCount As Integer

        Dim itemsCount = currentCoorList.Items.Count - 1

        ' Gathers every row for which coor_find leaves findx different from -5000.555. The array
        ' is 1-based, and each point keeps its row index in Code.
        For i = 0 To itemsCount

            coor_find(currentCoorList.Items(i))

            If findx <> -5000.555 Then

                convexHullPointsCount += 1
                ReDim Preserve convexHullArray(convexHullPointsCount)
                convexHullArray(convexHullPointsCount).Code = i
                convexHullArray(convexHullPointsCount).X = findx
                convexHullArray(convexHullPointsCount).Y = findY

            End If

        Next

        ' The copy keeps the points together with their row indexes for the removal pass that runs
        ' after the file is read.
        copyPointsArray = VB6.CopyArray(convexHullArray)
        convexHullCount = convexHullPointsCount

        geom.MakeConvexHull(convexHullArray, convexHullPointsCount, index, hullPolygon)

        ' When MakeConvexHull returns an index of 2 or less, the method ends before either file is
        ' opened.
        If index <= 2 Then Exit Sub

        FileClose(1)
        FileClose(2)

        FileOpen(1, AppPath & "\tmp1", OpenMode.Input)
        ' Output mode starts .tmp2 empty, so it holds only the lines of this run.
        FileOpen(2, project & ".tmp2", OpenMode.Output)

        Do

            currentLine = LineInput(1)
            ' Lines of one character or less are skipped.
            If Len(currentLine) <= 1 Then Continue Do

            ' Split cuts at single spaces. Empty pieces are dropped and the last piece is never
            ' read. For example, "P1 100 200 50 " splits into five pieces; the first four become
            ' data, so point is 4, and the line gives name, X, Y and Z but no code.
            Dim code = Split(currentLine)
            point = 0
            Dim data() As String = Nothing
            If UBound(code) > 0 Then
                For column = 0 To UBound(code) - 1
                    If code(column) = "" Then Continue For
                    ReDim Preserve data(point)
                    data(point) = code(column)
                    point = point + 1
                Next

                If point > 1 Then
                    filePointsCount += 1
                    ReDim Preserve filePointsArray(filePointsCount)
                    filePointsArray(filePointsCount).Name = data(0)
                    filePointsArray(filePointsCount).X = CDbl(data(1))
                    filePointsArray(filePointsCount).Y = CDbl(data(2))

                    If point > 3 Then filePointsArray(filePointsCount).z = CDbl(data(3))
                    If point > 4 Then filePointsArray(filePointsCount).Code = data(4)

                End If


                ' Once exclusion is chosen, no further lines are tested or copied. The loop then
                ' only goes on collecting file points for the second hull.
                If Not excludeIntersectionPoints Then
                    'selecting the points belonging to the convex polygon
                    If Not SelectPoint(filePointsArray(filePointsCount).X, filePointsArray(filePointsCount).Y, hullPolygon) Then
                        ' The user is asked only at the first point outside the hull. The answer,
                        ' read from ClipIntersectionOption, then applies to every later outside
                        ' point.
                        If Not ExcludingQuestion Then
                            gMessageFormFlag = 36
                            My.Forms.MessageForm.ShowDialog()
                            generalParam.readparameters(params)
                            ExcludingQuestion = True
                        End If

                        ' Options 0 and 1 stop the clip and leave tmp1 unchanged. Option 2 drops
                        ' this line and goes on. Any other value switches to exclusion mode.
                        If params.ClipIntersectionOption = 0 Or params.ClipIntersectionOption = 1 Then
                            Exit Sub
                        ElseIf params.ClipIntersectionOption = 2 Then
                            Continue Do
                        Else
                            excludeIntersectionPoints = True
                        End If
                    Else
                        ' Points inside the list's hull are kept by copying their original line
                        ' unchanged.
                        PrintLine(2, currentLine)
                    End If
                End If

            End If

        Loop Until EOF(1) Or currentCoorList.Items.Count = 2147483646

        FileClose(1)
        FileClose(2)

        If excludeIntersectionPoints Then

            ' Exclusion mode uses the reverse test: list points that lie outside the hull of the
            ' file points are selected.
            index = 0
            geom.MakeConvexHull(filePointsArray, filePointsCount, index, filePolygon)
            If index <= 0 Then Exit Sub

            ' disabling points
            For column = 1 To convexHullCount
                If SelectPoint(copyPointsArray(column).X, copyPointsArray(column).Y, filePolygon) = False Then
                    currentCoorList.Items(CInt(copyPointsArray(column).Code)).Selected = True
                End If
            Next

            point = 1
            index = 0
            ' Removes every selected row, including any that were selected before this call. After
            ' a removal the index steps back, so the row that moved into the freed slot is checked
            ' too. Removal is mirrored in MyTopo.Tpontslist.
            Do While Not index > currentCoorList.Items.Count - 1
                If currentCoorList.Items(index).Selected Then
                    currentCoorList.Items.RemoveAt(index)
                    MyTopo.RemoveRowTDlist(index, MyTopo.Tpontslist)
                    index = index - 1
                End If
                index = index + 1
            Loop
        Else
            ' The kept lines replace tmp1, and the .tmp2 file is then deleted.
            FileCopy(project & ".tmp2", AppPath & "\tmp1")
            Kill(project & ".tmp2")
        End If

        Exit Sub
' Any runtime error ends the method silently after clearing it.
ErrClose:
        Err.Clear()

    End Sub


    Private Sub Modebox_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles ModeBox.SelectedIndexChanged
        ' Passes the selected mode index for the current surface to TcoorDcooroptions.
        TcoorDcooroptions(currentSurface, CShort(ModeBox.SelectedIndex))
    End Sub


    ''' <summary>
    ''' Replays one undo record. Action 0 rewrites row linen from its saved text, 1 inserts a row
    ''' built from the text at linen, and 2 removes row linen. Each action mirrors the change in the
    ''' points list and moves the selection to the affected row.
    ''' </summary>
    Sub undofrac(ByVal Action As Short, ByVal linen As Integer, ByVal strng As String)
        On Error GoTo ErrClose
        Select Case Action

            Case 0
                ' Action 0 does nothing when linen is past the last row.
                If Not currentCoorList.Items.Count - 1 < linen Then

                    currentCoorList.Items(linen).Selected = True
                    currentCoorList.EnsureVisible(linen)

                    strng = RTrim(strng)

                    makeListitems(strng, currentCoorList.Items(linen))

                    MakeCoorDealFromListItem(currentCoorList.Items(linen))
                    MyTopo.UpdateRowToTDlist(currentCoorList.Items(linen), currentPointsList, linen)
                    cil(LayersName.Item("Topopointsnames")) = True
                End If
            Case 1
                ' The item starts with six empty strings, so it has the name cell and all five
                ' sub-cells before makeListitems fills them.
                Dim p(5) As String
                Dim NewItem As ListViewItem = New ListViewItem(p)

                makeListitems(RTrim(strng), NewItem)
                currentCoorList.Items.Insert(linen, NewItem)
                MyTopo.InsertRowToTDlist(NewItem, linen, currentPointsList)
                currentCoorList.Items(linen).Selected = True
                currentCoorList.EnsureVisible(linen)

                MakeCoorDealFromListItem(currentCoorList.Items(linen))

                cil(LayersName.Item("Topopointsnames")) = True
            Case 2
                If Not currentCoorList.Items.Count - 1 < linen Then
                    currentCoorList.Items.RemoveAt(linen)
                    MyTopo.RemoveRowTDlist((linen), currentPointsList)
                    ' After a removal at the end, the selection moves to the new last row. If the
                    ' list becomes empty, the index turns -1, the error goes to ErrClose, and the
                    ' method exits.
                    If linen > currentCoorList.Items.Count - 1 Then linen = currentCoorList.Items.Count - 1
                    currentCoorList.Items(linen).Selected = True
                    currentCoorList.EnsureVisible(linen)
                    MakeCoorDealFromListItem(currentCoorList.Items(linen))
                    cil(LayersName.Item("Topopointsnames")) = True
                End If
        End Select
        Exit Sub
ErrClose:
    End Sub


    Private Sub Block_mode_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles Block_mode.CheckStateChanged

        Try

            ' Leaving block mode clears the multi-row selection used for block typing. The clear
            ' is skipped in virtual mode.
            If Block_mode.CheckState = CheckState.Unchecked Then
                If Not currentCoorList.VirtualMode Then currentCoorList.SelectedItems.Clear()

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the field text after a delete or backspace at the edit box's caret or selection,
    ''' with spaces removed. A non-empty selection is cut out whatever the key. An exception gives
    ''' an empty string.
    ''' </summary>
    Private Function MakeEditableString(ByVal text As String, ByVal selectionStart As Short, ByVal selectionLength As Short, ByVal KeyCode As Short) As String

        Try

            If selectionLength > 0 Then
                ' Keeps selectionStart characters on the left and the rest after the selection on
                ' the right. For a 6-character text with start 1 and length 2, this keeps 1 on the
                ' left and 6-1-2 = 3 on the right.
                MakeEditableString = GetLeft(text, selectionStart) & GetRight(text, CShort(text.Length - selectionStart - selectionLength))
            Else
                Select Case KeyCode
                    Case 46 'delete

                        ' Delete at or past the end of the text leaves it unchanged. Otherwise,
                        ' one character after the caret is dropped from the right-hand part.
                        If Len(text) - selectionStart <= 0 Then
                            MakeEditableString = text
                        Else
                            MakeEditableString = GetLeft(text, selectionStart) & GetRight(text, CShort(text.Length - selectionStart - 1 - selectionLength))
                        End If

                    Case 8 'backspace
                        ' Backspace at position 0 leaves the text unchanged. Otherwise, the left
                        ' part is shortened by one character.
                        If selectionStart = 0 Then
                            MakeEditableString = text
                        Else
                            MakeEditableString = GetLeft(text, CShort(selectionStart - 1)) & GetRight(text, CShort(text.Length - selectionStart - selectionLength))
                        End If

                End Select

            End If

            MakeEditableString = MakeEditableString.Replace(" ", "")

        Catch ex As Exception

            MakeEditableString = String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Inserts a character at the caret, replacing any selection. The result is kept only if it is
    ''' 11 characters or fewer; a longer result leaves the text as it was. Spaces are then removed.
    ''' </summary>
    Private Function MakeInsertString(ByVal text As String, ByVal insertChar As String, ByVal selectionStart As Short, ByVal selectionLength As Short) As String

        Try

            If selectionStart = 0 And selectionLength = 0 Then
                MakeInsertString = insertChar & text
            Else
                ' For a 4-character text with start 2, length 1 and a new character, this keeps 2
                ' characters on the left and 4-2-1 = 1 on the right. The result is 4 characters
                ' long.
                MakeInsertString = GetLeft(text, selectionStart) & insertChar & GetRight(text, CShort(text.Length - selectionStart - selectionLength))
            End If

            If MakeInsertString.Length > 11 Then MakeInsertString = text

            MakeInsertString = MakeInsertString.Replace(" ", "")

        Catch ex As Exception

            MakeInsertString = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Supplies each row on demand while the list is in virtual mode. The row is built from the
    ''' point at e.ItemIndex, so the point list's order is the display order.
    ''' </summary>
    Private Sub currentCoorList_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs)

        Try

            If IsNothing(currentPointsList) OrElse currentPointsList.Count = 0 Then Return

            Dim newItem As ListViewItem = New ListViewItem("")

            ' A point with no name gets a blank first cell instead of its name.
            If Not IsNothing(currentPointsList.Item(e.ItemIndex).name) Then
                newItem = New ListViewItem(currentPointsList.Item(e.ItemIndex).name)
            End If

            ' The sub-cells follow the same order as ordinary rows: X, Y, Z, Code and Angle.
            Dim NewLineItem As New ListViewItem.ListViewSubItem(newItem, currentPointsList(e.ItemIndex).x)
            newItem.SubItems.Add(NewLineItem)
            NewLineItem = New ListViewItem.ListViewSubItem(newItem, currentPointsList(e.ItemIndex).y)
            newItem.SubItems.Add(NewLineItem)
            NewLineItem = New ListViewItem.ListViewSubItem(newItem, currentPointsList(e.ItemIndex).z)
            newItem.SubItems.Add(NewLineItem)
            NewLineItem = New ListViewItem.ListViewSubItem(newItem, currentPointsList(e.ItemIndex).Code)
            newItem.SubItems.Add(NewLineItem)
            NewLineItem = New ListViewItem.ListViewSubItem(newItem, currentPointsList(e.ItemIndex).angle)
            newItem.SubItems.Add(NewLineItem)

            e.Item = newItem

        Catch ex As Exception

        End Try
    End Sub

End Class

' Keeps five text boxes (name, X, Y, Z, code) in step with rows of the current coordinate
' ListView, and edits those rows singly or in bulk: locating, freezing, erasing, renaming, height
' shifts and transformation. Rows are read through CoorFindFromList or coor_find, which fill the
' shared fields findx, findy, findh and findn that each loop then reads. Every edit to a ListView
' row is followed by UpdateRowToTDlist, AddRowToTDlist or RemoveRowTDlist, because
' currentCoorList.Items(i) and currentPointsList(i) are read as the same point by index.
' CoorDealNotChange is raised while code writes the text boxes, and several edits flag a
' points-names entry in cil for the current surface and record undo rows. Most methods swallow
' exceptions.
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports log4net
Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the five coordinate boxes, with CoorDealNotChange held True for the duration of the
    ''' clears.
    ''' </summary>
    Sub ClearCoorDeal()
        Try
            CoorDealNotChange = True
            CoordealName.Clear()
            CoordealX.Clear()
            CoordealY.Clear()
            CoordealZ.Clear()
            CoordealCode.Clear()
            CoorDealNotChange = False
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Resets the form's lists and the coordinate boxes when the surface form is unloaded.
    ''' </summary>
    Sub SurfaceFormUnload()
        Try

            ' A ListView in virtual mode has no usable Items collection to clear, so its virtual
            ' size is set to 0 and it is repainted before virtual mode is switched off.
            If CoorListTopo.VirtualMode = True Then
                CoorListTopo.VirtualListSize = 0
                CoorListTopo.Invalidate()
                CoorListTopo.VirtualMode = False
            Else
                CoorListTopo.Items.Clear()
            End If
            CoorListDesign.Items.Clear()
            ' Dpontslist is released to Nothing here, not just cleared; AnalyzeCODEexpand treats
            ' Nothing as an empty design list. Tpontslist below is cleared but kept.
            If Not IsNothing(Dpontslist) Then
                Dpontslist.Clear()
                Dpontslist = Nothing
            End If
            Tpontslist.Clear()
            ClearCoorDeal()
            lblLinesItems.Text = " 1:1"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies a row's text and subitems 1 to 4 into the name, X, Y, Z and code boxes. Each Count
    ''' guard lets a short row fill only the leading boxes, and the rest stay empty from
    ''' ClearCoorDeal; for example, a row with 3 subitems sets name, X and Y only.
    ''' </summary>
    Sub MakeCoorDealFromListItem(ByVal listitem As ListViewItem)
        ClearCoorDeal()
        Try
            CoorDealNotChange = True
            If listitem.SubItems.Count > 0 Then
                CoordealName.Text = listitem.Text
            End If
            If listitem.SubItems.Count > 1 Then
                CoordealX.Text = listitem.SubItems(1).Text
            End If
            If listitem.SubItems.Count > 2 Then
                CoordealY.Text = listitem.SubItems(2).Text
            End If
            If listitem.SubItems.Count > 3 Then
                CoordealZ.Text = listitem.SubItems(3).Text
            End If
            If listitem.SubItems.Count > 4 Then
                CoordealCode.Text = listitem.SubItems(4).Text
            End If
            CoorDealNotChange = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Strips every space from the five boxes, so MakeCoorlistLineFromCoorDeal measures only the
    ''' visible characters when it aligns them. The Contains checks avoid rewriting a box that has
    ''' no spaces.
    ''' </summary>
    Sub RemoveAllSpacesFromCoorDeal()
        Try
            CoorDealNotChange = True
            If CoordealName.Text.Contains(" ") Then
                CoordealName.Text = CoordealName.Text.Replace(" ", "")
            End If
            If CoordealX.Text.Contains(" ") Then
                CoordealX.Text = CoordealX.Text.Replace(" ", "")
            End If
            If CoordealY.Text.Contains(" ") Then
                CoordealY.Text = CoordealY.Text.Replace(" ", "")
            End If
            If CoordealZ.Text.Contains(" ") Then
                CoordealZ.Text = CoordealZ.Text.Replace(" ", "")
            End If
            If CoordealCode.Text.Contains(" ") Then
                CoordealCode.Text = CoordealCode.Text.Replace(" ", "")
            End If
            CoorDealNotChange = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Selects the first point whose stored name equals the trimmed argument. Stored names are not
    ''' trimmed, and when nothing matches the selection stays as it was.
    ''' </summary>
    Sub MakeCoorDealByPointName(ByVal coorName As String)
        Try
            Dim i As Integer
            For i = 0 To currentPointsList.Count - 1
                If currentPointsList(i).name = Trim(coorName) Then
                    SelectedRowByIndex(i, False)
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With selectedMode 0, every point is tested against pnset through SelectPoint: modeBoxSelect
    ''' 2 selects it, 3 toggles its freeze prefix, and 4 selects it and then erases. A userInput of
    ''' "O" in any case acts on points where SelectPoint is True; any other input acts on points
    ''' where it is False. With any other selectedMode, only the first point whose X and Y equal
    ''' pnset(0) and pnset(1) is acted on.
    ''' </summary>
    Sub UpdateLocateFreezeEraseMode(selectedMode As Short, modeBoxSelect As Short, pnset() As Double, userInput As String)
        Try

            Select Case currentSurface
                Case GlobalEnums.SurfacesType.Topography
                    cil(LayersName("Topopointsnames")) = True
                Case GlobalEnums.SurfacesType.Design
                    cil(LayersName("Designpointsnames")) = True
            End Select
            If selectedMode = 0 Then
                Select Case modeBoxSelect
                    Case 2, 3
                        printstatus("", -1)
                        Dim i As Integer
                        Dim foundindex As Integer = -1
                        For i = 0 To currentCoorList.Items.Count - 1
                            ' The Escape key is polled on every row; a negative GetAsyncKeyState
                            ' means the key is down. Exit Sub leaves the rows already changed as
                            ' they are and skips the final focus step.
                            If GetAsyncKeyState(Keys.Escape) < 0 Then
                                printstatus("", 0)
                                Exit Sub
                            End If
                            CoorFindFromList(currentPointsList(i))
                            ' Rows for which CoorFindFromList leaves findx or findy at -5000.555
                            ' are skipped.
                            If findx <> -5000.555 And findy <> -5000.555 Then

                                Select Case UCase(userInput)
                                    Case "O"
                                        If SelectPoint(findx, findy, pnset) Then
                                            Select Case modeBoxSelect
                                                Case 2 'select
                                                    currentCoorList.Items(i).Selected = True
                                                Case 3 'freeze
                                                    ' Freezing toggles the five-character prefix "<Fr.>"
                                                    ' on the name: "P12" becomes "<Fr.>P12", and a
                                                    ' second pass turns it back into "P12". The new name
                                                    ' is then pushed into the points list at the same
                                                    ' index.
                                                    If GetLeft(findn, 5) <> "<Fr.>" Then
                                                        findn = "<Fr.>" & findn
                                                    Else
                                                        findn = GetRight(findn, findn.Length - 5)
                                                    End If
                                                    currentCoorList.Items(i).Text = findn
                                                    UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                                            End Select
                                            ' foundindex keeps the last matching row, so after the
                                            ' loop that row gets focus and fills the boxes.
                                            foundindex = i
                                        End If
                                    Case Else
                                        If Not SelectPoint(findx, findy, pnset) Then
                                            Select Case modeBoxSelect
                                                Case 2 'select
                                                    currentCoorList.Items(i).Selected = True
                                                Case 3 'freeze
                                                    If GetLeft(findn, 5) <> "<Fr.>" Then
                                                        findn = "<Fr.>" & findn
                                                    Else
                                                        findn = GetRight(findn, findn.Length - 5)
                                                    End If
                                                    currentCoorList.Items(i).Text = findn
                                                    UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                                            End Select
                                            foundindex = i
                                        End If
                                End Select
                            End If
                        Next

                        If foundindex > -1 Then

                            currentCoorList.Items(foundindex).Selected = True
                            currentCoorList.Items(foundindex).Focused = True
                            currentCoorList.EnsureVisible(foundindex)

                            MakeCoorDealFromListItem(currentCoorList.Items(foundindex))
                        End If

                    Case 4 ' erase points
                        Dim i As Integer
                        i = 0
                        ew.ProgressBar.Value = 0
                        ew.ProgressBar.Visible = True
                        ew.ProgressBar.ProgressBar.Refresh()
                        ' The erase pass first marks matching rows as selected; the Do While
                        ' re-reads Count on each pass.
                        Do While i <= currentCoorList.Items.Count - 1
                            If GetAsyncKeyState(Keys.Escape) < 0 Then
                                printstatus("", 0)
                                Exit Sub
                            End If
                            CoorFindFromList(currentPointsList(i))
                            If findx <> "-5000.555" And findy <> "-5000.555" Then

                                Select Case UCase(userInput)
                                    Case "O"
                                        If SelectPoint(findx, findy, pnset) Then currentCoorList.Items(i).Selected = True
                                    Case Else
                                        If Not SelectPoint(findx, findy, pnset) Then currentCoorList.Items(i).Selected = True
                                End Select

                            End If
                            i = i + 1
                        Loop
                        EraseCoordinates()
                        ' If EraseCoordinates leaves the list empty, a blank row is added to both
                        ' lists, so the last-item lookups below always have a row to use.
                        If currentCoorList.Items.Count = 0 Then
                            currentCoorList.Items.Add("")
                            AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
                            currentCoorList.Items(0).Selected = False
                        End If
                        currentCoorList.Items(currentCoorList.Items.Count - 1).Selected = True
                        MakeCoorDealFromListItem(currentCoorList.Items(currentCoorList.Items.Count - 1))
                        ' The label shows the focused position over the count. Focus on index 4 of
                        ' 10 rows gives " 5:10", because Str puts a leading space before a
                        ' positive number.
                        lblLinesItems.Text = Str(currentCoorList.FocusedItem.Index + 1) + ":" + Trim(currentCoorList.Items.Count)
                End Select
            Else
                Dim i As Integer
                For i = 0 To currentCoorList.Items.Count - 1
                    CoorFindFromList(currentPointsList(i))
                    ' Both sides are rounded to Single before comparing, so a point counts as a
                    ' match when its coordinates agree with pnset at single precision.
                    If CSng(pnset(0)) = CSng(findx) And CSng(pnset(1)) = CSng(findy) Then
                        currentCoorList.Items(i).Selected = True

                        currentCoorList.Items(i).Focused = True
                        currentCoorList.EnsureVisible(i)

                        MakeCoorDealFromListItem(currentCoorList.Items(i))
                        Select Case modeBoxSelect

                            Case 2
                                ' For selection, the boxes are reloaded from the focused item,
                                ' which was set on this row just above.
                                MakeCoorDealFromListItem(currentCoorList.FocusedItem)

                            Case 3 'freeze point

                                If GetLeft(findn, 5) <> "<Fr.>" Then
                                    findn = "<Fr.>" & findn
                                Else
                                    findn = GetRight(findn, findn.Length - 5)
                                End If
                                currentCoorList.Items(i).Text = findn
                                UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                                currentCoorList.Items(i).Selected = True
                                MakeCoorDealFromListItem(currentCoorList.Items(i))
                            ' The row's full line is captured by MakeCoorlistLine and stored with
                            ' UndoCodes.eraseone and its index before removal, so the undo row
                            ' holds what was erased.
                            Case 4 ' erase 1 point
                                Dim uplines As String
                                MakeCoorlistLine(currentCoorList.Items(i), uplines)
                                AddRowToUndo(UndoCodes.eraseone, i, uplines, currentSurface)
                                RemovePointFromList(i)

                                ' After RemoveAt, index i refers to the row that followed the
                                ' erased one, or to the last row if the erased one was last.
                                MakeCoorDealFromListItem(currentCoorList.Items(Math.Min(i, currentCoorList.Items.Count - 1)))

                        End Select

                        ' Only the first matching point is handled. Stopping also matters after an
                        ' erase, because the indices past i have shifted.
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Removes row indx from both the ListView and the points list, keeping them aligned. An
    ''' emptied list gets one blank row in each, and the index is clamped to the last row before
    ''' selection; for example, removing index 5 of 6 rows leaves 5 rows, and index 4 is selected.
    ''' </summary>
    Sub RemovePointFromList(ByVal indx As Integer)
        Try
            currentCoorList.Items.RemoveAt(indx)
            RemoveRowTDlist(indx, currentPointsList)
            If currentCoorList.Items.Count = 0 Then
                currentCoorList.Items.Add("")
                AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
            End If
            If indx > currentCoorList.Items.Count - 1 Then
                indx = currentCoorList.Items.Count - 1
            End If
            currentCoorList.Items(indx).Selected = True
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Adds a height offset, read through an InputBox and PortVal, to the selected rows (blockState
    ''' 1) or to the first selected row only. A zero offset exits before any undo row is written.
    ''' The changed rows are wrapped in undobegining and undoend, with one changepoint row each; for
    ''' example, findh 102.35 with dH -0.5 is written to subitem 3 as makeC(101.85).
    ''' </summary>
    Sub ChangeHeight(ByVal blockState As Short)
        On Error GoTo er
        Dim params As GeneralParameters.Parameters
        generalParam.readparameters(params)

        Dim str As String = InputBox("Enter dH:", "Add dH to all data/current block", "", -1, -1)
        Dim item As ListViewItem
        Dim i As Integer
        Dim deltaH As Single = PortVal(str)
        Dim coorlistline As String
        If deltaH = 0 Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        AddRowToUndo(UndoCodes.undobegining, 0, "", currentSurface)
        If blockState = 1 Then
            i = 0
            For i = 0 To currentCoorList.Items.Count - 1
                If currentCoorList.Items(i).Selected Then

                    item = currentCoorList.Items(i)
                    coor_find(item)
                    ' Rows whose height coor_find leaves at -5000 are not changed and get no undo
                    ' row.
                    If findh <> -5000 Then
                        findh = findh + deltaH
                        item.SubItems(3).Text = makeC(findh)
                        UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                        MakeCoorlistLine(currentCoorList.Items(i), coorlistline)
                        Select Case currentSurface
                            Case GlobalEnums.SurfacesType.Topography
                                cil(LayersName("Topopointsnames")) = True
                            Case GlobalEnums.SurfacesType.Design
                                cil(LayersName("Designpointsnames")) = True
                        End Select
                        AddRowToUndo(UndoCodes.changepoint, i, coorlistline, currentSurface)
                    End If
                End If
            Next
        Else

            ' Outside block mode, only the first selected index is shifted, and nothing happens
            ' when no row is selected.
            i = If(currentCoorList.SelectedIndices.Count > 0, currentCoorList.SelectedIndices(0), -1)
            If i > -1 Then

                item = currentCoorList.Items(i)
                coor_find(item)
                If findh <> -5000 Then

                    findh = findh + deltaH
                    item.SubItems(3).Text = makeC(findh)
                    UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                    MakeCoorlistLine(currentCoorList.Items(i), coorlistline)
                    Select Case currentSurface
                        Case GlobalEnums.SurfacesType.Topography
                            cil(LayersName("Topopointsnames")) = True
                        Case GlobalEnums.SurfacesType.Design
                            cil(LayersName("Designpointsnames")) = True
                    End Select
                    AddRowToUndo(UndoCodes.changepoint, i, coorlistline, currentSurface)
                End If
            End If
        End If
        AddRowToUndo(UndoCodes.undoend, 0, "", currentSurface)
        Cursor.Current = Cursors.Default
        ' When nothing is selected, SelectedIndices(0) raises an error here, after undoend has
        ' already been written; On Error sends it to er, which just ends the Sub.
        currentCoorList.Items(currentCoorList.SelectedIndices(0)).Selected = True
        Exit Sub
er:
    End Sub

    ''' <summary>
    ''' Builds a fixed-width 173-character line from the boxes: the name from column 3 and the code
    ''' from column 113, both left-aligned, and X, Y and Z right-aligned to end at columns 36, 60
    ''' and 85. For example, X "1234.56" (7 characters) starts at 37 - 7 = 30 and fills columns 30
    ''' to 36.
    ''' </summary>
    Function MakeCoorlistLineFromCoorDeal() As String
        Dim coorlistline As String = String.Empty
        coorlistline = Space(173)
        RemoveAllSpacesFromCoorDeal()
        Try
            Mid(coorlistline, 3, 10) = CoordealName.Text
            ' The Mid statement writes at most 10 characters, so the right alignment holds only
            ' for values of up to 10 characters. A value longer than 36 characters gives a start
            ' below 1, which raises an error, and the function returns String.Empty.
            Mid(coorlistline, 37 - CoordealX.Text.Length, 10) = CoordealX.Text
            Mid(coorlistline, 61 - CoordealY.Text.Length, 10) = CoordealY.Text
            Mid(coorlistline, 86 - CoordealZ.Text.Length, 10) = CoordealZ.Text
            Mid(coorlistline, 113, 10) = CoordealCode.Text
            Return coorlistline
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Runs every point with usable X and Y through Transformation, using the control pairs
    ''' (x3,y3), (x1,y1), (x4,y4) and (x2,y2), and writes xnew and ynew back with the point's height
    ''' and gCOD through UpdatePointsListAndCoorList. DeltaAzStr fills dAz, dDs and dtr for the
    ''' optional report. On Error Resume Next makes any failing statement be skipped rather than end
    ''' the run.
    ''' </summary>
    Sub TransformationCoordinates(pointName As String, x1 As Double, y1 As Double, n3 As String, x3 As Double, y3 As Double, n2 As String, x2 As Double, y2 As Double, n4 As String, x4 As Double, y4 As Double, report As Boolean)
        On Error GoTo err
        Dim xnew, ynew As Double
        Dim i As Integer
        Dim dx1, dy1 As Double
        Dim tempstr As String
        Dim np As Epoint
        Dim pp As Epoint
        Dim n3p As Epoint
        Dim n4p As Epoint

        dx1 = x3 - x1
        dy1 = y3 - y1
        Dim dtr, dAz As String
        Dim dDs As String
        DeltaAzStr(x1, y1, x2, y2, x3, y3, x4, y4, dAz, dDs, dtr)
        Dim test As Boolean

        For i = 0 To currentCoorList.Items.Count - 1

            CoorFindFromList(currentPointsList(i))
            If findx <> -5000.555 And findy <> -5000.555 Then

                test = Transformation(x3, y3, x1, y1, x4, y4, x2, y2, findx, findy, xnew, ynew)

                ' Picks up the heights of the four named control points for the report. Their X
                ' and Y are set afterwards from the arguments, so the report shows the values
                ' passed in, not the transformed ones.
                Select Case findn

                    Case pointName
                        If findh <> -5000 Then
                            np.h = findh
                        End If
                        np.Name = findn
                    Case n2
                        If findh <> -5000 Then
                            pp.h = findh
                        End If
                        pp.Name = findn
                    Case n3
                        If findh <> -5000 Then
                            n3p.h = findh
                        End If
                        n3p.Name = findn
                    Case n4
                        If findh <> -5000 Then
                            n4p.h = findh
                        End If
                        n4p.Name = findn
                End Select

                ' A missing height (-5000) is written back as -999; otherwise makeC(findh) is
                ' parsed back to Single.
                If findh <> -5000 Then
                    tempstr = makeC(findh)
                Else
                    tempstr = "-999"
                End If

                UpdatePointsListAndCoorList(i, findn, xnew, ynew, CSng(tempstr), gCOD)
            End If
        Next

        np.X = CDbl(x1)
        np.Y = CDbl(y1)

        pp.X = CDbl(x2)
        pp.Y = CDbl(y2)

        n3p.X = CDbl(x3)
        n3p.Y = CDbl(y3)

        n4p.X = CDbl(x4)
        n4p.Y = CDbl(y4)

        np.Name = pointName
        pp.Name = n2
        n3p.Name = n3
        n4p.Name = n4

        If report Then
            CoordinatesTransformationReport(np, pp, n3p, n4p, dAz, dDs, dtr)
        End If

        Select Case currentSurface
            Case GlobalEnums.SurfacesType.Topography
                cil(LayersName("Topopointsnames")) = True
            Case GlobalEnums.SurfacesType.Design
                cil(LayersName("Designpointsnames")) = True
        End Select
        Exit Sub
err:
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends to tempcoor.points each point whose code equals strng without its first two
    ''' characters, compared case-insensitively; for example, "##K5" matches a code of "k5".
    ''' Searchmode 0 or 1 searches the current list, and 2 or 3 searches the design list and then
    ''' the topography list. Strings of two characters or fewer add nothing.
    ''' </summary>
    Friend Sub AnalyzeCODEexpand(ByVal strng As String, ByRef tempcoor As Ebordertype, ByVal searchmode As Short)
        On Error GoTo addeditem
        If Len(strng) > 2 Then
            Dim params As GeneralParameters.Parameters
            generalParam.readparameters(params)
            Select Case searchmode
                Case 0, 1
                    ' sst and send are reset to 41 and 50 and saved when sst is zero or send is
                    ' not above sst.
                    If PortVal(CSng(params.sst)) = 0 Or (PortVal(CSng(params.send)) - PortVal(CSng(params.sst))) <= 0 Then
                        params.sst = 41
                        params.send = 50
                        generalParam.writeparameters(params)
                    End If
                    Dim strng2 As String = GetRight(strng, strng.Length - 2)
                    Dim i As Integer
                    Dim cod1 As String
                    For i = 0 To currentCoorList.Items.Count - 1
                        cod1 = currentPointsList(i).code
                        If UCase(strng2) = UCase(cod1) Then
                            CoorFindFromList(currentPointsList(i))
                            If findx <> -5000.555 And findy <> -5000.555 Then
                                ' num is incremented before the write, so the first point added
                                ' goes to index num + 1 of the incoming value.
                                tempcoor.num = tempcoor.num + 1
                                tempcoor.points(tempcoor.num).X = findx
                                With tempcoor.points(tempcoor.num)
                                    .Y = findy
                                    .h = findh
                                    .Name = findn
                                End With
                            End If
                        End If
                    Next
                Case 2, 3
                    ' Modes 2 and 3 search both lists: the design points on the first pass and the
                    ' topography points on the second. The design list is Nothing from
                    ' SurfaceFormUnload until the design points are opened; it counts as empty.
                    For i As Short = 1 To 2
                        ' If(Dpontslist, New List) turns a released design list into an empty one,
                        ' so the first pass adds nothing instead of failing.
                        Dim pointsList As List(Of MyTopo.TDpoints) = If(i = 1, If(Dpontslist, New List(Of MyTopo.TDpoints)), Tpontslist)
                        If PortVal(CSng(params.sst)) = 0 Or (PortVal(CSng(params.send)) - PortVal(CSng(params.sst))) <= 0 Then
                            params.sst = 41
                            params.send = 50
                            generalParam.writeparameters(params)
                        End If
                        Dim strng2 As String = GetRight(strng, strng.Length - 2)
                        Dim j As Integer
                        Dim cod1 As String
                        For j = 0 To pointsList.Count - 1
                            cod1 = pointsList(j).code
                            If UCase(strng2) = UCase(cod1) Then
                                CoorFindFromList(pointsList(j))
                                If findx <> -5000.555 And findy <> -5000.555 Then

                                    tempcoor.num = tempcoor.num + 1
                                    tempcoor.points(tempcoor.num).X = findx
                                    With tempcoor.points(tempcoor.num)
                                        .Y = findy
                                        .h = findh
                                        .Name = findn
                                    End With
                                End If
                            End If
                        Next
                    Next
            End Select
        End If
        Exit Sub
addeditem:
        ' Error 9 (index past the array's end) or error 91 (array is Nothing) grows the array by
        ' ReDim Preserve to num + 30, and Resume retries the failing statement. Any other error
        ' ends the Sub silently, leaving the points already added.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(tempcoor.num + 30)
                Resume
        End Select
    End Sub

    ''' <summary>
    ''' Renumbers point names consecutively from startCounter, after an OK/Cancel confirmation whose
    ''' text depends on block mode. Rows with an empty name or a name starting with "/" keep it and
    ''' do not use a number. For example, rows "A", "/x", "", "B" starting at 100 become "100",
    ''' "/x", "", "101", and row 3 is selected at the end.
    ''' </summary>
    Public Sub AutoRenamePoints(startCounter As Single, startColumn As Single, endColumn As Single)
        Try
            Dim i As Integer
            Dim strng As String
            Dim params As GeneralParameters.Parameters
            generalParam.readparameters(params)

            If Block_mode.CheckState = CheckState.Checked Then
                If MsgBox(convertstring("Block mode is on,", params.lang) + vbCr + convertstring("Changing only block section", params.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", params.lang)) = MsgBoxResult.Cancel Then

                    Exit Sub
                End If
            Else
                If MsgBox(convertstring("About to make changes the points list!", params.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", params.lang)) = MsgBoxResult.Cancel Then

                    Exit Sub
                End If
            End If
            Dim lastItemI As Integer = -1
            ' In block mode only the selected rows are renumbered, still in list order.
            If Block_mode.CheckState = CheckState.Checked Then

                For i = 0 To currentCoorList.Items.Count - 1
                    If currentCoorList.Items(i).Selected Then
                        If GetLeft(currentCoorList.Items(i).Text, 1) <> "/" And currentCoorList.Items(i).Text <> "" Then
                            strng = startCounter.ToString
                            currentCoorList.Items(i).Text = strng
                            UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                            startCounter = startCounter + 1
                            lastItemI = i
                        End If
                    End If
                Next
            Else
                For i = 0 To currentCoorList.Items.Count - 1

                    If GetLeft(currentCoorList.Items(i).Text, 1) <> "/" And currentCoorList.Items(i).Text <> "" Then
                        strng = startCounter.ToString
                        currentCoorList.Items(i).Text = strng
                        UpdateRowToTDlist(currentCoorList.Items(i), currentPointsList, i)
                        startCounter = startCounter + 1
                        lastItemI = i
                    End If

                Next
            End If
            If lastItemI > -1 Then
                SelectedRowByIndex(lastItemI, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties the ListView and the points list, then sets currentPointsList to Nothing, so code
    ''' that indexes it needs a new list assigned first.
    ''' </summary>
    Sub ClearAllItems()
        Try
            currentCoorList.Items.Clear()
            currentPointsList.Clear()
            currentPointsList = Nothing
        Catch ex As Exception

        End Try
    End Sub

End Class

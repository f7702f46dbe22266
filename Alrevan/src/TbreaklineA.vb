' Drives a breakline editing pane. LoadLines reads numbered breaklines from a project file into
' the shared tbreak array. The form then shows one line at a time in CoorGrid through the working
' copy currbreak, and Command7_Click writes grid edits back into tbreak. Typed grid entries become
' coordinates through analyzeSTAR, analyzeCODE and analyzeFROMTO, and the mode box picks points or
' matches existing lines in the drawing. Heights of the selected lines can be filled from a
' triangulated surface, from nearby points or from neighbouring points on the same line.
' SenderCheck chooses between topography and design point lists, files and layers, and the lines
' are saved through savetbreak when the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class TbreaklineA
	Inherits System.Windows.Forms.Form
	Dim Flag As Boolean
	''' <summary>
	''' Tells Command7_Click that ChArray holds grid rows to resolve again. CoorGrid_LeaveCell sets
	''' it, and so does Command7_Click when the grid has a single data row. Command7_Click and
	''' ModeBoxClose clear it. While it is False, Command7_Click skips straight to the radius and
	''' arc checks.
	''' </summary>
	Dim GridChanges As Boolean
	''' <summary>
	''' One-based list of grid rows whose name cell (column 0) was left after editing.
	''' CoorGrid_LeaveCell appends to it at index fixer, and Command7_Click reads it. Command7_Click
	''' treats a stored 0 as row 1, which matters because its final ReDim ChArray(1) leaves element
	''' 1 at 0.
	''' </summary>
	Dim ChArray() As Short
	''' <summary>
	''' Count of rows recorded in ChArray since the last Command7_Click, which resets it to 0. It is
	''' also the next write index minus one.
	''' </summary>
	Dim fixer As Short
	''' <summary>
	''' Finds a substitute height for point PointIndex of breakline LineIndex from its neighbours on
	''' the same line, where a height of 0 means none. On success it writes new_h and returns True.
	''' Any runtime error, such as an index past the height array, returns False.
	''' </summary>
	Public Function FindH_Online(ByRef LineIndex As Integer, ByRef PointIndex As Integer, ByRef new_h As Single) As Boolean
		Dim index, tot As Integer
		On Error GoTo NOFOUND
		index = PointIndex
		tot = tbreak(LineIndex).numberofcoor
		FindH_Online = False
		' An end point has one neighbour to try: point 2 for the first point, and point tot - 1
		' for the last.
		If index = 1 Or index = tot Then
			'if it is the first or last point only the next will be examined
			If index = 1 Then
				If tbreak(LineIndex).CoorH(index + 1) <> 0 Then
					FindH_Online = True
					new_h = tbreak(LineIndex).CoorH(index + 1)
					Exit Function
				End If
			Else
				If tbreak(LineIndex).CoorH(tot - 1) <> 0 Then
					FindH_Online = True
					new_h = tbreak(LineIndex).CoorH(tot - 1)
					Exit Function
				End If
			End If
		ElseIf tbreak(LineIndex).CoorH(index - 1) <> 0 And tbreak(LineIndex).CoorH(index + 1) <> 0 Then
			'in case the previous and the next points have heights
			new_h = FindInterpolated_h(index, LineIndex)
			' FindInterpolated_h returns 0 on failure, so a 0 result counts as no height even when
			' both neighbours had one.
			If new_h <> 0 Then FindH_Online = True : Exit Function
		Else
			' Only one neighbour has a height, so its height is copied unchanged. No slope is
			' applied.
			If tbreak(LineIndex).CoorH(index - 1) <> 0 Then
				'if only the previous point has height
				new_h = tbreak(LineIndex).CoorH(index - 1)
				FindH_Online = True : Exit Function
			ElseIf tbreak(LineIndex).CoorH(index + 1) <> 0 Then
				'if only the next point has height
				new_h = tbreak(LineIndex).CoorH(index + 1)
				FindH_Online = True : Exit Function
			End If
		End If
		Exit Function

' Reached only through On Error, for example when a neighbour index is outside the height array.
NOFOUND:
		FindH_Online = False
	End Function
	''' <summary>
	''' Probes the eight grid neighbours of (X, Y), spaced di and dj away, through Heights_finder.
	''' It returns the first height found. Ground 0 takes the initial (topography) height and Ground
	''' 1 takes the second (design) height. Both slots start at -5000, which here means nothing
	''' found. Any other Ground value, or no hit at all, returns False.
	''' </summary>
	Public Function FindH_Around(ByRef X As Double, ByRef Y As Double, ByRef newh As Single, ByRef Ground As Short) As Boolean
        Dim XXX(8) As Double
        Dim YYY(8) As Double
        Dim tempH_ As Single
        Dim tempHF_ As Single
        Dim index As Short

        On Error GoTo NOFOUND

        FindH_Around = False

        ' The probes run clockwise from the upper-left corner. For X=100, Y=200 and di=dj=5, the
        ' order is (95,205), (100,205), (105,205), (105,200), (105,195), (100,195), (95,195),
        ' (95,200).
        XXX(1) = X - di
		YYY(1) = Y + dj
		XXX(2) = X
		YYY(2) = Y + dj
		XXX(3) = X + di
		YYY(3) = Y + dj
		XXX(4) = X + di
		YYY(4) = Y
		XXX(5) = X + di
		YYY(5) = Y - dj
		XXX(6) = X
		YYY(6) = Y - dj
		XXX(7) = X - di
		YYY(7) = Y - dj
		XXX(8) = X - di
		YYY(8) = Y


        ' Both slots are reset before every probe, so a value left from an earlier neighbour
        ' cannot be taken as a hit.
        For index = 1 To 8
            tempH_ = -5000
            tempHF_ = -5000
            Heights_finder(XXX(index), YYY(index), tempH_, tempHF_, 4)
            'if exist searching for initial height
            If Ground = 0 And tempH_ <> -5000 Then
                newh = tempH_
                FindH_Around = True
                Exit Function
                'otherwise
            ElseIf Ground = 1 And tempHF_ <> -5000 Then
                newh = tempHF_
                FindH_Around = True
                Exit Function
            End If
        Next index

        Exit Function
NOFOUND:
        FindH_Around = False
    End Function

    '____________________________________________________________________
    '____________________________________________________________________
	Public Function FindInterpolated_h(ByRef PointIndex As Integer, ByRef LineIndex As Integer) As Single
		'here we find the distance from the previous and the next point and
		'the height from the previous and the next point. Then with interpolation
		'we get the interpolated height
		On Error GoTo NOFOUND
		Dim X_p, Y_p As Double
		Dim H_p As Single
		Dim X_n, Y_n As Double
		Dim H_n As Single
		Dim X_n_p, Y_n_p, H_diff As Single
		Dim dist_initial, dist_new As Single
		Dim X_selected, Y_selected As Double
		Dim new_h As Single
		X_p = tbreak(LineIndex).Coorx(PointIndex - 1)
		Y_p = tbreak(LineIndex).Coory(PointIndex - 1)
		H_p = tbreak(LineIndex).CoorH(PointIndex - 1)

		X_n = tbreak(LineIndex).Coorx(PointIndex + 1)
		Y_n = tbreak(LineIndex).Coory(PointIndex + 1)
		H_n = tbreak(LineIndex).CoorH(PointIndex + 1)

		X_selected = tbreak(LineIndex).Coorx(PointIndex)
		Y_selected = tbreak(LineIndex).Coory(PointIndex)

		' Interpolates linearly along the straight chord from the previous point to the next
		' point. The selected point's distance is measured from whichever end is lower. Example:
		' previous height 10, next height 20, chord 100, selected point 30 from the previous point
		' gives 30*10/100+10 = 13. With the heights swapped, it is 70 from the lower next point,
		' giving 70*10/100+10 = 17.
		dist_initial = dist(X_p, Y_p, X_n, Y_n)
		H_diff = Math.Abs(H_n - H_p)

		' With equal heights H_diff is 0, so the else branch returns H_n unchanged.
		If H_p < H_n Then
			dist_new = dist(X_p, Y_p, X_selected, Y_selected)
			new_h = (dist_new * H_diff) / dist_initial + H_p
		Else
			dist_new = dist(X_n, Y_n, X_selected, Y_selected)
			new_h = (dist_new * H_diff) / dist_initial + H_n
		End If

		FindInterpolated_h = new_h
		Exit Function
NOFOUND:

		FindInterpolated_h = 0
	End Function
	''' <summary>
	''' Shows breakline Index in CoorGrid and makes it the working line. It clears the grid down to
	''' the header and trailing blank row, lists each point name, and shows a stored radius in
	''' column 1. The arc flag -5000 in Coorrad is shown instead as the "      V" mark in column 2.
	''' Errors end the routine silently.
	''' </summary>
	Public Sub updatebreakline(ByVal Index As Short)
        Dim r As Object
        Dim i As Short
        On Error GoTo err_

        ' Always removing row 1 deletes every data row, leaving the header and the trailing blank
        ' row. Rows - 2 is the number of data rows.
        For r = 1 To CoorGrid.Rows - 2
            CoorGrid.RemoveItem(1)
        Next r

        For i = 1 To tbreak(Index).numberofcoor
            CoorGrid.AddItem("", i + 1)
            CoorGrid.set_TextMatrix(i, 0, tbreak(Index).CoorName(i))
            ' A radius of 0 shows nothing. Any other value except the arc flag is shown as typed
            ' text.
            If tbreak(Index).Coorrad(i) = -5000 Then
                CoorGrid.set_TextMatrix(i, 2, "      V")
            ElseIf tbreak(Index).Coorrad(i) <> 0 Then
                CoorGrid.set_TextMatrix(i, 1, CStr(tbreak(Index).Coorrad(i)))
            End If
        Next i
        modebox.SelectedIndex = 0
        checker(34) = False
        ' currbreak is what the grid edits. It is built with Clone(), and edits reach tbreak only
        ' when Command7_Click stores it back.
        currbreak = tbreak(Index).Clone()

        ' tbreak_lastx/lasty hold the point new entries continue from. -5000.55 in both means
        ' there is no previous point.
        If tbreak(Index).numberofcoor > 0 Then
            tbreak_lastx = tbreak(Index).Coorx(tbreak(Index).numberofcoor)
            tbreak_lasty = tbreak(Index).Coory(tbreak(Index).numberofcoor)
        Else
            tbreak_lastx = -5000.55
            tbreak_lasty = -5000.55
        End If
        Exit Sub
err_:
    End Sub
    ''' <summary>
    ''' Appends an empty breakline at the end of tbreak, selects it alone in lineslist and makes it
    ''' the working line with an empty grid. A new line inherits its style fields from the line
    ''' before it. The very first line gets defaults instead.
    ''' </summary>
    Public Sub newbreakline()

        On Error GoTo err_

        Dim i As Object

        tbreaknum = tbreaknum + 1
        ReDim Preserve tbreak(tbreaknum)

        ' Main, type, width, layer, closed and BreakLine are copied from the line before. The
        ' coordinate arrays are not, so the new line starts with no points.
        If tbreaknum > 1 Then
            tbreak(tbreaknum).Main = tbreak(tbreaknum - 1).Main
            tbreak(tbreaknum).Linetype = tbreak(tbreaknum - 1).Linetype
            tbreak(tbreaknum).Linewidth = tbreak(tbreaknum - 1).Linewidth
            tbreak(tbreaknum).Linelayer = tbreak(tbreaknum - 1).Linelayer
            tbreak(tbreaknum).closed = tbreak(tbreaknum - 1).closed
            tbreak(tbreaknum).BreakLine = tbreak(tbreaknum - 1).BreakLine
        Else

            tbreak(tbreaknum).Main = 0
            tbreak(tbreaknum).Linetype = 1 ' // 0=dashed, 1=solid, 2=dotted
            tbreak(tbreaknum).Linewidth = 0
            tbreak(tbreaknum).Linelayer = 0
            tbreak(tbreaknum).closed = False

            tbreak(tbreaknum).BreakLine = 1
        End If

        ' Entries in lineslist are the one-based line numbers as text, so list index k corresponds
        ' to tbreak(k + 1).
        With lineslist
            .Items.Add(CStr(tbreaknum))
            If .SelectedIndex >= 0 Then .SetSelected(.SelectedIndex, False)
            .SelectedIndex = .Items.Count - 1
            .SetSelected(.SelectedIndex, True)
        End With

        ' Clears the grid directly rather than through updatebreakline, because the new line has
        ' no points to list.
        For i = 1 To CoorGrid.Rows - 2
            CoorGrid.RemoveItem(1)
        Next i

        currbreak = tbreak(tbreaknum).Clone()


        tbreak_lastx = -5000.55
        tbreak_lasty = -5000.55


        Exit Sub
err_:
        ' Errors are passed on to the caller, so a failed append does not leave the caller
        ' believing a line exists.
        Err.Raise(Err.Number)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then fills the heights of the selected lines from the topography
    ''' surface files. Answering No changes nothing.
    ''' </summary>
    Private Sub cmdGetTopo_Click()


        Dim txt As String
        Dim answer As Object
        Dim parameters As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(parameters)

        txt = convertstring("About to make changes in Topography coordinates", parameters.lang)
        txt = txt & vbCrLf & convertstring("do you want to continue?", parameters.lang)

        answer = MsgBox(txt, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, AppVerName)
        If answer = MsgBoxResult.No Then Exit Sub

        SetLinesHeight(0)
    End Sub

    ''' <summary>
    ''' Same as cmdGetTopo_Click, but for the design surface files (Ground = 1).
    ''' </summary>
    Private Sub cmdGetDesign_Click()
        'ground= 0(topography),1(Design)
        Dim txt As String
        Dim answer As Object
        Dim parameters As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(parameters)

        txt = convertstring("About to make changes in Design coordinates", parameters.lang)
        txt = txt & vbCrLf & convertstring("do you want to continue?", parameters.lang)

        answer = MsgBox(txt, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, AppVerName)
        If answer = MsgBoxResult.No Then Exit Sub


        SetLinesHeight(1)
    End Sub
    ''' <summary>
    ''' Fills the height of every point of the lines selected in lineslist. First it queries the
    ''' triangulated surface through Level3. Where that gives -5000, it tries FindH_Around on the
    ''' eight grid neighbours, then FindH_Online along the line itself. A point that also exists in
    ''' the point list is then updated there by name and exact coordinates. Ground picks the surface
    ''' files and the FindH_Around height slot. The point list comes from SenderCheck, not from
    ''' Ground.
    ''' </summary>
    Public Sub SetLinesHeight(ByVal Ground As Short)
        On Error GoTo err_
        Dim label As Object
        Dim i, j, k, l, H_index As Integer
        Dim X, Y As Double
        Dim H As Single
        Dim Tpoint() As GlobalStructures.Coordinate
        Dim NewHheightDis As Single
        Dim DynamicZ, temp As Boolean
        Dim XT() As Double
        Dim YT() As Double
        Dim HT() As Single
        Dim NT(), MT(), NST() As Integer
        Dim Number_of_Triangles, BL_Number_of_Triangles As Integer
        Dim Main_breakline, Main_Dbreakline As Integer
        Dim fileC, fileT As String
        Dim Mlist As List(Of MyTopo.TDpoints)

        'ground= 0(topography),1(Design)
        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                Mlist = MyTopo.Tpontslist
            Case CheckState.Checked
                Mlist = MyTopo.Dpontslist
        End Select

        ' Copies the chosen point list into Tpoint through CoorFindFromList, which hands back each
        ' point in the globals findn, findx, findy and findh. This gives the matching loop below
        ' plain fields to compare.
        Dim NumberOfPoints As Double
        NumberOfPoints = Mlist.Count
        ReDim Tpoint(NumberOfPoints)
        For j = 0 To NumberOfPoints - 1
            With Mlist(j)
                CoorFindFromList(Mlist(j))
                Tpoint(j).Name = findn
                Tpoint(j).X = findx
                Tpoint(j).Y = findy
                Tpoint(j).h = findh
            End With
        Next j
        ' The surface arrays start small and are passed ByRef, so ReadFromFiles can redimension
        ' them to hold the triangulation it loads.
        ReDim XT(2)
        ReDim YT(2)
        ReDim HT(2)
        ReDim NT(1)
        ReDim MT(1)
        ReDim NST(1)
        Dim aa, bb As Integer
        aa = 0
        bb = 0
        ' Ground 0 reads the .cor and .tri files, and any other value reads the .dor and .dri
        ' files.
        If Ground = 0 Then
            fileC = project & ".cor"
            fileT = project & ".tri"
        Else
            fileC = project & ".dor"
            fileT = project & ".dri"
        End If
        ReadFromFiles(XT, YT, HT, NT, MT, NST, fileC, fileT, aa, bb)
        '____________________________________________________________
        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        ' Channel 4 is closed first in case an earlier run left it open. It is then opened as the
        ' project's .g random-access file with 8-byte records and kept open for the whole loop.
        FileClose(4)
        FileOpen(4, project & ".g", OpenMode.Random, , , 8)
        For i = 0 To lineslist.Items.Count - 1
            ew.ProgressBar.Value = i + 1
            ' lineslist index i corresponds to breakline i + 1. Unselected lines are skipped but
            ' still advance the progress bar.
            If lineslist.GetSelected(i) Then
                For j = 1 To tbreak(i + 1).numberofcoor
                    X = tbreak(i + 1).Coorx(j)
                    Y = tbreak(i + 1).Coory(j)
                    ' Coordinates pass through makeC before every lookup. The same converted X and
                    ' Y are compared with the point list and passed to
                    ' UpdatePointsListAndCoorList, so those stored values must be in the same
                    ' form.
                    X = makeC(X)
                    Y = makeC(Y)
                    DynamicZ = False
                    NewHheightDis = 0
                    Dim PH As Single
                    Dim PFH As Single
                    PH = 0
                    PFH = 0
                    'TRYING TO FIND HEIGHTS USING FUNCTION-----------------------------------
                    H = Level3(X, Y, XT, YT, HT, NT, MT, NST, 0)
                    tbreak(i + 1).CoorH(j) = H
                    ' A height of exactly 0 is taken as no height, but only -5000 triggers the
                    ' fallback searches below. A surface result of 0 therefore stays 0.
                    If (H = -5000) Or (H = 0) Then DynamicZ = False Else DynamicZ = True
                    '------------------------------------------------------------
                    If Not DynamicZ Then
                        ' Fallback order: grid neighbours first, then neighbours on the same line.
                        ' Points earlier on this line have already been updated in this pass, so
                        ' FindH_Online sees their new heights.
                        If H = -5000 Then
                            DynamicZ = FindH_Around(X, Y, NewHheightDis, Ground)
                            If Not DynamicZ Then
                                Main_Dbreakline = i + 1
                                ' FindH_Online takes its arguments ByRef, so the line number is
                                ' put in a variable rather than passing the expression i + 1.
                                DynamicZ = FindH_Online(Main_Dbreakline, j, NewHheightDis)
                            End If
                            If DynamicZ Then
                                tbreak(i + 1).CoorH(j) = NewHheightDis
                                H = NewHheightDis
                            End If
                        End If
                    End If

                    ' The point-list match needs name, X and Y to be equal. Only the first match
                    ' is updated, and a point not found there only changes the breakline.
                    H_index = -1
                    For l = 0 To (NumberOfPoints - 1)
                        If Tpoint(l).Name = tbreak(i + 1).CoorName(j) And Tpoint(l).X = X And Tpoint(l).Y = Y Then
                            H_index = l
                            Exit For
                        End If
                    Next l
                    If H_index >= 0 Then
                        If Trim(CStr(label)) <> "-5000.000" Then

                            surfaceFrm.UpdatePointsListAndCoorList(H_index, tbreak(i + 1).CoorName(j), X, Y, H, "")
                        End If
                    End If
                Next j
            End If
            ' Only the line shown in the grid, the first selected entry, is copied to currbreak.
            If i = lineslist.SelectedIndex Then currbreak = tbreak(i + 1).Clone()
        Next i
        ' Marks the breakline layer of the current mode for redrawing through cil.
        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                cil(LayersName("Topobreak")) = True
            Case CheckState.Checked
                cil(LayersName("Designbreak")) = True
        End Select
        ProgressBarFinish()
        FileClose(4)
        Exit Sub
' On any error the progress bar is finished and channel 4 is closed, so the .g file is not left
' open. Lines already processed keep their new heights.
err_:
        ProgressBarFinish()
        FileClose(4)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Deletes every line selected in lineslist after a confirmation dialog. The remaining lines
    ''' are moved down in tbreak in their old order and renumbered 1..n in the list. A neighbouring
    ''' line is then shown in the grid.
    ''' </summary>
    Private Sub Command3_Click()
        On Error GoTo err_

        Dim H_index As Integer
        Dim i As Integer
        Dim Main_breakline, k As Integer


        ' The flag tells MessageForm which prompt to show. When the dialog leaves 7 in it, the
        ' deletion is abandoned.
        GlobalParams.gMessageFormFlag = 5 '//Delete line

        message = New MessageForm
        message.ShowDialog()
        If GlobalParams.gMessageFormFlag = 7 Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' newindex is the one-based number of the lowest selected line, used below to choose which
        ' line to show afterwards.
        Dim newindex
        With lineslist
            newindex = .SelectedIndex + 1
            For i = 1 To .Items.Count
                If Not .GetSelected(i - 1) Then
                    If i = H_index Then
                        H_index = H_index + 1
                    Else
                        H_index = H_index + 1
                        tbreak(H_index) = tbreak(i)
                    End If
                End If
            Next i

            ' The list is rebuilt from scratch because every remaining line may have a new number.
            tbreaknum = H_index
            .Items.Clear()

            If H_index > 0 Then
                For i = 1 To H_index
                    .Items.Add(Trim(Str(i)))
                Next i
            End If
        End With

        If tbreaknum = 0 Then
            ReDim tbreak(tbreaknum)
            newbreakline()
        Else
            ReDim Preserve tbreak(tbreaknum)


            If newindex > tbreaknum Then
                lineslist.SelectedIndex = tbreaknum - 1
            Else
                lineslist.SelectedIndex = newindex - 1
            End If
            lineslist.SetSelected(lineslist.SelectedIndex, True)
            updatebreakline(lineslist.SelectedIndex + 1)
        End If
        Cursor.Current = Cursors.Default


        ' The drawing layer is marked for redrawing so the deleted lines disappear.
        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                cil(LayersName("Topobreak")) = True
            Case CheckState.Checked
                cil(LayersName("Designbreak")) = True
        End Select
        CoorGrid.Focus()

        Exit Sub
err_:
        Err.Raise(Err.Number)

    End Sub
    ''' <summary>
    ''' Clears the point grid and currbreak's coordinate arrays through a14erasepoint_grid, then
    ''' returns focus to the grid.
    ''' </summary>
    Private Sub Command6_Click()
        Dim x As Short
        On Error GoTo err_
        'erase breaklines, Point grid
        a14erasepoint_grid(CoorGrid, currbreak.Coorx, currbreak.Coory, currbreak.CoorH, currbreak.CoorName, _
                           currbreak.Coorrad)

        CoorGrid.Focus()
        Exit Sub

err_:
        ' Error 9 (subscript out of range) grows all five arrays once to the grid row count plus
        ' 50 and retries. Because x is then non-zero, a second error 9 gives up. For error 30015,
        ' the first name cell is blanked.
        Select Case Err.Number
            Case 9
                If x <> 0 Then Exit Sub
                x = CoorGrid.Rows
                ReDim Preserve currbreak.Coorx(x + 50)
                ReDim Preserve currbreak.Coory(x + 50)
                ReDim Preserve currbreak.CoorH(x + 50)
                ReDim Preserve currbreak.CoorName(x + 50)
                ReDim Preserve currbreak.Coorrad(x + 50)
                Resume
            Case 30015

                CoorGrid.set_TextMatrix(1, 0, "")

        End Select
    End Sub
    ''' <summary>
    ''' Checks the grid and writes it back as the current breakline. It removes empty rows and turns
    ''' each edited name entry into coordinates, which can expand one entry into several rows. For a
    ''' closed line it repeats the first point at the end. It then validates radii and arc marks and
    ''' stores currbreak into tbreak(y). Other handlers call it after most grid changes. The error
    ''' handler at label 2 lets the loop over edited rows continue when an index runs past the
    ''' arrays or the grid.
    ''' </summary>
    Private Sub Command7_Click()
        On Error GoTo 2

        Dim x, y, i As Short
        Dim rr, CX, CY, radius As Single
        'Coordinates
        Dim XC, YC As Double
        Dim sideT As String 'type or x.x.x every x type of coor number
        Dim Mlist As List(Of MyTopo.TDpoints)

        Dim B As String 'Beacon
        Dim leng, tempi, tempj As Short
        Dim k As Short
        Dim checker_empty As Boolean
        Dim totalside As Ebordertype 'returns -1 to add one more coordinate to side
        Dim Parameters As GeneralParameters.Parameters
        Dim H As Double 'height
        Dim hf As Double 'height
        Dim Ground As Double 'height
        Dim StarEnter As Boolean
        Dim xi As Boolean
        Dim condition As Short
        condition = 0
        GlobalParams.generalParam.readparameters(Parameters)
        xi = False

        ' Drops the trailing row when the last data row has no name, so the checks below see only
        ' named rows and one blank row.
        If CoorGrid.get_TextMatrix(CoorGrid.Rows - 2, 0) = "" Then
            CoorGrid.RemoveItem(CoorGrid.Rows - 1)
        End If

        ' Any empty row between named rows is removed. If anything was removed, the routine stops
        ' there and does no further processing in this call.
        If CoorGrid.row <= CoorGrid.Rows Then

            For y = CoorGrid.Rows - 2 To 1 Step -1
                If CoorGrid.get_TextMatrix(y, 0) = "" Then
                    CoorGrid.RemoveItem(y)
                    xi = True
                End If
            Next
            CoorGrid.row = CoorGrid.Rows - 1
        End If
        If xi Then Exit Sub


        ' Makes sure the grid ends with exactly one blank entry row.
        If CoorGrid.get_TextMatrix(CoorGrid.Rows - 1, 0) <> "" Then CoorGrid.AddItem("", CoorGrid.Rows)


        ' y is the one-based number of the line to store into. It is fixed here, before any rows
        ' move.
        y = lineslist.SelectedIndex + 1
        tempj = 1
        tempi = 1
        condition = 0
        StarEnter = False
        checker_empty = False

        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                Mlist = MyTopo.Tpontslist
            Case CheckState.Checked
                Mlist = MyTopo.Dpontslist
        End Select

        ' With a single data row, that row is treated as edited, so its name is resolved even
        ' without a recorded cell change.
        If CoorGrid.Rows = 3 Then
            GridChanges = True
            ReDim ChArray(0)
        End If

        With currbreak
            ' The point count is the number of data rows. A grid with no points stores nothing.
            .numberofcoor = CoorGrid.Rows - 2
            If .numberofcoor = 0 Then Exit Sub
            ' Without recorded edits, name resolution is skipped and only the closing, radius and
            ' arc checks at label 3 run.
            If Not (GridChanges) Then GoTo 3
            GridChanges = False
            ' The current row is also added to ChArray, so the row being edited is resolved even
            ' if its cell was not left.
            If CoorGrid.row <= currbreak.numberofcoor Or CoorGrid.Rows - 2 <= currbreak.numberofcoor Then
                ReDim Preserve ChArray(UBound(ChArray) + 1)
                ChArray(UBound(ChArray)) = CoorGrid.row
            End If

            ' Each recorded row is resolved in turn. Rows inserted by an expanding entry shift
            ' later rows, so tempi and the error handler keep the positions in step.
            For i = 1 To UBound(ChArray)
                ' A stored 0 stands for row 1. See the ChArray field.
                If ChArray(i) = 0 Then ChArray(i) = 1
                ' Only rows above the trailing blank row are read. Columns 3 and 4 carry optional
                ' heights that analyzeFROMTO receives.
                If ChArray(i) < CoorGrid.Rows - 1 Then
                    B = Trim(CoorGrid.get_TextMatrix(ChArray(i), 0))
                    If CoorGrid.get_TextMatrix(ChArray(i), 3) <> "" Then H = CoorGrid.get_TextMatrix(ChArray(i), 3)
                    If CoorGrid.get_TextMatrix(ChArray(i), 4) <> "" Then Ground = CoorGrid.get_TextMatrix(ChArray(i), 4)
                End If
                ' An empty recorded row is skipped by taking the next entry. When it is the last
                ' entry, the loop jumps to the final trimming at label 1.
                If B = "" Then
                    If i = UBound(ChArray) Then GoTo 1

                    i = i + 1
                    B = Trim(CoorGrid.get_TextMatrix(ChArray(i), 0))

                End If
                tempi = ChArray(i)
                ' StarEnter means the entry may expand into several points. This test, like the
                ' branch below, accepts either case.
                If InStr(1, B, "-") Or UCase(VB.Left(B, 2)) = "C:" Then StarEnter = True
                ' A leading or trailing "*" selects star matching, a "C:" prefix selects code
                ' matching, and anything else is read as a from-to entry. Each fills totalside
                ' with the points found.
                If VB.Left(B, 1) = "*" Or VB.Right(B, 1) = "*" Then
                    analyzeSTAR(B, totalside, Mlist)
                Else
                    If UCase(VB.Left(B, 2)) = "C:" Then
                        analyzeCODE(B, totalside, Mlist)
                    Else
                        xi = True
                        analyzeFROMTO(B, totalside, Mlist, H, Ground)
                        ' A from-to entry that found nothing on row 1 clears that name cell, so
                        ' the row reads as empty.
                        If totalside.num = 0 Then
                            If CoorGrid.row = 1 Then
                                CoorGrid.set_TextMatrix(1, 0, "")
                                CoorGrid.row = 1
                            End If
                        End If
                        If totalside.num Then
                            If totalside.points(1).X = 0 Then xi = False
                        End If
                        xi = False
                    End If
                End If
                'totalside.points(Y).X = 0 shows no new point found
                'if total side=0 then side not exist and we type new point
                If .Coorx(ChArray(i)) = 0 Then
                    ' totalside gets a one-element points array when nothing was found, so the X =
                    ' 0 test below can read element 1.
                    If totalside.num = 0 Then
                        ReDim totalside.points(1)
                    End If

                    ' X = 0 on the found point means nothing was found. For a new row, the row is
                    ' removed and the count reduced, and i is stepped back so the next entry is
                    ' not skipped.
                    If totalside.points(tempj).X = 0 Then
                        CoorGrid.RemoveItem((tempi))
                        i = i - 1
                        currbreak.numberofcoor = currbreak.numberofcoor - 1

                        If Trim(CoorGrid.get_TextMatrix(ChArray(i + 1), 0)) = "" Then Exit For
                    Else
                        ' A single-point entry replaces the stored point only when its X differs.
                        ' The grid name is left as typed.
                        If Not StarEnter Then
                            If .Coorx(tempi) = totalside.points(tempj).X Then
                            Else
                                .Coorx(tempi) = totalside.points(tempj).X
                                .Coory(tempi) = totalside.points(tempj).Y
                                .CoorH(tempi) = totalside.points(tempj).h
                                .CoorName(tempi) = totalside.points(tempj).Name
                            End If
                            tempj = tempj + 1
                        Else

                            ' An expanding entry replaces its row with all found points. Example:
                            ' entry at row 3 (tempi=3) as the first edit (i=1) finding 4 points
                            ' gives a count of 4+3-1 = 6. Rows 3..6 are inserted, which pushes the
                            ' typed row to 7, and that row is removed.
                            currbreak.numberofcoor = totalside.num + tempi - i
                            For k = tempi To currbreak.numberofcoor
                                With totalside.points(tempj)
                                    CoorGrid.AddItem(Trim(.Name), k)
                                    currbreak.Coorx(k) = .X
                                    currbreak.Coory(k) = .Y
                                    currbreak.CoorH(k) = .h
                                    currbreak.CoorName(k) = .Name

                                End With
                                tempj = tempj + 1
                            Next
                            CoorGrid.RemoveItem(currbreak.numberofcoor + 1)
                            CoorGrid.row = currbreak.numberofcoor

                        End If
                    End If
                Else
                    If totalside.num = 0 Then
                        ReDim Preserve totalside.points(1)
                    End If

                    ' For a row that already had coordinates, an entry that finds nothing keeps
                    ' the old point rather than deleting the row.
                    If totalside.points(tempj).X = 0 Then
                        If Trim(CoorGrid.get_TextMatrix(ChArray(i + 1), 0)) = "" Then Exit For
                    Else
                        If Not StarEnter Then
                            If .Coorx(tempi) = totalside.points(tempj).X Then
                            Else
                                .Coorx(tempi) = totalside.points(tempj).X
                                .Coory(tempi) = totalside.points(tempj).Y
                                .CoorH(tempi) = totalside.points(tempj).h
                                .CoorName(tempi) = totalside.points(tempj).Name
                            End If
                            tempj = tempj + 1
                        Else

                            currbreak.numberofcoor = totalside.num + tempi - i
                            For k = tempi To currbreak.numberofcoor
                                With totalside.points(tempj)
                                    CoorGrid.AddItem(Trim(.Name), k)
                                    currbreak.Coorx(k) = .X
                                    currbreak.Coory(k) = .Y
                                    currbreak.CoorH(k) = .h
                                    currbreak.CoorName(k) = .Name
                                End With
                                tempj = tempj + 1
                            Next
                            CoorGrid.RemoveItem(currbreak.numberofcoor + 1)
                            CoorGrid.row = currbreak.numberofcoor
                        End If
                    End If
                End If
                ' B is cleared so an empty cell in the next recorded row is not mistaken for this
                ' entry.
                B = ""   'reset variable
            Next i
1:          ReDim Preserve currbreak.Coorx(.numberofcoor)
            ' The coordinate arrays are trimmed to the point count, so a line that shrank keeps no
            ' stale points past its end.
            ReDim Preserve currbreak.Coory(.numberofcoor)
            ReDim Preserve currbreak.CoorH(.numberofcoor)
            ReDim Preserve currbreak.CoorName(.numberofcoor)
3:          'for label grid change
        End With

        With currbreak
            ' A closed line with more than two points gets its first point repeated at the end,
            ' unless the last point already lies there. The grid gets a matching row with the
            ' first point's name.
            If .closed Then
                If .numberofcoor > 2 Then
                    If .Coorx(1) <> .Coorx(.numberofcoor) Or .Coory(1) <> .Coory(.numberofcoor) Then
                        .numberofcoor = .numberofcoor + 1
                        ReDim Preserve .Coorx(.numberofcoor)
                        ReDim Preserve .Coory(.numberofcoor)
                        ReDim Preserve .CoorH(.numberofcoor)
                        ReDim Preserve .CoorName(.numberofcoor)
                        .Coorx(.numberofcoor) = .Coorx(1)

                        .Coory(.numberofcoor) = .Coory(1)
                        .CoorH(.numberofcoor) = .CoorH(1)
                        .CoorName(.numberofcoor) = .CoorName(1)
                        tbreak_lastx = .Coorx(.numberofcoor)
                        tbreak_lasty = .Coory(.numberofcoor)
                        CoorGrid.AddItem("", CoorGrid.Rows)
                        CoorGrid.set_TextMatrix(CoorGrid.Rows - 2, 0, currbreak.CoorName(1))

                    End If

                End If
            End If


            ' Coorrad is resized after the closing point is added, so every point has a radius
            ' slot.
            ReDim Preserve .Coorrad(.numberofcoor)
            For x = 1 To CoorGrid.Rows - 2

                '______________change point type -----------------------------------
                If x > 0 And CoorGrid.get_TextMatrix(x, 2) = "" Then
                    ' An empty arc column resets the radius to 0. A radius typed in column 1 below
                    ' can set it again.
                    .Coorrad(x) = 0

                End If
                ' The first point has no previous point to form a chord with, so any radius typed
                ' on row 1 is discarded.
                If CoorGrid.get_TextMatrix(1, 1) <> "" Then
                    .Coorrad(1) = 0
                    CoorGrid.set_TextMatrix(1, 1, "")
                End If
                If CoorGrid.get_TextMatrix(x, 1) <> "" Then

                    ' CX is half the chord from the previous point and CY is the typed radius. The
                    ' radius must be at least half the chord for an arc to exist.
                    CX = dist(.Coorx(x - 1), .Coory(x - 1), .Coorx(x), .Coory(x)) / 2
                    CY = CoorGrid.get_TextMatrix(x, 1)
                    ' A radius that is too small is replaced by half the chord plus 0.5, rounded,
                    ' and the typed sign is kept. Example: points 8.6 apart give CX = 4.3, so 4.8
                    ' is rounded to a minimum of 5, or -5 for a negative entry.
                    If (CY * CY - CX * CX) < 0 Then
                        CX = CX + 0.5
                        CX = Math.Round(CX)
                        If CY > 0 Then
                            MsgBox(convertstring("Radius between the points", Parameters.lang) & " " & .CoorName(x - 1) & " " & convertstring("and", Parameters.lang) & " " & .CoorName(x) & " " & convertstring("must be Rmin.=", Parameters.lang) & CX, MsgBoxStyle.Information, convertstring("Error message", Parameters.lang))
                            .Coorrad(x) = CX
                            CoorGrid.set_TextMatrix(x, 1, CX)
                        Else
                            MsgBox(convertstring("Radius between the points", Parameters.lang) & " " & .CoorName(x - 1) & " " & convertstring("and", Parameters.lang) & " " & .CoorName(x) & " " & convertstring("must be Rmin.=", Parameters.lang) & -CX, MsgBoxStyle.Information, convertstring("Error message", Parameters.lang))
                            .Coorrad(x) = -CX
                            CoorGrid.set_TextMatrix(x, 1, -CX)
                        End If
                    Else
                        .Coorrad(x) = CoorGrid.get_TextMatrix(x, 1)
                    End If
                End If
                ' A "      V" mark asks for an arc through the previous, this and next point.
                ' Circle3Points reports collinear points by leaving H at 0.
                If CoorGrid.get_TextMatrix(x, 2) = "      V" Then 'extra star?
                    H = 0

                    Circle3Points(.Coorx(x - 1), .Coory(x - 1), .Coorx(x), .Coory(x), .Coorx(x + 1), .Coory(x + 1), H, XC, YC)
                    If H = 0 Then
                        MsgBox(convertstring("Can not create an Arc. You have 3 points on same line. Point", Parameters.lang) & " " & .CoorName(x - 1) & ", " & .CoorName(x) & ", " & .CoorName(x + 1), MsgBoxStyle.Information, convertstring("Error message", Parameters.lang))
                        CoorGrid.set_TextMatrix(x, 2, "")
                    Else
                        ' -5000 in Coorrad marks the point as the middle of a three-point arc.
                        ' updatebreakline shows this as the "      V" mark.
                        .Coorrad(x) = -5000
                    End If

                End If
                ' The point after an arc's middle point cannot carry its own radius, so its radius
                ' and radius cell are cleared.
                If CoorGrid.get_TextMatrix(x - 1, 2) = "      V" Then 'extra star?
                    .Coorrad(x - 1) = -5000
                    .Coorrad(x) = 0
                    CoorGrid.set_TextMatrix(x, 1, "")
                End If

            Next
            ' The pending edit list is emptied now that every recorded row has been resolved.
            fixer = 0
            ReDim ChArray(1)
        End With
        'FINISH
        tbreak(y) = currbreak.Clone()

        ' Leaves the cursor on the blank entry row so the next name can be typed at once.
        If CoorGrid.Rows > 2 Then
            CoorGrid.row = CoorGrid.Rows - 1
        End If
        ' Resets the mode box to plain editing whenever a line is selected.
        If y <> 0 Then
            modebox.SelectedIndex = 0
            checker(34) = False
        End If
        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                cil(LayersName("Topobreak")) = True
            Case CheckState.Checked
                cil(LayersName("Designbreak")) = True
        End Select
        CoorGrid.Focus()

        If CellEmpty = True Then CellEmpty = Not CellEmpty

        Exit Sub

2:
        'error
        If Err.Number = 9 Then
            ' xi is True while a from-to lookup is running, and an out-of-range error then
            ' abandons the rest of the check.
            If xi Then Exit Sub 'cancel
            If i > UBound(ChArray) Then
                Exit Sub
            End If
            ' When a recorded row now lies past the point count, because rows were removed, the
            ' loop moves on to the next recorded row. The arrays are trimmed to the count and the
            ' failing statement is retried.
            If ChArray(i) > currbreak.numberofcoor And i + 1 <= UBound(ChArray) Then

                i = i + 1 'go to the next side
                tempi = ChArray(i)
                ReDim Preserve currbreak.Coorx(currbreak.numberofcoor)
                ReDim Preserve currbreak.Coory(currbreak.numberofcoor)
                ReDim Preserve currbreak.CoorH(currbreak.numberofcoor)
                ReDim Preserve currbreak.CoorName(currbreak.numberofcoor)
                ReDim Preserve currbreak.Coorrad(currbreak.numberofcoor)
                Resume
            End If
        ElseIf Err.Number = 381 Then 'Property Value is invalid (CoorGrid.Row properties i+1 <0 )
            ' Error 381 comes from setting an invalid grid row. The handler skips to the next
            ' entry, moves the grid row up one, and retries.
            i = i + 1
            If CoorGrid.row <> 0 Then CoorGrid.row = CoorGrid.row - 1
            Resume
        End If
    End Sub

    ''' <summary>
    ''' Starts a new empty line after the current ones, with no previous point, and returns the pane
    ''' to plain editing.
    ''' </summary>
    Private Sub command8_Click()
        tbreak_lastx = -5000.55
        tbreak_lasty = -5000.55

        newbreakline()
        modebox.SelectedIndex = 0
        checker(34) = False
        CoorGrid.Focus()

    End Sub
    ''' <summary>
    ''' Toggles the "      V" arc mark when column 2 is clicked. The mark is placed only when
    ''' neither neighbouring row already has a mark and neither this row nor the next has a radius.
    ''' If either is found, the mark is cleared instead.
    ''' </summary>
    Private Sub CoorGrid_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CoorGrid.ClickEvent
        On Error GoTo 2

        Dim start, index As Short
        Dim found As Boolean
        ' Only the arc column reacts to clicks.
        If CoorGrid.col = 2 Then
            ' The last data row cannot be marked, because an arc needs a following point. The
            ' limit depends on whether the grid ends with one blank row or two.
            If CoorGrid.get_TextMatrix(CoorGrid.Rows - 2, 0) = "" Then
                If CoorGrid.row >= CoorGrid.Rows - 3 Then Exit Sub
            Else
                If CoorGrid.get_TextMatrix(CoorGrid.Rows - 1, 0) = "" Then
                    If CoorGrid.row >= CoorGrid.Rows - 2 Then Exit Sub
                End If
            End If

            ' Row 1 cannot be marked either, because an arc needs a previous point.
            If CoorGrid.row <= 1 Then GoTo 1

            start = CoorGrid.row + 1

0:
            ' Checks the previous, current and next rows for an existing arc mark.
            For index = CoorGrid.row - 1 To start
                If CoorGrid.get_TextMatrix(index, 2) = "      V" Then
                    found = True
                    Exit For
                End If

            Next
            ' Checks the current and next rows for a typed radius.
            For index = CoorGrid.row To start
                If CoorGrid.get_TextMatrix(index, 1) <> "" Then
                    found = True
                    Exit For
                End If
            Next
            ' Clicking a marked cell, or a cell whose neighbours prevent marking, leaves it empty.
            If found = False Then
                CoorGrid.set_TextMatrix(CoorGrid.row, 2, "      V")
            Else
                CoorGrid.set_TextMatrix(CoorGrid.row, 2, "")

            End If
1:
        End If
        Exit Sub
2:
        ' When a scan runs past the grid, start is pulled back and the scans restart at label 0.
        ' Rows too close to the end are left unchanged.
        If CoorGrid.get_TextMatrix(CoorGrid.Rows - 2, 0) = "" Then

            If CoorGrid.row <= CoorGrid.Rows - 4 Then
                start = CoorGrid.Rows
                Resume 0
            End If
        Else
            If CoorGrid.row <= CoorGrid.Rows - 3 Then
                start = CoorGrid.row
                Resume 0

            End If
        End If

    End Sub
    ''' <summary>
    ''' When a typed cell is still pending (CellEmpty), it is completed as if Enter were pressed and
    ''' the line is checked. Leaving a name cell on a data row records that row for Command7_Click
    ''' to resolve.
    ''' </summary>
    Private Sub CoorGrid_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CoorGrid.LeaveCell
        If CellEmpty = True Then
            CoorGrid_KeyPressEvent(CoorGrid, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
            Command7_Click() 'check and update currbreak
        End If
        ' The blank last row is not recorded, because it holds no entry.
        If CoorGrid.col = 0 And CoorGrid.row <> CoorGrid.Rows - 1 Then
            fixer = fixer + 1
            ReDim Preserve ChArray(fixer)
            ChArray(fixer) = CoorGrid.row
            GridChanges = True ' THE ChArray ARRAY CHANGES
        End If

    End Sub
    ''' <summary>
    ''' Moving focus away from the grid completes a pending entry the same way as leaving a cell.
    ''' </summary>
    Private Sub CoorGrid_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CoorGrid.Leave
        If CellEmpty = True Then

            CoorGrid_KeyPressEvent(CoorGrid, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
            Command7_Click() 'check and update currbreak
        End If
    End Sub
    ''' <summary>
    ''' Closes the filtering pane if it is open, then this pane and the Tbreakline form. Closing the
    ''' form saves the lines through TbreaklineA_FormClosing.
    ''' </summary>
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        If Not PanesRightFilt Is Nothing Then
            PanesRightFilt.Close()
            PanesRightFilt.ID = 0
            PanesRightFilt = Nothing
            ew.CommandBarsMain.RecalcLayout()
        End If
        Close_Pane()
        Tbreakline.Close()

    End Sub


    ''' <summary>
    ''' Sets up the toolbars and grid, loads the breaklines for the current mode and resets the edit
    ''' state. Errors restore the cursor and leave the form as far as it got.
    ''' </summary>
    Private Sub TbreaklineA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_

        Dim x As Short
        Dim parameters As GeneralParameters.Parameters
        checker(34) = False
        GlobalParams.generalParam.readparameters(parameters)
        ' AutoSize is turned off while the image size changes and back on afterwards, so the
        ' toolbars resize to the new images.
        ToolTBreakBottom.AutoSize = False
        ToolTBreakUp.AutoSize = False


        ToolTBreakBottom.ImageScalingSize = GlobalParams.imageScalingSize
        ToolTBreakUp.ImageScalingSize = GlobalParams.imageScalingSize


        ToolTBreakBottom.AutoSize = True
        ToolTBreakUp.AutoSize = True
        modebox.Font = GlobalParams.fontModeBox

        ToolTBreakUp.Renderer = New ToolStripOverride
        ToolTBreakBottom.Renderer = New ToolStripOverride

        Cursor.Current = Cursors.WaitCursor
        ' Edit state is reset before loading, so LoadLines starts from an empty tbreak and an
        ' empty ChArray.
        tbreaknum = 0
        ReDim ChArray(0)
        ReDim tbreak(0)


        ' The grid width in pixels is converted to twips by dividing by the DPI and multiplying by
        ' 1440, then split 32/32/37 per cent. Example: 300 px at 96 DPI gives 4500 twips, and
        ' columns of 1440, 1440 and 1665.
        Dim moveX = CShort(CoorGrid.Width / CoorGrid.DeviceDpi * 1440)

        CoorGrid.set_ColWidth(0, moveX * 0.32)
        CoorGrid.set_ColWidth(1, moveX * 0.32)
        CoorGrid.set_ColWidth(2, moveX * 0.37)

        LoadLines()

        ' Toolbar item 6 is shown only in design mode.
        If CObj(ew.Controls("sender")).CheckState = 0 Then
            ToolTBreakBottom.Items(6).Visible = False
        Else
            ToolTBreakBottom.Items(6).Visible = True
        End If


        modebox.SelectedIndex = 0

        If parameters.lang = 3 Then Text1.Width = VB6.TwipsToPixelsX(950)
        Exit Sub
err_:
        Cursor.Current = Cursors.Default
        Exit Sub
    End Sub
    ''' <summary>
    ''' Reads breaklines into tbreak from a text file and lists them. With no file name, the
    ''' project's .Tbl file is used in topography mode (sender 0) and the .dbl file in design mode
    ''' (1). The file holds a height factor, the line count, and then for each line six attributes,
    ''' the point count, and name, x, y, height and radius for each point.
    ''' </summary>
    Public Sub LoadLines(Optional ByRef FileName As String = "")

        On Error GoTo err_

        Dim lineFlag As Object
        Dim x, NumberOfcoordinates As Integer
        Dim HeightFactor As Single
        Dim code As Object

        ' With DecimalComma set, the file is converted to decimal points before reading, so Input
        ' parses numbers consistently.
        If FileName = "" Then
            code = CObj(ew.Controls("sender")).CheckState
            If code = 0 Then

                If DecimalComma Then
                    convertCivil.ConvertFileCommatoPeriod(project & ".Tbl")
                End If

                FileClose(1)
                FileOpen(1, project & ".Tbl", OpenMode.Input, OpenAccess.Default, OpenShare.Default)

            ElseIf code = 1 Then
                If DecimalComma Then
                    convertCivil.ConvertFileCommatoPeriod(project & ".dbl")
                End If
                FileClose(1)
                FileOpen(1, project & ".dbl", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            End If
        Else
            If DecimalComma Then
                convertCivil.ConvertFileCommatoPeriod(FileName)
            End If
            FileClose(1)
            FileOpen(1, FileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        End If

        ' Keeps this form's mode box in step with the main window's sender control.
        SenderCheck.CheckState = CObj(ew.Controls("sender")).CheckState

        lineFlag = 0
        tbreak_lastx = -5000.55

        tbreak_lasty = -5000.55
        ' The first value is read into HeightFactor and the line count follows.
        Input(1, HeightFactor)
        Input(1, tbreaknum)
        ' ReDim Preserve grows tbreak to the stored line count. A count of 0 leaves it as it is.
        If tbreaknum > 0 Then
            ReDim Preserve tbreak(tbreaknum)
        End If

        lineslist.Items.Clear()
        For x = 1 To tbreaknum
            Input(1, tbreak(x).Main)
            Input(1, tbreak(x).Linetype) ' // 0=dashed, 1=solid, 2=dotted
            Input(1, tbreak(x).Linewidth)
            Input(1, tbreak(x).Linelayer)
            Input(1, tbreak(x).closed)
            Input(1, tbreak(x).BreakLine)

            Input(1, tbreak(x).numberofcoor)

            ' Arrays are sized exactly to the stored point count and filled from index 1. Index 0
            ' is left unused, as elsewhere in this form.
            If tbreak(x).numberofcoor > 0 Then
                ReDim tbreak(x).CoorName(tbreak(x).numberofcoor)
                ReDim tbreak(x).Coorx(tbreak(x).numberofcoor)
                ReDim tbreak(x).Coory(tbreak(x).numberofcoor)
                ReDim tbreak(x).CoorH(tbreak(x).numberofcoor)
                ReDim tbreak(x).Coorrad(tbreak(x).numberofcoor)
                For NumberOfcoordinates = 1 To tbreak(x).numberofcoor
                    Input(1, tbreak(x).CoorName(NumberOfcoordinates))
                    Input(1, tbreak(x).Coorx(NumberOfcoordinates))
                    Input(1, tbreak(x).Coory(NumberOfcoordinates))
                    Input(1, tbreak(x).CoorH(NumberOfcoordinates))
                    Input(1, tbreak(x).Coorrad(NumberOfcoordinates))
                Next NumberOfcoordinates
            End If
            lineslist.Items.Add(Trim(Str(x)))

        Next x
        FileClose(1)
0:
        ' An empty file, a missing file or a read past the end still ends with one editable line
        ' shown.
        If tbreaknum = 0 Then
            newbreakline()
        End If
        updatebreakline(1)
        lineslist.SelectedIndex = 0
        lineslist.SetSelected(0, True)
        SenderCheck.CheckState = CObj(ew.Controls("sender")).CheckState
        Cursor.Current = Cursors.Default


        Exit Sub

err_:
        ' Error 53 (file not found) and error 62 (input past end of file) close the channel,
        ' create an empty line and resume at label 0 to show it. Other errors only restore the
        ' cursor.
        Select Case Err.Number
            Case 53, 62
                FileClose(1)
                Cursor.Current = Cursors.Default
                newbreakline()
                Resume 0
            Case Else
                Cursor.Current = Cursors.Default
        End Select

    End Sub
    ''' <summary>
    ''' Shows the line under the selection after a click. Errors, such as when nothing is selected,
    ''' are ignored.
    ''' </summary>
    Private Sub lineslist_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lineslist.MouseUp
        Try
            updatebreakline(lineslist.SelectedIndex + 1)
            CoorGrid.Focus()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Imports breaklines. A .Dis file is read as fixed-width text, where consecutive lines with
    ''' the same value in the line-number column form one breakline, named Dis&lt;n&gt;. A .Tbl or
    ''' .Dbl file is passed to LoadLines. Existing lines can be kept with the new ones appended, or
    ''' replaced.
    ''' </summary>
    Private Sub load_Click()
        Dim files As String
        Dim crname, H, l As Integer
        Dim filenum As Integer
        Dim x As Integer
        Dim bypoints As Boolean
        Dim parameters As GeneralParameters.Parameters
        Dim opt, xbreelement As Integer
        Dim ANSWER2 As String
        Dim answer As MsgBoxResult
        Dim Pointlabels As New ListViewItem
        Dim ListArray As New List(Of MyTopo.TDpoints)

        On Error GoTo 2
        GlobalParams.generalParam.readparameters(parameters)
1:
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = convertstring("Read from .Dis file", parameters.lang)
        ' The second filter is .Tbl for topography and .Dbl for design, so filter index 2 always
        ' means the native format.
        Select Case SenderCheck.CheckState 'sender 0->topography, 1->Design
            Case CheckState.Unchecked
                OpenFileDialog1.Filter = "Dis files (*.Dis)|*.dis|Tbl files (*.Tbl)|*.tbl"
            Case CheckState.Checked
                OpenFileDialog1.Filter = "Dis files (*.Dis)|*.dis|Dbl files (*.Dbl)|*.dbl"
        End Select
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = lastFileName
        OpenFileDialog1.InitialDirectory = lastDirect
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            lastFileName = OpenFileDialog1.FileName
            lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        End If
        If OpenFileDialog1.FilterIndex = 1 Then
            files = cut_point(OpenFileDialog1.FileName) & ".dis"
            ' Opening and closing at once checks that the .dis file exists. A missing file raises
            ' error 53, handled at label 2.
            FileClose(2)
            FileOpen(2, files, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            FileClose(2)
            Cursor.Current = Cursors.WaitCursor
            printstatus(convertstring("Analayzing Dis file...", parameters.lang), -1)
            ' Unset or inverted column ranges fall back to defaults: X in columns 11-20, Y in
            ' 21-30, H in 31-40 and line number in 41-50. An end before its start becomes start +
            ' 9.
            If parameters.xst <= 0 Then parameters.xst = 11
            If parameters.xend <= 0 Then parameters.xend = 20
            If parameters.xend < parameters.xst Then
                parameters.xend = parameters.xst + 9
            End If
            If parameters.yst <= 0 Then parameters.yst = 21
            If parameters.yend <= 0 Then parameters.yend = 30
            If parameters.yend < parameters.yst Then
                parameters.yend = parameters.yst + 9
            End If
            If parameters.hest <= 0 Then parameters.hest = 31
            If parameters.heend <= 0 Then parameters.heend = 40
            If parameters.heend < parameters.hest Then
                parameters.heend = parameters.hest + 9
            End If
            If parameters.nost <= 0 Then parameters.nost = 41
            If parameters.noend <= 0 Then parameters.noend = 50
            If parameters.noend < parameters.nost Then
                parameters.noend = parameters.nost + 9
            End If
            If tbreak(1).numberofcoor > 1 Then
                answer = MsgBox(convertstring("Some breaklines already exists. Press ""Yes"" to append", parameters.lang) & vbCr & convertstring("breakline to the list, or ""No"" for overwrite.", parameters.lang), MsgBoxStyle.YesNo + MsgBoxStyle.Information, AppVerName)
                If answer = MsgBoxResult.Yes Then
                    bypoints = True
                Else
                    bypoints = False
                End If
            Else
                bypoints = False
            End If


            tbreak_lastx = -5000.55
            tbreak_lasty = -5000.55
            Select Case SenderCheck.CheckState
                Case CheckState.Unchecked
                    ListArray = MyTopo.Tpontslist
                Case CheckState.Checked
                    ListArray = MyTopo.Dpontslist
            End Select

            ' filenum numbers the new Dis points. In append mode it starts after all existing
            ' points. Example: existing lines with 4, 5 and 6 points give -1+15 = 14, so the first
            ' new point is Dis15. Otherwise the first is Dis0.
            filenum = -1
            'OPEN DIS FILE
            FileClose(2)
            FileOpen(2, files, OpenMode.Input, OpenAccess.Default, OpenShare.Default)

            Dim appendAnswer As MsgBoxResult
            ' In read-only mode the answer is taken as Yes without asking. Yes also stores a
            ' mindis of 5 in the parameters.
            If surfaceFrm.ReadOnlyMode Then appendAnswer = MsgBoxResult.Yes Else appendAnswer = MsgBox(convertstring("Press ""Yes"" to continue without appending", parameters.lang) & vbCr & convertstring("coordinates to the coordinates list, or ""No"" for appending.", parameters.lang), MsgBoxStyle.YesNo + MsgBoxStyle.Information, AppVerName)

            If appendAnswer = MsgBoxResult.Yes Then
                AppendPhotogeom = False '--coordinates will not add to current coord list
                parameters.mindis = 5
                GlobalParams.generalParam.writeparameters(parameters)
            Else
                '--coordinates will add to current list
                AppendPhotogeom = True
            End If
            Dim listtt As System.Windows.Forms.ListViewItem
            'copy points to pointlist
            If Not AppendPhotogeom Then

                ' A blank row and a "/---Dis points" heading row are added to the surface point
                ' list before any new points.
                ANSWER2 = ""
                listtt = New ListViewItem(ANSWER2)
                surfaceFrm.AddRowToList(listtt)
                ANSWER2 = "/---Dis points"
                listtt = New ListViewItem(ANSWER2)
                surfaceFrm.AddRowToList(listtt)
            End If
            ' ANSWER2 always holds the next unprocessed line. The loop below runs until the file
            ' is exhausted and that line is empty.
            If Not EOF(2) Then ANSWER2 = LineInput(2)
            ' Overwrite mode empties the lines and lists, and reserves 100 line slots that are
            ' grown as needed.
            If bypoints Then
                For x = 1 To tbreaknum
                    filenum = filenum + tbreak(x).numberofcoor
                Next
            Else
                tbreaknum = 0
                ReDim tbreak(100)
                lineslist.Items.Clear()
            End If
            ' Blank lines are skipped by reading the next one (the else branch at the end).
            While Not EOF(2) Or Len(ANSWER2) <> 0
                If Len(ANSWER2) <> 0 Then

                    ' A line too short to reach the line-number column means the column layout
                    ' does not fit the file. The import stops with a message.
                    If Len(ANSWER2) < parameters.nost Then
                        opt = MsgBox(convertstring("Format of file "".Dis"" is not correct. Use ""File -> Configuration, dis file format"" ", parameters.lang) & vbCr & convertstring("to change position of ""X"",""Y"" and ""H"" columns", parameters.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, AppVerName)

                        Exit Sub
                    Else
                        ' H keeps the group's line number, and the inner loop reads points while
                        ' crname still equals it.
                        crname = PortVal(Mid(ANSWER2, parameters.nost, parameters.noend - parameters.nost + 1))
                        H = crname
                        tbreaknum = tbreaknum + 1
                        xbreelement = 1
                        With tbreak(tbreaknum)
                            ' tbreak grows in steps of 100 lines. xbreelement tells the error
                            ' handler which array to grow when an index runs out.
                            If tbreaknum > UBound(tbreak) Then
                                ReDim Preserve tbreak(tbreaknum + 100)
                            End If
                            tbreak(tbreaknum).Linetype = 1 ' // 0=dashed, 1=solid, 2=dotted
                            .BreakLine = 1
                            lineslist.Items.Add(Trim(Str(tbreaknum)))
                            ReDim tbreak(tbreaknum).CoorName(100)
                            ReDim tbreak(tbreaknum).Coorx(100)
                            ReDim tbreak(tbreaknum).Coory(100)
                            ReDim tbreak(tbreaknum).CoorH(100)
                            ReDim tbreak(tbreaknum).Coorrad(100)
                            ' Each pass adds one point to the current line. Point arrays start at
                            ' 100 and grow by 30.
                            Do While crname = H

                                xbreelement = 2

                                ' Only the first 70 characters of each line are parsed.
                                ANSWER2 = VB.Left(ANSWER2, 70)

                                filenum = filenum + 1

                                findn = "Dis" & Trim(Str(filenum))
                                ' A "0" in the first character of a field is replaced by a space
                                ' before the field is parsed with PortVal.
                                If Mid(ANSWER2, parameters.xst, 1) = "0" Then Mid(ANSWER2, parameters.xst, 1) = " "
                                If Mid(ANSWER2, parameters.yst, 1) = "0" Then Mid(ANSWER2, parameters.yst, 1) = " "
                                If Mid(ANSWER2, parameters.hest, 1) = "0" Then Mid(ANSWER2, parameters.hest, 1) = " "
                                findx = PortVal(Mid(ANSWER2, parameters.xst, parameters.xend - parameters.xst + 1))
                                findy = PortVal(Mid(ANSWER2, parameters.yst, parameters.yend - parameters.yst + 1))
                                findh = CSng(PortVal(Mid(ANSWER2, parameters.hest, parameters.heend - parameters.hest + 1)))
                                .numberofcoor = .numberofcoor + 1
                                ' The point count is checked against the array bound before each
                                ' store.
                                If .numberofcoor > UBound(tbreak(tbreaknum).CoorName) Then

                                    ReDim Preserve tbreak(tbreaknum).CoorName(tbreak(tbreaknum).numberofcoor + 30)
                                    ReDim Preserve tbreak(tbreaknum).Coorx(tbreak(tbreaknum).numberofcoor + 30)

                                    ReDim Preserve tbreak(tbreaknum).Coory(tbreak(tbreaknum).numberofcoor + 30)
                                    ReDim Preserve tbreak(tbreaknum).CoorH(tbreak(tbreaknum).numberofcoor + 30)
                                    ReDim Preserve tbreak(tbreaknum).Coorrad(tbreak(tbreaknum).numberofcoor + 30)


                                End If
                                .CoorName(.numberofcoor) = findn
                                .Coorx(.numberofcoor) = findx
                                .Coory(.numberofcoor) = findy
                                .CoorH(.numberofcoor) = findh

                                ' New points are also added as surface points, but only when the
                                ' lines are being replaced rather than appended to.
                                If Not bypoints Then
                                    makepoint(findn, makeC(findx), makeC(findy), findh, Pointlabels, gCOD)

                                    surfaceFrm.AddRowToList(Pointlabels)
                                End If

                                ' At end of file, H is set to crname + 1 to end the inner loop,
                                ' and ANSWER2 is emptied to end the outer loop.
                                If Not EOF(2) Then
                                    ANSWER2 = LineInput(2)
                                    crname = PortVal((Mid(ANSWER2, parameters.nost, parameters.noend - parameters.nost + 1)))
                                Else
                                    H = crname + 1
                                    ANSWER2 = ""
                                End If
                            Loop

                        End With
                    End If
                Else
                    ' Blank line: move on to the next one.
                    ANSWER2 = LineInput(2)
                End If
            End While
            FileClose(2)
            ' An import that produced no lines still leaves one empty line to edit.
            If tbreaknum = 0 Then
                newbreakline()
            End If
            updatebreakline(1)

            With lineslist
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                    .SetSelected(.SelectedIndex, True)
                End If
            End With

            Cursor.Current = Cursors.Default
            printstatus("", -1)
            Select Case SenderCheck.CheckState
                Case CheckState.Unchecked
                    cil(LayersName("Topobreak")) = True
                Case CheckState.Checked
                    cil(LayersName("Designbreak")) = True
            End Select

        ElseIf OpenFileDialog1.FilterIndex = 2 Or OpenFileDialog1.FilterIndex = 3 Then
            ' Filter 2 (.Tbl or .Dbl) is read in the native format, replacing the loaded lines.
            LoadLines(OpenFileDialog1.FileName)
        End If
        If answer <> 1 Then
            UpdateLayers()
            ACADrefresh("")
        End If


        Exit Sub

        '-----------------------------------------------------------------------
2:
        ' Errors 9 and 91 grow tbreak (xbreelement 1) or the current line's point arrays
        ' (xbreelement 2) and retry. A missing file shows a message, and Cancel returns to the
        ' file dialog at label 1. Error 32755 does nothing. Other errors close the file and reset
        ' the status display.
        Select Case Err.Number

            Case 9, 91

                Select Case xbreelement
                    Case 1
                        ReDim Preserve tbreak(tbreaknum + 10)
                        Resume
                    Case 2
                        ReDim Preserve tbreak(tbreaknum).CoorName(tbreak(tbreaknum).numberofcoor + 30)
                        ReDim Preserve tbreak(tbreaknum).Coorx(tbreak(tbreaknum).numberofcoor + 30)
                        ReDim Preserve tbreak(tbreaknum).Coory(tbreak(tbreaknum).numberofcoor + 30)
                        ReDim Preserve tbreak(tbreaknum).CoorH(tbreak(tbreaknum).numberofcoor + 30)
                        ReDim Preserve tbreak(tbreaknum).Coorrad(tbreak(tbreaknum).numberofcoor + 30)
                        Resume
                    Case 3
                        ReDim Preserve ChArray(x + 100)
                        Resume
                End Select

            Case 53, 54
                GlobalParams.generalParam.readparameters(parameters)
                opt = MsgBox(convertstring("File not found!", parameters.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, convertstring("Error message", parameters.lang))
                If opt = MsgBoxResult.Cancel Then
                    GoTo 1
                End If
            Case 32755
            Case Else
                FileClose(2)
                Cursor.Current = Cursors.Default
                printstatus("", -1)
        End Select

    End Sub
    ''' <summary>
    ''' Runs the drawing interaction chosen in the mode box while a14 is set. Mode 1 picks points
    ''' into the grid. Mode 2 takes the vertices of a selected polyline or arc as the current line.
    ''' Mode 3 finds which existing line matches a selected entity and shows it. Index 0 means plain
    ''' editing and does nothing.
    ''' </summary>
    Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modebox.SelectedIndexChanged
        Dim n As Short
        Dim x As Double
        Dim y As Double
        Dim label As Object

        Dim a, i, counter As Integer
        Dim aa As Boolean
        Dim temp, ename, tempe As Object
        Dim varray(10) As Short
        Dim varrayr As Object
        Dim vpoint(10) As Object
        Dim var(1) As Double
        Dim tara(1) As Double
        Dim para(1) As Single
        Dim unit As Integer
        Dim A1, A2 As Object
        Dim STIN As String
        Dim condi As Boolean
        Dim SelectionSet As Object
        Dim MODE, td, dyata As Integer
        Dim par As Double
        Dim t1 As Short
        Dim Lword As Short
        Dim variarray As String

        On Error GoTo 98

        '____________PICK POINTS AND TYPE ON GRID_________________________
        If a14 And modebox.SelectedIndex <> 0 Then
            ' Brings the drawing window forward so the user can pick in it.
            RestoreACADWindow(100)
            ' aa starts as the current line's closed state. Mode 3 reuses it as its found flag.
            If tbreak(lineslist.SelectedIndex + 1).closed = 1 Then aa = True
            label = modebox.SelectedIndex
            Select Case label
                Case 2, 3 ' selection either from 2 cursor corners or from object

                    ' The pairs form an entity filter in the group-code style: code -4 carries the
                    ' grouping operators and code 0 the entity type. Only LWPOLYLINE, POLYLINE and
                    ' ARC entities can be selected.
                    varray(0) = -4
                    vpoint(0) = "<or"
                    varray(1) = -4
                    vpoint(1) = "<and"
                    varray(2) = 0
                    vpoint(2) = "LWPOLYLINE"

                    varray(3) = -4
                    vpoint(3) = "and>"
                    varray(4) = -4
                    vpoint(4) = "<and"
                    varray(5) = 0
                    vpoint(5) = "POLYLINE"
                    varray(6) = -4
                    vpoint(6) = "and>"
                    varray(7) = -4
                    vpoint(7) = "<and"
                    varray(8) = 0
                    vpoint(8) = "ARC"
                    varray(9) = -4
                    vpoint(9) = "and>"
                    varray(10) = -4
                    vpoint(10) = "or>"

            End Select
            Select Case label
                ' Mode 1: point picking continues from the point before the current grid row. The
                ' design flag condi follows SenderCheck.
                Case 1
                    Select Case SenderCheck.CheckState
                        Case CheckState.Unchecked
                            condi = False
                        Case CheckState.Checked
                            condi = True

                    End Select
                    ' Without pending edits, picking starts at the last data row, so points are
                    ' appended.
                    If Not GridChanges Then CoorGrid.row = CoorGrid.Rows - 2
                    If IsNothing(currbreak.Coorx) Then
                        ReDim currbreak.Coorx(1)
                        ReDim currbreak.Coory(1)
                        ReDim currbreak.CoorH(1)
                        ReDim currbreak.CoorName(1)
                    End If

                    ' InitPickLocateModeGrid sets n and the last point. CommandLocateModeGridBreak
                    ' then runs the pick loop, which places points through
                    ' UpdateLocateModeGridBreak.
                    Call InitPickLocateModeGrid(n, currbreak.Coorx, currbreak.Coory, tbreak_lastx, tbreak_lasty)
                    AcadCommands.AcadCommnadsMode.CommandLocateModeGridBreak(AcadCommands.ParentControlType.topographyBreaklines, n, tbreak_lastx, tbreak_lasty, aa, "Pick point/Set/(Esc)nd:", "S", condi)
                Case 2 ' "Select", "Locate", and "Find"

                    ' selection from Breaklines
                    CoorGrid.AddItem("", 0)

                    ' Mode 2 fills currbreak's arrays from the selected entity. On success the
                    ' grid is rebuilt from them.
                    If a14selectmodeGridBreak(CoorGrid, currbreak.Coorx, currbreak.Coory, currbreak.CoorH, currbreak.Coorrad, _
                                          False, tbreak_lastx, tbreak_lasty, False, varray, vpoint) Then

                        If aa = True Then currbreak.closed = 1
                        ' label now holds the number of data rows, and that many rows are removed
                        ' from row 1 down.
                        label = CoorGrid.Rows - 2

                        For a = 1 To label
                            CoorGrid.RemoveItem(1)
                        Next a
                        ' The new names continue after the highest dis number used on any line, so
                        ' they do not repeat existing names. With a single line, counter starts at
                        ' 0.
                        If tbreaknum <> 1 Then
                            For a = 1 To tbreaknum
                                If tbreak(a).numberofcoor <> 0 Then
                                    For i = 1 To tbreak(a).numberofcoor
                                        variarray = VB.Left(tbreak(a).CoorName(i), 3)
                                        If LCase(variarray) = "dis" Then
                                            If Int(CDbl(Mid(tbreak(a).CoorName(i), 4))) > counter Then counter = Int(CDbl(Mid(tbreak(a).CoorName(i), 4)))

                                        End If
                                    Next i
                                End If

                            Next a
                            counter = counter + 1
                        End If
                        ReDim Preserve currbreak.CoorName(label)
                        ' Each point gets the next number. Example: with dis11 as the highest
                        ' existing name, the points become dis12, dis13 and so on, and each is
                        ' also added to the surface point list.
                        For n = 1 To label
                            currbreak.CoorName(n) = "dis" & counter
                            CoorGrid.AddItem("", n + 1)
                            CoorGrid.set_TextMatrix(n, 0, currbreak.CoorName(n))
                            If currbreak.Coorrad(n) <> 0 Then CoorGrid.set_TextMatrix(n, 1, makestring(currbreak.Coorrad(n), False))

                            ' Heights of -5000 or 0 are passed to the point list as -999.
                            If currbreak.CoorH(n) <> -5000 And currbreak.CoorH(n) <> 0 Then
                                var(0) = currbreak.CoorH(n)
                            Else
                                var(0) = -999
                            End If

                            surfaceFrm.AddRowToList(currbreak.CoorName(n), currbreak.Coorx(n), currbreak.Coory(n), var(0), "")

                            counter = counter + 1

                        Next
                    End If
                    ' The new points are stored into the selected line before Command7_Click
                    ' checks the grid, and Command7_Click then stores the checked result again.
                    MODE = lineslist.SelectedIndex + 1
                    tbreak(MODE) = currbreak.Clone()
                    Command7_Click() 'check and update currbreak

                    Select Case SenderCheck.CheckState
                        Case CheckState.Unchecked
                            cil(LayersName("Topopointsnames")) = True
                            cil(LayersName("Topopointsele")) = True
                            cil(LayersName("Topopointssymbols")) = True
                        Case CheckState.Checked
                            cil(LayersName("Designpointsnames")) = True
                            cil(LayersName("Designpointsele")) = True
                            cil(LayersName("Designpointssymbols")) = True
                    End Select

                    If CoorGrid.row = 0 Then CoorGrid.row = 1


                Case 3
                    ' Mode 3: aa now means a matching line was found, and starts False.
                    aa = False
                    'new selection set.
                    RestoreACADWindow(0)
                    ' The selection routines receive copies of the filter arrays, so the code can
                    ' overwrite vpoint entries later.
                    A1 = VB6.CopyArray(varray)
                    A2 = VB6.CopyArray(vpoint)

                    ' With BricscadVersion set, the entity is read through its entity name.
                    ' Otherwise it is read through EntityType.
                    If BricscadVersion Then

                        If ACAD_GetActiveSelectionSet(SelectionSet) Then

                            SelectionSet.Clear()
                            RestoreACADWindow(0)

                            icadDoc.utility.InitializeUserInput(128) 'INIT_NONEGATIVE_RESPONSE = 128, Do not allow negative values.
                            SelectionSet.SelectOnScreen(A1, A2)
                            par = SelectionSet.count - 1
                            If par < 0 Then GoTo 3
                            ' The entity name sets MODE, which is used as the stride through the
                            ' flat coordinate array below. Arcs branch off to the arc comparison.
                            If SelectionSet.Item(0).EntityName = "AcDb3dPolyline" Then
                                MODE = 2
                                vpoint(3) = 3
                            ElseIf SelectionSet.Item(0).EntityName = "AcDbPolyline" Then
                                MODE = 24
                                vpoint(2) = 2
                            ElseIf SelectionSet.Item(0).EntityName = "AcDbArc" Then
                                MODE = 3
                            End If
                            ' For an arc, each line with more than two points is compared through
                            ' the circle through its first three points. Centre and radius must
                            ' equal the arc's at single precision.
                            Select Case MODE
                                Case 3
                                    temp = SelectionSet.Item(0).center
                                    td = SelectionSet.Item(0).radius
                                    For i = 1 To tbreaknum
                                        With tbreak(i)
                                            If .numberofcoor > 2 Then
                                                Circle3Points(.Coorx(1), .Coory(1), .Coorx(2), .Coory(2), .Coorx(3), .Coory(3), x, y, par)
                                                If CSng(x) = temp.X And CSng(y) = temp.Y And CSng(par) = CSng(td) Then
                                                    aa = True
                                                    Exit For
                                                End If
                                            End If
                                        End With
                                    Next
                                    GoTo 2
                            End Select
                            'For each line,
                            ' - get the direction of it from the 'Direction' property
                            ' - get the coordinates (as a point3d array) through the 'coordinates' property
                            ' - get the total number of points
                            ' - call the AppendPoints() function for each line
                            temp = SelectionSet.Item(0).coordinates
                            dyata = UBound(temp)
                            ' Fills var (x) and tara (y) from index 1, rounded to 2 decimals.
                            ' Arrays start with two slots, and the handler grows them when t1 runs
                            ' past the end (unit 1). Reading past the coordinates (unit 2) ends
                            ' the loop through the handler.
                            For i = 0 To dyata Step MODE
                                Err.Clear()
                                unit = 1
                                t1 = t1 + 1
                                var(t1) = 0
                                tara(t1) = 0
                                para(t1) = 0

                                unit = 2

                                var(t1) = CSng(Math.Round(temp(i), 2))
                                tara(t1) = CSng(Math.Round(temp(i + 1), 2))

                                Select Case label
                                    Case 24

                                    Case 2
                                        para(t1) = temp(i + 2)

                                End Select
                            Next
                            t1 = t1
                        Else
                            GoTo 3
                        End If
                    Else
                        ' Selection is retried up to ten times. Escape (virtual key 27, high bit
                        ' set) cancels. Enter (13) or the right mouse button (2) sets counter to
                        ' 10 and ends the retries after the current selection.
                        If Not ACAD_GetActiveSelectionSet(SelectionSet) Then GoTo 3
                        SelectionSet.Clear()
                        acadapp.ActiveDocument.Utility.InitializeUserInput(128)
                        counter = 0
                        While 1
                            Err.Clear()
                            SelectionSet.SelectOnScreen(A1, A2)

                            If Lword = 0 Then
                                If (GetAsyncKeyState(27) And &H8000) <> 0 Then ' escape
                                    GoTo 3
                                ElseIf (CBool(GetAsyncKeyState(13)) Or CBool(GetAsyncKeyState(2))) Then
                                    counter = 10
                                End If
                                counter = counter + 1
                                If counter < 10 Then Continue While
                            End If
                            Exit While
                        End While


                        par = SelectionSet.count - 1
                        If par < 0 Then GoTo 3
                        ' EntityType 4 is handled as an arc through its centre and radius. Types
                        ' 24, 2 and 23 are read as coordinate lists with strides 2 and 3. Any
                        ' other type leaves MODE as it was.
                        temp = SelectionSet.Item(0).EntityType
                        Select Case temp
                            Case 4
                                temp = SelectionSet.Item(0).center
                                td = SelectionSet.Item(0).radius
                                For i = 1 To tbreaknum
                                    With tbreak(i)
                                        If .numberofcoor > 2 Then
                                            Circle3Points(.Coorx(1), .Coory(1), .Coorx(2), .Coory(2), .Coorx(3), .Coory(3), x, y, par)
                                            If CSng(x) = temp(0) And CSng(y) = temp(1) And CSng(par) = CSng(td) Then
                                                aa = True
                                                Exit For
                                            End If
                                        End If
                                    End With
                                Next
                                GoTo 2
                            Case 24
                                temp = SelectionSet.Item(0).coordinates
                                MODE = 2
                            Case 2, 23
                                temp = SelectionSet.Item(0).coordinates
                                MODE = 3
                        End Select
                        dyata = UBound(temp)
                        For i = 0 To dyata Step MODE
                            Err.Clear()
                            unit = 1
                            t1 = t1 + 1
                            var(t1) = 0
                            tara(t1) = 0
                            para(t1) = 0

                            unit = 2
                            var(t1) = temp(i)
                            tara(t1) = temp(i + 1)
                            Select Case temp
                                Case 24

                                Case 2
                                    para(t1) = temp(i + 2)

                            End Select
                        Next
4:
                        t1 = t1

                    End If
                    ' temp now holds the vertex count read from the entity.
                    temp = t1

                    unit = 0
                    ' A line is taken when it has exactly that many points and any one of its
                    ' vertices lies at the same position, at single precision, as the entity
                    ' vertex with the same index. i keeps the number of the line found.
                    For i = 1 To tbreaknum
                        With tbreak(i)
                            If .numberofcoor = temp Then
                                For counter = 1 To .numberofcoor
                                    If CSng(.Coorx(counter)) = CSng(var(counter)) Then
                                        If CSng(.Coory(counter)) = CSng(tara(counter)) Then

                                            aa = True
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If
                        End With
                        If aa Then Exit For
                    Next
2:
                    ' Selects only the matched line and shows it in the grid. i is the one-based
                    ' line number, so the list index is i - 1.
                    If aa Then
                        With lineslist
                            For counter = 0 To .Items.Count - 1
                                .SetSelected(counter, False)
                            Next
                            .SelectedIndex = i - 1
                            .SetSelected(.SelectedIndex, True)
                            updatebreakline(.SelectedIndex + 1)
                        End With
                        CoorGrid.Focus()

                    End If


            End Select
        End If
3:
        Exit Sub
98:
        ' Error 9 grows the array given by unit and retries. For unit 2 it stops reading
        ' coordinates instead. Other errors reset the mode box to plain editing.
        Select Case Err.Number

            Case 9

                Select Case unit
                    Case 0
                        ReDim Preserve currbreak.CoorName(y + 30)
                    Case 1
                        ReDim Preserve var(i + 10)
                        ReDim Preserve tara(i + 10)
                        ReDim Preserve para(i + 10)
                    Case 2

                        If BricscadVersion Then
                            GoTo 4
                        Else
                            GoTo 3

                        End If

                End Select
                Resume

        End Select
        modebox.SelectedIndex = 0
    End Sub



    ''' <summary>
    ''' Works out where picked points will be inserted. indx is the zero-based index of the point
    ''' before the insertion row, or -1 for an empty line, and tbreak_lastx/lasty receive that
    ''' point's coordinates. Errors are swallowed, leaving the values as far as they were set.
    ''' </summary>
    Private Sub InitPickLocateModeGrid(ByRef indx As Short, ByRef X() As Double, ByRef Y() As Double, ByRef tbreak_lastx As Double, ByRef tbreak_lasty As Double)
        Try
            If CoorGrid.row > CoorGrid.Rows Then CoorGrid.row = CoorGrid.Rows - 1
            ' On a grid with at most one data row, indx becomes Rows - 3: 0 after a single point,
            ' -1 when empty.
            If (CoorGrid.row = 1) And (CoorGrid.Rows <= 3) Then
                indx = CoorGrid.Rows - 3
            Else
                indx = CoorGrid.row - 1
            End If
            ' -1 means there is no previous point, so the sentinel -5000.55 tells drawing code not
            ' to draw a connecting segment.
            If indx = -1 Then
                tbreak_lastx = -5000.55
                tbreak_lasty = -5000.55
            Else
                CoorGrid.row = indx + 1
                tbreak_lastx = X(indx + 1)
                tbreak_lasty = Y(indx + 1)

                ' Rows whose point is still (0,0) have not been resolved, so the search steps back
                ' to the nearest real point. The grid row follows so that it stays one row after
                ' that point. Example: row 5 with point 5 at (0,0) falls back to point 4 and keeps
                ' row 5.
                If (tbreak_lastx = 0 And tbreak_lasty = 0) Then
                    Do While (tbreak_lastx = 0 And tbreak_lasty = 0)
                        indx = indx - 1
                        CoorGrid.row = indx + 2
                        tbreak_lastx = X(indx + 1)
                        tbreak_lasty = Y(indx + 1)
                    Loop
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a picked point at grid row indx + 1, moving later points down in both the grid and
    ''' currbreak. It then recomputes the insertion point and tbreak_lastx/lasty as
    ''' InitPickLocateModeGrid does, so the next pick continues from there.
    ''' </summary>
    Public Sub UpdateLocateModeGridBreak(ByVal indx As Short, ByVal Pname As String,
                                         ByVal pn() As Double)
        Dim p(2) As Double
        Dim PointsListRowIndex As Integer

        Try
            ' Looks up the picked coordinates pn by name in the point list and returns the point's
            ' x, y and height in p.
            AcadFunctions.FindPointInPontsList(pn, p, Pname, False, PointsListRowIndex)

            ' An "Extents" placeholder in the first cell is cleared before the real point is
            ' written.
            If CoorGrid.get_TextMatrix(1, 0) = "Extents" Then CoorGrid.set_TextMatrix(1, 0, "")

            lastx = pn(0)
            lasty = pn(1)
            CoorGrid.col = 0

            CoorGrid.row = indx + 1
            ' Scrolls the grid so the new row sits a few rows below the top.
            CoorGrid.TopRow = indx - 4
            CoorGrid.AddItem("", indx + 1)

            CoorGrid.Text = Pname
            CoorGrid.set_TextMatrix(CoorGrid.row, 3, CStr(p(0)))
            CoorGrid.set_TextMatrix(CoorGrid.row, 4, CStr(p(1)))

            If CoorGrid.row <> 1 Then
                CoorGrid.row = indx + 1
            End If

            ' The arrays are grown only when too short, to a length of max(indx+3, Rows-1), so the
            ' shift and the store below stay in range.
            If currbreak.Coorx.Length < Math.Max(indx + 3, CoorGrid.Rows - 1) Then
                ReDim Preserve currbreak.Coorx(Math.Max(indx + 2, CoorGrid.Rows - 2))
                ReDim Preserve currbreak.Coory(Math.Max(indx + 2, CoorGrid.Rows - 2))
                ReDim Preserve currbreak.CoorH(Math.Max(indx + 2, CoorGrid.Rows - 2))
                ReDim Preserve currbreak.CoorName(Math.Max(indx + 2, CoorGrid.Rows - 2))
            End If
            ' Shifts points from indx+1 onwards up by one. Example: indx 2 with five data rows
            ' after insertion moves old points 3 and 4 to 4 and 5, freeing slot 3.
            If indx >= 0 Then
                For i As Integer = CoorGrid.Rows - 2 To indx + 1 Step -1
                    currbreak.Coorx(i) = currbreak.Coorx(i - 1)
                    currbreak.Coory(i) = currbreak.Coory(i - 1)
                    currbreak.CoorH(i) = currbreak.CoorH(i - 1)
                    currbreak.CoorName(i) = currbreak.CoorName(i - 1)
                Next
            End If
            ' The new point takes slot indx+1, matching the grid row it was inserted at.
            currbreak.Coorx(indx + 1) = p(0)
            currbreak.Coory(indx + 1) = p(1)
            currbreak.CoorH(indx + 1) = p(2)
            currbreak.CoorName(indx + 1) = Pname

            ' Recomputed from the updated arrays, so the next pick continues after the point just
            ' placed.
            If CoorGrid.row > CoorGrid.Rows Then CoorGrid.row = CoorGrid.Rows - 1
            If (CoorGrid.row = 1) And (CoorGrid.Rows <= 3) Then
                indx = CoorGrid.Rows - 3
            Else
                indx = CoorGrid.row - 1

            End If
            If indx = -1 Then
                tbreak_lastx = -5000.55
                tbreak_lasty = -5000.55
            Else
                CoorGrid.row = indx + 1
                tbreak_lastx = currbreak.Coorx(indx + 1)
                tbreak_lasty = currbreak.Coory(indx + 1)

                If (tbreak_lastx = 0 And tbreak_lasty = 0) Then

                    Do While (tbreak_lastx = 0 And tbreak_lasty = 0)
                        indx = indx - 1
                        CoorGrid.row = indx + 2
                        tbreak_lastx = currbreak.Coorx(indx + 1)
                        tbreak_lasty = currbreak.Coory(indx + 1)
                    Loop
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ends a drawing interaction. Any grid content is checked and stored through Command7_Click,
    ''' without resolving recorded rows, and the mode box is reset even if that fails.
    ''' </summary>
    Public Sub ModeBoxClose()
        Try
            GridChanges = False
            If CoorGrid.get_TextMatrix(1, 0) <> "" Then Command7_Click() 'check and update currbreak
            modebox.SelectedIndex = 0
        Catch ex As Exception
            modebox.SelectedIndex = 0
        End Try
    End Sub

    ''' <summary>
    ''' Saves all breaklines. Dis files are written as fixed 60-character lines, numbered in one run
    ''' across all lines. Filter 3 (Dis IDAN, topography only) uses other columns and no padding.
    ''' Filter 2 is passed to savetbreak in the native format. An existing Dis file needs
    ''' confirmation, and Cancel returns to the dialog.
    ''' </summary>
    Private Sub Saveas_button_Click()
        Dim choice As Short
        Dim parameters As GeneralParameters.Parameters
        Dim CurrentCamera1 As Integer
        Dim counter As Integer
        On Error GoTo 4
        GlobalParams.generalParam.readparameters(parameters)
1:
        SaveFileDialog1.Title = "Save As breaklines file"
        Select Case SenderCheck.CheckState 'sender 0->topography, 1->Design
            Case CheckState.Unchecked
                SaveFileDialog1.Filter = "Dis files (*.Dis)|*.dis|Tbl files (*.Tbl)|*.tbl|Dis IDAN (*.Dis)|*.dis"
            Case CheckState.Checked
                SaveFileDialog1.Filter = "Dis files (*.Dis)|*.dis|Dbl files (*.Dbl)|*.dbl"
        End Select

        SaveFileDialog1.FileName = lastFileName
        SaveFileDialog1.InitialDirectory = lastDirect
        SaveFileDialog1.FilterIndex = 1
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Both Dis variants are written to a .Dis name, whatever extension was typed.
            If (SaveFileDialog1.FilterIndex = 1) Or (SaveFileDialog1.FilterIndex = 3) Then
                Dim i, k As Short
                Dim TempStr, B, files As String
                files = cut_point(SaveFileDialog1.FileName) & ".Dis"
                lastFileName = SaveFileDialog1.FileName
                lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
                ' Opening the file for input checks whether it exists. A missing file raises error
                ' 53, which resumes at label 2 and writes it without asking.
                FileOpen(1, files, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                FileClose(1)
                choice = MsgBox(convertstring("File name already exist!, overwrite?", parameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", parameters.lang))
                If choice = MsgBoxResult.Cancel Then GoTo 1

2:
                FileClose(1)
                Cursor.Current = Cursors.WaitCursor
                printstatus(convertstring("Creating file...", parameters.lang), -1)
                FileOpen(1, files, OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                ' counter is not reset between lines, so points are numbered 1..N across the whole
                ' file, and column 43 (41 for filter 3) tells the lines apart.
                For k = 1 To tbreaknum
                    With tbreak(k)
                        For i = 1 To .numberofcoor
                            B = Space(60)
                            counter = counter + 1
                            ' The point number is right-aligned in columns 1-6. Example: 7 becomes
                            ' "     7".
                            TempStr = VB.Left(Trim(Str(counter)), 6)
                            If Len(TempStr) < 6 Then TempStr = Space(6 - Len(TempStr)) & TempStr
                            Mid(B, 1, 6) = TempStr
                            If SaveFileDialog1.FilterIndex = 1 Then

                                ' Standard Dis layout: X right-aligned in columns 11-20, Y in
                                ' 21-30, height in 32-40, and the line number left-aligned from
                                ' column 43. This matches the default import columns in
                                ' load_Click.
                                TempStr = makestring(.Coorx(i), False)
                                TempStr = Space(10 - Len(TempStr)) & TempStr
                                Mid(B, 11, 10) = TempStr

                                TempStr = makestring(.Coory(i), False)
                                TempStr = Space(10 - Len(TempStr)) & TempStr
                                Mid(B, 21, 10) = TempStr

                                TempStr = makestring(.CoorH(i), False)
                                TempStr = Space(9 - Len(TempStr)) & TempStr
                                Mid(B, 32, 9) = TempStr

                                TempStr = Trim(Str(k))
                                TempStr = TempStr & Space(5 - Len(TempStr))
                                Mid(B, 43, 5) = TempStr
                            Else

                                ' Filter 3 places the values unpadded at columns 11, 21 and 31,
                                ' with the line number from column 41. Mid replaces at most the
                                ' field width, so the 60-character line keeps its length.
                                TempStr = makestring(.Coorx(i), False)
                                Mid(B, 11, 10) = TempStr

                                TempStr = makestring(.Coory(i), False)
                                Mid(B, 21, 10) = TempStr

                                TempStr = makestring(.CoorH(i), False)
                                Mid(B, 31, 9) = TempStr

                                TempStr = Trim(Str(k))
                                TempStr = TempStr & Space(5 - Len(TempStr))
                                Mid(B, 41, 5) = TempStr
                            End If
                            PrintLine(1, B)

                        Next i
                    End With
                Next k

                FileClose(1)

            ElseIf SaveFileDialog1.FilterIndex = 2 Then
                ' Native format: the extension is forced to .tbl or .dbl to match the mode before
                ' savetbreak is called.
                Select Case SenderCheck.CheckState 'sender 0->topography, 1->Design
                    Case CheckState.Unchecked
                        ' The chosen name is given this extension before savetbreak writes
                        ' it.
                        SaveFileDialog1.FileName = cut_point(SaveFileDialog1.FileName) & ".tbl"
                    Case CheckState.Checked
                        SaveFileDialog1.FileName = cut_point(SaveFileDialog1.FileName) & ".dbl"
                End Select
                savetbreak(0, SaveFileDialog1.FileName)
            End If
        End If


3:
        Cursor.Current = Cursors.Default

        Exit Sub
4:

        ' Error 32755 ends without saving. Error 53 (no existing file) goes on to write it.
        Select Case Err.Number


            Case 32755


                Resume 3
            Case 53
                Resume 2

        End Select
    End Sub

    ''' <summary>
    ''' Opens the filtering pane for the current mode. It creates an EditFiltA form docked next to
    ''' PanesRight the first time and only selects it afterwards. LastDisName gives the filter the
    ''' highest dis number in use.
    ''' </summary>
    Private Sub SSCommand1_Click()
        Dim Pvalue, cpvalue As Object
        Dim parameters As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(parameters)

        ' The mode is taken from the translated title of the right pane.
        If PanesRight.Title = convertstring("Topography Lines", parameters.lang) Then
            currentFilterType = GlobalEnums.FilterType.TopoLines
        Else
            currentFilterType = GlobalEnums.FilterType.DesignLines
        End If

        ' Only the last line in tbreak is checked for points. When it has none, LastDisName is 0
        ' without scanning the other lines.
        cpvalue = UBound(tbreak)
        Pvalue = tbreak(cpvalue).numberofcoor
        If Pvalue > 0 Then
            LastDisName = FindLastDis()
        Else
            LastDisName = 0
        End If
        If PanesRightFilt Is Nothing Then
            EditFilt = New EditFiltA

            GlobalPanesHandleFilt = EditFilt.Handle.ToInt32

            EditFilt.Show()

            PanesRightFilt = ew.DockingPaneManager.CreatePane(2, 179, 170, XtremeDockingPane.DockingDirection.DockLeftOf, Nothing)
            PanesRightFilt.Title = convertstring("Filtering", parameters.lang)
            PanesRightFilt.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            PanesRightFilt.AttachTo(PanesRight)
        Else
            PanesRightFilt.Select()
        End If

    End Sub
    ''' <summary>
    ''' Returns the highest number after a "dis" prefix, in any case, over all point names. Example:
    ''' Dis5, dis12 and Disx give 12. A name of three characters or fewer is skipped.
    ''' </summary>
    Function FindLastDis() As Single

        Dim i, j As Single
        Dim found As String
        On Error GoTo Err_

        FindLastDis = 0
        For i = 1 To UBound(tbreak)
            For j = 1 To tbreak(i).numberofcoor
                found = tbreak(i).CoorName(j)
                ' The numeric check comes before the prefix check, and both are case-insensitive
                ' through LCase only on the prefix.
                If Len(found) > 3 AndAlso IsNumeric(Mid(found, 4, Len(found) - 3)) Then
                    If LCase(Mid(found, 1, 3)) = "dis" Then
                        If PortVal(Mid(found, 4, Len(found) - 3)) > FindLastDis Then FindLastDis = PortVal(Mid(found, 4, Len(found) - 3))
                    End If
                End If
            Next j
        Next i

        Exit Function
' An error, such as a line whose name array is shorter than its count, returns the highest value
' found so far.
Err_:

        Exit Function
    End Function

    ''' <summary>
    ''' Shows the current line's radii in the drawing through showpolylinerad, with mode 1 for
    ''' topography and 2 for design. The point count is the number of data rows.
    ''' </summary>
    Private Sub SSCommand2_Click()
        If SenderCheck.CheckState = CheckState.Unchecked Then
            showpolylinerad(currbreak.Coorx, currbreak.Coory, currbreak.Coorrad, CoorGrid.Rows - 2, 1)
        Else
            showpolylinerad(currbreak.Coorx, currbreak.Coory, currbreak.Coorrad, CoorGrid.Rows - 2, 2)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether breakline Index has a point below the height in MessageForm's height-factor
    ''' box (Op2 False) or above it (Op2 True). Points exactly at that height never count, and any
    ''' error returns False.
    ''' </summary>
    Public Function CheckLineZ(ByRef Index As Short, ByRef Op2 As Boolean) As Boolean
        On Error GoTo Code

        Dim index_p As Short
        Dim totalH As Short
        Dim topH As Single

        ' The threshold is read from the text box each call, through PortVal.
        topH = PortVal(MessageForm.txtHeightFactor)
        totalH = tbreak(Index).numberofcoor
        For index_p = 1 To totalH
            ' Stops at the first point that crosses the threshold.
            If tbreak(Index).CoorH(index_p) < topH And Op2 = False Then
                CheckLineZ = True
                Exit Function
            ElseIf tbreak(Index).CoorH(index_p) > topH And Op2 = True Then
                CheckLineZ = True
                Exit Function
            End If
        Next index_p
        CheckLineZ = False
        Exit Function
Code:
        CheckLineZ = False
    End Function
    ''' <summary>
    ''' Asks for a height difference and adds it to the points of the selected lines, then marks the
    ''' mode's breakline layer for redrawing.
    ''' </summary>
    Private Sub AddDHtoBreaklines()
        Dim dHInput As String
        Dim dH_ As Single


        On Error GoTo code
        dHInput = InputBox("Enter dH:", "Add dH to selected lines")
        dH_ = PortVal(dHInput)
        ' An entry that PortVal reads as 0 changes nothing and marks no layer.
        If dH_ = 0 Then Exit Sub
        ' Both modes change the lines the same way. Only the layer marked for redrawing differs.
        Select Case SenderCheck.CheckState
            Case CheckState.Unchecked
                AddDHtoLines(dH_)
                cil(LayersName("Topobreak")) = True
            Case CheckState.Checked
                AddDHtoLines(dH_)
                cil(LayersName("Designbreak")) = True
        End Select

        Exit Sub
code:

        Exit Sub

    End Sub


    ''' <summary>
    ''' Adds deltaH to every point of the selected lines, except points that hold -5000 or 0 as
    ''' no height. The selection is read from the Tbreakline instance.
    ''' </summary>
    Private Sub AddDHtoLines(ByRef deltaH As Single)
        On Error GoTo Code

        Dim k, l As Integer
        With Tbreakline
            For l = 1 To tbreaknum
                ' List index l - 1 is line l.
                If .lineslist.GetSelected(l - 1) Then
                    For k = 1 To tbreak(l).numberofcoor

                        ' Example: 12.5 with deltaH 0.3 becomes 12.8, while a point holding 0 or
                        ' -5000 stays as it is.
                        If tbreak(l).CoorH(k) <> -5000 And tbreak(l).CoorH(k) <> 0 Then tbreak(l).CoorH(k) = tbreak(l).CoorH(k) + deltaH

                    Next k
                End If
            Next
        End With
        Exit Sub

Code:

        Exit Sub

    End Sub
    ''' <summary>
    ''' Builds a report of the lines selected in lineslist. Each selected line goes into
    ''' DISbreaklines from index 1, with Main set to its line number. eworks.DBreakLinesGeom fills
    ''' its sides, and greport is shown when at least one line was selected.
    ''' </summary>
    Private Sub DesignLinesReport()
        On Error GoTo Code
        Dim x As Integer
        Dim nobreaklines As Integer
        Dim DISbreaklines() As breakline_type
        Dim NumOfBreaklines As Integer

        nobreaklines = 0

        ' An empty list gives no report.
        If Not lineslist.Items.Count > 0 Then Exit Sub

        For x = 1 To lineslist.Items.Count
            If lineslist.GetSelected(x - 1) Then
                nobreaklines += 1
                ReDim Preserve DISbreaklines(nobreaklines)
                DISbreaklines(nobreaklines) = tbreak(x)
                With DISbreaklines(nobreaklines)
                    .Main = x
                End With
                ' sideS and NumSides are filled per line before the report is built, since
                ' BreakLinesReport receives the array.
                eworks.DBreakLinesGeom(DISbreaklines(nobreaklines), DISbreaklines(nobreaklines).sideS, _
                    DISbreaklines(nobreaklines).NumSides)
            End If
        Next

        NumOfBreaklines = nobreaklines
        ' loader is set to 23 before greport is shown.
        If NumOfBreaklines > 0 Then
            BreakLinesReport(DISbreaklines, NumOfBreaklines)
            loader = 23
            VB6.ShowForm(greport, 0, Me)
            greport.Listnew.Focus()
        End If

' The normal path also falls through to this label, so errors and success both end here without a
' message.
Code:

        Exit Sub

    End Sub

    ''' <summary>
    ''' Dispatches the upper toolbar by item name. On Error Resume Next lets a failing action end
    ''' without an error dialog.
    ''' </summary>
    Private Sub ToolTBreakUp_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolTBreakUp.ItemClicked
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "Filter"

                SSCommand1_Click()
            Case "Status"

                ' Unlike SSCommand1_Click, this compares with the untranslated title to choose the
                ' options page.
                If PanesRight.Title = "Topography Lines" Then
                    Menu_Options_Selected = 303
                Else
                    Menu_Options_Selected = 403
                End If
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "Delete"

                Command6_Click()
            Case "Sete"

                Command7_Click()
            Case "GetT"

                cmdGetTopo_Click()
            Case "GetD"

                cmdGetDesign_Click()

        End Select

    End Sub

    ''' <summary>
    ''' Dispatches the lower toolbar: new, load, save, delete, show radii, report and add dH.
    ''' </summary>
    Private Sub ToolTBreakBottom_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolTBreakBottom.ItemClicked

        Select Case e.ClickedItem.Name
            Case "NewL"
                command8_Click()
            Case "LoadL"
                load_Click()
            Case "SaveL"
                Saveas_button_Click()
            Case "DeleteButtom"
                Command3_Click()
            Case "ShowL"
                SSCommand2_Click()
            Case "Report"

                DesignLinesReport()
            Case "dh"

                AddDHtoBreaklines()

        End Select

    End Sub

    ''' <summary>
    ''' Saves all lines through savetbreak with an empty file name whenever the form closes,
    ''' whatever the reason.
    ''' </summary>
    Private Sub TbreaklineA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Cursor.Current = Cursors.WaitCursor
        checker(34) = False
        savetbreak(0, "")
        Cursor.Current = Cursors.Default


    End Sub

    Private Sub Report_Click(sender As Object, e As EventArgs) Handles Report.Click

    End Sub

    ''' <summary>
    ''' Handles Enter in the point grid. It resolves the typed name into one or more points, inserts
    ''' them in the grid and currbreak at the current row, and draws segments from the previous
    ''' point. It then moves to the next entry row. With a14 set, the whole entry is handed to
    ''' a14keydown_press_grid. Escape does nothing.
    ''' </summary>
    Private Sub CoorGrid_KeyPressEvent(Sender As Object, e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles CoorGrid.KeyPressEvent
        On Error GoTo err_
        Dim Mlist As List(Of MyTopo.TDpoints)

        Select Case SenderCheck.CheckState 'sender 0->topography, 1->Design
            Case CheckState.Unchecked
                Mlist = MyTopo.Tpontslist
            Case CheckState.Checked
                Mlist = MyTopo.Dpontslist
        End Select

        Dim HM As Boolean
        ' This replaces the err_ handler, so from here on errors go to label 2.
        On Error GoTo 2

        Dim y, TEMPY As Object
        Dim ex, ey, Varok As Short
        Dim B As String
        Dim TOTAL_SIDE As Ebordertype
        Dim PSD1 As Double, PSD2 As Double

        Select Case e.KeyAscii
            Case 13
                ' The entry is read from the last data row, or from any row while CellEmpty marks
                ' an entry still pending. Otherwise there is nothing to resolve and only the row
                ' movement below runs.
                If CoorGrid.row = CoorGrid.Rows - 2 Then 'when flag is false
                    B = Trim(CoorGrid.get_TextMatrix(CoorGrid.row, 0))
                Else
                    'flag = False When arrives at the last row
                    If CellEmpty Then
                        B = Trim(CoorGrid.get_TextMatrix(CoorGrid.row, 0))
                    Else
                        B = ""
                    End If
                End If
                If B = "" Then
                    Exit Select
                Else

                    ' a14keydown_press_grid updates the grid and arrays itself. HM tells whether
                    ' the line must then be checked by Command7_Click.
                    If a14 Then

                        'the updates of the corresponding grids are made inside the function
                        AcadFunctions.a14keydown_press_grid(CoorGrid, currbreak.Coorx, currbreak.Coory, _
                                                               currbreak.CoorH, currbreak.CoorName, tbreak_lastx, tbreak_lasty, _
                                                               Mlist, HM)
                        If HM Then Command7_Click() 'check and update currbreak

                        Exit Sub
                    Else
                        Dim [Type] As Boolean
                        Dim Compart, counter, pockat As Short
                        Dim Deltax, DeltaY, TempY_V As Object
                        Cursor.Current = Cursors.WaitCursor


                        ' Star and code entries can produce several points, so Command7_Click is
                        ' run afterwards. From-to entries are not followed by a check.
                        If VB.Left(B, 1) = "*" Or VB.Right(B, 1) = "*" Then
                            analyzeSTAR(B, TOTAL_SIDE, Mlist)
                            HM = True
                        Else
                            If UCase(VB.Left(B, 2)) = "C:" Then
                                analyzeCODE(B, TOTAL_SIDE, Mlist)
                                HM = True
                            Else

                                analyzeFROMTO(B, TOTAL_SIDE, Mlist, PSD1, PSD2)
                                HM = False
                            End If
                        End If

                        ' No points found: the entry is cleared on row 1 or its row removed, and
                        ' the pending flag is reset.
                        If TOTAL_SIDE.num = 0 Then
                            If CoorGrid.row = 1 Then
                                CoorGrid.set_TextMatrix(1, 0, "")
                            Else
                                CoorGrid.RemoveItem(CInt(CoorGrid.row))
                            End If

                            CoorGrid.Focus()
                            Cursor.Current = Cursors.Default
                            If CellEmpty = True Then CellEmpty = Not CellEmpty 'False

                            Exit Sub
                        Else
                            y = TOTAL_SIDE.num
                        End If


                        ' The segment drawing starts from the point just above the entry row, or
                        ' from the sentinel when the entry is on row 1.
                        TempY_V = CoorGrid.row - 2
                        If TempY_V = -1 Then
                            tbreak_lastx = -5000.55
                            tbreak_lasty = -5000.55
                        Else
                            tbreak_lastx = currbreak.Coorx(TempY_V + 1)
                            tbreak_lasty = currbreak.Coory(TempY_V + 1)
                        End If
                        ' pockat is the row each found point is inserted at. It moves down after
                        ' each insert, so the points keep their order.
                        pockat = CoorGrid.row
                        For ex = 1 To y
                            Varok = CoorGrid.Rows - 2
                            With TOTAL_SIDE.points(ex)
                                ' Existing points from pockat on are shifted up one in all four
                                ' arrays before each insert. The error handler grows the arrays
                                ' when the shift runs past their end.
                                For ey = Varok - 1 To pockat Step -1

                                    currbreak.Coorx(ey + 1) = currbreak.Coorx(ey)
                                    currbreak.Coory(ey + 1) = currbreak.Coory(ey)
                                    currbreak.CoorH(ey + 1) = currbreak.CoorH(ey)
                                    currbreak.CoorName(ey + 1) = currbreak.CoorName(ey)
                                Next
                                ' The grid row and the array slot both take the new point at
                                ' pockat, keeping grid row k and array index k as the same point.
                                CoorGrid.AddItem(Trim(.Name), pockat)
                                currbreak.CoorName(pockat) = Trim(.Name)
                                currbreak.Coorx(pockat) = .X
                                currbreak.Coory(pockat) = .Y
                                currbreak.CoorH(pockat) = .h

                                ' No segment is drawn for the first point of an empty line, where
                                ' the last point is the sentinel.
                                If Not (tbreak_lastx = -5000.55) And Not (tbreak_lasty = -5000.55) Then
                                    CurrentPolyline(tbreak_lastx, tbreak_lasty, .X, .Y)
                                End If
                                tbreak_lastx = .X
                                tbreak_lasty = .Y
                                pockat = pockat + 1
                            End With
                        Next ex

                        CellEmpty = False
                        CoorGrid.Focus()
                        ' After the inserts, the typed entry has been pushed down to row pockat
                        ' and is removed. Example: an entry on row 3 giving two points inserts
                        ' rows 3 and 4, and removes the entry from row 5.
                        CoorGrid.RemoveItem(CInt(pockat))
                        CoorGrid.row = CoorGrid.Rows - 2

                        If HM = True Then
                            Command7_Click() 'check and update currbreak

                        End If
                        Cursor.Current = Cursors.Default

                    End If
                End If
                CoorGrid.Focus()

                ' On the last data row a blank row is added and the cursor moves down one. On
                ' other rows CellEmpty is toggled, and an empty row is inserted at the cursor when
                ' no entry was pending.
                If CoorGrid.row = CoorGrid.Rows - 2 Then
                    CoorGrid.AddItem("", 0)
                    CoorGrid.row = CoorGrid.row + 1
                    Flag = False
                Else
                    If CellEmpty = False Then
                        CoorGrid.AddItem("", CoorGrid.row)
                        CellEmpty = Not CellEmpty
                    Else
                        CellEmpty = Not CellEmpty 'False
                    End If
                End If
                CoorGrid.Focus()

            Case 27
                Exit Sub
        End Select

Exit Sub

2:
        Select Case Err.Number
            ' Errors 9 and 91 grow the four arrays to the data-row count plus 50 and retry. Other
            ' errors only restore the cursor.
            Case 9, 91


                ReDim Preserve currbreak.Coorx(Varok + 50)
                ReDim Preserve currbreak.Coory(Varok + 50)
                ReDim Preserve currbreak.CoorH(Varok + 50)
                ReDim Preserve currbreak.CoorName(Varok + 50)
                Resume
            Case Else
                Cursor.Current = Cursors.Default

        End Select


Exit Sub
err_:

    End Sub



    End Class

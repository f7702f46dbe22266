' Builds and places the coordinates report, and drives the Coordeal text boxes that edit rows of
' currentCoorList. CoordinatesReport writes a fixed-width table line by line through
' geom.greportaddnew and then opens greport. LocateTableOnDWG requires the project's .rptn file,
' counts its lines to size the table, and lets the user pick where eworks.topo_dxftable draws it.
' The six Coordeal boxes each share one TextChanged, one KeyDown and one KeyPress path, tagged by
' CooldealType. These copy edits into the focused list row and then into currentPointsList through
' MyTopo.UpdateRowToTDlist. Block-mode edits over many rows are logged to a random-access undo
' file chosen per surface, with its record counter kept in tundoc or dundoc.
Imports System.IO
Imports GlobalStructures

Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only in blocks mode. Above 10000 list items the user must press OK before
    ''' GeneralFiltering.ScanBlocksInDrawing runs, so 10000 items run at once while 10001 prompt
    ''' first. Cancel leaves everything as it was.
    ''' </summary>
    Private Sub UpdateBlocksRotation()
        Dim myParameters As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(myParameters)
            If myParameters.Topo_Blocks_Mode = True Then
                If currentCoorList.Items.Count > 10000 Then
                    ' Each sentence goes through convertstring separately with the language
                    ' setting and the results are joined with line feeds.
                    Dim res As Short = MsgBox(convertstring("According to the current size of project,", myParameters.lang) & vbLf & convertstring("Updating the block's rotation will need a lot of system's resources", myParameters.lang) &
                                              vbLf & convertstring("and therefore might take a long time.", myParameters.lang) & vbLf & convertstring("Press 'OK' to continue or 'Cancel' to abort.", myParameters.lang), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, AppVerName)
                    If res = vbOK Then
                        GeneralFiltering.ScanBlocksInDrawing(currentCoorList, 1)
                    End If
                Else
                    GeneralFiltering.ScanBlocksInDrawing(currentCoorList, 1)
                End If
            End If
    End Sub

    ''' <summary>
    ''' Adds report lines in a fixed order: a blank 85-character line, the title, a border, the
    ''' column header, a border, one row per point written, an optional not-found notice, a closing
    ''' border, a blank line and a *** line. It then shows greport. Every greportaddnew result is
    ''' checked, and a False result ends the method without showing the report. Runtime errors jump
    ''' to Err_Secure.
    ''' </summary>
    Private Sub CoordinatesReport()
        Dim myParameters As GeneralParameters.Parameters
        Dim i As Integer
        Dim s1 As String
        Dim s15 As String
        Dim found As Boolean
        On Error GoTo err_

        GlobalParams.generalParam.readparameters(myParameters)
        ' Deletes an existing .rptn for the project before any line is added; LocateTableOnDWG
        ' refuses to run while that file is absent.
        If Dir$(project & ".rptn") <> "" Then File.Delete(project & ".rptn")
        Dim myStr As String = Space(85)
        Dim greportaddnewValue As Boolean = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub
        myStr = Space(85)
        ' lang 1 selects the Hebrew title, header and not-found text; any other value uses
        ' English. The Mid$ statement overwrites characters in place and never changes the
        ' 85-character length of myStr.
        If myParameters.lang = 1 Then
            Mid$(myStr, 1, 30) = "רשימת נקודות טופוגראפיה"
            s15 = "לא נמצאו נקודות טופוגראפיה"
        Else
            Mid$(myStr, 1, 30) = "COORDINATES"
            s15 = "No topography points found"
        End If
        greportaddnewValue = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub
        myStr = Space(85)
        Mid$(myStr, 1) = "+---------------------------------------------------------------------+"

        greportaddnewValue = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub

        If Not myParameters.lang = 1 Then
            myStr = "|   REFERENCE   |     EAST     |    NORTH     |  ELEVATION  |  CODES  |"
        Else
            myStr = "|   Z   |       Y      |        X     |          No         |   קוד   |"
        End If
        greportaddnewValue = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub
        Mid$(myStr, 1) = "+---------------------------------------------------------------------+"
        greportaddnewValue = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub
        ' Row template of 71 characters with bars at positions 1, 17, 32, 47, 61 and 71. The Mid$
        ' writes below stay inside the columns: name 2-16, X 20-30, Y 34-44, height 49-56, code
        ' 64-68. Longer values are cut off rather than spilling into the next column.
        s1 = "|               |              |              |             |         |"
        ' The loop runs over currentPointsList, but the test below reads currentCoorList.Items(i)
        ' for every i because VB's Or and And do not short-circuit. The list view must therefore
        ' hold at least as many items as currentPointsList. With Block_mode checked, only rows
        ' selected in the list view are reported.
        For i = 0 To currentPointsList.Count - 1
            myStr = s1
            If Block_mode.CheckState = CheckState.Unchecked Or (Block_mode.CheckState = CheckState.Checked And currentCoorList.Items(i).Selected) Then
                ' The findn, findx, findY, findh and gCOD values used below are read right after
                ' CoorFindFromList runs for this point.
                CoorFindFromList(currentPointsList(i))
                Mid$(myStr, 2, 15) = findn
                ' A point whose X equals -5000.555 gets no row at all. Otherwise the row carries
                ' as many fields as are present: Y only if it is not -5000.555, and height and
                ' code only when Y is present and the height is not -5000. For example, a point
                ' with X and Y but height -5000 shows name, east and north with empty elevation
                ' and code cells.
                If findx <> -5000.555 Then
                    found = True
                    Mid$(myStr, 20, 11) = makeC(findx)
                    If findY <> -5000.555 Then
                        Mid$(myStr, 34, 11) = makeC(findY)
                        If findh <> -5000.0! Then
                            Mid$(myStr, 49, 8) = makeC(findh)
                            Mid$(myStr, 64, 5) = gCOD
                        End If
                    End If
                    greportaddnewValue = geom.greportaddnew(myStr)
                    If greportaddnewValue = False Then Exit Sub
                End If
            End If
        Next i
        ' found starts False, so when no point produced a row, a single padded notice stands in
        ' for the table body.
        If found = False Then
            myStr = "      " & s15 & "      "
            greportaddnewValue = geom.greportaddnew(myStr)
            If greportaddnewValue = False Then Exit Sub
        End If
        myStr = "+---------------------------------------------------------------------+"
        greportaddnewValue = geom.greportaddnew(myStr)
        If greportaddnewValue = False Then Exit Sub
        greportaddnewValue = geom.greportaddnew(" ")
        If greportaddnewValue = False Then Exit Sub
        greportaddnewValue = geom.greportaddnew("***")
        If greportaddnewValue = False Then Exit Sub
        loader = 22
        ' ShowForm with style 0 shows greport modeless with this form as owner, and focus then
        ' moves to its Listnew list.
        Microsoft.VisualBasic.Compatibility.VB6.Support.ShowForm(greport, 0, Me)
        greport.Listnew.Focus()
        Exit Sub
err_:
        Err_Secure()
    End Sub

    ''' <summary>
    ''' Needs the report from CoordinatesReport. It reads the project's .rptn file only to check the
    ''' title and count lines, then sizes the table from that count and the drawing scale. If
    ''' AcadFunctions.a14tablepick returns True, it draws the table on the TopoTable layer through
    ''' eworks.topo_dxftable. Results are passed through the shared tabh, tabw, tabX and tabY
    ''' values.
    ''' </summary>
    Private Sub LocateTableOnDWG()
        Dim myParameters As GeneralParameters.Parameters
        Dim a1 As String
        Dim myScale As Single
        Dim s As Single
        Dim x1 As Single
        GlobalParams.generalParam.readparameters(myParameters)
        On Error GoTo err_
        If Dir$(project & ".rptn") = "" Then
            MsgBox("Create Coordinates report first!", MsgBoxStyle.Exclamation, AppVerName)
            Exit Sub
        End If

        ' When the GeneralEW layer has no scale index (below 1), scale_check derives a scale from
        ' the width and height of EXTENTS_MAX; otherwise that index picks a value from scale_c.
        If layersScaleIndex(CInt(LayersName("GeneralEW"))) < 1 Then
            myScale = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            myScale = scale_c(layersScaleIndex(CInt(LayersName("GeneralEW"))))
        End If
        ' s is 0.004 of the scale and x1, 1.5 times s, is the height given to each report line.
        ' For a scale of 500, s = 2 and x1 = 3, so a 40-line file gives tabh = 120 and tabw = 140.
        s = CSng(myScale * 0.004)
        x1 = CSng(s * 1.5)
        tabh = 0.0#

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' File number 1 is closed first so an earlier open use of that number does not make
        ' FileOpen fail.
        FileSystem.FileClose(1)
        FileSystem.FileOpen(1, project & ".rptn", OpenMode.Input, OpenAccess.Default)
        Do While EOF(1) = False

            ' tabh counts the lines read. The second line must match one of the two report titles;
            ' otherwise the file is closed and the method stops without drawing.
            a1 = LineInput(1)
            tabh = tabh + 1.0

            If tabh = 2.0# Then
                If Mid(a1, 1, 30) <> "COORDINATES" And Mid(a1, 1, 30) <> "רשימת נקודות טופוגראפיה" Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox(convertstring("No report has been computed", myParameters.lang), MsgBoxStyle.Information, "Error message")
                    FileSystem.FileClose(1)
                    Exit Sub
                End If
            End If
        Loop
        FileSystem.FileClose(1)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Converts the line count into drawing units; the width is fixed at 70 units of s whatever
        ' the line lengths are.
        tabh = tabh * x1
        tabw = 70 * s
        If AcadFunctions.a14tablepick(tabX, tabY) Then
            Dim tl As Short = CShort(LayersName("TopoTable"))
            eworks.topo_dxftable(tl)
        End If
        Exit Sub
err_:
        ' Error 53 is VB's file-not-found error, reported here as no report computed with the
        ' cursor restored. Any other error goes to Err_Secure.
        If Err.Number = 53 Then
            MsgBox(convertstring("No report has been computed", myParameters.lang), MsgBoxStyle.Information, "Error message")
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        Else
            Err_Secure()
        End If

    End Sub
    Private Sub FilterCoordinatesText()
        GeneralFiltering.Filter_Text_Standard_Mode(Me.currentSurface)
    End Sub

    ''' <summary>
    ''' The shared TopographySurface.SecScaleFormsender is 1 only while the modal TopoNewCoorSystem
    ''' dialog is open, and is set back to 0 once it has been closed and disposed.
    ''' </summary>
    Private Sub NewCoordinatesSystem()
        On Error GoTo err_
        TopographySurface.SecScaleFormsender = 1
        Dim TopoNewCoorSystem_frm As New TopoNewCoorSystem
        TopoNewCoorSystem_frm.Text = "New coordinates system"
        TopoNewCoorSystem_frm.ShowDialog()
        TopoNewCoorSystem_frm.Dispose()
        TopographySurface.SecScaleFormsender = 0
        Exit Sub
err_:
        Err_Secure()

    End Sub
    ''' <summary>
    ''' The six TextChanged handlers differ only in the CooldealType they pass, which tells
    ''' CoordealTextChanged which column of the focused row to update.
    ''' </summary>
    Private Sub CoordealName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealName.TextChanged
        CoordealTextChanged(CooldealType.Name)
    End Sub

    Private Sub CoordealX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealX.TextChanged
        CoordealTextChanged(CooldealType.X)
    End Sub

    Private Sub CoordealY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealY.TextChanged
        CoordealTextChanged(CooldealType.Y)
    End Sub

    Private Sub CoordealZ_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealZ.TextChanged
        CoordealTextChanged(CooldealType.Z)
    End Sub

    Private Sub CoordealCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealCode.TextChanged
        CoordealTextChanged(CooldealType.Code)
    End Sub

    Private Sub CoordealAngle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordealAngle.TextChanged
        CoordealTextChanged(CooldealType.Angle)
    End Sub

    ''' <summary>
    ''' Each KeyDown handler narrows e.KeyCode to Short and passes e along so CoordealKeyDown can
    ''' set SuppressKeyPress.
    ''' </summary>
    Private Sub CoordealName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealName.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Name, e)
    End Sub

    Private Sub CoordealX_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealX.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.X, e)
    End Sub

    Private Sub CoordealY_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealY.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Y, e)
    End Sub

    Private Sub CoordealZ_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealZ.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Z, e)
    End Sub

    Private Sub CoordealCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealCode.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Code, e)
    End Sub

    Private Sub CoordealAngle_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoordealAngle.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Angle, e)
    End Sub

    ''' <summary>
    ''' The KeyPress handlers pass the character code from Asc(e.KeyChar) together with the field
    ''' tag to CoordealKeyPress.
    ''' </summary>
    Private Sub CoordealName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealName.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Name)
    End Sub

    Private Sub CoordealX_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealX.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.X)
    End Sub

    Private Sub CoordealY_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealY.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Y)
    End Sub

    Private Sub CoordealZ_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealZ.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Z)
    End Sub

    Private Sub CoordealCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealCode.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Code)
    End Sub

    Private Sub CoordealAngle_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealAngle.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Angle)
    End Sub
    ''' <summary>
    ''' Copies one editor box into the focused row of currentCoorList, writes the old row for undo
    ''' and syncs currentPointsList. It does nothing while CoorDealNotChange is set or Block_mode is
    ''' checked. Any exception, such as an empty list when item 0 is forced to take focus, is
    ''' swallowed and leaves the row unchanged.
    ''' </summary>
    Private Sub CoordealTextChanged(ByVal coordealType As CooldealType)
        If Me.CoorDealNotChange Then Exit Sub

        Dim lastString, coorDealString As String
        Try
            ' Falls back to the first row when no row is focused so the comparison below has a row
            ' to work on.
            If Me.currentCoorList.FocusedItem Is Nothing Then Me.currentCoorList.Items.Item(0).Focused = True
            If Me.currentCoorList.FocusedItem.Index > -1 Then
                ' lastString is the focused row serialized before the edit; coorDealString is the
                ' same layout built from the boxes. The row changes and an undo entry is written
                ' only when the two differ, so boxes that already match the row add no undo entry.
                TopographyGeometry.MakeCoorlistLine(Me.currentCoorList.FocusedItem, lastString)
            End If
            coorDealString = Me.MakeCoorlistLineFromCoorDeal()

            If Me.Block_mode.CheckState = CheckState.Unchecked Then
                If lastString <> coorDealString Then
                    If Me.currentCoorList.FocusedItem.Index > -1 Then

                        ' Undo action 0 stores the row index together with its pre-edit line.
                        TopographySurface.AddRowToUndo(0, Me.currentCoorList.FocusedItem.Index, lastString, currentSurface)

                        ' A row added as text alone has a single subitem, so five empty ones are
                        ' added first. This makes indexes 1 to 5 (X, Y, Z, code, angle) exist
                        ' before one is assigned.
                        If Me.currentCoorList.FocusedItem.SubItems.Count = 1 Then
                            Me.currentCoorList.FocusedItem.SubItems.Add("")
                            Me.currentCoorList.FocusedItem.SubItems.Add("")
                            Me.currentCoorList.FocusedItem.SubItems.Add("")
                            Me.currentCoorList.FocusedItem.SubItems.Add("")
                            Me.currentCoorList.FocusedItem.SubItems.Add("")
                        End If
                        Select Case coordealType
                            Case CooldealType.Name
                                Me.currentCoorList.FocusedItem.Text = Me.CoordealName.Text
                            Case CooldealType.X
                                ' Commas become dots in X, Y and Z, so typing 12,5 stores 12.5.
                                ' Name, code and angle are copied exactly as typed.
                                Me.currentCoorList.FocusedItem.SubItems.Item(1).Text = Me.CoordealX.Text.Replace(",", ".")
                            Case CooldealType.Y
                                Me.currentCoorList.FocusedItem.SubItems.Item(2).Text = Me.CoordealY.Text.Replace(",", ".")
                            Case CooldealType.Z
                                Me.currentCoorList.FocusedItem.SubItems.Item(3).Text = Me.CoordealZ.Text.Replace(",", ".")
                            Case CooldealType.Code
                                Me.currentCoorList.FocusedItem.SubItems.Item(4).Text = Me.CoordealCode.Text
                            Case CooldealType.Angle
                                Me.currentCoorList.FocusedItem.SubItems.Item(5).Text = Me.CoordealAngle.Text
                        End Select
                        ' Keeps currentPointsList in step with the edited list row at the same
                        ' index.
                        MyTopo.UpdateRowToTDlist(Me.currentCoorList.FocusedItem, Me.currentPointsList, Me.currentCoorList.FocusedItem.Index)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Handles navigation and block edits for the Coordeal boxes. It first picks the undo file and
    ''' counter for the current surface: tundo with tundoc for topography, dundo with dundoc for
    ''' design. It also sets the cil entry of that surface's point-names layer to True. Back and
    ''' Delete are left to the text box unless Block_mode is checked, Space and Tab move focus, and
    ''' Up, Down and Enter move between rows. Keys outside a fixed set end the method.
    ''' </summary>
    Private Sub CoordealKeyDown(ByVal KeyCode As Short, ByVal coordealType As CooldealType, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim lastString, undoFileName As String
        Dim i As Integer
        Dim undo As UndoField
        Dim ProcessCommand As Boolean
        Dim CurInd, LastInd As Integer
        Dim undoCounter As Integer
        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
            undoFileName = AppPath & "\tundo"
            undoCounter = tundoc
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
            undoFileName = AppPath & "\dundo"
            undoCounter = dundoc
        End If

        Try

            ' 8 is the value of Keys.Back. Outside block mode these two keys edit only the text
            ' box, and the change reaches the row through CoordealTextChanged.
            If KeyCode = 8 And Block_mode.CheckState = CheckState.Unchecked Then Exit Sub
            If KeyCode = Keys.Delete And Block_mode.CheckState = CheckState.Unchecked Then Exit Sub

            ' Space (32) and Tab (9) move focus along Name, X, Y, Z and Code to Angle; Angle has
            ' no case, so focus stays there. Neither code is in the set tested on the next line,
            ' so nothing more happens for them.
            If KeyCode = 32 Or KeyCode = 9 Then
                Select Case coordealType
                    Case CooldealType.Name
                        Me.CoordealX.Focus()
                    Case CooldealType.X
                        Me.CoordealY.Focus()
                    Case CooldealType.Y
                        Me.CoordealZ.Focus()
                    Case CooldealType.Z
                        Me.CoordealCode.Focus()
                    Case CooldealType.Code
                        Me.CoordealAngle.Focus()
                End Select
            End If

            ' Any key code outside this set ends the method here. Only Up, Down, Back, Delete and
            ' Enter have cases below, so the other listed codes pass this test and then do
            ' nothing.
            If KeyCode <> Keys.Back And KeyCode <> Keys.Enter And KeyCode <> Keys.Up And KeyCode <> Keys.Down And KeyCode <> Keys.Delete And KeyCode <> 89 And KeyCode <> 121 And KeyCode <> 70 And KeyCode <> 102 And KeyCode <> 65 And KeyCode <> 97 And KeyCode <> 78 And KeyCode <> 110 And KeyCode <> 76 And KeyCode <> 121 And KeyCode <> 108 And KeyCode <> 97 And KeyCode <> 99 And KeyCode <> 86 And KeyCode <> 118 And KeyCode <> 75 And KeyCode <> 107 And KeyCode <> 90 And KeyCode <> 122 And KeyCode <> 84 And KeyCode <> 116 Then Exit Sub

            Select Case KeyCode
                Case Keys.Up
                    ' Moves the selection one row up, loads that row into the boxes and suppresses
                    ' the key so the text box does not also handle it. The first selected index is
                    ' used, and on row 0 nothing happens. With no selection, Item(0) throws and
                    ' the Catch ends the method.
                    CurInd = Me.currentCoorList.SelectedIndices.Item(0)
                    If CurInd > 0 Then
                        e.SuppressKeyPress = True
                        Me.currentCoorList.Items(CurInd - 1).Selected() = True
                        Me.currentCoorList.FocusedItem = Me.currentCoorList.Items(CurInd - 1)
                        Me.MakeCoorDealFromListItem(Me.currentCoorList.Items(CurInd - 1))
                        Me.currentCoorList.Items(CurInd).Selected = False
                        Me.currentCoorList.EnsureVisible(CurInd - 1)
                    End If
                Case Keys.Down
                    ' Mirror of Up: on the last row nothing happens.
                    CurInd = Me.currentCoorList.SelectedIndices.Item(0)
                    If CurInd < Me.currentCoorList.Items.Count - 1 Then
                        e.SuppressKeyPress = True
                        Me.currentCoorList.Items(CurInd + 1).Selected() = True
                        Me.currentCoorList.FocusedItem = Me.currentCoorList.Items(CurInd + 1)
                        Me.MakeCoorDealFromListItem(Me.currentCoorList.Items(CurInd + 1))
                        Me.currentCoorList.Items(CurInd).Selected = False
                        Me.currentCoorList.EnsureVisible(CurInd + 1)
                    End If
                Case Keys.Back
                    ' In block mode, Backspace applies the same edit to every selected row that
                    ' has a name. It uses MakeEditableString with code 8 and the caret position
                    ' and selection length of the active box. Above 10000 list items
                    ' ProcessCommand is True and no undo data is written. Otherwise the per-row
                    ' records are placed between AddRowToUndo calls with actions 3 and 4.
                    If Me.Block_mode.CheckState = CheckState.Checked Then
                        If Me.currentCoorList.Items.Count > 10000 Then ProcessCommand = True
                        If ProcessCommand = False Then TopographySurface.AddRowToUndo(3, 0, "", currentSurface)
                        FileSystem.FileClose(10)
                        ' Undo records are UndoField structures in a random-access file with
                        ' record length Len(undo). Each edited row is written at the record number
                        ' after undoCounter, and the counter is stored back into tundoc or dundoc
                        ' after the loop. For example, with undoCounter 7 and rows 2 and 5 edited,
                        ' records 8 and 9 hold their old lines and the counter becomes 9.
                        FileSystem.FileOpen(10, undoFileName, OpenMode.Random, OpenAccess.Default,, Len(undo))
                        For i = 0 To Me.currentCoorList.Items.Count - 1
                            If Me.currentCoorList.Items.Item(i).Selected Then
                                If Me.currentCoorList.Items.Item(i).Text <> "" Then
                                    TopographyGeometry.MakeCoorlistLine(Me.currentCoorList.Items(i), lastString)
                                    Select Case coordealType
                                        Case CooldealType.Name
                                            Me.currentCoorList.Items.Item(i).Text() = MakeEditableString(Me.currentCoorList.Items.Item(i).Text, CShort(Me.CoordealName.SelectionStart), CShort(Me.CoordealName.SelectionLength), 8)
                                        Case CooldealType.X
                                            Me.currentCoorList.Items.Item(i).SubItems(1).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(1).Text, CShort(Me.CoordealX.SelectionStart), CShort(Me.CoordealX.SelectionLength), 8)
                                        Case CooldealType.Y
                                            Me.currentCoorList.Items.Item(i).SubItems(2).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(2).Text, CShort(Me.CoordealY.SelectionStart), CShort(Me.CoordealY.SelectionLength), 8)
                                        Case CooldealType.Z
                                            Me.currentCoorList.Items.Item(i).SubItems(3).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(3).Text, CShort(Me.CoordealZ.SelectionStart), CShort(Me.CoordealZ.SelectionLength), 8)
                                        Case CooldealType.Code
                                            Me.currentCoorList.Items.Item(i).SubItems(4).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(4).Text, CShort(Me.CoordealCode.SelectionStart), CShort(Me.CoordealCode.SelectionLength), 8)
                                        Case CooldealType.Angle
                                            Me.currentCoorList.Items.Item(i).SubItems(5).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(5).Text, CShort(Me.CoordealAngle.SelectionStart), CShort(Me.CoordealAngle.SelectionLength), 8)
                                    End Select

                                    ' Each record holds action 0, the row index and the row line
                                    ' captured before MakeEditableString changed it.
                                    If ProcessCommand = False Then
                                        undo.Action = 0
                                        undo.linen = i
                                        undo.strng = lastString
                                        undoCounter = undoCounter + 1
                                        FilePut(10, undo, undoCounter)
                                    End If
                                    MyTopo.UpdateRowToTDlist(Me.currentCoorList.Items.Item(i), Me.currentPointsList, i)
                                End If
                            End If
                        Next i
                        FileSystem.FileClose(10)
                        If Me.currentSurface = GlobalEnums.SurfacesType.Topography Then
                            tundoc = undoCounter
                        ElseIf Me.currentSurface = GlobalEnums.SurfacesType.Design Then
                            dundoc = undoCounter
                        End If
                        If ProcessCommand = False Then TopographySurface.AddRowToUndo(4, 0, "", currentSurface)
                    End If
                Case Keys.Delete
                    ' Same as Backspace, but MakeEditableString receives Keys.Delete and every
                    ' selected row is edited, including rows with an empty name.
                    If Me.Block_mode.CheckState = CheckState.Checked Then
                        If Me.currentCoorList.Items.Count > 10000 Then ProcessCommand = True
                        If ProcessCommand = False Then TopographySurface.AddRowToUndo(3, 0, "", currentSurface)
                        FileSystem.FileClose(10)
                        FileSystem.FileOpen(10, undoFileName, OpenMode.Random, OpenAccess.Default,, Len(undo))
                        For i = 0 To Me.currentCoorList.Items.Count - 1
                            If Me.currentCoorList.Items.Item(i).Selected Then
                                TopographyGeometry.MakeCoorlistLine(Me.currentCoorList.Items(i), lastString)
                                Select Case coordealType
                                    Case CooldealType.Name
                                        Me.currentCoorList.Items.Item(i).Text() = MakeEditableString(Me.currentCoorList.Items.Item(i).Text, CShort(Me.CoordealName.SelectionStart), CShort(Me.CoordealName.SelectionLength), Keys.Delete)
                                    Case CooldealType.X
                                        Me.currentCoorList.Items.Item(i).SubItems(1).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(1).Text, CShort(Me.CoordealX.SelectionStart), CShort(Me.CoordealX.SelectionLength), Keys.Delete)
                                    Case CooldealType.Y
                                        Me.currentCoorList.Items.Item(i).SubItems(2).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(2).Text, CShort(Me.CoordealY.SelectionStart), CShort(Me.CoordealY.SelectionLength), Keys.Delete)
                                    Case CooldealType.Z
                                        Me.currentCoorList.Items.Item(i).SubItems(3).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(3).Text, CShort(Me.CoordealZ.SelectionStart), CShort(Me.CoordealZ.SelectionLength), Keys.Delete)
                                    Case CooldealType.Code
                                        Me.currentCoorList.Items.Item(i).SubItems(4).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(4).Text, CShort(Me.CoordealCode.SelectionStart), CShort(Me.CoordealCode.SelectionLength), Keys.Delete)
                                    Case CooldealType.Angle
                                        Me.currentCoorList.Items.Item(i).SubItems(5).Text = MakeEditableString(Me.currentCoorList.Items.Item(i).SubItems(5).Text, CShort(Me.CoordealAngle.SelectionStart), CShort(Me.CoordealAngle.SelectionLength), Keys.Delete)
                                End Select

                                If ProcessCommand = False Then
                                    undo.Action = 0
                                    undo.linen = i
                                    undo.strng = lastString
                                    undoCounter = undoCounter + 1
                                    FilePut(10, undo, undoCounter)
                                End If
                                MyTopo.UpdateRowToTDlist(Me.currentCoorList.Items.Item(i), Me.currentPointsList, i)
                            End If
                        Next i
                        FileSystem.FileClose(10)
                        If Me.currentSurface = GlobalEnums.SurfacesType.Topography Then
                            tundoc = undoCounter
                        ElseIf Me.currentSurface = GlobalEnums.SurfacesType.Design Then
                            dundoc = undoCounter
                        End If
                        If ProcessCommand = False Then TopographySurface.AddRowToUndo(4, 0, "", currentSurface)
                    End If
                Case Keys.Enter
                    ' Enter is suppressed so the text box does not receive it. On the last row, a
                    ' new empty row is appended to both the list view and currentPointsList and
                    ' the boxes are cleared. On an earlier row, the next row is selected and
                    ' loaded into the boxes, or the boxes are cleared if that row's name is empty.
                    ' Both paths end with focus on the name box.
                    e.SuppressKeyPress = True
                    LastInd = Me.currentCoorList.FocusedItem.Index
                    If Me.currentCoorList.FocusedItem.Index = Me.currentCoorList.Items.Count - 1 Then   'last row
                        Me.currentCoorList.Items.Add("")
                        MyTopo.AddRowToTDlist(Me.currentCoorList.Items(LastInd + 1), Me.currentPointsList)
                        Me.currentCoorList.Items(LastInd).Selected = False
                        Me.currentCoorList.FocusedItem = Me.currentCoorList.Items(Me.currentCoorList.Items.Count - 1)
                        Me.currentCoorList.Items(LastInd + 1).Selected = True
                        ClearCoorDeal()
                        Me.CoordealName.Focus()
                    ElseIf Me.currentCoorList.FocusedItem.Index < Me.currentCoorList.Items.Count - 1 Then  'a row before the last
                        Me.currentCoorList.Items(LastInd).Selected = False
                        If Me.currentCoorList.Items(LastInd + 1).Text <> "" Then
                            Me.currentCoorList.Items(LastInd + 1).Selected = True
                            Me.currentCoorList.EnsureVisible(LastInd + 1)
                            Me.currentCoorList.FocusedItem = Me.currentCoorList.Items(LastInd + 1)
                            Me.MakeCoorDealFromListItem(Me.currentCoorList.Items(LastInd + 1))
                            Me.CoordealName.Focus()
                        Else            'empty row
                            Me.currentCoorList.Items(LastInd + 1).Selected = True
                            Me.currentCoorList.EnsureVisible(LastInd + 1)
                            Me.currentCoorList.FocusedItem = Me.currentCoorList.Items(LastInd + 1)
                            ClearCoorDeal()
                            Me.CoordealName.Focus()
                        End If
                    End If

            End Select
        Catch ex As Exception
            ' Closes undo file 10 if a Back or Delete pass failed partway; tundoc and dundoc are
            ' not updated on this path.
            FileSystem.FileClose(10)
        End Try

    End Sub
End Class

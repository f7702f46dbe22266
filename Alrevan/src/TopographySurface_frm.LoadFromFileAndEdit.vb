' Loads survey coordinate files into the form's coordinate list and edits that list: copy and
' paste through an internal line array, heights from a triangulated surface, sorting, swapping X
' and Y, and undo. The global currentSurface picks Topography or Design, and with it the point
' list, the names layer, the project file extensions and the undo file. Imported files are first
' converted or copied into AppPath\tmp1, which AddCoorLinesToListView then reads. Edits write undo
' records before they change a row. Block edits are wrapped between an EndAction and a LastAction
' record, and UndoAction replays such a group backward as one step.
Imports System.IO
Imports SDFGrid
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports System.Security.Permissions

Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

#Region "#Parameters"

#End Region

#Region "#Methods"

    ''' <summary>
    ''' Shows the open dialog, turns the chosen file into AppPath\tmp1, loads tmp1 into the list and
    ''' selects the first row. Both error branches resume at load_point, so after an error the
    ''' dialog opens again until the user cancels it or a load succeeds.
    ''' </summary>
    Private Sub LoadFromFile()
        On Error GoTo error_
        Dim generalParam As New GeneralParameters.Parameters
        Dim ffile As String
        Dim ss(5) As String
        Dim i As Short
        Dim tmpstr As New FixedLengthString(80)

        ' The dialog's FileName is set from lastFileName below, so Nothing is replaced with an
        ' empty string first.
        If IsNothing(lastFileName) Then
            lastFileName = ""
        End If
load_point:
        ' FilterIndex is 1-based, so ASCI = 1 preselects the Reg entry and any other value
        ' preselects All Files.
        If generalParam.ASCI = 1 Then
            OpenFileDialog1.FilterIndex = 3
        Else
            OpenFileDialog1.FilterIndex = 1
        End If
        OpenFileDialog1.Title = "Load from text file"
        ' The branches below test FilterIndex numbers, so they depend on the order of these
        ' entries. Counting from 1: 3 is Reg, 4 Area/Job, 5 Med, 6 Topcon700/HP48, 9 Leica and 12
        ' NTS600. New entries appended at the end keep the existing numbers.
        OpenFileDialog1.Filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|Reg Files (*.reg)|*.reg|Area\Job Files (*.Are,*.Job)|*.are;*.job|Med Files (*.Med)|*.med|Topcon700/HP48 Files (*.Rw5)|*.rw5|Topcon700(2) (*.xyz/*.*)|*.xyz;*.*"
        OpenFileDialog1.Filter = OpenFileDialog1.Filter & "|Topcon GTS 720/7000 (*.*)|*.*|Leica data (*.gsi/*.gif/*.gre)|*.gsi;*.gif;*.gre|Sokkia CRD (*.crd)|*.crd|geoFENNEL 3DR05(*.*)|*.*|NTS600 (*.dat)|*.dat"
        OpenFileDialog1.FileName = lastFileName
        GlobalParams.generalParam.readparameters(generalParam)
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        lastFileName = OpenFileDialog1.FileName()
        ' lastDirect keeps only the leading part of the path. For example, if GetDir returns 5 for
        ' the 10-character "C:\a\b.txt", Left keeps 10 - 5 - 1 = 4 characters, which is "C:\a".
        lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        ' Leica files are decoded by their own routine and return here, before the wait cursor and
        ' the tmp1 pipeline.
        If OpenFileDialog1.FilterIndex = 9 Then
            Decode_LeicaGsi16_POS_OBS(OpenFileDialog1.FileName)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
200:
        i = OpenFileDialog1.FilterIndex
        ' A ".reg" extension sends the file to the Reg converter whichever filter was chosen,
        ' because this test comes before every other branch.
        If i = 3 Or LCase(Strings.Right(Trim(lastFileName), 3)) = "reg" Then
            ffile = OpenFileDialog1.FileName
            ConvertRegToTxt(ffile, AppPath & "\tmp1")
        ElseIf i = 4 Then
            ffile = OpenFileDialog1.FileName
            convertgeotocivil1(ffile, AppPath & "\tmp1")
        ElseIf Trim(UCase(Strings.Right(OpenFileDialog1.FileName, 3))) = Trim(UCase("med")) Then
            FileClose(2)
            FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input)
            FileClose(3)
            FileOpen(3, AppPath & "\tmp1", OpenMode.Output)
            While Not EOF(2)
                If EOF(2) Then Exit While
                ' tmpstr is an 80-character fixed-length string, so short lines are padded. This
                ' lets the Mid assignment at column 40 work on any line. A line longer than 80
                ' characters is cut.
                tmpstr.Value = LineInput(2)
                Dim ch_ As String = Mid(tmpstr.Value, 7, 2)
                ' The two characters at columns 7-8 are blanked and written to columns 40-41. The
                ' next step then inserts a space after column 18, which shifts them to 41-42 and
                ' pushes the rest of the line right by one.
                Mid(tmpstr.Value, 7, 2) = "  "
                Mid(tmpstr.Value, 39 + 1, 2) = ch_
                tmpstr.Value = Strings.Left(tmpstr.Value, 18) & " " & Mid(tmpstr.Value, 19)
                PrintLine(3, tmpstr.Value)
            End While
            FileClose(2)
            FileClose(3)
        ElseIf i = 5 Then
            ConvertRAWtoXY(OpenFileDialog1.FileName, AppPath & "\tmp1")
        ElseIf i = 6 Then
            Convert700(OpenFileDialog1.FileName, AppPath & "\tmp1")
        ElseIf i = 7 Then
            convertGTS720(OpenFileDialog1.FileName, AppPath & "\tmp1")
        ElseIf i = 10 Then
            Med1(OpenFileDialog1.FileName, AppPath & "\tmp1")
        ElseIf i = 12 Then
            CovnertFormat.NTS660MeasureLoad(OpenFileDialog1.FileName, AppPath & "\tmp1")
        Else
            ' FileCopy fails when a file is still open, so file numbers 1 to 4 are closed before
            ' the raw copy.
            FileClose(2, 3, 1, 4)
            FileCopy(OpenFileDialog1.FileName, AppPath & "\tmp1")
        End If
        ' When the decimal comma option is on, commas in tmp1 become periods before the lines are
        ' parsed.
        If DecimalComma Then
            ConvertFileCommatoPeriod(AppPath & "\tmp1")
        End If
        ' Clipping runs only for the Topography surface, only with the setting equal to 1, and
        ' only when the list already has rows. It runs before the new lines are added.
        If currentSurface = GlobalEnums.SurfacesType.Topography And generalParam.ClipIntersectionArea = 1 Then
            If currentCoorList.Items.Count > 0 Then ClipIntersectionArea()
        End If
        AddCoorLinesToListView(AppPath & "\tmp1")
        lblLinesItems.Text = "1:" & Trim(CStr(currentCoorList.Items.Count))
        ' An empty result still gets one blank row, which is mirrored into the surface's point
        ' list. Without it, selecting Items(0) below would fail.
        If currentCoorList.Items.Count = 0 Then
            currentCoorList.Items.Add("")
            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                MyTopo.AddRowToTDlist(currentCoorList.Items(0), Tpontslist)
                cil(LayersName("Topopointsnames")) = True
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                MyTopo.AddRowToTDlist(currentCoorList.Items(0), Dpontslist)
                cil(LayersName("Designpointsnames")) = True
            End If
        End If
        currentCoorList.Items(0).Selected = True
        Cursor.Current = Cursors.Default
        Exit Sub
' Files 1 to 3 are closed first so the next try can reopen the same file numbers.
error_:
        FileClose(2, 3, 1)
        If Err.Number = 53 Then
            Cursor.Current = Cursors.Default
            MsgBox(convertstring("File not found", generalParam.lang), MsgBoxStyle.Information, convertstring("Error message", generalParam.lang))
            Resume load_point
        Else
            MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error message")
            Cursor.Current = Cursors.Default
            FileClose(2, 3, 1)
            Resume load_point
        End If
    End Sub


    ''' <summary>
    ''' Fills lclipboard from index 1, leaving index 0 unused, with each line prefixed by " C".
    ''' Block mode takes every selected row; otherwise only the focused row is taken. The array is
    ''' sized to the row count and then cut to lclipcount. Lists in virtual mode are skipped.
    ''' </summary>
    Sub CopyCoorLine()
        Try
            If currentCoorList.VirtualMode Then Exit Sub
            Dim i As Short
            Dim cstr_ As String
            lclipcount = 0
            ReDim lclipboard(currentCoorList.Items.Count)
            If Block_mode.CheckState = CheckState.Checked Then
                For i = 0 To currentCoorList.Items.Count - 1
                    If currentCoorList.Items(i).Selected Then
                        lclipcount = lclipcount + 1
                        MakeCoorlistLine(currentCoorList.Items(i), cstr_)
                        lclipboard(lclipcount) = " C" & LTrim(cstr_)
                    End If
                Next
            Else
                lclipcount = lclipcount + 1
                MakeCoorlistLine(currentCoorList.FocusedItem, cstr_)
                lclipboard(lclipcount) = " C" & LTrim(cstr_)
            End If
            ReDim Preserve lclipboard(lclipcount)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the triangulated surface of the current type (.cor/.tri or .dor/.dri) into coordinate
    ''' arrays and three triangle index arrays. Level3 interpolates a height at each point's X,Y. A
    ''' result of -5000 means no height was found, and that row is left unchanged.
    ''' </summary>
    Private Sub AddHeight()
        On Error GoTo localError
        Dim generalParam As New GeneralParameters.Parameters
        Dim undostr$
        Dim li As ListViewItem
        Dim ss As String
        GlobalParams.generalParam.readparameters(generalParam)
        Cursor.Current = Cursors.WaitCursor

        printstatus(convertstring("Adding heights...", generalParam.lang))
        Dim zcoor As Single
        Dim Li_ As Short
        Dim yv() As Double, xv() As Double, rv() As Single
        Dim i1(), i2(), i3() As Integer
        Dim surfacePath$ = ""
        Dim surfaceName$ = ""
        ReDim i1(1), i2(1), i3(1)
        Dim groupOpen As Boolean = False

        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            surfacePath = project & ".cor"
            surfaceName = project & ".tri"
            cil(LayersName("Topopointsnames")) = True
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            surfacePath = project & ".dor"
            surfaceName = project & ".dri"
            cil(LayersName("Designpointsnames")) = True
        End If
        '-----------------------------------------
        ReadFromFiles(yv, xv, rv, i1, i2, i3, surfacePath, surfaceName, 0, 0)
        '-----------------------------------------

        If Block_mode.CheckState = CheckState.Checked Then
            ' The EndAction and LastAction records let UndoAction reverse the whole block in one
            ' step. groupOpen tells the error handler that the group still has to be closed.
            AddRowToUndo(TypeOfAction.EndAction, , , currentSurface)
            groupOpen = True
            For Li_ = 0 To currentCoorList.Items.Count - 1
                If currentCoorList.Items(Li_).Selected Then
                    If Trim(currentCoorList.Items(Li_).Text) <> "" Then
                        CoorFindFromList(currentPointsList(Li_))
                        zcoor = Level3(findX, findY, yv, xv, rv, i1, i2, i3, 0)
                        If zcoor <> -5000 Then
                            makepoint(findn, makeC(findX), makeC(findY), makeC(zcoor), li, gCOD)
                            MakeCoorlistLine(currentCoorList.Items(Li_), undostr)
                            ' The old line is logged as a Replace record before the row is
                            ' overwritten, so an undo can restore it.
                            AddRowToUndo(TypeOfAction.Replace, Li_, undostr, currentSurface)
                            currentCoorList.Items(Li_) = li
                            MyTopo.UpdateRowToTDlist(currentCoorList.Items(Li_), currentPointsList, Li_)
                        End If
                    End If
                End If
            Next
            AddRowToUndo(TypeOfAction.LastAction, , , currentSurface)
            groupOpen = False
        Else
            ' With nothing selected, Item(0) raises an error. The handler then restores the cursor
            ' and clears the status.
            Li_ = currentCoorList.SelectedIndices.Item(0)
            If Li_ > -1 Then
                li = currentCoorList.Items.Item(Li_)
                If Trim(li.Text) <> "" Then
                    coor_find(li)
                    zcoor = Level3(findX, findY, yv, xv, rv, i1, i2, i3, 0)
                    If zcoor <> -5000 Then
                        makepoint(findn, makeC(findX), makeC(findY), makeC(zcoor), li, gCOD)
                        MakeCoorlistLine(currentCoorList.Items(Li_), undostr)
                        AddRowToUndo(TypeOfAction.Replace, Li_, undostr, currentSurface)
                        currentCoorList.Items(Li_) = li
                        MyTopo.UpdateRowToTDlist(currentCoorList.Items(Li_), currentPointsList, Li_)
                    End If
                End If
            End If
            ' After a single-row edit, the edited row is passed to MakeCoorDealFromListItem.
            MakeCoorDealFromListItem(currentCoorList.Items(Li_))
        End If
        Cursor.Current = Cursors.Default
        ss = ""
        printstatus(ss)
        Exit Sub
localError:
        If groupOpen Then AddRowToUndo(TypeOfAction.LastAction, , , currentSurface)
        Cursor.Current = Cursors.Default
        printstatus("")
    End Sub

    ''' <summary>
    ''' Inserts the lclipboard lines at the focused row, or at row 0 when the list has one row. j
    ''' moves forward after each insert, so the pasted lines keep their order. Each insert is logged
    ''' as a Delete_ record inside one undo group.
    ''' </summary>
    Private Sub PasteCoorLine()
        Dim li As ListViewItem
        Dim ss(5) As String
        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
        End If
        Dim groupOpen As Boolean = False
        Try
            ' The system clipboard is cleared before pasting from the internal lclipboard array.
            My.Computer.Clipboard.Clear()
            AddRowToUndo(TypeOfAction.EndAction, , , currentSurface)
            groupOpen = True
            Dim i As Short, j As Short
            If currentCoorList.Items.Count = 1 Then
                j = 0
            Else
                j = currentCoorList.FocusedItem.Index
            End If
            For i = 1 To lclipcount
                AddRowToUndo(TypeOfAction.Delete_, currentCoorList.SelectedIndices.Item(0), lclipboard(i), currentSurface)
                li = New ListViewItem(ss)
                makeListitems(lclipboard(i), li)
                currentCoorList.Items.Insert(j, li)
                MyTopo.InsertRowToTDlist(li, j, currentPointsList)
                cil(LayersName("Topopointsnames")) = True
                ' The insert at j pushed the earlier row to j + 1. Moving the selection to the new
                ' row leaves the last pasted line selected.
                currentCoorList.Items.Item(j + 1).Selected = False
                currentCoorList.Items.Item(j).Selected = True
                j = j + 1
            Next
            SetCountRowsRange()
            AddRowToUndo(TypeOfAction.LastAction, , , currentSurface)
            groupOpen = False

        Catch ex As Exception
            If groupOpen Then AddRowToUndo(TypeOfAction.LastAction, , , currentSurface)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the global Menu_Options_Selected to 300 for Topography or 400 for Design, then opens
    ''' the Options dialog modally. Errors are ignored.
    ''' </summary>
    Private Sub ShowOptions()
        Try
            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                Menu_Options_Selected = 300
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                Menu_Options_Selected = 400
            End If
            frmOptions = New Options
            frmOptions.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Bubble-sorts currentPointsList by name, swapping neighbours with SWAP, and then rebuilds the
    ''' list view from the sorted list. After outer pass i, the last i items are in place, so the
    ''' inner loop stops at Count - i - 2. Lists in virtual mode are not sorted.
    ''' </summary>
    Private Sub SortCoorLines()
        On Error GoTo err_
        Dim generalParam As New GeneralParameters.Parameters
        Dim i As Integer
        Dim i1 As Double
        Dim percent1, h As Single
        Dim sortPointsList As List(Of ListViewItem)
        GlobalParams.generalParam.readparameters(generalParam)
        If currentCoorList.VirtualMode Then Exit Sub
        ' MsgBox returns 2 for Cancel.
        i = CInt(MsgBox(convertstring("All coordinates will be sorted!", generalParam.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", generalParam.lang)))
        If i = 2 Then Exit Sub

        printstatus(convertstring("Sorting...", generalParam.lang))
        Cursor.Current = Cursors.WaitCursor

        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            cil(LayersName("Topopointsnames")) = True
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            cil(LayersName("Designpointsnames")) = True
        End If
        ' The progress bar is shown only for lists of more than 2000 points. Each outer pass adds
        ' 99 / Count. For example, 4000 points add 0.02475 per pass and end near 99.
        If currentPointsList.Count > 2000 Then ew.ProgressBar.Visible = True
        percent1 = 99 / currentPointsList.Count
        percent = 0
        System.Windows.Forms.Application.DoEvents()
        For i = 0 To currentPointsList.Count - 1
            ew.ProgressBar.Value = percent
            percent = percent + percent1
            For i1 = 0 To currentPointsList.Count - i - 2
                If currentPointsList(CInt(i1)).name > currentPointsList(CInt(i1 + 1)).name Then
                    SWAP(currentPointsList(CInt(i1)), currentPointsList(CInt(i1 + 1)))
                End If
            Next i1
        Next i
        currentCoorList.Items.Clear()
        sortPointsList = New List(Of ListViewItem)

        For i = 0 To currentPointsList.Count - 1
            Dim li_ As New ListViewItem(currentPointsList(i).name)
            li_.SubItems.Add(currentPointsList(i).x)
            li_.SubItems.Add(currentPointsList(i).y)
            li_.SubItems.Add(currentPointsList(i).z)
            li_.SubItems.Add(currentPointsList(i).code)
            sortPointsList.Add(li_)
        Next i
        ' BeginUpdate and EndUpdate stop the list view from redrawing while all the rows are added
        ' at once.
        currentCoorList.BeginUpdate()
        currentCoorList.Items.AddRange(sortPointsList.ToArray)
        currentCoorList.EndUpdate()
        currentCoorList.Items(0).Selected = True
        ew.ProgressBar.Value = 0
        ProgressBarFinish()
        printstatus("")
        Cursor.Current = Cursors.Default
        Exit Sub
err_:
    End Sub

    ''' <summary>
    ''' Undo records live in a random-access file (tundo or dundo) with records of UndoField size.
    ''' tundoc and dundoc hold the number of the last record. One call undoes one record, or one
    ''' whole group when the last record is a LastAction.
    ''' </summary>
    Private Sub UndoAction()
        On Error GoTo fileclose_
        Dim uField As GlobalStructures.UndoField
        Dim caption As String
        Dim linecount As Integer

        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            caption = AppPath & "\tundo"
            linecount = tundoc
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            caption = AppPath & "\dundo"
            linecount = dundoc
        End If
        If linecount > 0 Then
            FileClose(10)
            FileOpen(10, caption, OpenMode.Random, , , Len(uField))
            cil(LayersName("Topopointsnames")) = True
            Dim Action As Short
            Dim newLine As Short
            Dim lineText As String

            FileGet(10, uField, linecount)
            Action = uField.Action
            newLine = uField.linen
            lineText = uField.strng

            linecount = linecount - 1
            currentCoorList.SelectedItems.Clear()

            Select Case Action
                Case TypeOfAction.LastAction
                    ' Records are read backward and each one goes to undofrac, including the
                    ' EndAction marker that ends the loop. Example: with records 1 EndAction, 2
                    ' Replace, 3 Replace, 4 LastAction and a count of 4, record 4 is read, then 3,
                    ' 2 and 1 are applied, and the count ends at 0.
                    While Not (Action = TypeOfAction.EndAction) And (linecount > 0)
                        FileGet(10, uField, linecount)
                        Action = uField.Action
                        newLine = uField.linen
                        lineText = uField.strng
                        linecount = linecount - 1
                        undofrac(Action, newLine, lineText)
                    End While
                Case Else
                    Action = uField.Action
                    newLine = uField.linen
                    lineText = uField.strng
                    undofrac(Action, newLine, lineText)
            End Select
            FileClose(10)
            ' Storing the lowered count means the next undo, or a new record written later, starts
            ' below the records just undone.
            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                tundoc = linecount
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                dundoc = linecount
            End If
        End If
        Exit Sub
' On an error the undo file is reopened and execution continues at the next statement.
fileclose_:
        FileClose(10)
        FileOpen(10, caption, OpenMode.Random, , , Len(uField))
        Resume Next
    End Sub

    ''' <summary>
    ''' The lookin text tells the Find dialog which surface to search.
    ''' </summary>
    Private Sub FindDialog()
        Dim fp As New TopographyFind
        If currentSurface = GlobalEnums.SurfacesType.Topography Then
            fp.lookin.Text = "Topo"
        ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
            fp.lookin.Text = "Design"
        End If
        fp.ShowDialog()
    End Sub

    ''' <summary>
    ''' The sender text tells the Anum dialog which surface the numbering applies to. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub Autonumber()
        Dim AnumDlg As New Anum
        Try
            If currentSurface = GlobalEnums.SurfacesType.Topography Then
                AnumDlg.sender.Text = "Topo"
            ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                AnumDlg.sender.Text = "Design"
            End If
            AnumDlg.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Swaps X and Y on every row whose coordinates parse. Each swapped row is logged as a separate
    ''' Replace record, so each undo step reverses one row. Pressing Escape stops the loop and keeps
    ''' the rows already swapped.
    ''' </summary>
    Private Sub ExchangeXY()
        Dim str_ As String, undostr$
        Dim generalParam As New GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(generalParam)
        Dim i As Short
        Dim li As ListViewItem
        i = CInt(MsgBox(convertstring("About to replace X with Y in coordinates", generalParam.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", generalParam.lang)))
        If i = 2 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        Dim ss = convertstring("Exchanging X,Y...", generalParam.lang), cssp As Object
        cssp = -1
        printstatus(ss, cssp)

        gSEEKCODE = True
        ' A stored sst of 0 is replaced with 41 and send with 51, and the new values are saved
        ' before the loop.
        If generalParam.sst = 0 Then
            generalParam.sst = 41
            generalParam.send = 51
            GlobalParams.generalParam.writeparameters(generalParam)
        End If
        For i = 0 To currentCoorList.Items.Count - 1
            coor_find(currentCoorList.Items(i))
            ' A value of -5000.555 marks a coordinate that coor_find could not read, so that row
            ' is skipped.
            If (findX <> -5000.555) And ((findY <> -5000.555)) Then
                ' A height of -5000 means the row has no height, so the rebuilt row gets an empty
                ' height field.
                If findh = -5000 Then
                    str_ = ""
                Else
                    str_ = makeC(findh)
                End If
                makepoint(findn, makeC(findY), makeC(findX), makeC(str_), li, gCOD)
                MakeCoorlistLine(currentCoorList.Items(i), undostr)
                AddRowToUndo(TypeOfAction.Replace, i, undostr, currentSurface)
                currentCoorList.Items(i) = li
                If currentSurface = GlobalEnums.SurfacesType.Topography Then
                    MyTopo.UpdateRowToTDlist(currentCoorList.Items(i), Tpontslist, i)
                    cil(LayersName("Topopointsnames")) = True
                ElseIf currentSurface = GlobalEnums.SurfacesType.Design Then
                    MyTopo.UpdateRowToTDlist(currentCoorList.Items(i), Dpontslist, i)
                    cil(LayersName("Designpointsnames")) = True
                End If
                ' GetAsyncKeyState returns a negative value while the key is held down. This lets
                ' the user interrupt a long list.
                If GetAsyncKeyState(Keys.Escape) < 0 Then
                    gSEEKCODE = False
                    Cursor.Current = Cursors.Default
                    printstatus("")
                    Exit Sub
                End If
            End If
        Next
        If currentCoorList.SelectedIndices.Count > 0 Then MakeCoorDealFromListItem(currentCoorList.Items(currentCoorList.SelectedIndices(0)))
        gSEEKCODE = False
        printstatus("")
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' The check state is passed as a number: Unchecked is 0, Checked is 1 and Indeterminate is 2.
    ''' </summary>
    Private Sub ChangeHeightAction()
        ChangeHeight(CShort(Block_mode.CheckState))
    End Sub
#End Region

End Class

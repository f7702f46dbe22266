' Holds the coordinate form's sort, copy, paste, undo, export-line and report commands, all
' working on two parallel collections: the Coorlist rows and the Tpontslist points, which are kept
' index-for-index in step. Copy fills the lclipboard buffer from index 1 up to lclipcount, and
' paste reads it back. Each paste is recorded with addtundo as a start marker (3), one insert
' record (2) per row, and an end marker (4). Undo reads those records back from the tundo file,
' newest first. The export-line builder and the report both read the point fields findn, findx,
' findY, findh and gCOD, which CoorFindFromList fills, so those fields must be set first.
Imports System.IO.Compression
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one line of 16-character words from the current point fields: the name word, then
    ''' east, north and elevation words, plus a code word when gCOD is set. Each value is
    ''' right-aligned so that it ends at position 15, leaving a trailing space as the separator.
    ''' </summary>
    Function MakeLeicaFormat8Bit(ByRef CoorIndex As Object, ByRef mode As Short) As String
        On Error GoTo L0
        Dim crdh, crd, crdY, crdX, tmpstr As String
        Dim zr, strX, strY, strH As Object
        tmpstr = Str(CoorIndex)
        crdX = Space(16)
        crdY = Space(16)
        crd = Space(16)
        crdh = Space(16)
        zr = Space(16)
        tmpstr = Trim(tmpstr)
        Mid(crdX, 1, 16) = "11....+00000000 "
        ' Right-aligns the name. For example, "P12" has length 3, so it is written at positions 13
        ' to 15 and position 16 stays blank.
        Mid(crdX, Len(crdX) - Len(findn), Len(findn)) = findn
        strX = makeC(findx)
        ' Removes the fourth character from the end of the text. If makeC gives three decimals,
        ' "1234.567" becomes "1234567".
        strX = Strings.Left(strX, Len(strX) - 4) & Strings.Right(strX, 3)
        Mid(crdY, 1, 16) = "81...0+00000000 "
        Mid(crdY, 16 - Len(Trim(strX)), Len(Trim(strX))) = Trim(Str(strX))
        strY = makeC(findY)
        strY = Strings.Left(strY, Len(strY) - 4) & Strings.Right(strY, 3)
        Mid(crd, 1, 16) = "82...0+00000000 "
        Mid(crd, 16 - Len(Trim(strY)), Len(Trim(strY))) = Trim(Str(strY))
        ' -5000 is the missing-elevation marker, and it is exported as zero.
        If findh = -5000.0! Then
            findh = 0
        End If
        strH = makeC(findh)
        strH = Strings.Left(strH, Len(strH) - 4) & Strings.Right(strH, 3)
        Mid(crdh, 1, 16) = "83...0+00000000 "
        Mid(crdh, 16 - Len(Trim(Str(strH))), Len(Trim(Str(strH)))) = Trim(Str(strH))
        If findh <> -5000.0! Then
            MakeLeicaFormat8Bit = crdX & crdY & crd & crdh
        Else
            MakeLeicaFormat8Bit = crdX & crdY & crd
        End If
        'check code
        If gCOD <> "" Then
            Mid(zr, 1, 16) = "71...0+00000000 "
            Mid(zr, 16 - Len(Trim(gCOD)), Len(Trim(gCOD))) = Trim(gCOD)
            MakeLeicaFormat8Bit = MakeLeicaFormat8Bit + zr
        End If
        ' Removes the trailing separator space of the last word.
        MakeLeicaFormat8Bit = Strings.Left(MakeLeicaFormat8Bit, Len(MakeLeicaFormat8Bit) - 1)
        Exit Function
L0:
        ' On any error the caller gets an empty line instead of an exception.
        MakeLeicaFormat8Bit = ""
    End Function
    Private Sub Sortbutton_Click()
        On Error GoTo ERROR_Renamed
        Dim myparam As GeneralParameters.Parameters

        Dim msg(5) As String, Response As Double
        ' The parameter language selects the translated text of the messages.
        generalParam.readparameters(myparam)
        Response = MsgBox(convertstring("All coordinates will be sorted!", myparam.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", myparam.lang))  ' Get User response.
        If Response = MsgBoxResult.Cancel Then
            Exit Sub    ' User chose Cancel.
        Else
            Dim ditem As List(Of ListViewItem)
            printstatus(convertstring("Sorting...", myparam.lang), -1)

            Cursor.Current = Cursors.WaitCursor

            ' The progress bar is only shown for large lists, above 2000 points.
            If Tpontslist.Count > 2000 Then ew.ProgressBar.Visible = True

            ' Each outer pass adds 99/Count to the progress. With 4000 points each pass adds about
            ' 0.0248, so the bar reaches about 99 by the end.
            Dim prcnt = CSng(99 / Tpontslist.Count) : AcadFunctions.percent = 0 : Application.DoEvents()
            For i As Integer = 0 To Tpontslist.Count - 1
                ew.ProgressBar.Value = AcadFunctions.percent : AcadFunctions.percent = AcadFunctions.percent + prcnt
                ' Response is reused as the inner index of a bubble sort. Pass i stops before the
                ' last i items, which are already in their final order.
                For Response = 0 To Tpontslist.Count - i - 2
                    If Tpontslist(Response).name > Tpontslist(Response + 1).name Then
                        SWAP(Tpontslist(Response), Tpontslist(Response + 1))
                    End If
                Next
            Next
            ' After sorting, the list view is rebuilt from Tpontslist, so the rows match the
            ' sorted point order again.
            Me.Coorlist.Items.Clear()
            ditem = New List(Of ListViewItem)
            For i As Integer = 0 To Tpontslist.Count - 1
                Dim item As New ListViewItem(Tpontslist(i).name)
                item.SubItems.Add(Tpontslist(i).x)
                item.SubItems.Add(Tpontslist(i).y)
                item.SubItems.Add(Tpontslist(i).z)
                item.SubItems.Add(Tpontslist(i).code)
                ditem.Add(item)
            Next
            ' BeginUpdate and EndUpdate wrap the bulk add so the list redraws only once.
            Me.Coorlist.BeginUpdate()
            Me.Coorlist.Items.AddRange(ditem.ToArray())
            Me.Coorlist.EndUpdate()
            'select first point
            Me.Coorlist.Items(0).Selected = True
            ew.ProgressBar.Value = 0
            ProgressBarFinish()
            printstatus("", -1)
            Cursor.Current = Cursors.Default
        End If
        Exit Sub
ERROR_Renamed:
        Err.Clear()
    End Sub
    Private Sub SSCommand1_Click()
        Dim anst As Object, myparam As GeneralParameters.Parameters
        generalParam.readparameters(myparam)
        If Block_mode.CheckState = CheckState.Checked Then
            anst = MsgBox(convertstring("Block mode is on", myparam.lang) & Chr(10) & convertstring("Sending only block section", myparam.lang), MsgBoxStyle.OkCancel, convertstring("Attention!", myparam.lang))
            If anst = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        ' Sender1 is reset only after the user confirms or block mode is off. Cancel leaves it
        ' unchanged.
        Sender1 = ""
    End Sub
    Sub insert_button_click()
        Dim itemindex As Object

        ' The new blank row goes above the first selected row. Its index is recorded as an insert
        ' (action 2) before the rows shift.
        itemindex = Coorlist.SelectedIndices(0)
        addtundo(2, itemindex, "")
        Me.Coorlist.Items.Insert(CInt(itemindex), "")
        ' Mirrors the new row into Tpontslist at the same index, keeping both collections aligned.
        InsertRowToTDlist(Me.Coorlist.Items.Item(itemindex), CInt(itemindex), Tpontslist)
        cil(LayersName.Item("Topopointsnames")) = True
    End Sub
    Sub copy_button_click()
        On Error GoTo L0
        Dim str_Renamed As String, i As Short, j As Short
        ' Entries are stored from index 1, so lclipcount is both the count and the last used
        ' index.
        lclipcount = 0
        System.Array.Clear(lclipboard, 0, lclipboard.Length)
        If Block_mode.CheckState = CheckState.Checked Then
            ' In block mode every selected row is copied; otherwise only the focused row is
            ' copied.
            For i = 0 To Coorlist.Items.Count - 1
                If Coorlist.Items.Item(CInt(i)).Selected Then
                    lclipcount = lclipcount + 1
                    MakeCoorlistLine(Coorlist.Items.Item(CInt(i)), str_Renamed)
                    ' Each entry is the row text with leading blanks removed and a " C" prefix
                    ' added.
                    lclipboard(lclipcount) = " C" & LTrim(str_Renamed)
                End If
            Next
        Else
            lclipcount = lclipcount + 1
            MakeCoorlistLine(Coorlist.FocusedItem, str_Renamed)
            lclipboard(lclipcount) = " C" & LTrim(str_Renamed)
        End If
        Exit Sub
L0:
        Select Case Err.Number
            ' Error 9 (subscript out of range) or 91 grows the buffer to 50 slots past the current
            ' count. Resume then retries the failing line.
            Case 9, 91  '// Increase size of buffer.
                ReDim Preserve lclipboard(lclipcount + 50)
                Resume
            Case Else
                Exit Sub
        End Select
    End Sub
    Sub paste_button_click()
        Dim ditem(5) As String, itemindex As Short
        Dim c As ListViewItem
        Dim j As Short
        Dim groupOpened As Boolean = False


        Try
            My.Computer.Clipboard.Clear()
            ' Opens an undo group (3). The matching end marker (4) lets undo revert the whole
            ' paste at once.
            addtundo(3, 0, "")
            groupOpened = True
            If Coorlist.Items.Count = 1 Then

                ' With a single row the paste goes at index 0; otherwise it goes at the focused
                ' row.
                itemindex = 0
            Else
                itemindex = CShort(Coorlist.FocusedItem.Index)
            End If
            ' Each line is inserted one below the previous one, so the pasted block keeps its
            ' copied order.
            For j = 1 To lclipcount
                addtundo(2, Coorlist.SelectedIndices.Item(0), lclipboard(j))
                c = New ListViewItem(ditem)
                acad.makeListitems(lclipboard(j), c)
                Me.Coorlist.Items.Insert(CInt(itemindex), c)
                InsertRowToTDlist(c, CInt(itemindex), Tpontslist)
                cil(LayersName.Item("Topopointsnames")) = True
                ' The row pushed down by the insertion is deselected, and the new row becomes the
                ' selection.
                Me.Coorlist.Items.Item(CInt(itemindex) + 1).Selected = False
                Me.Coorlist.Items.Item(CInt(itemindex)).Selected = True
                itemindex = itemindex + 1
            Next
            Lines_show.Text = " 1:" & Trim(Coorlist.Items.Count)
            addtundo(4, 0, "")
            groupOpened = False
        Catch ex As Exception
            ' If the group was opened, it is closed even on failure, so that undo still finds a
            ' matching start marker.
            If groupOpened Then
                addtundo(4, 0, "")
                Lines_show.Text = " 1:" & Trim(Coorlist.Items.Count)
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppVerName)
        End Try
    End Sub
    Private Sub undobutton_Click()
        On Error GoTo L1
        Dim undof As undofield
        Dim Action As Short, linen As Short, strng As String
        ' tundoc is the number of the newest undo record. Each record read is consumed by
        ' decrementing it.
        If tundoc > 0 Then
            ' Closes channel 10 first, in case it was left open, before opening the undo file as
            ' random-access records.
            FileClose(10)
            FileOpen(10, AppPath & "\tundo", OpenMode.Random, , , Len(undof))
            cil(LayersName("Topopointsnames")) = True
            FileGet(10, undof, tundoc)
            Action = undof.Action
            linen = undof.linen
            strng = undof.strng
            tundoc = tundoc - 1
            Coorlist.SelectedItems.Clear()
            ' A plain record is reverted alone. An end marker (4) instead starts a loop that
            ' reverts records back to the group's start marker (3), which is also passed to
            ' undofrac.
            If Action <> 4 Then
                Action = undof.Action
                linen = undof.linen
                strng = undof.strng
                undofrac(Action, linen, strng)
            Else
                Do Until Action = 3 Or tundoc <= 0
                    FileGet(10, undof, tundoc)
                    Action = undof.Action
                    linen = undof.linen
                    strng = undof.strng
                    tundoc = tundoc - 1
                    undofrac(Action, linen, strng)
                Loop
            End If

            FileClose(10)
        End If
        Exit Sub
L1:
        FileClose(10)
        ' On an error the file is reopened, and execution continues at the line after the failing
        ' one.
        FileOpen(10, AppPath & "\tundo", OpenMode.Random, , , Len(undof))

        Resume Next
    End Sub
    Private Sub Command1_Click()
        TcoorDcoorFunctions.TD_dH(Coorlist, Block_mode, 0)
    End Sub
    Private Sub UpdateBlocksRotation()
        Dim myparam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(myparam)
        If myparam.Topo_Blocks_Mode Then
            Dim ans As Short
            ' Above 10000 rows the user is asked to confirm before the block scan, because it may
            ' take long.
            If Coorlist.Items.Count > 10000 Then
                ans = MsgBox(convertstring("According to the current size of project,", myparam.lang) & Chr(10) & _
                             convertstring("Updating the block's rotation will need a lot of system's resources", myparam.lang) & Chr(10) & _
                             convertstring("and therefore might take a long time.", myparam.lang) & Chr(10) & _
                             convertstring("Press 'OK' to continue or 'Cancel' to abort.", myparam.lang), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation, AppVerName)
                ' A result of 1 is OK; Cancel skips the block scan.
                If ans = 1 Then GeneralFiltering.ScanBlocksInDrawing(Coorlist, 1)
            Else
                GeneralFiltering.ScanBlocksInDrawing(Coorlist, 1)
            End If
        End If
    End Sub

    Private Sub NewCoordinatesSystem()
        On Error GoTo L0
        ' SecScaleFormsender tells the shared dialog which caller opened it. It is set before the
        ' modal dialog and cleared afterwards.
        TcoorDcoorFunctions.SecScaleFormsender = 1
        Dim SecScaleForm As New secscales
        SecScaleForm.Text = "New coordinates system"
        SecScaleForm.ShowDialog()
        SecScaleForm.Dispose()
        TcoorDcoorFunctions.SecScaleFormsender = 0
        Exit Sub
L0:
        Err.Clear()
    End Sub
    Private Sub FilterCoordinatesText()
        On Error GoTo L0
        Dim val2 As Short = 1
        GeneralFiltering.Filter_Text_Standard_Mode(val2)
        Exit Sub
L0:
        Err.Clear()
    End Sub

    Private Sub CoordinatesReport()
        On Error GoTo L0
        Dim ans, l, k
        Dim str_Renamed As String
        Dim myparam As GeneralParameters.Parameters, nopp As Boolean
        Dim ss, st As String

        generalParam.readparameters(myparam)
        ' Deletes the previous report file so the new report starts empty.
        If Dir(project & ".rptn") <> "" Then
            Kill(project & ".rptn")
        End If
        str_Renamed = Space(85)
        ' greportaddnew reports whether the line was added. Every call is checked, and the report
        ' stops at the first failure.
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub

        str_Renamed = Space(85)
        ' Language 1 uses the alternate heading, empty-list message and column layout.
        If myparam.lang = 1 Then
            Mid(str_Renamed, 1, 30) = "רשימת נקודות טופוגראפיה"
            st = "לא נמצאו נקודות טופוגראפיה"
        Else
            Mid(str_Renamed, 1, 30) = "COORDINATES"
            st = "No topography points found"
        End If
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub

        str_Renamed = Space(85)
        Mid(str_Renamed, 1) = "+---------------------------------------------------------------------+"
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub

        If myparam.lang <> 1 Then
            str_Renamed = "|   REFERENCE   |     EAST     |    NORTH     |  ELEVATION  |  CODES  |"
        Else
            str_Renamed = "|   Z   |       Y      |        X     |          No         |   קוד   |"
        End If
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub

        Mid(str_Renamed, 1) = "+---------------------------------------------------------------------+"
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub
        ' The column boundaries of this template match the positions used below: name at 2, east
        ' at 20, north at 34, elevation at 49 and code at 64.
        ss = "|               |              |              |             |         |"
        For l = 0 To Tpontslist.Count - 1
            str_Renamed = ss
            ' In block mode only selected rows are reported. This relies on Coorlist row l
            ' matching Tpontslist point l.
            If Block_mode.CheckState = CheckState.Unchecked Or _
                (Block_mode.CheckState = CheckState.Checked And Coorlist.Items.Item(l).Selected) Then
                CoorFindFromList(Tpontslist(CInt(l)))
                Mid(str_Renamed, 2, 15) = findn
                ' -5000.555 marks a missing coordinate. The code is written only when the
                ' elevation is also present.
                If findx <> -5000.555 Then
                    nopp = True
                    Mid(str_Renamed, 20, 11) = makeC(findx)
                    If findY <> -5000.555 Then
                        Mid(str_Renamed, 34, 11) = makeC(findY)
                        If findh <> -5000.0! Then
                            Mid(str_Renamed, 49, 8) = makeC(findh)
                            Mid(str_Renamed, 64, 5) = gCOD
                        End If
                    End If
                    ans = greportaddnew(str_Renamed)
                    If Not ans Then Exit Sub
                End If
            End If
        Next
        ' nopp is set once any point with an east value is written. Otherwise the "no points" line
        ' is added instead.
        If Not nopp Then
            str_Renamed = "      " & st & "      "
            ans = greportaddnew(str_Renamed)
            If Not ans Then Exit Sub
        End If

        str_Renamed = "+---------------------------------------------------------------------+"
        ans = greportaddnew(str_Renamed)
        If Not ans Then Exit Sub

        ans = greportaddnew(" ")
        If Not ans Then Exit Sub

        ans = greportaddnew("***")
        If Not ans Then Exit Sub

        ' loader is set to 22 before the report form is shown, modeless and owned by this form.
        loader = 22
        VB6.ShowForm(greport, 0, Me)
        greport.Listnew.Focus()
        Exit Sub
L0:
        Err.Clear()
    End Sub
End Class

' Loads survey points from text files of several formats into the form's point list and offers
' list-wide actions: clipping against already-listed points, selecting every row, and filling
' heights from a triangulation. Loadfrom_button_Click converts the chosen file into AppPath\tmp1.
' It may then call ClipIntersectionArea, which can rewrite tmp1 or delete existing rows. Next it
' parses tmp1 into ListViewItems and appends each raw line to the project .tco file. Coorlist and
' Tpontslist are kept row-for-row in step: every add, update or removal is applied to both at the
' same index. coor_find and CoorFindFromList pass coordinates through the shared findx, findY and
' findn fields, so each call must come before reading them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a convex hull from the coordinates already in Coorlist and tests each point of tmp1
    ''' against it with SelectPoint. At the first failed test the user picks an option: abort, drop
    ''' failing points from the load, or keep the whole new file and delete old rows that fail a
    ''' test against the new file's hull.
    ''' </summary>
    Private Sub ClipIntersectionArea()
        On Error GoTo ErrorHandler

        Dim p, i, n, i3 As Integer
        Dim CH1() As LandXml.PointsTD
        Dim CH2() As LandXml.PointsTD
        Dim CH1Copy() As LandXml.PointsTD
        Dim a() As Double
        Dim a1() As Double
        Dim ab As Boolean
        Dim dummyPointMessageDisplayed As Boolean
        Dim paramdum As GeneralParameters.Parameters
        Dim ii As Object
        Dim f As String
        Dim amarr() As String
        Dim u, k As Short
        Dim vblTempArray() As String
        Dim j As Short

        ' CH1 is filled from index 1, leaving slot 0 unused. Code stores the list index as text so
        ' a hull point can be traced back to its row.
        For ii = 0 To Coorlist.Items.Count - 1
            With Coorlist.Items
                coor_find(.Item(ii))
            End With

            ' Items whose coordinates coor_find marks with -5000.555 are skipped, so they neither
            ' shape the hull nor get removed later.
            If findx = -5000.555 Then GoTo nextstep

            p = p + 1
            ReDim Preserve CH1(p)
            CH1(p).Code = CStr(ii)
            CH1(p).X = findx
            CH1(p).Y = findY

nextstep:
        Next ii
        ' The copy keeps every listed point in list order for the removal pass, whatever
        ' MakeConvexHull does with CH1; n keeps their count.
        CH1Copy = Support.CopyArray(CH1)
        n = p
        MakeConvexHull(CH1, p, i, a)
        ' MakeConvexHull returns the hull size in i. With fewer than 3 vertices there is no area,
        ' so tmp1 is left as it was and loads unchanged.
        If i < 3 Then GoTo finish

        FileClose(1)
        FileClose(2)
        FileOpen(1, AppPath & "\tmp1", OpenMode.Input)
        'Open the "tmp1" file For reading.
        FileOpen(2, project & ".tmp2", OpenMode.Output) 'So that it will be able to materialise the topo - only points that are outside or the polygon defined above (defined by their coordinates to be more acurate)
        Do   'Writes the list of topographical points
            f = LineInput(1) ' tmp file is the topo list
            If Len(f) > 1 Then

                ' Splitting on a single space leaves empty tokens where spaces repeat, and the
                ' loop below drops them. For example, "P1  100 200" becomes P1, "", 100, 200,
                ' which packs to P1, 100, 200 with j = 3.
                amarr = Split(f, Chr(32))
                j = 0
                vblTempArray = Nothing

                If UBound(amarr) > 0 Then
                    For u = 0 To UBound(amarr)

                        If amarr(u) <> "" Then
                            ReDim Preserve vblTempArray(j)
                            vblTempArray(j) = amarr(u)
                            j = j + 1
                        End If

                    Next u

                    ' A point needs name, X and Y; height and code are read only when a fourth or
                    ' fifth field exists.
                    If j > 2 Then
                        i3 = i3 + 1
                        ReDim Preserve CH2(i3)
                        CH2(i3).Name = vblTempArray(0)
                        CH2(i3).X = vblTempArray(1)
                        CH2(i3).Y = vblTempArray(2)
                        If j > 3 Then
                            CH2(i3).z = vblTempArray(3)
                        End If
                        If (j > 4) Then
                            CH2(i3).Code = vblTempArray(4)
                        End If
                    End If

                    ' Every parsed line joins CH2, but testing stops once ab is set; after that,
                    ' lines are only gathered for the second hull.
                    If ab = False Then
                        If SelectPoint(CDbl(CH2(i3).X), CDbl(CH2(i3).Y), a) = False Then
                            ' The dialog appears only once. The option read right after it governs
                            ' every later failing point, since paramdum is not read again.
                            If dummyPointMessageDisplayed = False Then
                                gMessageFormFlag = 36
                                MessageForm.ShowDialog()
                                generalParam.readparameters(paramdum)
                                dummyPointMessageDisplayed = True
                            End If
                            ' Options 0 and 1 return before tmp2 is copied over tmp1, so the file
                            ' loads unclipped.
                            If paramdum.ClipIntersectionOption = 0 Or
                                paramdum.ClipIntersectionOption = 1 Then Exit Sub
                            ' Option 2 leaves the point out of tmp2 and keeps testing later
                            ' points.
                            If paramdum.ClipIntersectionOption = 2 Then
                            Else
                                ab = True
                            End If
                        Else
                            'Put topo point into topo point file for processsing
                            PrintLine(2, f) 'So that it will be able to materialise the topo - only points that are outside or the polygon defined above (defined by their coordinates to be more acurate)
                        End If
                    End If
                End If
            End If
        Loop Until (EOF(1)) Or Coorlist.Items.Count = 2147483646
        FileClose(1)
        FileClose(2)
        ' In this mode tmp1 is not touched, so the whole new file loads. Instead, listed points
        ' that fail SelectPoint against the new file's hull are deleted.
        If ab = True Then
            i = 0
            ' i is reset because MakeConvexHull returns the new hull's size through it.
            MakeConvexHull(CH2, i3, i, a1)
            If i > 0 Then
                Coorlist.SelectedItems.Clear()
                For i = 1 To n
                    'if point from inner data is within the outer boundary we must remove it
                    If SelectPoint(CDbl(CH1Copy(i).X), CDbl(CH1Copy(i).Y), a1) = False Then
                        ' The stored Code is still a valid row index here because no rows have
                        ' been removed yet.
                        Coorlist.Items(CShort(CH1Copy(i).Code)).Selected = True
                    End If
                Next
                k = 1
                i = 0
                ' After RemoveAt(i) the next row shifts into i, so i is stepped back before the
                ' increment. For example, with rows 2 and 3 selected, row 2 is removed, old row 3
                ' becomes row 2, i stays at 2, and that row is removed too. Removing the
                ' Tpontslist row at the same index keeps both lists aligned.
                Do While i <= Coorlist.Items.Count - 1
                    If Coorlist.Items(i).Selected Then
                        ' Remove selected item
                        Coorlist.Items.RemoveAt(i)
                        RemoveRowTDlist(i, Tpontslist)
                        i = i - 1

                    End If
                    i = i + 1
                Loop
            End If
        Else
            ' Without the switch, only the lines written to tmp2 survive as the new tmp1.
            FileCopy(project & ".tmp2", AppPath & "\tmp1")
            Kill(project & ".tmp2")
        End If
finish:

        Exit Sub


' Any error ends the clip silently, and the caller goes on to load whatever tmp1 holds at that
' point.
ErrorHandler:
        Err.Clear()
    End Sub

    Private Sub Locate_button_Click()

        a14Locatebutton(MakeCoorlistLineFromCoorDeal())

    End Sub

    ''' <summary>
    ''' Asks for a file, converts it to AppPath\tmp1 by format, optionally clips it, then loads it
    ''' row by row into Coorlist and Tpontslist while appending each line to the project .tco file.
    ''' </summary>
    Private Sub Loadfrom_button_Click()

        Dim ITEM As FixedLengthString = New FixedLengthString(80)
        Dim L As String
        Dim p As Short
        Dim answer As GeneralParameters.Parameters
        Dim xx, yy, zz, b, w2, D As String
        Dim Lst() As String
        Dim a As Short
        Dim u As Short
        Dim vblTempArray(5) As String
        Dim mmsg As Object
        Dim t As List(Of ListViewItem)

        On Error GoTo ErrorHandler
        If IsNothing(lastFileName) Then lastFileName = ""
txt:
        ' answer is still default on the first pass, so ASCI is 0 and FilterIndex becomes 1. After
        ' an error resumes here, answer holds the stored parameters.
        If answer.ASCI = 1 Then
            OpenFileDialog1.FilterIndex = 3
        Else
            OpenFileDialog1.FilterIndex = 1
        End If
        OpenFileDialog1.Title = "Load from text file"
        ' FilterIndex is the 1-based position of the chosen entry in this filter list, and the
        ' branches below test those positions.
        OpenFileDialog1.Filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|Reg Files (*.reg)|*.reg|Area\Job Files (*.Are,*.Job)|*.are;*.job|Med Files (*.Med)|*.med|Topcon700/HP48 Files (*.Rw5)|*.rw5|Topcon700(2) (*.xyz/*.*)|*.xyz;*.*"
        OpenFileDialog1.Filter = OpenFileDialog1.Filter & "|Topcon GTS 720/7000 (*.*)|*.*|Leica data (*.gsi/*.gif/*.gre)|*.gsi;*.gif;*.gre|Sokkia CRD (*.crd)|*.crd|geoFENNEL 3DR05(*.*)|*.*|NTS600 (*.dat)|*.dat"

        OpenFileDialog1.FileName = lastFileName
        'use existing lastfilename, as this should be active in RATools - less confusion
        generalParam.readparameters(answer)
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        lastFileName = OpenFileDialog1.FileName
        lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)

        ' This format goes to its own decoder and nothing is added to the list.
        If OpenFileDialog1.FilterIndex = 9 Then
            'no display on screen, no actions taken here for the time being
            Decode_LeicaGsi16_POS_OBS(OpenFileDialog1.FileName)
            Exit Sub
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
200:
        ' Every branch leaves its result in AppPath\tmp1 for the parsing loop. Order matters:
        ' index 3 or a .reg name wins first, then index 4, then a .med name before the remaining
        ' indices.
        p = OpenFileDialog1.FilterIndex
        If p = 3 Or LCase(Microsoft.VisualBasic.Right(Trim(lastFileName), 3)) = "reg" Then 'reg file
            ConvertRegToTxt((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf p = 4 Then
            convertgeotocivil1((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf Trim(UCase(Microsoft.VisualBasic.Right(OpenFileDialog1.FileName, 3))) = Trim(UCase("med")) Then
            'MED block start
            FileClose(2)
            FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input)
            FileClose(3)
            FileOpen(3, AppPath & "\tmp1", OpenMode.Output) ' Open file.
            Do While Not EOF(2) ' Loop until end of file.
                If EOF(2) Then
                    Exit Do
                End If
                ' ITEM is fixed at 80 characters, so each line is padded or cut to 80 and the Mid
                ' writes at column 40 work even on short lines. Columns 7–8 move to 40–41 and are
                ' blanked; then a space is inserted after column 18, so those two characters end
                ' at 41–42 in an 81-character line.
                ITEM.Value = LineInput(2)

                L = Mid(ITEM.Value, 7, 2)
                Mid(ITEM.Value, 7, 2) = "  "
                Mid(ITEM.Value, 40, 2) = L
                ITEM.Value = Microsoft.VisualBasic.Left(ITEM.Value, 18) & " " & Mid((ITEM.Value), 19)

                PrintLine(3, (ITEM.Value))

            Loop
            FileClose(2)
            FileClose(3)
            'MED blockend
        ElseIf p = 5 Then
            ConvertRAWtoXY((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf p = 6 Then
            convert700((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf p = 7 Then
            convertGTS720((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf p = 10 Then
            Med1((OpenFileDialog1.FileName), AppPath & "\tmp1")
        ElseIf p = 12 Then
            NTS660MeasureLoad((OpenFileDialog1.FileName), AppPath & "\tmp1")
        Else
            ' Any other format is copied as is; open file numbers are closed first so they are
            ' free for reuse.
            FileClose(2)
            FileClose(3)
            FileClose(1)
            FileClose(4)
            FileCopy(OpenFileDialog1.FileName, AppPath & "\tmp1")
        End If

        If DecimalComma = True Then ConvertFileCommatoPeriod(AppPath & "\tmp1")

        ' Clipping runs on tmp1 before it is read and may shorten it or delete existing rows.
        If answer.ClipIntersectionArea = 1 Then
            If Coorlist.Items.Count > 0 Then
                ClipIntersectionArea()
            End If
        End If

        ' New rows are collected in t and added to Coorlist in one AddRange, while Tpontslist
        ' receives each row as it is read.
        t = New List(Of ListViewItem)

        FileClose(1)
        FileClose(2)
        FileOpen(1, AppPath & "\tmp1", OpenMode.Input)
        'Open the "tmp1" file For reading.

        FileOpen(2, project & ".tco", OpenMode.Append) 'So that it will be able to materialise the topo - only points that are outside or the polygon defined above (defined by their coordinates to be more acurate)

        Do   'Writes the list of topographical points
            D = LineInput(1) ' tmp file is the topo list

            ' Only a .csv name switches to comma splitting; every other file is split on spaces.
            If LCase(Microsoft.VisualBasic.Right(Trim(lastFileName), 3)) = "csv" Then
                Lst = Split(D, ",") ' if cadastre file
            Else
                Lst = Split(D) ' if anny other file

            End If

            ' The six slots are cleared for each line, so fields missing from a short line stay
            ' Nothing. A line with a single token is not listed but is still written to the .tco
            ' file.
            ReDim vblTempArray(5)
            a = 0

            If UBound(Lst) > 0 Then
                For u = 0 To UBound(Lst)

                    If Lst(u) <> "" Then
                        vblTempArray(a) = Lst(u)
                        a = a + 1
                    End If

                Next u

                ' The first field becomes the item text and the next four become subitems, in file
                ' order.
                yy = vblTempArray(0)
                xx = vblTempArray(1)
                zz = vblTempArray(2)
                b = vblTempArray(3)
                w2 = vblTempArray(4)
                Dim lvi As ListViewItem = New ListViewItem(yy)
                lvi.SubItems.Add(xx)
                lvi.SubItems.Add(zz)
                lvi.SubItems.Add(b)
                lvi.SubItems.Add(w2)
                t.Add(lvi)
                'up-date tcotoTDlist
                AddRowToTDlist(lvi, Tpontslist)

            End If

            cil(LayersName("Topopointsnames")) = True
            PrintLine(2, (D))

            ' Key code 27 is Esc. It stops the load; the rows read so far, already in Tpontslist and
            ' the project file, are added to Coorlist, and tmp1 is not deleted.
            If GetAsyncKeyState(27) < 0 Then
                FileClose(1)
                FileClose(2)
                Coorlist.Items.AddRange(t.ToArray())
                t = Nothing
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                Exit Sub
            End If

        Loop Until EOF(1) Or Coorlist.Items.Count = 2147483646

        FileClose(1)
        FileClose(2)

        ' tmp1 is deleted only after a complete pass; the Esc and error paths leave it in place.
        Kill(AppPath & "\tmp1")

        'Put all coordinates into the screen
        Coorlist.BeginUpdate()
        Coorlist.Items.AddRange(t.ToArray())
        t = Nothing
        Coorlist.EndUpdate()
        ' Lines_show displays "1:" followed by the new row count.
        Lines_show.Text = "1:" & Trim(Coorlist.Items.Count)


        ' From 40,001 to 80,000 rows, the prompt needs block mode and a nonzero tce. Above 80,000
        ' it also needs tpn and tpe nonzero. Answering Yes clears those settings and saves them.
        If Coorlist.Items.Count > 40000 And Coorlist.Items.Count <= 80000 Then
            generalParam.readparameters(answer)
            If answer.Topo_Blocks_Mode = True And answer.tce <> 0 Then
                mmsg = MsgBox(convertstring("The file  includes more than 40,000 points.", answer.lang) & vbLf & convertstring("To optimize your work speed, it is strongly advised to display topography points as texts rather than Blocks and to remove labels from contour lines.", answer.lang) & vbLf & convertstring("Press 'Yes' to effect changes or 'No' to continue working with no changes.", answer.lang), vbExclamation + vbYesNo, AppVerName)
                If mmsg = vbYes Then
                    answer.Topo_Blocks_Mode = False
                    answer.tce = 0 ' It is assumed that if they ask to show only topo points and not blocks they will not want the levels in the points
                    generalParam.writeparameters(answer)
                End If

            End If
        Else
            If Coorlist.Items.Count > 80000 Then
                generalParam.readparameters(answer)
                If answer.Topo_Blocks_Mode = True And answer.tce <> 0 And answer.tpn <> 0 And answer.tpe <> 0 Then
                    mmsg = MsgBox(convertstring("The file  includes more than 80,000 points.", answer.lang) & vbLf & convertstring("To optimize your work speed, it is strongly advised to display topography points as 'Points' objects rather than Blocks and to remove labels from contour lines.", answer.lang) & vbLf & convertstring("Press 'Yes' to effect changes or 'No' to continue working with no changes.", answer.lang), vbExclamation + vbYesNo, AppVerName)
                    If mmsg = vbYes Then
                        answer.Topo_Blocks_Mode = False
                        answer.tce = 0
                        answer.tpn = 0
                        answer.tpe = 0
                        generalParam.writeparameters(answer)
                    End If
                End If
            End If
        End If

        ' An empty list gets one blank row, mirrored in Tpontslist, so Item(0) exists for the
        ' selection below.
        If Coorlist.Items.Count = 0 Then
            Coorlist.Items.Add("")
            AddRowToTDlist(Coorlist.Items(0), Tpontslist)
            cil(LayersName("Topopointsnames")) = True
        End If

        Coorlist.Items(0).Selected = True



        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub

' Rows parsed before the error are already in Tpontslist and the .tco file, so they are added to
' Coorlist to keep the lists aligned. Every error then resumes at txt and reopens the dialog;
' Cancel leaves the sub.
ErrorHandler:
        FileClose(2)
        FileClose(3)
        FileClose(1)
        If t IsNot Nothing Then
            Coorlist.Items.AddRange(t.ToArray())
            t = Nothing
        End If
        Select Case Err.Number

            Case 53

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                MsgBox(convertstring("File not found", answer.lang), vbInformation, convertstring("Error message", answer.lang))

                Resume txt

        End Select

        MsgBox(ErrorToString(Err.Number), vbInformation, "Error message")

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(2)

        FileClose(3)
        FileClose(1)
        Resume txt

    End Sub
    ''' <summary>
    ''' Selects every row in Coorlist.
    ''' </summary>
    Private Sub Markallbutton_Click()
        Dim i As Integer
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Hiding the list while selecting keeps it from redrawing once per row.
        Coorlist.Visible = False
        For i = 0 To Coorlist.Items.Count - 1
            Coorlist.Items(i).Selected = True
        Next i
        Coorlist.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Modebox_SelectedIndexChanged(eventSender As System.Object, eventArgs As System.EventArgs) Handles ModeBox.SelectedIndexChanged
        acad.TcoorDcooroptions(0, ModeBox, Me, Coorlist)
    End Sub

    Private Sub Modebox_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles ModeBox.Enter
        ' Focus moves straight to Coorlist unless a14 is set.
        If Not a14 Then Coorlist.Focus()
    End Sub

    ''' <summary>
    ''' Replaces point heights with values interpolated from the project triangulation. In block
    ''' mode this covers every selected row; otherwise it covers only the first selected row.
    ''' </summary>
    Private Sub plush_Click()
        Dim tmpc As Single
        Dim a As Short
        Dim temps As String
        Dim coor As ListViewItem
        Dim answer As GeneralParameters.Parameters
        Dim Xn() As Double
        Dim Yn() As Double
        Dim Zn() As Single
        Dim groupOpen As Boolean = False

        On Error GoTo ErrorHandler
        generalParam.readparameters(answer)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        somefunc.printstatus((convertstring("Adding heights...", answer.lang)), -1)


        Dim XtringTmp As String
        Dim XtringTmp1 As String
        XtringTmp = project & ".cor"
        XtringTmp1 = project & ".tri"
        Dim Tr(1) As Integer
        Dim nu(1) As Integer
        Dim nt(1) As Integer


        ' Loads the project's .cor and .tri files into the arrays that Level3 uses to interpolate
        ' a height at findx, findY.
        Call ReadFromFiles(Xn, Yn, Zn, Tr, nu, nt, XtringTmp, XtringTmp1, 0, 0)

        If (Block_mode.CheckState = System.Windows.Forms.CheckState.Checked) Then

            ' addtundo(3) opens an undo group and addtundo(4) closes it. groupOpen lets
            ' ErrorHandler close a group left open by an error.
            addtundo(3, 0, "")
            groupOpen = True

            For a = 0 To Coorlist.Items.Count - 1
                If Coorlist.Items(a).Selected Then

                    If Trim(Coorlist.Items.Item(a).Text) <> "" Then


                        ' Coordinates come from the Tpontslist row at the same index.
                        ' CoorFindFromList sets findx, findY and findn, which Level3 and makepoint
                        ' read.
                        CoorFindFromList(Tpontslist.Item(a))
                        tmpc = Level3(findx, findY, Xn, Yn, Zn, Tr, nu, nt, 0)

                        ' Level3 returns -5000 when no height is found, and the row is then left
                        ' unchanged.
                        If tmpc <> -5000 Then

                            makepoint(findn, makeNum(findx), makeNum(findY), makeNum(tmpc), coor, gCOD)
                            ' The row's old text is recorded for undo before the new item replaces
                            ' it.
                            MakeCoorlistLine(Coorlist.Items(a), temps)
                            addtundo(0, a, (temps))
                            Coorlist.Items(a) = coor
                            updateRowToTDlist(Coorlist.Items(a), Tpontslist, a)

                        End If
                    End If
                End If
            Next a
            cil(LayersName("Topopointsnames")) = True
            addtundo(4, 0, "")
            groupOpen = False
        Else

            ' With no selection Item(0) raises an error, and the sub ends through ErrorHandler.
            a = Coorlist.SelectedIndices.Item(0)
            If a > -1 Then


                coor = Coorlist.Items(a)

                If Trim(coor.Text) <> "" Then

                    coor_find(coor)
                    tmpc = Level3(findx, findY, Xn, Yn, Zn, Tr, nu, nt, 0)

                    If tmpc <> -5000 Then

                        makepoint(findn, makeNum(findx), makeNum(findY), makeNum(tmpc), coor, gCOD)
                        MakeCoorlistLine(Coorlist.Items(a), temps)
                        addtundo(0, a, (temps))
                        Coorlist.Items(a) = coor

                        updateRowToTDlist(Coorlist.Items(a), Tpontslist, a)

                    End If
                    cil(LayersName("Topopointsnames")) = True
                End If

            End If
        End If
        ' After the block-mode loop, a equals Items.Count, so nothing is built. In single mode a
        ' is the updated row.
        If a < Coorlist.Items.Count Then CoorDealBuilder(Coorlist.Items(a))
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        somefunc.printstatus((""), -1)

        Exit Sub

ErrorHandler:
        ' Closes an undo group left open by the error so later undo entries are not nested in it.
        If groupOpen Then addtundo(4, 0, "")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        somefunc.printstatus((""), -1)
        MsgBox(ErrorToString(Err.Number), vbInformation, "Error message")

    End Sub
    Private Sub printbutton_Click()

    End Sub
End Class

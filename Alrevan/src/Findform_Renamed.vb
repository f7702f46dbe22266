' Runs a find dialog that searches the Topo or Design point lists, or the rows of the Distomat
' grid, and highlights the matches in the matching list view. Find next (Command1) starts just
' after the shared whatcount position, stops at the first point whose name, height or code
' matches, selects that row and stores its position, and resets the position to zero once it
' passes the end. Find all (Command2) walks every point and adds each match to the selection. Name
' and height text may be a comma-separated list split by GetNames, and IsNameExist tests each
' entry either as an exact value or, through CheckIfRangeIn, as a numeric range such as 10-20.
' Point list indexes are assumed to line up one-to-one with list view rows.
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support


Friend Class Findform_Renamed
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Next Distomat grid row for FindDistomat to start from; it is 0 after Load and is raised to 1
    ''' on first use.
    ''' </summary>
    Private FindIndex As Short
    ''' <summary>
    ''' The point list searched by Find next, set to Tpontslist or Dpontslist on each click.
    ''' </summary>
    Private currentplist As New List(Of MyTopo.TDpoints)
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub
    ''' <summary>
    ''' Find next: scans points after the last hit, reading findn, findh and gCOD after each
    ''' CoorFindFromList call, and selects the first match. Any error is silently swallowed by the
    ''' Catch.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles command1.Click
        Dim FirstTime As Integer

        Dim s As ListView
        Dim NamesToFind() As String
        Dim findstr As String
        Dim HeigthFound As Short
        Dim FindStrH As String
        Dim i As Long
        Dim FindStrVal As Single
        Dim useNamelist As Boolean = False
        Dim mi As ListViewItem
        Dim CoorL As String
        Try
            If findwhat.SelectedIndex = 0 Or findwhat.SelectedIndex = 1 Then
                ' GetNames trims its ByRef argument, so it gets a copy to leave the textbox text
                ' unchanged. Codes (mode 2) are never split into lists.
                Dim findstr_temp As String = Findstring.Text
                useNamelist = GetNames(NamesToFind, findstr_temp)
            End If
            findstr = Microsoft.VisualBasic.Trim(Findstring.Text)
            ' Empty text gives -5000 as the numeric target; name search stops just below, but
            ' height modes still run, so with "at least" every height of -5000 or more matches.
            If findstr = "" Then
                FindStrVal = -5000
            Else
                FindStrVal = PortVal(Findstring.Text)
            End If

            If (findstr = "" And findwhat.SelectedIndex = 0) Then
                Return
            End If
            If lookin.Text = "Topo" Then
                currentplist = Tpontslist
                s = tcoor.Coorlist
            ElseIf lookin.Text = "Design" Then
                currentplist = Dpontslist
                s = dcoor.Coorlist
            ElseIf lookin.Text = "Distomat" Then
                FindDistomat()
                Return
            End If
            ' whatcount holds the 1-based position of the last hit, so scanning starts after it:
            ' whatcount 3 starts at FirstTime 4, which is list index 3.
            FirstTime = whatcount + 1
            i = currentplist.Count
            If i > 0 Then
                While FirstTime <= i
                    CoorFindFromList(currentplist.Item(FirstTime - 1))
                    ' Points with a blank name are skipped in every search mode.
                    If Microsoft.VisualBasic.Trim(findn) <> "" Then
                        If findwhat.SelectedIndex = 2 Then
                            If Microsoft.VisualBasic.Trim(UCase(gCOD)) = Microsoft.VisualBasic.Trim(UCase(findstr)) Then
                                HeigthFound = 1
                                Exit While
                            End If

                        End If
                        If findwhat.SelectedIndex = 0 Then
                            If IsNameExist(useNamelist, NamesToFind, findstr, findn) Then
                                HeigthFound = 1
                                Exit While
                            End If

                        End If
                        If findwhat.SelectedIndex = 1 Then
                            ' Height mode 0 is an exact value or list/range match, 1 is at least
                            ' and 2 is at most the entered value.
                            Select Case HeightMode.SelectedIndex
                                Case 0
                                    ' Str adds a leading space to non-negative numbers;
                                    ' IsNameExist trims before exact comparison.
                                    FindStrH = Str(findh)
                                    If IsNameExist(useNamelist, NamesToFind, findstr, FindStrH) Or findh = FindStrVal Then
                                        HeigthFound = 1
                                        Exit While
                                    End If
                                Case 1
                                    If (findh >= FindStrVal) Then
                                        HeigthFound = 1
                                        Exit While
                                    End If
                                Case 2
                                    If (findh <= FindStrVal) Then

                                        HeigthFound = 1
                                        Exit While
                                    End If
                            End Select
                        End If
                    End If
                    FirstTime = FirstTime + 1
                End While
                ' Exit While leaves FirstTime on the matching point, so FirstTime - 1 is its
                ' zero-based list view row, and storing FirstTime makes the next click start after
                ' it.
                If HeigthFound = 1 Then
                    s.OwnerDraw = True
                    s.SelectedItems.Clear()
                    s.Items(FirstTime - 1).Focused = True
                    s.Items(FirstTime - 1).Selected = True
                    s.EnsureVisible(FirstTime - 1)
                    MakeCoorlistLine(s.Items.Item(FirstTime - 1), findstr)
                    MakeCoorDealFromCoorlist(findstr)
                    whatcount = FirstTime
                End If
                ' The loop ran past the end without a hit, so the next click wraps to the first
                ' point.
                If FirstTime > i Then
                    whatcount = 0
                End If
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Find all: clears the selection once, then selects every matching row so results accumulate.
    ''' s is late-bound.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        On Error GoTo err_
        Dim s
        Dim FirstTime As Integer
        Dim findstr As String
        Dim HeigthFound As Short
        Dim FindStrH As String
        Dim FindStrVal As Single
        Dim NamesToFind() As String
        Dim coordealstr As String
        Dim usenamelist As Boolean = False
        Dim Tdlist As List(Of MyTopo.TDpoints)
        If findwhat.SelectedIndex = 0 Or findwhat.SelectedIndex = 1 Then
            Dim findstr_temp As String = Findstring.Text
            usenamelist = GetNames(NamesToFind, findstr_temp)
        End If
        findstr = Microsoft.VisualBasic.Trim(Findstring.Text)

        If findstr = "" Then
            FindStrVal = -5000
        Else
            FindStrVal = PortVal(Findstring.Text)
        End If
        If (findstr = "" And findwhat.SelectedIndex = 0) Then
            Return
        End If
        ' Any choice other than Topo searches Design; Activated disables this button for Distomat.
        If lookin.Text = "Topo" Then
            s = tcoor.Coorlist
            Tdlist = Tpontslist
        Else
            s = dcoor.Coorlist
            Tdlist = Dpontslist
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        s.OwnerDraw = True
        s.SelectedItems.Clear()
        For FirstTime = 0 To Tdlist.Count - 1
            CoorFindFromList(Tdlist.Item(FirstTime))
            If findwhat.SelectedIndex = 2 Then
                If Microsoft.VisualBasic.Trim(UCase(gCOD)) = Microsoft.VisualBasic.Trim(UCase(findstr)) Then
                    s.Items(FirstTime).Selected = True
                    s.Items(FirstTime).Focused = True
                    s.EnsureVisible(FirstTime)
                    MakeCoorlistLine(s.FocusedItem, coordealstr)
                    MakeCoorDealFromCoorlist(coordealstr)
                End If
            End If
            If findwhat.SelectedIndex = 0 Then
                ' With no comma list, a plain case-insensitive equality of name and text is also
                ' accepted.
                If IsNameExist(usenamelist, NamesToFind, findstr, findn) Or (Not usenamelist And UCase(findn) = UCase(findstr)) Then
                    s.Items(FirstTime).Selected = True
                    s.Items(FirstTime).Focused = True
                    s.EnsureVisible(FirstTime)
                    MakeCoorlistLine(s.FocusedItem, coordealstr)
                    MakeCoorDealFromCoorlist(coordealstr)
                End If

            End If
            If findwhat.SelectedIndex = 1 Then
                ' Reset for each point so one hit does not carry over to later points.
                HeigthFound = 0
                Select Case HeightMode.SelectedIndex
                    Case 0
                        FindStrH = Str(findh)
                        If IsNameExist(usenamelist, NamesToFind, findstr, FindStrH) Or findh = FindStrVal Then
                            HeigthFound = 1
                        End If
                    Case 1
                        If (findh >= FindStrVal) Then
                            HeigthFound = 1
                        End If
                    Case 2
                        If (findh <= FindStrVal) Then
                            HeigthFound = 1
                        End If
                End Select
                ' Only height matches require a non-blank point name here.
                If HeigthFound = 1 And Microsoft.VisualBasic.Trim(Tdlist(FirstTime).name) <> "" Then
                    s.Items(FirstTime).Selected = True
                    s.Items(FirstTime).Focused = True
                    s.EnsureVisible(FirstTime)
                    MakeCoorlistLine(s.FocusedItem, coordealstr)
                    MakeCoorDealFromCoorlist(coordealstr)
                End If
            End If
        Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' An error ends the search; rows already selected stay selected.
err_:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitbutton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter runs Find next; other keys pass through unchanged, and a zero character is marked
    ''' handled.
    ''' </summary>
    Private Sub findstring_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Findstring.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            Command1_Click(command1, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub findwhat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles findwhat.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            Command1_Click(command1, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Clicking the mode box moves focus back to the search text.
    ''' </summary>
    Private Sub findwhat_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles findwhat.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Findstring.Focus()

    End Sub

    ''' <summary>
    ''' The Distomat search only compares plain text, so mode, height and Find all controls are
    ''' disabled for it.
    ''' </summary>
    Private Sub Findform_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If lookin.Text = "Distomat" Then
            findwhat.Enabled = False
            HeightMode.Enabled = False
            Label1.Enabled = False
            Label2.Enabled = False
            Frame4.Enabled = False
            Command2.Enabled = False
        End If
        Findstring.Focus()
    End Sub

    ''' <summary>
    ''' Resetting whatcount makes Find next start at the first point each time the form loads.
    ''' </summary>
    Private Sub Findform_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If AppVerEnum = AppVersion.Ver8 Then
                Me.Icon = My.Resources.CC10

            Else
                Me.Icon = My.Resources.zwcadcivil
            End If
            whatcount = 0
            findwhat.SelectedIndex = 0
            HeightMode.SelectedIndex = 0
            FindIndex = 0
            'set the components' fonts
            findwhat.Font = GlobalParams.fontModeBox
            HeightMode.Font = GlobalParams.fontModeBox
        Catch ex As Exception

        End Try

    End Sub

#Region "--------- Private Functions ----------"

    ''' <summary>
    ''' If there are no commas it returns False and leaves the array untouched. Otherwise the array
    ''' is 1-based with slot 0 unused, and every space is dropped, even inside names. Example
    ''' "10-20, ,5": three slots are allocated, "10-20" fills slot 1, the blank entry reuses slot 2,
    ''' "5" fills it, and the array ends as "10-20","5".
    ''' </summary>
    Public Function GetNames(ByRef NamesToFind() As String, ByRef FindStr As String) As Boolean
        ' ### This Func will get the FindStr (unlimited) and insert the items of NameToFind
        ' ### separeted by Comma (,)
        ' ### Return True if commas were in the string & NamesToFind() is loaded with the names
        Dim strLen, commacount, arrlen, i As Short
        On Error GoTo ErrTrap

        FindStr = Microsoft.VisualBasic.Trim(FindStr)
        strLen = Microsoft.VisualBasic.Len(FindStr)
        commacount = 0
        For i = 1 To strLen
            If Microsoft.VisualBasic.Mid(FindStr, i, 1) = "," Then
                commacount = commacount + 1
            End If

        Next i

        ' Entries are one more than the commas; a single entry means no list.
        commacount = commacount + 1
        If commacount = 1 Then
            GetNames = False
            Exit Function
        End If

        ReDim NamesToFind(commacount)

        arrlen = 1

        For i = 1 To strLen
            If Microsoft.VisualBasic.Mid(FindStr, i, 1) = "," Then
                ' An empty entry between commas does not advance, so its slot is reused by the
                ' next entry.
                If Microsoft.VisualBasic.Trim(NamesToFind(arrlen)) = "" Then
                    NamesToFind(arrlen) = ""
                Else
                    NamesToFind(arrlen) = Microsoft.VisualBasic.Trim(NamesToFind(arrlen))
                    arrlen = arrlen + 1
                End If
            Else
                If Microsoft.VisualBasic.Mid(FindStr, i, 1) <> " " Then
                    NamesToFind(arrlen) = NamesToFind(arrlen) & Microsoft.VisualBasic.Mid(FindStr, i, 1)
                End If
            End If
        Next i

        ' A trailing comma leaves the last slot empty and it is dropped: "A," gives only "A". A
        ' lone "," gives no entries, so IsNameExist matches nothing.
        If NamesToFind(arrlen) = "" Then
            arrlen = arrlen - 1

        End If

        ReDim Preserve NamesToFind(arrlen)
        GetNames = True
        Exit Function
ErrTrap:
        GetNames = False
    End Function
    ''' <summary>
    ''' Without a list, the caller's array is replaced by a single entry holding FindStr. Returns
    ''' True at the first entry that matches.
    ''' </summary>
    Public Function IsNameExist(ByRef FindByArray As Boolean, ByRef NamesToFind() As String, ByRef FindStr As String, ByRef Name_Renamed As String) As Boolean
        ' Called to Check Equality
        ' if FindByArray then search for EXACT as  origin else
        '    Search for RANGE
        Dim tmpfrom, tmpto As String
        Dim tmpfrom_single, tmpto_single As Single
        Dim i As Short
        On Error GoTo ErrTrap

        ' ### If True, then Find was with Comma's
        If Not FindByArray Then
            ReDim NamesToFind(1)
            NamesToFind(1) = FindStr
        End If

        For i = 1 To UBound(NamesToFind)
            tmpfrom = ""
            tmpto = ""
            ' CheckIfRangeIn rejects plain numbers, so "-5" is compared as an exact value, not as
            ' a range.
            If CheckIfRangeIn(tmpfrom, tmpto, NamesToFind(i)) Then
                ' A range with a non-numeric end, or a non-numeric name, skips this entry;
                ' later entries in the list are still tried.
                If Not IsNumeric(tmpfrom) Or Not IsNumeric(tmpto) Then
                    IsNameExist = False
                    Continue For

                End If
                If Not IsNumeric(Name_Renamed) Then
                    IsNameExist = False
                    Continue For
                End If

                tmpfrom_single = PortVal(tmpfrom)
                tmpto_single = PortVal(tmpto)
                ' Reversed ranges work the same: "20-10" is treated as "10-20".
                If tmpfrom_single > tmpto_single Then
                    SWAP(tmpfrom_single, tmpto_single)
                End If

                ' Bounds are inclusive: "10-20" matches names "10", "15" and "20".
                If PortVal(Name_Renamed) <= tmpto_single And PortVal(Name_Renamed) >= tmpfrom_single Then
                    IsNameExist = True
                    Exit Function
                End If
            Else
                ' Exact matches ignore case and surrounding spaces.
                If UCase(Microsoft.VisualBasic.Trim(NamesToFind(i))) = UCase(Microsoft.VisualBasic.Trim(Name_Renamed)) Then
                    IsNameExist = True
                    Exit Function
                End If
            End If
        Next i

        IsNameExist = False
        Exit Function
ErrTrap:
        Return False
    End Function
    ''' <summary>
    ''' Splits MainStr at the first "-" between its second and second-last characters, so a leading
    ''' minus or a trailing dash is not a separator. Example "-5-3": the dash at position 3 gives
    ''' fromnum "-5" and tonum "3"; "12-" is not a range.
    ''' </summary>
    Public Function CheckIfRangeIn(ByRef fromnum As String, ByRef tonum As String, ByRef MainStr As String) As Boolean
        Dim i, symbolpos As Short
        On Error GoTo ErrTrap

        Dim RetVal As Boolean = False
        If IsNumeric(MainStr) Then
            Return RetVal
        End If
        symbolpos = 0

        For i = 2 To Microsoft.VisualBasic.Len(MainStr) - 1
            If Microsoft.VisualBasic.Mid(MainStr, i, 1) = "-" Then
                symbolpos = i
                Exit For
            End If
        Next i

        If symbolpos > 0 Then
            RetVal = True
            fromnum = Microsoft.VisualBasic.Mid(MainStr, 1, symbolpos - 1)
            ' The length runs to the end of MainStr, so tonum is everything after the dash.
            tonum = Microsoft.VisualBasic.Mid(MainStr, symbolpos + 1, Microsoft.VisualBasic.Len(MainStr) - symbolpos)
        End If
        Return RetVal
ErrTrap:
        Return False

    End Function

    ''' <summary>
    ''' Find next for the Distomat grid: compares the text, ignoring case, with column 3 and then
    ''' column 2 of each row from FindIndex on, and highlights the first hit. The static dtIdx keeps
    ''' the last highlighted row between calls.
    ''' </summary>
    Private Sub FindDistomat()
        On Error GoTo ErrTrap
        Dim i As Object
        Static dtIdx As Object
        Dim s As Object

        If FindIndex = 0 Then
            FindIndex = 1
        End If

        ' The previous hit is first restored to its frozen or normal style before a new search.
        If dtIdx <> 0 Then
            If Not Distomat1.CheckFreeze(CSng(dtIdx)) Then
                Distomat1.MakeLineNormal(CSng(dtIdx))
            Else
                Distomat1.MakeFreeze(CSng(dtIdx))
            End If
        End If
        If Findstring.Text <> "" Then
            For i = FindIndex To Distomat1.Grid.Rows - 1
                If UCase(Findstring.Text) = UCase(Distomat1.Grid.TextMatrix(CInt(i), 3)) Then
                    FindIndex = i + 1
                    dtIdx = i
                    Distomat1.MakeFindLine(CSng(dtIdx))
                    Distomat1.Grid.TopRow = CShort(dtIdx)
                    Exit For
                End If

                If UCase(Findstring.Text) = UCase(Distomat1.Grid.TextMatrix(CInt(i), 2)) Then

                    dtIdx = i
                    FindIndex = i + 1
                    Distomat1.MakeFindLine(CSng(dtIdx))
                    Distomat1.Grid.TopRow = CShort(dtIdx)
                    ' A column 2 hit also writes "fr" into column 8 of that row.
                    Distomat1.Grid.TextMatrix(CInt(i), 8) = "fr"

                    Exit For
                End If
            Next i
            ' No hit up to the last row, so the next search wraps to row 1.
            If i > Distomat1.Grid.Rows - 1 Then
                FindIndex = 1
            End If
        End If
        ' When the search found no new row, the previous hit is highlighted again after being
        ' restored above.
        If dtIdx <> i And dtIdx > 0 Then
            Distomat1.MakeFindLine(CSng(dtIdx))
        End If
        Exit Sub
' Errors end the search silently.
ErrTrap:
        s = 0

    End Sub
#End Region

End Class

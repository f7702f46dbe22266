' Looks up and interpolates grid heights stored as pairs of numbers in a random-access file
' (project & ".g", 8-byte records), plus helpers for formatting point records and list items,
' writing a DXF header from a template, naming new points, showing a message form and keeping a
' four-entry recent-files list in the registry. The grid routines share module state: origin lx,
' ly, spacing di, dj, size Nx, ny, base level lh and the per-row column limits in Borders.
' initborders must load Borders before Heights_finder or computelevel run. The grid readers borrow
' file number 7 when no open slot is passed, and the text-file routines reuse file numbers 1 and
' 2, closing them first. writesetting rewrites the registry list and then calls RestoreRecent to
' refresh the captions.
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft
Imports SDFGrid
Imports System.Runtime.InteropServices
Imports log4net
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module MODULE11


    ''' <summary>
    ''' Returns the stored heights of the grid node nearest to (X, Y), or -5000 in both outputs when
    ''' the grid is empty, the node lies outside the row's Borders range, or any error occurs.
    ''' </summary>
    Public Sub Heights_finder(ByVal X As Double, ByVal Y As Double, ByRef Htopo As Single, ByRef Hdesign As Single, ByVal slotnumber As Short)

        On Error GoTo Closing
        Dim thgia As two_longs
        Dim h As Single
        Dim drand As Short, krand As Short
        Dim pointer As Int32
        Dim ishmmm As Boolean

        ' A slot of 0 means the caller has no open grid file, so file 7 is opened here and ishmmm
        ' records that it must be closed again on every exit path.
        If slotnumber = 0 Then
            FileSystem.FileClose(7)
            FileSystem.FileOpen(7, project & ".g", OpenMode.Random, , , 8)
            slotnumber = 7
            ishmmm = True
        End If

        If Nx = 0 Or ny = 0 Then
' The error handler label sits inside this block, so runtime errors also land here, close a
' borrowed file and return -5000.
Closing:
            If ishmmm = True Then FileSystem.FileClose(7)
            Htopo = -5000
            Hdesign = -5000
            Exit Sub
        End If

        h = lh
        h = h * 100

        ' CShort rounds to the nearest node rather than flooring, unlike computelevel, so a point
        ' just left of a node's column still maps to that node.
        drand = CShort((X - lx) / di)
        krand = CShort((Y - ly) / dj)

        If krand >= 0 And krand <= ny Then
            If drand >= Borders(krand, 1) And drand <= Borders(krand, 2) Then
                ' Records are 1-based and stored row by row, with Nx + 1 nodes per row; for Nx =
                ' 10, krand = 2 and drand = 3 the record is 2 * 11 + 3 + 1 = 26.
                pointer = krand * (Nx + 1) + drand + 1

                FileGet(slotnumber, thgia, pointer)
                If thgia.First_Number = -25100 Then
                    Htopo = -5000
                    Hdesign = -5000
                    GoTo end_of_calcul
                End If

                ' The first stored number is an offset in hundredths from lh; with lh = 100 and a
                ' stored 250, (10000 + 250) / 100 gives 102.5.
                Htopo = (h + thgia.First_Number) / 100
                Hdesign = DesLevel2(X, Y, slotnumber)
                GoTo end_of_calcul
            End If
        End If

        Htopo = -5000
        Hdesign = -5000
end_of_calcul:
        If ishmmm = True Then FileSystem.FileClose(7)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Loads one pair of column limits per row from project &amp; ".brd" into Borders, where line j
    ''' becomes row j. The ReDim clears earlier data. A missing file or more than 1001 rows ends in
    ''' the Catch, which keeps the rows already read.
    ''' </summary>
    Public Sub initborders()
        Dim j As Int16
        ReDim Borders(1000, 2)

        Try
            FileSystem.FileClose(1)
            FileSystem.FileOpen(1, project & ".brd", OpenMode.Input)
            j = 0
            Do Until FileSystem.EOF(1)
                FileSystem.Input(1, Borders(j, 1))
                FileSystem.Input(1, Borders(j, 2))
                j = j + 1
            Loop
            FileSystem.FileClose(1)
        Catch ex As Exception
            FileSystem.FileClose(1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a fixed set of integer values to small codes; for example, 65535 gives 2. Any unlisted
    ''' value returns 0, the default of the Short result.
    ''' </summary>
    Public Function colortranslate(ByRef transcolor As Integer) As Short
        Select Case transcolor
            Case 255
                colortranslate = 1
            Case 65535
                colortranslate = 2
            Case 65280
                colortranslate = 3
            Case 16776960
                colortranslate = 4
            Case 8388608
                colortranslate = 5
            Case 16711935
                colortranslate = 6
            Case 0
                colortranslate = 7
            Case 4210752
                colortranslate = 8
            Case 8421504
                colortranslate = 250
            Case 12632256
                colortranslate = 252
            Case 16777215
                colortranslate = 255
        End Select

    End Function
    ''' <summary>
    ''' Copies the template DXFtable.prt line by line to FileName and replaces only lines that
    ''' exactly match one of the three placeholders.
    ''' </summary>
    Public Sub stringDXF(ByVal FileName As String, ByVal layer As String, ByVal colour As Object)

        Dim B As String
        FileSystem.FileClose(1)
        FileSystem.FileOpen(1, FileName, OpenMode.Output)
        FileSystem.FileClose(2)
        FileSystem.FileOpen(2, AppPath & "\DXFtable.prt", OpenMode.Input)
        While Not FileSystem.EOF(2)
            B = FileSystem.LineInput(2)
            Select Case B
                Case "(layername)"
                    B = layer
                Case "(layercolor)"
                    ' Str puts a leading space before non-negative numbers, so Trim is needed for
                    ' the colour line to hold just the digits.
                    B = Trim(Str(colour))
                Case "(layerlinetype)"
                    B = "CONTINUOUS"
            End Select
            FileSystem.PrintLine(1, B)
        End While
        FileSystem.FileClose(1)
        FileSystem.FileClose(2)
    End Sub
    ''' <summary>
    ''' Appends A to tabl and grows the array on demand.
    ''' </summary>
    Public Sub tabladd(ByRef A As String)

        On Error GoTo add_table
        tablc = tablc + 1
        tabl(tablc) = A
        Exit Sub

add_table:
        Select Case Err.Number
            Case 9, 91
                ' Error 9 (index past the end) or 91 (array not yet created) grows tabl by 100
                ' slots, keeping its contents. Resume then retries the store, not the increment,
                ' so tablc is not advanced twice.
                ReDim Preserve tabl(tablc + 100)
                Resume
        End Select
    End Sub
    ''' <summary>
    ''' Rounds to three decimals, so 12.3456 becomes "12.346".
    ''' </summary>
    Public Function makemillim(ByVal num As Double) As String
        makemillim = Format(num, "0.000")
    End Function
    ''' <summary>
    ''' Widens the bounding box to include the point; Top keeps the largest Y and bottom the
    ''' smallest.
    ''' </summary>
    Public Sub expandextents(ByVal X As Double, ByVal Y As Double)

        If EXTENTS_MAX.left_Renamed > X Then EXTENTS_MAX.left_Renamed = X
        If EXTENTS_MAX.right_Renamed < X Then EXTENTS_MAX.right_Renamed = X
        If EXTENTS_MAX.Top < Y Then EXTENTS_MAX.Top = Y
        If EXTENTS_MAX.bottom > Y Then EXTENTS_MAX.bottom = Y
    End Sub
    ''' <summary>
    ''' Nx and ny here are the string parameters, not the grid sizes used by the height routines.
    ''' </summary>
    Public Sub makepointstandard(ByRef A As String, ByRef Nx As String, ByRef ny As String, ByRef nr As String, ByRef ex As String, ByRef ey As String, ByRef er As String)

        Dim tempst As String

        On Error GoTo 7777
        ' Builds a 60-column block: "| " at columns 1-2, then fields at 3, 15, 27, 31, 43 and 55
        ' with widths 12, 12, 4, 12, 12 and 4. Mid truncates longer values and leaves spaces after
        ' shorter ones.
        If Nx <> "" And Nx <> CStr(-5000.555) Then
            tempst = Space(60)
            Mid(tempst, 1) = "| "
            Mid(tempst, 3, 12) = Nx
            Mid(tempst, 15, 12) = ny
            Mid(tempst, 27, 4) = nr
            Mid(tempst, 31, 12) = ex
            Mid(tempst, 43, 12) = ey
            Mid(tempst, 55, 4) = er
            ' A is fitted into 120 columns and the block is written from column 60, so any text of
            ' A past column 59 is overwritten.
            Dim temp As String = Space(120)
            Mid(temp, 1) = A
            Mid(temp, 60) = tempst
            A = temp
        End If
        Exit Sub
7777:
        Err()

    End Sub
    ''' <summary>
    ''' Returns through Back a ListViewItem with the name and then X, Y, height and code as
    ''' subitems; an empty code still adds a blank subitem so that column exists. On error Back is
    ''' left unchanged.
    ''' </summary>
    Public Sub makepoint(ByRef poname As String, ByVal poX As String, ByVal poY As String, ByVal poh As String, ByRef Back As ListViewItem, Optional ByVal cod As String = "")
        On Error GoTo f777
        Dim item As New ListViewItem(poname)
        item.Text = poname
        item.SubItems.Add(poX)
        item.SubItems.Add(poY)
        item.SubItems.Add(poh)
        If cod <> "" Then item.SubItems.Add(cod) Else item.SubItems.Add("")
        Back = item
        Exit Sub

f777:
        Dim point = 0
    End Sub
    ''' <summary>
    ''' Builds a fixed-column text line and returns the name trimmed and cut to 10 characters
    ''' through the ByRef poname. LongCoor widens each coordinate field by one.
    ''' </summary>
    Public Sub makepointstr(ByRef poname As String, ByVal poX As String, ByVal poY As String, ByVal poh As String, ByRef Back As String, Optional ByVal cod As String = "", Optional ByVal LongCoor As Boolean = False)

        On Error GoTo f777
        poname = poname & Space(10)
        poname = Left(poname, 10)
        poname = poname & Space(10)
        poname = Left(poname, 10)
        Dim cx As Short
        If LongCoor = False Then cx = 0 Else cx = 1
        ' X is cut to 10 (or 11) characters and padded to 11 (or 12), so at least one space
        ' follows it; "123.45" becomes "123.45" plus five spaces.
        poX = poX & Space(10 + cx)
        poX = Left(poX, 10 + cx)
        poX = poX & Space(11 + cx)
        poX = Left(poX, 11 + cx)
        ' When Y is empty, Y and the height are appended exactly as passed, without padding.
        If poY <> "" Then
            poY = poY & Space(10 + cx)
            poY = Left(poY, 10 + cx)
            poY = poY & Space(11 + cx)
            poY = Left(poY, 11 + cx)
            If poh <> "" Then
                poh = poh & Space(9 + cx)
                poh = Left(poh, 9 + cx)
            End If
        End If
        Back = poname & poX & poY & poh & cod
        poname = Trim(poname)

        Exit Sub
f777:
        Dim f = 0

    End Sub
    ''' <summary>
    ''' Returns a new topographic point name. In automatic mode it picks the highest free "T" number
    ''' in a window. Otherwise it returns globalcounter as text and then increments it.
    ''' </summary>
    Function toposelect() As String
        If globalauto <> 0 Then
            Dim i As Int16

            Dim triginsen As Boolean
            Dim counterhmm As Int16
            counterhmm = 0
newslot_t:
            ' Counts down from Count + counterhmm to counterhmm and checks each candidate against
            ' every existing name found by CoorFindFromList. With existing names T0, T1 and T3, i
            ' = 3 is taken and i = 2 gives "T2". An empty list gives "T0".
            For i = MyTopo.Tpontslist.Count + counterhmm To counterhmm Step -1
                toposelect = "T" & Trim(Str(i))
                triginsen = True
                For m As Int16 = MyTopo.TPontsList.Count - 1 To 0 Step -1
                    CoorFindFromList(MyTopo.Tpontslist(m))
                    If toposelect = findn Then
                        triginsen = False
                        Exit For
                    End If
                Next
                If triginsen = True Then Exit For
            Next
            ' If every number in the window is taken, the window moves up by 100 and the search
            ' repeats.
            If triginsen = True Then
                Return toposelect
            Else
                counterhmm = counterhmm + 100
                GoTo newslot_t
            End If

        Else
            toposelect = Trim(CStr(globalcounter))
            globalcounter = globalcounter + 1
            Return toposelect
        End If
    End Function

    ''' <summary>
    ''' Works like toposelect, using the "D" prefix and DPontsList.
    ''' </summary>
    Function designselect() As String
        If globalauto <> 0 Then
            Dim i As Int16

            Dim triginsen As Boolean
            Dim counterhmm As Int16
            counterhmm = 0
newslot_t:
            For i = MyTopo.DPontsList.Count + counterhmm To counterhmm Step -1
                designselect = "D" & Trim(Str(i))
                triginsen = True
                For m As Int16 = MyTopo.DPontsList.Count - 1 To 0 Step -1
                    CoorFindFromList(MyTopo.DPontsList(m))
                    If designselect = findn Then
                        triginsen = False
                        Exit For
                    End If
                Next
                If triginsen = True Then Exit For
            Next
            If triginsen = True Then
                Return designselect
            Else
                counterhmm = counterhmm + 100
                GoTo newslot_t
            End If

        Else
            designselect = Trim(Str(globalcounter))
            globalcounter = globalcounter + 1
            Return designselect
        End If

    End Function
    ''' <summary>
    ''' Shows the shared MessageForm without blocking, owned by EW. It sets the height after showing
    ''' and repaints at once, so the text appears before the caller continues.
    ''' </summary>
    Public Sub printmessege(ByVal msg As String, ByVal caption As String)
        Dim x As Short
        x = 1
        MessageForm.Text = caption
        MessageForm.messagelbl.Text = msg
        VB6.ShowForm(MessageForm, 0, EW)
        MessageForm.Height = CInt(VB6.TwipsToPixelsY(1300))
        MessageForm.Refresh()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Interpolates both stored numbers at (xa, ya) by inverse-distance weighting over up to four
    ''' nodes of the surrounding cell. Both are converted as hundredths above lh. Any error, or zero
    ''' spacing, returns -5000.
    ''' </summary>
    Public Sub computelevel(ByVal xa As Double, ByVal ya As Double, ByRef g As Single, ByRef h As Single, ByVal slotnum As Short)
        Dim tempt As two_longs
        Dim drand As Double, krand As Double
        Dim istxt As Boolean
        Dim diadros, gpointer As Int32
        Dim tz1 As Double
        Dim w1 As Single, w11 As Single

        On Error GoTo exit_ceternum
        If slotnum = 0 Then
            FileSystem.FileClose(7)
            FileSystem.FileOpen(7, project & ".g", OpenMode.Random, , , 8)
            slotnum = 7
            istxt = True

        End If

        h = -5000
        g = -5000

        If di = 0 Or dj = 0 Then GoTo exit_ceternum

        Dim dif, djf, dist, ratio As Double
        Dim Ratioswest, Ratioseast As Double

        ' Int floors these fractional positions, so drand, krand is the lower-left node of the
        ' cell containing the point.
        Ratioswest = CDbl((xa - lx) / di)
        Ratioseast = CDbl((ya - ly) / dj)

        drand = Int(Ratioswest)
        krand = Int(Ratioseast)

        diadros = Nx + 1

        ' The lower-left node is always read. Unlike Heights_finder, no stored value is treated
        ' specially, and every value read enters the average.
        gpointer = drand + 1 + krand * diadros
        FileGet(slotnum, tempt, gpointer)
        g = tempt.First_Number : h = tempt.Second_Number
        dif = Ratioswest - drand
        djf = Ratioseast - krand
        dist = Math.Sqrt(dif * dif + djf * djf)
        ' The tiny addend keeps the weight finite when the point lies on a node, which then
        ' dominates the average. At a cell centre all four distances are about 0.707, giving a
        ' plain mean.
        ratio = 1 / (dist + 1.0E-10)
        tz1 += ratio
        w1 += g * ratio
        w11 += h * ratio
        ' The right neighbour is used only when drand is inside the row's Borders limits, and the
        ' upper-right one only when the row index is within 0 to ny.
        If drand >= Borders(CInt(krand), 1) And drand <= Borders(CInt(krand), 2) Then
            drand += 1
            gpointer += 1
            FileGet(slotnum, tempt, gpointer)
            g = tempt.First_Number : h = tempt.Second_Number
            dif = Ratioswest - drand
            djf = Ratioseast - krand
            dist = Math.Sqrt(dif * dif + djf * djf)
            ratio = 1 / (dist + 1.0E-10)
            tz1 += ratio
            w1 += g * ratio
            w11 += h * ratio
            If krand >= 0 And krand <= ny Then
                krand += 1
                gpointer += diadros
                FileGet(slotnum, tempt, gpointer)
                g = tempt.First_Number : h = tempt.Second_Number
                dif = Ratioswest - drand
                djf = Ratioseast - krand
                dist = Math.Sqrt(dif * dif + djf * djf)
                ratio = 1 / (dist + 1.0E-10)
                tz1 += ratio
                w1 += g * ratio
                w11 += h * ratio
            End If
        End If
        ' The upper-left node is checked independently of the Borders test, using the original
        ' column.
        krand = Int(Ratioseast)
        If krand >= 0 And krand <= ny Then
            drand = Int(Ratioswest)
            krand += 1
            gpointer = drand + 1 + krand * diadros
            FileGet(slotnum, tempt, gpointer)
            g = tempt.First_Number : h = tempt.Second_Number
            dif = Ratioswest - drand
            djf = Ratioseast - krand
            dist = Math.Sqrt(dif * dif + djf * djf)
            ratio = 1 / (dist + 1.0E-10)
            tz1 += ratio
            w1 += g * ratio
            w11 += h * ratio
        End If
        ' Weighted sums divided by the total weight; a stored 250 at every node with lh = 100
        ' gives 102.5.
        g = w1 / tz1
        h = w11 / tz1
        g = g / 100 + lh
        h = h / 100 + lh
        If istxt = True Then
            FileSystem.FileClose(7)
        End If

        Exit Sub

exit_ceternum:
        g = -5000
        h = -5000
        If istxt = True Then

            FileSystem.FileClose(7)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Shows the four registry entries RecentFile1 to RecentFile4 as ControlRecent captions.
    ''' Entries are written as "&amp;n path", so a space in position 3 marks a filled slot; other
    ''' slots are left untouched.
    ''' </summary>
    Public Sub RestoreRecent()
        Dim tw1(4) As String
        Dim inew As Short
        Dim ithi, ithi1 As Short
        On Error GoTo noInt

        For iitem As Short = 0 To 3
            ithi = 2
            ithi1 = 1
            tw1(iitem) = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", "RecentFile" & iitem + 1, vbNullString)
            If Mid(tw1(iitem), 3, 1) = " " Then
                If Len(tw1(iitem)) < 50 Then
                    ControlRecent(iitem).Caption = tw1(iitem)
                    ControlRecent(iitem).Visible = True
                    Continue For

                Else
                    ' Moves ithi past up to four backslashes, starting the search at position 2.
                    ' Left(…, ithi - 1) then keeps the path up to the fourth backslash, and ithi1
                    ' counts the characters after the last one.
                    For inew = 0 To 3
                        If InStr(ithi, tw1(iitem), "\") Then ithi = InStr(ithi, tw1(iitem), "\")
                        ithi += 1

                    Next inew

                    ' "&1 C:\a\b\c\d\e\f.dat" becomes "&1 C:\a\b\c\...\f.dat". The full path is
                    ' kept when the short form would not be shorter.
                    ithi1 = Len(tw1(iitem)) - InStrRev(tw1(iitem), "\")
                    If ithi + ithi1 < Len(tw1(iitem)) Then
                        ControlRecent(iitem).Caption = Left(tw1(iitem), ithi - 1) & "...\" & Right(tw1(iitem), ithi1)
                    Else
                        ControlRecent(iitem).Caption = tw1(iitem)
                    End If
                    ControlRecent(iitem).Visible = True
                    Continue For
                End If
            End If
        Next
        Exit Sub
noInt:
        Err()

    End Sub
    ''' <summary>
    ''' Stores two characters from position 29 of the registered current-version string in
    ''' BricscadVersion. It does this only when the key has a value, so callers read
    ''' BricscadVersion.
    ''' </summary>
    Public Function GetBricsCadVersion() As String
        Dim curver As String

        On Error GoTo Err_Creation
        curver = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\BricscadApp.AcadApplication\CurVer", "", Nothing)
        If curver <> "" Then
            curver = Mid(curver, 29, 2)
            BricscadVersion = curver
        End If
        Exit Function
Err_Creation:
        Err()
        Exit Function
    End Function
    ''' <summary>
    ''' Puts File at the top of the four-slot recent list and refreshes the captions. Mid(…, 4) is
    ''' the path after the "&amp;n " prefix.
    ''' </summary>
    Public Sub writesetting(ByRef File As String)
        Dim ig As Object
        Dim i As Int16
        Dim keyname, keyvalue As String
        Dim tow(4) As String
        ' When File is already listed, the loop jumps out with ig holding its slot, so it is moved
        ' rather than added twice.
        For ig = 1 To 4
            tow(ig) = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", "RecentFile" & ig, Nothing)
            If Mid(tow(ig), 4) = File Then GoTo there_twice
        Next
        For ig = 1 To 4
            tow(ig) = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", "RecentFile" & ig, Nothing)
        Next
        ' An empty first slot is filled directly. Otherwise slots 1 to 3 shift down one place,
        ' dropping slot 4.
        If Mid(tow(1), 3, 1) <> " " Then
            keyname = "RecentFile" & 1
            keyvalue = "&" & 1 & " " & File
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", keyname, keyvalue)
        Else
            ' Mid(…, 3) keeps the leading space and path, so only the digit in the "&n" prefix is
            ' renumbered.
            For ig = 4 To 2 Step -1
                keyname = "RecentFile" & ig
                keyvalue = "&" & ig & Mid(tow(ig - 1), 3)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", keyname, keyvalue)
            Next
            keyname = "RecentFile" & 1
            keyvalue = "&" & 1 & " " & File
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", keyname, keyvalue)
        End If
        RestoreRecent()
        Exit Sub
' Slots above the match shift down by one and File goes to slot 1. With A, B, C, D and File = C
' the result is C, A, B, D.
there_twice:
        For i = ig To 2 Step -1
            keyname = "RecentFile" & i
            keyvalue = "&" & i & Mid(tow(i - 1), 3)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", keyname, keyvalue)
        Next
        keyname = "RecentFile" & 1
        keyvalue = "&" & 1 & " " & File
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", keyname, keyvalue)
        RestoreRecent()
    End Sub


End Module

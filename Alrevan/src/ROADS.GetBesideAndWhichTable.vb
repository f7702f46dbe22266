' Reads the side-of-road values stored for one station in a per-project table whose name is the
' Globalvalue prefix followed by "Beside". GetBeside fills a RoadLayout.Beside structure from that
' table, and GetBeside2 fills the RoadSection.Beside1 grid for the station typed in
' RoadSection.station2. Both read the same sixteen columns: a distance, width, height and slope
' (dist, w, dh, slp) for each of the groups cl, fl, cr and fr. Both need Globalvalue and the open
' DAO database db set beforehand, and both return at once when Globalvalue is empty. computeele
' projects an elevation along a percentage slope, and the WhichTable functions turn a selected tab
' index into a table name, a caption and a control object.
Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>
    ''' Be.Initialize runs before anything else, so the caller gets a reset structure even when the
    ''' sub returns early for an empty prefix or a missing station; the groups map to array indices
    ''' cl→1, fl→2, cr→3, fr→4, and any element whose column is null or empty keeps its initialized
    ''' value.
    ''' </summary>
    Public Sub GetBeside(ByRef st As Single, ByRef Be As RoadLayout.Beside)

        Be.Initialize()
        ' With Resume Next in the handler, a failing step is logged and execution carries on with
        ' the following statement, so a missing or unconvertible column does not stop the
        ' remaining columns from being read.
        On Error GoTo L1

        Dim rs As DAO.Recordset
        Dim tb As String
        Dim word As String

        ' Without the prefix there is no table name to query, so Be stays as Initialize left it.
        If Globalvalue = "" Then Exit Sub

        ' For example, a prefix of "Road1" gives the table name "Road1Beside".
        tb = Globalvalue & "Beside"

        ' The Single st is concatenated into the SQL as text, so a row matches only when its ST
        ' column equals the default string form of st; only the first record of the result is
        ' read.
        rs = db.OpenRecordset("select DISTINCT * from  " & tb & " WHERE ST='" & st & "'; ")
        ' An empty result means nothing is stored for this station; the recordset is closed and Be
        ' is returned in its initialized state.
        If rs.RecordCount = 0 Then
            rs.Close()
            Exit Sub
        End If

        ' Each of the sixteen blocks uses the same pattern: a null column is skipped, an empty
        ' string is skipped, and otherwise the makestring(word, False) result is stored, after
        ' which word is cleared.
        If Not IsDbNull(rs.Fields("distcl").Value) Then
            word = rs.Fields("distcl").Value
            If word <> "" Then Be.Bdist(1) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("wcl").Value) Then
            word = rs.Fields("wcl").Value
            If word <> "" Then Be.Bwidth(1) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("dhcl").Value) Then
            word = rs.Fields("dhcl").Value
            If word <> "" Then Be.Bheight(1) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("slpcl").Value) Then
            word = rs.Fields("slpcl").Value
            If word <> "" Then Be.Bslope(1) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        ' The fl group fills index 2 of the four arrays.
        If Not IsDbNull(rs.Fields("distfl").Value) Then
            word = rs.Fields("distfl").Value
            If word <> "" Then Be.Bdist(2) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("wfl").Value) Then
            word = rs.Fields("wfl").Value
            If word <> "" Then Be.Bwidth(2) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("dhfl").Value) Then
            word = rs.Fields("dhfl").Value
            If word <> "" Then Be.Bheight(2) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("slpfl").Value) Then
            word = rs.Fields("slpfl").Value
            If word <> "" Then Be.Bslope(2) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        ' The cr group fills index 3.
        If Not IsDbNull(rs.Fields("distcr").Value) Then
            word = rs.Fields("distcr").Value
            If word <> "" Then Be.Bdist(3) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("wcr").Value) Then
            word = rs.Fields("wcr").Value
            If word <> "" Then Be.Bwidth(3) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("dhcr").Value) Then
            word = rs.Fields("dhcr").Value
            If word <> "" Then Be.Bheight(3) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("slpcr").Value) Then
            word = rs.Fields("slpcr").Value
            If word <> "" Then Be.Bslope(3) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        ' The fr group fills index 4.
        If Not IsDbNull(rs.Fields("distfr").Value) Then
            word = rs.Fields("distfr").Value
            If word <> "" Then Be.Bdist(4) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("wfr").Value) Then
            word = rs.Fields("wfr").Value
            If word <> "" Then Be.Bwidth(4) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("dhfr").Value) Then
            word = rs.Fields("dhfr").Value
            If word <> "" Then Be.Bheight(4) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If
        If Not IsDbNull(rs.Fields("slpfr").Value) Then
            word = rs.Fields("slpfr").Value
            If word <> "" Then Be.Bslope(4) = GlobalStringFunctions.makestring(word, False)
            word = ""
        End If

        ' Exit Sub keeps the normal path from falling through into the error handler.
        rs.Close()
        Exit Sub
L1:
        ' The message is prefixed "cross beside err", which separates these entries from the grid
        ' loader's "beside grid err" messages in the log.
        Logger.LogInfo("cross beside err " & Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Loads the row for the station shown in RoadSection.station2 into the Beside1 grid; grid rows
    ''' 2, 3, 5 and 6 hold the cl, fl, cr and fr groups, and columns 1 to 4 hold dist, w, dh and
    ''' slp, which are the same four quantities GetBeside puts into Bdist, Bwidth, Bheight and
    ''' Bslope.
    ''' </summary>
    Public Sub GetBeside2()
        On Error GoTo L0

        Dim IndexCol As Short
        Dim IndexRow As Short
        Dim rs As DAO.Recordset
        Dim tb As String
        Dim word As String

        ' With no prefix the grid is left untouched; the cells are not even cleared.
        If Globalvalue = "" Then Exit Sub

        With RoadSection.Beside1

            ' Redraw stays off while the cells are written one at a time, and every exit path
            ' turns it back on.
            .Redraw = False

            ' The grid writes .Text to the cell under its current row/col cursor, so both must be
            ' set before each assignment; the sixteen data cells are blanked first so a station
            ' without a record does not keep the previous station's values.
            .row = 2
            .col = 1
            .Text = ""
            .col = 2
            .Text = ""
            .col = 3
            .Text = ""
            .col = 4
            .Text = ""

            .row = 3
            .col = 1
            .Text = ""
            .col = 2
            .Text = ""
            .col = 3
            .Text = ""
            .col = 4
            .Text = ""

            .row = 5
            .col = 1
            .Text = ""
            .col = 2
            .Text = ""
            .col = 3
            .Text = ""
            .col = 4
            .Text = ""

            .row = 6
            .col = 1
            .Text = ""
            .col = 2
            .Text = ""
            .col = 3
            .Text = ""
            .col = 4
            .Text = ""

        End With

        IndexCol = RoadSection.Beside1.col
        IndexRow = RoadSection.Beside1.row

        RoadSection.Beside1.Redraw = False

        tb = Globalvalue & "Beside"

        ' Single quotes in the station text are doubled so the text stays a valid SQL literal, and
        ' trim$ in the query strips surrounding spaces from the typed station before it is
        ' compared with st.
        rs = db.OpenRecordset("select DISTINCT * from  " & tb & " WHERE st= trim$('" & Replace(RoadSection.station2.Text, "'", "''") & "'); ")
        ' Redraw must be restored before returning here, or the grid stays frozen; the cells are
        ' already blank from the clearing above.
        If rs.RecordCount = 0 Then
            RoadSection.Beside1.Redraw = True
            rs.Close()
            Exit Sub
        End If

        With RoadSection.Beside1

            .row = 2
            .col = 1
            ' A null column writes an empty cell explicitly, while an empty-string column writes
            ' nothing and leaves the cell as it was after clearing.
            If Not IsDbNull(rs.Fields("distcl").Value) Then
                word = rs.Fields("distcl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If

            .col = 2
            If Not IsDbNull(rs.Fields("wcl").Value) Then
                word = rs.Fields("wcl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 3
            If Not IsDbNull(rs.Fields("dhcl").Value) Then
                word = rs.Fields("dhcl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 4
            If Not IsDbNull(rs.Fields("slpcl").Value) Then
                word = rs.Fields("slpcl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If


            ' Row 3 holds the fl group, in the same column order as row 2.
            .row = 3
            .col = 1
            If Not IsDbNull(rs.Fields("distfl").Value) Then
                word = rs.Fields("distfl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 2
            If Not IsDbNull(rs.Fields("wfl").Value) Then
                word = rs.Fields("wfl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 3
            If Not IsDbNull(rs.Fields("dhfl").Value) Then
                word = rs.Fields("dhfl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 4
            If Not IsDbNull(rs.Fields("slpfl").Value) Then
                word = rs.Fields("slpfl").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If


            ' Row 4 sits between the left and right groups; it is neither cleared nor filled here.
            .row = 5
            .col = 1
            If Not IsDbNull(rs.Fields("distcr").Value) Then
                word = rs.Fields("distcr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 2
            If Not IsDbNull(rs.Fields("wcr").Value) Then
                word = rs.Fields("wcr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 3
            If Not IsDbNull(rs.Fields("dhcr").Value) Then
                word = rs.Fields("dhcr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 4
            If Not IsDbNull(rs.Fields("slpcr").Value) Then
                word = rs.Fields("slpcr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If


            ' Row 6 holds the fr group.
            .row = 6
            .col = 1
            If Not IsDbNull(rs.Fields("distfr").Value) Then
                word = rs.Fields("distfr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 2
            If Not IsDbNull(rs.Fields("wfr").Value) Then
                If Not IsDBNull(rs.Fields("wfr").Value) Then
                    word = rs.Fields("wfr").Value
                    If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                    word = ""
                End If
            Else
                .Text = ""
            End If
            .col = 3
            If Not IsDbNull(rs.Fields("dhfr").Value) Then
                word = rs.Fields("dhfr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If
            .col = 4
            If Not IsDbNull(rs.Fields("slpfr").Value) Then
                word = rs.Fields("slpfr").Value
                If word <> "" Then .Text = GlobalStringFunctions.makestring(word, False)
                word = ""
            Else
                .Text = ""
            End If

        End With

        ' With Redraw back on, the grid repaints once with all sixteen values in place.
        RoadSection.Beside1.Redraw = True

        rs.Close()
        Exit Sub
L0:
        Logger.LogInfo("beside grid err " & Err.Description)
        ' The handler restores Redraw so an error cannot leave the grid frozen, then resumes with
        ' the next statement so the remaining cells are still filled.
        RoadSection.Beside1.Redraw = True
        Resume Next

    End Sub

    ''' <summary>
    ''' Extends a straight line from the point (os1, Ele1) to offset os2, where slp1 is a
    ''' percentage, and returns the result through ByRef ele; for example, os1 = 2, Ele1 = 100, slp1
    ''' = -2 and os2 = 7 give 100 + (5 × -2) / 100 = 99.9, and an os2 smaller than os1 reverses the
    ''' direction of the change.
    ''' </summary>
    Public Sub computeele(ByVal os1 As Single, ByVal Ele1 As Single, ByVal slp1 As Single, ByVal os2 As Single, ByRef ele As Single)
        ele = Ele1 + (((os2 - os1) * slp1) / 100)
    End Sub

	''' <summary>
	''' Maps the selected index of RoadSection.LeftT to a table name in str2, a caption in msg and,
	''' for some indices, a control in ob1; indices 3, 4, 5, 6, 9 and 11 leave ob1 holding whatever
	''' the caller passed, and an index outside 0 to 11 leaves all three unchanged; the function
	''' sets no return value, so results come only through the ByRef arguments.
	''' </summary>
	Public Function WhichTable(ByRef str2 As String, ByRef msg As String, ByRef ob1 As Object)

        Select Case RoadSection.LeftT.SelectedIndex
            Case 0
                str2 = "exist1"
                msg = "Existing"
                ob1 = RoadSection.Exist
            Case 1
                str2 = "basin1"
                msg = "Designed"
                ob1 = RoadSection.Basin
            Case 2
                str2 = "structure1"
                msg = "structure"
                ob1 = RoadSection.Structure_Renamed
            Case 3
                str2 = "ditchl1"
                msg = "Left ditch"
            Case 4
                str2 = "ditchr1"
                msg = "Right ditch"
            Case 5
                str2 = "berma"
                msg = "Berma"
            Case 6
                str2 = "sideslope"
                msg = "SideSlopes by road height"
            Case 7
                str2 = "Utilities"
                msg = "Utilities"
                ob1 = RoadSection.Util
            Case 8
                str2 = "Land"
                msg = "Land Development"
                ob1 = RoadSection.Land
            Case 9
                str2 = "Beside"
                msg = "Beside Road"
            Case 10
                str2 = "edgeslopes"
                msg = "Changing SideSlopes"
                ob1 = RoadSection.EdgeSlopes
            Case 11
                str2 = "barriers"
                msg = "Guard rails"
        End Select
    End Function
    ''' <summary>
    ''' Takes the index directly, clears the module-level Tab1 first, and uses thirteen cases in
    ''' which index 5 is "STDES", so every entry from 5 upward sits one index higher than in
    ''' WhichTable and WhichTable2; some names also differ ("Berma", "SideSlope", "EdgeSlopes", and
    ''' "GuardRails" instead of "barriers"), and cases 3, 4, 5 and 12 leave ob1 unchanged.
    ''' </summary>
    Public Function WhichTable19(ByRef IND As Short, ByRef str2 As String, ByRef msg As String, ByRef ob1 As Object)
        Tab1 = ""
        Select Case IND
            Case 0
                str2 = "exist1"
                msg = "Existing"
                ob1 = RoadSection.Exist

            Case 1
                str2 = "basin1"
                msg = "Designed"
                ob1 = RoadSection.Basin

            Case 2
                str2 = "structure1"
                msg = "structure"
                ob1 = RoadSection.Structure_Renamed

            Case 3
                str2 = "ditchl1"
                msg = "Left ditch"

            Case 4
                str2 = "ditchr1"
                msg = "Right ditch"

            Case 5
                str2 = "STDES"
                msg = "Design & structure"

            Case 6
                str2 = "Berma"
                msg = "Berms"
                ob1 = RoadSection.Berma1

            Case 7
                str2 = "SideSlope"
                msg = "SideSlopes by road height"
                ob1 = RoadSection.SideSlope

            Case 8
                str2 = "Utilities"
                msg = "Utilities"
                ob1 = RoadSection.Util

            Case 9
                str2 = "Land"
                msg = "Land Development"
                ob1 = RoadSection.Land

            Case 10
                str2 = "Beside"
                msg = "Beside Road"
                ob1 = RoadSection.Beside1

            Case 11
                str2 = "EdgeSlopes"
                msg = "Changing SideSlopes"
                ob1 = RoadSection.EdgeSlopes

            Case 12
                str2 = "GuardRails"
                msg = "Guard rails"
        End Select

    End Function
    ''' <summary>
    ''' Same mapping as WhichTable but driven by RoadSection.RightT, except that index 6 also sets
    ''' ob1 to RoadSection.SideSlope and index 9 sets it to RoadSection.Beside1, where WhichTable
    ''' leaves ob1 unchanged.
    ''' </summary>
    Public Function WhichTable2(ByRef str2 As String, ByRef msg As String, ByRef ob1 As Object)

        Select Case RoadSection.RightT.SelectedIndex
            Case 0
                str2 = "exist1"
                msg = "Existing"
                ob1 = RoadSection.Exist
            Case 1
                str2 = "basin1"
                msg = "Designed"
                ob1 = RoadSection.Basin

            Case 2
                str2 = "structure1"
                msg = "structure"
                ob1 = RoadSection.Structure_Renamed

            Case 3
                str2 = "ditchl1"
                msg = "Left ditch"

            Case 4
                str2 = "ditchr1"
                msg = "Right ditch"

            Case 5
                str2 = "berma"
                msg = "Berma"

            Case 6
                str2 = "SideSlope"
                msg = "SideSlopes by road height"
                ob1 = RoadSection.SideSlope

            Case 7
                str2 = "Utilities"
                msg = "Utilities"
                ob1 = RoadSection.Util

            Case 8
                str2 = "Land"
                msg = "Land Development"
                ob1 = RoadSection.Land

            Case 9
                str2 = "Beside"
                msg = "Beside Road"
                ob1 = RoadSection.Beside1

            Case 10
                str2 = "edgeslopes"
                msg = "Changing SideSlopes"
                ob1 = RoadSection.EdgeSlopes
            Case 11
                str2 = "barriers"
                msg = "Guard rails"
        End Select


    End Function


End Module

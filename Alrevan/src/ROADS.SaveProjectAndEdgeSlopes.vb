' Saves the open road project and reads or rewrites per-station and per-road data in the project's
' DAO database. When the working .rod file exists, SaveProject writes the section and terrain
' screens into it, closes it, records the current road in the parameters, writes coordinate and
' settings files, deletes old side files, copies the working project to trueproject and reopens
' the database. UpdateAllExist replaces every row of one station in a section table. GetEdgeSlopes
' and GetEdgeSlopes2 read the EdgeSlopes row for a station into a ChangeSlope structure or the
' RoadSection grid. RebuildCenters regenerates LONGEXIST profiles for changed roads. Most routines
' share the global db and build table names by prefixing Globalvalue.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.math
Imports SDFGrid
Imports Microsoft.VisualBasic.Compatibility
Partial Module ROADS
	
    Sub SaveProject()
        On Error GoTo err

        ' A project still at the default AppPath\noname path is never saved, and nothing is
        ' written before this exit.
        If UCase(trueproject) = UCase(AppPath & "\noname") Then Exit Sub

        ' i ends up holding the index of the first "l2" entry in ew.fileslist, and ip walks from
        ' there to the end of the list.
        Dim x, i, ip As Object
        Dim parameters As GeneralParameters.Parameters
        Dim develop As RoadLayout.Develop
        Dim UtilityNEW As RoadSect.Utilit

        ' Dir returns an empty string when the working .rod file is missing, so the
        ' screen-to-database steps and the database close below run only when that file exists.
        If Dir(project & ".rod") <> "" Then

            'Σεζωνες - πιναδάκια
            Dim Util As SDFGrid.SDFlexGrid
            Util = RoadSection.Util
            ' The utilities grid is filled and read back, then stored under the station typed in
            ' RoadSection.station2, so unsaved edits to the current section reach the database
            ' before writetoDB runs.
            Call Fillnum10(Util)
            GetUtilSCREEN(UtilityNEW)
            PutUtil(Globalvalue, MODULE11.MyCsng(RoadSection.station2.Text), UtilityNEW)


            'terenpoints -
            GetlandSCREEN(develop)
            ' Terrain points from the screen are stored for the same station as the utilities
            ' above.
            PutLand(Globalvalue, MODULE11.MyCsng(RoadSection.station2.Text), develop)


            Call writetoDB()

            Call UpdateDBSections()

            Dim HMDitchL1 As String
            Dim HMDitchR1 As String
            Dim rs_ROADS As DAO.Recordset
            Dim rs_ROADS1 As DAO.Recordset
            Dim rs_ditches As DAO.Recordset
            Dim rs_ditches1 As DAO.Recordset

            ' Ditch table names are the project prefix in Globalvalue followed by a fixed suffix,
            ' e.g. prefix "R1" gives table R1DITCHL1.
            HMDitchL1 = Globalvalue & "DITCHL1"
            HMDitchR1 = Globalvalue & "DITCHR1"


            rs_ditches = db.OpenRecordset("select distinct * from " & HMDitchL1 & " WHERE INVERT<>'" & Chr(34) & "'" & " ;")
            rs_ditches1 = db.OpenRecordset("select distinct * from " & HMDitchR1 & " WHERE INVERT <> '" & Chr(34) & "'")


            rs_ROADS = db.OpenRecordset("select distinct * from " & HMDitchL1 & "")
            rs_ROADS1 = db.OpenRecordset("select distinct * from " & HMDitchR1 & "")

            'entoli na parei mono oti den einai diplotipo..
            'EDW ISWS PREPEI NA GINOUN DIKURR

            If FLAG10 Then
                ' FLAG10 makes DikurrAllFast a one-shot step: it runs on this save and is skipped
                ' on later saves until the flag is set again.
                DikurrAllFast()
                FLAG10 = False
            End If

            ' From here the database stays closed through the file writes and copies below, and it
            ' is reopened only after projectcopy.
            db.Close()
            db = Nothing

        End If


        ' Parameters are read, changed and written back, so only the two current-road fields
        ' change and every other stored setting is kept.
        Call GlobalParams.generalParam.readparameters(parameters)

        parameters.CurrentRoad1 = Alrevan.CurrentRoad

        parameters.currentroadname = Alrevan.currentroadname

        Call GlobalParams.generalParam.writeparameters(parameters)


        Call SAVING.savetcoor()

        Call SAVING.savedcoor()


        If AutoSaveProcess = False Then
            ' In a manual save, a bar already at 5 or more means the save is a late stage of a
            ' longer run, so percent jumps to 59; otherwise the bar is shown and started at 5. An
            ' autosave shows only the wait cursor.
            If ew.ProgressBar.Value >= 5 Then
                percent = 59 ' sthn teleutaia
            Else
                ew.ProgressBar.Visible = True
                ew.ProgressBar.Value = 5
                percent = 5
            End If
        Else
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        End If

        Call writesetting(trueproject)

        ' The drawing is saved only when a14 is True and the file name after the last backslash is
        ' not "prototype", e.g. trueproject "C:\work\prototype" skips it.
        If a14 = True And Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then
            Call saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
        End If

        percent = 60 'sthn teleutaia
        Call filescopy()

        If PresenceLOL = False Then
            ' Every extension from the first "l2" entry to the end of fileslist is deleted under
            ' trueproject. PresenceLOL is then set, so this cleanup runs once.
            For x = 0 To ew.fileslist.Items.Count() - 1
                If VB6.GetItemString(ew.fileslist, x) = "l2" Then
                    i = x
                    Exit For
                End If
            Next x

            For ip = i To ew.fileslist.Items.Count() - 1
                Kill(trueproject & "." & VB6.GetItemString(ew.fileslist, ip))
            Next ip
            PresenceLOL = True
        End If

        If PresenceCAR = False Then
            ' A file that is not there raises error 53, which the handler resumes past, so each of
            ' these deletes may fail on its own without stopping the save.
            Kill(trueproject & ".bor")
            Kill(trueproject & ".cap")
            Kill(trueproject & ".par")
            PresenceCAR = True
        End If

        If parameters.SaveBackupProject Then
            ew.SaveBackupProj()
        End If

        ' The working copy at project is copied to the trueproject path only after every file
        ' above has been written.
        ew.projectcopy(project, trueproject)

        ws = Nothing
        db = Nothing

        ' The working database is reopened from workspace 0 so code running after the save finds
        ' db usable and DbOpen set.
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        DbOpen = True

        percent = 0
        Call ProgressBarFinish()

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub


err:
        ' Error 53 (file not found) resumes at the next statement. Any other error ends the save
        ' with the progress bar reset and the default cursor, without reaching the reopen at the
        ' end.
        If Err.Number = 53 Then Resume Next

        percent = 0
        Call ProgressBarFinish()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

	
    Sub UpdateAllExist(ByRef xs() As Single, ByRef ele5() As Single, ByRef Station5 As Single, ByRef sect As String, ByRef DD As Short)
        ' general procedure for not getting only 1 section updated (had bug)
        'user will provide only 1 (x,h) for there section (old almostalldefault)

        'first step find the relevant table
        Dim WL12Name As String
        Dim FullName As String
        Dim TableInfo As Object

        On Error GoTo err

        ' WhichTable19 picks the table from W19, and an empty name means there is no table for
        ' this kind of section, so nothing is changed.
        WhichTable19(W19, WL12Name, FullName, TableInfo)
        If WL12Name = "" Then
            Exit Sub
        End If

        'then find the one with the same station value
        FullName = Globalvalue & WL12Name

        'Kill it(station) clear all

        db.Execute("delete * from  " & FullName & "  " & "where trim$(st)= trim$('" & CSng(ConvertPoint(Station5)) & "')")

        Dim rs_STATIONS As DAO.Recordset


        ' All rows whose trimmed st matches the station were deleted above, so the rows added from
        ' the arrays replace that station completely rather than merging with it.
        rs_STATIONS = db.OpenRecordset(FullName, DAO.RecordsetTypeEnum.dbOpenDynaset)

        Dim ii, z As Short


        z = 1
        ' Slots 0 to 80 are read, so both arrays need at least 81 elements. A slot is skipped when
        ' x and elevation are both zero or x is -5000.55. Elevation is left unset when it is
        ' -5000.55 or -5000.
        For ii = 0 To 80

            If xs(ii) <> 0 Or ele5(ii) <> 0 Then

                If xs(ii) = -5000.55F Then

                Else

                    rs_STATIONS.AddNew()
                    rs_STATIONS.Fields("st").Value = MODULE11.MyCsng(ConvertPoint(Station5))
                    ' Fields 1 and 2 are taken by position, so this depends on the table's column
                    ' order after st.
                    rs_STATIONS.Fields(1).Value = makeC(xs(ii))

                    If ele5(ii) <> -5000.55F And ele5(ii) <> -5000 Then
                        rs_STATIONS.Fields(2).Value = makeC(ele5(ii))
                    End If

                    rs_STATIONS.Fields("INDEXPUT").Value = z
                    rs_STATIONS.Update(1, False)
                End If
            End If
            ' z advances for skipped slots too, so INDEXPUT keeps the array position, e.g. if
            ' slots 0 to 2 are empty, slot 3 is stored with INDEXPUT 4.
            z = z + 1
        Next ii

        rs_STATIONS.Close()
        rs_STATIONS = Nothing
        Exit Sub

' Any error leaves the routine silently, keeping whatever rows were deleted or added before it.
err:

    End Sub

	
	
    Public Sub GetEdgeSlopes(ByRef st As Single, ByRef GLOBALESlope2 As RoadLayout.ChangeSlope)
		
		Dim name As String
		Dim rs As DAO.Recordset
		
		
        ' RoadLayout.GLOBALSlope2 is reset before any exit, including when there is no prefix or
        ' no matching row.
        Call RoadLayout.GLOBALSlope2.Initialize()
        On Error GoTo err
		
        If Globalvalue = "" Then Exit Sub
        'Begin the transfer
		
		
		
		'Fast fix...
		name = Globalvalue & "EdgeSlopes"
		' ST is matched as the text of CStr(st), so the stored station text must format the same
		' way as the Single. Only the first returned row is read.
		rs = db.OpenRecordset("select DISTINCT * from  " & name & " " & "WHERE ST='" & CStr(st) & "'; ")
		If rs.RecordCount = 0 Then
			Exit Sub
		End If
		
		' Index 1 is the left c group, 2 left f, 3 right c and 4 right f. Each gets height, slope
		' and terrace as text, or an empty string for a null field.
		If Not IsDBNull(rs.Fields("lcheight").Value) Then
			GLOBALESlope2.height(1) = CStr(rs.Fields("lcheight").Value)
		Else
			GLOBALESlope2.height(1) = ""
		End If
		If Not IsDBNull(rs.Fields("lcslope").Value) Then
			GLOBALESlope2.Slope(1) = CStr(rs.Fields("lcslope").Value)
		Else
			GLOBALESlope2.Slope(1) = ""
		End If
		If Not IsDBNull(rs.Fields("lcspace").Value) Then
			GLOBALESlope2.terrace(1) = CStr(rs.Fields("lcspace").Value)
		Else
			GLOBALESlope2.terrace(1) = ""
		End If
		
		If Not IsDBNull(rs.Fields("lfHeight").Value) Then
			GLOBALESlope2.height(2) = CStr(rs.Fields("lfHeight").Value)
		Else
			GLOBALESlope2.height(2) = ""
		End If
		If Not IsDBNull(rs.Fields("lfslope").Value) Then
			GLOBALESlope2.Slope(2) = CStr(rs.Fields("lfslope").Value)
		Else
			GLOBALESlope2.Slope(2) = ""
		End If
		If Not IsDBNull(rs.Fields("lfspace").Value) Then
			GLOBALESlope2.terrace(2) = CStr(rs.Fields("lfspace").Value)
		Else
			GLOBALESlope2.terrace(2) = ""
		End If
		
		If Not IsDBNull(rs.Fields("rcheight").Value) Then
			GLOBALESlope2.height(3) = CStr(rs.Fields("rcheight").Value)
		Else
			GLOBALESlope2.height(3) = ""
		End If
		If Not IsDBNull(rs.Fields("rcslope").Value) Then
			GLOBALESlope2.Slope(3) = CStr(rs.Fields("rcslope").Value)
		Else
			GLOBALESlope2.Slope(3) = ""
		End If
		If Not IsDBNull(rs.Fields("rcspace").Value) Then
			GLOBALESlope2.terrace(3) = CStr(rs.Fields("rcspace").Value)
		Else
			GLOBALESlope2.terrace(3) = ""
		End If
		
		If Not IsDBNull(rs.Fields("rfheight").Value) Then
			GLOBALESlope2.height(4) = CStr(rs.Fields("rfheight").Value)
		Else
			GLOBALESlope2.height(4) = ""
		End If
		If Not IsDBNull(rs.Fields("rfslope").Value) Then
			GLOBALESlope2.Slope(4) = CStr(rs.Fields("rfslope").Value)
		Else
			GLOBALESlope2.Slope(4) = ""
		End If
		If Not IsDBNull(rs.Fields("rfspace").Value) Then
			GLOBALESlope2.terrace(4) = CStr(rs.Fields("rfspace").Value)
		Else
			GLOBALESlope2.terrace(4) = ""
		End If

         '   end of the transfer
		Exit Sub
		
err: 
		' Each error is logged and execution resumes at the next statement, so a missing field
		' leaves its slot unchanged while the other slots are still copied.
		Logger.LogInfo("cross edgesslopes err" & Err.Description)
		Resume Next
    End Sub
	Sub  GetEdgeSlopes2()
		Dim name As String
		Dim rs As DAO.Recordset
		Dim RightFInal As Short
		Dim leftvalue As Short
		
		On Error GoTo err
		
		If Globalvalue = "" Then Exit Sub
		
		' Rows 2, 3, 5 and 6 in columns 1 to 3 are cleared first, so a station with no EdgeSlopes
		' row shows empty cells and not the previous station's values. Row 4 is not touched.
		With My.Forms.RoadSection.EdgeSlopes
			.row = 2
			.col = 1
			.Text = ""
			
			.row = 2
			.col = 2
			.Text = ""
			.row = 2
			.col = 3
			.Text = ""
			.row = 3
			.col = 1
			.Text = ""
			.row = 3
			.col = 2
			.Text = ""
			.row = 3
			.col = 3
			.Text = ""
            '-------------------------------------------------------
			.row = 5
			.col = 1
			.Text = ""
			.row = 5
			.col = 2
			.Text = ""
			.row = 5
			.col = 3
			.Text = ""
			.row = 6
			.col = 1
			.Text = ""
			.row = 6
			.col = 2
			.Text = ""
			.row = 6
			.col = 3
			.Text = ""
			
		End With
		
		RightFInal = My.Forms.RoadSection.EdgeSlopes.col
		leftvalue = My.Forms.RoadSection.EdgeSlopes.row
		' Redraw is turned off while the cells change one by one and turned back on at both normal
		' exits.
		My.Forms.RoadSection.EdgeSlopes.Redraw = False
		name = Globalvalue & "EdgeSlopes"
		' Quotes in the station text are doubled so the value stays inside the SQL string literal.
		rs = db.OpenRecordset("select DISTINCT * from  " & name & " WHERE st= trim$('" & Replace(My.Forms.RoadSection.station2.Text, "'", "''") & "'); ")
		If rs.RecordCount = 0 Then
			My.Forms.RoadSection.EdgeSlopes.Redraw = True
			Exit Sub
		End If
		
        ' Rows 2 and 3 hold the left c and f groups and rows 5 and 6 the right ones. Columns 1 to
        ' 3 hold height, slope and space, formatted by makestring.
        With My.Forms.RoadSection.EdgeSlopes
            .row = 2
            .col = 1
            If Not IsDBNull(rs.Fields("lcheight").Value) Then
                .Text = makestring(rs.Fields("lcheight").Value, False)
            Else
                .Text = ""
            End If
            .row = 2
            .col = 2
            If Not IsDBNull(rs.Fields("lcslope").Value) Then
                .Text = makestring(rs.Fields("lcslope").Value, False)
            Else
                .Text = ""
            End If
            .row = 2
            .col = 3
            If Not IsDBNull(rs.Fields("lcspace").Value) Then
                .Text = makestring(rs.Fields("lcspace").Value, False)
            Else
                .Text = ""
            End If
            .row = 3
            .col = 1
            If Not IsDBNull(rs.Fields("lfHeight").Value) Then
                .Text = makestring(rs.Fields("lfHeight").Value, False)
            Else
                .Text = ""
            End If
            .row = 3
            .col = 2
            If Not IsDBNull(rs.Fields("lfslope").Value) Then
                .Text = makestring(rs.Fields("lfslope").Value, False)
            Else
                .Text = ""
            End If
            .row = 3
            .col = 3
            If Not IsDBNull(rs.Fields("lfspace").Value) Then
                .Text = makestring(rs.Fields("lfspace").Value, False)
            Else
                .Text = ""
            End If
            '----------------------------------------------------------------------------------
            .row = 5
            .col = 1
            If Not IsDBNull(rs.Fields("rcheight").Value) Then
                If Not IsDBNull(rs.Fields("rcheight").Value) Then .Text = makestring(rs.Fields("rcheight").Value, False)
            Else
                .Text = ""
            End If

            .row = 5
            .col = 2
            If Not IsDBNull(rs.Fields("rcslope").Value) Then
                .Text = makestring(rs.Fields("rcslope").Value, False)
            Else
                .Text = ""
            End If
            .row = 5
            .col = 3
            If Not IsDBNull(rs.Fields("rcspace").Value) Then
                .Text = makestring(rs.Fields("rcspace").Value, False)
            Else
                .Text = ""
            End If

            .row = 6
            .col = 1
            If Not IsDBNull(rs.Fields("rfheight").Value) Then
                .Text = makestring(rs.Fields("rfheight").Value, False)
            Else
                .Text = ""
            End If
            .row = 6
            .col = 2
            If Not IsDBNull(rs.Fields("rfslope").Value) Then
                .Text = makestring(rs.Fields("rfslope").Value, False)
            Else
                .Text = ""
            End If
            .row = 6
            .col = 3
            If Not IsDBNull(rs.Fields("rfspace").Value) Then
                .Text = makestring(rs.Fields("rfspace").Value, False)
            Else
                .Text = ""
            End If
        End With

		My.Forms.RoadSection.EdgeSlopes.Redraw = True
		'    end of the transfer
		Exit Sub
		
err: 
		' Execution resumes after the failing statement, so one bad field leaves its cell empty
		' from the clearing step and the rest still fill.
		Resume Next
		My.Forms.RoadSection.EdgeSlopes.Redraw = True
		
	End Sub
    Function RebuildCenters() As Object
        ' 27.05.14
        '' βρίσκει κέντρα σε δρόμους που υπάρχει διαφορά ή δεν έχουν αποθηκευμένο κέντρο στο ROADSLIST
        'to xreiazomai gia na parw axono
        Dim rs_roadslist As DAO.Recordset
        Dim rs_longexist As DAO.Recordset
        Dim i As Short
        Dim ii As Object
        On Error GoTo err
        ' MoveLast and then MoveFirst make RecordCount hold the full count of roads. An empty
        ' ROADSLIST raises an error on MoveLast and the handler exits.
        rs_roadslist = db.OpenRecordset("SELECT DISTINCT * FROM ROADSLIST ")
        rs_roadslist.MoveLast()
        rs_roadslist.MoveFirst()
        For i = 0 To rs_roadslist.RecordCount - 1
            rs_longexist = db.OpenRecordset("SELECT  distinct * FROM LONGEXIST where ROAD ='" & Replace(rs_roadslist.Fields("Road").Value & "", "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' Moving to the last row makes RecordCount count every stored profile point for this
            ' road.
            If Not rs_longexist.EOF Then rs_longexist.MoveLast()

            ' Only roads flagged Changed that already have more than one LONGEXIST point are
            ' rebuilt. Other roads keep their rows.
            If rs_roadslist.Fields("Changed").Value = True And rs_longexist.RecordCount > 1 Then

                Dim roadname As String = CStr(rs_roadslist.Fields("Road").Value)
                Dim trapeza() As String
                Dim st(), Elevation() As Double
                Dim Elevation2(), st1(), Elevation1() As Single
                Dim TotalRowCount As Short
                Dim RoadFound As Boolean

                RoadFound = GEtRoadData(trapeza, st, Elevation, Elevation2, st1, Elevation1, TotalRowCount, roadname, False, "")


                'GEtRoadData mas dineis kai to TotalRowCount opos lei kai to onoma

                If TotalRowCount = 1 Then TotalRowCount = 0 ''sti periptosi pou exo ena simio den exo simio


                Dim fnam As String = project & ".g"
                Dim fnam2 As String = project & ".cor"
                Dim fnamTri As String = project & ".tri"

                Dim xland2() As Single = Nothing
                Dim ELEVATION3() As Single = Nothing
                Dim lastnod As Short
                ' The longitudinal profile is computed from the road data and the project's .g,
                ' .cor and .tri files, and returns points 1 to lastnod in xland2 and ELEVATION3.
                RoadLongt.GetLongData(st, Elevation, Elevation2, st1, Elevation1, TotalRowCount, 0,
                            xland2, ELEVATION3, lastnod, fnam, fnam2, fnamTri, 5, 0, "")


                ' Old rows are deleted before new ones are inserted, so the road ends up with
                ' exactly lastnod rows, numbered 1 upward in INDEXPUT.
                db.Execute("DELETE * FROM LONGEXIST WHERE ROAD='" & Replace(rs_roadslist.Fields("Road").Value & "", "'", "''") & "'")
                rs_longexist.Close()
                rs_longexist = db.OpenRecordset("SELECT  * FROM LONGEXIST", DAO.RecordsetTypeEnum.dbOpenDynaset)
                For ii = 1 To lastnod
                    rs_longexist.AddNew()
                    rs_longexist.Fields("Road").Value = rs_roadslist.Fields("Road").Value
                    rs_longexist.Fields("INDEXPUT").Value = ii
                    rs_longexist.Fields("st").Value = makestring(xland2(ii), False)
                    rs_longexist.Fields("Elevation").Value = makestring(ELEVATION3(ii), False)
                    rs_longexist.Update(1, False)
                Next ii
            End If

            ' The LONGEXIST recordset is closed for every road, whether or not it was rebuilt,
            ' before the next road is read.
            rs_longexist.Close()
            rs_roadslist.MoveNext()

        Next i
        Exit Function
err:
        ' Any error ends the whole pass silently, and roads after the failing one are not
        ' processed.
        Exit Function

    End Function
End Module

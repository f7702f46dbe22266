' Recomputes the cross-section design at every station whose row in the road's names table has
' updatesect set, then rewrites the road's basin1 and structure1 tables and its ditch inverts from
' the updated arrays. InterGetExist6 supplies the kiam, metuch and Struc station arrays. Each
' flagged names row is matched by station to one entry of each, gets its closure state from the
' names table, and is passed to Dikur, Dikurleft, Dikurright or a dikur2 routine with the slope
' sets iex and patash. Ditch inverts found on the way are collected in dithk, dofx and dofy at the
' running slot dofSTRUC. Errors before the station loop go to RohiError; from the loop on, failing
' statements are skipped, and Err.Number decides whether a row's flag is cleared.
Imports log4net.Config
Imports System.IO.File
Imports IfcGUIDGenerator
Imports Scripting


Partial Module ROADS
    Public Function DikurrAllFast()
        Dim i As Single
        Dim CurrentAt As Single
        Dim closedright As Boolean
        ' iex is the slope set passed to most Dikur calls and to ditches. patash is rebuilt at
        ' each recomputed station from the sslope fields alone and is used only with the merged
        ' kiam and metuch tables.
        Dim iex, patash As RoadLayout.VarSlopes
        Dim IniSmp, IniExm, ExcludeSmp As Short
        Dim Scalen As String
        ' nodikur and ngtduList are filled by FillNodikur at the start and handed to
        ' FillNodikurShow at the end when its display condition holds.
        Dim nodikur() As String
        Dim ngtduList As Short
        Dim sectnum As Short
        Dim paramm As GeneralParameters.Parameters
        Dim keter As Ditchmain
        Dim kk() As StrSublayers
        Dim StrSize As Short
        ' The dthk arrays hold indices 0 to 80, the same range the zeroing loops touch. dthk1b and
        ' dthk2b receive the tables Mergetables builds from kiam and metuch, while dthk1 and dthk2
        ' are passed to ditches only when mycover is 0.
        Dim dthk1(80), dthk2(80) As Single
        ' Only indices 1 to 4 of y and z are written: y from the dslope fields and z from the
        ' sslope fields. They are declared outside the loop, so an entry whose field is null keeps
        ' the value from an earlier station.
        Dim y(4), z(4) As Single
        Dim dthk1b(80), dthk2b(80) As Single
        Dim grdikur() As RoadLayout.VarSlopes
        Dim isect As Short
        Dim ditchok As Boolean
        Dim ditchres As Object
        ' Initialize runs once here, before the loop first clears and fills the slope arrays of
        ' both structures.
        iex.Initialize()
        patash.Initialize()

        ' This handler covers only the setup steps; the On Error Resume Next before the station
        ' loop replaces it for the rest of the function.
        On Error GoTo RohiError
        LoggerDefs.g_AppLogger.Log("dikurallfast start", LoggerDefs.MyEnums.Level.I)

        GlobalParams.generalParam.readparameters(paramm)
        Dim senderload As String = ""


        ' GetSmoot fills the smoothing settings. ExcludeSmp is copied into Exclude, and every
        ' block below that zeroes metuch end points runs only when Exclude is 0.
        GetSmoot(IniSmp, Scalen, IniExm, ExcludeSmp, senderload)
        Exclude = ExcludeSmp
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim sendernodikur As String = ""
        FillNodikur(nodikur, st77, ngtduList, sendernodikur, False)


        Dim listRowH As String
        Dim listRowL As String
        Dim vsmacro, recvsmacro As DAO.Recordset
        listRowH = Globalvalue & "DITCHL1"
        vsmacro = db.OpenRecordset("select distinct * from " & listRowH)
        listRowL = Globalvalue & "DITCHr1"
        recvsmacro = db.OpenRecordset("select distinct * from " & listRowL)
        Dim dikubyorig As Boolean
        ' With at most one row in each of DITCHL1 and DITCHr1, dikubyorig starts True, which
        ' blocks the ditch calls; each recomputed station sets it back to False.
        If vsmacro.RecordCount <= 1 And recvsmacro.RecordCount <= 1 Then
            dikubyorig = True
        End If
        vsmacro.Close()
        recvsmacro.Close()
        vsmacro = Nothing
        recvsmacro = Nothing

        ' Reads the road's own roadslist row; doubling any apostrophe keeps the road name valid
        ' inside the SQL literal. An error here goes to RohiError, which resumes at the next line.
        Dim RL2 As DAO.Recordset = db.OpenRecordset("SELECT * FROM roadslist WHERE road='" & Strings.Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        RL2.MoveFirst()
        If RL2.Fields(3).Value.ToString <> "" Then
            Dim d As Single
            d = RL2.Fields(3).Value

        End If
        If RL2.Fields(4).Value.ToString <> "" Then
            Dim c As Single
            c = RL2.Fields(4).Value
        End If
        RL2.Close()
        Dim tableB As String
        tableB = Trim(Globalvalue) & "basin1"
        ' Rows of basin1 with a null offset are removed before basin1 is opened; the whole table
        ' is emptied and refilled after the loop.
        db.Execute("delete * from " & tableB & " where offset Is Null ;")

        Dim Basin As DAO.Recordset = db.OpenRecordset("select * from " & tableB & " order by indexput")
        tableB = Trim(Globalvalue) & "STRUCTURE1"
        ' vsmacro is reopened on the roadslist row and stays open through the loop, which reads
        ' EnableGuardRails from it at each recomputed station; it is closed after the loop.
        vsmacro = db.OpenRecordset("select *  from roadslist where road='" & Strings.Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        vsmacro.MoveFirst()
        Dim closingss As Boolean
        ' closingss starts True unless closeto is 1. A station whose Closure field is null keeps
        ' the value left by this default or by an earlier station.
        If vsmacro.Fields("closeto").Value <> 1 Then
            closingss = True
        End If

        ' From here on tableB names the road's names table, so both Closure lookups inside the
        ' loop query names rather than structure1.
        tableB = Trim(Globalvalue) & "names"
        Dim RL As DAO.Recordset = db.OpenRecordset("select * from " & tableB & " order by indexput")
        Dim percentstep3 As Object
        ' percentstep3 spreads the rest of the progress bar over the names rows. With FLAG10, the
        ' bar at 30 and 35 rows, each row adds 70/35 = 2 and the bar reaches 100. Starting at 60,
        ' the sum would pass 100 and is clamped in the loop. Without FLAG10 the step is 60 divided
        ' by the row count, added to the existing percent.
        If RL.RecordCount Then
            If FLAG10 Then
                If ew.ProgressBar.Value = 30 Then
                    percentstep3 = 70 / RL.RecordCount
                ElseIf ew.ProgressBar.Value = 60 Then
                    percentstep3 = 70 / RL.RecordCount
                Else
                    percentstep3 = 100 / RL.RecordCount
                End If
                ' With FLAG10, percent starts from the bar's current value, so this run continues
                ' the bar instead of restarting it.
                percent = ew.ProgressBar.Value
            Else
                percentstep3 = 60 / RL.RecordCount
            End If

        End If


        CreateWaAttach(Globalvalue)

        Call SectArray2(sectnum, False)
        GetWaAttach(RwallDAT, NsectW, Globalvalue)
        GetWa(wallDAT, nwallA, nwallB, SpecialValue)
        ' StrSize, a local set only through this call, bounds the per-station arrays sized below;
        ' kiam, metuch and Struc are the arrays searched by station in the loop.
        Call InterGetExist6(kiam, metuch, Struc, StrSize, Globalvalue, kk)

        Dim dithk(), dofy(), dofx() As Single
        ' One slot per index from 0 to StrSize. Slots past the last recomputed row stay 0 and are
        ' still handed to FillRS3.
        ReDim dithk(StrSize), dofx(StrSize), dofy(StrSize)
        ' dofSTRUC counts flagged rows from 0, so the ditch arrays are filled in names order, not
        ' by position in Struc.
        Dim dofSTRUC As Short = -1
        Dim j10 As Object = 0

        RL.MoveFirst()
        ew.ProgressBar.Visible = True
        ' From here on a failing statement is skipped instead of jumping to RohiError. The
        ' Err.Number left behind decides, at the end of each row, whether its updatesect flag is
        ' cleared.
        On Error Resume Next

        ' grdikur gets one initialized slot per index up to StrSize before GetSide3 fills it.
        ReDim grdikur(StrSize)
        For j10 = 0 To StrSize
            grdikur(j10).Initialize()
        Next
        Call GetSide3(grdikur)
        ' j103 holds the grdikur index last matched; -1 makes the first search start at 0.
        Dim j103 As Short = -1
        ' The loop runs StrSize times and moves RL one row per pass, so names rows are walked in
        ' indexput order whether or not they are flagged.
        For isect = 1 To StrSize
            ' Every 15 passes the message queue is serviced so the window stays responsive during
            ' a long run.
            i += 1
            If i = 15 Then
                MODULE11.DoEventsSafetly()
                i = 0
            End If
            ' Key code 27 is Escape; a negative result means it is down. Rows processed so far
            ' already have updatesect cleared, and basin1 and structure1 are still rewritten below.
            If GetAsyncKeyState(27) < 0 Then
                Call printstatus("<Cancel>", -1)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                ProgressBarFinish()
                Exit For
            End If
            ' Only rows that have a station and updatesect set to True are recomputed; other rows
            ' are passed over without touching the database.
            If Not IsDBNull(RL.Fields("st").Value) And Not IsDBNull(RL.Fields("updatesect").Value) And RL.Fields("updatesect").Value = True Then
                ' Clearing Err here means an error from an earlier row cannot stop this row's flag
                ' from being cleared.
                Err.Clear()
                If RL.Fields("st").Value = 6900 Then CurrentAt = CurrentAt
                dofSTRUC += 1
                ' The clamp is needed because the step can overshoot, as when the bar starts at 60
                ' and another 70 is spread over the rows.
                percent = percent + percentstep3
                If percent > 100 Then percent = 100
                ew.ProgressBar.Value = percent
                ' Stations are matched below by exact Single equality against the st members of
                ' metuch, Struc and kiam.
                CurrentAt = MyCsng(RL.Fields("st").Value)

                Dim i4 As Short
                ' These indices and flags are reset on every row, so each array is searched from
                ' its start for the current station.
                Dim patashnum As Integer = 0
                Dim kelimnum As Integer = 0
                Dim kamatanum As Integer = 0
                Dim foundkelim As Boolean = False
                Dim foundpatash As Boolean = False
                Dim foundkamata As Boolean = False
                iex.height1.Clear()
                iex.Lslope1.Clear()
                iex.Lslope2.Clear()
                iex.Rslope1.Clear()
                iex.Rslope2.Clear()


                ' Each search stops at the first entry whose st equals CurrentAt; when none
                ' matches, the index stays 0 and the found flag stays False.
                For i4 = patashnum To UBound(metuch)
                    If CurrentAt = metuch(i4).st Then
                        foundpatash = True
                        patashnum = i4
                        Exit For
                    End If
                Next
                For i4 = kelimnum To UBound(Struc)
                    If CurrentAt = Struc(i4).st Then
                        foundkelim = True
                        kelimnum = i4
                        Exit For
                    End If
                Next
                For i4 = kamatanum To UBound(kiam)
                    If CurrentAt = kiam(i4).st Then
                        foundkamata = True
                        kamatanum = i4
                        Exit For
                    End If
                Next


                ' A station missing from metuch takes its empty last slot, as a station with no
                ' design. Only stations found in kiam whose structure or metuch entry is full are
                ' recomputed; the others only get their updatesect flag cleared below.
                If Not foundpatash Then patashnum = UBound(metuch)
                ' When no Struc entry matched, kelimnum is still 0, so Struc entry 0 is what the
                ' calls below receive for the structure.
                If foundkamata And ((foundkelim And Struc(kelimnum).Full) Or (foundpatash And metuch(patashnum).Full)) Then

                    ' Guard rails are refreshed at the station only when the road's roadslist row
                    ' enables them.
                    If vsmacro.Fields("EnableGuardRails").Value Then

                        Dim t111 As GuardRail
                        GetGuardrail(t111, CurrentAt, Globalvalue)
                        UpdateGuardRailInStructure(Globalvalue, CurrentAt, t111, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, Struc(kelimnum).Cover, Struc(kelimnum).WALL)

                    End If


                    ' Clearing dikubyorig lets the first Dikur call at this station be followed by
                    ' a ditch computation. The branches that set it True again stop later branches
                    ' at the same station from computing the ditch a second time.
                    dikubyorig = False
                    ' Berm, edge slope and beside data are loaded into Xberma, Hberma, SLberma,
                    ' GLOBALSlope2 and Be for the station key that makestring builds.
                    GetBerma(makestring(CurrentAt, False), Xberma, Hberma, SLberma)
                    GetEdgeSlopes(makestring(CurrentAt, False), GLOBALSlope2)
                    GetBeside(makestring(CurrentAt, False), Be)
                    Dim lastkelim As Short
                    Select Case kiam(kamatanum).Slope(1)
                        Case 1
                            lastkelim = 2
                    End Select
                    Dim closestructure As Short
                    closestructure = 0
                    If Struc(kelimnum).Full Then closestructure = 2
                    Dim kelimcount As Short
                    ' The Struc entry's count chooses the path below: 1 or less uses the single
                    ' routines, 2 or more uses the merge or dikur2 path.
                    kelimcount = Struc(kelimnum).count

                    ' mycover becomes 2 only when the metuch entry is Full; later tests treat any
                    ' nonzero value as that case.
                    Dim mycover As Short
                    mycover = 0
                    ' This first closure read keys on metuch(patashnum).st. When no metuch entry
                    ' matched, that is the station of the last metuch slot.
                    Dim RS1 As DAO.Recordset = db.OpenRecordset("select * from " & tableB & " where st =" & "'" & metuch(patashnum).st & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)


                    ' Closure flags are read from names only when index 40 of the metuch
                    ' elevations is lower than index 40 of the kiam elevations; otherwise
                    ' closingss and closedright are both set True.
                    If metuch(patashnum).Elev(40) < kiam(kamatanum).Elev(40) Then
                        If RS1.RecordCount > 0 Then
                            ' A Closure of 0 sets closingss True and any other value sets it
                            ' False; a null leaves it unchanged.
                            If Not IsDBNull(RS1.Fields("Closure").Value) Then
                                If RS1.Fields("Closure").Value = 0 Then
                                    closingss = True

                                Else
                                    closingss = False

                                End If
                            End If
                            If Not IsDBNull(RS1.Fields("ClosureR").Value) Then
                                If RS1.Fields("ClosureR").Value = 0 Then
                                    closedright = True
                                Else
                                    closedright = False
                                End If
                            Else
                                ' In this first read a null ClosureR makes closedright follow
                                ' closingss.
                                closedright = closingss
                            End If
                        End If

                        RS1.Close()
                        RS1 = Nothing
                    Else
                        RS1.Close()
                        RS1 = Nothing
                        closingss = True
                        closedright = True
                    End If


                    With metuch(patashnum)
                        If metuch(patashnum).Full Then mycover = 2
                        ' With Exclude 0, metuch end points are zeroed. Indices 0 to 9 are cleared
                        ' when closingss is True, or only 1 to 9 when it is False, which keeps
                        ' point 0. Indices 71 to 80 are cleared when closedright is True, or 71 to
                        ' 79 when it is False, which keeps point 80.
                        If Exclude = 0 Then
                            If closingss Then
                                For j10 = 0 To 9
                                    .offset(j10) = 0
                                    .Elev(j10) = 0
                                Next
                            Else
                                For j10 = 1 To 9
                                    .offset(j10) = 0
                                    .Elev(j10) = 0
                                Next
                            End If
                            If closedright Then
                                For j10 = 80 To 71 Step -1
                                    .offset(j10) = 0
                                    .Elev(j10) = 0
                                Next
                            Else
                                For j10 = 79 To 71 Step -1
                                    .offset(j10) = 0
                                    .Elev(j10) = 0
                                Next
                            End If
                        End If
                    End With

                    Dim sstA As Object
                    sstA = RL.Fields("st").Value
                    Dim CurrentAtFound As Object
                    CurrentAtFound = False
                    ' grdikur is searched forward from just past the previous match, so an entry
                    ' before j103 can never match again, and grdikur is read in the same station
                    ' order as the names rows.
                    For i4 = j103 + 1 To StrSize
                        If grdikur(i4).st = sstA Then
                            j103 = i4
                            CurrentAtFound = True
                            Exit For
                        End If
                    Next
                    If CurrentAtFound Then
                        ' iex takes the matching grdikur entry; the row's slope fields are loaded
                        ' into iex only when no entry matched.
                        iex = grdikur(j103)
                    Else
                        ' With metuch Full, the dslope fields supply index 1 of each iex slope;
                        ' otherwise the sslope fields do.
                        If mycover > 1 Then
                            If Not IsDBNull(RL.Fields("dslopelc").Value) Then iex.Lslope1(1) = MyCsng(ConvertPoint(RL.Fields("dslopelc").Value))
                            If Not IsDBNull(RL.Fields("dslopelf").Value) Then iex.Lslope2(1) = MyCsng(ConvertPoint(RL.Fields("dslopelf").Value))
                            If Not IsDBNull(RL.Fields("dsloperc").Value) Then iex.Rslope1(1) = MyCsng(ConvertPoint(RL.Fields("dsloperc").Value))
                            If Not IsDBNull(RL.Fields("dsloperf").Value) Then iex.Rslope2(1) = MyCsng(ConvertPoint(RL.Fields("dsloperf").Value))
                        Else
                            If Not IsDBNull(RL.Fields("sslopelc").Value) Then iex.Lslope1(1) = MyCsng(ConvertPoint(RL.Fields("sslopelc").Value))
                            If Not IsDBNull(RL.Fields("sslopelf").Value) Then iex.Lslope2(1) = MyCsng(ConvertPoint(RL.Fields("sslopelf").Value))
                            If Not IsDBNull(RL.Fields("ssloperc").Value) Then iex.Rslope1(1) = MyCsng(ConvertPoint(RL.Fields("ssloperc").Value))
                            If Not IsDBNull(RL.Fields("ssloperf").Value) Then iex.Rslope2(1) = MyCsng(ConvertPoint(RL.Fields("ssloperf").Value))

                        End If
                    End If
                    ' y and z take both slope sets whatever mycover is. Only their elements 2 and
                    ' 4 are passed on, to ditches and to the dikur2 routines.
                    If Not IsDBNull(RL.Fields("dslopelc").Value) Then y(1) = MyCsng(ConvertPoint(RL.Fields("dslopelc").Value))
                    If Not IsDBNull(RL.Fields("dslopelf").Value) Then y(2) = MyCsng(ConvertPoint(RL.Fields("dslopelf").Value))
                    If Not IsDBNull(RL.Fields("dsloperc").Value) Then y(3) = MyCsng(ConvertPoint(RL.Fields("dsloperc").Value))
                    If Not IsDBNull(RL.Fields("dsloperf").Value) Then y(4) = MyCsng(ConvertPoint(RL.Fields("dsloperf").Value))
                    If Not IsDBNull(RL.Fields("sslopelc").Value) Then z(1) = MyCsng(ConvertPoint(RL.Fields("sslopelc").Value))
                    If Not IsDBNull(RL.Fields("sslopelf").Value) Then z(2) = MyCsng(ConvertPoint(RL.Fields("sslopelf").Value))
                    If Not IsDBNull(RL.Fields("ssloperc").Value) Then z(3) = MyCsng(ConvertPoint(RL.Fields("ssloperc").Value))
                    If Not IsDBNull(RL.Fields("ssloperf").Value) Then z(4) = MyCsng(ConvertPoint(RL.Fields("ssloperf").Value))




                    ' patash is cleared and then loaded from the sslope fields only, so no slopes
                    ' from an earlier station remain in it.
                    Array.Clear(patash.height1, 0, patash.height1.Length)
                    Array.Clear(patash.Lslope1, 0, patash.Lslope1.Length)
                    Array.Clear(patash.Lslope2, 0, patash.Lslope2.Length)
                    Array.Clear(patash.Rslope1, 0, patash.Rslope1.Length)
                    Array.Clear(patash.Rslope2, 0, patash.Rslope2.Length)

                    If Not IsDBNull(RL.Fields("sslopelc").Value) Then patash.Lslope1(1) = MyCsng(ConvertPoint(RL.Fields("sslopelc").Value))
                    If Not IsDBNull(RL.Fields("sslopelf").Value) Then patash.Lslope2(1) = MyCsng(ConvertPoint(RL.Fields("sslopelf").Value))
                    If Not IsDBNull(RL.Fields("ssloperc").Value) Then patash.Rslope1(1) = MyCsng(ConvertPoint(RL.Fields("ssloperc").Value))
                    If Not IsDBNull(RL.Fields("ssloperf").Value) Then patash.Rslope2(1) = MyCsng(ConvertPoint(RL.Fields("ssloperf").Value))

                    ' The second read keys on CurrentAt and overrides the first. Here a null
                    ' ClosureR keeps the earlier value instead of following Closure. The final
                    ' closingss and closedright choose the branch below.
                    RS1 = db.OpenRecordset("select * from " & tableB & " where st =" & "'" & CurrentAt & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If metuch(patashnum).Elev(40) < kiam(kamatanum).Elev(40) Then
                        If RS1.RecordCount > 0 Then
                            If Not IsDBNull(RS1.Fields("Closure").Value) Then
                                If RS1.Fields("Closure").Value = 0 Then
                                    closingss = True
                                Else
                                    closingss = False
                                End If
                            End If
                            If Not IsDBNull(RS1.Fields("ClosureR").Value) Then
                                If RS1.Fields("ClosureR").Value = 0 Then
                                    closedright = True
                                Else
                                    closedright = False
                                End If
                            End If
                        End If

                        RS1.Close()
                        RS1 = Nothing
                    Else
                        RS1.Close()
                        RS1 = Nothing
                        closingss = True
                        closedright = True
                    End If
                    ' Equal flags send both sides together to Dikur or dikur2. Differing flags
                    ' send each side to its own left or right routine.
                    If closingss = closedright Then
                        If mycover Then
                            ' mycover is already 2 here, so Dikur runs kiam against metuch when
                            ' closingss is False or when the Struc count is 1 or less.
                            If Not closingss Or (kelimcount <= 1 And mycover >= 2) Then
                                Dikur(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, iex, metuch(patashnum).Cover, "", 0, 0)
                                If Not dikubyorig Then
                                    getDataditch(CurrentAt, keter)
                                    ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                    ' The right ditch invert goes to dithk and the left one to
                                    ' dofx, with the station in dofy, all at this row's slot
                                    ' dofSTRUC.
                                    dithk(dofSTRUC) = keter.Rightditch.invert
                                    dofx(dofSTRUC) = keter.Leftditch.invert
                                    dofy(dofSTRUC) = CurrentAt
                                    dikubyorig = True
                                End If
                            End If
                        End If
                        ' With two or more structures, an open side or a non-Full metuch takes the
                        ' merge path; otherwise both sides are closed with a Full metuch, and the
                        ' dikur2 path is taken.
                        If kelimcount >= 2 Then
                            If Not closingss Or Not metuch(patashnum).Full Then

                                ' The merge buffers are cleared first so no values from an earlier
                                ' station remain in them.
                                Array.Clear(dthk1b, 0, dthk1b.Length)
                                Array.Clear(dthk2b, 0, dthk2b.Length)

                                ' Mergetables combines the kiam and metuch offset and elevation
                                ' tables into dthk1b and dthk2b. These take kiam's place in the
                                ' Dikur call against Struc that uses patash.
                                Mergetables(kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, dthk1b, dthk2b)

                                Dikur(CurrentAt, dthk1b, dthk2b, Struc(kelimnum).offset, Struc(kelimnum).Elev, patash, Struc(kelimnum).Cover, "", 0, 0)

                                If Not metuch(patashnum).Full Then

                                    ' Without a Full metuch, kiam is also run directly against
                                    ' Struc, this time with iex.
                                    Dikur(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, Struc(kelimnum).Cover, "", 0, 0)
                                End If
                                ' After Struc is computed and closingss is True, metuch loses
                                ' indices 75 to 80 and 0 to 5, but only when Exclude is 0.
                                If kelimcount <> 0 And closingss Then
                                    If Exclude = 0 Then
                                        For j10 = 80 To 75 Step -1
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0

                                        Next
                                        For j10 = 0 To 5
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0
                                        Next
                                    End If
                                End If
                                ' When mycover is 0, ditches receives the Struc tables straight
                                ' after kiam; otherwise it receives the merged tables. Its result
                                ' lands in ditchok or ditchres, and only keter's inverts are
                                ' stored.
                                If Not dikubyorig Then
                                    getDataditch(CurrentAt, keter)

                                    If mycover = 0 Then
                                        ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, dthk1, dthk2, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, True)
                                    Else
                                        ditchres = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, dthk1b, dthk2b, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                    End If
                                    dithk(dofSTRUC) = keter.Rightditch.invert
                                    dofx(dofSTRUC) = keter.Leftditch.invert
                                    dofy(dofSTRUC) = CurrentAt
                                End If
                            Else
                                ' right and left are closed from patash
                                If mycover >= 2 Then
                                    ' Here both sides are closed and metuch is Full, so the wider
                                    ' zeroing of 0 to 9 and 71 to 80 runs before dikur2 computes
                                    ' the station from kiam, metuch and Struc together.
                                    If Exclude = 0 Then
                                        For j10 = 80 To 71 Step -1
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0
                                        Next
                                        For j10 = 0 To 9
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0
                                        Next
                                    End If

                                    ' here we suppose to be closed and open kelim
                                    Dim nc As Single = MyCsng(ConvertPoint(CurrentAt))


                                    ' dikur2 gets the station after it passes through ConvertPoint
                                    ' and MyCsng rather than CurrentAt itself, and elements 2 and
                                    ' 4 of z as its slopes.
                                    dikur2(nc, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, 0, 0)

                                    If Not dikubyorig Then
                                        getDataditch(CurrentAt, keter)

                                        ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                        dithk(dofSTRUC) = keter.Rightditch.invert
                                        dofx(dofSTRUC) = keter.Leftditch.invert
                                        dofy(dofSTRUC) = CurrentAt
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' With the flags differing, the left routine runs when closingss is False
                        ' and the right routine when closedright is False. With a Struc count of 1
                        ' or less both run, and only the first of them computes the ditch, because
                        ' it sets dikubyorig.
                        If mycover Then
                            If Not closingss Or (kelimcount <= 1 And mycover >= 2) Then
                                Dikurleft(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, iex, metuch(patashnum).Cover, "", 0, 0)
                                If Not dikubyorig Then
                                    getDataditch(CurrentAt, keter)
                                    ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                    dithk(dofSTRUC) = keter.Rightditch.invert
                                    dofx(dofSTRUC) = keter.Leftditch.invert
                                    dofy(dofSTRUC) = CurrentAt
                                    dikubyorig = True
                                End If

                            End If
                            If Not closedright Or (kelimcount <= 1 And mycover >= 2) Then
                                Dikurright(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, iex, metuch(patashnum).Cover, "", 0, 0)

                                If Not dikubyorig Then
                                    getDataditch(CurrentAt, keter)

                                    ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                    dithk(dofSTRUC) = keter.Rightditch.invert
                                    dofx(dofSTRUC) = keter.Leftditch.invert
                                    dofy(dofSTRUC) = CurrentAt
                                    dikubyorig = True
                                End If
                            End If
                        End If
                        ' The merge path here handles only the low side through Dikurleft. When
                        ' metuch is Full, the high side is then handled through dikur2right.
                        If kelimcount >= 2 Then
                            If Not closingss Or Not metuch(patashnum).Full Then

                                Array.Clear(dthk1b, 0, dthk1b.Length)
                                Array.Clear(dthk2b, 0, dthk2b.Length)
                                Mergetables(kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, dthk1b, dthk2b)

                                Dikurleft(CurrentAt, dthk1b, dthk2b, Struc(kelimnum).offset, Struc(kelimnum).Elev, patash, Struc(kelimnum).Cover, "", 0, 0)

                                If Not metuch(patashnum).Full Then
                                    Dikurleft(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, Struc(kelimnum).Cover, "", 0, 0)
                                End If
                                ' Only indices 0 to 5 are zeroed here; the high end is zeroed from
                                ' 71 to 80 just before dikur2right.
                                If kelimcount <> 0 And closingss Then
                                    If Exclude = 0 Then
                                        For j10 = 0 To 5
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0
                                        Next
                                    End If
                                End If
                                If Not dikubyorig Then
                                    getDataditch(CurrentAt, keter)

                                    If mycover = 0 Then
                                        ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, dthk1, dthk2, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, True)
                                    Else
                                        ditchres = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, dthk1b, dthk2b, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                    End If
                                    dithk(dofSTRUC) = keter.Rightditch.invert
                                    dofx(dofSTRUC) = keter.Leftditch.invert
                                    dofy(dofSTRUC) = CurrentAt
                                End If
                                If mycover >= 2 Then
                                    If Exclude = 0 Then
                                        For j10 = 80 To 71 Step -1
                                            metuch(patashnum).offset(j10) = 0
                                            metuch(patashnum).Elev(j10) = 0
                                        Next
                                    End If
                                    ' here we suppose to be closed and open kelim

                                    Dim nc As Single = MyCsng(ConvertPoint(CurrentAt))


                                    dikur2right(nc, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, 0, 0)
                                End If

                            Else
                                ' This branch is reached with closingss True and metuch Full, so
                                ' closedright is False and both this test and the mycover test
                                ' pass. Indices 0 to 9 are zeroed, dikur2left runs, then the
                                ' merged tables go to Dikurright.
                                If Not closedright Or Not metuch(patashnum).Full Then

                                    If mycover >= 2 Then
                                        If Exclude = 0 Then
                                            For j10 = 0 To 9
                                                metuch(patashnum).offset(j10) = 0
                                                metuch(patashnum).Elev(j10) = 0
                                            Next
                                        End If
                                        ' here we suppose to be closed and open kelim
                                        Dim nc As Single = MyCsng(ConvertPoint(CurrentAt))


                                        dikur2left(nc, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, 0, 0)

                                        If Not dikubyorig Then
                                            getDataditch(CurrentAt, keter)

                                            ditchok = ditches(CurrentAt, keter, kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, z(2), z(4), y(2), y(4), metuch(patashnum).Cover, Struc(kelimnum).Cover, False)
                                            dithk(dofSTRUC) = keter.Rightditch.invert
                                            dofx(dofSTRUC) = keter.Leftditch.invert
                                            dofy(dofSTRUC) = CurrentAt
                                        End If
                                        Array.Clear(dthk1b, 0, dthk1b.Length)
                                        Array.Clear(dthk2b, 0, dthk2b.Length)
                                        Mergetables(kiam(kamatanum).offset, kiam(kamatanum).Elev, metuch(patashnum).offset, metuch(patashnum).Elev, dthk1b, dthk2b)

                                        Dikurright(CurrentAt, dthk1b, dthk2b, Struc(kelimnum).offset, Struc(kelimnum).Elev, patash, Struc(kelimnum).Cover, "", 0, 0)

                                        If Not metuch(patashnum).Full Then
                                            Dikurright(CurrentAt, kiam(kamatanum).offset, kiam(kamatanum).Elev, Struc(kelimnum).offset, Struc(kelimnum).Elev, iex, Struc(kelimnum).Cover, "", 0, 0)
                                        End If
                                        If kelimcount <> 0 And closedright Then
                                            If Exclude = 0 Then
                                                For j10 = 0 To 5
                                                    metuch(patashnum).offset(j10) = 0
                                                    metuch(patashnum).Elev(j10) = 0
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                Dim updatddhnames As Boolean = False
                ' The False value is concatenated into the SQL as the text False, which Jet reads
                ' as a boolean; the flag is cleared whether or not the station was recomputed,
                ' unless an error was raised while processing it.
                If Err.Number = 0 Then db.Execute("update " & Globalvalue & "names set updatesect =" & updatddhnames & " where st='" & RL.Fields("st").Value & "'")
            End If

            ' MoveNext sits outside the flag test, so every pass moves one names row and rows stay
            ' in step with passes.
            RL.MoveNext()
        Next

        tableB = Trim(Globalvalue) & "basin1"
        ' basin1 and structure1 are emptied and reopened so that FillRS2 writes metuch and Struc
        ' into empty tables, called with 0 for basin1 and 1 for structure1.
        db.Execute("delete * from " & tableB & "  ")
        Dim P2, P4 As DAO.Recordset
        P2 = db.OpenRecordset("SELECT  * FROM  " & tableB & " ")
        tableB = Trim(Globalvalue) & "structure1"
        db.Execute("delete * from " & tableB & " ")
        P4 = db.OpenRecordset("SELECT  * FROM  " & tableB & " ")
        FillRS2(P2, metuch, kk, 0)
        FillRS2(P4, Struc, kk, 1)
        ' FillRS3 receives the ditch arrays with StrSize as their bound; slots past the last
        ' recomputed row hold 0.
        FillRS3(dofx, dithk, dofy, StrSize)
        ' The longitudinal tables are rewritten from the cross-section inverts only when a flag is
        ' raised. Each flag is then cleared, so the copy happens once per change.
        If ChangeRDitchInCross Then
            PutLongFromCross(dofy, dithk, StrSize, "LongDESR", True)
            ChangeRDitchInCross = False
        End If
        If ChangeLDitchInCross Then
            PutLongFromCross(dofy, dofx, StrSize, "LongDESL", True)
            ChangeLDitchInCross = False
        End If
        ' The recordsets are closed here; any error from this point on is still skipped by On
        ' Error Resume Next.
        RL.Close()
        RL = Nothing
        Basin.Close()
        Basin = Nothing
        vsmacro.Close()
        vsmacro = Nothing
        ' percent is reset to 0 so the next progress run starts from zero.
        percent = 0

        ' FillNodikurShow runs only when dosntload is true for longtduList and false for
        ' Roadsection, and the sender is Crossections.
        If dosntload("longtduList") And Not dosntload("Roadsection") And SenDER3 = "Crossections" Then
            FillNodikurShow(nodikur, st77, ngtduList)
        End If
        LoggerDefs.g_AppLogger.Log("dikurallfast end", LoggerDefs.MyEnums.Level.I)
        Exit Function
RohiError:
        ' On error 380 the progress bar is finished before the rest of the handling.
        If Err.Number = 380 Then
            ProgressBarFinish()
        End If


        Dim uyt As Object
        uyt = 5
        Dim errnam As Object
        errnam = Err.Number
        ' Error 91 closes vsmacro if it is open and ends the function; any other error resumes at
        ' the statement after the one that failed.
        If Err.Number = 91 Then
            If vsmacro IsNot Nothing Then vsmacro.Close()
            Exit Function
        Else
            Resume Next
        End If

    End Function

End Module

' Builds one horizontal alignment piece, such as a curve, reverse curve, clothoid fit or arc link,
' between lines, arcs and points the user picks in AutoCAD, with A8 choosing which construction
' runs. Each case gathers entities through HorzSegmentSelect and reads radius, clothoid or length
' values from the command line. It then hands them, with the drawing scale, to one RoadCenterLine
' routine that reports its outcome only through Inters. When Inters shows success, the case
' removes its source entities where it does so and imports PART_CL.DXF from AppPath. Other codes
' raise a message box, either inside the case or in the shared Select at the end. An "exit" reply
' from any pick, or a true EscPress(), returns without importing anything.
Partial Module ROADS

    Function HorzSegmentsold(ByRef A8 As Short) As Boolean
        ' Set only by the err handler, which is reachable just from failures in the setup calls
        ' made before On Error Resume Next takes over.
        Dim err_flag As Object
        ' Never assigned, so it stays Nothing; in each Inters = noError test Nothing compares as
        ' zero, which makes 0 the success code that leads to the import.
        Dim noError As Object

        ' Outcome code filled by the chosen RoadCenterLine routine: 0 imports, 1 shows the in-case
        ' failure message, and 2 to 5 get the messages after the Select. It stays 0 when no
        ' routine runs.
        Dim Inters As Short
        ' Holds the HorzSegmentSelect reply; only the value "exit" is acted on, by returning at
        ' once.
        Dim cosi As String
        ' X and Y of a picked point; both stay 0 when no point is requested, and they are still
        ' passed to the fit routines in that case.
        Dim v1 As Double
        Dim v2 As Double
        Dim verb As String
        ' Passed to every AcadImport call; nothing here reads it afterwards.
        Dim retarray(2) As Double
        Dim Part_cl As RoadCenterLine.PartCL
        Dim genParam As GeneralParameters.Parameters
        ' First and second picked lines, filled by reference through HorzSegmentSelect.
        Dim l1 As RoadEXTRAC.Rline
        Dim l2 As RoadEXTRAC.Rline
        ' Receives the line output of arc picks; no routine here reads it, only the arc outputs
        ' Scat or arcpick are passed on.
        Dim Line_AmpL As RoadEXTRAC.Rline
        ' Scat is the first picked arc in cases 8, 9, 11 and 15, the only arc in cases 6, 7 and
        ' 16, and the second arc in case 17.
        Dim Scat As RoadCenterLine.arcs
        ' Second arc for cases 8, 9 and 15.
        Dim arcpick As RoadCenterLine.arcs
        ' Arc output of line picks; in case 17 the first arc lands here, because that pick passes
        ' l1 and lineArc.
        Dim lineArc As RoadCenterLine.arcs
        Dim pickEnt As Object
        Dim pickIndex() As Short
        Dim pickEnts() As Object
        Dim A2 As Short
        ' srado and the clothoid values come from getstring as text and are converted to Single on
        ' assignment.
        Dim srado As Single
        Dim clotoin As Single
        Dim clotoout As Single
        Dim A5 As Single
        Dim grdpt As Object

        ' Covers only the setup calls up to the next On Error statement; after that, Resume Next
        ' lets every later failure fall through to the following statement.
        On Error GoTo err

        Part_cl.Initialize()

        generalParam.readparameters(genParam)
        ' Scale factor derived from the ScaTA parameter through scale_c; every fit routine below
        ' receives it.
        Dim scala As Single = scale_c(genParam.ScaTA)
        On Error Resume Next

        ' Looking up a missing layer raises an error; Resume Next turns that into the Err.Number
        ' test below, so the layer is created on first use.
        Dim Llayer As Object = acadapp.ActiveDocument.Layers("HorzEdit")
        If Err.Number <> 0 Then
            Llayer = acadapp.ActiveDocument.Layers.Add("HorzEdit")
        End If
        ' HorzEdit is made active and switched on before any pick is asked for.
        acadapp.ActiveDocument.activelayer = Llayer
        acadapp.ActiveDocument.Layers.Item("HorzEdit").layeron = True
        RestoreACADWindow(10)
        On Error Resume Next
        ' Clears the layer lookup failure so it does not linger in Err.
        Err.Clear()

        ' Virtual key 27 is Escape, and a negative GetAsyncKeyState result means the key is down.
        ' A pending Escape therefore cancels before any selection and resets the cursor and the
        ' progress bar.
        If GetAsyncKeyState(27) < 0 Then
            printstatus("<Cancel>", -1) : Cursor.Current = Cursors.Default
            ew.ProgressBar.Value = 100 : ProgressBarFinish() : Exit Function
        End If

        ' A8 picks the construction. Values with no Case here, such as 10, fall through with
        ' Inters at 0 and show nothing.
        Select Case A8
            Case 0
                ' Only selects a line: the reply is ignored and no routine runs, so nothing is
                ' built for A8 = 0.
                HorzSegmentSelect("Select line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
            Case 1
                ' Slot numbers 1 and 2 passed here line up with the ObjectsDel(1) and
                ' ObjectsDel(2) entries that are removed on success.
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                ' Clears any error left by the picks before the typed values are read.
                Err.Clear()
                ' An empty or non-numeric reply cannot convert to Single. Under Resume Next the
                ' assignment is then skipped and the value stays 0, which matches the <0> default
                ' in the prompt.
                clotoin = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in:<0> ") : If EscPress() Then Exit Function
                srado = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ") : If EscPress() Then Exit Function
                clotoout = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out:<0> ") : If EscPress() Then Exit Function
                ' A side point is asked for only when Intersect returns True for the two lines;
                ' otherwise v1 and v2 keep 0 and reach the routine unchanged.
                If RoadCenterLine.Intersect(l1, l2) Then
                    ' Readies the GetPoint that follows; the value stored in cosi is not read.
                    cosi = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)
                    ' GetPoint returns a three-element coordinate array, and only X and Y are
                    ' kept.
                    grdpt = acadapp.ActiveDocument.Utility.GetPoint
                    v1 = grdpt(0)
                    v2 = grdpt(1)
                End If
                ' Gets clothoid in, radius, clothoid out, scale, the side point and a trailing 0;
                ' the result comes back only through Inters.
                RoadCenterLine.Line_Line_Curve(Inters, l1, l2, clotoin, srado, clotoout, scala, v1, v2, 0)
                ' On success, Delete and then Erase are issued for each picked line before the
                ' import.
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")

                    ' The comma-to-period rewrite must come first because AcadImport reads
                    ' PART_CL.DXF as it then stands on disk.
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    ' Code 1 is reported here. Codes 2 to 5 wait for the Select after the cases,
                    ' and any other nonzero code shows nothing.
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 2
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' Reverse-curve variant: it reads one clothoid value and a radius, with no
                ' separate outgoing clothoid.
                clotoin = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto.:<0>") : If EscPress() Then Exit Function
                srado = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ") : If EscPress() Then Exit Function
                If RoadCenterLine.Intersect(l1, l2) Then
                    cosi = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)
                    grdpt = acadapp.ActiveDocument.Utility.GetPoint
                    v1 = grdpt(0)
                    v2 = grdpt(1)
                End If
                ' Same inputs as Line_Line_Curve, minus clotoout.
                RoadCenterLine.Line_Line_ReCurve(Inters, l1, l2, clotoin, srado, scala, v1, v2, 0)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 3
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' Only a radius is typed, and Line_Line_Fit_Cloto_Rad receives no clothoid
                ' argument.
                srado = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ") : If EscPress() Then Exit Function
                If RoadCenterLine.Intersect(l1, l2) Then
                    cosi = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)
                    grdpt = acadapp.ActiveDocument.Utility.GetPoint
                    v1 = grdpt(0)
                    v2 = grdpt(1)
                End If

                RoadCenterLine.Line_Line_Fit_Cloto_Rad(Inters, l1, l2, srado, scala, v1, v2)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 4
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' Counterpart of case 3: both clothoid values are typed, and no radius is passed
                ' to Line_Line_Fit_Cloto_Len.
                clotoin = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in:<0> ") : If EscPress() Then Exit Function
                clotoout = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out:<0> ") : If EscPress() Then Exit Function
                If RoadCenterLine.Intersect(l1, l2) Then
                    cosi = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)
                    grdpt = acadapp.ActiveDocument.Utility.GetPoint
                    v1 = grdpt(0)
                    v2 = grdpt(1)
                End If

                RoadCenterLine.Line_Line_Fit_Cloto_Len(Inters, l1, l2, clotoin, clotoout, scala, v1, v2)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 5
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                srado = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ") : If EscPress() Then Exit Function
                If RoadCenterLine.Intersect(l1, l2) Then
                    cosi = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)
                    grdpt = acadapp.ActiveDocument.Utility.GetPoint
                    v1 = grdpt(0)
                    v2 = grdpt(1)
                End If

                ' Same inputs as case 3, sent to the reverse-clothoid routine.
                RoadCenterLine.Line_Line_Fit_ReCloto(Inters, l1, l2, srado, scala, v1, v2)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 6
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                ' The arc takes slot 2 and the second line slot 3, so three ObjectsDel entries are
                ' removed on success.
                cosi = HorzSegmentSelect("Select arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 3, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)

                Err.Clear()
                ' No values are typed and no side point is asked for; the fit uses only the two
                ' lines, the arc and scala.
                RoadCenterLine.Line_Arc_Line_Fit_Cloto(Inters, l1, l2, Scat, scala)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(3).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    ObjectsDel(3).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 7
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 3, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' Same picks and inputs as case 6, sent to the reverse-clothoid routine.
                RoadCenterLine.Line_Arc_Line_Fit_ReCloto(Inters, l1, l2, Scat, scala)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(3).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    ObjectsDel(3).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 8
                cosi = HorzSegmentSelect("Select first arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second arc", Line_AmpL, arcpick, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' clotoin takes the value the prompt labels as leaving arc 1, and clotoout the one
                ' entering arc 2; Arc_Arc_Fit_Tangent receives them between the two arcs in that
                ' order.
                clotoin = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out (1):<0> ") : If EscPress() Then Exit Function
                clotoout = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in (2):<0> ") : If EscPress() Then Exit Function

                RoadCenterLine.Arc_Arc_Fit_Tangent(Inters, Scat, clotoin, clotoout, arcpick, scala)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 9
                cosi = HorzSegmentSelect("Select first arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second arc", Line_AmpL, arcpick, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                ' A5 carries a single typed length to Arc_Arc_Fit_Tangent_Len, and it stays 0 on
                ' an unreadable reply like the other typed values.
                A5 = acadapp.ActiveDocument.Utility.getstring(False, "Enter length: ") : If EscPress() Then Exit Function
                RoadCenterLine.Arc_Arc_Fit_Tangent_Len(Inters, Scat, arcpick, A5, scala)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 11
                cosi = HorzSegmentSelect("Select first arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 1, False, 0)
                If cosi = "exit" Then Exit Function
                ' The point is picked straight after the arc, with no Intersect test, and is used
                ' as given.
                grdpt = acadapp.ActiveDocument.Utility.GetPoint(, "Pick point" & vbCrLf)
                v1 = grdpt(0)
                v2 = grdpt(1)
                RestoreACADWindow(100)
                Err.Clear()

                clotoin = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out (1):<0> ") : If EscPress() Then Exit Function
                ' Only the arc is removed on success, since a point leaves no entity to delete.
                RoadCenterLine.Arc_Point_Fit_Tangent(Inters, v1, v2, clotoin, Scat, scala)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(1).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 12
                cosi = HorzSegmentSelect("Select line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                grdpt = acadapp.ActiveDocument.Utility.GetPoint(, "Pick point" & vbCrLf)
                v1 = grdpt(0)
                v2 = grdpt(1)
                RestoreACADWindow(100)
                Err.Clear()
                ' Esc is checked after the point pick because no typed value follows in this case.
                If EscPress() Then Exit Function
                RoadCenterLine.LineEdge_Point_FitArc(Inters, l1, scala, v1, v2)
                ' No entities are deleted here, so the selected line stays alongside the imported
                ' result.
                If Inters = noError Then
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            Case 13
                cosi = HorzSegmentSelect("Select line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()

                ' The side point is asked for before the radius, the reverse of the line-pair
                ' cases.
                grdpt = acadapp.ActiveDocument.Utility.GetPoint(, "Pick side" & vbCrLf)
                v1 = grdpt(0)
                v2 = grdpt(1)
                If EscPress() Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()

                srado = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ") : If EscPress() Then Exit Function
                ' CDbl widens the Single radius for LineEdge_Radius_FitArc.
                RoadCenterLine.LineEdge_Radius_FitArc(Inters, l1, CDbl(srado), scala, v1, v2)
                If Inters = noError Then
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 14
                cosi = HorzSegmentSelect("Select first line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second line", l2, lineArc, pickEnt, pickIndex, pickEnts, "line", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
                If EscPress() Then Exit Function
                RoadCenterLine.LineEdge_Line_FitArc(Inters, l1, l2, scala)
                If Inters = noError Then
                    ' Only the second line, slot 2, is removed; the first line is kept.
                    ObjectsDel(2).Delete()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 15
                cosi = HorzSegmentSelect("Select first arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second arc", Line_AmpL, arcpick, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RestoreACADWindow(100)
                Err.Clear()
' The reply is upper-cased, so "c" is accepted, while anything other than C or A, such as "cw",
' asks again; an empty reply leaves the function.
Retry1:         verb = acadapp.ActiveDocument.Utility.getstring(False, "Direction (ClockWiseS/Anticlockwise): ")
                verb = UCase(verb)
                If verb <> "C" And verb <> "A" Then
                    If verb = "" Then Exit Function
                    GoTo Retry1
                End If

                ' A2 turns the chosen direction into a sign that depends on which arc is smaller.
                ' With Scat.r 100 and arcpick.r 250, C gives -1 and A gives 1; with 250 and 100
                ' the signs swap. Equal radii take the Else branch, so C gives 1.
                If Scat.r < arcpick.r Then
                    If verb = "C" Then
                        A2 = -1
                    Else
                        A2 = 1
                    End If
                Else
                    If verb = "C" Then A2 = 1 Else A2 = -1
                End If

                RoadCenterLine.Arc_Arc_Fit_Cloto(Inters, Scat, arcpick, scala, A2)
                If Inters = noError Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 16
                cosi = HorzSegmentSelect("Select line", l1, lineArc, pickEnt, pickIndex, pickEnts, "line", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                ' The fit runs before the window restore and the Esc check, so an Esc noticed here
                ' discards a computed result before it is imported.
                RoadCenterLine.Line_Arc_Fit_Cloto(Inters, l1, Scat, scala)
                RestoreACADWindow(100)
                Err.Clear()
                If EscPress() Then Exit Function
                If Inters = noError Then
                    ' Only Delete is called for the two picks in this case.
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            Case 17
                ' The first arc is picked with the line variables, so it arrives in lineArc, which
                ' Connect_Arcs receives together with Scat.
                cosi = HorzSegmentSelect("Select first arc", l1, lineArc, pickEnt, pickIndex, pickEnts, "arc", 1, False, 0)
                If cosi = "exit" Then Exit Function
                cosi = HorzSegmentSelect("Select second arc", Line_AmpL, Scat, pickEnt, pickIndex, pickEnts, "arc", 2, False, 0)
                If cosi = "exit" Then Exit Function
                RoadCenterLine.Connect_Arcs(Inters, lineArc, Scat, scala)
                RestoreACADWindow(100)
                Err.Clear()
                If EscPress() Then Exit Function
                ' Nothing is deleted here, so both arcs remain after the import.
                If Inters = noError Then
                    '---- CONVERT CSV NUMBER FORMAT TO PERIOD----------
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\" & "PART_CL.DXF")
                    AcadImport(AppPath & "\" & "PART_CL.DXF", retarray, 1)
                Else
                    If Inters = 1 Then
                        MsgBox(convertstring("Can't create requested segment", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
        End Select

        ' Runs after every case that did not return early. Codes 0 and 1 match no branch here, so
        ' each failure message appears at most once.
        Select Case Inters
            Case 2
                MsgBox(convertstring("Line not selected", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 3
                MsgBox(convertstring("No radius or no selected arc", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 4
                MsgBox(convertstring("Cloto. in - Cloto. out overlap", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 5
                MsgBox(convertstring("Tangent not on line", genParam.lang), MsgBoxStyle.OkOnly, AppVerName)
        End Select
        ' Keeps the normal path from running on into the err label.
        Exit Function

' Reached only from failures before Resume Next takes over; it sets the flag and ends with the
' Boolean result still at its default False.
err:    err_flag = 0
    End Function

End Module

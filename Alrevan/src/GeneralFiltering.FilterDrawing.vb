Imports System.Runtime.InteropServices
Imports SDFileIO
Imports System.Reflection
Imports log4net

Imports GlobalParams
Imports GlobalEnums

Partial Module GeneralFiltering


    ''' <summary>
    ''' Runs the whole filtering pass. Module-level state (ByWindow, Break, FLG, ii, M, CurTDlist,
    ''' file number 1) is read and written in a fixed order: prompts first, then selection, then
    ''' per-entity filtering, then list updates and breakline file fix-up.
    ''' </summary>
    Public Sub FilterDrawing(ByRef FilteredLines() As Simulate.FilterLineType)

        Dim j As Integer
        Dim DummyLong As Integer
        Dim A(2) As Double
        Dim B(2) As Double

        Dim CurrentLayer As String
        Dim tempP2 As Object
        Dim tempP4 As Object
        ReDim TempCoord(2)
        Dim tmppercent As Single
        Dim Layer() As Object
        Dim Dt() As Short
        Dim x, cunt As Integer

        Dim Listtest As New List(Of String)

        Dim K As Integer

        Dim localname, temp As String
        Dim Numofreg As String
        Dim id As Integer
        Dim nn As Short
        Dim M As MsgBoxResult
        Dim layerNum As Short
        Dim s As Integer
        Dim printstr As String
        Dim lsview As ListViewItem
        Dim c, d As Object
        Dim Extfilter As Object
        Dim entity As Object
        Dim Extens, resultmsg As String
        Dim chk As Boolean = False
        Dim NumOfRows, ddr As Integer
        Dim CurentLayername As String
        Dim Object_Found As Boolean
        Dim BLcount As Integer

        Dim NumOfLines As Integer


        Dim Cp As GlobalStructures.FilteringData

        Dim TempCircle(5) As Double

        Dim LayersNamesLocal As New Dictionary(Of String, String)
        Dim LayersDictionary As New List(Of KeyValuePair(Of String, String))
        Dim newid As String

        ' Addcounter starts at zero so the count patch into the breakline file's second line adds
        ' only what this run contributes.
        Addcounter = 0
        TempCount = 1
        Dim GenParam As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(GenParam)

        ii = 0

        ' Errors jump to line1 only until the selection filter is built; from there on On Error
        ' Resume Next takes over and the handler is no longer reached.
        On Error GoTo line1

        If Check_Lists() = False Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        ' Each scan runs on the whole drawing unless a window was picked, in which case the
        ' current view is kept.
        If chkNamesSt = 1 Then
            printstatus(convertstring("Filtering names...", GenParam.lang))
            If ByWindow = False Then Zoom_Extens()
            ScanNames(1)
        End If

        If chkHeightsSt = 1 Then
            printstatus(convertstring("Filtering heights...", GenParam.lang))
            If ByWindow = False Then Zoom_Extens()
            ScanZ()
        End If

        If chkPlaneNameSt = 1 Then
            printstatus(convertstring("Filtering names...", GenParam.lang))
            If ByWindow = False Then Zoom_Extens()
            ScanNames(2)
        End If

        ' For design planes the user chooses Yes to overwrite, No to append or Cancel; with an
        ' empty plane list Yes is assumed. M is later passed to Filter_Design_Planes_Polyline to
        ' act on that choice.
        If currentFilterType = GlobalEnums.FilterType.DesignPlanes Then
            nn = LayersName.Item("Designplanes")

            Extens = ".dpl"
            If (dplanes.Coorlist.Items.Count > 0) Then
                EditFilt.Activate()
                Sleep(100)
                M = MsgBox(convertstring("Press Yes to overwrite existing planes,", GenParam.lang) _
            & Chr(13) & convertstring("No to add planes to existing planes or Cancel", GenParam.lang), MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, convertstring("Warning", GenParam.lang))
            Else
                M = MsgBoxResult.Yes
            End If
            ' Marks the target layer in cil before a possible Cancel, so it stays marked even when
            ' the run stops here.
            cil(nn) = True
            If M = MsgBoxResult.Cancel Then
                ByWindow = False
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If

        ' Same overwrite, append or cancel choice for lots; the answer in M reaches
        ' Filter_Roads_Lots_Polyline.
        If currentFilterType = GlobalEnums.FilterType.RoadsLots Then

            If RoadsLots.Planeslist.Items.Count > 0 Then
                EditFilt.Activate()
                Sleep(100)
                M = MsgBox(convertstring("Press Yes to overwrite existing lots,", GenParam.lang) _
            & Chr(13) & convertstring("No to add lots to existing list or Cancel", GenParam.lang), MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, convertstring("Warning", GenParam.lang))

            Else
                M = MsgBoxResult.Yes
            End If

            cil(nn) = True
            If M = MsgBoxResult.Cancel Then
                ByWindow = False
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End If

        ' Break holds the checkbox state; 1 means checked, and it controls the breakline count
        ' line and the file patch at the end.
        Break = EditFilt.Brk.CheckState

        ' Op1 unchecked means design data (.dbl, Designbreak layer); checked means topography
        ' (.tbl, Topobreak layer).
        If currentFilterType = GlobalEnums.FilterType.DesignLines Or currentFilterType = GlobalEnums.FilterType.TopoLines Then
            If EditFilt.Op1.Checked = False Then
                Extens = ".dbl"
                nn = LayersName.Item("Designbreak")
            Else
                Extens = ".tbl"
                nn = LayersName.Item("Topobreak")
            End If
            ' Counts the existing file's lines and asks only when it has more than 9. A missing or
            ' shorter file is overwritten without asking.
            If Dir(project + Extens) <> "" Then
                FileClose(2)
                FileOpen(2, project + Extens, OpenMode.Input)

                NumOfLines = 0
                While Not EOF(2)
                    temp = LineInput(2)
                    NumOfLines = NumOfLines + 1
                End While
                FileClose(2)

                If NumOfLines > 9 Then
                    EditFilt.Activate()
                    Sleep(100)
                    M = MsgBox(convertstring("Press 'Yes' to overwrite existing lines,", GenParam.lang) _
                    & Chr(13) & convertstring("'No' to add lines to existing lines or Cancel.", GenParam.lang), MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, convertstring("Warning", GenParam.lang))
                Else
                    M = MsgBoxResult.Yes
                End If
            Else
                M = MsgBoxResult.Yes
            End If
            cil(nn) = True
            ' No opens file 1 for append. Yes rewrites it starting with the "3.4" header, and the
            ' breakline count is written right after that header later. Cancel restores the cursor
            ' and ByWindow and leaves.
            Select Case M
                Case MsgBoxResult.No
                    FileClose(1)
                    FileOpen(1, project + Extens, OpenMode.Append)
                Case MsgBoxResult.Yes
                    FileClose(1)

                    FileOpen(1, project + Extens, OpenMode.Output)
                    PrintLine(1, "3.4")

                Case MsgBoxResult.Cancel
                    ByWindow = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
            End Select
        End If
        ' Asks whether breakline coordinates should be kept out of the coordinate list; the answer
        ' lands in the shared FLG.
        If Break = 1 Then
            EditFilt.Activate()
            Sleep(100)
            FLG = MsgBox(convertstring("Press 'Yes' to abort appending breakilnes coordinates", GenParam.lang) _
            & Chr(13) & convertstring(" to the coordinates list. 'No' will add them.", GenParam.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, convertstring("Attention", GenParam.lang))
        End If
        ' Maps FLG to the form used downstream: a Yes answer becomes 1, anything else becomes 6.
        If Not FLG = MsgBoxResult.Yes Then FLG = 6 Else FLG = 1

        ' Every run except lots marks the point-names layer matching the design/topography choice.
        If Not currentFilterType = GlobalEnums.FilterType.RoadsLots Then
            printstatus(convertstring("Filtering data...", GenParam.lang))
            Dim Namescheck As Boolean = EditFilt.Op1.Checked

            Select Case Namescheck

                Case False
                    cil(LayersName.Item("Designpointsnames")) = True
                Case True
                    cil(LayersName.Item("Topopointsnames")) = True
            End Select
        End If

        ' CurTDlist gathers the points produced by the Filter_* routines during this run, so it
        ' starts empty.
        CurTDlist.Clear()
        A(0) = 0
        A(1) = 0
        A(2) = 0
        B(0) = 0
        B(1) = 0
        B(2) = 0

        ' tempP2 and tempP4 become three-element zero arrays used as selection corners; with a
        ' window only x and y are overwritten, so z stays 0.
        ArrayCopy(A, tempP2)
        ArrayCopy(B, tempP4)

        ' ii counts the selected layers here and sizes the filter arrays below. Listtest gets one
        ' name per selected layer in list order.
        For K = 0 To EditFilt.LayesList.Items.Count - 1
            If EditFilt.LayesList.GetSelected(K) Then
                ii = ii + 1
                CurrentLayer = EditFilt.LayesList.Items(K).ToString

                ' A layer whose name holds #, $, % or @ is renamed to a new GUID so the filter
                ' value carries no such character. LayersDictionary keeps the original name and
                ' GUID pair for restoring the name after selection.
                If CurrentLayer.Contains("#") Or CurrentLayer.Contains("$") Or CurrentLayer.Contains("%") Or CurrentLayer.Contains("@") Then
                    newid = Guid.NewGuid.ToString
                    LayersDictionary.Add(New KeyValuePair(Of String, String)(CurrentLayer, newid))
                    Listtest.Add(newid)
                    acadapp.ActiveDocument.Layers.Item(CurrentLayer).Name = newid
                Else
                    Listtest.Add(EditFilt.LayesList.Items(K).ToString())
                End If
            End If
        Next


        ' The filter needs one "<or" and one "or>" entry plus three entries per layer. Two layers,
        ' for example, give 2*3+2 = 8 slots: "<or", "<and", L1, "and>", "<and", L2, "and>", "or>".
        ReDim Layer(ii * 3 + 1)
        ReDim Dt(ii * 3 + 1)

        ' Group code -4 marks a logical operator entry and group code 8 a layer name, so the
        ' resulting filter matches entities on any listed layer.
        Dt(0) = -4
        Layer(0) = "<or"

        layerNum = 1
        ' K steps 1, 4, 7 …, filling one "<and" / layer / "and>" triple per layer. layerNum-1
        ' indexes Listtest from 0.
        For K = 1 To ii * 3 Step 3
            Dt(K) = -4
            Layer(K) = "<and"
            Dt(K + 1) = 8
            Layer(K + 1) = Listtest(layerNum - 1)
            layerNum = CShort(layerNum + 1)
            Dt(K + 2) = -4
            Layer(K + 2) = "and>"
        Next

        Dt(ii * 3 + 1) = -4
        Layer(ii * 3 + 1) = "or>"
        ' From here on any failing call is skipped silently and execution continues with the next
        ' line.
        On Error Resume Next

        Err.Clear()

        ' In the Bricscad path the selection goes into c, with a copied filter-code array. Mode 1
        ' selects by crossing the two window corners and mode 5 selects everything that matches
        ' the filter.
        If BricscadVersion Then

            ACAD_GetActiveSelectionSet(c)

            Extfilter = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(Dt)
            If ByWindow Then
                tempP2(0) = WinPoint1(0)
                tempP2(1) = WinPoint1(1)
                tempP4(0) = WinPoint2(0)
                tempP4(1) = WinPoint2(1)

                c.Clear()
                c.Select(1, tempP2, tempP4, Extfilter, Layer)
            Else
                c.Clear()
                c.Select(5, tempP2, tempP4, Extfilter, Layer)
                d.Clear()
                d.Select(5, tempP2, tempP4, Dt, Layer)
            End If

        Else
            ' In the AutoCAD path the selection goes into d, with the same window-or-all choice.
            ACAD_GetActiveSelectionSet(d)
            If ByWindow Then
                tempP2(0) = WinPoint1(0)
                tempP2(1) = WinPoint1(1)
                tempP4(0) = WinPoint2(0)
                tempP4(1) = WinPoint2(1)
                d.Clear()
                d.Select(1, tempP2, tempP4, Dt, Layer)
            Else
                d.Clear()
                d.Select(5, tempP2, tempP4, Dt, Layer)
            End If
        End If


        ' Restores the original names of the layers that were renamed to GUIDs before selection.
        For Each entry In LayersDictionary
            acadapp.ActiveDocument.Layers.Item(entry.Value).Name = entry.Key 'resume renaming with temp names after filtering.
        Next

        entitiesSelected.Circle = False
        entitiesSelected.Insertion = False
        entitiesSelected.Lines = False
        entitiesSelected.LWPolyline = False
        entitiesSelected.Points = False
        entitiesSelected.Polylines = False
        entitiesSelected.Text = False

        ' The type1 list indexes are fixed: 0 circle, 1 block insertion, 2 line, 3 lightweight
        ' polyline, 4 point, 5 2D/3D polyline, 6 text.
        For K = 0 To EditFilt.type1.Items.Count - 1
            If EditFilt.type1.GetSelected(K) Then
                Select Case K
                    Case 0
                        entitiesSelected.Circle = True
                    Case 1
                        entitiesSelected.Insertion = True
                    Case 2
                        entitiesSelected.Lines = True
                    Case 3
                        entitiesSelected.LWPolyline = True
                    Case 4
                        entitiesSelected.Points = True
                    Case 5
                        entitiesSelected.Polylines = True
                    Case 6
                        entitiesSelected.Text = True
                End Select
            End If
        Next


        ' Pipe crossings, design planes and lots each hand the whole selection to their own
        ' routine and leave. None of them reaches the point list transfer or the breakline file
        ' handling below.
        If currentFilterType = GlobalEnums.FilterType.PipesCrossings Then
            Cursor.Current = Cursors.Arrow
            If BricscadVersion Then
                Pipes_crossings.CheckLines(c, entitiesSelected)
                Pipes_crossings.Visible = True

                Pipes_crossings.CheckLines(c, entitiesSelected)
            Else
                Pipes_crossings.CheckLines(d, entitiesSelected)
                Pipes_crossings.Visible = True
            End If

            Exit Sub
        End If

        ' Reports the plane count from DPlanesFilteringCount, using the singular wording for 0 or
        ' 1.
        If currentFilterType = GlobalEnums.FilterType.DesignPlanes Then
            If BricscadVersion Then
                Filter_Design_Planes_Polyline(c, entitiesSelected, M)
            Else
                Filter_Design_Planes_Polyline(d, entitiesSelected, M)
            End If

            Cursor.Current = Cursors.Arrow
            If DPlanesFilteringCount > 1 Then
                resultmsg = Str(DPlanesFilteringCount) + " planes were filtered."
            Else

                resultmsg = Str(DPlanesFilteringCount) + " plane was filtered."
            End If

            MsgBox(convertstring(resultmsg, GenParam.lang), MsgBoxStyle.OkOnly, AppVerName)

            Exit Sub
        End If
        If currentFilterType = GlobalEnums.FilterType.RoadsLots Then
            If BricscadVersion Then
                Filter_Roads_Lots_Polyline(c, entitiesSelected, M)
            Else
                Filter_Roads_Lots_Polyline(d, entitiesSelected, M)
            End If

            Cursor.Current = Cursors.Arrow
            If RLotsFilteringCount > 1 Then
                resultmsg = Str(RLotsFilteringCount) + " lots were filtered."
            Else

                resultmsg = Str(RLotsFilteringCount) + " lot was filtered."
            End If
            MsgBox(resultmsg, MsgBoxStyle.OkOnly, AppVerName)
            RoadsLots.reportbutton_Click(Nothing, New EventArgs())
            ' j is never assigned in this method, so this selects the report list's first row.
            RoadsLots.Planeslist.SetSelected(j, True)
            Exit Sub
        End If

        Dim curr As Short
        Dim percent As Short
        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        ' d is refreshed from the document's active selection set; the first caching pass below
        ' always iterates d, even in the Bricscad path.
        d = acadapp.ActiveDocument.ActiveSelectionSet

        ' Bricscad indexes run 1..count (NumOfRows = count+1, ddr = 1), AutoCAD indexes run
        ' 0..count-1 (ddr = 0).
        If BricscadVersion Then
            NumOfRows = c.count + 1
            ddr = 1
        Else
            NumOfRows = d.count
            ddr = 0
        End If

        ' With percent fixed at 100, the progress value reduces to Int(100*x/cunt); for example, x
        ' = 25 of cunt = 200 gives 12.
        percent = 100
        curr = 0
        printstr = ""


        ii = 0
        ' ii is reused here as the point-name counter and continues after LastDisName when one
        ' exists; otherwise it restarts at 0.
        If LastDisName > 0 Then ii = LastDisName + 1

        If NumOfRows >= 1 Then


            If BricscadVersion Then
                cunt = c.count
            Else
                cunt = d.count
            End If

            Dim allentitiesdata As New List(Of GlobalStructures.FilteringData)

            x = 0


            BLcount = 1

            ' First pass: every entity gets one FilteringData row, in selection order, so
            ' allentitiesdata(x) lines up with d(x) in the second pass. Types not listed below
            ' keep only their name.
            For Each entity In d

                Cp = New GlobalStructures.FilteringData
                Cp.EntityNames = UCase(entity.EntityName)

                tmppercent = x / cunt
                curr = 100 - percent + Int(percent * tmppercent)
                ew.ProgressBar.Value = curr
                x += 1
                ' Points and polylines take their coordinate arrays directly. Polylines also keep
                ' their closed flag, and 2D and lightweight polylines keep their elevation.
                If Cp.EntityNames = UCase("ACDbpoint") Or Cp.EntityNames = UCase("ACDB2DPOLYLINE") Or Cp.EntityNames = UCase("ACDB3DPOLYLINE") Or Cp.EntityNames = UCase("ACDBPOLYLINE") Then
                    Cp.PointsCoordinates = entity.coordinates
                    If Cp.EntityNames = UCase("ACDB2DPOLYLINE") Or Cp.EntityNames = UCase("ACDB3DPOLYLINE") Or Cp.EntityNames = UCase("ACDBPOLYLINE") Then
                        Cp.IsPolylineClosed = entity.closed
                    End If
                    If Cp.EntityNames = UCase("ACDB2DPOLYLINE") Or Cp.EntityNames = UCase("ACDBPOLYLINE") Then
                        Cp.PolylineElevation = entity.Elevation
                    End If
                ElseIf Cp.EntityNames = UCase("ACDBblockREFERENCE") Then
                    Cp.PointsCoordinates = entity.insertionPoint

                ElseIf Cp.EntityNames = UCase("ACDBCIRCLE") Then
                    Cp.PointsCoordinates = entity.center

                ElseIf Cp.EntityNames = UCase("ACDBtext") Then
                    Cp.PointsCoordinates = entity.insertionPoint
                ElseIf Cp.EntityNames = UCase("ACDBLINE") Then
                    Array.Clear(TempCircle, 0, TempCircle.Length)
                    Array.Copy(entity.startpoint, 0, TempCircle, 0, 3)

                    Array.Copy(entity.endpoint, 0, TempCircle, 3, 3)


                    ArrayCopy(TempCircle, Cp.PointsCoordinates)

                End If
                allentitiesdata.Add(Cp)

            Next
            ' Count_Breaklines runs over the cached rows. When overwriting, its result is written
            ' as the file's second line, after the "3.4" header.
            If Break = 1 Then
                BLcount = Count_Breaklines(allentitiesdata)
                If M = MsgBoxResult.Yes Then
                    PrintLine(1, BLcount)
                End If
            End If

            ' Second pass: dispatches each entity by type name. Bricscad hands the live entity to
            ' the routines ending in 1 or 2, while AutoCAD hands the cached FilteringData row.
            For x = ddr To NumOfRows - 1
                Object_Found = False

                tmppercent = x / cunt
                curr = 100 - percent + Int(percent * tmppercent)
                ew.ProgressBar.Value = curr
                If BricscadVersion Then
                    CurentLayername = UCase(c.Item(x).EntityName)
                Else

                    ' Uses the cached upper-case name when the cache has rows; otherwise reads the
                    ' name from the selection set.
                    If allentitiesdata.Count > 0 Then
                        CurentLayername = allentitiesdata(x).EntityNames
                    Else
                        CurentLayername = UCase(d(x).EntityName)
                    End If
                End If

                ' A negative GetAsyncKeyState means Escape is down; the run stops at once. Lines
                ' already written to file 1 stay, but CurTDlist is not moved into the point lists.
                If GetAsyncKeyState(27) < 0 Then

                    printstatus("<Cancel>")
                    FileClose(1)
                    ProgressBarFinish()
                    Cursor.Current = Cursors.Default
                    ByWindow = False

                    Exit Sub


                End If
                ' One entity can reach only the routine whose type name matches, and only if that
                ' type was ticked in type1.
                If (entitiesSelected.LWPolyline = True) Then

                    If BricscadVersion = True Then
                        If CurentLayername = UCase("ACDBPOLYLINE") Then
                            entity = c.Item(x)
                            Filter_LW_Polyline2(entity)
                        End If

                    Else
                        If CurentLayername = UCase("ACDBPOLYLINE") Then Filter_LW_Polyline(allentitiesdata(x))
                    End If
                End If

                If (entitiesSelected.Points = True) Then
                    If BricscadVersion Then

                        If CurentLayername = UCase("ACDbpoint") Then
                            entity = c.Item(x)
                            Filter_Point(entity, x)
                        End If
                    Else
                        If CurentLayername = UCase("ACDbpoint") Then
                            Filter_Point(allentitiesdata(x), x)
                        End If
                    End If

                End If

                If (entitiesSelected.Lines = True) Then
                    If BricscadVersion Then
                        If UCase(c.Item(x).EntityName) = UCase("ACDBLINE") Then
                            entity = c.Item(x)
                            FilterLineBricscad(entity)
                        End If

                    Else

                        If CurentLayername = UCase("ACDBLINE") Then
                            FilterLine(allentitiesdata(x))
                        End If

                    End If
                End If

                If (entitiesSelected.Polylines = True) Then

                    If BricscadVersion Then
                        If CurentLayername = UCase("ACDB2DPOLYLINE") Then
                            entity = c.Item(x)
                            Filter_Polyline11(entity)
                        End If
                    Else
                        ' On AutoCAD both 2D and 3D polylines reach FilterPolyline, which gets the
                        ' type name to tell them apart; on Bricscad only 2D polylines are passed
                        ' on.
                        If CurentLayername = UCase("ACDB2DPOLYLINE") Or UCase(d(x).EntityName) = UCase("ACDB3DPOLYLINE") Then
                            FilterPolyline(CurentLayername, allentitiesdata(x))
                        End If
                    End If

                End If

                If (entitiesSelected.Insertion = True) Then
                    If BricscadVersion Then
                        If CurentLayername = UCase("ACDBblockREFERENCE") Then
                            entity = c.Item(x)
                            Filter_Insertion1(entity, x)
                        End If

                    Else
                        If CurentLayername = UCase("ACDBblockREFERENCE") Then
                            Filter_Insertion(allentitiesdata(x), x)
                        End If

                    End If
                End If

                If (entitiesSelected.Circle = True) Then
                    If BricscadVersion Then
                        If CurentLayername = UCase("ACDBCIRCLE") Then
                            entity = c.Item(x)
                            Filter_Circle1(entity, x)
                        End If
                    Else
                        If CurentLayername = UCase("ACDBCIRCLE") Then
                            Filter_Circle(allentitiesdata(x), x)
                        End If
                    End If
                End If

                If (entitiesSelected.Text = True) Then
                    If BricscadVersion Then
                        If CurentLayername = UCase("ACDBtext") Then
                            entity = c.Item(x)
                            Filter_Text1(entity, x)

                        End If
                    Else
                        If CurentLayername = UCase("ACDBtext") Then
                            Filter_Text(allentitiesdata(x), x)
                        End If
                    End If
                End If


            Next
        End If

        Dim b1 As New List(Of ListViewItem)()

        ' Each collected point becomes a ListViewItem added to the design or topography point
        ' list. The items are also gathered in b1 and sent to the matching surface in one call.
        Select Case EditFilt.Op1.Checked

            Case False

                If CurTDlist.Count > 0 Then
                    For s = 0 To CurTDlist.Count - 1
                        MyTopo.FromTDPlisttoCoorlist(CurTDlist(s), lsview)

                        MyTopo.AddRowToTDlist(lsview, MyTopo.Dpontslist)

                        b1.Add(lsview)
                    Next
                End If

                'Design Points Surface:
                surfaceFrm.AddRangeRowsBySurface(b1, GlobalEnums.SurfacesType.Design)

            Case True


                If CurTDlist.Count > 0 Then
                    For s = 0 To CurTDlist.Count - 1
                        MyTopo.FromTDPlisttoCoorlist(CurTDlist(s), lsview)

                        MyTopo.AddRowToTDlist(lsview, MyTopo.Tpontslist)
                        b1.Add(lsview)

                    Next
                End If


                surfaceFrm.AddRangeRowsBySurface(b1, GlobalEnums.SurfacesType.Topography)


        End Select
        ' Empties and releases the selection set after its entities have been processed.
        d.Clear()
        d = Nothing

        ' Crossing 15000 total points triggers ChangeParameters.
        If TotalPoints > 15000 Then ChangeParameters()


        Cursor.Current = Cursors.Default
        printstatus(" ")


        FileClose(1)

        If Break = 1 And M <> MsgBoxResult.Yes Then


            DummyLong = 0


            If EditFiltA.Op1.Checked = False Then
                NumOfReg = project & ".dbl"
            Else
                NumOfReg = project & ".tbl"
            End If
            FileClose(1)
            FileOpen(1, NumOfReg, OpenMode.Input)
            FileClose(2)
            FileOpen(2, AppPath + "\tmp.tmp", OpenMode.Output)

            While Not EOF(1)
                DummyLong = DummyLong + 1
                localname = LineInput(1)
                If DummyLong = 2 Then
                    id = CInt(PortVal(localname) + Addcounter)
                    PrintLine(2, id)

                Else
                    PrintLine(2, localname)

                End If

            End While
            FileClose(1, 2)
            ' The original is deleted before the temporary copy replaces it, so a failure between
            ' these two steps leaves only tmp.tmp.
            Kill(NumOfReg)
            FileCopy(AppPath + "\tmp.tmp", NumOfReg)

        End If

        ByWindow = False
        ProgressBarFinish()
        ' After a breakline run the line list is reloaded from the file just written. BLcount
        ' holds Count_Breaklines' result when Break is 1.
        If currentFilterType = GlobalEnums.FilterType.DesignLines Or currentFilterType = GlobalEnums.FilterType.TopoLines Then
            FileClose(1)
            Tbreakline.LoadLines()
            If BLcount > 1 Then
                MsgBox(convertstring(Str(BLcount) + " breaklines were filtered.", GenParam.lang), MsgBoxStyle.OkOnly, AppVerName)
            Else
                MsgBox(convertstring(Str(BLcount) + " breakline was filtered.", GenParam.lang), MsgBoxStyle.OkOnly, AppVerName)

            End If

        End If


        Exit Sub
' Reached only for errors raised before On Error Resume Next. One specific error number switches
' to Resume Next for the cleanup; for any error, file 1 is closed and the cursor, progress bar and
' ByWindow are reset.
line1:

        If Err.Number = -2145320949 Then
            On Error Resume Next
            Err.Clear()
        End If

        FileClose(1)

        Cursor.Current = Cursors.Default
        ProgressBarFinish()
        ByWindow = False


    End Sub
End Module

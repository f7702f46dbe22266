' Handles the OK button of the horizontal pipes form. It checks the station grid, refreshes
' manhole data from the chosen source, then rebuilds the layer files of every pipeline in the
' pipes_list table and refreshes the drawing. Each pipeline's type selects a set of layers, and
' their files are appended to through fixed file numbers 1 to 8, which are reused from one
' pipeline to the next. CloseLayerFile records which path each number last held, so a file left
' behind when its number is reused is queued and, like the files still open at the end, gets its
' closing 0/ENDSEC/0/EOF lines once after the loop. One On Error handler logs failures and steers
' recovery for a few known error numbers.
Partial Friend Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

#Region "CtrlMsgHandlers"
#Region "okbutton"
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        ' Most of these scalars are overwritten on each pipeline pass. The fs* and il1 strings are
        ' layer file paths, and auca, auma, fin, wac4, il4, il6, il7 and il8 are the matching
        ' "LAYER" names passed to the drawing routines.
        Dim fs1 As String, fs2 As String, fs3 As String, fs4 As String, fs6 As String, fs7 As String, fs8 As String
        Dim il1 As String, il4 As String, il6 As String, il7 As String, il8 As String
        Dim auca As String, auma As String, fin As String, wac4 As String
        Dim x As Short, vs As Short, h As Short
        Dim r As Object, t As DAO.Recordset
        ' jobe is one array handed to every layout call for all pipelines in this click. hide is
        ' indexed by ukip (1 to 4) and lets the Dxftable calls of each pipeline type run only for
        ' the first pipeline of that type.
        Dim jobe(3000) As String, hide(4) As Boolean
        Dim ukip As Short, kp As Short, wz As Short, wa As Short, ii As Short, permil As Short
        Dim auna As Integer
        Dim ukipnext As String
        Dim ua() As String, uli() As Double, win1() As Single, wc() As Double, ga1() As Double
        Dim ox() As String, dop() As Single, ojo() As String
        Dim wi() As String, wk() As String, wn3() As String, wg() As Single, wa3() As Single
        Dim auci() As Single, wapo() As Single, kopo() As Single, kab() As String, imp() As Short
        Dim wa4() As Single, muh() As Single
        Dim wlev() As Double, elev() As Double
        Dim upai() As Double, wal As String, wal5 As Short
        Dim wace() As Single, kapo As Short, flow() As Single, ul() As String, kp1() As Short
        Dim dopo() As Single, flow2() As Single
        Dim psl As Single, kx As Single, ma As Single
        Dim fco As Short
        Dim ml As String
        Dim ra As Object
        ' Each flag stands for one file number whose file must get its closing lines after the
        ' loop: pt3→1, pt4→2, pt2→3, pt5→4, il3→5, pt7→6, pt1→7, pt8→8. The flags are only ever
        ' set, never cleared.
        Dim pt1, pt2, pt3, pt4, pt5, pt7, pt8, il3 As Boolean
        Dim designPointsUpdate As Boolean
        Dim out As GeneralParameters.Parameters
        Dim myarray As List(Of GlobalStructures.ManholesBlocks)
        Dim myarray4 As New List(Of GlobalStructures.ManholeAngles)
        Dim DistanceBetweenStations As Single, stationInterval As Single, FirstStationStr1 As String
        Dim workpipename As String
        ' Maps each file number to the layer file path it currently holds; only CloseLayerFile
        ' writes to it.
        Dim openLayerFiles As New Dictionary(Of Short, String)
        ' Paths whose file number was taken over by another path before the loop ended; they still
        ' need their closing lines.
        Dim endPending As New List(Of String)

        GlobalParams.generalParam.readparameters(out)
        AcadCommands.ResetAcadCommand()

        ' Validation pass that skips the last grid row. A row whose first three columns are empty
        ' is ignored, while text in column 1 with column 2 empty stops the click before any
        ' manhole or layer data is touched.
        For h = 1 To listmanholes.Rows - 2
            If (listmanholes.get_TextMatrix(h, 0) = "" And listmanholes.get_TextMatrix(h, 1) = "" And listmanholes.get_TextMatrix(h, 2) = "") Then
            ElseIf (listmanholes.get_TextMatrix(h, 2) = "" And listmanholes.get_TextMatrix(h, 1) <> "") Then
                MsgBox(MODULE11.convertstring("One of your stations is empty, please enter a station for each station and then click 'Apply'", out.lang), 48 + vbOKOnly, MODULE11.AppVerName)
                Exit Sub
            End If
        Next

        Dim i2 As Short = 1
        pipes.PipesSel = Nothing
        pipes.PipesSelNum = 0
        pipes.ApplyPipe = False

        My.Forms.ew.ProgressBar.Value = 1
        My.Forms.ew.ProgressBar.Visible = True

        ' i2 is passed to LayWATER; it stays 1 unless water flags are turned off in the
        ' parameters.
        If out.Show_Water_flags = False Then i2 = 0

        Dim exitNoDesignPointsUpdate As Object = True

        ' From here on errors go to err123, where some error numbers resume at the next statement
        ' or at for123 instead of ending the click.
        On Error GoTo err123

        ' Above 10000 design points the user chooses. Cancel ends the click, No sets
        ' designPointsUpdate so the design point names layer is flagged at the end, and Yes
        ' continues without that.
        If MyTopo.Dpontslist.Count > 10000 Then
            Dim vbres As Microsoft.VisualBasic.MsgBoxResult
            vbres = MsgBox("Due to a large design points number this action may take a long time. To continue without design coordinates udating on drawing press Yes, for updating of design coordinates changes press No.", MsgBoxStyle.YesNoCancel, MODULE11.AppVerName)
            If vbres = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Exit Sub
            ElseIf vbres = Microsoft.VisualBasic.MsgBoxResult.No Then
                designPointsUpdate = True
            End If
        End If

        ' Unless a reversal just happened, manhole block positions are re-read from the manholes
        ' layer of the current pipe type and passed to UpdateManholesCoordinates. After a reversal
        ' the scan is skipped once and the flag is reset.
        If isPipeReverse = False Then
            Select Case CurrentPipeType
                Case GlobalEnums.EqmLayoutType.Sewage
                    myarray = Horizontal.ScanManholesBlocks(MODULE11.layersNamesGlobal(MODULE11.LayersName("Sewage_manholes")))
                Case GlobalEnums.EqmLayoutType.Drainage
                    myarray = Horizontal.ScanManholesBlocks(MODULE11.layersNamesGlobal(MODULE11.LayersName("Drainage_manholes")))
                Case GlobalEnums.EqmLayoutType.Water
                    myarray = Horizontal.ScanManholesBlocks(MODULE11.layersNamesGlobal(MODULE11.LayersName("Water_manholes")))
            End Select
            UpdateManholesCoordinates(myarray)
        Else
            isPipeReverse = False
        End If

        ' Combo2 picks the manhole data source. Index 0 uses Combo1's text with UpdateCablesIP,
        ' and 1 and 2 read the Cablemanholes or ManholesGrid grid as cables. Any other index reads
        ' listmanholes as drainage. Every path sets fco.
        If Combo2.SelectedIndex = 0 Then
            Dim comboText As String
            comboText = Combo1.Text

            fco = UpdateCablesIP(comboText)

        ElseIf Combo2.SelectedIndex = 1 Then
            fco = Horizontal.Updatemanholes(Cablemanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
        ElseIf Combo2.SelectedIndex = 2 Then
            fco = Horizontal.Updatemanholes(ManholesGrid, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)
        Else

            ' Removes fully blank rows. h advances only when a row is kept, because RemoveItem
            ' shifts the next row into position h, and Rows is re-read at each test. For example,
            ' with rows 1..5 (Rows = 6) and row 2 blank, Rows drops to 5 and the loop stops at h =
            ' 4, so the last row is never examined.
            h = 1
            Do Until h = listmanholes.Rows - 1
                If (listmanholes.get_TextMatrix(h, 0) = "" And listmanholes.get_TextMatrix(h, 1) = "" And listmanholes.get_TextMatrix(h, 2) = "") Then
                    listmanholes.RemoveItem(h)
                Else
                    h = h + 1
                End If
            Loop
            My.Forms.ew.ProgressBar.Value = 0
            My.Forms.ew.ProgressBar.Visible = True
            My.Forms.ew.ProgressBar.Value = 1

            ma = 1

            fco = Horizontal.Updatemanholes(listmanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Drainage, StartCount.Text)
        End If

        ' When fco is 0 and pipesname is found in Combo1, that entry is selected and the click
        ' ends without rebuilding any layer file. If the name is not found, processing continues.
        If fco = 0 Then
            For h = 0 To Combo1.Items.Count - 1
                If Microsoft.VisualBasic.Compatibility.VB6.GetItemString(Combo1, h) = pipesname Then
                    Combo1.SelectedIndex = h
                    Exit Sub
                End If
            Next h
        End If
        ' The project's .erp file is deleted when any of its first four lines matches one of the
        ' two manhole-data header lines. A file shorter than four lines raises end-of-file, which
        ' the handler answers by closing file 1 and resuming at for123.
        ml = project & ".erp"
        If Dir(ml, 0) <> "" Then
            FileClose(1)
            FileOpen(1, project & ".erp", OpenMode.Input)

            For h = 1 To 4
                ra = LineInput(1)
                If ra = "| MANHOLES DATA                                                                                                                   |" Or ra = "|       נתוני שוחות                                                                                                               |" Then
                    FileClose(1)
                    Kill(ml)
                    Exit For
                End If
            Next
            FileClose(1)
        End If
' Resume point for end-of-file errors raised while reading the .erp file, so a short file does not
' stop the rebuild.
for123:
        ' Pipelines are processed in ascending pipes_id order. An empty table jumps straight to
        ' the closing section, where no flag has been set yet.
        r = pipes.pipesdb.CreateQueryDef("", "select * FROM pipes_list ORDER BY pipes_id ASC")

        t = r.OpenRecordset

        If t.RecordCount = 0 Then GoTo see
        ' DAO reports a reliable RecordCount only after moving to the last record, hence MoveLast
        ' before reading the count and MoveFirst after it.
        t.MoveLast(0)
        vs = t.RecordCount
        t.MoveFirst()

        percent = 2

        My.Forms.ew.ProgressBar.Value = percent
        ' The progress bar climbs from 2 to 30 in equal steps per pipeline. With 4 pipelines ma is
        ' 7 and the bar reads 9, 16, 23, 30. The bar is set to 30 again after the loop, which also
        ' covers an empty table.
        ma = 28 / vs

        PipelineBlocks.manholeRectangleBlockDictionary.Clear()

        Dim proffn As Boolean

        For x = 1 To vs
            percent = percent + ma
            My.Forms.ew.ProgressBar.Value = percent

            proffn = False

            ' A null pipes_type falls back to the default pipe type from the general parameters.
            If Not IsDBNull(t.Fields("pipes_type").Value) Then
                kp = t.Fields("pipes_type").Value
            Else
                kp = out.Piptype
            End If

            ' wz encodes the diameter unit (1 mm, 2 cm, 3 inches) for the drawing calls. For any
            ' other unit string it keeps its value from the previous pipeline.
            Select Case pipes.GetDiamUnitByPipeType(kp, GlobalEnums.UnitType.PipeDiameter)
                Case "Mm"
                    wz = 1
                Case "Cm"
                    wz = 2
                Case "Inches"
                    wz = 3
            End Select

            ' ukip selects the layer set (1 sewage, 2 drainage, 3 water, 4 cables) and also
            ' indexes hide. Only drainage pipelines read pipes_profile, and proffn, reset for each
            ' record, is true only for the "Rect." profile.
            Select Case kp
                Case 0
                    ukip = 1
                Case 1
                    ukip = 2
                    If Not IsDBNull(t.Fields("pipes_profile").Value) Then
                        If t.Fields("pipes_profile").Value = "Rect." Then proffn = True
                    End If
                Case 2
                    ukip = 3
                Case 3
                    ukip = 4
            End Select

            ' auna is the pipeline id used for every data lookup below, and ukipnext is the same
            ' id as text.
            auna = CInt(t.Fields("pipes_id").Value)
            Dim plin As String
            plin = t.Fields("pipes_name").Value
            ukipnext = CStr(auna)

            'Cables
            If ukip = 4 Then
                ' A layer file path is the project name plus ".l" and the layer index. The
                ' matching layer name is "LAYER" plus the same index.
                fs3 = project & ".l" & CStr(LayersName("Cables_layout"))
                fs2 = project & ".l" & CStr(LayersName("Cables_manholes"))
                fs1 = project & ".l" & CStr(LayersName("Cables_data"))
                fs4 = project & ".l" & CStr(LayersName("Cables_man_names"))
                fs6 = project & ".l" & CStr(LayersName("Cable_Man_Pipe_Name"))

                auca = "LAYER" & CStr(LayersName("Cables_layout"))
                auma = "LAYER" & CStr(LayersName("Cables_manholes"))
                fin = "LAYER" & CStr(LayersName("Cables_data"))
                wac4 = "LAYER" & CStr(LayersName("Cables_man_names"))
                il6 = "LAYER" & CStr(LayersName("Cable_Man_Pipe_Name"))
                ' Dxftable runs only for the first cables pipeline of this click; after that
                ' hide(4) stays true.
                If hide(ukip) = False Then
                    Dxftable(CStr(LayersName("Cables_layout")))
                    Dxftable(CStr(LayersName("Cables_manholes")))
                    Dxftable(CStr(LayersName("Cables_data")))
                    Dxftable(CStr(LayersName("Cables_man_names")))
                    Dxftable(CStr(LayersName("Cable_Man_Pipe_Name")))

                    hide(ukip) = True
                End If

                ' Each number is first released through CloseLayerFile, which queues the path it
                ' held if a different layer's file takes the number. The number is then reopened
                ' for append, so every pipeline of the same type adds to one file.
                CloseLayerFile(1, fs3, openLayerFiles, endPending)
                FileOpen(1, fs3, OpenMode.Append)

                CloseLayerFile(2, fs2, openLayerFiles, endPending)
                FileOpen(2, fs2, OpenMode.Append)

                CloseLayerFile(3, fs1, openLayerFiles, endPending)
                FileOpen(3, fs1, OpenMode.Append)

                CloseLayerFile(4, fs4, openLayerFiles, endPending)
                FileOpen(4, fs4, OpenMode.Append)

                CloseLayerFile(6, fs6, openLayerFiles, endPending)
                FileOpen(6, fs6, OpenMode.Append)

                ' Cables use file numbers 1, 2, 3, 4 and 6, so only those flags are set; 5, 7 and
                ' 8 keep whatever an earlier pipeline left.
                pt3 = True : pt4 = True : pt2 = True : pt5 = True : pt7 = True

                ' CalcStation supplies the station arrays. New manholes are added and sorted
                ' except when Combo2 is 2 (ManholesGrid), and GetCables then fills the cable
                ' arrays that LayCable draws.
                pipes.CalcStation(auna, wc, ga1, wace, kapo)
                If Not (Combo2.SelectedIndex = 2) Then
                    pipes.AddAndSortNewManholes(CShort(ukipnext))
                End If
                pipes.GetCables(auna, flow, ul, kp1, win1, ii, kapo, dopo, flow2)
                Horizontal.LayCable(auca, auma, fin, wac4, il6, wc, ga1, wace, kapo, flow, ul, kp1, win1, ii, MODULE11.layersScaleIndex(MODULE11.LayersName("Cables_layout")), ukipnext, dopo, flow2, jobe, plin)

                'Write to Cables_layout,Cables_manholes,etc
                isLayerOn(LayersName("Cables_layout")) = 1
                ' Each of the five cable layers is marked in both isLayerOn and cil.
                cil(LayersName("Cables_layout")) = True
                isLayerOn(LayersName("Cables_manholes")) = 1
                cil(LayersName("Cables_manholes")) = True
                isLayerOn(LayersName("Cables_data")) = 1
                cil(LayersName("Cables_data")) = True
                isLayerOn(LayersName("Cables_man_names")) = 1
                cil(LayersName("Cables_man_names")) = True
                isLayerOn(LayersName("Cable_Man_Pipe_Name")) = 1
                cil(LayersName("Cable_Man_Pipe_Name")) = True

                'Sewage, Drainage, Water
            Else
                Select Case ukip
                    Case 1
                        fs3 = project & ".l" & CStr(LayersName("Sewage_layout"))
                        fs2 = project & ".l" & CStr(LayersName("Sewage_manholes"))
                        fs1 = project & ".l" & CStr(LayersName("Sewage_data"))
                        fs4 = project & ".l" & CStr(LayersName("Sewage_man_names"))
                        il1 = project & ".l" & CStr(LayersName("Sewage_man_il"))
                        fs6 = project & ".l" & CStr(LayersName("Sewage_Man_Pipe_Name"))
                        fs7 = project & ".l" & CStr(LayersName("Sewage_Slope"))
                        fs8 = project & ".l" & CStr(LayersName("Sewage_Slope_Arrow"))

                        auca = "LAYER" & CStr(LayersName("Sewage_layout"))
                        auma = "LAYER" & CStr(LayersName("Sewage_manholes"))
                        fin = "LAYER" & CStr(LayersName("Sewage_data"))
                        wac4 = "LAYER" & CStr(LayersName("Sewage_man_names"))
                        il4 = "LAYER" & CStr(LayersName("Sewage_man_il"))
                        il6 = "LAYER" & CStr(LayersName("Sewage_Man_Pipe_Name"))
                        il7 = "LAYER" & CStr(LayersName("Sewage_Slope"))
                        il8 = "LAYER" & CStr(LayersName("Sewage_Slope_Arrow"))

                        If hide(ukip) = False Then
                            Dxftable(CStr(LayersName("Sewage_layout")))
                            Dxftable(CStr(LayersName("Sewage_manholes")))
                            Dxftable(CStr(LayersName("Sewage_data")))
                            Dxftable(CStr(LayersName("Sewage_man_names")))
                            Dxftable(CStr(LayersName("Sewage_man_il")))
                            Dxftable(CStr(LayersName("Sewage_Man_Pipe_Name")))
                            Dxftable(CStr(LayersName("Sewage_Slope")))
                            Dxftable(CStr(LayersName("Sewage_Slope_Arrow")))
                            hide(ukip) = True
                        End If

                        ' Sewage and drainage use all eight file numbers, with the man_il file on
                        ' 5 and the slope and slope arrow files on 7 and 8.
                        CloseLayerFile(1, fs3, openLayerFiles, endPending)
                        FileOpen(1, fs3, OpenMode.Append)
                        CloseLayerFile(2, fs2, openLayerFiles, endPending)
                        FileOpen(2, fs2, OpenMode.Append)
                        CloseLayerFile(3, fs1, openLayerFiles, endPending)
                        FileOpen(3, fs1, OpenMode.Append)
                        CloseLayerFile(4, fs4, openLayerFiles, endPending)
                        FileOpen(4, fs4, OpenMode.Append)
                        CloseLayerFile(5, il1, openLayerFiles, endPending)
                        FileOpen(5, il1, OpenMode.Append)
                        CloseLayerFile(6, fs6, openLayerFiles, endPending)
                        FileOpen(6, fs6, OpenMode.Append)
                        CloseLayerFile(7, fs7, openLayerFiles, endPending)
                        FileOpen(7, fs7, OpenMode.Append)
                        CloseLayerFile(8, fs8, openLayerFiles, endPending)
                        FileOpen(8, fs8, OpenMode.Append)

                        pt3 = True : pt4 = True : pt2 = True : pt5 = True : pt7 = True
                        pt1 = True : pt8 = True : il3 = True

                        'Write to Sewage_layout,Sewage_manholes,etc
                        isLayerOn(LayersName("Sewage_layout")) = 1
                        cil(LayersName("Sewage_layout")) = True
                        isLayerOn(LayersName("Sewage_manholes")) = 1
                        cil(LayersName("Sewage_manholes")) = True
                        isLayerOn(LayersName("Sewage_data")) = 1
                        cil(LayersName("Sewage_data")) = True
                        isLayerOn(LayersName("Sewage_man_names")) = 1
                        cil(LayersName("Sewage_man_names")) = True
                        isLayerOn(LayersName("Sewage_man_il")) = 1
                        cil(LayersName("Sewage_man_il")) = True
                        isLayerOn(LayersName("Sewage_Man_Pipe_Name")) = 1
                        cil(LayersName("Sewage_Man_Pipe_Name")) = True
                        isLayerOn(LayersName("Sewage_Slope")) = 1
                        cil(LayersName("Sewage_Slope")) = True
                        isLayerOn(LayersName("Sewage_Slope_Arrow")) = 1
                        cil(LayersName("Sewage_Slope_Arrow")) = True

                    Case 2
                        fs3 = project & ".l" & CStr(LayersName("Drainage_layout"))
                        fs2 = project & ".l" & CStr(LayersName("Drainage_manholes"))
                        fs1 = project & ".l" & CStr(LayersName("Drainage_data"))
                        fs4 = project & ".l" & CStr(LayersName("Drainage_man_names"))
                        il1 = project & ".l" & CStr(LayersName("Drainage_man_il"))
                        fs6 = project & ".l" & CStr(LayersName("Drainage_Man_Pipe_Name"))
                        fs7 = project & ".l" & CStr(LayersName("Drainage_Slope"))
                        fs8 = project & ".l" & CStr(LayersName("Drainage_Slope_Arrow"))

                        auca = "LAYER" & CStr(LayersName("Drainage_layout"))
                        auma = "LAYER" & CStr(LayersName("Drainage_manholes"))
                        fin = "LAYER" & CStr(LayersName("Drainage_data"))
                        wac4 = "LAYER" & CStr(LayersName("Drainage_man_names"))
                        il4 = "LAYER" & CStr(LayersName("Drainage_man_il"))
                        il6 = "LAYER" & CStr(LayersName("Drainage_Man_Pipe_Name"))
                        il7 = "LAYER" & CStr(LayersName("Drainage_Slope"))
                        il8 = "LAYER" & CStr(LayersName("Drainage_Slope_Arrow"))

                        If hide(ukip) = False Then
                            Dxftable(CStr(LayersName("Drainage_layout")))
                            Dxftable(CStr(LayersName("Drainage_manholes")))
                            Dxftable(CStr(LayersName("Drainage_data")))
                            Dxftable(CStr(LayersName("Drainage_man_names")))
                            Dxftable(CStr(LayersName("Drainage_man_il")))
                            Dxftable(CStr(LayersName("Drainage_Man_Pipe_Name")))
                            Dxftable(CStr(LayersName("Drainage_Slope")))
                            Dxftable(CStr(LayersName("Drainage_Slope_Arrow")))

                            hide(ukip) = True
                        End If

                        CloseLayerFile(1, fs3, openLayerFiles, endPending)
                        FileOpen(1, fs3, OpenMode.Append)
                        CloseLayerFile(2, fs2, openLayerFiles, endPending)
                        FileOpen(2, fs2, OpenMode.Append)
                        CloseLayerFile(3, fs1, openLayerFiles, endPending)
                        FileOpen(3, fs1, OpenMode.Append)
                        CloseLayerFile(4, fs4, openLayerFiles, endPending)
                        FileOpen(4, fs4, OpenMode.Append)
                        CloseLayerFile(5, il1, openLayerFiles, endPending)
                        FileOpen(5, il1, OpenMode.Append)
                        CloseLayerFile(6, fs6, openLayerFiles, endPending)
                        FileOpen(6, fs6, OpenMode.Append)
                        CloseLayerFile(7, fs7, openLayerFiles, endPending)
                        FileOpen(7, fs7, OpenMode.Append)
                        CloseLayerFile(8, fs8, openLayerFiles, endPending)
                        FileOpen(8, fs8, OpenMode.Append)

                        pt3 = True : pt4 = True : pt2 = True : pt5 = True : pt7 = True
                        pt1 = True : pt8 = True : il3 = True

                        'Write to Drainage_layout,Drainage_manholes,etc
                        isLayerOn(LayersName("Drainage_layout")) = 1
                        cil(LayersName("Drainage_layout")) = True
                        isLayerOn(LayersName("Drainage_manholes")) = 1
                        cil(LayersName("Drainage_manholes")) = True
                        isLayerOn(LayersName("Drainage_data")) = 1
                        cil(LayersName("Drainage_data")) = True
                        isLayerOn(LayersName("Drainage_man_names")) = 1
                        cil(LayersName("Drainage_man_names")) = True
                        isLayerOn(LayersName("Drainage_man_il")) = 1
                        cil(LayersName("Drainage_man_il")) = True
                        isLayerOn(LayersName("Drainage_Man_Pipe_Name")) = 1
                        cil(LayersName("Drainage_Man_Pipe_Name")) = True
                        isLayerOn(LayersName("Drainage_Slope")) = 1
                        cil(LayersName("Drainage_Slope")) = True
                        isLayerOn(LayersName("Drainage_Slope_Arrow")) = 1
                        cil(LayersName("Drainage_Slope_Arrow")) = True

                    Case 3
                        fs3 = project & ".l" & CStr(LayersName("Water_layout"))
                        fs2 = project & ".l" & CStr(LayersName("Water_manholes"))
                        fs1 = project & ".l" & CStr(LayersName("Water_data"))
                        fs4 = project & ".l" & CStr(LayersName("Water_man_names"))
                        ' Water has no pipe-name or slope layers. Its fifth file, Water_distances,
                        ' goes through number 5 and layer name il4.
                        il1 = project & ".l" & CStr(LayersName("Water_distances"))

                        auca = "LAYER" & CStr(LayersName("Water_layout"))
                        auma = "LAYER" & CStr(LayersName("Water_manholes"))
                        fin = "LAYER" & CStr(LayersName("Water_data"))
                        wac4 = "LAYER" & CStr(LayersName("Water_man_names"))
                        il4 = "LAYER" & CStr(LayersName("Water_distances"))

                        If hide(ukip) = False Then
                            Dxftable(CStr(LayersName("Water_layout")))
                            Dxftable(CStr(LayersName("Water_manholes")))
                            Dxftable(CStr(LayersName("Water_data")))
                            Dxftable(CStr(LayersName("Water_man_names")))
                            Dxftable(CStr(LayersName("Water_distances")))
                            hide(ukip) = True
                        End If

                        CloseLayerFile(1, fs3, openLayerFiles, endPending)
                        FileOpen(1, fs3, OpenMode.Append)
                        CloseLayerFile(2, fs2, openLayerFiles, endPending)
                        FileOpen(2, fs2, OpenMode.Append)
                        CloseLayerFile(3, fs1, openLayerFiles, endPending)
                        FileOpen(3, fs1, OpenMode.Append)
                        CloseLayerFile(4, fs4, openLayerFiles, endPending)
                        FileOpen(4, fs4, OpenMode.Append)
                        CloseLayerFile(5, il1, openLayerFiles, endPending)
                        FileOpen(5, il1, OpenMode.Append)

                        ' Water uses numbers 1 to 5; numbers 6 to 8 keep whatever an earlier
                        ' pipeline left.
                        pt3 = True : pt4 = True : pt2 = True : pt5 = True : il3 = True

                        'Write to Water_layout,Water_manholes,etc
                        isLayerOn(LayersName("Water_layout")) = 1
                        cil(LayersName("Water_layout")) = True
                        isLayerOn(LayersName("Water_manholes")) = 1
                        cil(LayersName("Water_manholes")) = True
                        isLayerOn(LayersName("Water_data")) = 1
                        cil(LayersName("Water_data")) = True
                        isLayerOn(LayersName("Water_man_names")) = 1
                        cil(LayersName("Water_man_names")) = True
                        isLayerOn(LayersName("Water_distances")) = 1
                        cil(LayersName("Water_distances")) = True
                End Select

                ' GetDat1 and Getdat2 fill this pipeline's per-vertex arrays and set ii, the
                ' vertex count checked below. A pipeline with none is skipped at skl.
                pipes.GetDat1(pipes.pipesdb, auna, ua, uli, win1, wc, ga1, ii, ox, dop, ojo)
                pipes.Getdat2(pipes.pipesdb, auna, wi, wk, wn3, wg, wa3, auci, wapo, kopo, kab, imp)

                If ii = 0 Then GoTo skl

                pipes.AnglesOfPipeline(wc, ga1, ii, wa4, out.gunits)

                ' If any vertex has both wc and ga1 equal to 0, ii is forced to 0. The arrays are
                ' still sized, and the pipeline is then skipped at the ii <= 1 test.
                For j = 0 To ii - 1
                    If wc(j) = 0 And ga1(j) = 0 Then ii = 0 : GoTo see2
                Next

see2:
                ' wlev and elev get slots 0 to ii. InvertLevel fills them for sewage and drainage,
                ' and water refills wlev through getdat3.
                ReDim wlev(ii)
                ReDim elev(ii)

                If ukip = 1 Or ukip = 2 Then pipes.InvertLevel(uli, wi, wk, wlev, elev, ii, permil)

                ' A pipeline needs at least two vertices to be drawn.
                If ii <= 1 Then GoTo skl

                ' From here ii is one less than the vertex count (5 vertices give 4), and the
                ' layout routines receive this reduced value. The water branch adds 1 back for
                ' LayWATER.
                ii = ii - 1
                ' wa later decides whether PlayoutBlock runs; it is only set for sewage and
                ' drainage.
                If ukip = 1 Or ukip = 2 Then wa = out.PipeDataDisplay

                If ukip = 1 Or ukip = 2 Then

                    ' The scale index comes from the layout layer of the pipeline's own type.
                    If ukip = 1 Then
                        psl = MODULE11.layersScaleIndex(MODULE11.LayersName("Sewage_layout"))
                    Else
                        psl = MODULE11.layersScaleIndex(MODULE11.LayersName("Drainage_layout"))
                    End If

                    If ukip = 1 Or ukip = 2 Then
                        pipes.GetWallthicksSections(pipes.pipesdb, auna, muh, False)
                    End If

                    ' myarray4 is shared across pipelines, so it is emptied before Playout
                    ' collects this pipeline's manhole angles. Only a non-empty result is written
                    ' back through UpdateManholeAzimut.
                    myarray4.Clear()

                    ' Playout draws the layout, Playout2 the data layer and Playout3 the man_il,
                    ' slope and slope arrow layers. ukip - 1 turns the 1/2 code into 0/1, and the
                    ' same kx variable goes to all three calls.
                    PipelinesLayout.Playout(auca, auma, wac4, il6, ua, win1, wc, ga1, wlev, elev, imp, kab, muh, CShort(psl), kx, ii, ukip - 1, jobe, ox, proffn, plin, myarray4, wa)

                    PipelinesLayout.Playout2(fin, ua, win1, wc, ga1, ii, ukip, kx, wz, jobe, ox, False)
                    PipelinesLayout.Playout3(il4, il7, il8, win1, ua, wc, ga1, wlev, elev, wa3, kab, ii, kx, ukip - 1, wz, jobe, auna, wa)

                    If myarray4.Count > 0 Then
                        Horizontal.UpdateManholeAzimut(pipes.pipesdb, auna, myarray4)
                    End If

                    ' PlayoutBlock draws on the man names layer only when the display parameter is
                    ' non-zero.
                    If wa <> 0 Then
                        Horizontal.PlayoutBlock(wac4, ua, wc, ga1, kab, wlev, elev, wa3, ii, kx, jobe, proffn, ukipnext)
                    End If

                ElseIf ukip = 3 Then
                    ' workpipename is the trimmed name prefix of the pipeline, handed to LayWATER.
                    workpipename = PipelinesDB.PipeNamePrefix(plin).Trim
                    wal5 = 0
                    ' wal5 is reset before getdat3 fills it with the length used by the win1 shift
                    ' below.
                    pipes.getdat3(pipes.pipesdb, auna, upai, wlev, win1, wal, wg, wal5)
                    Dim plin1 As String = t.Fields("pipes_name").Value

                    ' Shifts win1 up one slot from wal5-1 down to 1, so index 0 is duplicated at
                    ' 1. With wal5 = 3, win1(2) takes win1(1) and win1(1) takes win1(0). Walking
                    ' downward copies each value before it is overwritten.
                    For j = wal5 - 1 To 1 Step -1
                        win1(j) = win1(j - 1)
                    Next

                    ' wc and ga1 get the same one-slot shift over indices ii+1 down to 1, that is
                    ' up to the original vertex count, matching the ii + 1 count passed to
                    ' LayWATER.
                    For j = ii + 1 To 1 Step -1
                        wc(j) = wc(j - 1)
                        ga1(j) = ga1(j - 1)
                    Next
                    Dim DistBetween As String
                    Dim stationsInterval As Single
                    Dim firstStationStr As String
                    Dim myStationDisplayParams As GlobalStructures.StationsDisplayParams
                    ' Station display settings are read per pipeline. A zero distance, zero
                    ' interval or empty first station name falls back to the value used by the
                    ' previous water pipeline in this click, and the values used are kept for the
                    ' next one. The first water pipeline has only the variables' default values to
                    ' fall back to.
                    PipelinesDB.GetStationDisplayParams(plin, myStationDisplayParams)

                    firstStationStr = myStationDisplayParams.NameFirstStation
                    DistBetween = myStationDisplayParams.DistBetweenStation
                    stationsInterval = myStationDisplayParams.StationDisplayInterval

                    If DistBetween = 0 Then
                        DistBetween = DistanceBetweenStations
                    End If
                    If stationsInterval = 0 Then stationsInterval = stationInterval
                    If firstStationStr = "" Then
                        firstStationStr = FirstStationStr1
                    End If

                    DistanceBetweenStations = DistBetween
                    stationInterval = stationsInterval
                    FirstStationStr1 = firstStationStr

                    ' LayWATER runs only when at least one segment remains, and receives the
                    ' vertex count ii + 1.
                    If ii > 0 Then Horizontal.LayWATER(auca, auma, fin, wac4, il4, win1, wc, ga1, ua, ii + 1, upai, wal5, wz, MODULE11.layersScaleIndex(MODULE11.LayersName("Water_layout")), firstStationStr, i2, jobe, auna, workpipename, DistBetween, stationsInterval)
                End If
            End If

' skl is also the target for pipelines skipped for lack of vertices.
skl:        t.MoveNext()
        Next
see:

        ' Closing section. Each flagged file number gets "0", "ENDSEC", "0", "EOF" appended and is
        ' closed, so the path it was last assigned is the one finished here.
        If pt3 = True Then
            PrintLine(1, "0")
            PrintLine(1, "ENDSEC")
            PrintLine(1, "0")
            PrintLine(1, "EOF")
            FileClose(1)
        End If
        If pt4 = True Then
            PrintLine(2, "0")
            PrintLine(2, "ENDSEC")
            PrintLine(2, "0")
            PrintLine(2, "EOF")
            FileClose(2)
        End If

        If pt2 = True Then
            PrintLine(3, "0")
            PrintLine(3, "ENDSEC")
            PrintLine(3, "0")
            PrintLine(3, "EOF")
            FileClose(3)
        End If
        If pt5 = True Then
            PrintLine(4, "0")
            PrintLine(4, "ENDSEC")
            PrintLine(4, "0")
            PrintLine(4, "EOF")
            FileClose(4)
        End If

        If pt7 = True Then
            PrintLine(6, "0")
            PrintLine(6, "ENDSEC")
            PrintLine(6, "0")
            PrintLine(6, "EOF")
            FileClose(6)
        End If
        If pt1 = True Then
            PrintLine(7, "0")
            PrintLine(7, "ENDSEC")
            PrintLine(7, "0")
            PrintLine(7, "EOF")
            FileClose(7)
        End If

        If pt8 = True Then
            PrintLine(8, "0")
            PrintLine(8, "ENDSEC")
            PrintLine(8, "0")
            PrintLine(8, "EOF")
            FileClose(8)
        End If

        If il3 = True Then
            PrintLine(5, "0")
            PrintLine(5, "ENDSEC")
            PrintLine(5, "0")
            PrintLine(5, "EOF")
            FileClose(5)
        End If

        ' Layer files of an earlier pipeline type that were not open at the end get the same
        ' closing pairs appended here.
        For Each pendingPath As String In endPending
            ' Paths still held by a file number were closed above with their lines. Only paths
            ' that no number holds any more are reopened on a free number. For example, sewage
            ' then cables leaves the sewage files of numbers 1, 2, 3, 4 and 6 to be finished here,
            ' while those on 5, 7 and 8 were finished above.
            If Not openLayerFiles.ContainsValue(pendingPath) Then
                Dim pendingNum As Integer = FreeFile()
                FileOpen(pendingNum, pendingPath, OpenMode.Append)
                PrintLine(pendingNum, "0")
                PrintLine(pendingNum, "ENDSEC")
                PrintLine(pendingNum, "0")
                PrintLine(pendingNum, "EOF")
                FileClose(pendingNum)
            End If
        Next

        ' Set only when the user answered No to the large design points prompt.
        If designPointsUpdate Then
            MODULE11.cil(MODULE11.LayersName("Designpointsnames")) = True
        End If

        ' Layer data is complete, so the drawing is refreshed and the update flag cleared.
        My.Forms.ew.ProgressBar.Value = 30
        ACADrefresh("")
        isNeedUpdate = 0

        ' ukip still holds the type of the last pipeline read, or 0 when the table was empty. The
        ' Combo1 handler runs again unless that last pipeline was cables.
        If ukip <> 4 Then Combo1_SelectedIndexChanged(Combo1, New System.EventArgs())
        ' The IFC export control is re-initialised from the project only when PanesLeft exists.
        If Not (MODULE11.PanesLeft Is Nothing) Then
            exportToIfc.CtlIfcExport1.Init(project)
        End If
        printstatus("", -1)

        Exit Sub
' Every error is logged first, then its number decides the recovery.
err123:
        logger.LogError("pipes horizontal ok button err = " & Err.Description)

        ' DAO error 3265 (item not found in collection) sets imp(h) to 0 for sewage or 1 for
        ' drainage and resumes at the next statement.
        If Err.Number = 3265 Then
            If ukip = 1 Then
                imp(h) = 0
            ElseIf ukip = 2 Then
                imp(h) = 1
            End If
            Resume Next
        End If

        ' Error 62 (input past end of file) or an EndOfStreamException comes from reading the .erp
        ' header lines. File 1 is closed and the rebuild restarts at for123.
        If Err.Number = 62 Or TypeOf Err.GetException() Is IO.EndOfStreamException Then
            FileClose(1)
            Resume for123
        End If

        ' Error 9 (subscript out of range) resumes at the next statement. Any other error ends the
        ' click with the progress bar cleared and hidden.
        If Err.Number = 9 Then Resume Next
        My.Forms.ew.ProgressBar.Value = 0
        My.Forms.ew.ProgressBar.Visible = False

    End Sub

    ''' <summary>
    ''' Releases a file number before it is reopened. If the number held a different path, that path
    ''' is queued once in pendingFiles; the number is then mapped to newPath and closed. Reusing the
    ''' same path, as two pipelines of one type do, queues nothing, so the file is just closed and
    ''' reopened for append.
    ''' </summary>
    Private Sub CloseLayerFile(ByVal fileNum As Short, ByVal newPath As String, ByVal openFiles As Dictionary(Of Short, String), ByVal pendingFiles As List(Of String))
        Dim oldPath As String = Nothing
        If openFiles.TryGetValue(fileNum, oldPath) AndAlso oldPath <> newPath AndAlso Not pendingFiles.Contains(oldPath) Then pendingFiles.Add(oldPath)
        openFiles(fileNum) = newPath
        FileClose(fileNum)
    End Sub

#End Region
#End Region
End Class

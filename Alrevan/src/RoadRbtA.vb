' Lets the user pick one road, or a prepared list of roads, and turns that road data into
' earthworks report text that the greport form then shows. Loading the form opens the project's
' ".rod" database and fills the road list and the controls from the stored parameters. Exiting or
' closing writes those parameters back. Changing the road reloads its section list and stores it
' as the current road. Three commands build output through shared globals such as Globalvalue,
' SelectRoad, LayersSelected and loader: OK calls RoadReport, the "Reportb" tool writes a
' per-section table to ".rd4", and "summarize" calls TotalReportLayers. In multi-road mode each
' command first empties ".rdall" and then appends every road's output to it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports Microsoft.VisualBasic.FileIO
Friend Class RoadEarthworks_frm
	Inherits System.Windows.Forms.Form
	Dim RECORD As DAO.Recordset
	''' <summary>
	''' The load handler uses this workspace to reopen the project database, after first closing any
	''' workspace it already holds.
	''' </summary>
	Dim ws As DAO.Workspace
	Dim tb As DAO.TableDef
    Dim Rs5 As DAO.Recordset
    Dim Rs6 As DAO.Recordset
	Dim row1 As Short
	Dim r1, r2 As Short

#Region "GUI"
''' <summary>
''' Builds the layer totals for one road or for every road in Roadssel, then shows greport. A road's
''' layer selection is loaded only when the road differs from SelectRoad, the last road handled, so
''' repeating the command on the same road skips that step.
''' </summary>
Private Sub summarizing()
    Dim A As Object
    Dim Roadssels() As String
    Dim items As Short
    Dim nameall As Boolean

    ' The combo text "Selected..." marks multi-road mode, in which the road list comes from
    ' Roadssel rather than from Globalvalue.
    If Roadselect.Text <> "Selected..." Then
        nameall = False
    Else
        nameall = True
        If Roadssel.Items.Count > 0 Then
            ' Roadssels is used 1-based: with 3 entries in Roadssel it is sized 0..3, slots 1..3
            ' hold the names and slot 0 stays empty. If Roadssel is empty, items stays 0 and both
            ' later loops run zero times.
            ReDim Roadssels(Roadssel.Items.Count)
            items = Roadssel.Items.Count
            For A = 0 To items - 1
                Roadssels(A + 1) = Roadindname(VB6.GetItemString(Roadssel, A))
            Next A
        End If
    End If

    'Check if graphical report is open
    On Error GoTo report1

    ' When dosntload("greport") returns False, the report form is closed here so that the ShowForm
    ' call below opens it again with the new content.
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    If Not dosntload("greport") Then
        greport.Close()
    End If

    If Not nameall Then
        ' Globalvalue holds the current road key. An empty key, or the same road as last time,
        ' leaves the cached layer selection in place.
        If (SelectRoad <> Globalvalue) And (Globalvalue <> "") Then
            GetLayersSelected(Globalvalue)
            SelectRoad = Globalvalue
        End If
    Else
        For A = 1 To items
            GetLayersSelected(Roadssels(A))
        Next A
    End If

    ' LayersSelected is a shared flag. When it is False, no totals are built and greport is shown
    ' with whatever it already holds.
    If LayersSelected Then
        If Not nameall Then
            TotalReportLayers(Globalvalue, nameall)
            loader = 11
        Else
            ' Opening channel 71 for Output and closing it straight away truncates ".rdall" to
            ' empty, so the TotalReportLayers calls that follow start from a clean file. Closing
            ' 71 first frees the channel in case it was left open.
            FileClose(71)
            FileOpen(71, project & ".rdall", OpenMode.Output)
            FileClose(71)
            For A = 1 To items
                TotalReportLayers(Roadssels(A), nameall)     'print quantity
            Next A
            ' loader is a shared code read by other code: 11 for one-road totals and 21 for
            ' multi-road output. reportbutton_Click also uses 21, and 13 for one road.
            loader = 21
        End If
        ' LayersSelected is False only while greport is opened and focused, and is then restored.
        ' SummarReport stays True until Exit or form closing resets it.
        LayersSelected = False
        SummarReport = True
        VB6.ShowForm(greport, 0, Me)
        greport.Listnew.Focus()
        LayersSelected = True
    Else
        VB6.ShowForm(greport, 0, Me)
        greport.Listnew.Focus()
    End If
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    Exit Sub
report1:
    ' Any runtime error in this method, for example while closing greport or writing ".rdall",
    ' continues at the statement after the one that failed.
    Resume Next
End Sub
    Private Sub block_CheckStateChanged(ByVal eventSender As System.Object, _
                                        ByVal eventArgs As System.EventArgs) Handles block.CheckStateChanged
        Dim ROadname As String
        Dim tabledepth As Object
        If block.CheckState = System.Windows.Forms.CheckState.Unchecked Then
        End If
    End Sub

    ''' <summary>
    ''' Flips the enabled state of Label2 and MaxWidth rather than reading ExDitch, so the two stay
    ''' in step only because the load handler sets them explicitly from the stored ExcludeDitch
    ''' value. Errors are cleared and ignored.
    ''' </summary>
    Private Sub ExDitch_CheckStateChanged(ByVal eventSender As System.Object, _
                                          ByVal eventArgs As System.EventArgs) Handles ExDitch.CheckStateChanged
        On Error GoTo report
        If Label2.Enabled Then
            Label2.Enabled = False
            MaxWidth.Enabled = False
        Else
            Label2.Enabled = True
            MaxWidth.Enabled = True
        End If
        Exit Sub
report:
        Err.Clear()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, _
                                 ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        ' Read-modify-write: all parameters are read first, so fields this handler does not touch
        ' keep their stored values when writeparameters saves the record.
        Dim params As GeneralParameters.Parameters

        generalParam.readparameters(params)

        params.VolT = VolT.CheckState

        params.STRIP = STRIP.CheckState

        params.Include11 = Include1.CheckState

        params.ExcludeDitch = ExDitch.CheckState

        ' MaxWidth must hold text that CSng can convert; otherwise this line throws and the
        ' parameters are not written.
        params.MaxDitchwidth = CSng(MaxWidth.Text)

        generalParam.writeparameters(params)

        SelectRoad = ""
        SummarReport = False
        LayersSelected = False
        OnlyBasicLayersSelect = False
        ' Me.Close raises FormClosing, which writes the parameters a second time and also saves
        ' the cut and fill values.
        Close_Pane()
        Me.Close()
    End Sub

    Private Sub RoadRbtA_Load(ByVal eventSender As System.Object, _
                              ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' When FLAG1 is False, ROADB is recreated and the database is reopened from scratch;
        ' errors from closing objects that are not open are ignored. When FLAG1 is True, the
        ' ".rod" file is opened only if it exists. okbutton_Click sets FLAG1 back to False.
        Dim cPara As GeneralParameters.Parameters

        If FLAG1 = False Then
            CreateROADB()
            ' Once executed, On Error Resume Next stays in effect for the rest of this procedure,
            ' so in this branch every later failing statement in the load is skipped silently.
            On Error Resume Next
            ws.Close()
            db.Close()
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces.Item(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
            UPDATERoadselect(Roadselect)
            ' An empty road list gets a default road through DefaultRoad. A non-empty list is left
            ' as it is.
            If Roadselect.Items.Count > 0 Then
            Else
                DefaultRoad(db, Me)
            End If
        Else
            If Dir(project & ".rod") <> "" Then
                DbOpen = False
                ws = DAODBEngine_definst.Workspaces.Item(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True
            End If
        End If

        'Configures the toolstrip for "auto size"
        ToolRoadRbt.AutoSize = False
        ToolRoadRbt.ImageScalingSize = imageScalingSize
        ToolRoadRbt.AutoSize = True

        ToolRoadRbt.Renderer = New ToolStripOverride()

        AddToDBClot()

        UPDATERoadselect(Roadselect)

        generalParam.readparameters(cPara)

        SelectRoad = ""
        CurrentRoad = cPara.CurrentRoad1
        currentroadname = cPara.currentroadname

        ' A non-empty Roadssel starts the form in multi-road mode, so the single-road section list
        ' is disabled.
        If Roadssel.Items.Count > 0 Then
            SectionsList.Enabled = False
            Roadselect.Text = "Selected..."
        End If

        If Roadselect.Items.Count <> 0 Then
            ' Restores the road that was current last time. Changing SelectedIndex raises
            ' Roadselect_SelectedIndexChanged, which reloads the sections and saves the parameters
            ' again.
            Roadselect.SelectedIndex = CurrentRoad
        End If

        'Loads Roads Earthworks values
        stcut.Text = cPara.Scut
        stfill.Text = cPara.Sfill
        VolT.CheckState = cPara.VolT
        STRIP.CheckState = cPara.STRIP

        Include1.CheckState = cPara.Include11

        ' Setting CheckState can raise ExDitch_CheckStateChanged, which toggles the enabled state;
        ' the block below then sets the final state explicitly to match the checkbox.
        ExDitch.CheckState = cPara.ExcludeDitch

        If ExDitch.CheckState = System.Windows.Forms.CheckState.Checked Then
            Label2.Enabled = True
            MaxWidth.Enabled = True
        Else
            Label2.Enabled = False
            MaxWidth.Enabled = False
        End If

        ' A stored width of 0 is treated as unset and shown as the default of 3.
        If cPara.MaxDitchwidth <> 0 Then
            MaxWidth.Text = CStr(cPara.MaxDitchwidth)
        Else
            MaxWidth.Text = "3"
        End If

        generalParam.writeparameters(cPara)

        'Set selected item
        If RoadRbt.Roadselect.SelectedIndex <> -1 Then
            RoadRbt.Roadselect.SelectedIndex = CShort(CurrentRoad)
        End If
        ' This second check sets the index whenever the list has items, even when the first check
        ' found no selection.
        If RoadRbt.Roadselect.Items.Count > 0 Then
            RoadRbt.Roadselect.SelectedIndex = CShort(CurrentRoad)
        End If

    End Sub

    Private Sub RoadRbtA_FormClosing(ByVal eventSender As Object, _
                                     ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is copied and written back unchanged, so this handler never stops the form from
        ' closing.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        Dim cPara As GeneralParameters.Parameters
        Dim Err_Renamed As Exception

        'Save cut and fill variables
        generalParam.readparameters(cPara)

        ' Blank cut or fill text keeps the stored value. A conversion failure on any field jumps
        ' to the empty Catch, so writeparameters and the flag resets that follow it are skipped.
        Try
            If Trim(stcut.Text) <> "" Then
                cPara.Scut = Extensions.ToSingle(stcut.Text)
            End If
            If Trim(stfill.Text) <> "" Then
                cPara.Sfill = Extensions.ToSingle(stfill.Text)
            End If

            cPara.VolT = VolT.CheckState

            cPara.STRIP = STRIP.CheckState

            cPara.Include11 = Include1.CheckState

            cPara.ExcludeDitch = ExDitch.CheckState

            cPara.MaxDitchwidth = CSng(MaxWidth.Text)
            generalParam.writeparameters(cPara)
            'END Save cut and fill variables

            SelectRoad = ""
            SummarReport = False
            LayersSelected = False
            eventArgs.Cancel = Cancel
        Catch Err_Renamed
        End Try
    End Sub

    'Main Report Modules
    Public Sub okbutton_Click(ByVal eventSender As System.Object, _
                              ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        ' Single-road mode passes the accumulators to RoadReport, which fills them through ByRef
        ' parameters. Multi-road mode empties ".rdall", zeroes the accumulators before each road
        ' and sums the results. Example: road A with vol 100 and VolE 20 plus road B with vol 50
        ' and VolE 0 gives TotVol 170. MakeTotalRoadsReport then prints the totals, and ".rdall"
        ' is closed off with a "****" line.
        Dim A As Object
        Dim nameall As Boolean
        Dim TotArea, TotLenght, TotCutA, TotFillA, TotVol, lenght, Area, cutA, fillA, vol, VolE As Single
        Dim cPara As GeneralParameters.Parameters

        'Get the language
        generalParam.readparameters(cPara)

        Dim accur, Report As Boolean

        'when all runnings
        If Roadselect.Text <> "Selected..." Then
            nameall = False
            If (SelectRoad <> Globalvalue) And (Globalvalue <> "") Then
                GetLayersSelected(Globalvalue)
                SelectRoad = Globalvalue
            End If

            RoadReport(Globalvalue, nameall, lenght, Area, cutA, fillA, vol, VolE, accur)

        Else
            nameall = True
            If Roadssel.Items.Count > 0 Then
                'Clear the log file
                FileClose(71)
                FileOpen(71, project & ".rdall", OpenMode.Output)
                FileClose(71)
                'end clear
                For A = 0 To Roadssel.Items.Count - 1
                    lenght = 0
                    Area = 0
                    cutA = 0
                    fillA = 0
                    vol = 0
                    VolE = 0

                    Dim RoadName As String
                    ' Roadindname turns the displayed list entry into the road name that
                    ' RoadReport receives.
                    RoadName = Roadindname(VB6.GetItemString(Roadssel, A))
                    RoadReport(RoadName, nameall, lenght, Area, cutA, fillA, vol, VolE, accur)
                    TotArea += Area
                    TotLenght += lenght
                    TotCutA += cutA
                    TotFillA += fillA
                    TotVol = TotVol + vol + VolE
                Next A

                'print totals report
                Report = MakeTotalRoadsReport(TotLenght, TotArea, TotCutA, TotFillA, TotVol, cPara.lang)

                FileClose(71)
                FileOpen(71, project & ".rdall", OpenMode.Append)
                PrintLine(71, "****")
                FileClose(71)
            End If
        End If

        ' greport is skipped only when accur is True and Report is False. In single-road mode
        ' Report is never set, so accur True alone returns without showing the report.
        If accur And Not Report Then
            Exit Sub
        End If

        VB6.ShowForm(greport, 0, RoadRbt)
        greport.ToolReport.Items(1).Visible = True
        greport.Listnew.Focus()
        FLAG1 = False     'flag meaning no strip table yet!!
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Writes the per-section data table for each road to ".rd4". It takes text fragments from a
    ''' language-specific ".PRT" template, areas from SectArea2, and slopes and elevation rows from
    ''' three road tables. In multi-road mode each finished ".rd4" is appended to ".rdall".
    ''' Afterwards the progress bar is run up to 100 and greport is shown.
    ''' </summary>
    Private Sub reportbutton_Click()
        Dim A As Object
        Dim Y1 As Single
        Dim LineRead As Object
        Dim LenP As Object
        Dim RECA9L, mod1, RECA91L, RECA81L, RECA7L As Short
        Dim dist As Single
        Dim A5 As Object
        Dim NAME As String
        Dim i, t As Short
        Dim Y, barId, Rd As Object
        Dim af As String
        Dim Area, cutA, filla, lenght As Double
        Dim ACCUR, item As Boolean
        Dim SectNames() As String
        Dim Stations() As Single
        Dim SL1() As Short
        Dim A8, A9, A7 As DAO.Recordset
        Dim mainname As String
        Dim RECExistL, RECBasinL As Single
        Dim A1(80), A2(80), A3(80), A6(80) As Single
        Dim A4(4) As Single
        Dim Locg As DAO.Recordset
        Dim yy As Single
        Dim swh, drh, drh1, swh1 As Short
        Dim CA2, DA1 As Single
        Dim w, q As Short
        Dim A15(80), A16(80) As Single
        Dim cutAp, fillap As Single
        Dim Casse(80) As Short
        Dim Util2 As RoadSect.Utilit
        Dim RECA8L, AllFile As Short
        Dim pt, p As Double
        Dim cPara As GeneralParameters.Parameters
        Dim StartSt As Single
        Dim nameall As Boolean
        Dim Roadssels() As String
        Dim items As Short
        Dim Offs As Single

        ' Errors go to report1, which clears the error and resumes at the next statement, so one
        ' bad field or conversion skips only that statement.
        On Error GoTo report1
        Util2.Initialize()

        'check if report, liste are opens
        'if roadselect not "select"
        If Roadselect.Text <> "Selected..." Then
            nameall = False
            ' Single-road mode uses the same 1-based array with one entry, so the per-road loop at
            ' barId handles both modes.
            ReDim Roadssels(1)
            Roadssels(1) = Globalvalue
            items = 1
        Else
            nameall = True
            If Roadssel.Items.Count > 0 Then
                ReDim Roadssels(Roadssel.Items.Count)
                items = Roadssel.Items.Count
                For Rd = 0 To items - 1
                    Roadssels(Rd + 1) = Roadindname(VB6.GetItemString(Roadssel, Rd))
                Next Rd
            End If
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Not dosntload("greport") Then
            greport.Close()
        End If
        generalParam.readparameters(cPara)
        w = cPara.Horz11
        q = cPara.Include11

        ' lang 1 reads ROADSEW3.PRT, lang 3 reads spROADSEW4.PRT, and any other language reads
        ' ROADSEW4.PRT, all from AppPath.
        If cPara.lang = 1 Then
            FileClose(9)
            FileOpen(9, AppPath & "\ROADSEW3.PRT", OpenMode.Input)
        ElseIf cPara.lang = 3 Then
            FileClose(9)
            FileOpen(9, AppPath & "\spROADSEW4.PRT", OpenMode.Input)

        Else
            FileClose(9)
            FileOpen(9, AppPath & "\ROADSEW4.PRT", OpenMode.Input)
        End If
        ' The template is read by fixed line position: each line fills the STREE fragment used at
        ' that point in the table, and the lines read into af are discarded. The order of these
        ' reads must match the file's layout.
        STREE1 = LineInput(9)
        STREE2 = LineInput(9)
        af = LineInput(9)
        STREE3 = LineInput(9)
        af = LineInput(9)
        STREE4 = LineInput(9)
        af = LineInput(9)
        STREE5 = LineInput(9)
        af = LineInput(9)
        STREE6 = LineInput(9)
        STREE7 = LineInput(9)
        STREE8 = LineInput(9)
        STREE9 = LineInput(9)
        STREE10 = LineInput(9)
        STREE11 = LineInput(9)
        STREE12 = LineInput(9)
        'add Basins to chambers comments
        If cPara.RptStructure = 2 Then
            STREE6 = LineInput(9)
        ElseIf cPara.RptStructure = 3 Then
            STREE6 = LineInput(9)   'Comment
            STREE6 = LineInput(9)   'Line
        End If
        '---------------------------------------------------
        FileClose(9)

        If Not nameall Then
            If (SelectRoad <> Globalvalue) And (Globalvalue <> "") Then
                GetLayersSelected(Globalvalue)
                SelectRoad = Globalvalue
            End If
        Else
            For Rd = 1 To items
                GetLayersSelected(Roadssels(Rd))
            Next Rd
        End If

        ' ACCUR becomes True when at least one highlighted section is found. item becomes True
        ' when at least one is not highlighted.
        ACCUR = False

        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Need to read section list from DB in case of roadselect = 'selected'
        If Not nameall Then
            'Get the highlighted sections
            If block.CheckState = System.Windows.Forms.CheckState.Checked Then
                'Now find out which ones are highlighted.
                If SectionsList.Items.Count = 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    ProgressBarFinish()
                    Exit Sub
                End If
                ' The arrays are grown to the current index t, so array positions match list
                ' positions and unselected rows below a selected one keep SL1 = 0. Example: with
                ' rows 0 and 2 selected, SL1 ends as {2, 0, 2}, and row 1 is skipped by the SL1 =
                ' 2 test.
                For t = 0 To SectionsList.Items.Count - 1
                    If SectionsList.Items.Item(t).Selected Then
                        ReDim Preserve SectNames(t)
                        ReDim Preserve Stations(t)
                        ReDim Preserve SL1(t)
                        SectNames(t) = RoadRbt.SectionsList.Items.Item(t).SubItems(0).Text
                        Stations(t) = CSng(RoadRbt.SectionsList.Items.Item(t).SubItems(1).Text)
                        SL1(t) = 2
                        ACCUR = True
                    Else
                        item = True
                    End If
                Next t
            Else
                If SectionsList.Items.Count = 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    ProgressBarFinish()
                    Exit Sub
                End If
                ' The arrays are sized to Count, so the extra top slot keeps SL1 = 0 and is
                ' skipped. Every row is also marked selected in the list.
                ReDim Preserve SectNames(SectionsList.Items.Count)
                ReDim Preserve Stations(SectionsList.Items.Count)
                ReDim Preserve SL1(SectionsList.Items.Count)
                For t = 0 To SectionsList.Items.Count - 1
                    SectionsList.Items.Item(t).Selected = True
                    SectNames(t) = RoadRbt.SectionsList.Items.Item(t).SubItems(0).Text
                    Stations(t) = CSng(RoadRbt.SectionsList.Items.Item(t).SubItems(1).Text)
                    SL1(t) = 2
                Next t
            End If
            'above prepare the section list in every case
        End If

        ' Progress step per section, from the list's row count: 4 rows give 25 percent each.
        pt = CDbl(100) / SectionsList.Items.Count

        ' Rows exist but none is highlighted, so there is nothing to report.
        If (item And Not ACCUR) Then
            Exit Sub
        End If

        If (nameall) Then
            FileClose(71)
            FileOpen(71, project & ".rdall", OpenMode.Output)
            FileClose(71)
        End If

        For barId = 1 To items
            ' Output mode truncates ".rd4", so it holds only the road currently being processed.
            FileClose(7)
            FileOpen(7, project & ".rd4", OpenMode.Output)

            If (nameall) Then
                'Get road sections from database
                Locg = db.OpenRecordset("select * from " + Roadssels(barId) + "names order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Locg.RecordCount > 0 Then
                    ReDim SectNames(Locg.RecordCount)
                    ReDim Stations(Locg.RecordCount)
                    ReDim SL1(Locg.RecordCount)
                    Locg.MoveFirst()
                    For Y = 1 To Locg.RecordCount
                        SL1(Y) = 2
                        SectNames(Y) = CStr(Locg.Fields("Name").Value)
                        Stations(Y) = CSng(Locg.Fields("st").Value)
                        Locg.MoveNext()
                    Next Y
                End If

            End If
            If cPara.lang = 1 Then
                PrintLine(7, TAB(26), "טבלת ריכוז נתוני חתכים")
                PrintLine(7, TAB(3), Roadindid(Roadssels(barId)))
            Else
                PrintLine(7, TAB(26), convertstring("Section's data table", cPara.lang))
                PrintLine(7, TAB(3), Roadindid(Roadssels(barId)))
            End If

            ' Single quotes in the road name are doubled so the name stays a valid SQL string
            ' literal.
            Locg = db.OpenRecordset("select distinct *  from roadslist where road='" + Replace(Roadssels(barId), "'", "''") + "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If IsDBNull(Locg.Fields("FirstSt").Value) = False Then
                StartSt = CSng(Locg.Fields("FirstSt").Value)
            End If

            ' Fields 3 and 4 default to 20 and -20 when null. When both are stored as 0, the row
            ' is rewritten with 20 and -20.
            If IsDBNull(Locg.Fields(3).Value) = False Then
                RECBasinL = CSng(Locg.Fields(3).Value)
            Else
                RECBasinL = 20
            End If

            If IsDBNull(Locg.Fields(4).Value) = False Then
                RECExistL = CSng(Locg.Fields(4).Value)
            Else
                RECExistL = -20
            End If

            If (RECBasinL = 0) And (RECExistL = 0) Then
                RECBasinL = -20
                RECBasinL = 20
                Locg.Edit()
                Locg.Fields(3).Value = 20
                Locg.Fields(4).Value = -20
                Locg.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            End If

            Locg.Close()
            Locg = Nothing

            ' Visits every array position; only those marked 2 produce a table.
            For i = 0 To UBound(SL1)
                If SL1(i) = 2 Then
                    NAME = Space(89)
                    A5 = Stations(i)
                    yy = Stations(i)
                    'Show progressive percent done in Progress Bar
                    p = p + pt
                    ew.ProgressBar.Value = CInt(p)
                    ' DoEventsSafetly is called once every 20 processed sections.
                    dist = dist + 1
                    If dist = 20 Then
                        DoEventsSafetly()
                        dist = 0
                    End If
                    ' GetSectallData fills the section arrays for this station. A15 and A16 are
                    ' used later by OnSect to find the ground level at a given offset.
                    GetSectallData(Roadssels(barId), yy, A1, A2, A3, A6, Casse, A4, db, A15, A16, 0)

                    GetUtil(Roadssels(barId), yy, Util2)

                    fillap = cPara.Sfill
                    cutAp = cPara.Scut
                    q = 0
                    ' q is forced to 0 here, overriding the Include11 value read earlier.
                    ' SectArea2 returns cutA, filla, Area and lenght, which rows 1 and 7 of the
                    ' table print.
                    SectArea2(q, cutAp, fillap, 2, A1, A2, A3, A6, Casse, Util2, cutA, filla, Area, lenght, 0, False)
                    'print data table
                    mainname = Roadssels(barId) + "names"
                    ' The station is matched as text against the trimmed ST column, so CStr of the
                    ' Single must produce the same text as the stored value.
                    A9 = db.OpenRecordset("SELECT distinct * from  " & mainname & "  WHERE trim(ST)='" & Trim(CStr(A5)) & "' ")

                    ' RptStructure 2 reads the slope fields at indexes 7–10 and takes elevation
                    ' rows from the BASIN1 table. Any other value uses indexes 3–6 and the EXIST1
                    ' table.
                    If cPara.RptStructure = 2 Then
                        mainname = Roadssels(barId) + "BASIN1"
                        drh = 7
                        drh1 = 8
                        swh = 9
                        swh1 = 10
                    Else
                        drh = 3
                        drh1 = 4
                        swh = 5
                        swh1 = 6
                        mainname = Roadssels(barId) + "EXIST1"
                    End If

                    A8 = db.OpenRecordset("SELECT distinctrow * from  " & mainname & "  WHERe trim(ST)='" & Trim(CStr(A5)) & "' ORDER BY INDEXPUT ")
                    ' Structures 2 and 3 take the second column group from the structure1 table;
                    ' any other value takes it from BASIN1.
                    If cPara.RptStructure = 2 Or cPara.RptStructure = 3 Then
                        mainname = Roadssels(barId) + "structure1"
                    Else
                        mainname = Roadssels(barId) + "BASIN1"
                    End If

                    A7 = db.OpenRecordset("SELECT distinctrow * from  " & mainname & "  WHERe trim(ST)='" & Trim(CStr(A5)) & "' ORDER BY INDEXPUT ")

                    If cPara.lang = 1 Then
                        PrintLine(7, "+--------------------------------+")
                        NAME = "|                                |"
                        Mid(NAME, 2, 8) = "מס' חתך:"
                        Mid(NAME, 10, 5) = SectNames(i)
                        Mid(NAME, 16, 8) = "מרחק רץ :"
                        Mid(NAME, 25, 7) = CStr(Stations(i))
                        PrintLine(7, NAME)

                    Else
                        ' The Mid statement never lengthens NAME: it writes at most 32 characters
                        ' from position 2, so longer text is cut off and the right border stays.
                        ' The printed station adds the road's StartSt.
                        PrintLine(7, "+--------------------------------+")
                        NAME = "|                                |"
                        Mid(NAME, 2, 32) = ("Section No':" & SectNames(i) & "  St :" & CStr(Stations(i) + StartSt))
                        PrintLine(7, NAME)
                    End If

                    'print basins data

                    NAME = STREE7
                    PrintLine(7, NAME)
                    NAME = STREE6
                    PrintLine(7, NAME)
                    NAME = STREE7
                    Mid(NAME, 1, 23) = STREE3
                    Mid(NAME, 1, 23) = STREE10
                    PrintLine(7, NAME)
                    NAME = Space(89)
                    Mid(NAME, 1, 23) = STREE11
                    Mid(NAME, 23, 23) = STREE4
                    Mid(NAME, 45, 23) = STREE2
                    Mid(NAME, 67, 23) = STREE2
                    PrintLine(7, NAME)
                    NAME = STREE7
                    PrintLine(7, NAME)

                    ' The table has as many rows as the larger of A8 and A7, with at least 7
                    ' because rows 1–7 carry fixed content. Example: 3 A8 rows and 9 A7 rows give
                    ' 9 rows.
                    If A8.RecordCount > A7.RecordCount Then
                        RECA7L = CShort(A8.RecordCount)
                    Else
                        RECA7L = CShort(A7.RecordCount)
                    End If

                    If RECA7L < 7 Then
                        RECA7L = 7
                    End If
                    RECA81L = 0
                    RECA91L = 0
                    mod1 = 0
                    For RECA9L = 1 To RECA7L
                        NAME = Space(89)
                        Mid(NAME, 1, 23) = STREE3
                        Mid(NAME, 23, 23) = STREE3
                        Mid(NAME, 45, 23) = STREE3
                        Mid(NAME, 67, 23) = STREE3
                        ' Row 1 prints the fill and cut areas and the drh/drh1 slopes. Row 7
                        ' prints length, area and the swh/swh1 slopes. Rows 2–6 draw template
                        ' fragments.
                        Select Case RECA9L
                            Case 1
                                Mid(NAME, 2, 9) = makestring(filla, False)
                                Mid(NAME, 13, 9) = makestring(cutA, False)
                                ' A stored slope ending in "00" or without a decimal point, such
                                ' as 2.00 or 2, is printed as "1:" followed by its CShort whole
                                ' number. Any other value is printed from its formatted text.
                                If Strings.Right(CStr(A9.Fields(drh).Value), 2) = "00" Or InStr(CStr(A9.Fields(drh).Value), ".") = 0 Then
                                    Mid(NAME, 35, 9) = "1:" & CStr(CShort(makestring(A9.Fields(drh).Value, False)))
                                Else
                                    If A9.Fields(drh).Value <> "" Then
                                        Mid(NAME, 35, 9) = "1:" & makestring(A9.Fields(drh).Value, False)
                                    Else
                                        Mid(NAME, 35, 9) = "1:" & makestring(0, False)
                                    End If
                                End If
                                If Strings.Right(CStr(A9.Fields(drh1).Value), 2) = "00" Or InStr(CStr(A9.Fields(drh1).Value), ".") = 0 Then
                                    If A9.Fields(drh1).Value <> "" Then
                                        Mid(NAME, 24, 9) = "1:" & CStr(CShort(makestring(A9.Fields(drh1).Value, False)))
                                    Else
                                        Mid(NAME, 24, 9) = "1:" & makestring(0, False)
                                    End If
                                Else
                                    If A9.Fields(drh1).Value <> "" Then
                                        Mid(NAME, 24, 9) = "1:" & MinusLeft(makestring(A9.Fields(drh1).Value, False))
                                    Else
                                        Mid(NAME, 24, 9) = "1:" & makestring(0, False)
                                    End If
                                End If
                            Case 2
                                Mid(NAME, 23, 23) = STREE1
                                Mid(NAME, 1, 23) = STREE1
                            Case 3
                                Mid(NAME, 23, 23) = STREE5
                                Mid(NAME, 1, 23) = STREE9

                            Case 4
                                Mid(NAME, 23, 23) = STREE1
                                Mid(NAME, 1, 23) = STREE10
                            Case 5
                                Mid(NAME, 1, 23) = STREE12
                                Mid(NAME, 23, 23) = STREE4

                            Case 6
                                Mid(NAME, 1, 23) = STREE1
                                Mid(NAME, 23, 23) = STREE1
                            Case 7
                                Mid(NAME, 2, 9) = makestring(lenght, False)
                                Mid(NAME, 13, 9) = makestring(Area, False)
                                If Strings.Right(CStr(A9.Fields(swh).Value), 2) = "00" Or InStr(CStr(A9.Fields(swh).Value), ".") = 0 Then
                                    Mid(NAME, 35, 9) = "1:" & CStr(CShort(makestring(A9.Fields(swh).Value, False)))
                                Else
                                    If A9.Fields(swh).Value <> "" Then
                                        Mid(NAME, 35, 9) = "1:" & MinusLeft(makestring(A9.Fields(swh).Value, False))
                                    Else
                                        Mid(NAME, 35, 9) = "1:" & makestring(0, False)
                                    End If
                                End If

                                If Strings.Right(CStr(A9.Fields(swh1).Value), 2) = "00" Or InStr(CStr(A9.Fields(swh1).Value), ".") = 0 Then
                                    Mid(NAME, 24, 9) = "1:" & CStr(CShort(makestring(A9.Fields(swh1).Value, False)))
                                Else
                                    If A9.Fields(swh1).Value <> "" Then
                                        Mid(NAME, 24, 9) = "1:" & MinusLeft(A9.Fields(swh1).Value)
                                    Else
                                        Mid(NAME, 24, 9) = "1:" & makestring(0, False)
                                    End If
                                End If

                        End Select

                        ' A7 rows are consumed one per printed line. For Cover 7 or 8 with a
                        ' nonzero elevation, DA1 = Elevation − ground level at the offset. Cover 7
                        ' with DA1 > 0, or cover 8 with DA1 < 0, is not printed, though the
                        ' recordset still advances. Example: cover 7, elevation 10, ground 9.5
                        ' gives DA1 = 0.5, so the row is omitted.
                        If RECA81L < A7.RecordCount Then

                            'if cables then allot search area
                            With A7
                                If Not IsDBNull(.Fields("Cover").Value) Then
                                    If .Fields("Cover").Value = 7 Or .Fields("Cover").Value = 8 Then
                                        If CSng(.Fields("Elevation").Value) <> 0 Then
                                            Offs = CSng(.Fields("offset").Value)
                                            OnSect(A15, A16, Offs, CA2, 0)
                                            DA1 = CSng(.Fields("Elevation").Value) - CA2
                                            If (DA1 > 0 And .Fields("Cover").Value = 7) Or (DA1 < 0 And .Fields("Cover").Value = 8) Then
                                            Else
                                                RECA81L = RECA81L + 1
                                                ' A parameter ACCUR of 0 formats elevations with
                                                ' makestring; any other value uses makeNum on the
                                                ' Double value.
                                                If cPara.ACCUR = 0 Then
                                                    Mid(NAME, 46, 11) = MinusLeft2(makestring(A7.Fields("Elevation").Value, False))
                                                Else
                                                    Mid(NAME, 46, 11) = MinusLeft2(makeNum(CDbl(A7.Fields("Elevation").Value)))
                                                End If
                                                Mid(NAME, 57, 11) = MinusLeft(makestring(A7.Fields("offset").Value, False))
                                            End If
                                        End If
                                    Else
                                        RECA81L = RECA81L + 1
                                        If cPara.ACCUR = 0 Then
                                            Mid(NAME, 46, 11) = MinusLeft2(makestring(A7.Fields("Elevation").Value, False))
                                        Else
                                            Mid(NAME, 46, 11) = MinusLeft2(makeNum(CDbl(A7.Fields("Elevation").Value)))
                                        End If
                                        Mid(NAME, 57, 11) = MinusLeft(A7.Fields("offset").Value)
                                    End If
                                Else
                                    RECA81L = RECA81L + 1
                                    If cPara.ACCUR = 0 Then
                                        Mid(NAME, 46, 11) = MinusLeft2(makestring(A7.Fields("Elevation").Value, False))
                                    Else
                                        Mid(NAME, 46, 11) = MinusLeft2(makeNum(CDbl(A7.Fields("Elevation").Value)))
                                    End If
                                    Mid(NAME, 57, 11) = MinusLeft(A7.Fields("offset").Value)
                                End If

                            End With
                            A7.MoveNext()
                        End If

                        ' Each line also takes the next A8 row, if one is left, for the last two
                        ' columns.
                        If RECA91L < A8.RecordCount Then
                            RECA91L = RECA91L + 1

                            If cPara.ACCUR = 0 Then
                                Mid(NAME, 68, 10) = MinusLeft2(makestring(A8.Fields("Elevation").Value, False))
                            Else
                                Mid(NAME, 68, 10) = MinusLeft2(makeNum(CDbl(A8.Fields("Elevation").Value)))
                            End If

                            Mid(NAME, 79, 8) = MinusLeft(A8.Fields("offset").Value)

                            A8.MoveNext()
                        End If
                        PrintLine(7, NAME)
                    Next RECA9L

                    NAME = STREE7
                    PrintLine(7, NAME)
                    NAME = ""
                    PrintLine(7, "")
                    'Process any layers read
                    'Note that i is the number of the section read.
                    If LayersSelected = True Then
                        ReportLayerSection(Roadssels(barId), Stations(i), SectNames(i), SL1(i), i)
                        RECA8L = FreeFile()
                        FileOpen(RECA8L, AppPath & "\LayerTableS", OpenMode.Input)
                        PrintLine(7)   'print blank line.
                        Do Until EOF(RECA8L)
                            NAME = LineInput(RECA8L)
                            PrintLine(7, NAME)
                        Loop

                        FileClose(RECA8L)
                        'Close layer2 temp file
                    End If
                End If
            Next i
            'print closing table on printing file
            PrintLine(7, "***")
            ' The "***" line written just before this closes the road's table in ".rd4".
            FileClose(7)

            ' Copies the finished ".rd4" of this road onto the end of ".rdall", so ".rdall"
            ' collects every road in list order.
            If (nameall) Then
                AllFile = FreeFile()
                FileClose(71)
                FileOpen(71, project & ".rdall", OpenMode.Append)
                FileClose(AllFile)
                FileOpen(AllFile, project & ".rd4", OpenMode.Input)
                PrintLine(71, LenP)
                PrintLine(71, LenP)
                'end of all sections
                Do Until EOF(AllFile)
                    LineRead = LineInput(AllFile)
                    PrintLine(71, LineRead)
                Loop

                FileClose(AllFile)
                FileClose(71)
            End If
        Next barId

        If nameall Then
            loader = 21
        Else
            loader = 13
        End If

        ' Fills the bar to 100 one step at a time with 10 ms pauses: from 60 that is 40 steps,
        ' about 0.4 seconds.
        If ew.ProgressBar.Value <> 100 Then
            Y1 = 100 - ew.ProgressBar.Value
            For Y = 1 To Y1
                ew.ProgressBar.Value = ew.ProgressBar.Value + 1
                Sleep(10)
            Next Y
        End If

        ProgressBarFinish()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        VB6.ShowForm(greport, 0, Me)
        greport.Listnew.Focus()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        Exit Sub
' Every error is cleared and execution continues after the failing statement, so the report is
' still shown.
report1:
        A = 0
        Err.Clear()
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads the chosen road's visible sections into SectionsList and stores the road as current.
    ''' Any error jumps to report1, which ends the handler silently and skips the steps after the
    ''' failure, including saving the parameters.
    ''' </summary>
    Private Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, _
                                                ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged

        Dim A As Object
        Dim params As GeneralParameters.Parameters
        Dim A1 As Short
        Dim skl1 As String
        Dim fil1 As String
        Dim mainname As String
        Dim Locq2 As Object
        Dim rs As Object
        Dim Locq1 As Object
        Dim Locrs As Object

        On Error GoTo report1

        ' GlobalGas is 1 only when the road name starts with "GAS" in any letter case and GasVer
        ' is set.
        If UCase(VB.Left(Trim(RoadNames((RoadRbt.Roadselect.Text))), 3)) = "GAS" And GasVer Then
            GlobalGas = 1
        Else
            GlobalGas = 0
        End If

        If Roadselect.Text <> "Selected..." Then
            SectionsList.Enabled = True

            Locq1 = db.CreateQueryDef("", "select distinct * from roadslist WHERE roadname='" & Replace(Trim(RoadNames((RoadRbt.Roadselect.Text))), "'", "''") & "'")
            Locrs = Locq1.OpenRecordset
            Locq1.Close()
            Locq1 = Nothing

            A1 = EleDH
            ' AndAlso keeps the -1 comparison from running on a null field. Null or -1 both give
            ' EleDH 0.
            If Not IsDBNull(Locrs.Fields(2).value) AndAlso Locrs.Fields(2).value <> -1 Then
                EleDH = CShort(Locrs.Fields(2).value)
            Else
                EleDH = CShort(0)
            End If

            If A1 <> EleDH Then
            End If

            ' If no roadslist row matches, Globalvalue keeps the previous road's key and the
            ' sections below are read for that road.
            If Locrs.RecordCount > 0 Then
                Globalvalue = CStr(Locrs.Fields(0).value)
            End If

            Locrs.Close()
            Locrs = Nothing

            mainname = Trim(Globalvalue) & "names"

            ' Rows whose HIDE1 is "*" are left out. The order follows indexput.
            Locq2 = db.CreateQueryDef("", "select distinct *  from " & mainname & " WHERE HIDE1<>'*' ORDER BY INDEXPUT")
            rs = Locq2.OpenRecordset()
            Locq2.Close()
            Locq2 = Nothing

            SectionsList.Items.Clear()
            If rs.RecordCount > 0 Then
                For A = 0 To rs.RecordCount - 1
                    ' Rows with a null name are skipped, but MoveNext still advances. The item
                    ' text is field 1 and the first subitem is field 0, so reportbutton_Click
                    ' reads SubItems(0) as the name and SubItems(1) as the station.
                    If IsDBNull(rs.Fields(1).Value) = False Then
                        skl1 = CStr(rs.Fields(1).value)
                        Dim Item_Renamed As New ListViewItem(skl1)
                        fil1 = CStr(rs.Fields(0).Value)
                        With Item_Renamed
                            .SubItems.Add(fil1)
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        SectionsList.Items.Add(Item_Renamed)
                    End If
                    rs.MoveNext()
                Next A
            End If

            rs.Close()
            rs = Nothing

            ' Saved so that the next form load restores this road.
            CurrentRoad = CShort(Roadselect.SelectedIndex)
            currentroadname = VB6.GetItemString(Roadselect, CurrentRoad)
            generalParam.readparameters(params)
            params.CurrentRoad1 = CurrentRoad
            params.currentroadname = currentroadname
            generalParam.writeparameters(params)
        Else
            SectionsList.Enabled = False
        End If

        Exit Sub

report1:
    End Sub

    Private Sub Roadselect_Validating(ByVal eventSender As System.Object, _
                                      ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Roadselect.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Updates the current road in memory only. Unlike SelectedIndexChanged, nothing is written
        ' to the parameters.
        If Roadselect.Text <> "Selected..." Then
            CurrentRoad = CShort(Roadselect.SelectedIndex)
            currentroadname = VB6.GetItemString(Roadselect, CurrentRoad)
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub Selectbut_Click(ByVal eventSender As System.Object, _
                                ByVal eventArgs As System.EventArgs) Handles Selectbut.Click
        'use global PanesRight1 - roads select

        Dim params As GeneralParameters.Parameters
        On Error GoTo error1
        generalParam.readparameters(params)
        ' The road-selection docking pane is created once and kept in the global
        ' PanesRightSelectRoads; later clicks only bring it forward.
        If PanesRightSelectRoads Is Nothing Then
            GlobalPanesHandleFilt = RoadRepTag.Handle.ToInt32
            'creates tags docking panel
            RoadRepTag.Show()
            PanesRightSelectRoads = ew.DockingPaneManager.CreatePane(2, 179, 170, XtremeDockingPane.DockingDirection.DockLeftOf, Nothing)
            PanesRightSelectRoads.Title = convertstring("Select roads", params.lang)
            PanesRightSelectRoads.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            PanesRightSelectRoads.AttachTo(PanesRight)
        Else
            PanesRightSelectRoads.Select()
        End If

' The normal path also runs through this label, where clearing an error that is not set has no
' effect.
error1:
        Err.Clear()
    End Sub
    Private Sub STRIP_CheckStateChanged(ByVal eventSender As System.Object, _
                                        ByVal eventArgs As System.EventArgs) Handles STRIP.CheckStateChanged
        ' Frame3 is shown only while STRIP is checked. The load handler's setting of
        ' STRIP.CheckState triggers this too.
        If STRIP.CheckState = System.Windows.Forms.CheckState.Checked Then
            Frame3.Visible = True
        Else
            Frame3.Visible = False
        End If
    End Sub

    Private Sub ToolRoadRbt_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolRoadRbt.ItemClicked
        ' Dispatches on the clicked item's Name. "Statusb" sets the shared Menu_Options_Selected
        ' to 705 before opening the Options dialog modally.
        Select Case e.ClickedItem.Name
            Case "Reportb"
                reportbutton_Click()
            Case "Statusb"
                Menu_Options_Selected = 705
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "summarize"
                summarizing()
        End Select

    End Sub

#End Region
    Private Sub MaxWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxWidth.TextChanged

    End Sub
End Class

Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Alrevan
Imports XtremeCommandBars

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("Alrevan.Tests.ByName", "Alrevan.Tests")>
<Assembly: TestCaseOrderer("Alrevan.Tests.ByName", "Alrevan.Tests")>

''' <summary>
''' Begins behind the licence check. Start prepares what Main1 prepares before the check (a data
''' folder AppPath holding the prototype files, the logger, the number culture, the NONAME
''' project, the splash), creates the main window without its Load event, does what ew_Load and
''' Main2 do after a passed check (the window's panes, the project's parameters and layers, the CAD
''' stand-in and its drawing), and runs commands through the window's own dispatcher by their menu
''' ids. Everything runs on one thread with a message loop, as the program's own thread.
''' </summary>
Module Session
    Private window As ew
    ''' <summary>The folder of the tests and of the program they reference.</summary>
    Public ReadOnly Bin As String = Path.GetDirectoryName(GetType(Session).Assembly.Location)
    Private ui As Control
    Private broken As Exception
    Private ReadOnly answers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly seen As New List(Of Form)
    ''' <summary>Captions of the modal dialogs (message boxes included) that no test answered.</summary>
    Public ReadOnly Unanswered As New List(Of String)

    ''' <summary>
    ''' Runs work on the program's thread (starting the program first) and rethrows its failure.
    ''' A start that failed, or a test that kept the thread longer than two minutes, fails every
    ''' later test at once.
    ''' </summary>
    Sub Run(ByVal work As Action)
        If ui Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    ui = New Control()
                                    ui.CreateControl()
                                    Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                    AddHandler timer.Tick, AddressOf AnswerDialogs
                                    timer.Start()
                                    ready.Set()
                                    Application.Run()
                                End Sub)
            t.IsBackground = True
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            ready.WaitOne()
            ' The windows go while the display is there: Mono's finalizers fail without it.
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not TypeOf broken Is TimeoutException Then ui.Invoke(New MethodInvoker(AddressOf CloseAll))
            Try
                Run(AddressOf Start)
            Catch ex As Exception
                broken = New InvalidOperationException("The session did not start: " & ex.Message, ex)
            End Try
        End If
        If broken IsNot Nothing Then Throw broken
        Dim failure As Exception = Nothing
        Dim done As IAsyncResult = ui.BeginInvoke(New MethodInvoker(Sub()
                                                                        Try
                                                                            ' A report window an earlier test left open would keep its report (it reads it on Load).
                                                                            For Each f As Form In Application.OpenForms.OfType(Of greport)().ToArray()
                                                                                f.Close()
                                                                            Next
                                                                            ' What earlier tests left is finalized while this thread waits: libgdiplus frees fonts
                                                                            ' unsafely from the finalizer thread while this thread draws.
                                                                            GC.Collect()
                                                                            GC.WaitForPendingFinalizers()
                                                                            work()
                                                                        Catch ex As Exception
                                                                            failure = ex
                                                                        End Try
                                                                    End Sub))
        If Not done.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(2)) Then
            broken = New TimeoutException("The program's thread did not come back (dialogs: " & String.Join(" / ", Unanswered) & ")")
            Throw broken
        End If
        answers.Clear()
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub Start()
        ' As Main1 before the licence check.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "AlrevanTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Log"))
        For Each f As String In Directory.GetFiles(Session.Bin)
            Dim n As String = Path.GetFileName(f)
            If n.StartsWith("prototype.") OrElse n = "NONAME.tran" OrElse n.EndsWith(".prt", StringComparison.OrdinalIgnoreCase) Then File.Copy(f, Path.Combine(dir, n))
        Next
        ' The drawing program the setup wizard chose (the shipped settings name none).
        Dim settings As String = Path.Combine(dir, "prototype.pr1")
        File.WriteAllText(settings, File.ReadAllText(settings).Replace("<acad14>0</acad14>", "<acad14>2022</acad14>"))
        ROADS.FLAG_MainResize = True
        LoggerDefs.g_AppLogger = New CLogger()
        LoggerDefs.g_AppLogger.InitFromFile("")
        ' The program's log4net settings (its .exe.config), its file in the data folder's Log.
        log4net.Config.XmlConfigurator.Configure(New FileInfo(Path.Combine(Bin, "Alrevan.exe.config")))
        Dim fileAppender As log4net.Appender.FileAppender = DirectCast(log4net.LogManager.GetRepository().GetAppenders()(0), log4net.Appender.FileAppender)
        fileAppender.File = Path.Combine(dir, "Log", "ErrorLog.log")
        fileAppender.ActivateOptions()
        GlobalFunctions.Init()
        g_bStartingApplication = True
        g_DefaultStartupProject = "NONAME"
        AppPath = dir
        project = AppPath & "\" & g_DefaultStartupProject
        trueproject = project
        swidth = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 9600.0#
        sheight = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) / 7200.0#
        sTwipsX = Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelX()
        sTwipsY = Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY()
        TransArray()
        a14 = True
        CADFound = False
        AcadLoadFlag = True
        If Application.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
            DecimalComma = True
            Application.CurrentCulture = New CultureInfo("EN-US")
        End If
        AppVerName = "AlreVan " & GetType(ew).Assembly.GetName().Version.Major & "." & GetType(ew).Assembly.GetName().Version.Minor
        AppVerEnum = eAutocadNetVer.AutoCAD2009
        startdlg = New start()
        startdlg.Show()
        ' No licence check runs: the edition flags keep their defaults.

        ' The main window as My.Application makes it, without its Load event, then what ew_Load
        ' does after Main1.
        window = Global.Alrevan.My.MyProject.Forms.ew
        RemoveHandler window.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), window, GetType(ew).GetMethod("ew_Load", BindingFlags.Instance Or BindingFlags.NonPublic)), EventHandler)
        AcadCommands.AcadCommnadsMode.InitAcadBackgroundWorker()
        ' The pointer stays off the windows: under a still pointer Mono's ListView repeats MouseMove.
        Cursor.Position = New Drawing.Point(0, 0)
        window.StartPosition = FormStartPosition.Manual
        window.Location = New Drawing.Point(1, 1)
        window.Show()
        window.checknonamefiles()
        FileCopy(AppPath & "\prototype.prj", project & ".prj")
        ControlFile = window.CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&File")
        For i As Integer = 0 To 3
            ControlRecent(i) = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, i + 1, "")
            ControlRecent(i).Visible = False
        Next
        StandardBar()
        surfaceFrm = New TopographySurface_frm()
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
        GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32()
        surfaceFrm.Show()
        surfaceFrm.Hide()
        PanesBottom = window.DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf, Nothing)
        PanesBottom.Title = "Topography coordinates"
        window.Text = AppVerName & "\Standard- " & project ' no edition flag is set without a licence
        FileOpen(1, project & ".par", OpenMode.Input)
        Input(1, di) : Input(1, dj) : Input(1, Nx) : Input(1, ny) : Input(1, lx) : Input(1, ly) : Input(1, lh)
        FileClose(1)
        Dim gp As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(gp)
        FillSystemScale()
        angleunits = gp.gunits
        globalauto = gp.Autoc
        If Not globalauto Then globalcounter = gp.fromc
        LayersSettings.GetGlobalLayers(project, globalLayersList, pipelinesLayersList, layersNamesGlobal, AlreVanLayersNames, layersScaleIndex, isLayerOn, LayersName, GlobalParams.PrototypeLayersNum, LayersNum, True)
        window.fillfileslist()
        initborders()
        zoomsf = 1
        zoomse = 1
        DegreesDistomat = gp.gunits
        ' As Main2 without a project on the command line.
        project = AppPath & "\prototype"
        language = gp.lang
        CrossFontName = gp.FontNameCross
        GlobalParams.acadLaunchVersion = gp.acad14
        AcadFunctions.acadload(GlobalParams.acadLaunchVersion)
        AcadFunctions.loaddrawings()
        startdlg.Close()
        RestoreRecent()
        g_bStartingApplication = False
        ' Main2 names the session's project "noname"; its files are NONAME.* (ew_Load, Main1), which
        ' only a case-blind file system finds under that name.
        project = AppPath & "\" & g_DefaultStartupProject
    End Sub

    ''' <summary>Runs a menu or toolbar command through the window's dispatcher, as its click does.</summary>
    Sub Execute(ByVal id As Integer)
        Dim e As New AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent(New CommandBarButton With {.Id = id})
        GetType(ew).GetMethod("CommandBarsMain_Execute", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(window, New Object() {window.CommandBarsMain, e})
        Settle()
    End Sub

    ''' <summary>
    ''' Answers the next modal dialog (a form's ShowDialog, a file dialog or a message box) whose
    ''' caption begins with title. Other dialogs are closed unanswered (Cancel).
    ''' </summary>
    Sub Answer(ByVal title As String, ByVal answer As Action(Of Form))
        ' A dialog hidden now is a new question when shown again, even if no look saw it hidden.
        seen.RemoveAll(Function(f) Not f.Visible)
        answers.Add(New KeyValuePair(Of String, Action(Of Form))(title, answer))
    End Sub

    ''' <summary>
    ''' The Standard toolbar as ew_Load makes it, which the session skips: eleven buttons, then the road
    ''' combo, the twelfth control that the program reads.
    ''' </summary>
    Private Sub StandardBar()
        Dim field As Reflection.FieldInfo = GetType(ew).GetField("ToolBar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim w As ew = Global.Alrevan.My.MyProject.Forms.ew
        Dim bar As XtremeCommandBars.CommandBar = w.CommandBarsMain.Add("Standard", XtremeCommandBars.XTPBarPosition.xtpBarTop)
        For i As Integer = 1 To 11
            bar.Controls.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 0, "")
        Next
        bar.Controls.Add(XtremeCommandBars.XTPControlType.xtpControlComboBox, 128, "Roadlist")
        field.SetValue(w, bar)
        ' Then the hidden Road_Vertical bar (ten buttons) and the Horizontal Alignment bar, bars 3 and
        ' 4, which the vertical alignment shows and hides.
        bar = w.CommandBarsMain.Add("Road_Vertical", XtremeCommandBars.XTPBarPosition.xtpBarTop)
        For i As Integer = 1 To 10
            bar.Controls.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 0, "")
        Next
        bar.Visible = False
        w.CommandBarsMain.Add("Horizontal Alignment", XtremeCommandBars.XTPBarPosition.xtpBarTop)
    End Sub

    ''' <summary>Clicks a toolbar button as the user does: its Click and its toolbar's ItemClicked (Mono's PerformClick raises only the first).</summary>
    Sub Click(ByVal item As ToolStripItem)
        item.PerformClick()
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(item.Owner, New Object() {New ToolStripItemClickedEventArgs(item)})
    End Sub

    ''' <summary>Chooses the file type (by its place) and types the file name into an open or save dialog (Mono's), then presses its Open or Save button.</summary>
    Sub ChooseFile(ByVal dialog As Form, ByVal name As String, Optional ByVal type As Integer = 0)
        Dim all As List(Of Control) = Controls(dialog).ToList()
        ' The file types, then the file name.
        Dim boxes() As ComboBox = all.OfType(Of ComboBox).Where(Function(c) c.GetType() Is GetType(ComboBox)).ToArray()
        boxes(0).SelectedIndex = type
        boxes(1).Text = name
        LetFolderList(dialog)
        Press(dialog, all.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open"))
    End Sub

    ''' <summary>The control and every control in it.</summary>
    Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control).SelectMany(Function(k) Controls(k)))
    End Function

    ''' <summary>Lets Mono's file dialog list its folder, which it does on a thread of its own that fails if the dialog has closed.</summary>
    Private Sub LetFolderList(ByVal dialog As Form)
        If Not Controls(dialog).Any(Function(c) c.GetType().Name = "MWFFileView") Then Exit Sub
        Thread.Sleep(500)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Presses a dialog's button once the answer has returned, so that a box the press opens (a
    ''' message box, another dialog) is answered too.
    ''' </summary>
    Sub Press(ByVal dialog As Form, ByVal button As Button)
        dialog.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
    End Sub

    ''' <summary>Lets the program handle its messages until the CAD worker is idle (at most 20 s).</summary>
    Private Sub Settle()
        Dim limit As Date = Now.AddSeconds(20)
        Do
            Application.DoEvents()
            If AcadCommands.AcadBackgroundWorker Is Nothing OrElse Not AcadCommands.AcadBackgroundWorker.IsBusy Then Exit Do
            Thread.Sleep(10)
        Loop While Now < limit
    End Sub

    ''' <summary>The shown panel of type T docked in the main window (a pane's window).</summary>
    Function Panel(Of T As Control)() As T
        Dim found As T = Nothing
        Dim look As Action(Of Control) = Sub(c As Control)
                                             For Each k As Control In c.Controls
                                                 If found Is Nothing AndAlso TypeOf k Is T AndAlso k.Visible Then found = DirectCast(k, T)
                                                 look(k)
                                             Next
                                         End Sub
        look(window)
        Return found
    End Function

    ''' <summary>The file of the current project with this extension (".rod"), found in any letter case.</summary>
    Function ProjectFile(ByVal ext As String) As String
        Dim name As String = Path.GetFileName(project.Replace("\", "/")) & ext
        Return Directory.GetFiles(AppPath).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The rows of a query on one of the project's databases, each value as text.</summary>
    Function Rows(ByVal ext As String, ByVal sql As String) As List(Of String())
        Dim result As New List(Of String())
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & ProjectFile(ext))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, c), r As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    result.Add(Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture)).ToArray())
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>Runs a statement on one of the project's databases (input a test makes).</summary>
    Sub Sql(ByVal ext As String, ByVal statement As String)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & ProjectFile(ext))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(statement, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        If window IsNot Nothing Then window.Dispose()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        ' A dialog closed by ShowDialog is hidden, not gone: shown again, it is a new question.
        seen.RemoveAll(Function(f) Not f.Visible)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Modal OrElse seen.Contains(f) Then Continue For
            seen.Add(f)
            Dim i As Integer = answers.FindIndex(Function(a) f.Text.StartsWith(a.Key))
            If i >= 0 Then
                Dim answer As Action(Of Form) = answers(i).Value
                answers.RemoveAt(i)
                answer(f)
            Else
                Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Unanswered.Add(f.Text & If(message Is Nothing, "", ": " & CStr(message.GetValue(f))))
                LetFolderList(f)
                f.Close()
            End If
        Next
    End Sub
End Module

''' <summary>
''' Runs the test classes, and the tests of each, in the order of their names: the tests share one
''' program session, and xunit's own order changes from run to run.
''' </summary>
Public Class ByName
    Implements Xunit.ITestCollectionOrderer, Xunit.Sdk.ITestCaseOrderer

    Public Function OrderTestCollections(ByVal testCollections As IEnumerable(Of Xunit.Abstractions.ITestCollection)) As IEnumerable(Of Xunit.Abstractions.ITestCollection) Implements Xunit.ITestCollectionOrderer.OrderTestCollections
        Return testCollections.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function

    Public Function OrderTestCases(Of TTestCase As Xunit.Abstractions.ITestCase)(ByVal testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function
End Class

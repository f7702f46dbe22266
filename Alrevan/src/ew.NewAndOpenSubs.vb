' Creates a new project or opens an existing one for the main form, and hosts menu handlers that
' dock topography and design forms. Both project routines first clear shared road, pipe, junction
' and bridge state. new_sub copies any prototype files into the project, rewrites the general
' parameters, loads blocks and layers, and starts a drawing from a template picked by planes mode
' and label set. open_sub reads grid values from the .par file, loads the centerline, parameters,
' layers and drawings, then rebuilds topography and design surfaces from their point and triangle
' file pairs. Failures in either routine are logged, not rethrown.
Imports AutoCADControl.ctlAutoCAD
Imports AutoCADControl.CtlAutoCadProgress
Imports IfcExport
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets project-wide state and builds the files and drawing for a new project named by
    ''' trueproject; any exception ends the routine, closes every open file unit and is only logged.
    ''' </summary>
    Private Sub new_sub()
        'delete all connecting road and pipe objects
        kiam5 = Nothing
        metuch5 = Nothing
        Struc5 = Nothing
        ' Array.Clear keeps RJunctions at its current length and only resets its elements, while
        ' BridgesR is dropped and nBridges zeroed to match.
        Array.Clear(RJunctions, 0, RJunctions.Length)
        BridgesR = Nothing
        nBridges = 0
        Try
            ' Order decides the title: RoadVer And PipeVer is tested first, so Full Package wins
            ' over either flag alone, and LiteVer counts only when neither is set; e.g. RoadVer
            ' true and PipeVer false gives "\Roads- ".
            If RoadVer And PipeVer Then
                Me.Text = AppVerName & "\Full Package- " & trueproject
            ElseIf RoadVer Then
                Me.Text = AppVerName & "\Roads- " & trueproject
            ElseIf PipeVer Then
                Me.Text = AppVerName & "\Pipes- " & trueproject
            ElseIf LiteVer Then
                Me.Text = AppVerName & "\Survey- " & trueproject
            Else
                Me.Text = AppVerName & "\Standard- " & trueproject
            End If
            ' This check comes after the version titles so the Dalmeza title replaces any of
            ' them.
            If DalmezaStyle Then Me.Text = AppVerName & "(Dalmeza) - " & trueproject
            'creation of a new project
            ProgressBar.Value = 15 : ProgressBar.Visible = True
            'file that has not been saved prior to new
            If File.Exists(AppPath & "\prototype.prj") Then
                ' Each prototype file is copied only when it exists in AppPath; when a prototype
                ' is missing, nothing is done for that extension.
                FileCopy(AppPath & "\prototype.prj", trueproject & ".prj")
            End If
            If File.Exists(AppPath & "\prototype.cap") Then
                FileCopy(AppPath & "\prototype.cap", trueproject & ".cap")
            End If
            If File.Exists(AppPath & "\prototype.par") Then
                FileCopy(AppPath & "\prototype.par", trueproject & ".par")
            End If
            If File.Exists(AppPath & "\prototype.pr1") Then
                FileCopy(AppPath & "\prototype.pr1", trueproject & ".pr1")
            End If
            If File.Exists(AppPath & "\prototype.pip") Then
                FileCopy(AppPath & "\prototype.pip", trueproject & ".pip")
            End If
            If File.Exists(AppPath & "\prototype.bor") Then
                FileCopy(AppPath & "\prototype.bor", trueproject & ".bor")
            End If
            If File.Exists(AppPath & "\prototype.scl") Then
                FileCopy(AppPath & "\prototype.scl", trueproject & ".scl")
            End If
            If File.Exists(AppPath & "\prototype.dpl") Then
                FileCopy(AppPath & "\prototype.dpl", trueproject & ".dpl")
            End If
            If File.Exists(AppPath & "\prototype.rod") Then
                FileCopy(AppPath & "\prototype.rod", trueproject & ".rod")
            End If
            resetNONAME()
            PipesDbChecked = False
            ' These are the same seven grid values that open_sub reads back from the .par file, in
            ' the same order.
            di = 0 : dj = 0 : Nx = 0 : ny = 0 : lx = 0 : ly = 0
            lh = 0
            ' A new project has no surfaces: those of the project before are released.
            If ObjptrTopo <> 0 Then DestroyDll3(ObjptrTopo) : ObjptrTopo = 0
            If ObjptrDesign <> 0 Then DestroyDll3(ObjptrDesign) : ObjptrDesign = 0
            'read parameters from parameter file
            Dim p As GeneralParameters.Parameters = Nothing
            ' readparameters fills p. LiteVer and then Pipe1Ver override gpuse, so with both set
            ' gpuse ends as 2. The result is written back so later readers of the parameters see
            ' the override.
            GlobalParams.generalParam.readparameters(p)
            If LiteVer Then p.gpuse = 1
            If Pipe1Ver Then p.gpuse = 2
            SimUnitsFactor = 1


            SimBuildSucceeded = True

            GlobalParams.generalParam.writeparameters(p)
            globalauto = p.Autoc
            angleunits = p.gunits
            ' globalcounter is taken from p.fromc only when p.Autoc is false; otherwise it keeps
            ' its current value.
            If Not globalauto Then globalcounter = p.fromc
            ProgressBar.Value = 63

            ' loadmyblock runs before sortmyblock; neither result is tested, so the routine goes
            ' on whatever they return.
            Dim m = loadmyblock()
            m = sortmyblock()

            ' The final argument is True here and False in open_sub; it is the only argument that
            ' differs between the two calls.
            GetGlobalLayers(project, globalLayersList, pipelinesLayersList, layersNamesGlobal, AlreVanLayersNames, layersScaleIndex _
                            , isLayerOn, LayersName, PrototypeLayersNum, LayersNum, True)

            initborders()
            gchange = False
            language = p.lang
            ProgressBar.Value = 89

            ' An existing sections drawing session is shut down: its form is flagged closed before
            ' AcadClose and Close run, and acadAppPS is cleared.
            If Not IsNothing(acadAppPS) Then
                PipesSectionsAcad_frm.isFormClosed = True
                PipesSectionsAcad_frm.AcadClose()
                PipesSectionsAcad_frm.Close()
                acadAppPS = Nothing
            End If

            Dim documentname As String = p.labelset
            ' A Char set to Nothing is the null character, so nulls in the label set name become
            ' spaces and Trim then strips those at either end.
            Dim byteimage As Char = Nothing
            documentname = documentname.Replace(byteimage, " ")
            documentname = Trim(documentname)

            ' With BricscadVersion set, document 0 is closed and the label set drawing is opened
            ' from Codes when it exists. Otherwise qnew runs, a 50 ms pause follows, and document
            ' 0 is closed without saving. icadDoc then takes whatever document is active.
            If BricscadVersion Then
                BlocksRefresh = True
                If Dir(AppPath & "\Codes\" & documentname & ".dwg", vbNormal) <> "" Then
                    ICAD.Documents.Item(0).Close(0)
                    ICAD.Documents.Open(AppPath & "\Codes\" & documentname & ".dwg")
                Else
                    ICAD.RunCommand("qnew")
                    Sleep(50)
                    ICAD.Documents.Item(0).Close(False)
                End If
                icadDoc = ICAD.ActiveDocument
            Else
                BlocksRefresh = True
                ' Template choice for modes 1, 2 and 3 is MainSurvey.dwt, MainSurvey2.dwt or
                ' MainSurvey3.dwt, then the label set .dwt, then acad.dwt. E.g. mode 2, no
                ' MainSurvey2.dwt, label set "X" with X.dwt present gives X.dwt. Only the label
                ' set load is guarded, and its failure falls back to acad.dwt.
                If p.PlanesModeInt = 1 Or p.PlanesModeInt = 2 Or p.PlanesModeInt = 3 Then
                    If p.PlanesModeInt = 1 Then
                        If Dir(AppPath & "\Codes\MainSurvey.dwt", vbNormal) <> "" Then
                            CtlAutoCAD1.NewDocument(AppPath & "\Codes\MainSurvey.dwt")
                        Else
                            If Dir(AppPath & "\Codes\" & documentname & ".dwt", vbNormal) <> "" Then
                                Try
                                    CtlAutoCAD1.NewDocument(AppPath & "\Codes\" & documentname & ".dwt")
                                Catch ex As Exception
                                    Logger.LogError("New sub template error = " & ex.Message)
                                    CtlAutoCAD1.NewDocument("acad.dwt")
                                End Try
                            Else
                                CtlAutoCAD1.NewDocument("acad.dwt")
                            End If
                        End If
                    ElseIf p.PlanesModeInt = 2 Then
                        If Dir(AppPath & "\Codes\MainSurvey2.dwt", vbNormal) <> "" Then
                            CtlAutoCAD1.NewDocument(AppPath & "\Codes\MainSurvey2.dwt")
                        Else
                            If Dir(AppPath & "\Codes\" & documentname & ".dwt", vbNormal) <> "" Then
                                Try
                                    CtlAutoCAD1.NewDocument(AppPath & "\Codes\" & documentname & ".dwt")
                                Catch ex As Exception
                                    Logger.LogError("New sub template error = " & ex.Message)
                                    CtlAutoCAD1.NewDocument("acad.dwt")
                                End Try
                            Else
                                CtlAutoCAD1.NewDocument("acad.dwt")
                            End If
                        End If
                    Else
                        If Dir(AppPath & "\Codes\MainSurvey3.dwt", vbNormal) <> "" Then
                            CtlAutoCAD1.NewDocument(AppPath & "\Codes\MainSurvey3.dwt")
                        Else
                            If Dir(AppPath & "\Codes\" & documentname & ".dwt", vbNormal) <> "" Then
                                Try
                                    CtlAutoCAD1.NewDocument(AppPath & "\Codes\" & documentname & ".dwt")
                                Catch ex As Exception
                                    Logger.LogError("New sub template error = " & ex.Message)
                                    CtlAutoCAD1.NewDocument("acad.dwt")
                                End Try
                            Else
                                CtlAutoCAD1.NewDocument("acad.dwt")
                            End If
                        End If
                    End If

                Else
                    ' Any other PlanesModeInt value skips the survey templates and goes straight
                    ' to the label set template or acad.dwt.
                    If Dir(AppPath & "\Codes\" & documentname & ".dwt", vbNormal) <> "" Then
                        Try
                            CtlAutoCAD1.NewDocument(AppPath & "\Codes\" & documentname & ".dwt")
                        Catch ex As Exception
                            Logger.LogError("New sub template error = " & ex.Message)
                            CtlAutoCAD1.NewDocument("acad.dwt")
                        End Try
                    Else
                        CtlAutoCAD1.NewDocument("acad.dwt")
                    End If

                End If

            End If

            ChangeSequrityLevel(0)
            ProgressBar.Value = 100
            ' percent is zeroed before ProgressBarFinish.
            percent = 0
            ProgressBarFinish()
        Catch ex As Exception
            ' FileClose with no arguments closes every unit opened with FileOpen, so a handle left
            ' by the failed step is released.
            FileClose()
            Logger.LogError("New sub error = " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the project at trueproject. When it differs from project (case-insensitive), the files
    ''' are copied to project, and all later reads use project.
    ''' </summary>
    Public Sub open_sub()
        Dim p As GeneralParameters.Parameters = Nothing
        Try
            'opens an existing project

            'delete all connecting road and pipe objects
            kiam5 = Nothing
            metuch5 = Nothing
            Struc5 = Nothing
            Array.Clear(RJunctions, 0, RJunctions.Length)
            BridgesR = Nothing
            nBridges = 0
            ' The maximum extents are zeroed and both first-load flags are set before anything is
            ' read, so the new project does not inherit the previous project's values.
            EXTENTS_MAX.left_Renamed = 0
            EXTENTS_MAX.right_Renamed = 0
            EXTENTS_MAX.Top = 0
            EXTENTS_MAX.bottom = 0
            Dim PntrTopo, PntrDesign As Object
            isTopoFirstLoad = True
            isDesignFirstLoad = True
            'verify if the file exist
            If Not File.Exists(trueproject & ".prj") Then
                MsgBox(convertstring("This project does not exist!", p.lang), MsgBoxStyle.Exclamation, AppVerName)
                Exit Sub
            End If
            ' The .prj is copied before fillfileslist; projectcopy copies the remaining files
            ' later, after the progress update.
            If UCase(trueproject) <> UCase(project) Then
                FileCopy(trueproject & ".prj", project & ".prj")
            End If

            fillfileslist()
            PipesDbChecked = False
            ' Unit 1 is closed before it is reused for the .par file, so an earlier open handle on
            ' that unit cannot make FileOpen fail.
            FileClose(1)
            If ProgressBar.Value = 34 Or ProgressBar.Value = 25 Then ProgressBar.Value = 38
            If UCase(trueproject) <> UCase(project) Then projectcopy(trueproject, project)
            'open project
            FileClose(1)
            FileOpen(1, project & ".par", OpenMode.Input)

            ' The reads must follow the order the .par file was written in: di, dj, Nx, ny, lx,
            ' ly, lh.
            Input(1, di)
            Input(1, dj)
            Input(1, Nx)
            Input(1, ny)
            Input(1, lx)
            Input(1, ly)
            Input(1, lh)
            FileClose(1)

            loadcenterline()
            UPDATEbreaklinesVER()

            ' Applies the same gpuse override and write-back as new_sub, here after the centerline
            ' and breaklines are loaded.
            GlobalParams.generalParam.readparameters(p)
            If LiteVer Then p.gpuse = 1
            If Pipe1Ver Then p.gpuse = 2
            GlobalParams.generalParam.writeparameters(p)

            SimUnitsFactor = 1
            SimBuildSucceeded = True
            Dim optimise As Object = False
            globalauto = p.Autoc
            angleunits = p.gunits
            If Not globalauto Then globalcounter = p.fromc
            Dim m As Boolean = loadmyblock()
            m = sortmyblock()
            ' The bar jumps to 51 only when it stands at exactly 40 and a14 is true.
            If ProgressBar.Value = 40 And a14 = True Then ProgressBar.Value = 51

            Try
                GetGlobalLayers(project, globalLayersList, pipelinesLayersList, layersNamesGlobal, AlreVanLayersNames, layersScaleIndex _
                                , isLayerOn, LayersName, PrototypeLayersNum, LayersNum, False)
            Catch ex As Exception
                ' When reading layers throws, the prototype .prj overwrites the project's .prj and
                ' the layers are read again. That retry is unguarded, so a second failure reaches
                ' the outer Catch. With no prototype, the layers stay as the failed call left
                ' them.
                If File.Exists(AppPath & "\prototype.prj") Then
                    FileCopy(AppPath & "\prototype.prj", project & ".prj")
                    GetGlobalLayers(project, globalLayersList, pipelinesLayersList, layersNamesGlobal, AlreVanLayersNames, layersScaleIndex _
                                    , isLayerOn, LayersName, PrototypeLayersNum, LayersNum, False)
                End If
            End Try

            initborders()
            Dim ifirst As Object = 0
            Dim pntr As Object = 0
            gchange = False
            load_cancel_flag = False
            ProgressBar.Visible = True
            'load drawings
            If blsaveas = True Then
                ProgressBar.Value = 60
            ElseIf blsaveas = False Then
                ProgressBar.Value = 89
            End If
            loaddrawings()
            If p.autosave = True Then
                ' The autosave timer is enabled before its interval is set to 60000 ms, one
                ' minute.
                TimerAutoSave.Enabled = True
                TimerAutoSave.Interval = 60000
            End If
            ' If loaddrawings sets load_cancel_flag, open_sub runs again from the top. When that
            ' call returns, the rest of this call still runs.
            If load_cancel_flag = True Then
                open_sub()
            End If
            If blsaveas = False Then
                ProgressBar.Value = 98

            End If
            surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)


            ' The old topography surface is always released. A new one is built only when both the
            ' .cor and .tri files exist; otherwise ObjptrTopo stays 0.
            If ObjptrTopo <> 0 Then
                DestroyDll3(ObjptrTopo)
                ObjptrTopo = 0
            End If
            If Dir(project & ".cor", vbNormal) <> "" And Dir(project & ".tri", vbNormal) <> "" Then
                ObjptrTopo = CreateDll3()
                PntrTopo = LoadDataAndCreateCellsDll3(ObjptrTopo, project & ".cor", project & ".tri")
            End If

            ' Releasing the road surface also releases each per-road object listed in
            ' ObjectRoadPoints. ObjptrRoad is left at 0 and is not rebuilt here.
            If ObjptrRoad <> 0 Then
                DestroyDll3(ObjptrRoad)
                ObjptrRoad = 0
                If ObjectRoadPoints.RoadsCount <> 0 Then
                    For ii As Object = 0 To ObjectRoadPoints.RoadsCount - 1
                        DestroyDll3(ObjectRoadPoints.PointToRoad(ii))
                    Next
                End If
            End If
            If ObjptrDesign <> 0 Then
                DestroyDll3(ObjptrDesign)
                ObjptrDesign = 0
            End If
            ' The design surface follows the same rule as topography, using the .dor and .dri
            ' pair.
            If Dir(project & ".dor", vbNormal) <> "" And Dir(project & ".dri", vbNormal) <> "" Then
                ObjptrDesign = CreateDll3()
                PntrDesign = LoadDataAndCreateCellsDll3(ObjptrDesign, project & ".dor", project & ".dri")
            End If

            If RoadVer And PipeVer Then
                Me.Text = AppVerName & "\Full Package- " & trueproject
            ElseIf RoadVer Then
                Me.Text = AppVerName & "\Roads- " & trueproject
            ElseIf PipeVer Then
                Me.Text = AppVerName & "\Pipes- " & trueproject
            ElseIf LiteVer Then
                Me.Text = AppVerName & "\Survey- " & trueproject
            Else
                Me.Text = AppVerName & "\Standard- " & trueproject
            End If
            ChangeSequrityLevel(0)
        Catch ex As Exception
            ' Unit 1 is closed so the .par handle does not stay open after a failed read, and the
            ' error is only logged.
            FileClose(1)
            Logger.LogError("Open sub error = " & ex.Message)
            Exit Sub
        End Try


    End Sub
#Region "Main and sub MenuToolSub menu functions related to design and topography"
    ''' <summary>
    ''' Clears the docked panes, then shows a new TbreaklineA in right pane 3. The bottom pane is
    ''' rebuilt with surfaceFrm only if it exists and is closed or carries another title; if
    ''' PanesBottom is Nothing, no bottom pane is made.
    ''' </summary>
    Private Sub mnuTopo_Lines()
        delete_all()
        sender.CheckState = CheckState.Unchecked
        'activate the TBreakline form
        Dim p As GeneralParameters.Parameters = Nothing
        GlobalParams.generalParam.readparameters(p)
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
        If (PanesBottom IsNot Nothing) Then
            If (PanesBottom.Title <> convertstring("Topography coordinates", p.lang)) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                ' Every handler here sets the pane handle global just before CreatePane, giving
                ' pane 1 surfaceFrm and pane 3 the form in GlobalPanesHandle.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Topography coordinates", p.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

            End If
        End If
        Tbreakline = New TbreaklineA
        GlobalPanesHandle = Tbreakline.Handle.ToInt32
        Tbreakline.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Topography Lines", p.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub
    ''' <summary>
    ''' Shows a new CodesA in right pane 3 without touching the bottom pane. Its title is not passed
    ''' through convertstring. gchange is set true here after new_sub and open_sub cleared it.
    ''' </summary>
    Private Sub mnuTopo_Codes()
        delete_all()
        Codes = New CodesA
        GlobalPanesHandle = Codes.Handle.ToInt32
        Codes.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = "Codes"
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        gchange = True
    End Sub
    ''' <summary>
    ''' Does not call delete_all, and opens no right pane. The bottom pane is rebuilt for design
    ''' whenever it exists, whatever its title.
    ''' </summary>
    Private Sub mnuDesign_Coordinates()
        Dim p As GeneralParameters.Parameters = Nothing
        GlobalParams.generalParam.readparameters(p)
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)
        If (PanesBottom IsNot Nothing) Then
            PanesBottom.Close()
            PanesBottom.Id = 0
            PanesBottom = Nothing
            GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
            PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
            PanesBottom.Title = convertstring("Design coordinates", p.lang)
            PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        End If
    End Sub
    Private Sub mnuDesign_Contours()
        delete_all()
        'activate the contours form
        Dim p As GeneralParameters.Parameters = Nothing
        GlobalParams.generalParam.readparameters(p)
        ' statussender takes the entry of LayersName stored under "Designcontours0".
        statussender = LayersName("Designcontours0")
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)
        If (PanesBottom IsNot Nothing) Then
            ' Same test as the topography handler, checked against the design title instead.
            If (PanesBottom.Title <> convertstring("Design coordinates", p.lang)) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Design coordinates", p.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

            End If
        End If
        DContours = New DcontoursA
        GlobalPanesHandle = DContours.Handle.ToInt32
        DContours.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Design Contours", p.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub
#End Region
End Class

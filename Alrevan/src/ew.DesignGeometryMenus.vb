' Menu handlers that swap the main window's active tool. Each tool handler calls delete_all, reads
' the general parameters to get the display language, and builds a new tool form. It then stores
' that form's window handle in GlobalPanesHandle, shows the form, and opens docking pane 3 on the
' right with a translated title and hiding turned off. The planes, lines and reservoir handlers
' also put surfaceFrm into Design mode and may replace bottom pane 1 with a "Design coordinates"
' pane. Some handlers finish, or in one case start, by setting gchange to True. The caption and
' distomat handlers open their form through ShowForm and create no docking pane.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the design-planes tool; it prepares the bottom coordinates pane and asks for a right
    ''' pane only 120 high where most other tools use 170.
    ''' </summary>
    Private Sub mnuDesign_Planes()

        ' delete_all comes before anything is built, the same first step used by the other tool
        ' handlers.
        delete_all()


        Dim PicDrawPara As GeneralParameters.Parameters
        ' PicDrawPara is filled by readparameters and only its lang field is used afterwards, to
        ' translate pane titles through convertstring.
        GlobalParams.generalParam.readparameters(PicDrawPara)

        ' surfaceFrm is set to the Design surface type before its handle is handed to the bottom
        ' pane below.
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)

        ' When no bottom pane exists nothing happens here; this block only replaces an existing
        ' pane and never creates the first one.
        If Not PanesBottom Is Nothing Then
            ' Rebuild when the title is not the translated "Design coordinates" or the pane was
            ' closed. Or evaluates both sides, so Closed is read even when the title already
            ' differs. Example: a bottom pane titled for another tool fails the first test and is
            ' replaced, while an open pane already titled "Design coordinates" is kept.
            If PanesBottom.Title <> convertstring("Design coordinates", PicDrawPara.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                ' Id and the reference are cleared after Close, so PanesBottom holds nothing of
                ' the old pane before the new one is assigned.
                PanesBottom.Id = Nothing
                PanesBottom = Nothing
                ' The surface form's handle is stored before CreatePane runs; keep this order so
                ' GlobalPanesHandleBottom names surfaceFrm when pane 1 is created.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                ' Pane id 1 docks at the bottom, 200 wide and panesBottomHeight high.
                PanesBottom = Me.DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Design coordinates", PicDrawPara.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            End If
        End If


        ' A new DplanesA instance is made on every call, replacing whatever dplanes held before.
        dplanes = New DplanesA
        ' The handle is recorded before pane 3 is created below, the order every docked tool in
        ' this class follows.
        GlobalPanesHandle = dplanes.Handle.ToInt32
        dplanes.Show()

        ' Pane id 3 docks on the right, panesRightWidth wide and 120 high.
        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 120, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Design Planes", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


        ' gchange is raised only after both panes are in place.
        gchange = True

    End Sub

    ''' <summary>
    ''' Opens the designed-lines tool with the same bottom-pane rule as the planes handler and a
    ''' right pane 170 high.
    ''' </summary>
    Private Sub mnuDesign_Lines()

        delete_all()
        ' sender is marked checked (1) before the TbreaklineA form is constructed.
        sender.CheckState = 1 'vbChecked

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)

        If Not PanesBottom Is Nothing Then
            ' Same test as in the planes handler: a different title or a closed pane causes a
            ' rebuild.
            If PanesBottom.Title <> convertstring("Design coordinates", PicDrawPara.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = Nothing
                PanesBottom = Nothing
                ' surfaceFrm's handle must be in GlobalPanesHandleBottom before pane 1 is created.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = Me.DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Design coordinates", PicDrawPara.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            End If
        End If


        Tbreakline = New TbreaklineA
        ' GlobalPanesHandle now names the lines form when pane 3 is created below.
        GlobalPanesHandle = Tbreakline.Handle.ToInt32
        Tbreakline.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Designed Lines", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

    ''' <summary>
    ''' Opens the section tool, the only handler here with an error trap; it also reads the
    ''' parameters before delete_all rather than after.
    ''' </summary>
    Private Sub mnuDesign_Section()
        ' Any runtime error in the steps below jumps to ErrorHandler, which passes it to
        ' Err_Handle.
        On Error GoTo ErrorHandler
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)
        delete_all()

        Tsect = New TsectA

        GlobalPanesHandle = Tsect.Handle.ToInt32
        Tsect.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Section", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        ' Exit Sub keeps a successful run from falling through into ErrorHandler.
        Exit Sub

ErrorHandler:
        Err_Handle()
    End Sub

    ''' <summary>
    ''' Opens the 3D view tool in pane 3 with the usual 170 height; no bottom pane handling and no
    ''' gchange.
    ''' </summary>
    Private Sub mnuDesign_3DView()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        delete_all()


        ' A fresh D3viewA replaces any earlier instance each time the menu item is chosen.
        D3view = New D3viewA

        GlobalPanesHandle = D3view.Handle.ToInt32
        D3view.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("3D view", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

    ''' <summary>
    ''' Opens the general earthworks tool in the right pane.
    ''' </summary>
    Private Sub mnuEarthworks_General()

        delete_all()

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Ewgen = New EwgenA
        GlobalPanesHandle = Ewgen.Handle.ToInt32
        Ewgen.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("General Earthworks", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Earthworks on designed planes; it shares the EwplanesA form with the topo-planes handler
    ''' below.
    ''' </summary>
    Private Sub mnuEarthworks_Design_Planes()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        delete_all()
        ' Checked state 1 here against 0 in the topo handler; apart from that value and the pane
        ' title, the two handlers build the same form.
        sender.CheckState = 1
        Ewplanes = New EwplanesA
        GlobalPanesHandle = Ewplanes.Handle.ToInt32
        Ewplanes.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Designed Planes Earthworks", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

        ' gchange is set after the pane, as in the topo variant.
        gchange = True
    End Sub

    ''' <summary>
    ''' Earthworks on topographic planes, built on the same EwplanesA form as the designed-planes
    ''' handler.
    ''' </summary>
    Private Sub mnuEarthworks_Topo_Palnes()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        delete_all()

        ' sender is cleared to 0 before EwplanesA is constructed, which is what sets this path
        ' apart from the designed-planes one.
        sender.CheckState = 0
        Ewplanes = New EwplanesA
        GlobalPanesHandle = Ewplanes.Handle.ToInt32
        Ewplanes.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Topo. Planes Earthworks", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


        gchange = True
    End Sub

    ''' <summary>
    ''' Opens the triangles earthworks tool in the right pane.
    ''' </summary>
    Private Sub mnuEarthworks_Triangles()

        delete_all()

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Triangles = New TrianglesA
        GlobalPanesHandle = Triangles.Handle.ToInt32
        Triangles.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Triangles Earthworks", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

    ''' <summary>
    ''' Opens the earthworks grid tool in the right pane.
    ''' </summary>
    Private Sub mnuEarthworks_Grid()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Ewgrid = New EwgridA
        GlobalPanesHandle = Ewgrid.Handle.ToInt32
        Ewgrid.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Earthworks Grid", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the earthworks contours tool in the right pane.
    ''' </summary>
    Private Sub mnuEarthworks_Contours()

        delete_all()

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Econtours = New EcontoursA
        GlobalPanesHandle = Econtours.Handle.ToInt32
        Econtours.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Earthworks Contours", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Shows the captions form through ShowForm with Me as owner; there is no delete_all and no
    ''' docking pane, so this handler leaves the current tool and panes alone.
    ''' </summary>
    Private Sub mnuGeneral_Caption()

        ShowForm(Captionsform, 0, Me)

    End Sub

    ''' <summary>
    ''' Opens the coordinates-frame tool in the right pane.
    ''' </summary>
    Private Sub mnuGeneral_Coordinates_Frame()
        delete_all()

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Bordcora = New BordcoraA
        GlobalPanesHandle = Bordcora.Handle.ToInt32
        Bordcora.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Coordinates Frame", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the coordinate transformation tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Coordinates_Transformation()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Transform = New TransformA
        GlobalPanesHandle = Transform.Handle.ToInt32
        Transform.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Coordinates Transformation", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the frames maker tool in the right pane.
    ''' </summary>
    Private Sub mnuGeneral_Frame_Maker()

        delete_all()

        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        FrmBorMaker = New FrmBorMakerA
        GlobalPanesHandle = FrmBorMaker.Handle.ToInt32
        FrmBorMaker.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Frames Maker", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Reservoir tool; like the design handlers it sets surfaceFrm to Design and may rebuild the
    ''' bottom pane, then sets gchange after the right pane exists.
    ''' </summary>
    Private Sub mnuGeneral_Reservoir()
        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)

        If Not PanesBottom Is Nothing Then
            ' A bottom pane is replaced only when its title differs from the translated "Design
            ' coordinates" or it is closed.
            If PanesBottom.Title <> convertstring("Design coordinates", PicDrawPara.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = Nothing
                PanesBottom = Nothing
                ' The handle is stored before CreatePane, in the same order as in the other design
                ' handlers.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = Me.DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Design coordinates", PicDrawPara.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

            End If
        End If


        ' Capa is rebuilt on every call.
        Capa = New CapaA
        GlobalPanesHandle = Capa.Handle.ToInt32
        Capa.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Reservoirs", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        gchange = True


    End Sub

    ''' <summary>
    ''' Opens the project parameters tool in the right pane.
    ''' </summary>
    Private Sub mnuGeneral_Project_Parameters()


        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Pparam = New PparamA
        GlobalPanesHandle = Pparam.Handle.ToInt32
        Pparam.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Project Parameters", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Distomat data input is shown through ShowForm rather than docked in pane 3.
    ''' </summary>
    Private Sub mnuGeomenry_Distomat_Data()

        ' gchange is set before delete_all here, the reverse of the other handlers that set it.
        gchange = True
        delete_all()
        ShowForm(Distomat1, 0, Me)

    End Sub

    ''' <summary>
    ''' Opens the filter editor for coordinate data in the right pane.
    ''' </summary>
    Private Sub mnuGeneral_Filtering()

        ' currentFilterType is set before delete_all and before EditFiltA is constructed, so the
        ' global already holds Coordinates when the editor is built.
        currentFilterType = GlobalEnums.FilterType.Coordinates

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        EditFilt = New EditFiltA
        GlobalPanesHandle = EditFilt.Handle.ToInt32
        EditFilt.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Filtering", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

    Private Sub mnuGeneral_Poles_Computations()

    End Sub

    ''' <summary>
    ''' Opens the distance-and-azimuth tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Distance_And_Azimuth()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        ' A new DisazA is created and its handle recorded before pane 3 is requested.
        Disaz = New DisazA
        GlobalPanesHandle = Disaz.Handle.ToInt32
        Disaz.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Distance & Azimuth", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the distance-and-angle tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Distance_And_Angle()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Disan = New DisanA
        GlobalPanesHandle = Disan.Handle.ToInt32
        Disan.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Distance & Angle", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the continuous-distance tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Continuous_Distance()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Condis = New CondisA
        GlobalPanesHandle = Condis.Handle.ToInt32
        Condis.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Continuous Distance", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Locate Point on Line" in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Locate_Poin_On_Line()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Loclin = New LoclinA
        GlobalPanesHandle = Loclin.Handle.ToInt32
        Loclin.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Locate Point on Line", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Arc - Center + 1 Point" in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Arc_Center_1_Point()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Loccir = New LoccirA
        GlobalPanesHandle = Loccir.Handle.ToInt32
        Loccir.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Arc - Center + 1 Point", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Locate Point by Azimuth" in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Locate_Point_By_Azimuth()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Locazi = New LocaziA
        GlobalPanesHandle = Locazi.Handle.ToInt32
        Locazi.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Locate Point by Azimuth", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Locate Point by Angle" in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Locate_Point_By_Angle()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Locang = New LocangA
        GlobalPanesHandle = Locang.Handle.ToInt32
        Locang.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Locate Point by Angle", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the line-line intersection tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Intersection_Line_Line()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Linlin = New LinlinA
        GlobalPanesHandle = Linlin.Handle.ToInt32
        Linlin.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Intersection- Line-Line", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the line-arc intersection tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Intersection_Line_Arc()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Linarc = New LinarcA
        GlobalPanesHandle = Linarc.Handle.ToInt32
        Linarc.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Intersection- Line-Arc", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Intersection- 2 Distances", backed by the ArcarcA form.
    ''' </summary>
    Private Sub mnuGeomenry_Intersection_2_Distance()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Arcarc = New ArcarcA
        GlobalPanesHandle = Arcarc.Handle.ToInt32
        Arcarc.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Intersection- 2 Distances", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the area tool; the Comarea variable is built from the comareaA class.
    ''' </summary>
    Private Sub mnuGeomenry_Area()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Comarea = New comareaA
        GlobalPanesHandle = Comarea.Handle.ToInt32
        Comarea.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Area", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the arc-segment tool in the right pane.
    ''' </summary>
    Private Sub mnuGeomenry_Arc_Segment()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Arcseg = New ArcsegA
        GlobalPanesHandle = Arcseg.Handle.ToInt32
        Arcseg.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Arc Segment", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Arc - 3 Outside Points", held in the arc variable.
    ''' </summary>
    Private Sub mnuGeomenry_Arc_3_Outside_Points()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        arc = New ArcA
        GlobalPanesHandle = arc.Handle.ToInt32
        arc.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Arc - 3 Outside Points", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

    ''' <summary>
    ''' Opens the tool titled "Arc - 2 Points", backed by Arc21A.
    ''' </summary>
    Private Sub mnuGeomenry_Arc_2_Points()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Arc21 = New Arc21A
        GlobalPanesHandle = Arc21.Handle.ToInt32
        Arc21.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Arc - 2 Points", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the tool titled "Arc - 3 Points", backed by Arc3A.
    ''' </summary>
    Private Sub mnuGeomenry_Arc_3_Points()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)

        Arc3 = New Arc3A
        GlobalPanesHandle = Arc3.Handle.ToInt32
        Arc3.Show()


        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Arc - 3 Points", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable


    End Sub

    ''' <summary>
    ''' Opens the parallels tool; its form is kept in par and its handle is recorded before pane 3
    ''' is created.
    ''' </summary>
    Private Sub mnuGeomenry_Parallel_Lines()

        delete_all()
        Dim PicDrawPara As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PicDrawPara)


        par = New ParA
        GlobalPanesHandle = par.Handle.ToInt32
        par.Show()

        PanesRight = Me.DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
        PanesRight.Title = convertstring("Parallels", PicDrawPara.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable

    End Sub

End Class

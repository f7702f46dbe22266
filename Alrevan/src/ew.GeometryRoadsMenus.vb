' Menu commands of the main form for geometry and road-design tools. Most of them clear the
' workspace with delete_all and read the general parameters to get the display language. They then
' show a tool form and store its window handle in GlobalPanesHandle before
' DockingPaneManager.CreatePane makes a right-docked pane, whose title is translated through
' convertstring. The vertical and horizontal alignment commands also rebuild the bottom pane in
' the same way, using GlobalPanesHandleBottom. Several commands raise the shared gchange flag.
' Errors are handled per command, with On Error or Try, and either reported in a message box or
' dropped.
Option Strict Off
Option Explicit On
Imports XtremeDockingPane

Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new PoffsetA on each call, so poffset always points to a freshly built form rather
    ''' than one left from an earlier opening.
    ''' </summary>
    Private Sub mnuGeomenry_Offset_On_Line()
        'עובד על שורה
        delete_all()
        ' readparameters fills igen, and only its Lang field is used in these handlers, to
        ' translate the pane title.
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        poffset = New PoffsetA()
        GlobalPanesHandle = poffset.Handle.ToInt32
        poffset.Show()
        ' Each right pane in this file is created with the same id 3, width panesRightWidth,
        ' height 170 and right docking, so the tool panes all look alike; changing these values in
        ' one handler makes that pane differ from the rest.
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Offset on Line", igen.Lang)
        ' Disable minimize button of the pane
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeomenry_Tangents()
        'מעגלים
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        Tangents = New TangentsA()
        GlobalPanesHandle = Tangents.Handle.ToInt32
        Tangents.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Tangents", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeomenry_Geonetry_Parameters()
        'פרמטרים
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        ' Geometry Parameters is one of the handlers that also sets gchange, unlike the offset,
        ' tangent and intersection tools.
        Gparam = New GparamA()
        GlobalPanesHandle = Gparam.Handle.ToInt32
        Gparam.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Geometry Parameters", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True

    End Sub
    Private Sub mnuGeometry_Offset_From_Point()
        'Coordinate Difference
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        ' There is no New here: the form object that CoGO_Off_from_point already refers to is
        ' shown, unlike the handlers that construct a fresh form, so whatever that object holds
        ' carries over between openings.
        GlobalPanesHandle = CoGO_Off_from_point.Handle.ToInt32
        CoGO_Off_from_point.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Coordinate Difference", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeometry_Offset_Intersection()
        'Offset Intersection
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = CoGO_Off_Inter.Handle.ToInt32
        CoGO_Off_Inter.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Offset Intersection", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeometry_Dist_Offset_Azimuth()
        'Distance and Offset Method  
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = CoGO_Dist_offset.Handle.ToInt32
        CoGO_Dist_offset.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Distance and Offset Method ", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeometry_Azimuth_Dist_Intersection()
        'Azimuth Distance Intersection 
        On Error GoTo CatchZero
        delete_all()

        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = CoGO_Az_Dist_Intersect.Handle.ToInt32
        CoGO_Az_Dist_Intersect.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Azimuth Distance Intersection ", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        ' Exit Sub keeps the normal path from falling into CatchZero, where MsgBox would otherwise
        ' show an empty description.
        Exit Sub
CatchZero:
        MsgBox(Err.Description)
        Err.Clear()
    End Sub
    Private Sub mnuGeometry_Ladder_Table()
        'Ladder Table 
        On Error GoTo CatchZero
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = CoGO_Ladder_Table.Handle.ToInt32
        CoGO_Ladder_Table.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Ladder Table ", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        Exit Sub
CatchZero:
        MsgBox(Err.Description)
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same pattern as the other error-handled tools, with the existing COGO_Dist_Offs_2points form
    ''' and the title "Distance -2 points and offset".
    ''' </summary>
    Private Sub mnuGeometry_Dist_Offs_2_points()
        On Error GoTo CatchZero
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = COGO_Dist_Offs_2points.Handle.ToInt32
        COGO_Dist_Offs_2points.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Distance -2 points and offset ", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        Exit Sub
CatchZero:
        MsgBox(Err.Description)
        Err.Clear()
    End Sub
    Private Sub mnuGeomenry_Intersection_3_Angles()
        'Angles 3-4
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        Angles3 = New Angles3A()
        Angles3.Show()
        ' The handle is read after Show here, unlike most handlers; reading Handle forces the
        ' window to exist either way, and it is still stored before CreatePane.
        GlobalPanesHandle = Angles3.Handle.ToInt32
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Intersection- 3 Angles", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuGeomenry_Intersection_2_Angles_Distance()
        '2 Angles + D
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        A2d = New A2dA()
        GlobalPanesHandle = A2d.Handle.ToInt32
        A2d.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Intersection- 2 Ang.+ Di.", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

    End Sub
    Private Sub mnuRoads_Coordinates_Computations()
        ' CatchZero sits just before End Sub, so the normal path falls through it harmlessly; on
        ' an error the rest is skipped silently with no message, and gchange stays unset if the
        ' failure comes before it.
        On Error GoTo CatchZero
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        RStaComp = New RStaCompA()
        GlobalPanesHandle = RStaComp.Handle.ToInt32
        RStaComp.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Coordinates Computations", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True
CatchZero:
    End Sub
    Private Sub mnu_Roads_Junctions()
        On Error GoTo CatchZero
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        ' ijn is only a local alias of JunctionsList, used to read its handle for the pane.
        Dim ijn As JunctionsList = JunctionsList
        GlobalPanesHandle = ijn.Handle.ToInt32
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Junctions", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        gchange = True
CatchZero:
    End Sub
    Private Sub mnuRoads_Junctions_Definition()
        'הגדרת הצמת
        On Error GoTo CatchZero
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = JunctionsList.Handle.ToInt32
        JunctionsList.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Junctions Definition", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True

CatchZero:

    End Sub
    Private Sub mnuRoads_Junctions_Typical()
        Err.Clear()
    End Sub
    Private Sub mnuRoads_Junctions_Islands()

    End Sub
    Private Sub Pipes_vertical_CAD()
        ' Unlike the pane-based commands, this opens a standalone form and uses Try rather than On
        ' Error, so any exception message is shown in a message box.
        Try
            ' When the form is already loaded, it is only maximized and brought forward; this exit
            ' comes before delete_all, so the current workspace is left as it is.
            If isPipesSectionsFormLoad Then
                PipesSectionsAcad_frm.WindowState = FormWindowState.Maximized
                PipesSectionsAcad_frm.Activate()
                Exit Sub
            End If
            ' PipesCadVersion is set before delete_all and Show run, so it is already true while
            ' they run.
            PipesCadVersion = True

            delete_all()
            PipesSectionsAcad_frm.Show()
            ' InitForm runs after Show, so the form's Load handling has already happened when
            ' InitForm is called.
            PipesSectionsAcad_frm.InitForm()

            PipesSectionsAcad_frm.CtlAutoCAD1.Focus()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub mnuRoads_Vertical_Alignment()
        'roads vertical alignment
        On Error GoTo err_mnuRoads_Vertical_Alignment
        ' Here the parameters are read before delete_all, the reverse of most handlers; both
        ' happen before anything is shown.
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        delete_all()
        ' The bottom pane is rebuilt only when one exists: it is closed, its Id reset to 0 and
        ' released, and then it is recreated around a new VerticalAlignmentBottomA; with no bottom
        ' pane, none is made and acadDoc is not refreshed.
        If Not PanesBottom Is Nothing Then
            'ACAD-Like
            PanesBottom.Close()
            PanesBottom.Id = 0
            PanesBottom = Nothing
            acadDoc = acadapp.ActiveDocument
            Longtdu = New VerticalAlignmentBottomA()
            Longtdu.ViewMode = FormViewMode.vmRoadsVertical
            GlobalPanesHandleBottom = Longtdu.Handle.ToInt32
            ' Show followed at once by Hide creates the form's window and runs its load handling
            ' without leaving it visible, and the handle was stored just before for the bottom
            ' pane.
            Longtdu.Show()
            Longtdu.Hide()
            ' The bottom pane uses id 1, width 200, height panesBottomHeight and bottom docking,
            ' the same values as in the horizontal alignment command.
            PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
            PanesBottom.Title = convertstring("Vertical Alignment", igen.Lang)
            PanesBottom.Options = PaneOptions.PaneNoHideable
        End If
        RestoreACADWindow(1)
        RoadsVAList = New VerticalAlignmentListA
        RoadsVAList.ViewMode_Renamed = FormViewMode.vmRoadsVertical
        GlobalPanesHandle = RoadsVAList.Handle.ToInt32
        RoadsVAList.Show()

        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Roads Vertical Alignment", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        ' In AutoCAD mode, controls 4 to 10 of bar 3 are hidden; otherwise they are shown and
        ' control 3 is hidden instead.
        If AcadVersion = True Then
            CommandBarsMain(3).Controls(4).Visible = False
            CommandBarsMain(3).Controls(5).Visible = False
            CommandBarsMain(3).Controls(6).Visible = False
            CommandBarsMain(3).Controls(7).Visible = False
            CommandBarsMain(3).Controls(8).Visible = False
            CommandBarsMain(3).Controls(9).Visible = False
            CommandBarsMain(3).Controls(10).Visible = False
        Else
            CommandBarsMain(3).Controls(4).Visible = True
            CommandBarsMain(3).Controls(5).Visible = True
            CommandBarsMain(3).Controls(6).Visible = True
            CommandBarsMain(3).Controls(7).Visible = True
            CommandBarsMain(3).Controls(8).Visible = True
            CommandBarsMain(3).Controls(9).Visible = True
            CommandBarsMain(3).Controls(10).Visible = True

            If AcadVersion = False Then
                CommandBarsMain(3).Controls(3).Visible = False
            End If
        End If

        ' FLAG_MainResize is false only while bars 1, 2 and 4 are being hidden, and it is set back
        ' before bar 3 is shown, so code that checks the flag sees those changes with it off and
        ' the showing of bar 3 with it on.
        FLAG_MainResize = False
        CommandBarsMain(1).Visible = False
        CommandBarsMain(2).Visible = False    'BackGround bucker
        CommandBarsMain(4).Visible = False
        FLAG_MainResize = True

        CommandBarsMain(3).Visible = True

        Dim iiii As Object, left_Renamed As Integer, Top_Renamed As Integer, bottom_Renamed As Integer, right_Renamed As Integer
        ' Without AutoCAD, the AutoCAD control is hidden and VerticalAlignmentPic is shown in its
        ' place; with AutoCAD, Doc1 zooms to its extents instead.
        If Not AcadVersion = True Then
            CtlAutoCAD1.Visible = False
            CommandBarsMain.GetClientRect(left_Renamed, Top_Renamed, bottom_Renamed, right_Renamed)
            VerticalAlignmentPic.Show()
        Else
            Doc1.Application.ZoomExtents()
        End If

        gchange = True
        ' Stops the normal path here so the error label below runs only after an actual error.
        Exit Sub
err_mnuRoads_Vertical_Alignment:
        iiii = 0
        MsgBox(Err.Description)
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Lays out VerticalAlignmentPic and its scroll bars, picture, corner box and coordinate frame
    ''' inside the rectangle given by the four edges. Example: left 0, right 800, top 0 and bottom
    ''' 600 give a width of CInt(800.3) = 800 and a Pic width of 782. With integer edges, the +0.3
    ''' always rounds back to the plain difference.
    ''' </summary>
    Sub longtdupic_Resize(ByVal left_Renamed As Integer, ByVal Top_Renamed As Integer, ByVal right_Renamed As Integer, ByVal bottom_Renamed As Integer)
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)

        ' Nothing is laid out in AutoCAD mode, or while the picture form is unloading, so calls at
        ' those times change nothing.
        If AcadVersion = True Then
            Exit Sub
        End If

        If VerticalAlignmentPic.UnloadNow = True Then
            Exit Sub
        End If
        ' From here on, a failing assignment is skipped and the rest of the layout still runs.
        On Error Resume Next
        VerticalAlignmentPic.Left = CInt(left_Renamed)
        VerticalAlignmentPic.Top = Top_Renamed
        VerticalAlignmentPic.Width = CInt(right_Renamed - left_Renamed + 0.3)
        VerticalAlignmentPic.Height = bottom_Renamed - Top_Renamed
        ' 18 units are kept on the right for VScroll1, and Pic's height leaves room below for
        ' HScroll1 and CoordCrossFrame.
        VerticalAlignmentPic.Pic.Width = VerticalAlignmentPic.Width - 18
        VerticalAlignmentPic.Pic.Height = VerticalAlignmentPic.Height - VerticalAlignmentPic.HScroll1.Height - VerticalAlignmentPic.CoordCrossFrame.Height
        ' VScroll1 sits at Pic's right edge with Pic's height, and HScroll1 sits just below Pic
        ' with Pic's width; Picture1 fills the corner where they meet.
        VerticalAlignmentPic.VScroll1.Left = VerticalAlignmentPic.Pic.Width
        VerticalAlignmentPic.VScroll1.Height = VerticalAlignmentPic.Pic.Height
        If VerticalAlignmentPic.HScroll1.Top <> VerticalAlignmentPic.Pic.Height Then
            VerticalAlignmentPic.HScroll1.Top = VerticalAlignmentPic.Pic.Height
        End If
        VerticalAlignmentPic.HScroll1.Width = VerticalAlignmentPic.Pic.Width
        VerticalAlignmentPic.Picture1.Left = VerticalAlignmentPic.VScroll1.Left
        VerticalAlignmentPic.Picture1.Top = VerticalAlignmentPic.VScroll1.Height
        ' ZoomExtents runs after Pic has been resized, so the zoom fits the new size.
        VerticalAlignmentPic.Pic.ZoomExtents()
        ' CoordCrossFrame goes below HScroll1, spans the scroll bar plus the corner box, is
        ' aligned with Pic's left edge and is brought in front of the other controls.
        VerticalAlignmentPic.CoordCrossFrame.Top = VerticalAlignmentPic.HScroll1.Top + VerticalAlignmentPic.HScroll1.Height
        VerticalAlignmentPic.CoordCrossFrame.Width = VerticalAlignmentPic.HScroll1.Width + VerticalAlignmentPic.Picture1.Width
        VerticalAlignmentPic.CoordCross.Width = VerticalAlignmentPic.HScroll1.Width + VerticalAlignmentPic.Picture1.Width
        VerticalAlignmentPic.CoordCrossFrame.Left = VerticalAlignmentPic.Pic.Left
        VerticalAlignmentPic.CoordCrossFrame.BringToFront()
    End Sub

    Private Sub mnuRoads_Cross_Section()
        'Roads cross sections
        delete_all()
        ' These shared values are set before RoadSection.Show, so they already hold when the
        ' cross-section form appears; this command opens no docking pane.
        Can5 = False
        MyCurRoad()
        SenDER3 = "Crossections"
        Sender1 = ""
        gchange = True
        SenderOfCross = 1
        RoadSection.Show()
        RoadSection.Visible = True
        RoadSection.Refresh()
        ' LeftSl2 is hidden after Show and Refresh, so it ends up hidden whatever the form's own
        ' showing code did with it.
        RoadSection.LeftSl2.Visible = False
    End Sub
    Private Sub mnuRoads_Earthworks()
        'Roads earthworks
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        ' A new RoadEarthworks_frm is built on each call, unlike Lots and Culverts, which show the
        ' existing form objects.
        RoadRbt = New RoadEarthworks_frm()
        GlobalPanesHandle = RoadRbt.Handle.ToInt32
        RoadRbt.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Roads Earthworks", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True
    End Sub
    Private Sub mnuRoads_Road_List()
        'Roads road list
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        ' A new EditCenterA replaces whatever EditCenter held before.
        EditCenter = New EditCenterA()
        GlobalPanesHandle = EditCenter.Handle.ToInt32
        EditCenter.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Roads List", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True
    End Sub
    Private Sub mnuRoads_Lots()
        'Roads lots
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = RoadsLots.Handle.ToInt32
        RoadsLots.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Roads Lots", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable

        gchange = True
    End Sub
    Private Sub mnuRoads_Culverts()
        'Roads culverts
        delete_all()
        Dim igen As GeneralParameters.Parameters
        generalParam.readparameters(igen)
        GlobalPanesHandle = RoadCulverts.Handle.ToInt32
        RoadCulverts.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Roads Culverts", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        gchange = True
    End Sub
    Private Sub mnuRoads_Horizontal_Alignment()
        Dim igen As GeneralParameters.Parameters

        'roads Horizontal alignment
        On Error GoTo err_
        ' gchange is set before any other step, so it stays true even if a later step jumps to
        ' err_.
        gchange = True
        delete_all()
        generalParam.readparameters(igen)
        ' The surface form is initialized with the Design surface type before its handle is stored
        ' for the bottom pane.
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)
        If Not PanesBottom Is Nothing Then  'ACAD-Like
            ' The bottom pane is rebuilt only if its title is not the translated "Design
            ' coordinates" or it has been closed, so a repeated call keeps the existing pane; with
            ' no bottom pane at all, none is created.
            If PanesBottom.Title <> convertstring("Design coordinates", igen.Lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing 'remove panel
                ' As with the right pane, the bottom handle is stored before CreatePane is called.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
                PanesBottom.Title = convertstring("Design coordinates", igen.Lang)
                PanesBottom.Options = PaneOptions.PaneNoHideable
            End If
        End If
        center = New CenterA()
        GlobalPanesHandle = center.Handle.ToInt32
        center.Show()
        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Horizontal Alignment", igen.Lang)
        PanesRight.Options = PaneOptions.PaneNoHideable
        ' Keeps the normal path from reaching err_, which would otherwise show an empty message.
        Exit Sub
err_:
        MsgBox(Err.Description)
        Err.Clear()
    End Sub

End Class

' Hosts the option pages of the Options form inside a third-party tab strip. When the selected tab
' changes, the page form for that tab is created the first time it is needed, and one of its
' frames is reparented into TabStrip1 by giving the frame's window handle to the tab item. Tabs 0,
' 1, 4 and 6 show a category combo instead, and the roads and pipes combo handlers swap which
' frame tab 4 or 6 hosts. Menu_Options_Selected picks the starting category by menu code, and one
' boolean flag per tab lets each Load_Status_ routine run only once. OK saves the sections whose
' Save_Status entry is set, then OK and Cancel both close every page form and the Options form.
Imports System.Windows.Forms

Partial Public Class Options
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the frame that tab 4 hosts from the roads category index. Index 0 takes the frame
    ''' from the horizontal roads page, and indices 1 to 4 take frames from the main roads page.
    ''' Each case moves the frame into TabStrip1, applies the point font and passes the frame's
    ''' handle to tab item 4. Any exception, such as a page field that is still Nothing, is
    ''' discarded without a message.
    ''' </summary>
    Private Sub cmbRoadsCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRoadsCategory.SelectedIndexChanged
        ' Copies the form's font family and size with Regular style in points. It is applied to
        ' each hosted frame so the frame's text matches the form.
        Dim pointFont As New System.Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 0, False)

        Try
            Select Case cmbRoadsCategory.SelectedIndex
                Case 0
                    pageOptionsRoadsHorizontal.frRoadHorizontal.Parent = TabStrip1
                    pageOptionsRoadsHorizontal.frRoadHorizontal.Font = pointFont
                    ' ToInt32 narrows the IntPtr handle to the integer that the tab item's Handle
                    ' takes; an overflow here would land in the Catch below.
                    TabStrip1.Item(4).Handle = pageOptionsRoadsHorizontal.frRoadHorizontal.Handle.ToInt32
                Case 1
                    pageOptionsRoads.frRoadsCoord.Parent = TabStrip1
                    pageOptionsRoads.frRoadsCoord.Font = pointFont
                    TabStrip1.Item(4).Handle = pageOptionsRoads.frRoadsCoord.Handle.ToInt32
                Case 2
                    pageOptionsRoads.frRoadsVertical.Parent = TabStrip1
                    pageOptionsRoads.frRoadsVertical.Font = pointFont

                    TabStrip1.Item(4).Handle = pageOptionsRoads.frRoadsVertical.Handle.ToInt32

                Case 3
                    pageOptionsRoads.frRoadsCrossSections.Parent = TabStrip1
                    pageOptionsRoads.frRoadsCrossSections.Font = pointFont

                    TabStrip1.Item(4).Handle = pageOptionsRoads.frRoadsCrossSections.Handle.ToInt32
                    ' An empty string returned by RoadUserName disables the cross-section options,
                    ' and any other value enables them.
                    Dim name As String = ""
                    If RoadUserName(name) = "" Then
                        Cross_Section_Options_Enable(False)
                    Else
                        Cross_Section_Options_Enable(True)
                    End If
                    ' The two groups are exclusive: with OptDesign checked, ch1 to Ch3 are
                    ' disabled and ckbAddEarth is enabled, and otherwise the reverse.
                    If pageOptionsRoads.OptDesign.Checked Then
                        pageOptionsRoads.ch1.Enabled = False
                        pageOptionsRoads.Ch2.Enabled = False
                        pageOptionsRoads.Ch3.Enabled = False
                        pageOptionsRoads.ckbAddEarth.Enabled = True
                    Else
                        pageOptionsRoads.ch1.Enabled = True
                        pageOptionsRoads.Ch2.Enabled = True
                        pageOptionsRoads.Ch3.Enabled = True
                        pageOptionsRoads.ckbAddEarth.Enabled = False
                    End If
                Case 4
                    pageOptionsRoads.frRoadsEarthWorks.Parent = TabStrip1
                    pageOptionsRoads.frRoadsEarthWorks.Font = pointFont

                    TabStrip1.Item(4).Handle = pageOptionsRoads.frRoadsEarthWorks.Handle.ToInt32
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Uses the same hosting scheme as the roads handler, for pipes in tab item 6. Index 0 shows
    ''' layout, 1 crossings and 2 sections; any other index changes nothing, and exceptions are
    ''' discarded.
    ''' </summary>
    Private Sub cmbPipelinesCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPipelinesCategory.SelectedIndexChanged
        Dim pointFont As New System.Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 0, False)

        Try
            Select Case cmbPipelinesCategory.SelectedIndex
                Case 0
                    pageOptionsPipes.FramePipesLayout.Parent = TabStrip1
                    pageOptionsPipes.FramePipesLayout.Font = pointFont
                    TabStrip1.Item(6).Handle = pageOptionsPipes.FramePipesLayout.Handle.ToInt32
                Case 1
                    pageOptionsPipes.FramePipesCrossings.Parent = TabStrip1
                    pageOptionsPipes.FramePipesCrossings.Font = pointFont
                    TabStrip1.Item(6).Handle = pageOptionsPipes.FramePipesCrossings.Handle.ToInt32
                Case 2
                    pageOptionsPipes.FramePipesSections.Parent = TabStrip1
                    pageOptionsPipes.FramePipesSections.Font = pointFont
                    TabStrip1.Item(6).Handle = pageOptionsPipes.FramePipesSections.Handle.ToInt32
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Tab indices are 0 topography, 1 design, 2 earthworks, 3 general, 4 roads, 5 walls and 6
    ''' pipes. Tabs 2, 3 and 5 hide the category panel and host their single frame directly. The
    ''' others show their own category combo, and for roads and pipes setting SelectedIndex raises
    ''' the handlers above, which host the frame. WinForms does not raise SelectedIndexChanged when
    ''' the index is set to the value it already holds.
    ''' </summary>
    Private Sub TabStrip1_SelectedChanged(sender As Object, e As AxXtremeSuiteControls._DTabControlEvents_SelectedChangedEvent) Handles TabStrip1.SelectedChanged
        Dim pointFont As New System.Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 0, False)

        Select Case TabStrip1.Selected.Index
            Case 0


                ' The topography page is built and initialised only when its field is Nothing, so
                ' later visits reuse the same instance and its edits.
                If IsNothing(pageOptionsTopo) Then
                    pageOptionsTopo = New OptionsTopo
                    pageOptionsTopo.Initcontrols()
                End If

                panelCategory.Visible = True
                cmbDesignCategory.Visible = False
                cmbRoadsCategory.Visible = False
                cmbPipelinesCategory.Visible = False
                cmbTopoCategory.Visible = True
                ' The menu codes do not map to combo indices in numeric order: 301 gives 0, 303
                ' gives 1, 302 gives 2 and 300 gives 3. Any other code, including one from another
                ' tab, falls back to 0.
                Select Case Menu_Options_Selected
                    Case 301 : cmbTopoCategory.SelectedIndex = 0
                    Case 303 : cmbTopoCategory.SelectedIndex = 1
                    Case 302 : cmbTopoCategory.SelectedIndex = 2
                    Case 300 : cmbTopoCategory.SelectedIndex = 3
                    Case Else : cmbTopoCategory.SelectedIndex = 0
                End Select



                ' Tests the hundreds digit of the menu code. For 302, Int(3.02) is 3, so
                ' Select_Tab receives View_Option_Selectes. For 701, Int(7.01) is 7, so
                ' Select_Tab(300) runs and disables both the topography plane and line controls.
                If Int(Menu_Options_Selected / 100) = 3 Then
                    Select_Tab(View_Option_Selectes)
                Else
                    Select_Tab(300)
                End If

                ' blLoadTopo makes Load_Status_Topography run only on the first visit to this tab;
                ' later visits skip it.
                If Not blLoadTopo Then Load_Status_Topography() : blLoadTopo = True
            Case 1
                If IsNothing(pageOptionsDesign) Then
                    pageOptionsDesign = New OptionsDesign
                End If

                panelCategory.Visible = True
                cmbDesignCategory.Visible = True
                cmbRoadsCategory.Visible = False
                cmbTopoCategory.Visible = False
                cmbPipelinesCategory.Visible = False

                ' Design codes 400 to 404 map to indices 0 to 4 in the order shown, with unknown
                ' codes falling back to 0.
                Select Case Menu_Options_Selected
                    Case 401 : cmbDesignCategory.SelectedIndex = 0
                    Case 403 : cmbDesignCategory.SelectedIndex = 1
                    Case 402 : cmbDesignCategory.SelectedIndex = 2
                    Case 400 : cmbDesignCategory.SelectedIndex = 3
                    Case 404 : cmbDesignCategory.SelectedIndex = 4
                    Case Else : cmbDesignCategory.SelectedIndex = 0
                End Select

                ' Same hundreds-digit test as the topography case, using 4 for design codes. Any
                ' other code gives Select_Tab(400), which disables the design plane and line
                ' controls.
                If Int(Menu_Options_Selected / 100) = 4 Then
                    Select_Tab(View_Option_Selectes)
                Else
                    Select_Tab(400)
                End If

                If Not blLoadDesign Then Load_Status_Design() : blLoadDesign = True
            Case 2
                panelCategory.Visible = False
                If IsNothing(pageOptionsEarthworks) Then
                    pageOptionsEarthworks = New OptionsEarthworks
                End If

                ' Earthworks has one frame and no category combo, so the frame is hosted here
                ' directly in tab item 2.
                pageOptionsEarthworks.FrameEarthworks.Parent = TabStrip1
                pageOptionsEarthworks.FrameEarthworks.Font = pointFont

                TabStrip1.Item(2).Handle = (pageOptionsEarthworks.FrameEarthworks.Handle.ToInt32)

                If Not blLoadEarthworks Then Load_Status_Earthworks() : blLoadEarthworks = True
            Case 3
                panelCategory.Visible = False
                If IsNothing(pageOptionsGeneral) Then
                    pageOptionsGeneral = New OptionsGeneral
                End If

                pageOptionsGeneral.FrameGeneral.Parent = TabStrip1
                pageOptionsGeneral.FrameGeneral.Font = pointFont

                TabStrip1.Item(3).Handle = (pageOptionsGeneral.FrameGeneral.Handle.ToInt32)

                If Not blLoadGeneral Then Load_Status_General() : blLoadGeneral = True
            Case 4
                ' RoadHoriz is True only when the form was opened with menu code 701, which also
                ' selects roads category 0 below.
                If Menu_Options_Selected = 701 Then
                    RoadHoriz = True
                Else
                    RoadHoriz = False
                End If

                ' Both road pages are created and initialised together, and only when both fields
                ' are Nothing. If just one of them were Nothing, neither would be created.
                ' CloseAllPages clears both fields, so they are normally set or cleared as a pair.
                If IsNothing(pageOptionsRoads) And IsNothing(pageOptionsRoadsHorizontal) Then
                    pageOptionsRoadsHorizontal = New OptionsRoadsHorizontal
                    pageOptionsRoads = New OptionsRoads

                    pageOptionsRoads.InitControls()
                    pageOptionsRoadsHorizontal.InitControls()
                End If

                panelCategory.Visible = True
                cmbDesignCategory.Visible = False
                cmbRoadsCategory.Visible = True
                cmbTopoCategory.Visible = False
                cmbPipelinesCategory.Visible = False

                ' Codes 701 to 705 select roads categories 0 to 4; other codes select 0, the
                ' horizontal frame.
                Select Case Menu_Options_Selected
                    Case 701 : cmbRoadsCategory.SelectedIndex = 0
                    Case 702 : cmbRoadsCategory.SelectedIndex = 1
                    Case 703 : cmbRoadsCategory.SelectedIndex = 2
                    Case 704 : cmbRoadsCategory.SelectedIndex = 3
                    Case 705 : cmbRoadsCategory.SelectedIndex = 4
                    Case Else : cmbRoadsCategory.SelectedIndex = 0
                End Select

                If Not blLoadRoad Then Load_Status_Roads() : blLoadRoad = True
            Case 5
                panelCategory.Visible = False
                If IsNothing(pageOptionsWalls) Then
                    pageOptionsWalls = New OptionsWalls
                End If

                pageOptionsWalls.FrameWalls.Parent = TabStrip1
                pageOptionsWalls.FrameWalls.Font = pointFont

                TabStrip1.Item(5).Handle = (pageOptionsWalls.FrameWalls.Handle.ToInt32)

                If Not blLoadWalls Then Load_Status_Walls() : blLoadWalls = True
            Case 6
                ' The menu code is passed to Initcontrols only when the pipes page is created.
                ' Later visits reuse that first initialisation whatever the current code is.
                If IsNothing(pageOptionsPipes) Then
                    pageOptionsPipes = New OptionsPipes
                    pageOptionsPipes.Initcontrols(Menu_Options_Selected)
                End If

                panelCategory.Visible = True
                cmbDesignCategory.Visible = False
                cmbRoadsCategory.Visible = False
                cmbTopoCategory.Visible = False
                cmbPipelinesCategory.Visible = True

                ' Codes 901 to 903 select pipes categories 0 to 2; other codes select 0.
                Select Case Menu_Options_Selected
                    Case 901 : cmbPipelinesCategory.SelectedIndex = 0
                    Case 902 : cmbPipelinesCategory.SelectedIndex = 1
                    Case 903 : cmbPipelinesCategory.SelectedIndex = 2
                    Case Else : cmbPipelinesCategory.SelectedIndex = 0
                End Select

                If Not blLoadPipes Then Load_Status_Pipes() : blLoadPipes = True
        End Select

    End Sub

    ''' <summary>
    ''' Saves each section whose Save_Status flag is set, then closes the pages and the form.
    ''' Save_Status indices 0 to 4 follow the tab order, while index 5 saves pipes and index 6 saves
    ''' walls.
    ''' </summary>
    Private Sub cmd_ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_ok.Click

        If Save_Status(0) Then Save_Status_Topography()
        If Save_Status(1) Then Save_Status_Design()
        If Save_Status(2) Then Save_Status_Earthworks()
        If Save_Status(3) Then Save_Status_General()
        If Save_Status(4) Then Save_Status_Roads()
        If Save_Status(5) Then Save_Status_Pipes()
        If Save_Status(6) Then Save_Status_Walls()

        CloseAllPages()
        Close()
        Cursor.Current = Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Closes the pages and the form without calling any Save_Status_ routine, so unsaved edits on
    ''' the pages are discarded.
    ''' </summary>
    Private Sub cmd_Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd_Cancel.Click

        CloseAllPages()
        Close()
        Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Closes each page form that exists and sets its field to Nothing. The IsNothing checks in
    ''' TabStrip1_SelectedChanged then build fresh pages the next time a tab is shown. The blLoad
    ''' flags are not reset here.
    ''' </summary>
    Private Sub CloseAllPages()
        If Not IsNothing(pageOptionsTopo) Then pageOptionsTopo.Close() : pageOptionsTopo = Nothing
        If Not IsNothing(pageOptionsDesign) Then pageOptionsDesign.Close() : pageOptionsDesign = Nothing
        If Not IsNothing(pageOptionsEarthworks) Then pageOptionsEarthworks.Close() : pageOptionsEarthworks = Nothing
        If Not IsNothing(pageOptionsGeneral) Then pageOptionsGeneral.Close() : pageOptionsGeneral = Nothing
        If Not IsNothing(pageOptionsRoads) Then pageOptionsRoads.Close() : pageOptionsRoads = Nothing
        If Not IsNothing(pageOptionsRoadsHorizontal) Then pageOptionsRoadsHorizontal.Close() : pageOptionsRoadsHorizontal = Nothing
        If Not IsNothing(pageOptionsWalls) Then pageOptionsWalls.Close() : pageOptionsWalls = Nothing
        If Not IsNothing(pageOptionsPipes) Then pageOptionsPipes.Close() : pageOptionsPipes = Nothing
    End Sub

    ''' <summary>
    ''' Switches the plane and line controls of the topography or design page on or off by option
    ''' code. Code 302 enables only topography planes, 303 enables only topography lines, and 300
    ''' and 301 disable both; the 400 codes follow the same pattern for design. Other codes change
    ''' nothing. The 300 codes need pageOptionsTopo to exist and the 400 codes need
    ''' pageOptionsDesign. vlLoadOption is True only while the switching runs.
    ''' </summary>
    Private Sub Select_Tab(ByVal Load_Selected As Short)
        vlLoadOption = True
        Select Case Load_Selected
            Case 300, 301
                UnUsed_Topo_Planes()
                UnUsed_Topo_Lines()
            Case 302
                Used_Topo_Planes()
                UnUsed_Topo_Lines()
            Case 303
                Used_Topo_Lines()
                UnUsed_Topo_Planes()
            Case 400, 401, 404
                UnUsed_Design_Planes()
                UnUsed_Design_Lines()
            Case 402
                UnUsed_Design_Lines()
                Used_Design_Planes()
            Case 403
                UnUsed_Design_Planes()
                Used_Design_Lines()
        End Select
        vlLoadOption = False
    End Sub
    ''' <summary>
    ''' Disables every plane-related topography control, including unit entries 0 to 5 of AreaUnits
    ''' and 0 to 2 of DistanceUnits. The loop bounds assume the page has at least that many entries.
    ''' </summary>
    Private Sub UnUsed_Topo_Planes()
        pageOptionsTopo.ScalesTPlanes.Enabled = False
        pageOptionsTopo.Fcolor.Enabled = False
        pageOptionsTopo.Contours.Enabled = False
        pageOptionsTopo.Names.Enabled = False
        pageOptionsTopo.Area.Enabled = False
        pageOptionsTopo.Perimeter.Enabled = False
        pageOptionsTopo.Distances.Enabled = False
        pageOptionsTopo.Bearings.Enabled = False
        pageOptionsTopo.coor_names.Enabled = False
        pageOptionsTopo.Coor_elevations.Enabled = False
        pageOptionsTopo.Coor_circled.Enabled = False
        pageOptionsTopo.Coor_border.Enabled = False
        For i = 0 To 5
            pageOptionsTopo.AreaUnits(i).Enabled = False
        Next i

        For i = 0 To 2
            pageOptionsTopo.DistanceUnits(i).Enabled = False
        Next i
    End Sub
    ''' <summary>
    ''' Enables the same set of controls, with the same bounds, that UnUsed_Topo_Planes disables.
    ''' </summary>
    Private Sub Used_Topo_Planes()
        pageOptionsTopo.ScalesTPlanes.Enabled = True
        pageOptionsTopo.Fcolor.Enabled = True
        pageOptionsTopo.Contours.Enabled = True
        pageOptionsTopo.Names.Enabled = True
        pageOptionsTopo.Area.Enabled = True
        pageOptionsTopo.Perimeter.Enabled = True
        pageOptionsTopo.Distances.Enabled = True
        pageOptionsTopo.Bearings.Enabled = True
        pageOptionsTopo.coor_names.Enabled = True
        pageOptionsTopo.Coor_elevations.Enabled = True
        pageOptionsTopo.Coor_circled.Enabled = True
        pageOptionsTopo.Coor_border.Enabled = True
        For i = 0 To 5
            pageOptionsTopo.AreaUnits(i).Enabled = True
        Next i

        For i = 0 To 2
            pageOptionsTopo.DistanceUnits(i).Enabled = True
        Next i
    End Sub

    ''' <summary>
    ''' Disables the five line-style controls of the topography page; Used_Topo_Lines enables the
    ''' same five.
    ''' </summary>
    Private Sub UnUsed_Topo_Lines()
        pageOptionsTopo.Linetype.Enabled = False
        pageOptionsTopo.Linelayer.Enabled = False
        pageOptionsTopo.Linewidth.Enabled = False
        pageOptionsTopo.closed_Renamed.Enabled = False
        pageOptionsTopo.Break.Enabled = False
    End Sub
    Private Sub Used_Topo_Lines()
        pageOptionsTopo.Linetype.Enabled = True
        pageOptionsTopo.Linelayer.Enabled = True
        pageOptionsTopo.Linewidth.Enabled = True
        pageOptionsTopo.closed_Renamed.Enabled = True
        pageOptionsTopo.Break.Enabled = True
    End Sub

    ''' <summary>
    ''' Disables all eighteen plane-related controls on the design page.
    ''' </summary>
    Private Sub UnUsed_Design_Planes()
        pageOptionsDesign.DScalesTPlanes.Enabled = False
        pageOptionsDesign.DFcolor.Enabled = False
        pageOptionsDesign.DContours.Enabled = False
        pageOptionsDesign.DNames.Enabled = False
        pageOptionsDesign.DArea.Enabled = False
        pageOptionsDesign.DPerimeter.Enabled = False
        pageOptionsDesign.DDistances.Enabled = False
        pageOptionsDesign.DBearings.Enabled = False
        pageOptionsDesign.Dcoor_names.Enabled = False
        pageOptionsDesign.DCoor_elevations.Enabled = False
        pageOptionsDesign.DCoor_circled.Enabled = False
        pageOptionsDesign.DCoor_border.Enabled = False
        pageOptionsDesign.DCutvol.Enabled = False
        pageOptionsDesign.DFillvol.Enabled = False
        pageOptionsDesign.DshowContours.Enabled = False
        pageOptionsDesign.DCoor_topo.Enabled = False
        pageOptionsDesign.DCoor_Hintervals.Enabled = False
        pageOptionsDesign.Dlocation.Enabled = False

    End Sub
    ''' <summary>
    ''' Re-enables only the last six controls that UnUsed_Design_Planes disables, from DCutvol to
    ''' Dlocation. The first twelve, from DScalesTPlanes to DCoor_border, stay as they were, so
    ''' after code 402 they remain disabled.
    ''' </summary>
    Private Sub Used_Design_Planes()

        pageOptionsDesign.DCutvol.Enabled = True
        pageOptionsDesign.DFillvol.Enabled = True
        pageOptionsDesign.DshowContours.Enabled = True
        pageOptionsDesign.DCoor_topo.Enabled = True
        pageOptionsDesign.DCoor_Hintervals.Enabled = True
        pageOptionsDesign.Dlocation.Enabled = True
    End Sub

    ''' <summary>
    ''' Disables the five line-style controls of the design page, matching the set that
    ''' Used_Design_Lines enables.
    ''' </summary>
    Private Sub UnUsed_Design_Lines()
        pageOptionsDesign.DLinetype.Enabled = False
        pageOptionsDesign.DLinelayer.Enabled = False
        pageOptionsDesign.DLinewidth.Enabled = False
        pageOptionsDesign.Dclosed.Enabled = False
        pageOptionsDesign.DBreak.Enabled = False
    End Sub
    Private Sub Used_Design_Lines()
        pageOptionsDesign.DLinetype.Enabled = True
        pageOptionsDesign.DLinelayer.Enabled = True
        pageOptionsDesign.DLinewidth.Enabled = True
        pageOptionsDesign.Dclosed.Enabled = True
        pageOptionsDesign.DBreak.Enabled = True
    End Sub


End Class

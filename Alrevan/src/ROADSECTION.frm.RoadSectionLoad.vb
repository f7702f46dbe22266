' Builds and lays out the road cross-section form when it loads, and opens the project's ".rod"
' DAO database. Which of two modes it shows depends on SenderOfCross. Value 1 is cross-section
' editing with templates. Value 2 is extraction, which shows the TpDes/TpStruc grids, the Extract1
' panel and the drawing's CAD layers. Work runs in a fixed order: read the parameters, open the
' database and load the road lists, name the per-road layers, size the grids in twips, position
' the controls relative to each other, build the command bar, then apply the mode-specific setup.
' Errors go to L1, which logs them and resumes at the next statement, so a failing step does not
' stop the rest of the load.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Alrevan.ROADS
Imports Alrevan.SectionsLT
Imports Alrevan.MODULE11
Imports Alrevan.ModDraw
Imports Alrevan.somefunc
Imports Alrevan.SectionsRT
Imports VBClasses
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    Private Sub RoadSection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ywrite As Short
        Dim i As Short
        Dim wd As Short
        Dim wd2 As Short
        Dim w1, w2 As Short
        Dim ti As Short
        Dim d As Short
        Dim a As Short
        Dim Seli As Short
        Dim RRNAME As Short
        Dim baseTop As Short
        Dim X As Single
        Dim ipos As Integer
        Dim roads() As String
        Dim temp As Short
        Dim yghd As XtremeCommandBars.CommandBarControl
        Dim templates() As TemplLay
        Dim numtemplays As Short
        ' The form stays hidden and maximized while its controls are resized and moved. The flags
        ' reset here are read by the event handlers that the later steps trigger.
        Senders = 0
        Visible = False
        WindowState = System.Windows.Forms.FormWindowState.Maximized
        flagupd = True
        blAlignSectByRows = True
        ' From here on, any runtime error jumps to L1, which logs it and continues with the
        ' statement after the one that failed. Later steps therefore run even if an earlier one
        ' left state half set.
        On Error GoTo L1
        Dim parameters As GeneralParameters.Parameters
        ' Fills the parameters structure that is used below for TypicIndex, the current road index
        ' and name, and the scale index ScaTA. It is read again further down, after the layer
        ' setup.
        GlobalParams.generalParam.readparameters(parameters)
        INDEX6 = parameters.TypicIndex
        DesInsert.Visible = False
        Can5 = False
        cmbInsertLayersL.Visible = False
        cmbInsertLayersR.Visible = False
        ExistInsert.Visible = False
        StructInsert.Visible = False

        ColorLayerR.Visible = False
        ColorLayerL.Visible = False
        DesInsertR.Visible = False
        ExistInsertR.Visible = False
        StructInsertR.Visible = False
        ChangeLDitchInCross = False
        ChangeRDitchInCross = False
        FLAG10 = False
        'custom
        Toolbar6.AutoSize = False
        ' AutoSize is switched off while ImageScalingSize is changed and switched back on
        ' afterwards. Each strip then recomputes its size once, using the new icon size.
        Toolbar1.AutoSize = False
        Toolbar2.AutoSize = False
        Toolbar5.AutoSize = False
        Toolbar3.AutoSize = False
        ToolbarGuardrails.AutoSize = False
        ToolStrip1.AutoSize = False
        ToolStrip2.AutoSize = False
        ToolStrip3.AutoSize = False
        Toolbar6.ImageScalingSize = GlobalParams.imageScalingSize
        Toolbar1.ImageScalingSize = GlobalParams.imageScalingSize
        Toolbar2.ImageScalingSize = GlobalParams.imageScalingSize
        Toolbar5.ImageScalingSize = GlobalParams.imageScalingSize
        Toolbar3.ImageScalingSize = GlobalParams.imageScalingSize
        ToolbarGuardrails.ImageScalingSize = GlobalParams.imageScalingSize
        ToolStrip1.ImageScalingSize = GlobalParams.imageScalingSize
        ToolStrip2.ImageScalingSize = GlobalParams.imageScalingSize
        ToolStrip3.ImageScalingSize = GlobalParams.imageScalingSize


        Toolbar6.AutoSize = True
        Toolbar1.AutoSize = True
        Toolbar2.AutoSize = True
        Toolbar5.AutoSize = True
        Toolbar3.AutoSize = True
        ToolbarGuardrails.AutoSize = True
        ToolStrip1.AutoSize = True
        ToolStrip2.AutoSize = True
        ToolStrip3.AutoSize = True


        ModeboxEx.Font = GlobalParams.fontModeBox
        ' Every tool strip gets its own ToolStripOverride renderer instance, including the
        ' guardrails strip.
        Toolbar6.Renderer = New ToolStripOverride()
        Toolbar1.Renderer = New ToolStripOverride()
        Toolbar2.Renderer = New ToolStripOverride()
        Toolbar5.Renderer = New ToolStripOverride()
        Toolbar3.Renderer = New ToolStripOverride()
        ToolStrip1.Renderer = New ToolStripOverride()
        ToolStrip2.Renderer = New ToolStripOverride()
        ToolStrip3.Renderer = New ToolStripOverride()
        ToolbarGuardrails.Renderer = New ToolStripOverride()
        ' Err.Description is empty unless an earlier statement failed and was resumed past by L1.
        ' In that case the message of that error is logged here.
        Logger.LogInfo("cross section 0" & Err.Description)
        ' When neither flag is set, the road database is created first, then opened, and the road
        ' list for the active mode is refreshed. If neither road list has any item after that,
        ' DefaultRoad writes a default road into db.
        If FLAG1 = False And flagex3 = False Then
            Call CreateROADB()
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True

            Select Case SenderOfCross
                Case 2
                    Call UPDATERoadselect(Roadselect1)
                Case 1
                    Call UPDATERoadselect(Roadselect)
                Case Else
            End Select


            If Roadselect.Items.Count > 0 Or Roadselect1.Items.Count > 0 Then

            Else
                Call DefaultRoad(db, Me)
            End If
        Else

            ' In the other branch, the existing project file is opened only if it exists on disk.
            ' When it does not, ws and db keep whatever they held before this form loaded.
            If Dir((project & ".rod")) <> "" Then
                DbOpen = False
                ws = DAODBEngine_definst.Workspaces(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True

            End If
        End If
        ' GetAllRoads returns a 1-based array of road names and its count in temp. The junction
        ' table for each road is indexed by the name without its first character. For example, a
        ' name "R3" uses index "3".
        Call GetAllRoads(roads, temp)
        For ywrite = 1 To temp
            Call GetCCJunctions(RJunctions(Mid(roads(ywrite), 2)), roads(ywrite))
        Next
        ' Deletes a previous long1.dxf from the application folder so that later exports start
        ' without a leftover file.
        If Dir(AppPath + "\long1.dxf") <> "" Then
            Kill((AppPath + "\long1.dxf"))
        End If

        CurrentRoad = parameters.CurrentRoad1
        currentroadname = parameters.currentroadname


        ' Each selected road gets its own block of Rod_Lr layer slots, starting at RoadsLayer +
        ' (Seli - 1) * Rod_Lr. Each name is the base name from the first block with its last
        ' character dropped and the road number appended. For example, with RoadsLayer = 10 and
        ' Rod_Lr = 3, road 2 fills slots 12 to 14, and a base name "EDGE1" becomes "EDGE2". Only
        ' the first slot of each block receives the ScaTA scale index.
        Select Case SenderOfCross
            Case 1
                If Roadselect.Items.Count > 0 Then
                    For Seli = 1 To Roadselect.Items.Count
                        For a = 0 To Rod_Lr - 1
                            RRNAME = RoadsLayer + ((Seli * Rod_Lr) - Rod_Lr)
                            protocol(RRNAME + a) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + a), Len(layersNamesGlobal(RoadsLayer + a)) - 1)) & Seli
                            layersNamesGlobal(RRNAME + a) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + a), Len(layersNamesGlobal(RoadsLayer + a)) - 1)) & Seli
                        Next a
                        layersScaleIndex(RoadsLayer + ((Seli * Rod_Lr) - Rod_Lr)) = parameters.ScaTA
                    Next
                End If
            Case 2
                If Roadselect1.Items.Count > 0 Then
                    For Seli = 1 To Roadselect1.Items.Count
                        For a = 0 To Rod_Lr - 1
                            RRNAME = RoadsLayer + ((Seli * Rod_Lr) - Rod_Lr)
                            protocol(RRNAME + a) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + a), Len(layersNamesGlobal(RoadsLayer + a)) - 1)) & Seli
                            layersNamesGlobal(RRNAME + a) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + a), Len(layersNamesGlobal(RoadsLayer + a)) - 1)) & Seli
                        Next a
                        layersScaleIndex(RoadsLayer + ((Seli * Rod_Lr) - Rod_Lr)) = parameters.ScaTA
                    Next
                End If
            Case Else
        End Select
        ' CurrentRoad is used directly as a zero-based list index, so it must be smaller than the
        ' number of items in Roadselect.
        If Roadselect.Items.Count > 0 Then Roadselect.SelectedIndex = CurrentRoad

        Call AddTosmooth()
        Call AddToDBClot()


        Call CreateWaAttach(Globalvalue)

        ' Column 2 takes the grid width, converted from pixels at 15 twips per pixel, minus column
        ' 1, so the two columns fill the grid.
        SectionsList.ColWidth(2) = SectionsList.width * 15 - SectionsList.ColWidth(1)
        SectionsList.Redraw = True
        Basin.Redraw = True
        Structure_Renamed.Redraw = True
        Cursor.Current = Cursors.WaitCursor
        GlobalParams.generalParam.readparameters(parameters)
        Call ReadCOLOReS(Color8)
        ' When all three stored colors are zero or all three are 255, every color is replaced by
        ' its default. The single checks after that catch any one value that is still 0 or 255.
        ' For example, DL = 0 with GL = 100 changes only DL. The corrected set is written back so
        ' the next load reads the same values.
        If Color8.DL = 0 And Color8.GL = 0 And Color8.sl = 0 Or _
                Color8.DL = 255 And Color8.GL = 255 And Color8.sl = 255 Then
            Color8.DL = 255
            Color8.GL = 16711680
            Color8.sl = 65280
        End If
        If Color8.DL = 0 Or Color8.DL = 255 Then Color8.DL = 255
        If Color8.GL = 0 Or Color8.GL = 255 Then Color8.GL = 16711680
        If Color8.sl = 0 Or Color8.sl = 255 Then
            Color8.sl = 65280
        End If
        Call WriteColoreS(Color8)

        ' The drawing area takes 54 percent of the client height. The vertical scrollbar sits
        ' immediately to its right, and the horizontal scrollbar and the corner box sit
        ' immediately below it.
        Pic.Height = Me.ClientRectangle.Height * 0.54
        'Finding Picturebox & scrolbars diminsions
        Pic.Top = 24
        VScroll1.Top = Pic.Top
        VScroll1.Height = Me.ClientRectangle.Height * 0.54
        VScroll1.Left = Pic.width
        Pic.Height = VScroll1.Height
        HScroll1.width = Pic.width - 6
        HScroll1.Left = 6

        CornerBoxPicture.Left = VScroll1.Left
        CornerBoxPicture.Top = VScroll1.Height + 24
        HScroll1.Top = CornerBoxPicture.Top

        ' Every side grid is given the width of Exist so that the column fractions below produce
        ' the same layout in each grid. Util is made 55 pixels wider for its extra columns.
        Structure_Renamed.Width = Exist.Width
        Pavement.Width = Exist.Width
        Pavement.Width = Exist.Width
        Basin.Width = Exist.Width
        Berma1.Width = Exist.Width
        Beside1.Width = Exist.Width
        SideSlope.Width = Exist.Width
        Util.Width = Exist.Width + 55
        ExistInsert.Width = Exist.Width
        Basin.Width = Exist.Width
        Land.Width = Exist.Width
        DesInsert.Width = Basin.Width
        StructInsert.Width = Structure_Renamed.Width
        ExistInsert.Top = Exist.Top
        ExistInsertR.Width = Exist.Width
        DesInsertR.Width = Basin.Width
        DesInsertR.Top = Basin.Top
        StructInsertR.Width = Structure_Renamed.Width
        StructInsertR.Top = Structure_Renamed.Top

        RoadSectionsList1.Left = Me.ClientRectangle.Width - RoadSectionsList1.width - 6
        RoadSectionsList1.BringToFront()

        'Berma1&&Beside1-------------------------------------

        w1 = Berma1.Width / Berma1.DeviceDpi * 1440
        'Find each cells diminsions in Berma1
        Berma1.ColWidth(0) = w1 * 0.14
        ' w1, computed just above, is the grid width in twips: pixels divided by DPI times 1440.
        ' At 300 pixels and 96 DPI that is 4500, so column 0 gets 630 and columns 1 to 3 get 1305
        ' each. Because w1 is a Short, a width above 32767 twips raises an overflow, which L1 logs
        ' and skips.
        Berma1.ColWidth(1) = w1 * 0.29
        Berma1.ColWidth(2) = w1 * 0.29
        Berma1.ColWidth(3) = w1 * 0.29
        ' In rows 1 and 4, the label column gets the shaded background and the value cells get a
        ' dash placeholder. The same pattern is repeated for Beside1 and EdgeSlopes.
        Berma1.col = 0
        Berma1.row = 1
        Berma1.CellBackColor = ColorTranslator.FromOle(13681089)
        Berma1.col = 1
        Berma1.Text = "       ----  "
        Berma1.col = 2
        Berma1.Text = "       ----  "
        Berma1.col = 3
        Berma1.Text = "       ----  "
        Berma1.col = 0
        Berma1.row = 4
        Berma1.CellBackColor = ColorTranslator.FromOle(13681089)
        Berma1.col = 1
        Berma1.Text = "       ----  "
        Berma1.col = 2
        Berma1.Text = "       ----  "
        Berma1.col = 3
        Berma1.Text = "       ----  "

        w1 = Beside1.Width / Beside1.DeviceDpi * 1440
        'Find each cells diminsions in Beside1
        Beside1.ColWidth(0) = w1 * 0.05
        Beside1.ColWidth(1) = w1 * 0.24
        Beside1.ColWidth(2) = w1 * 0.24
        Beside1.ColWidth(3) = w1 * 0.24
        Beside1.ColWidth(4) = w1 * 0.24
        Beside1.col = 0
        Beside1.row = 1
        Beside1.CellBackColor = ColorTranslator.FromOle(13681089)
        Beside1.col = 1
        Beside1.Text = "       ----  "
        Beside1.col = 2
        Beside1.Text = "       ----  "
        Beside1.col = 3
        Beside1.Text = "       ----  "
        Beside1.col = 4
        Beside1.Text = "       ----  "
        Beside1.col = 0
        Beside1.row = 4
        Beside1.CellBackColor = ColorTranslator.FromOle(13681089)
        Beside1.col = 1
        Beside1.Text = "       ----  "
        Beside1.col = 2
        Beside1.Text = "       ----  "
        Beside1.col = 3
        Beside1.Text = "       ----  "
        Beside1.col = 4
        Beside1.Text = "       ----  "

        w1 = EdgeSlopes.Width / EdgeSlopes.DeviceDpi * 1440
        'Find each cells diminsions in EdgeSlopes
        EdgeSlopes.ColWidth(0) = w1 * 0.25
        EdgeSlopes.ColWidth(1) = w1 * 0.25
        EdgeSlopes.ColWidth(2) = w1 * 0.25
        EdgeSlopes.ColWidth(3) = w1 * 0.25
        EdgeSlopes.col = 0
        EdgeSlopes.row = 1
        EdgeSlopes.CellBackColor = ColorTranslator.FromOle(13681089)
        EdgeSlopes.col = 1
        EdgeSlopes.Text = "       ----  "
        EdgeSlopes.col = 2
        EdgeSlopes.Text = "       ----  "
        EdgeSlopes.col = 3
        EdgeSlopes.Text = "       ----  "
        EdgeSlopes.col = 0
        EdgeSlopes.row = 4
        EdgeSlopes.CellBackColor = ColorTranslator.FromOle(13681089)
        EdgeSlopes.col = 1
        EdgeSlopes.Text = "       ----  "
        EdgeSlopes.col = 2
        EdgeSlopes.Text = "       ----  "
        EdgeSlopes.col = 3
        EdgeSlopes.Text = "       ----  "
        'Exist----------------------------------------------------------------------------------------
        'find original width of flexgrid ,and set diminsions to difrent flexgrids based on original width 
        w1 = Exist.Width / Exist.DeviceDpi * 1440
        ' w1, w2, wd and wd2 hold the twip widths of Exist, Basin, Structure_Renamed and Wwidth.
        ' The insert grids on both sides reuse these values, so each matches the grid it overlays.
        w2 = Basin.Width / Basin.DeviceDpi * 1440
        wd = Structure_Renamed.Width / Structure_Renamed.DeviceDpi * 1440
        wd2 = Wwidth.Width / Wwidth.DeviceDpi * 1440


        Exist.ColWidth(0) = w1 * 0.2
        Exist.ColWidth(1) = w1 * 0.4
        Exist.ColWidth(2) = w1 * 0.4

        'Basin
        Basin.ColWidth(0) = w2 * 0.1
        Basin.ColWidth(1) = w2 * 0.2
        Basin.ColWidth(2) = w2 * 0.2
        Basin.ColWidth(3) = w2 * 0.2
        Basin.ColWidth(4) = w2 * 0.3

        'Structure_
        Structure_Renamed.ColWidth(0) = wd * 0.1
        Structure_Renamed.ColWidth(1) = wd * 0.2
        Structure_Renamed.ColWidth(2) = wd * 0.2
        Structure_Renamed.ColWidth(3) = wd * 0.2
        Structure_Renamed.ColWidth(4) = wd * 0.3

        'ExistInsert
        ExistInsert.ColWidth(0) = w1 * 0.2
        ExistInsert.ColWidth(1) = w1 * 0.4
        ExistInsert.ColWidth(2) = w1 * 0.4

        'DesInsert
        DesInsert.ColWidth(0) = w2 * 0.1
        DesInsert.ColWidth(1) = w2 * 0.3
        DesInsert.ColWidth(2) = w2 * 0.3
        DesInsert.ColWidth(3) = w2 * 0.3
        'StructInsert
        StructInsert.ColWidth(0) = wd * 0.1
        StructInsert.ColWidth(1) = wd * 0.3
        StructInsert.ColWidth(2) = wd * 0.3
        StructInsert.ColWidth(3) = wd * 0.3

        ExistInsertR.ColWidth(0) = w1 * 0.2
        ExistInsertR.ColWidth(1) = w1 * 0.4
        ExistInsertR.ColWidth(2) = w1 * 0.4

        DesInsertR.ColWidth(0) = w2 * 0.1
        DesInsertR.ColWidth(1) = w2 * 0.3
        DesInsertR.ColWidth(2) = w2 * 0.3
        DesInsertR.ColWidth(3) = w2 * 0.3

        StructInsertR.ColWidth(0) = wd * 0.1
        StructInsertR.ColWidth(1) = wd * 0.3
        StructInsertR.ColWidth(2) = wd * 0.3
        StructInsertR.ColWidth(3) = wd * 0.3


        ' Column 0 of Wwidth keeps its default width. Columns 1 to 3 share the measured width in
        ' the ratio 30:35:35.
        Wwidth.ColWidth(1) = wd2 * 0.3
        Wwidth.ColWidth(2) = wd2 * 0.35
        Wwidth.ColWidth(3) = wd2 * 0.35

        Land.ColWidth(0) = w1 * 0.25
        Land.ColWidth(1) = w1 * 0.38
        Land.ColWidth(2) = w1 * 0.38

        w1 = Util.Width / Util.DeviceDpi * 1440
        'find each cells diminsions in Util
        Util.ColWidth(0) = w1 * 0.06
        Util.ColWidth(1) = w1 * 0.3
        Util.ColWidth(2) = w1 * 0.11
        ' Columns 3 to 5 of Util copy the width of column 2, giving four equal 11 percent columns.
        Util.ColWidth(3) = Util.ColWidth(2)
        Util.ColWidth(4) = Util.ColWidth(2)
        Util.ColWidth(5) = Util.ColWidth(2)
        Util.ColWidth(6) = w1 * 0.21



        'Width of Pavement Box

        'Find each cells diminsions in Pavement
        Pavement.ColWidth(0) = 15 * (Exist.width \ 10) * 1.2
        ' Pavement widths come from the pixel width of Exist in steps of ten pixels, using 15
        ' twips per pixel. With a width of 200, 200 \ 10 = 20, so column 0 is 15 * 20 * 1.2 = 360
        ' twips.
        Pavement.ColWidth(1) = 15 * (Exist.width \ 10) * 1.7
        Pavement.ColWidth(2) = 15 * (Exist.width \ 10) * 2.6
        Pavement.ColWidth(3) = 15 * (Exist.width \ 10) * 2.1
        Pavement.ColWidth(4) = 15 * (Exist.width \ 10) * 2.5

        'Width of SideSlope

        w1 = SideSlope.Width / SideSlope.DeviceDpi * 1440
        'Find each cells diminsions in SideSlope
        SideSlope.ColWidth(0) = w1 * 0.25
        SideSlope.ColWidth(1) = w1 * 0.19
        SideSlope.ColWidth(2) = w1 * 0.19
        SideSlope.ColWidth(3) = w1 * 0.19
        SideSlope.ColWidth(4) = w1 * 0.19

        ' Every one of rows 1 to 8 in the slope grid starts with the ratio prefix "1:". Wwidth
        ' rows 1 to 3 are numbered 1 to 3.
        For ywrite = 1 To 8
            SdFlexGrid1.TextMatrix(ywrite, 0) = "1:"
        Next ywrite
        For ywrite = 1 To 3
            Wwidth.TextMatrix(ywrite, 0) = ywrite
        Next ywrite


        ' baseTop is the first vertical position below the horizontal scrollbar. The frame and the
        ' left and right type lists are stacked from it, and the type lists also leave room for
        ' CoordCrossFrame.
        baseTop = HScroll1.Top + HScroll1.Height + (sheight * 1.33)
        frame1.Top = baseTop + 74 + (sheight * 1.33)
        LeftT.Top = baseTop + 37 + (sheight * 1.33) + CoordCrossFrame.Height
        RightT.Top = LeftT.Top
        ColorLayerL.Top = LeftT.Top
        ColorLayerR.Top = RightT.Top

        ' LeftTTop and RightTTOP keep these positions for later use. The grids below are placed
        ' from LeftTTop rather than from LeftT.Top.
        LeftTTop = LeftT.Top

        RightTTOP = RightT.Top

        Name1.Top = Label1.Top
        LeftT.width = Exist.width * 0.62
        RightT.width = Exist.width * 0.62
        cmbInsertLayersR.Top = RightT.Top
        cmbInsertLayersR.width = Exist.width * 0.3
        ' Each insert-layer combo starts at the right edge of its type list plus 7.5 percent of
        ' the Exist width. The color picker for the same side sits 6.33 pixels to the right of
        ' that edge.
        cmbInsertLayersR.Left = (RightT.Left + RightT.width) + (Exist.width * 0.075)

        ColorLayerR.Left = (RightT.Left + RightT.width) + 6.33
        ColorLayerR.Top = (RightT.Top) + 1.33
        cmbInsertLayersL.Top = LeftT.Top
        cmbInsertLayersL.width = Exist.width * 0.3
        cmbInsertLayersL.Left = (LeftT.Left + LeftT.width) + (Exist.width * 0.075)

        ColorLayerL.Left = (LeftT.Left + LeftT.width) + 6.33
        ColorLayerL.Top = LeftT.Top + 1.33
        Refresh()
        ' Can5 was set False at the start, so this early return happens only if something run
        ' since then set it. In that case the remaining layout and toolbar setup are skipped.
        If Can5 = True Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        Name1.Left = Label1.Left + Label1.Width + (swidth * 0.66)
        LeftSl1.Top = LeftTTop + LeftT.Height + (sheight * 2)
        LeftSl2.Top = LeftTTop + LeftT.Height + (sheight * 2)
        Ti3.Top = LeftTTop + LeftT.Height + (sheight * 2)
        Ti5.Top = Ti3.Top
        TYLEFT.Top = LeftTTop + LeftT.Height + (sheight * 2)

        ' Exist sits just below the left slope control. All the other data grids are then aligned
        ' to its top, and the right-side controls sit below its bottom.
        Exist.Top = LeftSl1.Top + LeftSl1.Height + (sheight * 0.2)

        ExistLayerSL.Top = LeftTTop + LeftT.Height + (sheight * 2)
        ExistLayerSR.Top = Exist.Top + Exist.Height + (0.66 * sheight)


        ExistLayerSLR.Top = LeftTTop + LeftT.Height + (sheight * 2)
        ExistLayerSRR.Top = Exist.Top + Exist.Height + (0.66 * sheight)

        ExistInsert.Top = Exist.Top
        Land.Top = Exist.Top
        Basin.Top = Exist.Top
        Structure_Renamed.Top = Exist.Top
        Pavement.Top = Exist.Top
        Berma1.Top = Exist.Top
        Beside1.Top = Exist.Top
        RightSl1.Top = Exist.Top + Exist.Height + (0.66 * sheight)
        EdgeSlopes.Top = Exist.Top

        RightSl2.Top = Exist.Top + Exist.Height + (0.66 * sheight)
        RightSl1.SendToBack()
        TYRIGHT.Top = Exist.Top + Exist.Height + (0.66 * sheight)
        Structure_Renamed.Top = Exist.Top
        Pavement.Top = Structure_Renamed.Top

        Buttons1.Top = Exist.Top
        Buttons2.Top = Exist.Top


        ' Line4 is a vertical divider at the middle of the area left of RoadSectionsList1. The
        ' left-side button column starts at the form edge, and the right-side column starts just
        ' past the divider.
        Line4.Y1 = Pic.Height
        Line4.X1 = (Me.width - RoadSectionsList1.width) / 2
        Line4.X2 = Line4.X1
        Line4.Y2 = 1526

        Refresh()
        Buttons1.Left = (7)
        Buttons2.Left = Line4.X1 + (6.6)
        Butto1 = Buttons1.Width + (6.6)
        ' Butto1 and Butto2 are the x offsets after each button column, and the right-side grids
        ' are placed from them. For example, with X1 = 500, a button width of 30 and swidth = 10,
        ' Butto2 = 30 + 500 + 33 + 6.6 = 569.6, so Basin.Left is 576.2.
        Butto2 = Buttons2.Width + (Line4.X1) + (3.3 * swidth) + (6.6)

        Basin.Left = Butto2 + (0.66 * swidth)
        ' The drawing area is narrowed so that it and its vertical scrollbar end just left of
        ' RoadSectionsList1. The scrollbars and the corner box are then realigned to the new
        ' width.
        Pic.Width = RoadSectionsList1.Left - VScroll1.width - 6.6
        VScroll1.Left = Pic.width
        HScroll1.width = Pic.width - 6.6
        HScroll1.Left = 7
        CornerBoxPicture.Left = VScroll1.Left
        CornerBoxPicture.Top = VScroll1.Height + 24
        Structure_Renamed.Left = Butto2 + (0.66 * swidth)
        Basin.Left = Butto2 + (0.66 * swidth)
        Exist.Left = 0.66 * swidth
        Pavement.Left = 0.66 * swidth

        SideSlope.Top = Exist.Top + Left55.Height
        Util.Top = Exist.Top

        Left55.Top = SideSlope.Top - Left55.Height + 0.86
        Right55.Top = Left55.Top
        Max5.Top = Right55.Top
        Call Order5()

        Land.TextMatrix(1, 0) = "Parcel No"
        Land.TextMatrix(2, 0) = "Development Elev."
        Land.TextMatrix(3, 0) = "Earthworks Elev."

        RightT.Left = Basin.Left
        RightTLeft = Basin.Left

        RightT.Left = Basin.Left
        LeftT.Left = Butto1 + (1.2 * swidth)
        X = Butto1 + (1.2 * swidth)
        LeftTLeft = X
        frame1.Left = LeftT.width + LeftTLeft + (1 * swidth)
        ' The left list starts on its first entry and the right list on its second.
        LeftT.SelectedIndex = 0
        RightT.SelectedIndex = 1

        LeftSl1.Top = LeftSl2.Top
        Ti3.Top = LeftSl1.Top
        Ti5.Top = Ti3.Top

        Call Fillnums()
        Call Fillnum10(Util)

        ' These grids are scrolled so that row 38 is the first visible row.
        Structure_Renamed.TopRow = 38
        Exist.TopRow = 38
        Exist.TopRow = 38
        Basin.TopRow = 38
        Pavement.TopRow = 38
        Call GetLayersRoad(Globalvalue)
        ' The right-list handler is called directly after GetLayersRoad, so it runs with the
        ' layers just read for the current road.
        Call RightT_SelectedIndexChanged(RightT, New System.EventArgs())
        Select Case SenderOfCross
            ' In extraction mode, the closure, insert and slope editors are hidden, and the whole
            ' edit grid set is replaced by the TpStruc and TpDes template grids. TpStruc goes on
            ' the left button column and TpDes on the right. The Extract1 panel takes the place of
            ' the section list.
            Case 2
                Closure.Visible = False
                FrClose.Visible = False
                ClosureR.Visible = False
                FrCloseR.Visible = False
                cmbInsertLayersL.Visible = False
                cmbInsertLayersR.Visible = False
                ExistInsert.Visible = False
                StructInsert.Visible = False
                ColorLayerR.Visible = False
                ColorLayerL.Visible = False
                ExistLayerSR.Visible = False
                ExistLayerSL.Visible = False
                ExistLayerSLR.Visible = False
                ExistLayerSRR.Visible = False
                DesInsertR.Visible = False
                ExistInsertR.Visible = False
                StructInsertR.Visible = False
                TpDes.TopRow = 38


                TpStruc.TopRow = 38
                LeftSl2.Visible = False
                LeftSl2.Top = 1333
                RightSl2.Top = 1333
                LeftSl1.Top = 1333

                RightSl1.Top = 1333
                RightSl2.Top = 1333
                Ti3.Top = 1333
                Ti5.Top = Ti3.Top
                RightSl2.Visible = False
                RightSl1.Visible = False
                LeftSl1.Visible = False
                LeftSl2.Visible = False

                TpDes.width = Exist.width
                TpStruc.width = Exist.width
                LeftT.Enabled = False
                RightT.Enabled = False
                Extract1.Left = Me.ClientRectangle.Width - Extract1.width - 6.6
                Extract1.BringToFront()
                Extract1.Visible = True
                RoadSectionsList1.Visible = False
                ''''''''''''''''''''
                TYLEFT1.Visible = True
                TYRIGHT1.Visible = True
                TYLEFT1.Left = Butto1 + (0.66 * swidth)
                TYLEFT1.Top = LeftTTop + LeftT.Height + (sheight * 2)
                TYRIGHT1.Left = Butto1 + (0.66 * swidth)
                TYRIGHT1.Top = Exist.Top + Exist.Height + (0.66 * sheight)

                TpStruc.Left = Butto1 + (0.66 * swidth)
                TpStruc.Visible = True
                TpStruc.Redraw = True
                TpStruc.BringToFront()
                TYLEFT.Visible = True
                TYRIGHT.Visible = True

                TYLEFT.Left = Butto2 + (0.66 * swidth)
                TYLEFT.Top = LeftTTop + LeftT.Height + (sheight * 2)
                TYRIGHT.Left = Butto2 + (0.66 * swidth)
                TYRIGHT.Top = Exist.Top + Exist.Height + (0.66 * sheight)
                TYLEFT.BringToFront()
                TYRIGHT.BringToFront()

                TpDes.Left = Butto2 + (swidth * 0.66)
                TpDes.Visible = True
                LeftSl2.Visible = True

                Ti3.Visible = True
                Ti5.Visible = True
                Ti3.Left = TpDes.Left
                Ti5.Left = TpStruc.Left
                Ti3.Top = HScroll1.Top + HScroll1.Height + Ti3.Height + (sheight * 1.33) + 10
                Ti5.Top = Ti3.Top

                Ti3.BringToFront()
                Ti5.BringToFront()
                TpDes.BringToFront()


                TpStruc.width = Structure_Renamed.width + 150
                TpDes.width = TpStruc.width
                TpStruc.Top = Exist.Top
                TpDes.Top = Exist.Top
                RightT.Enabled = False
                LeftT.Enabled = False
                RightT.Visible = False
                LeftT.Visible = False
                Structure_Renamed.Visible = False
                Basin.Visible = False
                Exist.Visible = False
                Pavement.Visible = False
                Berma1.Visible = False
                Util.Visible = False
                Beside1.Visible = False
                SideSlope.Visible = False
                Land.Visible = False


                Call UPDATERoadselect(Roadselect1)

                CurrentRoad = parameters.CurrentRoad1
                currentroadname = parameters.currentroadname
                ' A non-zero item count counts as True here. The stored CurrentRoad becomes the
                ' selected index and must be within the list.
                If Roadselect1.Items.Count Then Roadselect1.SelectedIndex = CurrentRoad
                RestoreACADWindow(100)
                On Error GoTo L1
                Cursor.Current = Cursors.WaitCursor
                RefreshForm()
                RestoreACADWindow(0)
                ' From here to the end of the method, errors are ignored without logging, because
                ' this overrides the jump to L1 set earlier.
                On Error Resume Next
                Err.Clear()
                ' The layer names of the active CAD drawing fill both layer lists, using the
                ' BricsCAD document or the AutoCAD application depending on BricscadVersion.
                ' LayersNamearr is filled only in the AutoCAD branch.
                If BricscadVersion Then
                    For i = 0 To icadDoc.Layers.count - 1
                        lc.Items.Add(icadDoc.Layers.Item(i).Name)
                        cmbLayersName.Items.Add(icadDoc.Layers.Item(i).Name)
                    Next

                Else
                    ReDim LayersNamearr(acadapp.ActiveDocument.Layers.count - 1)
                    For i = 0 To acadapp.ActiveDocument.Layers.count - 1
                        LayersNamearr(i) = acadapp.ActiveDocument.Layers(i).Name
                        cmbLayersName.Items.Add(acadapp.ActiveDocument.Layers(i).Name)
                        lc.Items.Add(acadapp.ActiveDocument.Layers(i).Name)
                    Next i
                End If
                ModeboxEx.SetSelected(0, True)
                Cursor.Current = Cursors.Default
                lc.SelectedIndex = 0
                RestoreACADWindow(0)
                CurrentRoad = parameters.CurrentRoad1
                currentroadname = parameters.currentroadname
                If Roadselect1.Items.Count Then Roadselect1.SelectedIndex = CurrentRoad

                ' The extraction command bar is created here. Items 1, 2 and 5 of the first two
                ' tool strips are hidden because they do not apply in this mode.
                ToolBar = CommandBars1.Add("Roads Extract", XtremeCommandBars.XTPBarPosition.xtpBarTop)
                Toolbar1.Items(1).Visible = False
                Toolbar1.Items(2).Visible = False
                Toolbar1.Items(5).Visible = False
                Toolbar2.Items(1).Visible = False
                Toolbar2.Items(2).Visible = False
                Toolbar2.Items(5).Visible = False

            Case 1
                ' Cross-section mode shows the closure editors and the section list and hides the
                ' extraction controls. Templates are loaded into the layer grids only when
                ' GetTemplates reports at least one.
                flagex2 = False
                Closure.Visible = True
                FrClose.Visible = True
                ClosureR.Visible = True
                FrCloseR.Visible = True
                LoadSection = True
                Left8.Top = SideSlope.Top - Left8.Height - 5
                Right8.Top = Left8.Top
                TYLEFT1.Visible = False
                TYRIGHT1.Visible = False
                LeftSl2.Visible = True
                RoadSectionsList1.Visible = True
                Extract1.Visible = False


                Ti3.Visible = False
                Ti5.Visible = False
                Call GetTemplates(templates, numtemplays)
                If numtemplays > 0 Then Call FillStrLay(templates, numtemplays)

                ToolBar = CommandBars1.Add("Roads Cross sections", XtremeCommandBars.XTPBarPosition.xtpBarTop)
        End Select
        CommandBars1.VisualTheme = CType(15, XtremeCommandBars.XTPVisualTheme)
        Call SetCommnandBarIconsSize(CommandBars1)
        ' Each Add call passes the control type, a numeric control id and a caption. Setting
        ' BeginGroup on a control draws a separator before it.
        With ToolBar.Controls
            .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 11, "&Save project", -1, False)
            yghd = .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 22, "&Frames division", -1, False)
            yghd.BeginGroup = True
            yghd = .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 20, "&Zoom extents", -1, False)
            yghd.BeginGroup = True
            yghd = .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 23, "&Layers Colors", -1, False)
        End With
        CommandBars1.Icons = imlToolbarIcons4.Icons

        CoordCrossFrame.Top = (HScroll1.Top + HScroll1.Height) + 0.5

        ToolFrame.Top = 0
        ToolFrame.Left = 7

        Select Case SenderOfCross
            Case 2
                ' Extraction mode loads its command bar layout under the key "extract" and hides
                ' the third and fourth toolbar controls. It also shrinks the color panel to the
                ' design and structure buttons.
                CommandBars1.LoadCommandBars("AlreVan", "AlreVan2004", "extract")
                ToolBar.Controls(3).Visible = False
                ToolBar.Controls(4).Visible = False
                PanelColors.Height = 70
                PanelColors.Location = New Point(50, 27)
                Label71.Visible = False
                btnColorExisting.Visible = False
                Label72.Location = New Point(17, 21)
                Label73.Location = New Point(17, 43)
                btnColorDesign.Location = New Point(100, 21)
                btnColorStructure.Location = New Point(100, 43)
                ' A parameterized DAO query selects the roadslist row for the road named in
                ' Globalvalue. This means the road name is never inserted into the SQL text.
                Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select * from roadslist  where road=pRoad")
                qd.Parameters("pRoad").Value = Globalvalue
                Dim rd As DAO.Recordset = qd.OpenRecordset()
                Dim recstr As String
                If IsDBNull(rd.Fields("ExtractLayer").Value) = False Then
                    recstr = rd.Fields("ExtractLayer").Value
                End If
                ' ExtractLayer is a comma-separated list of layer names. Each name that ends with
                ' a comma selects the lc item with the same trimmed text. For example, with
                ' "A,B,", the comma at position 2 selects "A" and the comma at 4 selects "B". A
                ' trailing name with no comma after it is not matched. When the field is null,
                ' recstr stays empty and nothing is selected.
                For ti = 1 To Len(recstr)
                    If Mid$(recstr, ti, 1) = "," Then
                        For d = 0 To lc.Items.Count - 1
                            If Trim$( _
                            VB6.GetItemString(lc, d)) = Trim$( _
                            Mid$(recstr, ipos + 1, ti - ipos - 1)) Then
                                lc.SetSelected(CInt(d), True)
                            End If
                        Next
                        ipos = ti
                    End If
                Next ti
                rd.Close()
                qd.Close()

            Case Else
                CommandBars1.LoadCommandBars("AlreVan", "AlreVan2004", "cross")

        End Select

        CommandBars1(2).Visible = True

        CommandBars1.ActiveMenuBar.Visible = False

        Me.BringToFront()

        Exist.Redraw = True
        Basin.Redraw = True
        Structure_Renamed.Redraw = True
        Call Pic.ZoomExtents()
        Cursor.Current = Cursors.Default
        ' TpDes uses the TpStruc width in twips, because extraction mode gave both grids the same
        ' width. Columns 5 to 7 of TpStruc get zero width, which hides them.
        w1 = TpStruc.Width / TpStruc.DeviceDpi * 1440

        TpStruc.ColWidth(0) = w1 * 0.1
        TpStruc.ColWidth(1) = w1 * 0.16
        TpStruc.ColWidth(2) = w1 * 0.16
        TpStruc.ColWidth(3) = w1 * 0.16
        TpStruc.ColWidth(4) = w1 * 0.16
        TpStruc.ColWidth(8) = w1 * 0.26
        TpStruc.ColWidth(5) = 0
        TpStruc.ColWidth(6) = 0
        TpStruc.ColWidth(6) = 0
        TpStruc.ColWidth(7) = 0
        TpDes.ColWidth(0) = w1 * 0.1
        TpDes.ColWidth(1) = w1 * 0.21
        TpDes.ColWidth(2) = w1 * 0.21
        TpDes.ColWidth(3) = w1 * 0.21
        TpDes.ColWidth(4) = w1 * 0.27


        ' When the elevation setting EleDH is 1 and CSele is set, the column 2 header of every
        ' design and structure grid reads "dH".
        If EleDH = 1 And CSele = True Then
            Structure_Renamed.row = 0
            Structure_Renamed.col = 2
            Structure_Renamed.Text = "dH"
            Basin.row = 0
            Basin.col = 2
            Basin.Text = "dH"
            DesInsert.row = 0
            DesInsert.col = 2
            DesInsert.Text = "dH"
            StructInsert.row = 0
            StructInsert.col = 2
            StructInsert.Text = "dH"
            DesInsertR.row = 0
            DesInsertR.col = 2
            DesInsertR.Text = "dH"
            StructInsertR.row = 0
            StructInsertR.col = 2
            StructInsertR.Text = "dH"
        End If
        Exit Sub

' Every error routed here is logged with its description, and execution continues at the statement
' after the one that failed.
L1:
        Err()
        Logger.LogError("Error= " & Err.Description)
        Resume Next
        Cursor.Current = Cursors.Default
    End Sub

End Class

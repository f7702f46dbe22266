' Sets up the wall form when it loads. It reads the general parameters and builds two top command
' bars with translated captions. It then normalises and saves the display colours. SenderOfWall
' picks the mode: 2 shows the dimensions grid, and 1 opens the project's .rod database and fills
' the wall list for the vertical view. Only after that does it lay out the picture, scrollbars,
' frames and data grids in twips, scaled by sheight and swidth. The load handler is the only
' member, so everything it touches lives in shared form or module state.
Imports XtremeCommandBars
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class Dimensions_frm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Runs once on form Load. A SenderOfWall value other than 1 or 2 skips both mode branches but
    ''' still gets the common layout and the progress-bar finish.
    ''' </summary>
    Private Sub WallVer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim xabs As Object
        Dim [xor] As Object
        Dim area2 As Object
        Dim j As Object
        Dim Lb As Object
        Dim obj As Object
        Dim myPointer As Object
        Dim ra As Object
        Dim rb As Object
        Dim bh As Object
        Dim j1 As Object
        Dim sc As Object
        Dim c As Object
        Dim bc As Object
        Dim val As Object
        Dim sufix As Object
        Dim Path As Object
        Dim DIMVERDE As Object
        Dim DIMVERDES As Object
        Dim s As Object
        Dim Ln As Object
        Dim C11 As Object
        Dim Xa As Object
        Dim Xb As Object
        Dim Yb As Object
        Dim ys As Object
        Dim H As Object
        Dim L As Object
        Dim Empty As Object
        Dim ToolFrame3_4 As Object
        Dim Rs As Object

        ' The parameters are read before any caption is built, because p.lang chooses the
        ' translation used by convertstring below.
        Dim p As GeneralParameters.Parameters
        On Error GoTo Err_Csk
        generalParam.readparameters(p)

        Elevations.Change = j
        Wdata.Change = j
        Exist.Change = j
        Basin.Change = False

        If AppVerEnum = 0 Then
            Me.Icon = My.Resources.CC10
        Else
            Me.Icon = My.Resources.zwcadcivil
        End If
        Dimen.BringToFront()

        ' AutoSize is turned off while ImageScalingSize changes and then back on, so the strips
        ' measure themselves again with the new image size.
        Toolbar2.AutoSize = False
        Toolbar3.AutoSize = False
        Toolbar2.ImageScalingSize = imageScalingSize
        Toolbar3.ImageScalingSize = imageScalingSize
        Toolbar2.AutoSize = True
        Toolbar3.AutoSize = True
        Modebox.Font = fontModeBox
        Modebox1.Font = fontModeBox
        ModeBox2.Font = fontModeBox

        Toolbar2.Renderer = New ToolStripOverride
        Toolbar3.Renderer = New ToolStripOverride

        ' Each of the two XTP containers gets its own top "Standard" bar. The menu bars are hidden
        ' so that only these toolbars show.
        Toolbar = CommandBars1.Add("Standard", XtremeCommandBars.XTPBarPosition.xtpBarTop)
        ToolBartest = CommandBarV.Add("Standard", XtremeCommandBars.XTPBarPosition.xtpBarTop)
        CommandBars1.ActiveMenuBar.Visible = False
        CommandBarV.ActiveMenuBar.Visible = False
        CommandBars1.VisualTheme = XtremeCommandBars.XTPVisualTheme.xtpThemeOffice2013
        CommandBarV.VisualTheme = XtremeCommandBars.XTPVisualTheme.xtpThemeOffice2013
        SetCommnandBarIconsSize(CommandBars1)
        SetCommnandBarIconsSize(CommandBarV)

        With Toolbar.Controls
            .Add(XTPControlType.xtpControlButton, 12, "&Zoom Extents", -1, False)
            .Add(XTPControlType.xtpControlButton, 32, "&Dxf", -1, False)

            ' The four level buttons show icon plus caption, and each one starts a new group, so a
            ' separator is drawn before it. Their numeric ids match entries of the image list
            ' assigned to CommandBars1.Icons after the block.
            obj = .Add(XTPControlType.xtpControlButton, 7, MODULE11.convertstring("Existing G.L.", p.lang), -1, False)
            obj.style = XTPButtonStyle.xtpButtonIconAndCaption
            obj.BeginGroup = True

            obj = .Add(XTPControlType.xtpControlButton, 8, MODULE11.convertstring("Designed G.L.", p.lang), -1, False)
            obj.style = XTPButtonStyle.xtpButtonIconAndCaption
            obj.BeginGroup = True

            obj = .Add(XTPControlType.xtpControlButton, 9, MODULE11.convertstring("Wall level", p.lang), -1, False)

            obj.style = XTPButtonStyle.xtpButtonIconAndCaption
            obj.BeginGroup = True

            obj = .Add(XTPControlType.xtpControlButton, 10, MODULE11.convertstring("Road level", p.lang), -1, False)
            obj.style = XTPButtonStyle.xtpButtonIconAndCaption
            obj.BeginGroup = True


        End With


        CommandBars1.Icons = imlToolbarIcons4.Icons

        ' The second container gets an icon-only copy of the Zoom Extents and Dxf buttons.
        With ToolBartest.Controls

            obj = .Add(XTPControlType.xtpControlButton, 12, "&Zoom Extents", -1, False)

            obj.style = XTPButtonStyle.xtpButtonIcon

            obj.BeginGroup = True
            obj = .Add(XTPControlType.xtpControlButton, 32, "&Dxf", -1, False)

            obj.style = XTPButtonStyle.xtpButtonIcon

            obj.BeginGroup = True


        End With
        CommandBarV.Icons = imlToolbarIcons4.Icons
        CommandBarV.ActiveMenuBar.Visible = False


        CommandBarV.RecalcLayout()

        ' The tool frame fills the client area, inset 100 twips from the left and right and 50
        ' twips from the bottom.
        ToolFrame.Top = 0
        ToolFrame.Left = VB6.TwipsToPixelsX(100)
        ToolFrame.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.ClientRectangle.Height)) - 50)
        ToolFrame.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
        ReadCOLOReS(Color1)

        ' And binds tighter than Or, so this is true when all four colours are 0 or all four equal
        ' &HFF&.
        If Color1.WDL = 0 And Color1.WGL = 0 And Color1.Wsl = 0 And Color1.Des_2 = 0 Or Color1.WDL = &HFF& And Color1.WGL = &HFF& And Color1.Wsl = &HFF& And Color1.Des_2 = &HFF& Then
            Color1.WDL = &HFF&
            Color1.WGL = &HFF0000
            Color1.Wsl = &HFF00

            Color1.Des_2 = ColorTranslator.ToOle(Color.Red)
        End If
        ' Each colour is also checked on its own and replaced when it is 0 or &HFF&. For example,
        ' WDL = 0 with WGL = &H123456 resets only WDL and keeps WGL.
        If Color1.WDL = 0 Or Color1.WDL = &HFF& Then
            Color1.WDL = &HFF&
        End If
        If Color1.WGL = 0 Or Color1.WGL = &HFF& Then
            Color1.WGL = &HFF0000
        End If
        If Color1.Wsl = 0 Or Color1.Wsl = &HFF& Then
            Color1.Wsl = &HFF00
        End If
        If Color1.Des_2 = 0 Or Color1.Des_2 = &HFF& Then

            Color1.Des_2 = ColorTranslator.ToOle(Color.Red)
        End If
        ' The corrected colours are written back before SetColorBegin applies them, so the
        ' defaults persist for later loads.
        WriteColoreS(Color1)

        SetColorBegin()

        Select Case SenderOfWall

            ' Dimensions mode. The header array uses indices 1 to 10, and index 0 is left empty,
            ' matching the count of 10 passed to FillGridRowsHeader.
            Case 2
                Dim RowsHeader(10) As String
                RowsHeader(1) = "Dimensions:"
                RowsHeader(2) = "a"
                RowsHeader(3) = "b"
                RowsHeader(4) = "c"
                RowsHeader(5) = "d"
                RowsHeader(6) = "e"
                RowsHeader(7) = "Slopes:"
                RowsHeader(8) = "S1  __:1"
                RowsHeader(9) = "S2  __:1"
                RowsHeader(10) = "S3  1:__ "
                FillGridRowsHeader(RowsHeader, 10, Dimen)

                ' The saved command-bar layout is restored under a key that differs per mode
                ' ("Wall_dimen" here, "Wall_vertical" below).
                CommandBars1.LoadCommandBars("AlreVan", "AlreVan2004", "Wall_dimen")

                FrameVer.Visible = False
                FrameDimen.Visible = True
                combo_topo.Visible = False
                Wdata.Visible = False : Exist.Visible = False : Basin.Visible = False : Elevations.Visible = False
                Wdata2.Visible = False
                CoordCrossFrame.Visible = False
                Line5.Visible = False
                Toolbar2.Items(0).ToolTipText = convertstring("Erase current data", p.lang)
                Toolbar2.Items(1).Visible = False
                Toolbar2.Items(2).Visible = False
                Toolbar2.Items(3).Visible = False
                Toolbar2.Items(4).Visible = False


                ' A Switch view button is appended in this mode only. Four top-bar controls are
                ' hidden right after it.
                With Toolbar.Controls
                    .Add(XTPControlType.xtpControlButton, 33, "&Switch view", -1, False)
                End With

                CType(Toolbar.Controls.Item(4), XtremeCommandBars.CommandBarControl).Visible = False
                CType(Toolbar.Controls.Item(5), XtremeCommandBars.CommandBarControl).Visible = False
                CType(Toolbar.Controls.Item(6), XtremeCommandBars.CommandBarControl).Visible = False
                CType(Toolbar.Controls.Item(7), XtremeCommandBars.CommandBarControl).Visible = False

            ' Vertical wall mode. It needs the database, the wall list and the height and length
            ' fields.
            Case 1
                CommandBars1.LoadCommandBars("AlreVan", "AlreVan2004", "Wall_vertical")
                Dimen.Visible = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Toolbar2.Items(3).Visible = False
                Toolbar2.Items(4).Visible = False
                Toolbar2.Items(5).Visible = False
                ' A stored height or length of 0 falls back to 1, both in the text box and in H or
                ' L.
                If p.WallVerticalHeight = 0 Then rtxtHeight.Text = 1 : H = 1 Else rtxtHeight.Text = p.WallVerticalHeight : H = p.WallVerticalHeight
                If p.WallVerticalLength = 0 Then rtxtLength.Text = 1 : L = 1 Else rtxtLength.Text = p.WallVerticalLength : L = p.WallVerticalLength
                FLAG10 = False
                If FLAG1 = Empty Then
                    CreateROADB()

                    CreateWallDB()
                    CreateWA(Globalvalue)
                    ' From this statement on, errors in the rest of the procedure are skipped in
                    ' place rather than sent to Err_Csk. Closing a workspace or database that was
                    ' never opened therefore does not stop the load.
                    On Error Resume Next
                    ws.Close()
                    db.Close()
                    ws = Nothing
                    db = Nothing


                    Err.Clear()
                    ' The database file is named after project with a ".rod" suffix. DbOpen is
                    ' true only when opening raised no error, because Err was cleared just before.
                    ws = DAODBEngine_definst.Workspaces(0)
                    db = ws.OpenDatabase(project & ".rod")
                    DbOpen = (Err.Number = 0)

                    ' UBound gives the last index, so the inclusive loop adds every display name,
                    ' from index 0 through a.
                    Dim strArray() As String = VB6.CopyArray(GetWallsDisplayNames())
                    Dim a As Short = UBound(strArray)
                    Dim i As Short
                    For i = 0 To a
                        Roadselect.Items.Add(strArray(i))
                    Next i

                    Roadselect.SelectedIndex = CurrentWall
                Else
                    ' In this branch the database is opened only when the .rod file exists on
                    ' disk.
                    If Dir(project & ".rod") <> "" Then
                        DbOpen = False
                        ws = DAODBEngine_definst.Workspaces(0)
                        db = ws.OpenDatabase(project & ".rod")
                        DbOpen = True
                    End If
                End If
                ' The field is filled with 50 spaces before the tables are built.
                WallINFOS.Value = Space(50)
                AddToDBClot()

                AddTosmooth()


                CreateWalls()
                AddToWalls()



                ' The Roadslist recordset opened here is closed again at once. The list is read
                ' again below only when Roadselect is still empty.
                Rs = db.OpenRecordset("Roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)

                If Rs.RecordCount = 0 Then
                End If
                Rs.Close()
                If Roadselect.Items.Count > 0 Then
                Else
                    Rs = db.OpenRecordset("select distinct * from Roadslist ", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If Rs.RecordCount <> 0 Then
                        Rs.MoveNext()

                        ' The first field of the first Roadslist record becomes Globalvalue, which
                        ' DefaultWall then uses with the open database. An empty table goes to
                        ' DefaultWall2 instead.
                        Rs.MoveFirst()
                        Globalvalue = Rs.Fields(0).Value
                        DefaultWall(db, Me)

                    Else
                        DefaultWall2()
                    End If
                    Rs.Close()
                End If
                If Roadselect.Items.Count = 0 Then
                    ' If the list is still empty, it is refilled and the last entry is selected.
                    ' With three names, a = 2, the loop exits with i = 3, and i - 1 selects index
                    ' 2.
                    Dim strArray() As String = VB6.CopyArray(GetWallsDisplayNames())
                    Dim a As Short = UBound(strArray)
                    Dim i As Short
                    For i = 0 To a
                        Roadselect.Items.Add(strArray(i))
                    Next i

                    Roadselect.SelectedIndex = i - 1
                End If
                Mode1.SelectedIndex = 0


                ' Parameters are read again and CurrentWall comes from them. When the list has
                ' items, this stored index replaces the selection made above.
                generalParam.readparameters(p)
                CurrentWall = p.CurrentWall
                If Roadselect.Items.Count > 0 Then Roadselect.SelectedIndex = CurrentWall
                FrameVer.Visible = True
                FrameDimen.Visible = False
        End Select
        Modedx.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic.Top) + VB6.PixelsToTwipsY(Pic.Height) + VB6.PixelsToTwipsY(Modedx.Height))


        ' The initial picture height is in twips and grows with sheight: 4545 twips at sheight =
        ' 1, 9150 at sheight = 2. The branch below then replaces it.
        Pic.Height = VB6.TwipsToPixelsY(4545 * sheight + 60 * (sheight - 1))

        Dim Width As Integer
        Dim Height As Integer
        Dim nLeft As Integer
        Dim nTop As Integer
        CommandBars1.GetClientRect(Width, Height, nLeft, nTop)


        Dim intDPI As Short
        ' The value for index 16 is compared with 800 together with the bar's client top. Pic then
        ' gets 46%, 56% or 50% of the client height; with a 1000-pixel client that is about 460,
        ' 560 or 500 pixels.
        intDPI = GetSystemMetrics(16)
        If intDPI = 800 And nTop = 7800 Then
            Pic.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.ClientRectangle.Height)) * 0.46)

        Else
            If intDPI > 800 Then
                Pic.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.ClientRectangle.Height)) * 0.56)

            Else
                Pic.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.ClientRectangle.Height)) * 0.5)


            End If

        End If


        Pic.Top = 0
        VScroll1.Top = Pic.Top
        VScroll1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.ClientRectangle.Height)) - VB6.PixelsToTwipsY(Exist.Height) - sheight * 520)
        VScroll1.Left = Pic.Width
        HScroll1.Width = Pic.Width
        Picture1.Left = VScroll1.Left
        Picture1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(VScroll1.Height) + 360)
        HScroll1.Top = Picture1.Top
        Exist.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) / 4.5)
        Basin.Width = Exist.Width
        Elevations.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) / 4.5)
        Wdata.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Exist.Width) + VB6.PixelsToTwipsX(Me.ClientRectangle.Width) / 3.2)

        ' The picture moves 360 twips down from the top. The vertical scrollbar is 4000·sheight +
        ' 10·(sheight−1) − 360 twips tall, which is 3640 at sheight = 1. The horizontal scrollbar
        ' starts 90 twips in and is 90 twips shorter than the picture.
        Pic.Top = VB6.TwipsToPixelsY(360)
        VScroll1.Top = Pic.Top
        VScroll1.Height = VB6.TwipsToPixelsY(4000 * sheight + 10 * (sheight - 1) - 360)
        VScroll1.Left = Pic.Width
        HScroll1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic.Width) - 90)
        HScroll1.Left = VB6.TwipsToPixelsX(90)
        Picture1.Left = VScroll1.Left
        ' Picture1 sits 360 twips below the bottom of the vertical scrollbar, and the horizontal
        ' scrollbar shares that top.
        Picture1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(VScroll1.Height) + 360)
        HScroll1.Top = Picture1.Top
        CoordCrossFrame.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + 10 * ToolFrame3_4)
        CoordCrossFrame.Left = VB6.TwipsToPixelsX(100)
        Modebox1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + sheight * 20)
        Modebox.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + sheight * 20)
        Me.Refresh()
        ' The controls are placed left to right in a chain. Buttons1 ends 10 pixels before the
        ' grid, Exist starts 20·swidth twips after Buttons1, and ModePick starts 60·swidth twips
        ' after Exist.
        Buttons1.Left = Dimen.Left - Buttons1.Width - 10
        Exist.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Buttons1.Left) + VB6.PixelsToTwipsX(Buttons1.Width) + 20 * swidth)
        ModePick.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Exist.Left) + VB6.PixelsToTwipsX(Exist.Width) + 60 * swidth)
        ModePick.Top = Exist.Top
        Basin.Left = Exist.Left
        ' Wdata starts 110·swidth twips past Basin's right edge, plus half of ModePick's width.
        Wdata.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Basin.Left) + 110 * swidth + VB6.PixelsToTwipsX(Basin.Width) + VB6.PixelsToTwipsX(ModePick.Width) / 2)


        Elevations.Left = Exist.Left
        ' The controls are also stacked top to bottom. combo_topo sits 30·sheight twips below the
        ' coordinate frame, Exist 30·sheight twips below combo_topo, and Basin, Wdata, Elevations
        ' and Buttons1 share Exist's top.
        combo_topo.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CoordCrossFrame.Top) + sheight * 30 + VB6.PixelsToTwipsY(CoordCrossFrame.Height))
        Wdata1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(combo_topo.Top) + sheight * 35)
        combo_topo.Left = Exist.Left
        combo_topo.SelectedIndex = 0
        Exist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(combo_topo.Top) + VB6.PixelsToTwipsY(combo_topo.Height) + sheight * 30)
        Basin.Top = Exist.Top
        Wdata.Top = Exist.Top
        Elevations.Top = Exist.Top
        Name1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Label1.Left) + VB6.PixelsToTwipsX(Label1.Width) + swidth * 10)
        Name1.Top = Label1.Top
        Basin.Top = Exist.Top

        Wdata.Top = Exist.Top

        Wdata.Top = Exist.Top


        Buttons1.Top = Exist.Top
        Exist.Redraw = True
        Basin.Redraw = True
        Wdata.Redraw = True
        ' Work that depends on the final layout runs per mode once positions are set. Dimensions
        ' mode loads the grid and docks the buttons to its left.
        Select Case SenderOfWall

            Case 2
                DimenLoad()

                Buttons1.Left = Dimen.Left - Buttons1.Width - 10
                Buttons1.Top = Dimen.Top
                CoordCrossFrame.Visible = False
            Case 1
                Line5.Y1 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic.Top))
                Line5.X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Wdata.Left) - (VB6.PixelsToTwipsX(Wdata.Left) - VB6.PixelsToTwipsX(Exist.Left) - VB6.PixelsToTwipsX(Exist.Width) - 100) / 2)

                ' X1 ends up at the midpoint of the gap between Basin's right edge and Wdata.Left,
                ' offset by the Width value from GetClientRect.
                Line5.X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Wdata.Left) + Width - (VB6.PixelsToTwipsX(Wdata.Left) - (VB6.PixelsToTwipsX(Basin.Left) + VB6.PixelsToTwipsX(Basin.Width))) / 2)

                ' X2 equals X1, so Line5 is vertical. It runs from the picture's top down to 22900
                ' twips.
                Line5.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Line5.X1))

                Line5.Y2 = VB6.TwipsToPixelsY(22900)
        End Select

        ' The shared progress bar is completed. The command-bar resize handler is then called by
        ' hand so the bars lay out once against the final form size.
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        CommandBars1_ResizeEvent(CommandBars1, New System.EventArgs())
        Pic.Visible = True
        ' Both scroll positions start at 0, so the drawing begins at its origin.
        VScroll1.Value = 0
        HScroll1.Value = 0
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Any error that reaches this handler is cleared and execution resumes at the statement after the
' one that failed, so the load carries on past failures.
Err_Csk:
        Err.Clear()
        Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ew.ProgressBar.Value = 100
        ProgressBarFinish()
    End Sub

#End Region
End Class

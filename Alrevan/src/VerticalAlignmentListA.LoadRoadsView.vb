' Fills the vertical alignment form for roads and for walls. LoadRoadsView reads the saved
' parameters, lays out controls, opens the project's .rod database when FLAG1 is False, fills and
' selects the road list, and reads the Topo grid to show the total range. LoadWallVertFrame picks
' the wall view sizes from the parameters and calls InitWall. InitWall fills cmbWallSelect, and
' setting its index runs cmbWallSelect_SelectedIndexChanged and then ChangeWallData, which reloads
' and redraws a wall only when its name changes. The methods share ew.ProgressBar, CurrentWall and
' strDisplayedWall. With Option Compare Text, string comparisons here ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility


Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

#Region "Private words"

#End Region

#Region "Public words"

#End Region

    'Flag for doing not what we usually do in combo box selected index changed event handler

#Region "Windows Form Designer generated code "
#End Region

    Private Sub LoadRoadsView()

        On Error GoTo imer
        Dim param As GeneralParameters.Parameters
        Dim n1 As Object
        Dim Ir As Object
        Dim Y1() As Single
        Dim X1() As Single

        ' Diabazei ta parmetra apo to arxeio param
        GlobalParams.generalParam.readparameters(param)
        FlOAD = True
        Include1.Left = VB6.TwipsToPixelsX(120)
        ' Include1's top is set to FrAlt.Top + FrAlt.Height, so it sits just below FrAlt. The
        ' values are converted through twips.
        Include1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FrAlt.Height) + VB6.PixelsToTwipsY(FrAlt.Top))


        GasFrame.Left = VB6.TwipsToPixelsX(120)
        ' GasFrame is placed 50 twips below the top of FrAlt.
        GasFrame.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FrAlt.Top) + 50)
        ' The choice comes from param2.GasTypeBend, not from param. Exactly one of the two options
        ' ends up checked.
        If param2.GasTypeBend = True Then
            GasVert.Checked = True
            Gas3d.Checked = False

        Else
            GasVert.Checked = False
            Gas3d.Checked = True

        End If

        Check1.CheckState = CType(param.Check1, System.Windows.Forms.CheckState)
        Check2.CheckState = CType(param.Check2, System.Windows.Forms.CheckState)

        Dim Ke As Single
        Dim ky As Single

        ' GetSca fills Ke and ky by reference. ky goes to Height5 and Ke goes to Long1.
        GetSca(Ke, ky)

        Height5.Text = CStr(ky)
        Long1.Text = CStr(Ke)

        SuperElev.Visible = True
        If AcadVersion = True Then
            RoadsVAList.Label3.Visible = False
            RoadsVAList.Label4.Visible = False
            RoadsVAList.Height55.Visible = True
            RoadsVAList.Height5.Visible = True
            RoadsVAList.Long11.Visible = True
            RoadsVAList.Long1.Visible = True
            RoadsVAList.UlockDatum.Visible = True
            Refresh()
            acadapp.Preferences.System.SingleDocumentMode = False

        End If

        ' Any long5.dxf left in the application folder is deleted first.
        If Dir(AppPath & "\long5.dxf") <> "" Then Kill(AppPath & "\long5.dxf")

        RoadsVAList.UlockDatum.Visible = True
        Longtdu.Refresh()

        ' When FLAG1 is False, the road database is created, then project.rod is opened through
        ' DAO workspace 0. If the open fails, the error is logged and the method returns.
        If FLAG1 = False Then
            CreateROADB()
            ' From here to the end, errors are skipped in place and imer is no longer used.
            On Error Resume Next
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            If db Is Nothing Then
                g_AppLogger.Log("LoadRoadsView open database error " & Err.Description, 1)
                Exit Sub
            End If
            DbOpen = True
            UPDATERoadselect(Roadselect)
            ' If the road list is still empty after filling, DefaultRoad supplies a default road.
            If Roadselect.Items.Count > 0 Then
            Else
                DefaultRoad(db, Me)
            End If
        End If

        AddTover()
        ' New Longdes rows get "0.2" in the types field unless a value is given.
        db.TableDefs("Longdes").Fields("types").DefaultValue = "0.2"

        If AcadVersion = True Then
            RoadsVAList.From1.Visible = False
            RoadsVAList.To1.Visible = False
            RoadsVAList.Label3.Visible = False
            RoadsVAList.Label4.Visible = False
            Fact.Visible = False
            Label5.Visible = False
        End If

        AddToDBClot()

        ' The road list is filled again after AddToDBClot has run.
        UPDATERoadselect(Roadselect)

        ' Diabazei ta parmetra apo t arxeio param
        GlobalParams.generalParam.readparameters(param)
        Lef1.Text = param.Left55
        Ret1.Text = param.Right55
        CurrentRoad = param.CurrentRoad1

        currentroadname = param.currentroadname
        IncludeDL.CheckState = param.Ld
        IncludeDR.CheckState = param.rd

        Toolbar1.Height = 27
        Sel3.SelectedIndex = 0
        Dim FP() As RoadLongt.Cross_Remark
        Dim AP As Short
        ' GetLongUtilities fills FP and its count AP by reference. PutLongUtilScreen then shows
        ' them.
        GetLongUtilities(Globalvalue, FP, AP)
        PutLongUtilScreen(FP, AP)

        ' FormLoadFlag is True only while the handler is called directly below. An out-of-range
        ' CurrentRoad raises an error, and the active handler skips that line.
        FormLoadFlag = True

        If Roadselect.Items.Count <> 0 Then
            Roadselect.SelectedIndex = CurrentRoad
            Roadselect_SelectedIndexChanged(Roadselect, New System.EventArgs())
        End If
        FormLoadFlag = False

        UlockDatum.CheckState = CType(param.UncheckDatumParam, System.Windows.Forms.CheckState)

        ' txtMinDatum is hidden only when UlockDatum is unchecked. It shows for both Checked and
        ' Indeterminate.
        If UlockDatum.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            txtMinDatum.Visible = False
        Else
            txtMinDatum.Visible = True
        End If
        ' ObT and obd keep the Topo and Design grids of Longtdu.
        ObT = Longtdu.Topo
        obd = Longtdu.Design

        With Longtdu.Topo
            .row = 1

            ' Filled rows are collected past any empty row. Y1 and X1 are 1-based, with slot 0
            ' unused; for column-1 values 0, 20, 45 followed by a blank row, n1 = 3 and Y1(3) = 45.
            For Ir = 1 To .Rows - 1
                .col = 1
                If .Text <> "" Then
                    n1 = n1 + 1
                    ReDim Preserve Y1(n1)
                    ' Grid text is converted to Single as it is stored.
                    Y1(n1) = .Text
                    .col = 2
                    ReDim Preserve X1(n1)
                    X1(n1) = .Text
                End If
                ' The row moves forward only while it is below the last row, so it never goes past
                ' Rows - 1.
                If .row + 1 < .Rows Then
                    .row = .row + 1
                End If
            Next Ir

        End With

        ' To1 shows the last filled station in column 1, converted by ConvertPoint.
        RoadsVAList.To1.Text = CStr(CDbl(ConvertPoint(Y1(n1))))

        If CSng(Y1(n1)) <> 0 Then
            Dist1.Text = CStr(CSng(ConvertPoint(Y1(n1))))
        Else
            From1.Text = ""
            To1.Text = ""
            Dist1.Text = ""
            ToolTip1.SetToolTip(To1, "")
        End If
        ToolTip1.SetToolTip(To1, "Total range =  " & ConvertPoint(Y1(n1)))

        If AcadVersion = False Then
            ' Outside AutoCAD mode, VerticalAlignmentPic is made a child window of ew through
            ' SetParent before it is shown.
            SetParent(VerticalAlignmentPic.Handle.ToInt32, ew.Handle.ToInt32)
            VerticalAlignmentPic.Show()
        End If

        ScaleChange = False

        TimerRoadList.Enabled = True
        ew.ProgressBar.Value = 100
        Sleep(20)
        Exit Sub

' Resume Next continues after the failing line, so LoadRoadsView always runs to its end.
imer:
        Dim i As Object = 0
        Resume Next

    End Sub

    ''' <summary>
    ''' Shows or hides the road selection controls and the OK and exit buttons together. The ByRef
    ''' argument is only read.
    ''' </summary>
    Private Sub SetRoadsVisible(ByRef Visible_Renamed As Boolean)

        Label1.Visible = Visible_Renamed

        Roadselect.Visible = Visible_Renamed
        Sel3.Visible = Visible_Renamed
        Include1.Visible = Visible_Renamed
        Frame1.Visible = Visible_Renamed
        Label2.Visible = Visible_Renamed
        Acc.Visible = Visible_Renamed
        BySec.Visible = Visible_Renamed
        Toolbar1.Visible = Visible_Renamed
        okbutton.Visible = Visible_Renamed
        exitbutton.Visible = Visible_Renamed


    End Sub
    ''' <summary>
    ''' Sets up the wall view: it resets the progress bar, shows a wait cursor and hides SuperElev
    ''' and FrSlopes. It then takes sizes from the parameters, runs InitWall and saves the
    ''' parameters back.
    ''' </summary>
    Private Sub LoadWallVertFrame()
        Dim i As Object
        Dim param As GeneralParameters.Parameters
        Dim def_height As Single
        Dim def_length As Single

        blWallDisplayed = False

        On Error GoTo imer

        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Diabazei ta parmetra apo to arxeio param
        GlobalParams.generalParam.readparameters(param)

        SuperElev.Visible = False
        FrSlopes.Visible = False
        g_AppLogger.Log("LoadWallVertFrame 1", 1)
        ' FormatWall 0 gives a default height of 100 and length of 1000 and hides toolbar item 4.
        ' FormatWall 1 gives 200 and 200 and shows item 4. Any other value leaves both defaults at
        ' 0.
        Select Case param.FormatWall
            Case Is = 0
                def_height = 100
                def_length = 1000
                toolbarWallVert.Items(4).Visible = False

            Case Is = 1
                def_height = 200
                def_length = 200
                toolbarWallVert.Items(4).Visible = True
        End Select

        ' A stored height below 1 is replaced by the default height.
        If param.WallVerticalHeight < 1 Then
            rtxtHeight.Text = CStr(def_height)
            sngVertHeight = def_height
        Else
            rtxtHeight.Text = CStr(param.WallVerticalHeight)
            sngVertHeight = param.WallVerticalHeight
        End If
        If param.WallVerticalLength = 0 Then
            rtxtLength.Text = CStr(def_length)
            sngVertLength = def_length
        Else
            If param.WallVerticalLength > 0 And param.WallVerticalLength < 0.0001 Then param.WallVerticalLength = def_length
            rtxtLength.Text = CStr(param.WallVerticalLength)
            sngVertLength = param.WallVerticalLength
        End If

        If param.UnlockWallsDatum Then
            chbUnlockWallDatum.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chbUnlockWallDatum.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        g_AppLogger.Log("LoadWallVertFrame 2", 1)

        Call InitWall()
        g_AppLogger.Log("LoadWallVertFrame 3", 1)

        If ew.ProgressBar.Value <> 100 Then
            ' The bar is stepped one unit at a time up to 100, with a 10 ms pause each step.
            ' Starting from 5, that is 95 steps, about 0.95 s.
            For i = 1 To 100 - ew.ProgressBar.Value
                ew.ProgressBar.Value = ew.ProgressBar.Value + 1
                Sleep(10)
            Next
        End If
        ProgressBarFinish()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' Grafei ta parametra sto arxeio param.dat
        GlobalParams.generalParam.writeparameters(param)

        Exit Sub

' On error the failure is logged and the bar is finished, and the method returns without writing
' the parameters.
imer:
        g_AppLogger.Log("LoadWallVertFrame error" & Err.Description, 1)

        ProgressBarFinish()

    End Sub
    ''' <summary>
    ''' Runs UpdateWallData and then ShowWall only when strCurWall differs from the wall already
    ''' shown. The comparison ignores case.
    ''' </summary>
    Private Sub ChangeWallData(ByRef strCurWall As String)
        g_AppLogger.Log("ChangeWallData 1 ", 1)

        If strDisplayedWall <> strCurWall Then
            g_AppLogger.Log("ChangeWallData 2 ", 1)
            UpdateWallData(strCurWall)
            ShowWall()
            g_AppLogger.Log("ChangeWallData 2.1 ", 1)
        End If
        g_AppLogger.Log("ChangeWallData 3 ", 1)
    End Sub

    ''' <summary>
    ''' If project.rod exists, the wall display names go into cmbWallSelect. An empty first name
    ''' means no walls, and ShowWall is called directly. If the file is missing, the road and wall
    ''' databases are created before ShowWall.
    ''' </summary>
    Private Sub InitWall()
        Dim i As Object
        Dim aiNames() As String
        On Error GoTo imer

        If Len(Dir(project & ".rod", FileAttribute.Normal)) > 0 Then ' An uparxei rod
            g_AppLogger.Log("Initwall 1 ", 1)
            aiNames = VB6.CopyArray(Walls2.GetWallsDisplayNames())

            g_AppLogger.Log("Initwall 2 ", 1)
            If Len(aiNames(0)) > 0 Then
                g_AppLogger.Log("Initwall 3 ", 1)
                cmbWallSelect.Items.Clear()
                For i = 0 To UBound(aiNames)
                    cmbWallSelect.Items.Add(aiNames(i))
                Next i
                ' After the loop, i is UBound + 1, which is the number of names. Three names log
                ' 3.
                g_AppLogger.Log("iNamesCount " & i, 1)
                ' An index at or past the new count is pulled back to the last wall. Setting
                ' SelectedIndex below raises cmbWallSelect_SelectedIndexChanged, which redraws the
                ' wall.
                If CurrentWall >= cmbWallSelect.Items.Count Then
                    CurrentWall = cmbWallSelect.Items.Count - 1 'In case of having deleted a wall
                End If
                g_AppLogger.Log("Initwall before cmbWallSelect.ListIndex  ", 1)
                cmbWallSelect.SelectedIndex = CurrentWall
            Else
                g_AppLogger.Log("Initwall 4 ", 1)
                Call ShowWall()
                g_AppLogger.Log("Initwall 5 ", 1)

            End If
        Else

            g_AppLogger.Log("Initwall 6 ", 1)
            'Grafei-dhmiourgei to wall.rod
            ROADS.CreateROADB()
            Walls2.CreateWallDB()
            g_AppLogger.Log("Initwall 7", 1)
            Call ShowWall()
        End If

        ' The progress bar gains 5 on each path except the error path.
        ew.ProgressBar.Value = ew.ProgressBar.Value + 5
        g_AppLogger.Log("Initwall exit sub ", 1)

        Exit Sub

imer:
        g_AppLogger.Log("Initwall error " & Err.Description, 1)

    End Sub
    Private Sub cmbWallSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWallSelect.SelectedIndexChanged
        ' The bar is reset to 0 before the selected wall name is passed on.
        ew.ProgressBar.Value = 0
        ChangeWallData((cmbWallSelect.Text))
    End Sub
End Class

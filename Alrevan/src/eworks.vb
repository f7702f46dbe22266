' Menu handlers on the main form for file and topography commands: importing a LandXML file,
' deleting a project's files, redrawing layers, picking a height, and opening the topography
' coordinate, contour and plane panes. Most handlers first read the general parameters into a
' local structure. Its language value translates every message through convertstring, and its
' projects folder is offered as a dialog start folder. The handlers share form-level state:
' lastFileName and lastDirect remember the last dialog pick, and PanesBottom and PanesRight hold
' the docking panes. Rebuilding the bottom pane always runs in the same order: close it, clear its
' Id, drop the reference, set GlobalPanesHandleBottom to surfaceFrm's handle, then call CreatePane
' and set the title and options. The redraw-all handler ends by calling the plain refresh handler,
' which redraws the layers and refreshes the drawing.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports XtremeDockingPane

Partial Friend Class ew
#Region "Modified"
#Region "Last"
#Region "Last2"
#Region "Last1"
#Region "Last"
    Inherits System.Windows.Forms.Form
#End Region
#End Region
#End Region
#End Region
#End Region
#Region "Class level Declarations"
#Region "Modified"
#Region "Last"
#End Region
#End Region
#End Region

#Region "Windows Form Designer generated code "
#End Region
    ''' <summary>
    ''' Lists the files in strFrom_Path, but reads each one from projpath joined with its name, and
    ''' copies it into strTo_Path, overwriting any file already there. strFrom_Path is joined
    ''' straight to "*.*", so it must end with a separator. strTo_Path is ByRef and gains a trailing
    ''' "\" in the caller's variable too, so "C:\out" comes back as "C:\out\". The function sets no
    ''' return value.
    ''' </summary>
    Function Copy_Files_Folder(ByRef strFrom_Path As String, ByRef strTo_Path As String, ByRef projpath As String)


        On Error GoTo end_Renamed
        'Check if a "\" has been typed at the end of the To_Path user parameter
        If Microsoft.VisualBasic.Right(strTo_Path, 1) <> "\" Then strTo_Path = strTo_Path & "\"

        'Create an scripting object to access the folder tools.
        Dim fso As Scripting.FileSystemObject

        Dim s As String

        ' Dir returns the first matching name. Each later Dir() call with no argument continues
        ' the same listing, and an empty string ends the loop.
        s = Dir(strFrom_Path & "*.*", FileAttribute.Normal)
        Do While Len(s)
            ' A new FileSystemObject is made for each file and released after the copy. If no file
            ' matches, the destination folder is never created.
            fso = New Scripting.FileSystemObject
            With fso
                'Check if the destination folder exists
                If Not .FolderExists(strTo_Path) Then .CreateFolder(strTo_Path)
                'Copy the file from origin to the destination folder
                .CopyFile(projpath & s, strTo_Path & s, True)
            End With
            fso = Nothing
            'Search for new files.
            s = Dir()
        Loop
        Exit Function
' Any error stops the copy at the failing file. Files that come after it are not copied, and the
' error is raised again to the caller.
end_Renamed:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Exit Function
    End Function

#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUFILEIMPORT_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Lets the user pick a LandXML file and records its path and folder as the last used. It then
    ''' makes sure the bottom pane shows topography coordinates, sets the trial-version menu state,
    ''' fills the scale list and calls change_control.
    ''' </summary>
    Private Sub mnuFile_Import()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#End Region

#Region "Error Handle"
        On Error GoTo ErrorHandler
#End Region

        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)

        ' After these four lines only PresenceLOL is True. These flags and ShowFormTraverseDiagram
        ' are already changed if the user cancels the dialog below.
        PresenceLOL = False
        PresenceCAR = False
        RoadHorLandXML = False
        PresenceLOL = True
        Activate()

        OpenFileDialog1.Title = "Import from LandXML"
        OpenFileDialog1.Filter = "LandXML Files (*.xml)|*.xml"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.InitialDirectory = lastDirect
        ShowFormTraverseDiagram = False
        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)

        Dim newproject As String
        Dim projectPath = parameters.projects
        ' The projects folder, when it is set, replaces lastDirect as the starting folder.
        If projectPath <> "" Then OpenFileDialog1.InitialDirectory = projectPath
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        lastFileName = OpenFileDialog1.FileName
        ' Removes GetDir's result plus one more character from the end of the chosen path and
        ' keeps the rest as the folder.
        lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        newproject = cut_point(OpenFileDialog1.FileName)

        percent = 100
        ' The pane is rebuilt only if it exists and its title differs from the translated
        ' "Topography coordinates" or it is closed. When PanesBottom is Nothing, no pane is
        ' created here.
        If Not PanesBottom Is Nothing Then
            If PanesBottom.Title <> convertstring("Topography coordinates", parameters.lang) Or PanesBottom.Closed = True Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                ' Recreated with Id 1, docked at the bottom. The coordinates, contours and planes
                ' handlers use the same call.
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
                PanesBottom.Title = convertstring("Topography coordinates", parameters.lang)
                PanesBottom.Options = PaneOptions.PaneNoHideable
            End If
        End If

        If TrialVersionSurvey = True Then
            ' ShowHideM(1) is called only when trueproject equals lastDirect plus "\sample7",
            ' ignoring case, and the folder is the AppVerName folder on c: or d:, directly or in
            ' its samples subfolder. Any other pick gets ShowHideM(0).
            If UCase(trueproject) = UCase(lastDirect & "\sample7") And (LCase(lastDirect) = "c:\" & AppVerName & "\samples" Or LCase(lastDirect) = "c:\" & AppVerName Or LCase(lastDirect) = "d:\" & AppVerName & "\samples" Or LCase(lastDirect) = "d:\" & AppVerName) Then
                ShowHideM(1)
            Else
                ShowHideM(0)
            End If
        End If
        FillSystemScale()

        change_control()

        Exit Sub
ErrorHandler:
        ' Error 53 resumes with the next statement. Any other error is shown in a message and
        ' ends the sub.
        If Err.Number = 53 Then 'File not found
            Resume Next
        End If
        MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
    End Sub


    Private Sub mnuFile_Export()

    End Sub

#Region "Detailed Description"
    '--------MODULE NAME-------------------------------------------------
    ' SUB MNUFILEDELETE_CLICK (MODULE_FILE.BAS)
    '--------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '--------------------------------------------------------------------
    'SPECIAL INFO:
    '--------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Asks for a .prj file and refuses system projects, the project in use and a missing .prj.
    ''' Each refusal shows a message and jumps back to grp1 to reopen the dialog, so the loop only
    ''' ends on a deletable pick or a cancel. After an OK confirmation, it deletes the files that
    ''' share the project's base name.
    ''' </summary>
    Private Sub mnuFile_Delete()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#Region "Other Variables"

        Dim projpath As String
        Dim newproject As String
        Dim Response As Short
        Dim i As Short

        Dim cc(7) As String
#End Region
#End Region

#Region "Error Handle"
        On Error GoTo ErrorHandler
#End Region

        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)

' On each return here the dialog reopens with the last picked file preselected.
grp1:
        OpenFileDialog1.Title = convertstring("Delete project", parameters.lang)
        OpenFileDialog1.Filter = "Project Files (*.prj)|*.prj"
        OpenFileDialog1.FilterIndex = 1
        projpath = parameters.projects
        If projpath <> "" Then OpenFileDialog1.InitialDirectory = projpath
        OpenFileDialog1.FileName = lastFileName
        ' This replaces the projects folder set just above, so the dialog opens in lastDirect.
        OpenFileDialog1.InitialDirectory = lastDirect
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' These are updated before any check, so a refused pick is still remembered when the
        ' dialog reopens.
        lastFileName = OpenFileDialog1.FileName
        lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        newproject = cut_point(OpenFileDialog1.FileName)
        ' Slashes become backslashes and case is ignored, so "c:\app\NONAME" with AppPath "C:/App"
        ' compares as "C:\APP\NONAME" and is refused.
        If UCase(Replace(newproject, "/", "\")) = UCase(Replace(AppPath, "/", "\") & "\noname") Or UCase(Replace(newproject, "/", "\")) = UCase(Replace(AppPath, "/", "\") & "\prototype") Then
            MsgBox(convertstring("Can't delete system's projects ('NONAME' , 'PROTOTYPE'), access denied", parameters.lang), MsgBoxStyle.Information, convertstring("Attention!", parameters.lang))
            GoTo grp1
        End If
        ' Unlike the check above, this comparison does not turn slashes into backslashes.
        If UCase(newproject) = UCase(trueproject) Then
            MsgBox(convertstring("Project", parameters.lang) & " " & trueproject & " " & convertstring("is currently in use, access denied", parameters.lang), MsgBoxStyle.Information, convertstring("Attention!", parameters.lang))
            GoTo grp1
        End If
        If System.IO.File.Exists(newproject & ".prj") = False Then
            MsgBox(convertstring("Project not found", parameters.lang), MsgBoxStyle.Information, convertstring("Error Message", parameters.lang))
            GoTo grp1
        End If
        Response = MsgBox(convertstring("About to erase project:", parameters.lang) & " " & newproject, MsgBoxStyle.OkCancel, convertstring("Warning!", parameters.lang))
        If Response = MsgBoxResult.Cancel Then
            Exit Sub
        Else
            ' From here a failing Kill, such as one for a missing file, is skipped and the next
            ' one runs, so the handler below is not reached by these deletes. The .prj itself is
            ' removed only if "prj" is one of the fileslist items.
            On Error Resume Next
            ' Each fileslist item's text is used as an extension after the dot.
            For i = 0 To fileslist.Items.Count - 1
                Kill(newproject & "." & VB6.GetItemString(fileslist, i))
            Next
            Kill(newproject & ".pas")
            Kill(newproject & "+.dwg")
            Kill(newproject & "_.dwg")
            Kill(newproject & "+.bak")
            Kill(newproject & "_.bak")
            Kill(newproject & ".bak")
            Kill(newproject & ".car")
            Kill(newproject & ".lol")
            Kill(newproject & ".dtr")
            ' Kill accepts wildcards, so every file whose extension starts with "rc" goes.
            Kill(newproject & ".rc*")
            ' Covers 101 extensions, ".l100" through ".l200". Str(100) gives " 100", and Trim
            ' drops the leading space.
            For i = 100 To 200

                Kill(newproject & ".l" & Trim(Str(i)))
            Next

            Kill(newproject & "_ver*.dwg")

        End If

        Exit Sub
ErrorHandler:
        ' Any other error also falls through to GoOn, so the sub closes file number 1 and ends
        ' without a message.
        If Err.Number = 32755 Then 'Operation canceled
            Resume GoOn
        End If
GoOn:
        FileClose(1)

    End Sub

#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUFILEEXIT_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    Private Sub mnuFile_Exit()

#Region "Error Handle"
#End Region

        ExitFunction()

    End Sub


    ''' <summary>
    ''' Looks up the control named Coorlist on surfaceFrm. It then passes sltBlocks to
    ''' RevereseBlocks, and sltBlocks is still Nothing because nothing has been assigned to it.
    ''' </summary>
    Private Sub mnu_reverse()
        Dim sltBlocks As Object
        Dim surv2Frm As Object
        surv2Frm = surfaceFrm.Controls("Coorlist")
        RevereseBlocks(sltBlocks)

    End Sub
    ''' <summary>
    ''' Sender1 is set before the RoadUtil form is created. Show returns at once, so the form runs
    ''' modeless.
    ''' </summary>
    Private Sub mnu_reverse_by_layer()
        Sender1 = "Rotate_points"
        Dim REVERSE_BY_LAYER1A As New RoadUtil

        REVERSE_BY_LAYER1A.Show()
    End Sub

#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUFILEREFRESH_ALL_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Asks before redrawing every layer. If topography or design line data is present, it offers
    ''' to recheck those lines, then marks the point-name layers and every layer that is on for
    ''' drawing and calls mnuFile_Refresh.
    ''' </summary>
    Private Sub mnuFile_Refresh_All()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#Region "Other Variables"
        Dim i As Short
        Dim msg As Short

        ' Final values: -1 means nothing to recheck, 0 means only the .tbl file counts, 3 means
        ' only the .dbl file, 1 means both, and 2 means the tbreaklineA case.
        Dim checkflg As Short = -1
#End Region
#End Region

#Region "Error Handle"
        On Error GoTo ErrorHandler
#End Region

        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)

        RestoreACADWindow(0)

        ' DefaultButton2 makes No the default, so pressing Enter does not start the redraw.
        msg = MsgBox(convertstring("Do you want to redraw ALL layers?", parameters.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.MsgBoxSetForeground + &H40000, AppVerName)
        If msg = MsgBoxResult.Yes Then

            If Dir(project & ".tbl", FileAttribute.Normal) <> "" Then

                ' File number 1 is closed first, because FileOpen on a number that is already open
                ' raises an error.
                FileClose(1)

                FileOpen(1, project & ".tbl", OpenMode.Input)
                ' A file of 50 bytes or less counts as empty: a 40-byte .tbl leaves checkflg at
                ' -1.
                If LOF(1) > 50 Then
                    checkflg = 0
                End If
                FileClose(1)
            End If


            If Dir(project & ".dbl", FileAttribute.Normal) <> "" Then
                FileClose(1)

                FileOpen(1, project & ".dbl", OpenMode.Input)
                If LOF(1) > 50 Then
                    ' A .tbl and a .dbl both over 50 bytes give 0 and then 1, while a .dbl alone
                    ' gives 3.
                    If checkflg = 0 Then
                        checkflg = 1
                    Else
                        checkflg = 3
                    End If
                End If
                FileClose(1)
            Else
                FileClose(1)
            End If

            ' When dosntload returns False for "tbreaklineA", checkflg becomes 2 whatever the two
            ' files gave.
            If dosntload("tbreaklineA") = False Then
                checkflg = 2
            End If

            ' With -1 the second question is skipped and only the redraw follows.
            If checkflg <> -1 Then
                If MsgBox(convertstring(AppVerName & " can go through all Topography & Designed lines (if exist), and check for any changes. This might take few minutes. Do you want to recheck all Topography/Designed lines?", parameters.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.MsgBoxSetForeground, AppVerName) = MsgBoxResult.Yes Then

                    ' Value 2 calls list 2. Value 1 calls lists 0 and then 1. Value 0 calls list 0
                    ' alone, and value 3 calls list 1 alone.
                    If checkflg = 2 Then
                        Call UpdateBreaklinesByList(2)
                    Else
                        If checkflg = 1 Then
                            Call UpdateBreaklinesByList(0)
                            Call UpdateBreaklinesByList(1)
                        Else
                            If checkflg = 0 Then
                                Call UpdateBreaklinesByList(0)
                            End If
                            If checkflg = 3 Then
                                Call UpdateBreaklinesByList(1)
                            End If
                        End If
                    End If

                End If
            End If


            cil(LayersName("Topopointsnames")) = True
            cil(LayersName("Designpointsnames")) = True
            ' Entries are only set True here, never False, so layers already marked stay marked.
            For i = LBound(cil) To UBound(cil)
                If isLayerOn(i) Then cil(i) = True
            Next

            ' The actual redraw happens in mnuFile_Refresh, which has its own error handler.
            mnuFile_Refresh()

        End If

        Exit Sub
' Any error ends the redraw with a message, and the later steps are skipped.
ErrorHandler:
        ' Closes file number 1 in case the error hit while a .tbl or .dbl file was open.
        FileClose(1)
        MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)

    End Sub


#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUPICKHEIGHT (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Runs only while ewPickHeight is True. It starts a pick-point command and clears the flag, so
    ''' later calls do nothing until the flag is True again.
    ''' </summary>
    Private Sub mnuFile_Pick_Height()

#Region "Error Handle"
#End Region

        If ewPickHeight = True Then
            AcadCommands.AcadCommnadsMode.CommandPickPoint(AcadCommands.ParentControlType.mainToolBarPick, "Pick height/(Esc)nd:")
            ewPickHeight = False
        End If

    End Sub


    Private Sub mnuFile_LayersSettings()

        Dim LayersSettingsFrm = New LayersSettings_frm()
        LayersSettingsFrm.ShowDialog()
    End Sub


#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUFILEREFRESH_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Stops with a cleared status line if the coordinate check fails. Otherwise it updates the
    ''' layers and refreshes the drawing, zooming to extents once when NeedZoomExtents asks for it.
    ''' </summary>
    Private Sub mnuFile_Refresh()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#End Region

        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)

#Region "Error Handle"
        ' readparameters above runs before this handler is set, so an error there is not caught
        ' here.
        On Error GoTo ErrorHandler
#End Region

        Cursor.Current = Cursors.WaitCursor
        If Not TopographySurface.Check_Coordinates() Then
            printstatus("", 0)
            Exit Sub
        End If
        RestoreACADWindow(0)

        printstatus(convertstring("Refreshing drawing...", parameters.lang), 11)
        Logger.LogDebug("Start Create Points")
        UpdateLayers()
        Logger.LogDebug("End Create Points")
        ' NeedZoomExtents is cleared after one zoom, so the next refresh uses a plain refresh.
        If (NeedZoomExtents) Then
            ACADrefresh("EXTENTS")
            NeedZoomExtents = False
        Else
            Logger.LogDebug("Start Refresh Points")
            ACADrefresh("")
            Logger.LogDebug("End Refresh Points")
        End If

        Cursor.Current = Cursors.Default
        printstatus("", 0)

        Exit Sub
' Restores the cursor and status line before showing the error.
ErrorHandler:
        Cursor.Current = Cursors.Default
        printstatus("", 0)
        MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
    End Sub

    Private Sub mnuFile_Configuration()
        Dim Configfrm As New Config
        Configfrm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Unlike the import handler, this rebuilds the bottom pane whenever it exists, whatever its
    ''' title. When PanesBottom is Nothing, no pane is made.
    ''' </summary>
    Private Sub mnuTopo_Coordinates()
        Dim parameters As GeneralParameters.Parameters = Nothing

        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
        If Not PanesBottom Is Nothing Then
            PanesBottom.Close()
            PanesBottom.Id = 0
            PanesBottom = Nothing
            GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
            PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
            PanesBottom.Title = convertstring("Topography coordinates", parameters.lang)
            PanesBottom.Options = PaneOptions.PaneNoHideable
        End If
    End Sub
#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUTOPO_CONTOURS_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Clears the current work with delete_all and readies the surface form for topography. It
    ''' rebuilds the bottom pane when needed and opens a new TcontoursA form in a right-docked pane
    ''' with Id 3.
    ''' </summary>
    Private Sub mnuTopo_Contours()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#End Region

#Region "Error Handle"
        ' The Catch shows every exception in a message, and a failure part way through leaves the
        ' panes as far as they had got.
        Try
#End Region

            Call delete_all()
            ' Get general parameters
            GlobalParams.generalParam.readparameters(parameters)

            ' statussender holds the layer name that LayersName returns for "Topocontours0".
            statussender = LayersName("Topocontours0")

            surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
            ' ***************************************
            If Not PanesBottom Is Nothing Then


                If PanesBottom.Title <> convertstring("Topography coordinates", parameters.lang) Or PanesBottom.Closed = True Then
                    PanesBottom.Hidden = False
                    PanesBottom.Close()
                    PanesBottom.Id = 0
                    PanesBottom = Nothing
                    GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                    PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
                    PanesBottom.Title = convertstring("Topography coordinates", parameters.lang)
                    PanesBottom.Options = PaneOptions.PaneNoHideable
                End If
            End If

            Tcontours = New TcontoursA

            ' Reading Handle creates the window handle, and it is stored before Show and before
            ' CreatePane runs.
            GlobalPanesHandle = Tcontours.Handle.ToInt32

            Tcontours.Show()

            ' PanesRight is replaced here without closing any pane it held before.
            PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)

            PanesRight.Title = convertstring("Topography contours", parameters.lang)

            PanesRight.Options = PaneOptions.PaneNoHideable

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppVerName)
        End Try
    End Sub
#Region "Detailed Description"
    '--------MODULE NAME---------------------------------------------------
    ' MNUTOPO_PLANES_CLICK (MODULE_FILE.BAS)
    '----------------------------------------------------------------------
    'DESCRIPTION:
    '           1.
    'INPUT:
    'OUTPUT:
    '----------------------------------------------------------------------
    'SPECIAL INFO:
    '-----------------------------------------------------------------------
    'CHANGE LOG:   UPDATE DD/MM/YY - WHAT AND WHY
#End Region
    ''' <summary>
    ''' Follows the same steps as mnuTopo_Contours but uses TplanesA and has no error handler, so
    ''' any exception goes to the caller.
    ''' </summary>
    Private Sub mnuTopo_Planes()

#Region "Define variables"
#Region "Main Procedure Variables"
        Dim parameters As GeneralParameters.Parameters = Nothing
#End Region
#End Region

#Region "Error Handle"
#End Region


        Call delete_all()
        ' Get general parameters
        GlobalParams.generalParam.readparameters(parameters)


        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
        ' ***************************************
        If Not PanesBottom Is Nothing Then


            If PanesBottom.Title <> convertstring("Topography coordinates", parameters.lang) Or PanesBottom.Closed = True Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
                PanesBottom.Title = convertstring("Topography coordinates", parameters.lang)
                PanesBottom.Options = PaneOptions.PaneNoHideable
            End If
        End If

        Tplanes = New TplanesA

        GlobalPanesHandle = Tplanes.Handle.ToInt32

        Tplanes.Show()

        PanesRight = DockingPaneManager.CreatePane(3, panesRightWidth, 170, DockingDirection.DockRightOf, Nothing)

        PanesRight.Title = convertstring("Topography Planes", parameters.lang)

        PanesRight.Options = PaneOptions.PaneNoHideable
        ' gchange is set only after both panes are built, so an exception earlier leaves it
        ' unchanged.
        gchange = True

    End Sub
End Class

' Handles four jobs for the main form: opening a project from the recent-files list, switching the
' workspace to the walls vertical alignment view, periodic auto-save, and removing a picture box
' after the command bars are laid out. Opening a recent file reads its path from the registry and
' offers to save pending changes. It then tears down the current project and its panes before the
' new project is loaded and restored. The auto-save timer counts ticks in its Tag and saves only
' when the configured interval is reached. These routines work through shared form-level state
' such as trueproject, PanesBottom and the command bar items.
Option Strict Off
Option Explicit On

Imports AutoCADControl
Imports XtremeCommandBars
Imports XtremeDockingPane
Imports AxXtremeCommandBars
Imports AxXtremeDockingPane
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class ew
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Index selects the registry value RecentFile&lt;Index&gt;. Index is passed ByRef but is only
	''' read.
	''' </summary>
	Private Sub mnuFile_Recent_File(ByRef Index As Short)
		' Until the project switch starts, error 53 resumes at the next statement, so Kill calls
		' on files that are absent do not stop the save. Error 32755 leaves the sub.
		On Error GoTo Error_que
        Dim Parameters As GeneralParameters.Parameters
		Dim error_Renamed As Short
        Dim Esta1 As String
        Dim I As Object
        Dim ii As Short
		
        generalParam.readparameters(Parameters)
        If TrialVersionSurvey Then
            Dim teste As String = convertstring("By choosing ""Sample7"" (located either in """ & "\" & AppVerName & """ or", Parameters.lang) & " " & vbCr & convertstring("""\" & AppVerName & "\\Samples"" folder), this trial version will run as", Parameters.lang) & " " & vbCr & convertstring("the Full package of the software, enabling you to evaluate the full", Parameters.lang) & " " & vbCr & convertstring("options available. In any other case the software will run the", Parameters.lang) & vbCr & convertstring("Survey package only.", Parameters.lang)
            MsgBox(teste, MsgBoxStyle.Information, AppVerName & "/Full package trial")
        End If

        ' Keeps the stored value from its fourth character on. The result is a path without an
        ' extension, because ".prj" is appended further down.
        Esta1 = Mid(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\Recent", "RecentFile" & CStr(Index), Nothing), 4)

        ' Yes saves first, No goes on to open without saving, and Cancel aborts the open. The
        ' prompt is in Spanish when the language setting is 3.
        If werechanges() Then
            If Parameters.lang = 3 Then error_Renamed = CShort(MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel, "Atenciףn !")) _
        Else error_Renamed = CShort(MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel, "Attention!"))
            If error_Renamed = MsgBoxResult.Yes Then
                ' A project still named AppPath\noname has no real file yet, so Save As is used
                ' instead of an in-place save.
                If UCase(trueproject) = UCase(AppPath & "\noname") Then
                    Call Saveas()
                Else
                    SAVING.savedata()
                    If Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then Call saveACAD14dwg(trueproject, AcadVersionSaveAs.None)
                    Call filescopy()
                    ' Runs once per project, guarded by PresenceLOL. Every listed extension from
                    ' the "l2" entry onward is deleted. For example, the list a, l2, b gives ii =
                    ' 1, so project.l2 and project.b are removed. If "l2" is absent, ii stays 0
                    ' and every entry is deleted.
                    If Not PresenceLOL Then
                        For I = 0 To fileslist.Items.Count - 1
                            If VB6.GetItemString(fileslist, I) = "l2" Then
                                ii = I
                                Exit For
                            End If
                        Next I
                        For I = ii To fileslist.Items.Count - 1
                            Kill(trueproject & "." & VB6.GetItemString(fileslist, I))
                        Next I
                        Kill(trueproject & "_ver*.dwg")
                        PresenceLOL = True
                    End If
                    ' Runs once, like the block above, and removes the .bor, .cap and .par files.
                    If Not PresenceCAR Then
                        Kill(trueproject & ".bor")
                        Kill(trueproject & ".cap")
                        Kill(trueproject & ".par")
                        PresenceCAR = True
                    End If
					projectcopy(project, trueproject)
                End If
            ElseIf error_Renamed = CShort(MsgBoxResult.Cancel) Then 
                Exit Sub
            End If
        End If


        ' From here on, any runtime error is reported as the file not being a project.
        On Error GoTo Error_prj
        lastFileName = Esta1 & ".prj"
        ' Drops the last GetDir(lastFileName)+1 characters. lastDirect is later compared with
        ' folder paths that have no trailing backslash.
        lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        Call writesetting(Esta1)
        delete_all()
        ShowFormTraverseDiagram = False
        generalParam.readparameters(Parameters)
        ' The bottom pane is rebuilt unless it is already open with the "Topography coordinates"
        ' title. The form handle is stored before CreatePane, the same order the walls view uses.
        If Not PanesBottom Is Nothing Then
            If PanesBottom.Title <> convertstring("Topography coordinates", Parameters.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
				PanesBottom.Title = convertstring("Topography coordinates", Parameters.lang)
				PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
			End If
		End If
		' trueproject is switched only after the previous surface form is unloaded. File restore,
		' scale setup and version loading then run against the new path.
		surfaceFrm.SurfaceFormUnload()
		trueproject = Esta1
		resetNONAME()
		RestoreFiles()
		
		Call FillSystemScale()
		OpenVer(trueproject)
		
		open_sub()
		SimulateRoad = Nothing
		NumRoadSim = 0
		SeenRoadsForm = False
		RoadDefYellowLine = Nothing
		
        If TrialVersionSurvey Then
            ' A trial build enables the full menus only for sample7 opened from the application
            ' folder, or its samples subfolder, on drive C or D.
            If UCase(trueproject) = UCase(lastDirect & "\sample7") And (LCase(lastDirect) = "c:\" & AppVerName & "\samples" Or LCase(lastDirect) = "c:\" & AppVerName Or LCase(lastDirect) = "d:\" & AppVerName & "\samples" Or LCase(lastDirect) = "d:\" & AppVerName) Then
                ShowHideM(1)
            Else
                ShowHideM(0)
            End If
        End If
        ' With DalmezaStyle, pipesCompupeAirValve is set to 1 on every project open.
        If DalmezaStyle Then
            ' Parameters are re-read just before the write, so the stored record changes only in
            ' pipesCompupeAirValve.
            generalParam.readparameters(Parameters)
            Parameters.pipesCompupeAirValve = 1
            generalParam.writeparameters(Parameters)
        End If

        ' Resets the progress bar and percent counter left over from loading.
        change_control()
        ProgressBar.Value = 0
        ProgressBar.Visible = False
        percent = 0
        Exit Sub
Error_que: 
        Select Case Err.Number
            Case Is = 53
                Resume Next
            Case Is = 32755
                Exit Sub
            Case Else
                MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error Message")
                FileClose(1)
        End Select
' File number 1 is closed in case a read left it open, before the user is told the file is not a
' project.
Error_prj: 
        FileClose(1)
        Err.Clear()
        MsgBox(convertstring("File doesnt seem to be a project", Parameters.lang), MsgBoxStyle.Information, convertstring("Error Message", Parameters.lang))
        Exit Sub
	End Sub

	Private Sub mnuWalls_Vertical_Alignment()
		Dim Parameters As GeneralParameters.Parameters
		Dim iii As Object
		
		' Every error resumes at the next statement, so later layout steps still run if an earlier
		' one fails.
		On Error GoTo Error_que
		SenderOfWall = 1
		generalParam.readparameters(Parameters)
		
		Call delete_all()
		' Longtdu is shown and hidden at once, so the form exists without being visible. Its
		' handle is stored before the bottom pane is created.
		If Not PanesBottom Is Nothing Then
			PanesBottom.Close()
			PanesBottom.Id = 0
			PanesBottom = Nothing
			
			Longtdu = New VerticalAlignmentBottomA
			Longtdu.ViewMode = FormViewMode.vmWallsVertical
			GlobalPanesHandleBottom = Longtdu.Handle.ToInt32
			Longtdu.Show()
			Longtdu.Hide()
			
			PanesBottom = DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
			PanesBottom.Title = convertstring("Vertical Alignment", Parameters.lang)
			PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
		End If
		
		RoadsVAList = New VerticalAlignmentListA
		RoadsVAList.ViewMode_Renamed = FormViewMode.vmWallsVertical
		GlobalPanesHandle = RoadsVAList.Handle.ToInt32
		RoadsVAList.Show()
		
		' The list form's handle is stored before the right pane with id 3 is created.
		PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf)
		PanesRight.Title = convertstring("Walls Vertical Alignment", Parameters.lang)
		PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
		
		' Controls 3 to 7 of bar 5 are hidden when AcadVersion is set and shown otherwise.
		If AcadVersion Then
			CommandBarsMain.Item(5).Controls.Item(3).Visible = False
			CommandBarsMain.Item(5).Controls.Item(4).Visible = False
			CommandBarsMain.Item(5).Controls.Item(5).Visible = False
			CommandBarsMain.Item(5).Controls.Item(6).Visible = False
			CommandBarsMain.Item(5).Controls.Item(7).Visible = False
		Else
			CommandBarsMain.Item(5).Controls.Item(3).Visible = True
			CommandBarsMain.Item(5).Controls.Item(4).Visible = True
			CommandBarsMain.Item(5).Controls.Item(5).Visible = True
			CommandBarsMain.Item(5).Controls.Item(6).Visible = True
			CommandBarsMain.Item(5).Controls.Item(7).Visible = True
		End If
		
		' FLAG_MainResize is False while bars 1, 2 and 4 are hidden, and is set back to True
		' before bar 5 is shown.
		FLAG_MainResize = False
		CommandBarsMain.Item(1).Visible = False
		CommandBarsMain.Item(2).Visible = False
		CommandBarsMain.Item(4).Visible = False
		
		FLAG_MainResize = True
		
		CommandBarsMain.Item(5).Visible = True
		
		Dim ttt1, ttt2, ttt3, ttt4 As Integer
		If AcadVersion Then
			ROADS.Doc1.Application.ZoomExtents()
		Else
			CtlAutoCAD1.Visible = False
			CommandBarsMain.GetClientRect(ttt2, ttt1, ttt3, ttt4)
			VerticalAlignmentPic.Show()
		End If
		
		gchange = True
		Exit Sub
Error_que: 
		iii = 0
		Resume Next
	End Sub

	''' <summary>
	''' Tag counts ticks, and an empty Tag reads as 0. With autosaveinterval = 5, ticks one to four
	''' raise Tag from 0 to 4. The fifth tick finds 4 not below 4, resets Tag to 0 and saves.
	''' </summary>
	Private Sub TimerAutoSave_Tick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TimerAutoSave.Tick
		Dim Parameters As GeneralParameters.Parameters
		
		On Error GoTo ErrorHandler
		
        generalParam.readparameters(Parameters)
        If Val(TimerAutoSave.Tag) < Parameters.autosaveinterval - 1 Then
            TimerAutoSave.Tag = Val(TimerAutoSave.Tag) + 1
        Else
            TimerAutoSave.Tag = 0
            ' The timer is disabled when auto-save is off or TrialFullVersion is set. Nothing here
            ' enables it again.
            If Parameters.autosave Then
                If Not TrialFullVersion Then
                    ' AutoSaveProcess is True only for the duration of the save call.
                    AutoSaveProcess = True
                    GeneralSaveProject()
                    AutoSaveProcess = False
                Else
                    TimerAutoSave.Enabled = False
                End If
            Else
                TimerAutoSave.Enabled = False
            End If
        End If

        Return
ErrorHandler: 
        ' Errors are discarded, so a failed save leaves the timer running.
        Err.Clear()
        Return
    End Sub
	
	''' <summary>
	''' Recalculates the command bar layout, then detaches ctlPictureBox and clears its image. The
	''' error path does the same removal, so the picture box is removed even if the layout call
	''' fails.
	''' </summary>
	Public Sub SetColorBegin()
        On Error GoTo ErrorHandler1
		
        CommandBarsMain.RecalcLayout()
        Me.Controls.Remove(ctlPictureBox)
        ctlPictureBox.Image = Nothing
        Exit Sub
ErrorHandler1: 
        Err.Clear()
        Me.Controls.Remove(ctlPictureBox)
        ctlPictureBox.Image = Nothing
        Return
    End Sub
	
End Class

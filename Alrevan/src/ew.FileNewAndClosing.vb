' Handles the main form's closing and several menu actions: showing road forms, opening tutorials
' and starting a new project. Starting a new project can first save the current one through
' savedata, filescopy and projectcopy. It then asks for a new .prj path, rebuilds the topography
' pane and resets global road state. projectcopy copies files that share a base path, driven by
' the fileslist extensions and the PresenceLOL and PresenceCAR flags, which mnuFile_New sets
' before calling it. Errors are handled by On Error jumps that either resume or end the routine
' quietly.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class ew
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Closing is always cancelled here. The form goes away only through CloseVertivalAlignment or
	''' ExitFunction.
	''' </summary>
	Private Sub ew_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim CloseReason As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		' Assigning 1 converts to True, so the Cancel written back at the end stops the default
		' close in every case.
		Cancel = 1
		' When DosntLoad gives anything other than True for the vertical alignment list, that list
		' is closed instead of calling ExitFunction.
		If DosntLoad("VerticalAlignmentListA") <> True Then
			RoadsVAList.CloseVertivalAlignment()
		Else
			ExitFunction()
		End If
		eventArgs.Cancel = Cancel
	End Sub
	Private Sub ew_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub
#End Region
	Private Sub mnuRoads_Visibility()
		delete_all()
		RoadVisibility.Show()
	End Sub
	Private Sub mnuRoads_BridgesList()
	End Sub
	Private Sub mnuRoads_BridgeAlignment()
	End Sub

	Private Sub mnuRoads_BridgesTonnels()
		Dim Local_Renamed As Object
		Dim cc As GeneralParameters.Parameters
		delete_all()
		GlobalParams.generalParam.readparameters(cc)
		Local_Renamed = New RoadBridgesTonnelsA
		' The new form's handle is stored globally before the right-hand pane with id 3 is
		' created.
		GlobalPanesHandle = Local_Renamed.Handle.ToInt32
		Local_Renamed.show()
		PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.xtpDockRight)
		' cc is read only for its language code, which translates the pane title.
		PanesRight.Title = convertstring("Bridges/Tunnels", cc.lang)
		PanesRight.Options = XtremeDockingPane.PaneOptions.xtpPaneNoHideable
		gchange = True
	End Sub

	Private Sub mnuRoads_Extract()
		delete_all()
		Can5 = False
		SenderOfCross = 2
		RoadSection.Show()
		RoadSection.LeftSl2.Visible = False
		' ToolFrame height comes from the client height minus 50, converted with the VB6
		' user-scale helpers.
		RoadSection.ToolFrame.Height = VB6.ToPixelsUserHeight(RoadSection.ClientRectangle.Height - 50, 10441.4, 690)
		' Width and height are recalculated only when the client area exceeds 100, so the height
		' set just above stays for small windows.
		If RoadSection.ClientRectangle.Width > 100 Then RoadSection.ToolFrame.Width = VB6.ToPixelsUserWidth(RoadSection.ClientRectangle.Width - 100, 17070, 1138)
		If RoadSection.ClientRectangle.Height > 100 Then RoadSection.ToolFrame.Height = VB6.ToPixelsUserHeight(RoadSection.ClientRectangle.Height - 50, 10441.4, 690)
		RoadSection.Visible = True
	End Sub

	''' <summary>
	''' Opens tutorials with ShellExecute's "Open" verb: the local Tutorials.html under AppPath when
	''' DalmezaStyle is True, otherwise a web page. The returned code in chto is not checked, and
	''' any error jumps to the empty handler.
	''' </summary>
	Private Sub mnuHelp_Tutorials()
		On Error GoTo outabank
		If DalmezaStyle = True Then
			Dim chto As Short
			Dim so As String
			so = "Open"
			Dim mypath As String
			mypath = AppPath & "\Tutorials\Tutorials.html"
			Dim params As String = ""
			Dim StartIn As String = "c:\"
			chto = ShellExecute(0, so, mypath, params, StartIn, 1)
		Else
			Dim chto As Short
			Dim so As String
			so = "Open"
			Dim mypath As String
			mypath = "https://vendor.example/support/product-tutorials"
			Dim params As String = ""
			Dim StartIn As String = "c:\"
			chto = ShellExecute(0, so, mypath, params, StartIn, 1)
		End If
		Exit Sub
outabank:
	End Sub

	Private Sub mnuFile_New()
		On Error GoTo outabank
		Dim Response As Object
		Dim mystring As String
		Dim newproject As String
		Dim prompt As String
		Dim i As Short
		Dim kk As Short
		Dim params As GeneralParameters.Parameters

		GlobalParams.generalParam.readparameters(params)
		
		If TrialVersionSurvey = True Then
			prompt = convertstring("By choosing ""Sample7"" as your project name, locating it either", params.lang) & " " & vbCr
			prompt = prompt & convertstring("in ""\" & AppVerName & """ or ""\" & AppVerName & """\\Samples"" folder, this", params.lang) & " " & vbCr
			prompt = prompt & convertstring("trial version will run as the Full package of the software, enabling", params.lang) & " " & vbCr
			prompt = prompt & convertstring("you to evaluate the full options available. In any other case the", params.lang) & " " & vbCr
			prompt = prompt & convertstring("software will run the Survey package only.", params.lang)
			MsgBox(prompt, MsgBoxStyle.Information, AppVerName & "/" & "Full package trial")
		End If

		' Both flags start False so the save branch below deletes the leftover files before
		' copying.
		PresenceLOL = False
		PresenceCAR = False
		' If project is saved automatically save prototypes(save changes to) and if not exit from new
		If werechanges() Then
			If params.lang = 3 Then
				Response = MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Atenciףn !")
			Else
				Response = MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Attention!")
			End If
			If Response = MsgBoxResult.Yes Then
				' A project still named noname under AppPath has no real name yet, so it goes
				' through Saveas instead of being saved in place.
				If UCase(trueproject) = UCase(AppPath & "\noname") Then
					Saveas()
				Else
					savedata()
					percent = 60
					' The drawing is saved only when a14 is set and the project's file name is not
					' "prototype".
					If a14 = True And Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
					filescopy()
					If PresenceLOL = False Then
						' Finds the "l2" entry in fileslist. Every extension from that entry to
						' the end is deleted for trueproject, together with its _ver*.dwg files.
						For kk = 0 To fileslist.Items.Count - 1
							If VB6.GetItemString(fileslist, kk) = ("l2") Then
								i = kk
								Exit For
							End If
						Next
						For kk = i To fileslist.Items.Count - 1
							Kill(trueproject & "." & VB6.GetItemString(fileslist, kk))
						Next
						Kill(trueproject & "_ver*.dwg")
						PresenceLOL = True
					End If
					' Removes the bor, cap and par files and sets PresenceCAR, so projectcopy
					' skips those extensions.
					If PresenceCAR = False Then
						Kill(trueproject & ".bor")
						Kill(trueproject & ".cap")
						Kill(trueproject & ".par")
						PresenceCAR = True
					End If
					' With both flags True, projectcopy stops at the "l2" entry and leaves bor,
					' cap and Par out.
					projectcopy(project, trueproject)
					percent = 60
					ProgressBarFinish()
				End If
			End If
		End If
		' Left True, so a later projectcopy call stops copying at the "l2" entry.
		PresenceLOL = True
' The dialog returns here when the chosen project already exists.
NewD: 
		Me.Activate()
		SaveFileDialog1.Title = "New project"
		SaveFileDialog1.Filter = "Project Files (*.prj)" & "|*.prj"
		SaveFileDialog1.FilterIndex = 1
		SaveFileDialog1.InitialDirectory = lastDirect
		ShowFormTraverseDiagram = False

		Dim sPath As String

		GlobalParams.generalParam.readparameters(params)

		sPath = params.projects
		' A non-empty projects folder from the parameters overrides lastDirect as the starting
		' folder.
		if not sPath="" then	
	   		SaveFileDialog1.InitialDirectory = sPath
		end if
		
		If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
			lastFileName = SaveFileDialog1.FileName
			' If GetDir returns 5 for C:\p\a.prj, which is 10 characters, Left keeps 4 characters,
			' giving C:\p.
			lastDirect = Microsoft.VisualBasic.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
			newproject = cut_point(SaveFileDialog1.FileName)
			' newproject is the base path for all project files. Dir on its .prj name detects an
			' existing project.
			mystring = Dir(newproject & ".prj")
			If mystring <> "" Then
				prompt = convertstring("Project already exist", params.lang)
				MsgBox(prompt, MsgBoxStyle.Information, convertstring("Error Message", params.lang))
				GoTo NewD
			End If
		Else
			Exit Sub
		End If
		percent = 100
		delete_all()
		surfaceFrm.SurfaceFormUnload()
		If (PanesBottom Is Nothing) = False Then
			' The bottom pane is rebuilt only when it shows another title or is closed. Its old id
			' is cleared and the surface form's handle is stored before the new pane is created.
			If PanesBottom.Title <> convertstring("Topography coordinates", params.lang) Or PanesBottom.Closed = True Then
				PanesBottom.Close()
				PanesBottom.Id = 0
				PanesBottom = Nothing
				GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
				 
				PanesBottom = DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.xtpDockBottom)
				PanesBottom.Title = convertstring("Topography coordinates", params.lang)
				PanesBottom.Options = XtremeDockingPane.PaneOptions.xtpPaneNoHideable
			End If
		End If
		surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)

		' trueproject must switch to the new base path before new_sub runs.
		trueproject = newproject
		new_sub()
		SimulateRoad = Nothing
		NumRoadSim = 0
		SeenRoadsForm = False
		RoadDefYellowLine = Nothing
		If TrialVersionSurvey = True Then
			' In the trial, full menus come on only for sample7 in the listed C: or D: folders.
			' Every other name gets ShowHideM(0).
			If UCase(trueproject) = UCase(lastDirect & "\sample7") And (LCase(lastDirect) = "c:\" & AppVerName & "\samples" Or LCase(lastDirect) = "c:\" & AppVerName Or LCase(lastDirect) = "d:\" & AppVerName & "\samples" Or LCase(lastDirect) = "d:\" & AppVerName) Then
				ShowHideM(1)
			Else
				ShowHideM(0)
			End If
		End If
		FillSystemScale()
		
		' When a .rod file exists for project, an open db and its ws are closed and cleared, db
		' first.
		If Dir(project & ".rod") <> "" Then
			If Not db Is Nothing Then
				db.Close()
				db = Nothing
				DbOpen = False
				ws.Close()
				FLAG1 = False
				ws = Nothing
			End If
		End If
		NeedZoomExtents = True

		' In DalmezaStyle the air valve computation flag is saved as 1 for the new project.
		If DalmezaStyle = True Then
			' Write to general parameters compute air valve
			GlobalParams.generalParam.readparameters(params)
			params.pipesCompupeAirValve = 1
			GlobalParams.generalParam.writeparameters(params)
		End If


		change_control()

		Exit Sub
outabank: 
		' Error 53 (file not found), for example from Kill on a missing file, resumes at the next
		' statement. Any other error ends the routine silently.
		If Err.Number = 53 Then Resume Next
	End Sub

	''' <summary>
	''' Copies each fileslist extension from the Source base path to the target base path, followed
	''' by the .pas file, the numbered files and the .3db file.
	''' </summary>
	Public Sub projectcopy(ByRef Source As String, ByRef target As String)
		On Error GoTo outabank
		Dim i As Short
		Dim kol_Renamed As Short
		Dim destination As String
		Dim full_target1 As String
		Dim full_target2 As String
		Dim full_target3 As String
		kol_Renamed = 2
		For i = 0 To fileslist.Items.Count - 1
			If PresenceLOL = True And fileslist.Items(i) = ("l2") Then Exit For
			destination = target & "." & fileslist.Items(i)
			Err.Clear()
			' With PresenceCAR False, or trueproject being AppPath\prototype, every listed
			' extension is copied when the source exists. Otherwise bor, cap and Par are skipped.
			If PresenceCAR = False Or UCase(trueproject) = UCase(AppPath & "\prototype") Then
				If Dir(Source & "." & fileslist.Items(i)) <> "" Then FileCopy(Source & "." & fileslist.Items(i), destination)
			Else
				If PresenceCAR = True And fileslist.Items(i) <> "bor" And fileslist.Items(i) <> "cap" And fileslist.Items(i) <> "Par" Then
					' DoEventsSafetly runs before the rod and pip copies.
					If fileslist.Items(i) = "rod" Or fileslist.Items(i) = "pip" Then DoEventsSafetly()
					If Dir(Source & "." & fileslist.Items(i)) <> "" Then FileCopy(Source & "." & fileslist.Items(i), destination)
				End If
			End If
		Next 
		' The .pas file is copied only when the target does not already have one.
		If Dir(target & ".pas") = "" Then
			Err.Clear()
			FileCopy(Source & ".pas", target & ".pas")
		End If
		' Four numbered families are copied for i from 0 to 120. For example, i = 7 gives
		' target.rc27, .rco7, .rcod7 and .rcos7.
		For i = 0 To 120
			full_target1 = target & ".rc2" & Trim(Str(i))
			full_target2 = target & ".rco" & Trim(Str(i))
			full_target3 = target & ".rcod" & Trim(Str(i))
			Dim full_target4 As String
			full_target4 = target & ".rcos" & Trim(Str(i))
			Err.Clear()
			If Dir(Source & ".rc2" & Trim(Str(i))) <> "" Then FileCopy(Source & ".rc2" & Trim(Str(i)), full_target1)
			If Dir(Source & ".rco" & Trim(Str(i))) <> "" Then FileCopy(Source & ".rco" & Trim(Str(i)), full_target2)
			If Dir(Source & ".rcod" & Trim(Str(i))) <> "" Then FileCopy(Source & ".rcod" & Trim(Str(i)), full_target3)
			If Dir(Source & ".rcos" & Trim(Str(i))) <> "" Then FileCopy(Source & ".rcos" & Trim(Str(i)), full_target4)
		Next i
		' The target's .3db mirrors the source. If the source has none, the target's copy is
		' deleted and EraseSimulationType is called.
		If Dir(Source & ".3db") <> "" Then
			FileCopy(Source & ".3db", target & ".3db")
		Else
			If Dir(target & ".3db") <> "" Then
				Kill(target & ".3db")
				EraseSimulationType()
			End If
		End If

		SaveVer(Source, target)
		' Progress 93 becomes 100 and 38 becomes 40. 64 is left as is, and any other value becomes
		' 46 together with percent.
		If ProgressBar.Value = 93 Then
			ProgressBar.Value = 100
		ElseIf ProgressBar.Value = 38 Then 
			ProgressBar.Value = 40
		Else
			If ProgressBar.Value <> 64 Then ProgressBar.Value = 46 : percent = 46
		End If
		Exit Sub
' Any error resumes at the next statement, so one failed copy does not stop the remaining ones.
outabank: 
		Dim response As Object
		response = 0
		Resume Next
	End Sub
End Class

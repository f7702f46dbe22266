' Opens, saves and backs up projects for the main form. The routines share state with the rest of
' the class through fields such as project, trueproject, DbOpen, gchange, percent and the Presence
' flags. Both open routines first close the DAO workspace and database on project.rod. They then
' offer to save pending changes with the same steps mnuFile_Save uses, clear the current drawing,
' rebuild the bottom pane and load the new project through open_sub. Saving writes data, drawing
' and support files, deletes files that no longer apply, calls projectcopy from project to
' trueproject and can add a rotating zip backup, reporting progress through percent and
' ProgressBarFinish.
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick a .prj file and loads it as the current project. The database is closed
    ''' up front. The early exits that leave without loading (Cancel at the save prompt or in the
    ''' dialog) reopen it when DbOpen is still False, through OpenDb or directly through the DAO
    ''' engine.
    ''' </summary>
    Public Sub mnuFile_Open()
        On Error GoTo Excep
        Dim f As Short
        Dim j As Object
        Dim iL2 As Short
        Dim file As String
        Dim trueproject1 As String
        Dim param As GeneralParameters.Parameters
        ' param supplies the prompt language here and is read again before each dialog for the
        ' projects folder.
        GlobalParams.generalParam.readparameters(param)

        ' The handles are released only when project.rod exists and DbOpen is set; FLAG1 is
        ' cleared along with them.
        If Dir(project & ".rod") <> "" Then
            If DbOpen Then
                db.Close()
                db = Nothing
                DbOpen = False
                ws.Close()
                FLAG1 = False
                ws = Nothing
            End If
        End If

        If TrialVersionSurvey Then
            Dim MsgTrial As String
            MsgTrial = convertstring("By choosing " & Chr(34) & "Sample7" & Chr(34) & " (located either in " & Chr(34) & "\" & AppVerName & Chr(34) & " or", param.lang) & " " & Chr(13)
            MsgTrial = MsgTrial & convertstring(Chr(34) & "\" & AppVerName & "\\Samples" & Chr(34) & " folder), this trial version will run as", param.lang) & " " & Chr(13)
            MsgTrial = MsgTrial & convertstring("the Full package of the software, enabling you to evaluate the full", param.lang) & " " & Chr(13)
            MsgTrial = MsgTrial & convertstring("options available. In any other case the software will run the", param.lang) & Chr(13)
            MsgTrial = MsgTrial & convertstring("Survey package only.", param.lang)
            MsgBox(MsgTrial, MsgBoxStyle.Information, AppVerName & "/Full package trial")
        End If

        ' Yes saves first, No goes straight to the dialog without saving, and Cancel abandons the
        ' open.
        If werechanges() Then
            If param.lang = 3 Then
                f = MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation, "Atenciףn !")
            Else
                f = MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation, "Attention!")
            End If
            If f = vbYes Then
                ' A project still named noname in the application folder has no path of its own,
                ' so it goes through Saveas.
                If UCase(trueproject) = UCase(AppPath & "\noname") Then
                    Saveas()
                Else
                    Call SAVING.savedata()
                    ' With TrialFullVersion, the drawing export, file copy, cleanup and
                    ' projectcopy steps are skipped and control jumps to the dialog at A.
                    If TrialFullVersion Then
                        GoTo A
                    End If
                    percent = 60
                    ' The text after the last backslash is compared case-sensitively, so only a
                    ' project named exactly prototype skips the drawing export.
                    If Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then
                        saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
                    End If
                    filescopy()
                    ' Every fileslist entry from "l2" to the end names an extension whose project
                    ' file is deleted. For items a, l2, b, the .l2 and .b files go. If no entry
                    ' reads "l2", iL2 stays 0 and every listed extension is deleted. A missing
                    ' file raises error 53, which the handler resumes past.
                    If Not PresenceLOL Then
                        For j = 0 To fileslist.Items.Count - 1
                            If GetItemString(fileslist, j) = "l2" Then
                                iL2 = j
                                Exit For
                            End If
                        Next j
                        For j = iL2 To fileslist.Items.Count - 1
                            Kill(trueproject & "." & GetItemString(fileslist, j))
                        Next j
                        Kill(trueproject & "_ver*.dwg")
                        PresenceLOL = True
                    End If
                    ' Once PresenceCAR is True, later saves leave .bor, .cap and .par alone.
                    If Not PresenceCAR Then
                        Kill(trueproject & ".bor")
                        Kill(trueproject & ".cap")
                        Kill(trueproject & ".par")
                        PresenceCAR = True
                    End If
                    projectcopy(project, trueproject)
                    percent = 0
                    Call ProgressBarFinish()
                End If
            Else
                If f = vbCancel Then
                    If Not DbOpen Then OpenDb()
                    Exit Sub
                End If
            End If
        End If
A:
        ' The dialog repeats until cut_point of the chosen name plus .prj exists. Cancel leaves
        ' the previous project loaded.
        Do
            Activate()
            OpenFileDialog1.Title = "Open project"
            OpenFileDialog1.Filter = "Project Files (*.prj)|*.prj"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.FileName = eworks.lastFileName
            OpenFileDialog1.InitialDirectory = eworks.lastDirect

            GlobalParams.generalParam.readparameters(param)
            file = param.projects
            ' A non-empty projects folder in the settings overrides the last-used directory.
            If file <> "" Then OpenFileDialog1.InitialDirectory = file
            ShowFormTraverseDiagram = False

            If percent = 46 Then Me.ProgressBar.Visible = True

            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                If Not DbOpen Then
                    ws = DAODBEngine_definst.Workspaces(0)
                    db = ws.OpenDatabase(project & ".rod")
                    DbOpen = True
                End If
                Exit Sub
            Else
                eworks.lastFileName = OpenFileDialog1.FileName
                ' lastDirect keeps the left part of the chosen path, dropping GetDir's count of
                ' characters plus one more.
                eworks.lastDirect = Strings.Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)
                trueproject1 = cut_point(OpenFileDialog1.FileName)
                ' OpenVer runs on the candidate before the existence check, and again on
                ' trueproject once loading starts.
                OpenVer(trueproject1)
                If Dir(trueproject1 & ".prj") = "" Then
                    MsgBox(convertstring("Project not found", param.lang), MsgBoxStyle.Information, convertstring("Error message", param.lang))
                Else
                    Exit Do
                End If
            End If
        Loop
        ' The old content is discarded (delete_all, surface form unload) before trueproject is
        ' switched to the new name.
        writesetting(trueproject1)

        delete_all()
        If PanesBottom IsNot Nothing Then
            ' The pane is recreated when its title is not the topography title in the current
            ' language or it was closed; Or evaluates both sides.
            If PanesBottom.Title <> convertstring("Topography coordinates", param.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Topography coordinates", param.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            End If
        End If
        surfaceFrm.SurfaceFormUnload()
        trueproject = trueproject1
        OpenVer(trueproject)
        resetNONAME()
        Call RestoreFiles()  '21.05.07 (30/10/06)
        FillSystemScale()
        open_sub()
        ' Road simulation state from the previous project is reset here.
        SimulateRoad = Nothing
        NumRoadSim = 0
        SeenRoadsForm = False
        RoadDefYellowLine = Nothing

        ' The full package is shown only for sample7 opened from AppVerName or AppVerName\samples
        ' on drive C or D. The comparisons ignore case, so "C:\X\Samples\SAMPLE7" with lastDirect
        ' "C:\X\Samples" matches when AppVerName is X.
        If TrialVersionSurvey Then
            If UCase(trueproject) = UCase(eworks.lastDirect & "\sample7") And
                   (LCase(eworks.lastDirect) = "c:\" & AppVerName & "\samples" Or LCase(eworks.lastDirect) = "c:\" & AppVerName Or
                      LCase(eworks.lastDirect) = "d:\" & AppVerName & "\samples" Or LCase(eworks.lastDirect) = "d:\" & AppVerName) Then
                ShowHideM(1) 'show full 25.07.06
            Else
                ShowHideM(0) 'show Survey  'TrialVersionSurvey
            End If
        End If
        ' With DalmezaStyle, every open forces pipesCompupeAirValve to 1 in the stored settings.
        If DalmezaStyle Then
            Call GlobalParams.generalParam.readparameters(param)
            param.pipesCompupeAirValve = 1
            Call GlobalParams.generalParam.writeparameters(param)
        End If
        change_control()
        ProgressBar.Value = 100
        NeedZoomExtents = True
        percent = 0
        Call ProgressBarFinish()
        Exit Sub

Excep:
        ' Error 32755 has an empty case, so the handler ends the sub quietly. Errors 53, 91 and
        ' 3024 resume at the next statement, and 3420 first marks the database closed. Any other
        ' error shows its message, closes file number 1 and leaves.
        Select Case Err.Number
            Case 32755 'Cancel
            Case 53 '53 should not occur
                Resume Next
            Case 91 'object ROAD reference is not set; occurs when pressing cancel the second time while in the homomorphic section?
                Resume Next
            Case 3024
                Resume Next
            Case 3420
                DbOpen = False
                Resume Next
            Case Else
                MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error Message")
                FileClose(1)
        End Select
    End Sub

    ''' <summary>
    ''' Loads the prototype project from the application folder with the same close, save prompt and
    ''' pane rebuild as mnuFile_Open, but without a file dialog, trial handling, OpenVer or
    ''' RestoreFiles. Its save branch has no TrialFullVersion jump.
    ''' </summary>
    Private Sub mnuFile_OpenPrototype()
        On Error GoTo Excep
        Dim i As Short
        Dim j As Object
        Dim iL2 As Short
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        On Error GoTo Excep
        If Dir(project & ".rod") <> "" Then
            If DbOpen Then
                db.Close()
                db = Nothing
                DbOpen = False
                ws.Close()
                FLAG1 = False
                ws = Nothing
            End If
        End If
        If werechanges() Then
            If param.lang = 3 Then
                i = MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation, "Atenciףn !")
            Else
                i = MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation, "Attention!")
            End If
            If i = vbYes Then
                If UCase(trueproject) = UCase(AppPath & "\noname") Then
                    Saveas()
                Else
                    Call savedata()
                    percent = 60
                    If Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then
                        saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
                    End If
                    filescopy()
                    If Not PresenceLOL Then
                        For j = 0 To fileslist.Items.Count - 1
                            If GetItemString(fileslist, j) = "l2" Then
                                iL2 = j
                                Exit For
                            End If
                        Next j
                        For j = iL2 To fileslist.Items.Count - 1
                            Kill(trueproject & "." & GetItemString(fileslist, j))
                        Next j
                        Kill(trueproject & "_ver*.dwg")
                        PresenceLOL = True
                    End If
                    If Not PresenceCAR Then
                        Kill(trueproject & ".bor")
                        Kill(trueproject & ".cap")
                        Kill(trueproject & ".par")
                        PresenceCAR = True
                    End If
                    projectcopy(project, trueproject)
                    percent = 0
                    Call ProgressBarFinish()
                End If
            Else
                If i = vbCancel Then
                    If Not DbOpen Then OpenDb()
                    Exit Sub
                End If
            End If
        End If
        Call delete_all()

        If PanesBottom IsNot Nothing Then
            If PanesBottom.Title <> convertstring("Topography coordinates", param.lang) Or PanesBottom.Closed Then
                PanesBottom.Close()
                PanesBottom.Id = 0
                PanesBottom = Nothing
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32
                PanesBottom = DockingPaneManager.CreatePane(1, 200, panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf)
                PanesBottom.Title = convertstring("Topography coordinates", param.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            End If
        End If
        surfaceFrm.SurfaceFormUnload()
        ' Because the name is prototype, later saves of this project skip the drawing export.
        trueproject = AppPath & "\prototype"
        resetNONAME()
        open_sub()
        change_control()
        ProgressBar.Value = 100
        percent = 0
        Call ProgressBarFinish()
        Exit Sub

' Only 53 and 3420 resume. Any other error shows a message, closes file number 1 and leaves.
Excep:
        Select Case Err.Number
            Case 53
                Resume Next
            Case 3420
                DbOpen = False
                Resume Next
        End Select
        MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error Message")
        FileClose(1)
    End Sub

    ''' <summary>
    ''' blsaveas is True only while Saveas runs. Afterwards the files are copied and the bar holds
    ''' at 100 for 100 ms before it is finished.
    ''' </summary>
    Private Sub mnuFile_Save_As()
        blsaveas = True
        Call Saveas()
        filescopy()
        ProgressBar.Value = 100
        Sleep(100)
        Call ProgressBarFinish()
        percent = 0
        blsaveas = False
    End Sub

    ''' <summary>
    ''' A noname project takes the Save As path. A named one gets data, drawing and support files
    ''' written, the same cleanup as in mnuFile_Open, an optional backup and then projectcopy.
    ''' gchange is cleared only when the sub runs to its end.
    ''' </summary>
    Private Sub mnuFile_Save()
        Dim j As Object
        Dim iL2 As Short
        Dim param As GeneralParameters.Parameters
        percent = 13
        On Error GoTo Excep
        GlobalParams.generalParam.readparameters(param)


        If UCase(trueproject) = UCase(AppPath & "\noname") Then
            Me.blsaveas = True
            Saveas()
            filescopy()
            ProgressBar.Value = 100
            Sleep(100)
            Call ProgressBarFinish()
            percent = 0
            Me.blsaveas = False
        Else
            Call savedata()
            percent = 60
            If Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then
                saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
            End If
            filescopy()
            If Not PresenceLOL Then
                For j = 0 To fileslist.Items.Count - 1
                    If GetItemString(fileslist, j) = "l2" Then
                        iL2 = j
                        Exit For
                    End If
                Next j
                For j = iL2 To fileslist.Items.Count - 1
                    Kill(trueproject & "." & GetItemString(fileslist, j))
                Next j
                ' Unlike the open routines, this delete is guarded by Dir, so no error 53 arises
                ' when no version drawings exist.
                If Dir(trueproject & "_ver*.dwg") <> "" Then Kill(trueproject & "_ver*.dwg")
                PresenceLOL = True
            End If
            If Not PresenceCAR Then
                Kill(trueproject & ".bor")
                Kill(trueproject & ".cap")
                Kill(trueproject & ".par")
                PresenceCAR = True
            End If
            ' The backup runs before projectcopy and zips the folder that holds trueproject.
            If param.SaveBackupProject Then SaveBackupProj()
            projectcopy(project, trueproject)
            percent = 0
            Call ProgressBarFinish()
        End If

        gchange = False
        Exit Sub
' Only error 53 resumes, so a missing file for Kill is skipped. Any other error shows a message
' and leaves the sub here, before gchange is cleared, and the project stays marked as changed.
Excep:
        Select Case Err.Number
            Case 53 '53 should not occur
                Resume Next
            Case Else
                MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, "Error Message")
        End Select
    End Sub

    ''' <summary>
    ''' Keeps up to SaveBackupVerNum zip copies of the project folder in SaveBackupPath, named
    ''' n_name.zip with 1 the oldest. An empty backup path does nothing.
    ''' </summary>
    Public Sub SaveBackupProj() 'save zip file (all project directory)
        Dim param As GeneralParameters.Parameters
        Dim trueproj() As String
        Dim trueproj1, zip, BackupPath, newzipfile, direc As String
        Dim fileobj As New Scripting.FileSystemObject
        Dim i, k As Object
        Dim verno As Short
        On Error GoTo Excep

        GlobalParams.generalParam.readparameters(param)
        BackupPath = param.SaveBackupPath
        If BackupPath = "" Then Exit Sub
        ' Forward slashes become backslashes first, so the last segment is the project name:
        ' "C:/work/road1" gives "road1".
        trueproj = Split(Replace(trueproject, "/", "\"), "\")
        trueproj1 = trueproj(UBound(trueproj)) 'project name
        ' The first free number is used. If all numbers are taken, 1 is deleted, the rest shift
        ' down and the new backup takes the top number. With SaveBackupVerNum 3 and 1_, 2_ and 3_
        ' present, 2_ becomes 1_, 3_ becomes 2_ and the new file is 3_. With 0 or less, the loop
        ' never runs and verno stays 0, giving 0_name.zip.
        For i = 1 To param.SaveBackupVerNum 'verno = smallest version number available to save
            If Dir(BackupPath & "\" & i & "_" & trueproj1 & ".zip") = "" Then
                verno = i 'verno = smallest version number available to save
                Exit For
            Else
                If i = param.SaveBackupVerNum Then
                    Kill(BackupPath & "\" & 1 & "_" & trueproj1 & ".zip") 'kill the "oldest" file in the list
                    For k = 2 To param.SaveBackupVerNum 'rename all files: oldest = ver1, ..., last number = latest version
                        Rename(BackupPath & "\" & k & "_" & trueproj1 & ".zip", BackupPath & "\" & k - 1 & "_" & trueproj1 & ".zip")
                    Next k
                    verno = param.SaveBackupVerNum 'this file is available for saving the project
                End If
            End If
        Next i
        zip = BackupPath & "\zip"
        newzipfile = BackupPath & "\" & CStr(verno) & "_" & trueproj1 & ".zip"
        ' direc is trueproject minus the name and one separator: "C:\work\road1" gives "C:\work",
        ' so the next line removes "C:\work.zip".
        direc = Mid(trueproject, 1, Len(trueproject) - Len(trueproj1) - 1)
        If Dir(direc & ".zip") <> "" Then File.Delete(direc & ".zip") 'delete file from project directory
        ' The folder is staged in a "zip" subfolder of BackupPath, zipped and then removed.
        ' CreateFromDirectory throws if the target zip already exists.
        CopyAllFiles(direc, zip, trueproj1) 'copy project directory to temporary "zip" directory
        ZipFile.CreateFromDirectory(zip, newzipfile) 'create the new zip file
        Directory.Delete(zip, True)  'delete the temporary "zip" directory
        Exit Sub

' Any error ends the backup quietly, with the number kept only in i. The calling save still goes
' on to projectcopy, and a staged zip folder stays in place if the error came before its removal.
Excep:
        i = Err.Number
    End Sub

End Class

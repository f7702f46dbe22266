' Menu handlers for pipelines and walls, the project archive, help PDFs and the licence, all tied
' to the main form. Most pane handlers follow the same order: delete_all clears the workspace,
' readparameters supplies the language code in nn.lang, and a new tool form is created and its
' window handle stored in GlobalPanesHandle. The form is then shown, and a docking pane on the
' right is created and given a translated title. Archiving saves the project, copies its files
' into a temporary folder and zips that folder next to the project. Extraction unpacks a chosen
' zip into its own folder, offers to save the current project, finds a .prj file and reopens the
' program on it.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports XtremeDockingPane
Imports Alrevan.ActiveFormManager
Imports System.Linq
Partial Class ew
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' All steps run inside a Try, so any failure is only logged and leaves whatever panes were
    ''' already set up.
    ''' </summary>
    Private Sub mnuPipelines_Pipelines_List()
        Dim nn As GeneralParameters.Parameters

        Try
            delete_all()
            ' Only nn.lang is read from these parameters here, to translate the pane title.
            Call GlobalParams.generalParam.readparameters(nn)

            Pipes_list = New PipesList_frm
            GlobalPanesHandle = Pipes_list.Handle.ToInt32
            Pipes_list.Show()
            ' Every right-hand pane in these handlers is created with id 3, width panesRightWidth
            ' and height 170; the bottom pane uses id 1.
            PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
            PanesRight.Title = convertstring("Pipelines List", nn.lang)
            PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        Catch ex As Exception
            Logger.LogError("Error mnuPipelines - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the pipelines list handler, this one has no error handling. surfaceFrm is first
    ''' loaded with the design surface data.
    ''' </summary>
    Private Sub mnuPipelines_Layout()

        delete_all()

        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design, False)

        ' No bottom pane is created when PanesBottom is Nothing; an existing one is replaced only
        ' when it is closed or its title is not the translated "Design coordinates".
        If PanesBottom IsNot Nothing Then
            ' Comparing against the translated title means that a change of language also forces
            ' the pane to be rebuilt.
            If PanesBottom.Title <> convertstring("Design coordinates", nn.lang) Or PanesBottom.Closed Then

                PanesBottom.Close()
                ' The old pane's Id is reset and the reference dropped before a new pane is
                ' created with id 1.
                PanesBottom.Id = 0
                PanesBottom = Nothing

                ' The bottom handle is pointed at surfaceFrm before CreatePane, in the same order
                ' the right pane uses with GlobalPanesHandle.
                GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32


                PanesBottom = DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, XtremeDockingPane.DockingDirection.DockBottomOf, Nothing)
                PanesBottom.Title = convertstring("Design coordinates", nn.lang)
                PanesBottom.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            End If
        End If

        Pipes_horizontal = New Pipes_horizontalA
        GlobalPanesHandle = Pipes_horizontal.Handle.ToInt32
        Pipes_horizontal.Show()
        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Layout", nn.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub

    ''' <summary>
    ''' Sections has no pane of its own here; after clearing it hands over entirely to
    ''' Pipes_vertical_CAD.
    ''' </summary>
    Private Sub mnuPipelines_Sections()
        delete_all()
        Pipes_vertical_CAD()

    End Sub

    Private Sub mnuPipelines_Crossing()
        delete_all()

        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)

        Pipes_crossings = New Pipes_crossingsA
        GlobalPanesHandle = Pipes_crossings.Handle.ToInt32

        Pipes_crossings.Show()
        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Crossings", nn.lang)

        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub

    ''' <summary>
    ''' The pane is created before the parameters are read, which only matters for the title set
    ''' below.
    ''' </summary>
    Private Sub mnuPipelines_Reports()
        delete_all()
        Pipes_reports = New Pipes_reportsA
        GlobalPanesHandle = Pipes_reports.Handle.ToInt32
        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)
        Pipes_reports.Show()
        ' The title is chosen directly instead of through convertstring: language code 3 gives
        ' "Reportes" and any other code gives "Reports".
        If nn.lang = 3 Then
            PanesRight.Title = "Reportes"
        Else
            PanesRight.Title = "Reports"
        End If
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub


    Private Sub mnuHelp_About()
        frmAbout.ShowDialog()
    End Sub

    Private Sub mnuFile_Add_To_Zip_Auto()

        Dim projPath, projFile, destpath, bak As String
        Dim pos As Short
        Dim vers(7) As String
        Dim i As Short
        Dim ans As Object
        Dim msg As String
        Dim nn As GeneralParameters.Parameters

        ' Every failing statement is skipped, and Err is tested only after the save steps and
        ' after the zip step.
        On Error Resume Next

        Call GlobalParams.generalParam.readparameters(nn)

        ans = False

        ' The project's name keeps its case: a case-sensitive file system finds its files only so.
        pos = Math.Max(InStrRev(trueproject, "\"), InStrRev(trueproject, "/"))
        ' trueproject must hold at least one backslash or slash. If it has none, pos is 0, Left gets a
        ' length of -1, and the error is skipped, leaving projPath empty.
        projPath = Strings.Left(trueproject, pos - 1)
        ' For "c:\jobs\road1", pos is 8, projPath becomes "c:\jobs" and bak becomes "road1", the
        ' base name used to choose the files to archive.
        bak = Mid(trueproject, pos + 1)

        ' The drawing, the version data and the project data are saved first so the archive holds
        ' the current state; an error from any of the three stops the operation.
        AcadFunctions.saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
        ROADS.SaveVer(project, trueproject)
        SAVING.savedata()
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Information, convertstring("Error Message", nn.lang))
            somefunc.printstatus("", 0)
            Exit Sub
        End If

        somefunc.printstatus("  " & convertstring("Add to zip...", nn.lang), 11)

        '******************** Copy all project files ****************
        filescopy()
        Call projectcopy(project, trueproject)

        ' When PresenceLOL is False, the numbered files .l1 to .l200 are deleted after the copy
        ' and the flag is set, so the next archive skips this step.
        If PresenceLOL = False Then
            For i = 1 To 200
                ' Kill raises an error for a file that does not exist; it is skipped here, and the
                ' Err.Clear below discards it before the zip result is checked.
                Kill(trueproject & ".l" & Trim(Str(i)))
            Next
            PresenceLOL = True
        End If
        If PresenceCAR = False Then
            Kill(trueproject & ".bor")
            Kill(trueproject & ".cap")
            Kill(trueproject & ".par")
            PresenceCAR = True
        End If

        projFile = trueproject

        ' For a trueproject of "c:\jobs\road1", the archive is "c:\jobs\road1.zip" and the staging
        ' folder is a new randomly named folder in "c:\jobs".
        msg = projPath & "\" & bak & ".zip"
        destpath = projPath & "\" & Path.GetRandomFileName()
        Err.Clear()
        ' ZipFile.CreateFromDirectory fails if the destination file exists, so an older archive is
        ' deleted first.
        If Dir(msg) <> "" Then File.Delete(msg)


        ' An exception thrown from CopyAllFiles sets Err and execution moves on to the zip step,
        ' so the check after it reports either failure.
        CopyAllFiles(projPath, destpath, bak)

        ' CreateFromDirectory stores the staged files at the root of the archive, without the
        ' random folder name.
        ZipFile.CreateFromDirectory(destpath, msg)
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Information, convertstring("Error Message", nn.lang))
            ' On failure both the partial archive and the staging folder are removed.
            If Dir(msg) <> "" Then File.Delete(msg)
            Directory.Delete(destpath, True)
            somefunc.printstatus("", 0)
            Exit Sub
        End If

        ' The whole staging folder is removed recursively. It holds only the files copied for
        ' this archive.
        Directory.Delete(destpath, True)
        ' The reported path, trueproject & ".zip", is the same file as msg whenever trueproject
        ' contains a separator.
        MsgBox(convertstring("Operation is complete.", nn.lang) & Chr(13) & Chr(13) & " " & convertstring("Archive was saved at", nn.lang) & "- " & trueproject & ".zip", MsgBoxStyle.Information, AppVerName)
        Dim r As Process
        r = System.Diagnostics.Process.Start("explorer.exe", projPath)
        somefunc.printstatus("", 0)

        FileClose(1)
    End Sub

    ''' <summary>
    ''' A file in sourcepath is copied when its name without extension equals filename, or contains
    ''' filename followed by "_", compared without case, and its extension is not .zip. For filename
    ''' "road1", "Road1.dwg" and "road1_b.txt" are copied, but "road1.zip" and "road10.prj" are not.
    ''' </summary>
    Public Sub CopyAllFiles(sourcepath As String, destpath As String, filename As String)


        ' Any failure ends the copy and is passed on to the caller.
        Try
            If Not Directory.Exists(destpath) Then
                ' Crea el directorio de destino
                Directory.CreateDirectory(destpath)
            End If

            ' Only files directly in sourcepath are considered; subfolders are not searched.
            For Each srcFile As String In Directory.GetFiles(sourcepath)

                ' InStr gives a position, and any nonzero position counts as a match, so the "_"
                ' form may appear anywhere in the name.
                If (Path.GetFileNameWithoutExtension(srcFile).ToLower = filename.ToLower Or InStr(Path.GetFileNameWithoutExtension(srcFile).ToLower, filename.ToLower & "_")) And Path.GetExtension(srcFile).ToLower <> ".zip" Then
                    ' Construit la ruta completa del archivo de destino
                    Dim destFile As String = Path.Combine(destpath, Path.GetFileName(srcFile))

                    ' An existing file of the same name in destpath is overwritten.
                    File.Copy(srcFile, destFile, True)
                End If
            Next
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its original stack trace.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This handler shows a form but creates no docking pane.
    ''' </summary>
    Private Sub mnuWalls_Dimensions()
        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)
        delete_all()
        Walls2.SenderOfWall = 2 ' for dimension form
        ' When dosntload returns False the form is closed before its title is set and it is shown
        ' again.
        If dosntload("WallVer") = False Then
            Dimensions_frm.Close()
        End If
        Dimensions_frm.Text = convertstring("Walls-Dimensions", nn.lang)
        Dimensions_frm.Show()

    End Sub

    Private Sub mnuFile_Extract_From_Zip()
        Dim projPath, projFile, file1, destpath, filepath As String
        Dim pos As Short
        Dim result As Object
        Dim opening As Boolean
        Dim nn As GeneralParameters.Parameters

        On Error Resume Next
        Call GlobalParams.generalParam.readparameters(nn)

SelectZip:
        With OpenFileDialog1
            .Title = convertstring("Extract from zip", nn.lang)
            .Filter = "Project Files (*.zip)|*.zip"
            .FilterIndex = 1
            .FileName = lastFileName
            .InitialDirectory = lastDirect
            projPath = nn.projects
            ' A non-empty projects folder in the parameters overrides the last directory as the
            ' starting folder.
            If projPath <> "" Then OpenFileDialog1.InitialDirectory = projPath
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                lastFileName = OpenFileDialog1.FileName
                lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
            Else
                Exit Sub
            End If
        End With

        ' file1 is used as a path without extension, since the existence check below adds ".zip"
        ' back to it.
        file1 = TSECT1.cut_point(OpenFileDialog1.FileName)
        pos = Math.Max(InStrRev(file1, "\"), InStrRev(file1, "/"))
        ' The extraction target is the folder that contains the archive.
        destpath = Strings.Left(file1, pos - 1)

        ' If the archive is not found, a message is shown and the dialog opens again; the loop
        ' ends only when an existing archive is chosen or the dialog is cancelled.
        If Dir((file1 & ".zip")) <> "" Then
            Err.Clear()
            On Error Resume Next
            GoTo noerror
        End If

        MsgBox(convertstring("Project not found", nn.lang), MsgBoxStyle.Information, convertstring("Error Message", nn.lang))

        GoTo SelectZip
noerror:
        ' Extraction goes into the archive's own folder, overwriting files that already exist.
        ' Any failure ends the operation with a message.
        ExtractZipOverwrite(lastFileName, destpath)
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Information, convertstring("Error Message", nn.lang))
            Exit Sub
        End If

        Call GlobalParams.generalParam.readparameters(nn)

        If nn.lang = 3 Then
            result = MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Atenciףn !")
        Else
            result = MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Attention!")
        End If

        ' The current project is saved only on Yes: an unnamed project goes through Saveas, any
        ' other is saved in place and copied by projectcopy.
        If result = MsgBoxResult.Yes Then
            If UCase(trueproject) = UCase(AppPath & "\noname") Then
                Call Saveas()
            Else
                SAVING.savedata()
                If a14 = True Then
                    AcadFunctions.saveACAD14dwg((trueproject), GlobalEnums.AcadVersionSaveAs.None)
                End If
                Call projectcopy(project, trueproject)
            End If
        End If

        ' From here on, errors jump to L1 instead of being skipped.
        On Error GoTo L1

        ' For file1 "C:\a\proj", this looks for "C:\a\proj.prj" and then "C:\a\p.prj"; only when
        ' neither exists is the folder searched for any .prj.
        If (Dir(file1 & ".prj") = "" And Dir(Mid(file1, 1, Len(file1) - 3) & ".prj") = "") Then

            ' read files in directory
            Dim len_ As Short

            len_ = 1
            ' This walks back from the end of file1 to the last backslash or slash. For "C:\a\proj"
            ' the loop stops at len_ = 4 and projPath becomes "C:\a".
            While Mid(file1, Len(file1) - len_, 1) <> "\" And Mid(file1, Len(file1) - len_, 1) <> "/"
                len_ = len_ + 1
            End While

            projPath = Strings.Left(file1, Len(file1) - len_ - 1)

            filepath = projPath & "\" & "*.prj"

            ' Dir returns the first matching .prj file, and file1 becomes that name up to its
            ' first dot in the same folder. If none exists, Dir gives "" and Left receives -1,
            ' which raises an error handled at L1.
            projFile = Dir(filepath)
            file1 = projPath + "\" + Strings.Left(projFile, InStr(projFile, ".") - 1)

        End If

        ' From this point on, an error reaching L1 ends the operation instead of retrying with a
        ' shortened name.
        opening = True
        lastFileName = file1 & ".prj"
        lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        ' The old project is unloaded and trueproject set to the extracted one before RestoreFiles
        ' and open_sub run.
        Call writesetting(file1)
        unload_all()
        trueproject = file1
        resetNONAME()
        RestoreFiles()

        open_sub()

        ' The progress bar is set to full before it is finished.
        ProgressBar.Value = 100
        AcadFunctions.percent = 0
        ProgressBarFinish()
        Exit Sub

L1:

        ' Other errors show a message, and file number 1 is closed.
        Select Case Err.Number

            Case 32755 ' Canceled by the user
                Exit Sub
            Case Else
                MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, convertstring("Error Message", nn.lang))
                FileClose(1)
        End Select
        ' Unless the error is 5, opening has started or file1 has three characters or fewer, the
        ' last three characters are cut from file1 and Resume retries the failing statement;
        ' "C:\a\proj" becomes "C:\a\p".
        If Err.Number = 5 Or opening Or Len(file1) <= 3 Then Exit Sub
        FileClose(1)
        file1 = Strings.Left(file1, Len(file1) - 3)
        Resume
    End Sub

    ''' <summary>
    ''' root ends with a separator so that "C:\data2\x" is not taken as lying inside "C:\data".
    ''' </summary>
    Private Sub ExtractZipOverwrite(zipPath As String, destpath As String)
        Dim root As String = Path.GetFullPath(destpath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Using archive As ZipArchive = ZipFile.OpenRead(zipPath)
            For Each entry As ZipArchiveEntry In archive.Entries
                Dim target As String = Path.GetFullPath(Path.Combine(destpath, entry.FullName))
                ' As in ExtractToDirectory: an entry that would land outside destpath is refused, and
                ' the folders an entry names are made.
                If Not target.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Throw New IOException(entry.FullName)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                ' Entries with an empty Name are folders; only their directories are created.
                ' Files are written with overwrite.
                If entry.Name <> "" Then entry.ExtractToFile(target, True)
            Next
        End Using
    End Sub


    Private Sub mnuLicense_Settings()
        Dim result As DialogResult

        Dim aform As LicenseSettings
        aform = New LicenseSettings
        ' ShowLicenseSettings reads the stored settings into the form before showing it.
        aform.ShowLicenseSettings(0, AppPath)

    End Sub

    ''' <summary>
    ''' A failure jumps to L0, where the handler ends after evaluating Err(), so no message is
    ''' shown.
    ''' </summary>
    Private Sub mnuLicense_Help()

        On Error GoTo L0

        Call somefunc.OpenLicenseHelp()

        Exit Sub
L0:     Err()
    End Sub

    ''' <summary>
    ''' Errors jump to L0 and the handler ends silently; the result of LaunchPDFHelp is not checked.
    ''' </summary>
    Private Sub mnuHelp_Install_Guide()

        On Error GoTo L0

        Dim ret As Short

        ret = LaunchPDFHelp("\Utilities\AlreVan_10_Install_Guide.pdf")

        Exit Sub
L0:
    End Sub

    Private Sub mnuHelp_Install_Process()

        On Error GoTo L0

        Dim ret As Short

        ret = LaunchPDFHelp("\Utilities\AlreVan_10_Config_Processs.pdf")

        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Language code 1 opens the Hebrew newsletter and any other code opens the English one.
    ''' </summary>
    Private Sub mnuHelp_Newsletter()

        Dim retval As Short
        Dim nn As GeneralParameters.Parameters

        On Error GoTo L0
        Call GlobalParams.generalParam.readparameters(nn)
        If nn.lang = 1 Then
            retval = LaunchPDFHelp("\Utilities\AlreVan_2016_Newsletter_Hebrew.pdf")
        Else
            retval = LaunchPDFHelp("\Utilities\AlreVan_2016_Newsletter_English.pdf")
        End If
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' As with the other help items, any error ends the handler without a message.
    ''' </summary>
    Private Sub mnuHelp_FAQ()
        Dim retval As Short

        On Error GoTo L0

        retval = LaunchPDFHelp("\Utilities\AlreVan_2016_FAQ.pdf")
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' For each language, the Rev2 manual is opened when it exists under AppPath\Utilities,
    ''' otherwise Rev1 is opened without a check.
    ''' </summary>
    Private Sub mnuHelp_Manual_User_Guide()

        Dim retval As Short
        Dim nn As GeneralParameters.Parameters

        On Error GoTo L0
        Call GlobalParams.generalParam.readparameters(nn)
        If nn.lang = 1 Then
            If Dir(AppPath & "\Utilities\AlreVan10_Hebrew_Rev2.pdf") <> "" Then
                retval = LaunchPDFHelp("\Utilities\AlreVan10_Hebrew_Rev2.pdf")
            Else
                retval = LaunchPDFHelp("\Utilities\AlreVan10_Hebrew_Rev1.pdf")
            End If

        Else
            If Dir(AppPath & "\Utilities\AlreVan10_English_Rev2.pdf") <> "" Then
                retval = LaunchPDFHelp("\Utilities\AlreVan10_English_Rev2.pdf")
            Else
                retval = LaunchPDFHelp("\Utilities\AlreVan10_English_Rev1.pdf")

            End If
        End If
        Exit Sub

L0:
    End Sub

    ''' <summary>
    ''' The argument is a path relative to AppPath; an empty argument does nothing. Errors jump to
    ''' L0.
    ''' </summary>
    Public Function LaunchPDFHelp(ByRef HelpFile As String) As Boolean

        Dim nn As GeneralParameters.Parameters

        On Error GoTo L0
        Call GlobalParams.generalParam.readparameters(nn)

        'This procedure shell-executes the help file, passing the filename
        'of the selected help file to Acrobat Reader.

        Dim retval As Short
        If Len(HelpFile) > 0 Then 'we have a possible candidate

            ' HelpFile is ByRef, so a caller passing a variable gets back the full path; the
            ' callers here pass literals.
            HelpFile = AppPath & HelpFile 'assign the name of the help file 
            'to the calling procedure

            'Shell-execute the Help file to see if it's a PDF
            'that can be handled by Acrobat Reader.
            retval = ShellExecute(0, "Open", HelpFile, vbNullString, "", 1)

            ' A result of 32 or less is treated as failure, and the file is then handed to
            ' AcroRd32.exe as its argument.
            If retval <= 32 Then

                'Use ShellExecute to launch Acrobat Reader, 
                'passing the filename of the Acrobat help file.
                retval = ShellExecute(0, "Open", "AcroRd32.exe", HelpFile, "", 1)
            End If
        End If

        Exit Function

L0:
        Err()

    End Function

    ''' <summary>
    ''' The road name is read late-bound from toolbar control 12, and the road index is set to one
    ''' less than curroadind.
    ''' </summary>
    Private Sub mnuID_extract()
        ROADS.flagex3 = True
        Dim x As Object
        x = ToolBar.Controls(12)
        ROADS.myroad = x.Text
        ROADS.currentroadname = ROADS.myroad
        ROADS.myroadind = ROADS.curroadind() - 1
        ROADS.CurrentRoad = ROADS.myroadind
        ' flagex3 stays True only while checkifroadexist runs; afterwards it and myroadind are
        ' reset.
        ROADS.checkifroadexist(ROADS.myroad)
        ROADS.flagex3 = False
        ROADS.myroadind = 0
    End Sub

    ''' <summary>
    ''' The same toolbar road is stored into the saved parameters. Reading them first and then
    ''' writing them back keeps every other field unchanged.
    ''' </summary>
    Private Sub mnuID_Roadslist()
        Dim x As Object
        Dim nn As GeneralParameters.Parameters

        x = ToolBar.Controls(12)
        ROADS.myroad = x.Text
        ROADS.currentroadname = ROADS.myroad
        Call GlobalParams.generalParam.readparameters(nn)
        nn.CurrentRoad1 = ROADS.curroadind() - 1
        nn.currentroadname = ROADS.currentroadname
        Call GlobalParams.generalParam.writeparameters(nn)

    End Sub

    Private Sub mnuWalls_Horizonral_Alignment()

        ' gchange is set before the workspace is cleared.
        gchange = True
        delete_all()

        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)

        WallHorz = New WallHorzA
        GlobalPanesHandle = WallHorz.Handle.ToInt32
        WallHorz.Show()


        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Walls-Horizontal", nn.lang)

        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub

    Private Sub mnuWalls_Walls_List()
        delete_all()
        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)

        WallsList = New WallsListA
        GlobalPanesHandle = WallsList.Handle.ToInt32
        WallsList.Show()

        ' FormatWall 0 selects list format 1; any other value selects format 2. The mode is
        ' applied after the form is shown.
        If nn.FormatWall = 0 Then
            WallsList.ViewMode_Renamed = FormViewMode.vmWallsListFormat1
        Else
            WallsList.ViewMode_Renamed = FormViewMode.vmWallsListFormat2
        End If


        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Walls List", nn.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub

    ''' <summary>
    ''' Same order as the other wall panes: clear, create and show the form, then dock it on the
    ''' right with a translated title.
    ''' </summary>
    Private Sub mnuWalls_Quantities()
        delete_all()
        Dim nn As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(nn)

        WallQuant = New WallQuantA
        GlobalPanesHandle = WallQuant.Handle.ToInt32
        WallQuant.Show()

        PanesRight = DockingPaneManager.CreatePane(3, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.DockRightOf, Nothing)
        PanesRight.Title = convertstring("Walls-Quantities", nn.lang)
        PanesRight.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
    End Sub


End Class

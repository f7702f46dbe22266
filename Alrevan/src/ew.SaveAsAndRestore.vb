' Saves the open project under a new name, restores a project from an archive, lays out two
' picture hosts, and handles a few command-bar, focus and skin events for this form. Saveas closes
' the road and pipe data, asks for a target and, when overwriting, deletes the target's listed
' files. It then copies each listed extension and the numbered section files from project to the
' new name, and only then switches trueproject and reloads. mnuFile_Restore unpacks an .lha
' archive with powerarc.exe, offers to save the current project, finds the .prj and reloads.
' fileslist is read in order, with "l2" ending the list and "bor", "cap" and "Par" always skipped,
' and lastFileName and lastDirect carry the last dialog path between calls.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    Public Sub Saveas()
        On Error GoTo L1
        ROADS.CloseRoad()
        pipes.Closepip()
        Dim ans As MsgBoxResult
        Dim ver As GlobalEnums.AcadVersionSaveAs

' Returned to when the user refuses to overwrite or picks a system project, so the dialog is set
' up again from lastFileName and lastDirect.
reSaveAs:
        SaveFileDialog1.Title = "Save as project"
        SaveFileDialog1.Filter = "Project Files (*.prj)|*.prj|AlreVan 2016 (*.prj)|*.prj"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.FileName = lastFileName
        SaveFileDialog1.InitialDirectory = lastDirect

        Dim sett As GeneralParameters.Parameters
        ' A non-empty sett.projects overrides lastDirect as the dialog's starting folder.
        generalParam.readparameters(sett)
        Dim preDirectory As String
        preDirectory = sett.projects
        If Not preDirectory = "" Then
            SaveFileDialog1.InitialDirectory = preDirectory
        End If

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        lastFileName = SaveFileDialog1.FileName
        ' Keeps the leftmost Len - GetDir - 1 characters, so GetDir's result is the length of the
        ' trailing name part, dropped together with one separator.
        lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)

        Dim true2project As String
        ' The cut_point result is the base name that every extension below is appended to.
        true2project = cut_point(SaveFileDialog1.FileName)

        ' The second filter shows the message form with flag 45; its answer and the chosen DWG
        ' format come back through gMessageFormReturnedValue and gMessageFormAcadSaveAsFormat.
        If SaveFileDialog1.FilterIndex = 2 Then
            gMessageFormFlag = 45
            Dim text2 As String = "The project might include associated DWG files which are in new ACAD DWG format." & vbLf
            text2 = text2 + "Please choose the file type To save these files."
            message = New MessageForm(text2)
            message.ShowDialog()
        End If

        ' Either choice on the message form can end the save here, before anything is deleted,
        ' closed or copied.
        If (gMessageFormReturnedValue = GlobalEnums.ReturneMessageType.Cancel) Then
            Exit Sub
        End If

        ' The system-project test ignores case and slash direction, so "c:/app/NONAME" matches
        ' when AppPath is "C:\App".
        If System.IO.File.Exists(true2project & ".prj") Then
            If UCase(Replace(true2project, "/", "\")) = UCase(Replace(AppPath, "/", "\") & "\noname") Or UCase(Replace(true2project, "/", "\")) = UCase(Replace(AppPath, "/", "\") & "\prototype") Then
                MsgBox(convertstring("Can't overwrite system's projects ('NONAME' , 'PROTOTYPE'), access denied", sett.lang), MsgBoxStyle.Information, convertstring("Attention!", sett.lang))
                GoTo reSaveAs
            Else
                ans = MsgBox(convertstring("Project already exist!, overwrite?", sett.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", sett.lang))
                If ans = MsgBoxResult.Cancel Then GoTo reSaveAs
            End If
        Else
            ' A new name has no old files to delete.
            GoTo skipit
        End If
        ' Failures while deleting old target files, such as a file that is not there, are ignored.
        On Error Resume Next

        Dim i As Short
        ' Deletes exactly the extensions the copy loop below writes: items up to "l2", skipping
        ' "bor", "cap" and "Par".
        For i = 0 To fileslist.Items.Count - 1
            If fileslist.Items.Item(i) = "l2" Then Exit For
            If fileslist.Items.Item(i) <> "bor" And fileslist.Items.Item(i) <> "cap" And fileslist.Items.Item(i) <> "Par" Then
                Kill((true2project & ".") & fileslist.Items.Item(i))
            End If
        Next i

skipit:
        ' Read from the global even when the message form was not shown, so it holds whatever the
        ' form last set.
        ver = gMessageFormAcadSaveAsFormat

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        somefunc.printstatus("Saving changes...", -1)
        FileClose(10)
        FileClose(11)
        UpdateLayers()
        ' The roads database and its workspace are closed and cleared only when a .rod file exists
        ' and db is set; this happens before the project files are copied.
        If Dir(project & ".rod") <> "" And Not ROADS.db Is Nothing Then
            ROADS.db.Close()
            ROADS.db = Nothing
            ROADS.DbOpen = False
            ROADS.ws.Close()
            ROADS.FLAG1 = False
            ROADS.ws = Nothing
        End If
        Tsections_print = 0
        ' The undo files in AppPath are removed; they are not carried over to the new name.
        If System.IO.File.Exists(AppPath & "\tundo") Then Kill(AppPath & "\tundo")
        If System.IO.File.Exists(AppPath & "\dundo") Then Kill(AppPath & "\dundo")
        If System.IO.File.Exists(AppPath & "\disundo") Then Kill(AppPath & "\disundo")

        somefunc.printstatus("", -1)
        ip_s = Nothing
        ' On a new name the L1 handler is still active up to here; errors from closing files and
        ' SaveVer are ignored, while a failed copy below ends the save.
        On Error Resume Next
        FileClose()
        SaveVer(project, true2project)

        If SaveFileDialog1.FilterIndex = 2 Then
            generalParam.SaveParametersToFormat2016(sett)
        End If

        On Error GoTo L1
        Dim fleslist As String
        ' FileCopy overwrites the target; Dir skips extensions with no source file, and the loop
        ' stops at "l2" like the deletion loop.
        For Each fleslist In fileslist.Items
            If fleslist = "l2" Then Exit For
            If fleslist <> "bor" And fleslist <> "cap" And fleslist <> "Par" Then
                If Dir(project & "." & fleslist) <> "" Then FileCopy(project & "." & fleslist, true2project & "." & fleslist)
            End If

        Next fleslist

        Dim from2file As String
        Dim to2file As String
        Dim fror As Short

        from2file = project
        to2file = true2project

        ' Each of the four section extensions has suffixes 0 to 120; Str(7) gives " 7", Trim makes
        ' it "7", so fror = 7 copies name.rco7.
        For fror = 0 To 120
            Dim rc2, rco, rcod, rcos As String
            rc2 = to2file & ".rc2" & Trim(Str(fror))
            rco = to2file & ".rco" & Trim(Str(fror))
            rcod = to2file & ".rcod" & Trim(Str(fror))
            rcos = to2file & ".rcos" & Trim(Str(fror))
            ' Cleared on each pass so an earlier ignored error does not carry into this iteration.
            Err.Clear()
            If (Dir(from2file & ".rc2" & Trim(Str(fror))) <> "") Then FileCopy((from2file & ".rc2") & Trim(Str(fror)), rc2)
            If (Dir(from2file & ".rco" & Trim(Str(fror))) <> "") Then FileCopy((from2file & ".rco") & Trim(Str(fror)), rco)
            If (Dir(from2file & ".rcod" & Trim(Str(fror))) <> "") Then FileCopy((from2file & ".rcod") & Trim(Str(fror)), rcod)
            If (Dir(from2file & ".rcos" & Trim(Str(fror))) <> "") Then FileCopy((from2file & ".rcos") & Trim(Str(fror)), rcos)
        Next fror

        ' .pas is copied only when it exists and the list copy above did not already create it.
        If Dir(true2project & ".pas") = "" And Dir(project & ".pas") <> "" Then FileCopy(project & ".pas", true2project & ".pas")

        ' Writes the DWG files with the chosen format; errors after this are ignored.
        saveACAD14dwg(true2project, ver)
        On Error Resume Next

        ' trueproject switches to the new name only after every copy succeeded, and the setting
        ' and drawings are reloaded from it.
        trueproject = true2project
        writesetting(trueproject)
        loaddrawings()
        ' The title shows the edition: roads plus pipes first, then roads, pipes, survey, and
        ' standard when no flag is set.
        If RoadVer = True And PipeVer = True Then
            Me.Text = AppVerName & "\" & "Full Package- " & trueproject
        ElseIf RoadVer = True Then
            Me.Text = AppVerName & "\" & "Roads- " & trueproject
        ElseIf PipeVer = True Then
            Me.Text = AppVerName & "\" & "Pipes- " & trueproject
        ElseIf LiteVer Then
            Me.Text = AppVerName & "\" & "Survey- " & trueproject
        Else
            Me.Text = AppVerName & "\" & "Standard- " & trueproject
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        percent = 60
        Exit Sub
L1:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If Err.Number <> 0 Then MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, convertstring("Error Message", sett.lang))
    End Sub
    ''' <summary>
    ''' Arguments are twips bounds (left, top, right, bottom) turned into pixels, so height is
    ''' bottom - top + 15 twips. Picture2 is 275 twips narrower than its host for VScroll1, and
    ''' shorter by HScroll1's height plus 20. The scroll bars sit on its right and bottom edges,
    ''' Picture1 fills the corner, and Line1 runs down just right of VScroll1.
    ''' </summary>
    Public Sub Tsectpic_Resize(ByVal left_Renamed As Integer, ByVal Top_Renamed As Integer, ByVal right_Renamed As Integer, ByVal bottom_Renamed As Integer)
        On Error Resume Next
        DesignSectionPicture.SetBounds(Compatibility.VB6.TwipsToPixelsX(left_Renamed), Compatibility.VB6.TwipsToPixelsY(Top_Renamed), Compatibility.VB6.TwipsToPixelsX(right_Renamed - left_Renamed), Compatibility.VB6.TwipsToPixelsY(bottom_Renamed - Top_Renamed + 15))
        DesignSectionPicture.Picture2.Width = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(DesignSectionPicture.Width) - 275)
        DesignSectionPicture.Picture2.Height = Compatibility.VB6.TwipsToPixelsY(Compatibility.VB6.PixelsToTwipsY(DesignSectionPicture.Height) - Compatibility.VB6.PixelsToTwipsY(DesignSectionPicture.HScroll1.Height) - 20)
        DesignSectionPicture.VScroll1.Left = DesignSectionPicture.Picture2.Width
        DesignSectionPicture.VScroll1.Height = DesignSectionPicture.Picture2.Height
        DesignSectionPicture.Line1.X1 = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(DesignSectionPicture.VScroll1.Left) + Compatibility.VB6.PixelsToTwipsX(DesignSectionPicture.VScroll1.Width))
        DesignSectionPicture.Line1.X2 = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(DesignSectionPicture.Line1.X1))
        DesignSectionPicture.Line1.Y2 = Compatibility.VB6.TwipsToPixelsY(Compatibility.VB6.PixelsToTwipsY(DesignSectionPicture.VScroll1.Height))
        DesignSectionPicture.HScroll1.Top = DesignSectionPicture.Picture2.Height
        DesignSectionPicture.HScroll1.Width = DesignSectionPicture.Picture2.Width
        DesignSectionPicture.Picture1.Left = DesignSectionPicture.VScroll1.Left
        DesignSectionPicture.Picture1.Top = DesignSectionPicture.VScroll1.Height
        ' Refits the drawing to the new Picture2 size.
        DesignSectionPicture.Picture2.ZoomExtents()
    End Sub
    ''' <summary>
    ''' Same layout as Tsectpic_Resize, applied to d3viewpic and its Pic, with no zoom afterwards.
    ''' </summary>
    Private Sub D3Viewpic_Resize(ByVal left_Renamed As Integer, ByVal Top_Renamed As Integer, ByVal right_Renamed As Integer, ByVal bottom_Renamed As Integer)
        On Error Resume Next
        d3viewpic.SetBounds(Compatibility.VB6.TwipsToPixelsX(left_Renamed), Compatibility.VB6.TwipsToPixelsY(Top_Renamed), Compatibility.VB6.TwipsToPixelsX(right_Renamed - left_Renamed), Compatibility.VB6.TwipsToPixelsY(bottom_Renamed - Top_Renamed + 15))
        d3viewpic.Pic.Width = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(d3viewpic.Width) - 275)
        d3viewpic.Pic.Height = Compatibility.VB6.TwipsToPixelsY(Compatibility.VB6.PixelsToTwipsY(d3viewpic.Height) - Compatibility.VB6.PixelsToTwipsY(d3viewpic.HScroll1.Height) - 20)
        d3viewpic.VScroll1.Left = d3viewpic.Pic.Width
        d3viewpic.VScroll1.Height = d3viewpic.Pic.Height
        d3viewpic.Line1.X1 = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(d3viewpic.VScroll1.Left) + Compatibility.VB6.PixelsToTwipsX(d3viewpic.VScroll1.Width))
        d3viewpic.Line1.X2 = Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(d3viewpic.Line1.X1))
        d3viewpic.Line1.Y2 = Compatibility.VB6.TwipsToPixelsY(Compatibility.VB6.PixelsToTwipsY(d3viewpic.VScroll1.Height))
        d3viewpic.HScroll1.Top = d3viewpic.Pic.Height
        d3viewpic.HScroll1.Width = d3viewpic.Pic.Width
        d3viewpic.Picture1.Left = d3viewpic.VScroll1.Left
        d3viewpic.Picture1.Top = d3viewpic.VScroll1.Height
    End Sub
    Private Sub mnuFile_Restore()

        Dim sett As GeneralParameters.Parameters
        generalParam.readparameters(sett)
        On Error Resume Next
        OpenFileDialog1.Title = convertstring("Restore project", sett.lang)
        OpenFileDialog1.Filter = "Project Files (*.lha)|*.lha"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = lastFileName
        OpenFileDialog1.InitialDirectory = lastDirect

        Dim preDirectory As String
        preDirectory = sett.projects
        If Not preDirectory = "" Then
            OpenFileDialog1.InitialDirectory = preDirectory
        End If

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            lastFileName = OpenFileDialog1.FileName
            lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
            Dim true2project As String

            true2project = cut_point(OpenFileDialog1.FileName)

            If Dir(true2project & ".lha") <> "" Then
                Err.Clear()
                On Error Resume Next
            Else
                MsgBox(convertstring("Project Not found", sett.lang), MsgBoxStyle.Information, convertstring("Error Message", sett.lang))
                Exit Sub
            End If

            Dim proj As String
            Dim SHELLIT As Object

            proj = true2project
            ' Shell waits for the extractor, so the archive is fully unpacked before the steps
            ' below run.
            SHELLIT = Shell((AppPath & "\powerarc.exe -e """) & true2project & ".lha""", AppWinStyle.Hide, True)

            ' Puts back the base name saved before the shell call.
            true2project = proj

            Dim rasps1 As Object
            generalParam.readparameters(sett)
            ' Language 3 gets the prompt in Spanish; either way the prompt offers to save the
            ' current trueproject before it is replaced.
            If sett.lang = 3 Then
                rasps1 = MsgBox(("Salve cambios en " & trueproject) + "?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Atenciףn !")
            Else
                rasps1 = MsgBox(("Save changes To " & trueproject) + "?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Attention!")
            End If
            If rasps1 = MsgBoxResult.Yes Then
                ' The noname project has no real name yet, so it goes through Saveas; any other
                ' project is saved in place, its DWG files are written when a14 is set, and
                ' projectcopy runs.
                If UCase(trueproject) = UCase(AppPath & "\noname") Then
                    Saveas()
                Else
                    savedata()
                    If a14 Then saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
                    projectcopy(project, trueproject)
                End If
            End If

            ' From here an error jumps to L1, which exits on error 5 or on a read past the end of
            ' the file (62), closing it, and otherwise drops the last
            ' 3 characters of the name and retries the failing line, e.g. "C:\p\road001" becomes
            ' "C:\p\road".
            On Error GoTo L1
            ' A search starts when neither name.prj nor the name without its last 3 characters
            ' plus .prj exists. For "C:\p\road", check_length stops at 4, the length of "road", so
            ' dirName is "C:\p". The first match Dir gives for "C:\p\*.prj", such as "site.prj",
            ' becomes "C:\p\site".
            If Not (Dir(true2project & ".prj") <> "" Or Dir(Mid(true2project, 1, Len(true2project) - 3) & ".prj") <> "") Then
                Dim check_length As Short

                check_length = 1
                Do While Not (Mid(true2project, Len(true2project) - check_length, 1) = "\")
                    check_length = check_length + 1
                Loop

                Dim pathstring, fileN, dirName As String

                dirName = VB.Left(true2project, Len(true2project) - check_length - 1)
                pathstring = dirName & "\*.prj"
                fileN = Dir(pathstring)
                true2project = dirName & "\" & VB.Left(fileN, InStr(fileN, ".") - 1)
            End If

            ' Opening and reading two lines is where a wrong name fails: a missing file sends the
            ' L1 handler to retry with a shorter name, and a file with fewer than two lines ends
            ' the restore.
            FileClose(1)
            FileOpen(1, true2project & ".prj", OpenMode.Input)

            Dim ddd As String

            ddd = LineInput(1)
            ddd = LineInput(1)
            FileClose(1)

            lastFileName = true2project & ".prj"
            lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
            ' The found .prj becomes the dialog's remembered path and the saved setting.
            writesetting(true2project)

            ' The old project is unloaded before trueproject changes. Then NONAME is reset, the
            ' restored files are loaded, and the project is opened, in that order.
            unload_all()
            trueproject = true2project

            resetNONAME()

            RestoreFiles()
            open_sub()

            ProgressBar.Value = 100
            percent = 0
            ProgressBarFinish()
            Exit Sub
L100:
            If Err.Number = 32755 Then Exit Sub
            MsgBox(ErrorToString(Err.Number), MsgBoxStyle.Information, convertstring("Error Message", sett.lang)) : FileClose(1)
L1:         If Err.Number = 5 Then Exit Sub
            If Err.Number = 62 Then FileClose(1) : Exit Sub
            FileClose(1)
            true2project = VB.Left(true2project, Len(true2project) - 3)
            Resume
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Sets gchange and clears the drawing, then builds the horizontal segments with the Bricscad
    ''' routine when BricscadVersion is set and the standard one otherwise. A8 is passed on by
    ''' reference.
    ''' </summary>
    Private Sub mnuRoads_Horizontal_Alignment_SEGMENTS(ByRef A8 As Short)

        Dim i As Object

        gchange = True
        delete_all()
        If BricscadVersion = True Then
            i = HorzSegmentsIcad(A8)
        Else
            i = HorzSegments(A8)
        End If
    End Sub
    Private Sub CommandBarsMain_GetClientBordersWidth(ByVal eventSender As System.Object, ByVal eventArgs As AxXtremeCommandBars._DCommandBarsEvents_GetClientBordersWidthEvent)
        ' Reserves a fixed 270 at the bottom of the command bars' client area.
        eventArgs.bottom = 270
    End Sub
    ''' <summary>
    ''' Sets check marks from current state: control 200 follows bar 2's visibility, 203 follows bar
    ''' 4, and 119 follows ewPickHeight. Control 128 is left as it is, and errors are ignored.
    ''' </summary>
    Private Sub CommandBarsMain_UpdateEvent(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_UpdateEvent) Handles CommandBarsMain.UpdateEvent
        On Error Resume Next
        Select Case e.control.Id
            Case 200
                e.control.Checked = CommandBarsMain.Item(2).Visible
            Case 203
                e.control.Checked = CommandBarsMain.Item(4).Visible
            Case 119
                e.control.Checked = ewPickHeight
            Case 128
        End Select
    End Sub

    Private Sub ew_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        ' Sets nn to 1 each time the form gets focus.
        nn = 1
    End Sub

    ''' <summary>
    ''' The base call runs first so Visible handlers fire. Each time the form becomes visible, the
    ''' skin is applied to its window handle and the back color is taken from the skin's 3D face
    ''' color.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            Me.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
            Me.BackColor = SkinFrameworEw.GetColor(XtremeSkinFramework.XTPColorManagerColor.COLOR_3DFACE)
        End If
    End Sub
End Class

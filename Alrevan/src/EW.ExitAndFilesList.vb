' Shuts the application down and resets the working project files. ExitFunction asks whether to
' save unsaved changes, saves the project if the user agrees, and then calls ExitFromProgramm.
' ExitFromProgramm deletes temporary files, calls resetNONAME, releases DLL object handles and
' AutoCAD controls, and ends the process. fillfileslist builds the fileslist extension list, which
' resetNONAME uses for deletion and whose order ExitFunction depends on. checknonamefiles and
' resetNONAME copy prototype files in AppPath to the working project path.
Imports System.Runtime.InteropServices

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports XtremeCommandBars
Imports XtremeDockingPane

Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because the error handler does Resume Next, a failing step is logged and skipped, so the
    ''' sequence always goes on to End, which terminates the process; the Exit Sub after it is never
    ''' reached.
    ''' </summary>
    Public Sub ExitFromProgramm()
        'Purpose    : Exits the Application
        'Parameters : None
        'Returns    : Nothing

        'Delete U and D files
        On Error GoTo Err_

        ' Kill raises an error when a wildcard matches nothing, so each Dir$ check avoids a pass
        ' through the handler.
        If Dir$(AppPath & "\tundo*.*") <> "" Then
            Kill(AppPath & "\tundo*.*")
        End If

        If Dir$(AppPath & "\dundo*.*") <> "" Then
            Kill(AppPath & "\dundo*.*")
        End If

        'Delete .CRD files
        If Dir$(AppPath & "\*.crd") <> "" Then
            Kill(AppPath & "\*.crd")
        End If

        RestoreACADWindow(0)
        ' Deletes the working project files and restores the prototype copies, unless the project
        ' path ends with "prototype".
        resetNONAME()
        'save menu
        CommandBarsMain.SaveCommandBars("AlreVan", "AlreVan2004", "Layout")
        ' A handle is released only when it is nonzero, so a DLL object that was never created is
        ' skipped.
        If ObjptrTopo <> 0 Then
            DestroyDll3(ObjptrTopo)
        End If

        If ObjptrDesign <> 0 Then
            DestroyDll3(ObjptrDesign)
        End If

        If ObjptrTemp <> 0 Then
            DestroyDll3(ObjptrTemp)
        End If

        If ObjptrRoad <> 0 Then
            DestroyDll3(ObjptrRoad)
        End If

        If ObjectRoadPoints.RoadsCount <> 0 Then
            Dim ki As Short
            ' Road handles are held at indices 0 to RoadsCount - 1, each released in turn.
            For ki = 0 To ObjectRoadPoints.RoadsCount - 1
                DestroyDll3(ObjectRoadPoints.PointToRoad(ki))
            Next
        End If

        If ObjptrPlanes <> 0 Then DestroyDll3(ObjptrPlanes)
        RestoreACADWindow(0)
        If Not IsNothing(acadAppPS) Then PipesSectionsAcad_frm.AcadClose()

        CtlAutoCAD1.AcadClose()

        If PanesBottom IsNot Nothing Then
            PanesBottom.Close()
            ' Clearing the Id and the reference marks the bottom pane as gone, and RecalcLayout
            ' then rearranges the command bars for the space it left.
            PanesBottom.Id = 0
            PanesBottom = Nothing
            CommandBarsMain.RecalcLayout()
        End If

        surfaceFrm.Close()

        ProgressBarFinish()
        FileClose()
        ' End follows, terminating the process without returning to the caller.
        SkinFrameworEw.LoadSkin("", "")

        End

        Exit Sub

Err_:
        Dim MsgBoxResult As Object = 0
        Logger.LogInfo("ExitFunction Error")
        Resume Next

    End Sub

    ''' <summary>
    ''' Closes the project and then the application; choosing Cancel in the save prompt is the only
    ''' way this method returns without exiting.
    ''' </summary>
    Public Sub ExitFunction()
        'Purpose    : Close the project
        'Parameters : None
        'Returns    : Nothing

        On Error GoTo Err_

        Close_Pane()
        delete_all()

        Dim Resp As Object
        Dim Answer As Object
        Dim z As Short
        ' stage is 1 only while the optional layer clearing runs; the handler uses it to jump to
        ' AfterClear instead of exiting.
        Dim stage As Short = 1
        Dim attempt As Short
        Dim a As Short
        Dim Header As Object
        Dim parameters As GeneralParameters.Parameters

        If a14 Then
            If Header <> 0 Then
                ACAD_ClearLayer("UNUSED", 3)
            End If
        End If

        attempt = 0
        ' From here on, any error other than 53 makes the handler call ExitFromProgramm, which
        ' ends the program.
        stage = 2
AfterClear:
        LayersSettings.UpdateLayersSettings(2, pipelinesLayersList)
        LayersSettings.SetLayersSettings(layersScaleIndex, isLayerOn)

        If werechanges() Then
            generalParam.readparameters(parameters)
            If parameters.lang = 3 Then
                ' The style flags combine as 1 Or 2 = 3 (YesNoCancel) and 16 Or 32 = 48
                ' (Exclamation), so the dialog offers Yes, No and Cancel.
                Answer = MsgBox("Salve cambios en " & trueproject & "?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Atenciףn !")
            Else
                Answer = MsgBox("Save changes to " & trueproject & "?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Attention!")
            End If
            Select Case Answer
                ' Yes saves; No matches no Case and falls through to the exit without saving.
                Case MsgBoxResult.Yes
                    ' A project still at AppPath\noname (compared without case) has no real name
                    ' yet, so Save As is used instead of an in-place save.
                    If UCase(trueproject) = UCase(AppPath & "\noname") Then
                        Saveas()
                    Else

                        If parameters.SaveBackupProject Then
                            SaveBackupProj()
                        End If

                        ROADS.SaveVer(project, trueproject)
                        SAVING.savedata()
                        percent = 60
                        writesetting(trueproject)
                        ' Mid from after the last backslash yields the bare file name, e.g.
                        ' "C:\p\prototype" gives "prototype", so no DWG is saved for the prototype
                        ' project.
                        If Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then saveACAD14dwg(trueproject, GlobalEnums.AcadVersionSaveAs.None)
                        filescopy()
                        'kill pipes files
                        If Not PresenceLOL Then
                            ' Finds the index of "l2", the first layer extension that
                            ' fillfileslist appends after the fixed ones; if it is absent, a stays
                            ' 0.
                            For z = 0 To fileslist.Items.Count - 1
                                If GetItemString(fileslist, z) = "l2" Then
                                    a = z
                                    Exit For
                                End If
                            Next

                            ' Deletes every listed extension from that index to the end, i.e. the
                            ' layer files only; with a = 0 it would delete every listed extension.
                            ' Missing files raise error 53, which the handler resumes past.
                            For z = a To fileslist.Items.Count - 1
                                Kill(trueproject & "." & GetItemString(fileslist, z))
                            Next
                            Kill(trueproject & "_ver*.dwg")
                            PresenceLOL = True
                        End If

                        ' PresenceCAR being False means the .bor, .cap and .par files are deleted
                        ' once, after which the flag blocks repeats.
                        If Not PresenceCAR Then
                            Kill(trueproject & ".bor")
                            Kill(trueproject & ".cap")
                            Kill(trueproject & ".par")
                            PresenceCAR = True
                        End If

                        ' Errors in this block are ignored; the database and workspace are closed
                        ' and DbOpen cleared when the project .rod exists.
                        On Error Resume Next
                        If Dir(project & ".rod") <> "" Then
                            db.Close()
                            db = Nothing
                            DbOpen = False
                            ws.Close()
                            FLAG1 = False
                            ws = Nothing
                        End If

                        If Not globalauto Then
                            generalParam.readparameters(parameters)
                            parameters.fromc = globalcounter
                            generalParam.writeparameters(parameters)
                        End If
                        ' Resets the undo counters and zoom factors, then deletes the undo files
                        ' in AppPath.
                        Tsections_print = 0
                        zoomsf = 1
                        zoomse = 1
                        tundoc = 0
                        dundoc = 0
                        Resp = 0
                        Kill(AppPath & "\tundo")
                        Kill(AppPath & "\dundo")
                        Kill(AppPath & "\disundo")
                        ip_s = Nothing
                        On Error GoTo Err_
                        projectcopy(project, trueproject)
                    End If
                ' Cancel leaves the project open and skips StopConcurrentUser and the exit.
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        StopConcurrentUser()
        ExitFromProgramm()

        Exit Sub
Err_:
        Logger.LogInfo("ExitFunction Error")
        ' Error 53 is File not found, raised by Kill on absent files; execution continues with the
        ' next statement.
        If Err.Number = 53 Then
            Resume Next
        End If
        If stage = 1 Then Resume AfterClear
        ExitFromProgramm()
        StopConcurrentUser()
    End Sub

    ''' <summary>
    ''' The fixed extensions must stay before the layer loop, because ExitFunction deletes
    ''' everything from "l2" onward.
    ''' </summary>
    Public Sub fillfileslist()
        Dim i As Short
        fileslist.Items.Clear()
        fileslist.Items.Add("bor")
        fileslist.Items.Add("br1")
        fileslist.Items.Add("brd")
        fileslist.Items.Add("cap")
        fileslist.Items.Add("dbl")
        fileslist.Items.Add("dco")
        fileslist.Items.Add("dpl")
        fileslist.Items.Add("erp")
        fileslist.Items.Add("g")
        fileslist.Items.Add("Par")
        fileslist.Items.Add("pr1")
        fileslist.Items.Add("prj")
        fileslist.Items.Add("rpt")
        fileslist.Items.Add("tbl")
        fileslist.Items.Add("tco")
        fileslist.Items.Add("tpl")
        fileslist.Items.Add("vol")
        fileslist.Items.Add("dis")
        fileslist.Items.Add("cl")
        fileslist.Items.Add("dcl")
        fileslist.Items.Add("rsv")
        fileslist.Items.Add("tca")
        fileslist.Items.Add("dca")
        fileslist.Items.Add("drp")
        fileslist.Items.Add("dna")
        fileslist.Items.Add("tri")
        fileslist.Items.Add("cor")
        fileslist.Items.Add("dri")
        fileslist.Items.Add("dor")
        ' "dcl" is listed twice; in resetNONAME the second pass finds no file through Dir and does
        ' nothing.
        fileslist.Items.Add("dcl")
        fileslist.Items.Add("trv")
        fileslist.Items.Add("dcr")
        fileslist.Items.Add("rod")
        fileslist.Items.Add("rd1")
        fileslist.Items.Add("rd2")
        fileslist.Items.Add("rd3")
        fileslist.Items.Add("rd4")
        fileslist.Items.Add("rco")
        fileslist.Items.Add("pip")
        fileslist.Items.Add("3db")
        fileslist.Items.Add("scl")
        fileslist.Items.Add("err")
        fileslist.Items.Add("dpb")
        fileslist.Items.Add("br2")
        fileslist.Items.Add("pr2")

        ' Str gives a leading space for positive numbers, which Trim removes, so i = 2 yields
        ' "l2".
        For i = 2 To LayersNum
            fileslist.Items.Add("l" & Trim(Str(i)))
        Next

    End Sub

    ''' <summary>
    ''' Copies a prototype file for each of five extensions that the project does not yet have,
    ''' leaving existing files untouched.
    ''' </summary>
    Public Sub checknonamefiles()
        On Error GoTo Err_
        If Dir$(project & ".rod") = "" Then FileCopy(AppPath & "\prototype.rod", project & ".rod")
        If Dir$(project & ".prj") = "" Then FileCopy(AppPath & "\prototype.prj", project & ".prj")
        If Dir$(project & ".pr1") = "" Then FileCopy(AppPath & "\prototype.pr1", project & ".pr1")
        If Dir$(project & ".par") = "" Then FileCopy(AppPath & "\prototype.par", project & ".par")
        If Dir$(project & ".pip") = "" Then FileCopy(AppPath & "\prototype.pip", project & ".pip")
        Exit Sub
' The handler has no Resume, so the first failing copy ends the method and the remaining checks
' are skipped.
Err_:
        Dim z As Integer = Err.Number
    End Sub

    Public Sub resetNONAME()
        On Error GoTo Err_
        Dim i As Short

        ' Deleting and recopying would otherwise act on the prototype files themselves.
        If project.EndsWith("prototype") Then Exit Sub

        FileClose()
        pipes.pipelinesUnitList.Clear()
        If Dir(project & ".rod") <> "" Then
            ' The database is closed before the deletion loop, which includes the .rod file.
            If DbOpen Then
                db.Close()
                db = Nothing
                DbOpen = False
                ws.Close()
                FLAG1 = False
                ws = Nothing
            End If
        End If

        ' Every extension in fileslist is deleted for the project path; fillfileslist must have
        ' run beforehand or nothing is removed here.
        For i = 0 To fileslist.Items.Count - 1
            If Dir(project & "." & fileslist.Items.Item(i)) <> "" Then Kill(project & "." & fileslist.Items.Item(i))
        Next

        If Dir(project & "_ver*.dwg") <> "" Then Kill(project & "_ver*.dwg")
        If Dir(project & "_PipeVer*.dwg") <> "" Then Kill(project & "_PipeVer*.dwg")
        If Dir(project & ".rpt") <> "" Then Kill(project & ".rpt")
        If Dir(project & ".rptn") <> "" Then Kill(project & ".rptn")
        If Dir(project & ".rptb") <> "" Then Kill(project & ".rptb")
        ' The ".l*" wildcard also removes layer files that fileslist does not list.
        If Dir(project & ".l*") <> "" Then Kill(project & ".l*")
        If Dir(project & ".rco*") <> "" Then Kill(project & ".rco*")
        If Dir(project & ".rcod*") <> "" Then Kill(project & ".rcod*")
        If Dir(project & ".rcos*") <> "" Then Kill(project & ".rcos*")
        If Dir(project & ".dwg") <> "" Then Kill(project & ".dwg")
        If Dir(project & "+.dwg") <> "" Then Kill(project & "+.dwg")
        If Dir(project & "_.dwg") <> "" Then Kill(project & "_.dwg")

        If Dir(project & ".3db") <> "" Then
            Kill(project & ".3db")
            ' Deleting the .3db file also clears the stored simulation type.
            Simulate.EraseSimulationType()
        End If

        ' Nine prototype files are copied back in; with Resume Next, a failed copy is skipped and
        ' the rest still run.
        FileCopy(AppPath & "\prototype.prj", project & ".prj")
        FileCopy(AppPath & "\prototype.cap", project & ".cap")
        FileCopy(AppPath & "\prototype.par", project & ".par")
        FileCopy(AppPath & "\prototype.pr1", project & ".pr1")
        FileCopy(AppPath & "\prototype.pip", project & ".pip")
        FileCopy(AppPath & "\prototype.bor", project & ".bor")
        FileCopy(AppPath & "\prototype.scl", project & ".scl")
        FileCopy(AppPath & "\prototype.dpl", project & ".dpl")
        FileCopy(AppPath & "\prototype.rod", project & ".rod")

        Exit Sub
Err_:
        Dim z As Integer = Err.Number
        Resume Next
    End Sub
End Class

' Writes the open project's data to files named from the project base path plus an extension, one
' saver per kind of data. savedata runs the savers in a fixed order, and GeneralSaveProject either
' hands the save to an open roads or pipes window or runs its own sequence. Many savers first call
' dosntload with a window name and skip their work when it returns True. File numbers 1 to 4 are
' shared by the savers, so each saver closes its number before reopening it. Most errors are
' absorbed quietly, so a failed saver can leave a partial file while the callers go on.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.Compatibility.VB6

Module SAVING
    Public Sub savedistomat()
        SaveDistomatV2()
    End Sub

    ''' <summary>
    ''' Writes the .dpl file: a "Ver 1.1" header, then for each kept plane a fixed sequence of
    ''' header fields one per line, the point count, and four lines (name, x, y, h) per point, so a
    ''' reader must consume lines in exactly this order.
    ''' </summary>
    Public Sub savedplanes()
        ' The handler is set before the dosntload check, so any failure ends by closing file 1
        ' with no message and leaves whatever was written so far.
        On Error GoTo PlaneSaveError
        Dim index As Object
        If dosntload("dplanesA") Then
            Exit Sub
        End If
        Dim k As Short
        ' File 1 is also used by savetplanes and savetbreak, so it is closed first in case an
        ' earlier failure left it open.
        FileClose(1)
        FileOpen(1, project & ".dpl", OpenMode.Output)
        PrintLine(1, "Ver 1.1")
        ' The bound comes from the plane list box's item count, not from the size of deplanes.
        For index = 0 To dplanes.Planeslist.Items.Count - 1
            ' Planes without points are skipped, except a lone plane named "1", so a project with
            ' only the empty default plane still writes it; VB Or/And evaluate both sides.
            If deplanes(index).numberofcoor > 0 _
                Or (deplanes(index).Name = "1" And dplanes.Planeslist.Items.Count = 1) Then
                PrintLine(1, deplanes(index).Planetype)
                PrintLine(1, deplanes(index).Name)
                PrintLine(1, deplanes(index).plane_scale)
                PrintLine(1, deplanes(index).Fill)
                PrintLine(1, deplanes(index).Contours)
                PrintLine(1, deplanes(index).Names)
                PrintLine(1, deplanes(index).CutVol)
                PrintLine(1, deplanes(index).FillVol)
                PrintLine(1, deplanes(index).area)
                PrintLine(1, deplanes(index).Perimeter)
                PrintLine(1, deplanes(index).Distances)
                PrintLine(1, deplanes(index).coor_names)
                PrintLine(1, deplanes(index).Coor_elevations)
                PrintLine(1, deplanes(index).Coor_circled)
                PrintLine(1, deplanes(index).Coor_border)
                PrintLine(1, deplanes(index).Coor_topo)
                PrintLine(1, deplanes(index).Coor_Hintervals)
                PrintLine(1, deplanes(index).Bearings)
                ' The value -20 is rewritten as 0 in memory as well as in the file.
                If deplanes(index).Coor_location = -20 Then deplanes(index).Coor_location = 0
                PrintLine(1, deplanes(index).Coor_location)
                PrintLine(1, deplanes(index).frompoint)
                PrintLine(1, deplanes(index).topoint)
                PrintLine(1, deplanes(index).fromx)
                PrintLine(1, deplanes(index).fromy)
                PrintLine(1, deplanes(index).fromh)
                PrintLine(1, deplanes(index).tox)
                PrintLine(1, deplanes(index).toy)
                PrintLine(1, deplanes(index).toh)
                PrintLine(1, deplanes(index).cutslope)
                PrintLine(1, deplanes(index).fillslope)
                PrintLine(1, deplanes(index).showContours)
                PrintLine(1, deplanes(index).numberofcoor)
                ' The count is written above in every case, but point lines follow only for counts
                ' from 1 to 401; a count of 402 writes the count with no points after it.
                If deplanes(index).numberofcoor > 0 And deplanes(index).numberofcoor <= 401 Then
                    For k = 1 To deplanes(index).numberofcoor
                        PrintLine(1, deplanes(index).CoorName(k))
                        PrintLine(1, deplanes(index).Coorx(k))
                        PrintLine(1, deplanes(index).Coory(k))
                        PrintLine(1, deplanes(index).CoorH(k))
                    Next
                End If
            End If
        Next index
        FileClose(1)
        Exit Sub
PlaneSaveError:
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Writes the .tpl file; each plane record starts with its own "3.6" line, and each point takes
    ''' five lines because the radius is included.
    ''' </summary>
    Public Sub savetplanes()
        Dim i, j As Object

        If dosntload("tplanesA") Then
            Exit Sub
        End If

        ' The handler is set after the dosntload check, so an error there reaches the caller
        ' instead of being absorbed.
        On Error GoTo TrianglePlanesSaveError

        FileClose(1)
        FileOpen(1, project & ".tpl", OpenMode.Output)

        For i = 0 To Tplanes.Planeslist.Items.Count - 1
            ' Only planes with points are written, so the later check on the count always holds
            ' inside this branch.
            If Planes(i).numberofcoor > 0 Then
                PrintLine(1, "3.6")
                PrintLine(1, Planes(i).Name)
                PrintLine(1, Planes(i).plane_scale)
                PrintLine(1, Planes(i).Fill)
                PrintLine(1, Planes(i).Contours)
                PrintLine(1, Planes(i).Names)
                PrintLine(1, Planes(i).area)
                PrintLine(1, Planes(i).Perimeter)
                PrintLine(1, Planes(i).Distances)
                PrintLine(1, Planes(i).Bearings)
                PrintLine(1, Planes(i).coor_names)
                PrintLine(1, Planes(i).Coor_elevations)
                PrintLine(1, Planes(i).Coor_circled)
                PrintLine(1, Planes(i).Coor_border)
                PrintLine(1, Planes(i).DistanceLocation)
                PrintLine(1, Planes(i).BearingsLocation)
                PrintLine(1, Planes(i).BearingsStatus)
                PrintLine(1, Planes(i).BorderNamesLocation)
                PrintLine(1, Planes(i).hectdisplay)
                PrintLine(1, Planes(i).CircleTrimm)
                PrintLine(1, Planes(i).DoubleBorderLines)
                PrintLine(1, Planes(i).DoubleBorderOffset)
                PrintLine(1, Planes(i).ShowPointinCircle)
                PrintLine(1, Planes(i).BorderFrame)
                PrintLine(1, Planes(i).numberofcoor)
                If Planes(i).numberofcoor > 0 Then
                    For j = 1 To Planes(i).numberofcoor
                        PrintLine(1, Planes(i).CoorName(j))
                        PrintLine(1, Planes(i).Coorx(j))
                        PrintLine(1, Planes(i).Coory(j))
                        PrintLine(1, Planes(i).CoorH(j))
                        PrintLine(1, Planes(i).Coorrad(j))
                    Next
                End If
            End If
        Next
        FileClose(1)
        Exit Sub
TrianglePlanesSaveError:
        FileClose(1)
    End Sub

    ''' <summary>
    ''' writesetting runs before the handler is installed, so its errors go to the caller; the
    ''' counter is stored by reading the parameters, changing fromc and writing them back, and only
    ''' when globalauto is False.
    ''' </summary>
    Public Sub savedata()
        'Salvataggio dati
        writesetting(trueproject)
        On Error GoTo SaveError
        ' With no arguments FileClose closes every open file number before the savers reuse them.
        FileClose()
        If Not globalauto Then
            Dim ggrip As GeneralParameters.Parameters
            generalParam.readparameters(ggrip)
            ggrip.fromc = globalcounter
            generalParam.writeparameters(ggrip)
        End If
        Closepip()
        CloseRoad()
        savetcoor()

        savetbreak() 'Salva linee rottura
        savetplanes() 'Salva i piani triangolati

        savedcoor() 'Salva le coordinate
        savedplanes() 'Salva i piani

        ' The bar is shown only outside autosave, but its value is still set below in every case.
        If AutoSaveProcess = False Then
            percent = 0
            ew.ProgressBar.Visible = True
        End If
        If dosntload("frmBorMakerA") = False Then
            bordercor2.SaveBorders(1)
        End If
        ' saveCL is always called; it checks its own window itself.
        saveCL()

        If dosntload("distomat1") = False Then savedistomat() 'Salva distomat
        ew.ProgressBar.Value = 3
        ew.ProgressBar.Value = percent
        UpdateLayersSettings(2, pipelinesLayersList)
        SetLayersSettings(layersScaleIndex, isLayerOn)
        Exit Sub
' On any error the save jumps here, shows the error and ends, and the layer settings above are not saved.
SaveError:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Writes the .dcl file (count, then five lines per point) and the .cl file (one line per point
    ''' with index, x, y and radius), and creates an empty .pas file when none exists.
    ''' </summary>
    Public Sub saveCL()
        'Salva coordinate per assegnare coordinate agli hotspot
        Dim i As Object
        On Error GoTo SaveClerror
        If dosntload("definecl") = False Then
            FileClose(2)
            FileOpen(2, project & ".dcl", OpenMode.Output)
            FileClose(3)
            FileOpen(3, project & ".cl", OpenMode.Output)
            ' Dir returns an empty string when no file matches, so an existing .pas file is never
            ' overwritten.
            If Dir(project & ".pas") = "" Then
                FileClose(4)
                FileOpen(4, project & ".pas", OpenMode.Output)
                FileClose(4)
            End If
            PrintLine(2, last_ip)
            For i = 1 To last_ip
                PrintLine(2, ip_s(i).CoorName)
                PrintLine(2, ip_s(i).Coorx)
                PrintLine(2, ip_s(i).Coory)
                PrintLine(2, ip_s(i).coor_h)
                PrintLine(2, ip_s(i).Radius)
                ' Several arguments to PrintLine go on one line, separated by print zones.
                PrintLine(3, i, ip_s(i).Coorx, ip_s(i).Coory, ip_s(i).Radius)
            Next
            FileClose(2, 3)
            checker(50) = 0
        End If
        Exit Sub
SaveClerror:
        ' Error 9 is a subscript out of range: ip_s is grown to 100 entries past last_ip, keeping
        ' its contents, and Resume retries the failing statement with files 2 and 3 still open.
        If Err.Number = 9 Then
            ReDim Preserve ip_s(last_ip + 100)
            Resume
        End If
        ' Any other error closes both files without a message.
        FileClose(2, 3)
    End Sub

    ''' <summary>
    ''' Writes the .tco file with one line per point, each formatted by StrFromTDPoint into an
    ''' 85-character buffer; all errors are absorbed, and an empty list writes an empty file.
    ''' </summary>
    Public Sub savetcoor()
        Try
            Dim i As Integer
            Dim s As New List(Of String)
            Dim ss As String
            For i = 0 To Tpontslist.Count - 1
                ' A fresh blank buffer per point keeps text from the previous point out of this
                ' line.
                ss = Space(85)
                StrFromTDPoint(Tpontslist.Item(i), ss)
                s.Add(ss)
            Next

            File.WriteAllLines(project & ".tco", s)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A given FileName is used as is; otherwise the open break-line window's check box picks .Tbl
    ''' (unchecked) or .Dbl (checked), or, with the window closed, saveflag 5 picks .Tbl and 6 picks
    ''' .Dbl. With no arguments (as savedata calls it) and the window closed, the name stays empty
    ''' and nothing is written.
    ''' </summary>
    Public Sub savetbreak(Optional ByRef saveflag As Short = 0, Optional ByVal FileName As String = "")

        '19 marzo 2000
        Dim index As Integer
        Dim k As Short
        Dim plinetype As Boolean
        On Error GoTo SaveError
        If FileName = "" Then
            If dosntload("tbreaklineA") = False Then
                Select Case Tbreakline.SenderCheck.CheckState
                    Case CheckState.Unchecked : FileName = project & ".Tbl"
                    Case CheckState.Checked : FileName = project & ".Dbl"
                End Select
            Else
                If saveflag = 5 Then
                    FileName = project & ".Tbl"
                ElseIf saveflag = 6 Then
                    FileName = project & ".Dbl"
                End If
            End If
        End If
        If FileName <> "" Then
            FileClose(1)
            FileOpen(1, FileName, OpenMode.Output)
            ' The file holds the 3.4 marker, the line count, then seven header lines per line and
            ' five lines per point; tbreak is read from index 1.
            PrintLine(1, 3.4)
            PrintLine(1, tbreaknum)
            For index = 1 To tbreaknum
                PrintLine(1, tbreak(index).Main)
                PrintLine(1, tbreak(index).Linetype)
                PrintLine(1, tbreak(index).Linewidth)
                PrintLine(1, tbreak(index).Linelayer)
                PrintLine(1, tbreak(index).closed)
                PrintLine(1, tbreak(index).BreakLine)
                PrintLine(1, tbreak(index).numberofcoor)
                For k = 1 To tbreak(index).numberofcoor
                    PrintLine(1, tbreak(index).CoorName(k))
                    PrintLine(1, tbreak(index).Coorx(k))
                    PrintLine(1, tbreak(index).Coory(k))
                    PrintLine(1, tbreak(index).CoorH(k))
                    PrintLine(1, tbreak(index).Coorrad(k))
                Next
            Next
            FileClose(1)
        End If
        Exit Sub
SaveError:
        FileClose(1)
    End Sub

    ''' <summary>
    ''' Writes the .dco file in the same format as savetcoor; it is skipped when the list is Nothing
    ''' or holds exactly one entry, while an empty list writes an empty file.
    ''' </summary>
    Public Sub savedcoor()
        Dim i As Integer
        Try
            If IsNothing(Dpontslist) Then Exit Sub
            If Dpontslist.Count = 1 Then Exit Sub
            Dim s As New List(Of String)
            Dim ss As String
            For i = 0 To Dpontslist.Count - 1
                ss = Space(85)
                StrFromTDPoint(Dpontslist.Item(i), ss)
                s.Add(ss)
            Next

            File.WriteAllLines(project & ".dco", s)
        Catch ex As Exception
            ' The count is logged, and the list is known to be non-null here because of the check
            ' above.
            Logger.LogError("Error SAVEDCOOR = " & Dpontslist.Count.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing for the default noname project in the application folder (compared
    ''' case-insensitively); otherwise the first open window among roads list, road section and
    ''' pipes section saves on its own and the sub returns, and only with none open does the full
    ''' sequence below run.
    ''' </summary>
    Public Sub GeneralSaveProject()

        On Error GoTo generalerr
        If UCase(trueproject) <> UCase(AppPath & "\noname") Then
            If dosntload("longtduListA") = False Then
                RoadsVAList.SaveProject()
                Exit Sub
            ElseIf dosntload("Roadsection") = False Then
                ' Only values 1 and 2 save anything; any other value returns with nothing saved.
                Select Case SenderOfCross
                    Case 1
                        ROADS.SaveProject()
                    Case 2
                        RoadSection.SaveExtract()

                End Select
                Exit Sub
            ElseIf dosntload("pipes_vertical") = False Then
                PipesSectionsAcad_frm.SaveProject()
                Exit Sub
            Else
                savetcoor()
                savedcoor()

                'Ver17
                'Metto qui per avere la percentuale corretta e togliere la progress bar dopo il salvataggio
                If AutoSaveProcess = False Then
                    ' If the bar has already passed 5, the percentage jumps to 59; otherwise the
                    ' bar is shown starting at 5.
                    If ew.ProgressBar.Value >= 5 Then
                        percent = 59
                    Else
                        ew.ProgressBar.Visible = True
                        ew.ProgressBar.Value = 5
                        percent = 5
                    End If
                Else
                    Cursor.Current = Cursors.WaitCursor
                End If
                writesetting(trueproject)

                ' The drawing is saved only when a14 is set and the file-name part after the last
                ' backslash is not "prototype".
                If a14 = True And Mid(trueproject, InStrRev(trueproject, "\") + 1) <> "prototype" Then
                    saveACAD14dwg(trueproject, AcadVersionSaveAs.None)
                End If

                percent = 60

                filescopy()

                ' Deletes the project files whose extensions run from the first "l2" entry to the
                ' end of the file list, once; Kill raises an error for a missing file, which jumps
                ' to generalerr before the flag is set, so the deletion is tried again on the next
                ' save.
                If PresenceLOL = False Then
                    Dim StartLayersVariables, NLAY As Object
                    For NLAY = 0 To ew.fileslist.Items.Count - 1
                        If GetItemString(ew.fileslist, NLAY) = "l2" Then
                            StartLayersVariables = NLAY
                            Exit For
                        End If
                    Next NLAY
                    For NLAY = StartLayersVariables To ew.fileslist.Items.Count - 1
                        Kill(trueproject & "." & GetItemString(ew.fileslist, NLAY))
                    Next
                    PresenceLOL = True
                End If
                If PresenceCAR = False Then
                    ' A missing file is skipped. The flag is set only after all three deletions
                    ' succeed.
                    If Dir(trueproject & ".bor") <> "" Then Kill(trueproject & ".bor")
                    If Dir(trueproject & ".cap") <> "" Then Kill(trueproject & ".cap")
                    If Dir(trueproject & ".par") <> "" Then Kill(trueproject & ".par")
                    PresenceCAR = True
                End If

                ew.projectcopy(project, trueproject)

                ' The workspace and database references are dropped and the .rod database is
                ' reopened from the working project path, with ROADS.DbOpen set to match.
                ws = Nothing
                db = Nothing
                ws = DAODBEngine_definst.Workspaces(0)

                db = ws.OpenDatabase(project & ".rod")
                ROADS.DbOpen = True
                percent = 0
                ProgressBarFinish()

                Cursor.Current = Cursors.Default
            End If
        End If
        Exit Sub
' Any failure skips the remaining steps, restores the cursor and shows the error text.
generalerr:
        Cursor.Current = Cursors.Default
        MsgBox(Err.Description)
    End Sub
End Module

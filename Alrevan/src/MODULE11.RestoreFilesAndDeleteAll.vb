' Copies a project's working files into two bundled text files beside trueproject and back out
' again. filescopy writes the .bor, .cap, .par and .scl files into a .car file, putting a
' seven-character marker line before each one. It writes the numbered .l files into a .lol file,
' putting "assa" plus the number before each. RestoreFiles reads both bundles and splits them at
' those markers into files under project. Both subs drive ew.ProgressBar and the shared percent,
' whose incoming value (46 or 60) picks the progress range; the rest closes panes and forms,
' rebuilds short-name paths and scales a value.
Option Explicit On
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports XtremeDockingPane
Imports SDCAD
Imports System.Collections.Generic
Partial Module MODULE11

    ''' <summary>
    ''' Errors jump to s: an end-of-file error ends the whole sub after the .car pass, so the .lol
    ''' pass is skipped; a missing .lol clears PresenceLOL.
    ''' </summary>
    Public Sub RestoreFiles()
        'Restores the project main files by searching for them inside the .car and .lol files and copying them.

        On Error GoTo s
        Dim fursuari As Object
        Dim target As String
        Dim line As String
        Dim contents() As String
        ' Both flags start true on every call, and only the error handler ever clears PresenceLOL.
        PresenceLOL = True
        PresenceCAR = True
        Dim i As Integer
        Dim ad As New List(Of String)
        Dim per As Single
        ' percent 46 means the restore runs inside a longer sequence (bar 47 to 49); otherwise the
        ' bar shows 2 to 4. per records which case applies so the handler can choose 64 or 34.
        If percent = 46 Then
            ew.ProgressBar.Value = 47
            per = 0.4
        Else
            ew.ProgressBar.Value = 2
            per = 0.41
            ew.ProgressBar.Visible = True
        End If

        fursuari = trueproject & ".car"
        Dim aa As Short = 1
        FileClose(22)
        FileOpen(22, fursuari, OpenMode.Input)
        ' The first line is read before the loop, so the .car file is expected to begin with a
        ' marker; each branch then leaves line holding the next marker for the next pass.
        line = LineInput(22)
        Do While Not EOF(22)
            If Left(line, 7) = "assabor" Then 'look for backup assa
                target = project & ".bor" 'create file for backup restore
                FileClose(20)
                FileOpen(20, target, OpenMode.Output)
                line = LineInput(22)
                ' Copying stops at the next marker, which is not written out; if the file ends
                ' before "assacap" appears, LineInput raises end-of-file error 62 and control goes
                ' to s.
                Do While Left(line, 7) <> "assacap"
                    PrintLine(20, line)
                    line = LineInput(22)
                Loop
                FileClose(20) 'write file
            ElseIf Left(line, 7) = "assacap" Then
                target = project & ".cap"
                FileClose(20)
                FileOpen(20, target, OpenMode.Output)
                line = LineInput(22)
                Do While Left(line, 7) <> "assapar"
                    PrintLine(20, line)
                    line = LineInput(22)
                Loop
                FileClose(20)
                If percent = 46 Then
                    ew.ProgressBar.Value = 48
                Else
                    ew.ProgressBar.Value = 3
                End If

            ElseIf Left(line, 7) = "assapar" Then
                target = project & ".par"
                FileClose(20)
                FileOpen(20, target, OpenMode.Output)
                line = LineInput(22)
                Do While Left(line, 7) <> "assascl"
                    PrintLine(20, line)
                    line = LineInput(22)
                Loop
                FileClose(20)

                If percent = 46 Then
                    ew.ProgressBar.Value = 49
                    percent = 49
                Else
                    ew.ProgressBar.Value = 4
                    percent = 4
                End If
            ElseIf Left(line, 7) = "assascl" Then
                target = project & ".scl"
                FileClose(20)
                FileOpen(20, target, OpenMode.Output)
                ' .scl is the last section, so it is copied to the end of the file with no closing
                ' marker, which also ends the outer loop.
                Do While Not EOF(22)
                    line = LineInput(22)
                    PrintLine(20, line)
                Loop
                FileClose(20)
                If percent = 46 Then
                    ew.ProgressBar.Value = 49
                    percent = 49
                Else
                    ew.ProgressBar.Value = 4
                    percent = 4
                End If
            End If
        Loop
        FileClose(22)

        ' fursuari is reassigned before the read so the handler can tell a missing .lol apart from
        ' a missing .car.
        fursuari = trueproject & ".lol"

        contents = IO.File.ReadAllLines(fursuari)
        i = 0
        While i < contents.Length - 1
            If Left(contents(i), 4) = "assa" Then

                ' The text after "assa" becomes the extension number, so "assa3" restores to
                ' project & ".l3".
                target = project & ".l" & Mid(contents(i), 5)

                ' The scan stops one line before the end, and the If below then adds the last line
                ' unless it is a marker. Example with the six lines assa1,a,b,assa2,c,d: l1 gets a,b. At assa2 the
                ' inner loop stops at i=4, i becomes 5 = 6-1, so l2 gets c,d.
                While Left(contents(i + 1), 4) <> "assa" And i < contents.Length - 2
                    ad.Add(contents(i + 1))
                    i = i + 1
                End While
                i = i + 1
                ' This picks up the last line of the array, which the inner loop's bound never
                ' reaches, unless that line is itself a marker.
                If i = contents.Length - 1 AndAlso Left(contents(i), 4) <> "assa" Then
                    ad.Add(contents(i))
                    i = i + 1
                End If


                ' A marker directly followed by another marker still produces a file, an empty
                ' one.
                File.WriteAllLines(target, ad) 'SAVE

                ' The list is cleared so that each numbered file receives only its own section.
                ad.Clear()

            End If
        End While
        Array.Clear(contents, 0, contents.Length)
        ad.Clear()
        Exit Sub
s:
        ' Error 62, or an EndOfStreamException, means a section ran past the end of a file; both
        ' handles are closed and the bar jumps to the end of its range.
        If Err.Number = 62 Or TypeOf Err.GetException() Is IO.EndOfStreamException Then
            FileClose(20)
            FileClose(22)
            If per = 0.4F Then
                ew.ProgressBar.Value = 64
            Else
                ew.ProgressBar.Value = 34
            End If
        ElseIf Err.Number = 53 Then

            ' Error 53 is file not found. Only a missing .lol clears PresenceLOL and moves the
            ' bar; a missing .car leaves both flags true and does nothing else.
            If fursuari <> trueproject & ".car" Then
                PresenceLOL = False
                If per = 0.4F Then
                    ew.ProgressBar.Value = 64
                Else
                    ew.ProgressBar.Value = 34
                End If
            End If
        Else
            ' Any other error only releases the two file numbers before the sub exits.
            FileClose(20)
            FileClose(22)
        End If
    End Sub

    ''' <summary>
    ''' The bundle layout written here is the one RestoreFiles reads: the marker line, then the
    ''' file's lines verbatim, in the fixed order bor, cap, par, scl.
    ''' </summary>
    Public Sub filescopy()

        On Error GoTo lid 'have a lid it will help you!

        Dim ininame, outname, outname1 As String
        Dim line As String
        Dim contents() As String
        Dim ad As New List(Of String)

        ' A .dpb left under trueproject is deleted when the working project has none, so no stale
        ' copy remains beside the bundles.
        If Dir(project & ".dpb", FileAttribute.Normal) = "" Then
            If Dir(trueproject & ".dpb", FileAttribute.Normal) <> "" Then
                Kill(trueproject & ".dpb")
            End If
        End If
        ' The prototype project under AppPath is never bundled; the bar is simply set to its final
        ' value.
        If UCase(trueproject) = UCase(AppPath & "\prototype") Then
            ew.ProgressBar.Value = 93
            Exit Sub
        End If
        Dim aa As Integer = 1

        Dim wid As Single = 0.2
        Dim flag As Boolean = False
        outname = trueproject & ".car"
        ' File number 20 stays open across all four sections while number 22 is reused for each
        ' input, so the sections are written in sequence into one file.
        FileOpen(20, outname, OpenMode.Output)
        ininame = project & ".bor"
        FileClose(22)
        FileOpen(22, ininame, OpenMode.Input)
        outname1 = "assabor"
        PrintLine(20, outname1) 'start by writing name
        Do While Not EOF(22)

            line = LineInput(22)
            PrintLine(20, line)
        Loop
        FileClose(22)
        ' With percent 60 the bar advances 61 to 64; otherwise it shows 26, 27, 28, 28.
        If percent = 60 Then
            ew.ProgressBar.Value = percent + 1
        Else
            ew.ProgressBar.Value = 26
        End If


        ininame = project & ".cap"
        FileClose(22)
        FileOpen(22, ininame, OpenMode.Input)
        outname1 = "assacap"
        PrintLine(20, outname1) 'start by writing name
        Do While Not EOF(22)
            line = LineInput(22)
            PrintLine(20, line)
        Loop

        FileClose(22)
        If percent = 60 Then
            ew.ProgressBar.Value = percent + 2
        Else
            ew.ProgressBar.Value = 27
        End If

        ininame = project & ".par"
        FileClose(22)
        FileOpen(22, ininame, OpenMode.Input)
        outname1 = "assapar"

        PrintLine(20, outname1) 'start by writing name
        Do While Not EOF(22)
            line = LineInput(22)
            PrintLine(20, line)
        Loop
        FileClose(22)
        If percent = 60 Then
            ew.ProgressBar.Value = percent + 3
        Else
            ew.ProgressBar.Value = 28
        End If

        aa = 1

        ininame = project & ".scl"
        FileClose(22)
        FileOpen(22, ininame, OpenMode.Input)
        outname1 = "assascl"
        PrintLine(20, outname1) 'start by writing name
        Do While Not EOF(22)
            line = LineInput(22)
            PrintLine(20, line)
        Loop
        FileClose(22)
        FileClose(20)
        If percent = 60 Then
            ew.ProgressBar.Value = percent + 4
            flag = True
            ' percent ends at 63 although the bar shows 64, and flag records this case for the
            ' handler's final bar value.
            percent = percent + 3
        Else
            ew.ProgressBar.Value = 28
            percent = 28
        End If
        aa = 1
        outname = trueproject & ".lol"

        ' Numbers run from 1 while below Count-1, so with 5 list items the files .l1 to .l3 are
        ' gathered.
        Do While aa < ew.fileslist.Items.Count - 1

            ininame = project & ".l" & aa
            ' A missing numbered file is skipped without a marker, so each marker carries the
            ' file's own number, not its position.
            If Dir(ininame, FileAttribute.Normal) <> "" Then

                contents = IO.File.ReadAllLines(ininame)

                outname1 = "assa" & aa


                ad.Add(outname1)
                ad.AddRange(contents)

            End If
            aa = aa + 1
        Loop
        ' The .lol is written only when at least a marker and one more line were gathered;
        ' otherwise any existing .lol is left unchanged.
        If ad.Count > 1 Then
            IO.File.WriteAllLines(outname, ad)
        End If
        Exit Sub
lid:
        ' For a missing file (53), the counter is advanced. Past the list end, file 20 is closed
        ' and the bar set; otherwise ininame is set to the next numbered name and Resume re-runs
        ' the failing statement.
        If Err.Number = 53 Then

            aa = aa + 1
            If aa > ew.fileslist.Items.Count - 1 Then
                FileClose(20) 'write file
                If flag Then
                    ew.ProgressBar.Value = 93
                Else
                    ew.ProgressBar.Value = 43
                End If
            Else

                ininame = project & ".l" & aa
                Resume

            End If
        Else
            ' Other errors close both file numbers and leave the sub.
            FileClose(20)
            FileClose(22)
        End If
    End Sub

    ''' <summary>
    ''' Walks the backslashes of oldpath from the deepest up and replaces each component with text
    ''' taken from the cAlternate name that FindFirstFile returns for the path up to that component.
    ''' </summary>
    Public Function MakePath(ByRef oldpath As String) As String

        'Fixes the "strange" (eg named "Sof~1" instead specific path) paths stored in Windows registry key ProjectList, by searching them with WIN32_FIND_DATA
        Dim Temp, Temp2, altname As String 'neo path
        ' chars(0) stays 0 so the first InStr starts at 1. chars(x) holds the position of the x-th
        ' backslash, with at most 19 recorded; for "C:\ab\cd" chars(1)=3, chars(2)=6 and
        ' chars(3)=0 ends the scan.
        Dim chars(20) As Short
        Dim backslash As Short
        Dim filedata As WIN32_FIND_DATA

        On Error GoTo lid
        backslash = 0
        Dim x As Short = 1
        Do While x <= 19
            chars(x) = InStr(chars(x - 1) + 1, oldpath, "\")
            backslash = backslash + 1
            If chars(x) = 0 Then Exit Do
            x = x + 1
        Loop
        Temp = oldpath
        Dim limit As Short

        ' A second backslash at position 2 means the path starts with "\\", so the loop stops at
        ' the fifth backslash and leaves the leading parts of such a path untouched.
        If chars(2) = 2 Then
            limit = 5
        Else
            limit = 2
        End If

        ' Working from the right keeps the backslash positions to the left valid, because each
        ' edit of Temp only changes text after chars(x-1).
        For x = 19 To limit Step -1
            If chars(x) <> 0 Then
                Temp2 = Mid$(oldpath, 1, chars(x) - 1)
                FindFirstFile(Temp2, filedata)
                altname = filedata.cAlternate

                ' When cAlternate has a "~" from position 5 on, the component between backslashes
                ' x-1 and x is replaced by the slice of cAlternate before the "~"; the tail of
                ' Temp from chars(x) is kept.
                If InStr(5, altname, "~") <> 0 Then

                    Temp = Left$(Temp, chars(x - 1)) & Mid$(altname, 5, (InStr(altname, "~") - 3)) & Mid$(Temp, chars(x), Len(Temp) + 1 - chars(x))

                ElseIf InStr(5, altname, "~") = 0 And Mid$(altname, 6, 1) <> vbNullChar And Left$(altname, 1) <> " " Then
                    'avoid names over 7 characters that have no ~
                    Temp = Left$(Temp, chars(x - 1)) & Mid$(altname, 5, (InStr(5, altname, vbNullChar) - 5)) & Mid$(Temp, chars(x), Len(Temp) + 1 - chars(x))
                End If

                ' Cleared so the next component is tested against this name only if FindFirstFile
                ' fills it again.
                filedata.cAlternate = ""

            End If

        Next
        MakePath = Temp
        Exit Function
' On an error the current backslash position is copied into the next slot and the failing line is
' retried.
lid:
        chars(x + 1) = chars(x)
        Resume
    End Function

    ''' <summary>
    ''' Returns Scale_Gl(sca) times 250; if that lookup throws, the exception is swallowed and the
    ''' default 0 is returned.
    ''' </summary>
    Public Function scale_c(ByVal sca As Short) As Single
        Try
            scale_c = Scale_Gl(sca) * 250
        Catch ex As Exception
        End Try
        Return scale_c
    End Function


    Public Sub delete_all()

        ' The handler at lid is empty, so any error ends the sub at once, skipping the remaining
        ' closes and the checker reset.
        On Error GoTo lid 'have a lid it will help you!
        '######## CLOSE PANES AND FORMS ######

        ' UNLOAD EACH MODULE BY EACH MODULE
        If Not PanesRightFilt Is Nothing Then

            ' Each pane is closed, its Id zeroed and its reference cleared, so later Is Nothing
            ' checks treat it as gone.
            PanesRightFilt.Close()
            PanesRightFilt.Id = 0
            PanesRightFilt = Nothing

        End If
        If Not PanesRightFiltOptions Is Nothing Then

            PanesRightFiltOptions.Close()
            PanesRightFiltOptions.Id = 0
            PanesRightFiltOptions = Nothing

        End If

        If Not PanesRight Is Nothing Then

            PanesRight.Close()
            PanesRight.Id = 0
            PanesRight = Nothing

        End If

        If Not PanesRightStructure Is Nothing Then

            PanesRightStructure.Close()
            PanesRightStructure.Id = 0
            PanesRightStructure = Nothing

        End If


        If Not PanesRightPlaneSlope Is Nothing Then

            PanesRightPlaneSlope.Close()
            PanesRightPlaneSlope.Id = 0
            PanesRightPlaneSlope = Nothing

        End If

        ' dosntload returning False marks a form as loaded; such forms are closed and their
        ' references cleared so the next project starts without them.
        If Not dosntload("ConfigA") Then
            Config.Close()
            Config = Nothing
        End If
        If Not dosntload("ExportToIfc") Then
            Config.Close()
            Config = Nothing
        End If

        If Not dosntload("TcontoursA") Then
            Tcontours.Close()
            Tcontours = Nothing
        End If
        If Not dosntload("TplanesA") Then
            Tplanes.Close()
            Tplanes = Nothing
        End If
        If Not dosntload("TbreaklineA") Then
            Tbreakline.Close()
            Tbreakline = Nothing
        End If
        If Not dosntload("CodesA") Then
            Codes.Close()
            Codes = Nothing
        End If
        If Not dosntload("DcontoursA") Then
            DContours.Close()
            DContours = Nothing
        End If
        If Not dosntload("DplanesA") Then
            dplanes.Close()
            dplanes = Nothing
        End If
        If Not dosntload("TsectA") Then
            Tsect.Close()
            Tsect = Nothing
        End If
        If Not dosntload("D3viewA") Then
            D3view.Close()
            D3view = Nothing
        End If

        ' Some forms are only closed, and their references are kept.
        If Not dosntload("Tsectpic") Then
            DesignSectionPicture.Close()
        End If


        If Not dosntload("EwgenA") Then
            Ewgen.Close()
            Ewgen = Nothing
        End If
        If Not dosntload("TrianglesA") Then
            Triangles.Close()
            Triangles = Nothing
        End If
        If Not dosntload("EwplanesA") Then
            Ewplanes.Close()
            Ewplanes = Nothing
        End If
        If Not dosntload("EwgridA") Then
            Ewgrid.Close()
            Ewgrid = Nothing
        End If
        If Not dosntload("EcontoursA") Then
            Econtours.Close()
            Econtours = Nothing
        End If

        If Not dosntload("Captionsform") Then
            Captionsform.Close()
        End If
        If Not dosntload("BordcoraA") Then
            Bordcora.Close()
            Bordcora = Nothing
        End If
        If Not dosntload("FrmBorMakerA") Then
            FrmBorMaker.Close()
            FrmBorMaker = Nothing
        End If
        If Not dosntload("CapaA") Then
            Capa.Close()
            Capa = Nothing
        End If
        If Not dosntload("PparamA") Then
            Pparam.Close()
            Pparam = Nothing
        End If
        If Not dosntload("EditFiltA") Then
            EditFilt.Close()
            EditFilt = Nothing
        End If
        If Not dosntload("EditFiltOptionsA") Then
            EditFiltOptions.Close()
            EditFiltOptions = Nothing
        End If
        If Not dosntload("EditCenterA") Then
            EditCenter.Close()
            EditCenter = Nothing
        End If

        If Not dosntload("CenterA") Then
            center.Close()
            center = Nothing
        End If

        If Not dosntload("RStaCompA") Then
            RStaComp.Close()
            RStaComp = Nothing
        End If
        If Not dosntload("RoadRbtA") Then
            RoadRbt.Close()
            RoadRbt = Nothing
        End If

        If Not dosntload("LongtduListA") Then
            RoadsVAList.Close()
            RoadsVAList = Nothing
        End If
        If Not dosntload("LongtduA") Then
            Longtdu.Close()
            Longtdu = Nothing
        End If

        If Not dosntload("LongtduPicA") Then
            VerticalAlignmentPic.Close()
            VerticalAlignmentPic = Nothing
        End If

        If Not dosntload("RoadSection") Then
            RoadSection.Close()
        End If
        If Not dosntload("RoadCulverts") Then
            RoadCulverts.Close()
        End If

        If Not dosntload("WallsListA") Then
            WallsList.Close()
            WallsList = Nothing
        End If
        If Not dosntload("WallHorzA") Then
            WallHorz.Close()
            WallHorz = Nothing
        End If
        If Not dosntload("WallQuantA") Then
            WallQuant.Close()
            WallQuant = Nothing
        End If

        If Not dosntload("PipesList_frm") Then
            Pipes_list.Close()
            Pipes_list = Nothing
        End If

        If Not dosntload("Pipes_horizontalA") Then
            Pipes_horizontal.Close()
            Pipes_horizontal = Nothing
        End If
        If Not dosntload("Pipes_crossingsA") Then
            Pipes_crossings.Close()
            Pipes_crossings = Nothing
        End If

        If Not dosntload("Pipes_reportsA") Then
            Pipes_reports.Close()
            Pipes_reports = Nothing
        End If

        If Not dosntload("pipes_vertical") Then
            PipesSectionsAcad_frm.Close()
        End If


        If Not dosntload("ComareaA") Then
            Comarea.Close()
            Comarea = Nothing
        End If
        If Not dosntload("LoccirA") Then
            Loccir.Close()
            Loccir = Nothing
        End If
        If Not dosntload("Arc21A") Then
            Arc21.Close()
            Arc21 = Nothing
        End If
        If Not dosntload("Arc3A") Then
            Arc3.Close()
            Arc3 = Nothing
        End If
        If Not dosntload("ArcA") Then
            arc.Close()
            arc = Nothing
        End If
        If Not dosntload("ArcsegA") Then
            Arcseg.Close()
            Arcseg = Nothing
        End If
        If Not dosntload("CondisA") Then
            Condis.Close()
            Condis = Nothing
        End If
        If Not dosntload("TransformA") Then
            Transform.Close()
            Transform = Nothing
        End If
        If Not dosntload("DisanA") Then
            Disan.Close()
            Disan = Nothing
        End If
        If Not dosntload("DisazA") Then
            Disaz.Close()
            Disaz = Nothing
        End If
        If Not dosntload("ArcarcA") Then
            Arcarc.Close()
            Arcarc = Nothing
        End If
        If Not dosntload("A2dA") Then
            A2d.Close()
            A2d = Nothing
        End If
        If Not dosntload("Angles3A") Then
            Angles3.Close()
            Angles3 = Nothing
        End If
        If Not dosntload("LinarcA") Then
            Linarc.Close()
            Linarc = Nothing
        End If
        If Not dosntload("LinlinA") Then
            Linlin.Close()
            Linlin = Nothing
        End If
        If Not dosntload("LoclinA") Then
            Loclin.Close()
            Loclin = Nothing
        End If
        If Not dosntload("LocaziA") Then
            Locazi.Close()
            Locazi = Nothing
        End If
        If Not dosntload("LocangA") Then
            Locang.Close()
            Locang = Nothing
        End If
        If Not dosntload("PoffsetA") Then
            poffset.Close()
            poffset = Nothing
        End If
        If Not dosntload("ParA") Then
            par.Close()
            par = Nothing
        End If
        If Not dosntload("TangentsA") Then
            Tangents.Close()
            Tangents = Nothing
        End If
        If Not dosntload("GparamA") Then
            Gparam.Close()
            Gparam = Nothing
        End If


        If Not dosntload("CoGO_Dist_offset") Then
            CoGO_Dist_offset.Close()
        End If

        If Not dosntload("CoGO_Az_Dist_Intersect") Then
            CoGO_Az_Dist_Intersect.Close()
        End If

        If Not dosntload("CoGO_Off_Inter") Then
            CoGO_Off_Inter.Close()
        End If

        If Not dosntload("CoGO_Off_from_point") Then
            CoGO_Off_from_point.Close()
        End If

        If Not dosntload("CoGO_Ladder_Table") Then
            CoGO_Ladder_Table.Close()
        End If


        If Not dosntload("JunctionsList") Then
            JunctionsList.Close()
        End If

        '########################################
        ' CLEAR ALL WRITE POINT PROPERTIES DETAILS
        ROADS.SenDER3 = ""
        '#########################################

        Cursor.Current = Cursors.Default

        'FIX TO REMOVE THE REST WRITE POINTS THAT MAY EXIST INSIDE A PROJECT
        Dim k As Object

        ' Entries 1 to 70 of checker are zeroed, the range this reset covers.
        For k = 1 To 70

            checker(k) = 0
        Next

        '#########################################

        Exit Sub
lid:

    End Sub

    ''' <summary>
    ''' The pending command is reset before the right pane is closed; with no open pane only the
    ''' reset happens.
    ''' </summary>
    Public Sub Close_Pane() ' RIGHT PANEL

        Call ResetAcadCommand()  'wait for new command

        If Not PanesRight Is Nothing Then

            PanesRight.Close()
            PanesRight.Id = 0
            PanesRight = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Same as Close_Pane, but for the left pane held in PanesLeft.
    ''' </summary>
    Public Sub CloseLeftPane() ' LEFT PANEL
        Call ResetAcadCommand()  'wait for new command
        If Not PanesLeft Is Nothing Then

            PanesLeft.Close()
            PanesLeft.Id = 0
            PanesLeft = Nothing

        End If

    End Sub

End Module

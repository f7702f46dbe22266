' Starts the application and searches point lists for matches. Main2 reads the stored parameters,
' calls AcadFunctions.acadload, then either opens the project named on the command line or loads
' drawings, and finally points project at the startup project. The analyze routines append
' matching points to an Ebordertype buffer at 1-based indices, and grow its points array in blocks
' of 30 when a write lands past its end. Each analyze routine calls CoorFindFromList first and
' then reads findn, findx, findY and findh. Heightsinteger_finder reads two heights for a grid
' cell from a random-access file, and the last two functions look up open forms and D-point
' indices by name.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ACAD_LANDPROJECT_MANAGEAR
Partial Module MODULE11


    Sub Main2(ByVal ew As ew)

        ROADS.FLAG_MainResize = True
        Dim args() As String = System.Environment.GetCommandLineArgs()
        ' project points at the prototype path while startup runs; both exit paths below replace
        ' it with AppPath plus g_DefaultStartupProject.
        project = AppPath & "\prototype"
        Dim systemParams As GeneralParameters.Parameters
        ' systemParams is filled here, and its language, font and launch version are copied into
        ' globals before anything is loaded.
        GlobalParams.generalParam.readparameters(systemParams)


        language = systemParams.lang
        CrossFontName = systemParams.FontNameCross
        RoadHorLandXML = False

        ' Until On Error GoTo L0 further down, errors from loading, opening the project or loading
        ' drawings are ignored and execution continues with the next statement.
        On Error Resume Next
        AcadLoadFlag = False


        GlobalParams.acadLaunchVersion = systemParams.acad14

        AcadFunctions.acadload(GlobalParams.acadLaunchVersion)
        ' Set to True even when acadload failed, because Resume Next carries on past the failure.
        AcadLoadFlag = True


        If Command() <> "" Then
            If Command() <> "" Then
                Dim f As String = Space(255)
                Dim g As Integer
                ' GetLongPathName writes the long form of the command-line path into the 255-space
                ' buffer and returns its length, or 0 on failure; only the first g characters are
                ' kept.
                g = GetLongPathName(Command(), f, Len(f))
                If g > 0 Then
                    g_DefaultStartupProject = Left(f, g)
                    ' Dropping four characters removes a dot and a three-letter extension, so a
                    ' long path of 20 characters keeps 16.
                    g_DefaultStartupProject = Left(g_DefaultStartupProject, Len(g_DefaultStartupProject) - 4) 'remove ext
                Else
                    g_DefaultStartupProject = Command()
                    ' On the fallback path the raw command line is cut differently: the last five
                    ' characters and the first one are removed, so 12 characters leave characters
                    ' 2 to 7.
                    g_DefaultStartupProject = Left(g_DefaultStartupProject, Len(g_DefaultStartupProject) - 5) 'remove ext
                    g_DefaultStartupProject = Right(g_DefaultStartupProject, Len(g_DefaultStartupProject) - 1) 'remove backslash
                End If
            End If

            trueproject = g_DefaultStartupProject
            Logger.LogInfo("trueproject =  " & trueproject)
            Logger.LogInfo("project =  " & project)
            ' trueproject must be set before open_sub runs, because the project name is taken from
            ' g_DefaultStartupProject only through that variable here.
            ew.open_sub()
            AcadFunctions.percent = 0
            ProgressBarFinish()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Else
            ' gBlockProgress is True only while loaddrawings runs, and is cleared straight after.
            gBlockProgress = True
            AcadFunctions.loaddrawings()
            gBlockProgress = False
        End If

        ' From here on, any error jumps to L0, which still restores project, closes the start
        ' dialog and clears g_bStartingApplication.
        On Error GoTo L0

        If DalmezaStyle = False Then
            startdlg.Close()
        End If
        RestoreRecent()

        If DalmezaStyle = True Then
            ' In DalmezaStyle mode this parameter is forced to 1 and saved right away, and gchange
            ' is cleared so the write does not count as an unsaved change.
            systemParams.pipesCompupeAirValve = 1
            GlobalParams.generalParam.writeparameters(systemParams)
            gchange = False
        End If
        ' Cleared on both the normal and the error path, so the startup phase always ends with
        ' this call.
        g_bStartingApplication = False
        project = AppPath & "\" & g_DefaultStartupProject
        Exit Sub

L0:
        project = AppPath & "\" & g_DefaultStartupProject
        Logger.LogError("Error  in Loading Main2 = " & Err.Description)
        startdlg.Close()
        ' The message text and the error description both pass through Convertstring with the
        ' language read at the start.
        MsgBox(Convertstring("Error in loading " & AppVerName, systemParams.lang) & vbLf & Convertstring(Err.Description, systemParams.lang), MsgBoxStyle.Information, AppVerName)

        g_bStartingApplication = False

    End Sub

    ''' <summary>
    ''' Returns True when no stored point is named n. The name is trimmed and uppercased, then
    ''' compared exactly against the names in points 1 to num. When num is 0 the result is True.
    ''' </summary>
    Public Function notallreadyexist(ByRef n As String, ByRef tempcoor As Ebordertype) As Object
        Dim pointName As String
        Dim i As Short
        pointName = UCase(Trim(n))
        For i = 1 To tempcoor.num
            If tempcoor.points(i).Name = pointName Then
                notallreadyexist = False
                Exit Function
            End If
        Next i
        notallreadyexist = True

    End Function

    ''' <summary>
    ''' A pattern starting with "*" matches names ending in the rest of the pattern, and one ending
    ''' with "*" matches names starting with the rest. Both are case-insensitive, and the leading
    ''' star wins, so "*ab*" looks for names ending in "ab*". A lone "*", or a pattern with no star
    ''' at either end, adds nothing.
    ''' </summary>
    Public Sub analyzeSTAR(ByRef strng As String, ByRef tempcoor As Ebordertype, ByVal tdpointlist As List(Of MyTopo.TDpoints))
        Dim newi As Integer
        Dim lenstrg As Short
        On Error GoTo L1
        'asterisk search
        If Len(strng) > 1 Then
            Dim strgsearch As String
            If Left(strng, 1) = "*" Then
                strgsearch = Right(strng, Len(strng) - 1)
                lenstrg = Len(strgsearch)
                ' Example: for "*12" the names P12, A112 and 12 all match, and the name 2 is
                ' skipped because it is shorter than the two-character suffix.
                For newi = 0 To tdpointlist.Count - 1
                    CoorFindFromList(tdpointlist(newi))
                    If Len(findn) < lenstrg Then
                        GoTo newine
                    End If
                    If UCase(Right(findn, lenstrg)) <> UCase(strgsearch) Then
                        GoTo newine
                    End If
                    ' Points whose X or Y equals -5000.555 are never added.
                    If findx = -5000.555 Then
                        GoTo newine
                    ElseIf findY = -5000.555 Then
                        GoTo newine
                    End If
                    ' num is raised before the write. If points is too short, the write then fails
                    ' with error 9 or 91 and the handler can size the array from the new num.
                    tempcoor.num = tempcoor.num + 1
                    tempcoor.points(tempcoor.num).X = findx
                    With tempcoor.points(tempcoor.num)
                        .Y = findY
                        .h = findh
                        .Name = findn
                    End With
newine:
                Next newi
            ElseIf Right(strng, 1) = "*" Then
                strgsearch = Left(strng, Len(strng) - 1)
                lenstrg = Len(strgsearch)
                For newi = 0 To tdpointlist.Count - 1
                    CoorFindFromList(tdpointlist(newi))
                    If Len(findn) < lenstrg Then
                        GoTo newime
                    End If
                    If UCase(Left(findn, lenstrg)) <> UCase(strgsearch) Then
                        GoTo newime
                    End If
                    If findx = -5000.555 Then
                        GoTo newime
                    ElseIf findY = -5000.555 Then
                        GoTo newime
                    End If
                    tempcoor.num = tempcoor.num + 1
                    tempcoor.points(tempcoor.num).X = findx
                    With tempcoor.points(tempcoor.num)
                        .Y = findY
                        .h = findh
                        .Name = findn
                    End With
newime:
                Next newi
            End If
        End If
        Exit Sub
' Error 9 (index out of range) or 91 (points not allocated) grows points to num+30 while keeping
' the existing points, then Resume retries the failed assignment. Any other error ends the call,
' and the points added so far are kept.
L1:
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(tempcoor.num + 30)
                Resume
        End Select
    End Sub
    ''' <summary>
    ''' Same matching as analyzeSTAR, but the list comes from searchmode: 0 uses Dpontslist, 1 uses
    ''' Tpontslist, and 2 or 3 search Dpontslist and then Tpontslist. Any other value adds nothing.
    ''' </summary>
    Public Sub analyzeSTARexpand(ByRef strng As String, ByRef tempcoor As Ebordertype, ByVal searchmode As Short)
        Dim newi As Integer
        Dim lenstrg As Short
        Dim tdpointlist As List(Of MyTopo.TDpoints)
        On Error GoTo L1
        'asterisk search
        If Len(strng) > 1 Then
            Dim strgsearch As String

            Select Case searchmode
                Case 0, 1
                    Select Case searchmode
                        Case 0 'pdp only
                            tdpointlist = MyTopo.Dpontslist
                        Case 1
                            tdpointlist = MyTopo.Tpontslist
                    End Select
                    If Left(strng, 1) = "*" Then
                        strgsearch = Right(strng, Len(strng) - 1)
                        lenstrg = Len(strgsearch)
                        For newi = 0 To tdpointlist.Count - 1
                            CoorFindFromList(tdpointlist(newi))
                            If Len(findn) < lenstrg Then
                                GoTo newine
                            End If
                            If UCase(Right(findn, lenstrg)) <> UCase(strgsearch) Then
                                GoTo newine
                            End If
                            If findx = -5000.555 Then
                                GoTo newine
                            ElseIf findY = -5000.555 Then
                                GoTo newine
                            End If
                            tempcoor.num = tempcoor.num + 1
                            tempcoor.points(tempcoor.num).X = findx
                            With tempcoor.points(tempcoor.num)
                                .Y = findY
                                .h = findh
                                .Name = findn
                            End With
newine:
                        Next newi
                    ElseIf Right(strng, 1) = "*" Then
                        strgsearch = Left(strng, Len(strng) - 1)
                        lenstrg = Len(strgsearch)
                        For newi = 0 To tdpointlist.Count - 1
                            CoorFindFromList(tdpointlist(newi))
                            If Len(findn) < lenstrg Then
                                GoTo newime
                            End If
                            If UCase(Left(findn, lenstrg)) <> UCase(strgsearch) Then
                                GoTo newime
                            End If
                            If findx = -5000.555 Then
                                GoTo newime
                            ElseIf findY = -5000.555 Then
                                GoTo newime
                            End If
                            tempcoor.num = tempcoor.num + 1
                            tempcoor.points(tempcoor.num).X = findx
                            With tempcoor.points(tempcoor.num)
                                .Y = findY
                                .h = findh
                                .Name = findn
                            End With
newime:
                        Next newi
                    End If
                Case 2, 3 'PDP + all TDP
                    ' With k = 1 and then k = 2, both lists are scanned in turn and their matches
                    ' are appended to the same buffer, D points first.
                    For k As Short = 1 To 2
                        Select Case k
                            Case 1
                                tdpointlist = MyTopo.Dpontslist
                            Case 2
                                tdpointlist = MyTopo.Tpontslist
                        End Select
                        If Left(strng, 1) = "*" Then
                            strgsearch = Right(strng, Len(strng) - 1)
                            lenstrg = Len(strgsearch)
                            For newi = 0 To tdpointlist.Count - 1
                                CoorFindFromList(tdpointlist(newi))
                                If Len(findn) < lenstrg Then
                                    GoTo newine2
                                End If
                                If UCase(Right(findn, lenstrg)) <> UCase(strgsearch) Then
                                    GoTo newine2
                                End If
                                If findx = -5000.555 Then
                                    GoTo newine2
                                ElseIf findY = -5000.555 Then
                                    GoTo newine2
                                End If
                                tempcoor.num = tempcoor.num + 1
                                tempcoor.points(tempcoor.num).X = findx
                                With tempcoor.points(tempcoor.num)
                                    .Y = findY
                                    .h = findh
                                    .Name = findn
                                End With
newine2:
                            Next newi
                        ElseIf Right(strng, 1) = "*" Then
                            strgsearch = Left(strng, Len(strng) - 1)
                            lenstrg = Len(strgsearch)
                            For newi = 0 To tdpointlist.Count - 1
                                CoorFindFromList(tdpointlist(newi))
                                If Len(findn) < lenstrg Then
                                    GoTo newime2
                                End If
                                If UCase(Left(findn, lenstrg)) <> UCase(strgsearch) Then
                                    GoTo newime2
                                End If
                                If findx = -5000.555 Then
                                    GoTo newime2
                                ElseIf findY = -5000.555 Then
                                    GoTo newime2
                                End If
                                tempcoor.num = tempcoor.num + 1
                                tempcoor.points(tempcoor.num).X = findx
                                With tempcoor.points(tempcoor.num)
                                    .Y = findY
                                    .h = findh
                                    .Name = findn
                                End With
newime2:
                            Next newi
                        End If
                    Next
            End Select
        End If

        Exit Sub
L1:
        ' Errors 9 and 91 grow the array here.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(tempcoor.num + 30)
                Resume
        End Select

    End Sub
    ''' <summary>
    ''' Adds every point whose code equals strng minus its first two characters, ignoring case. A
    ''' 6-character strng keeps its last 4, and duplicate codes are all added. Strings of two
    ''' characters or fewer do nothing.
    ''' </summary>
    Public Sub analyzeCODE(ByRef strng As String, ByRef tempcoor As Ebordertype, ByVal tdpointlist As List(Of MyTopo.TDpoints))
        Dim newi As Integer
        Dim newcode As String
        Dim lenstrg As String
        Dim systemParams As GeneralParameters.Parameters
        'CODE=CODE=CODE=CODE=
        On Error GoTo L0
        If Len(strng) > 2 Then
            ' The parameters are checked and possibly rewritten as a side effect, even when
            ' nothing matches.
            GlobalParams.generalParam.readparameters(systemParams)
            ' When sst reads as 0, or send is not greater than sst, the pair is reset to 41 and 50
            ' and saved.
            If ROADS.PortVal(systemParams.sst) = 0 Or ROADS.PortVal(systemParams.send) - ROADS.PortVal(systemParams.sst) <= 0 Then
                systemParams.sst = 41
                systemParams.send = 50
                GlobalParams.generalParam.writeparameters(systemParams)
            End If
            lenstrg = Right(strng, Len(strng) - 2)
            For newi = 0 To tdpointlist.Count - 1
                newcode = tdpointlist(newi).code
                If UCase(lenstrg) = UCase(newcode) Then
                    ' Coordinates are fetched only for points whose code matches, so findn is the
                    ' stored name of that point.
                    CoorFindFromList(tdpointlist(newi))
                    If findx = -5000.555 Then
                        GoTo newime
                    ElseIf findY = -5000.555 Then
                        GoTo newime
                    End If
                    tempcoor.num = tempcoor.num + 1
                    tempcoor.points(tempcoor.num).X = findx
                    With tempcoor.points(tempcoor.num)
                        .Y = findY
                        .h = findh
                        .Name = findn
                    End With
                End If
newime:
            Next newi
        End If
        Exit Sub
L0:
        ' Grows points the same way as the star searches, so the failed write can be retried.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(tempcoor.num + 30)
                Resume
        End Select

    End Sub


    ''' <summary>
    ''' Returns -32000 in both heights when the point falls outside the grid, when Nx or ny is 0, or
    ''' when any error occurs. When slotnumber is 0, the file project.g is opened on file number 7
    ''' with 8-byte records and closed again before returning; otherwise the caller's open file
    ''' number is used and left open.
    ''' </summary>
    Public Sub Heightsinteger_finder(ByVal X As Double, ByVal Y As Double, ByRef Htopo As Short, ByRef Hdesign As Short, ByVal slotnumber As Short)
        Dim Record As two_longs
        Dim closefileflag As Boolean
        On Error GoTo error1
        If slotnumber = 0 Then
            ' Closing 7 first clears any handle already using that number before it is reopened.
            FileClose(7)
            FileOpen(7, project & ".g", OpenMode.Random, , , 8)
            slotnumber = 7
            closefileflag = True
        End If
        If Nx = 0 Or ny = 0 Then GoTo error1
        Htopo = -32000
        Hdesign = -32000
        Dim ix As Short
        Dim iY As Short
        ' The point is converted to a cell index and rounded by the Short conversion. With lx 0
        ' and di 10, X = 37 gives 3.7, which becomes 4.
        ix = (X - lx) / di
        iY = (Y - ly) / dj
        ' Rows run from 0 to ny inclusive. Borders gives each row its own first and last valid
        ' column, so cells outside that span are never read.
        If iY >= 0 And iY <= ny Then
            If ix >= Borders(iY, 1) And ix <= Borders(iY, 2) Then
                Dim m As Integer
                ' Records are stored row by row with Nx+1 cells per row and numbered from 1. With
                ' Nx 4, iY 2 and ix 3, the record is 2*5+3+1 = 14.
                m = iY * (Nx + 1) + ix + 1
                FileGet(slotnumber, Record, m)
                Htopo = Record.first_number
                Hdesign = Record.second_number
            Else
                Htopo = -32000
                Hdesign = -32000
            End If
        Else
            Htopo = -32000
            Hdesign = -32000
        End If
        If closefileflag = True Then
            FileClose(7)
        End If
        Exit Sub
error1:
        ' The file is closed here only if this call opened it.
        If closefileflag = True Then
            FileClose(7)
        End If
        Htopo = -32000
        Hdesign = -32000

    End Sub

    ''' <summary>
    ''' Returns False when an open form has the given name, ignoring case, and True otherwise,
    ''' including when no forms are open.
    ''' </summary>
    Public Function dosntload(ByVal formname As String) As Boolean
        Dim i As Short
        formname = UCase(formname)
        dosntload = True
        For i = 0 To System.Windows.Forms.Application.OpenForms.Count - 1
            If UCase(System.Windows.Forms.Application.OpenForms(i).Name) = formname Then
                dosntload = False
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the 0-based index in Dpontslist of the first point whose name exactly equals Pname,
    ''' case included, or -1 when there is no such point.
    ''' </summary>
    Public Function checkDpointname(ByVal Pname As String) As Short

        Dim i As Short
        For i = 0 To MyTopo.Dpontslist.Count - 1
            CoorFindFromList(MyTopo.Dpontslist(i))
            If findn = Pname Then
                checkDpointname = i
                Exit Function
            End If
        Next i
        checkDpointname = -1

    End Function

End Module

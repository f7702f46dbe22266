' Collects survey points into a growable border array from a point name or a numeric "from-to"
' range, lines up road-section names between selections, rebuilds the default project files, and
' starts the application. analyzeFROMTOexpand calls CoorFindFromList for each list item and reads
' the shared findx, findY, findh and findn fields straight after each call. The two arrange
' routines produce arrays that later steps read position for position. Main1 sets AppPath, project
' and a14, which resetNONAMEMain relies on.
Imports System.IO
Imports log4net
Partial Module MODULE11

    ''' <summary>
    ''' Appends matching points to tempcoor after any points already there, with tempcoor.num
    ''' counting them from index 1. searchmode 0 reads Dpontslist, 1 reads Tpontslist, 2 and 3 read
    ''' both lists in turn, and 5 reads both but skips names already present. Any other searchmode
    ''' adds nothing.
    ''' </summary>
    Public Sub analyzeFROMTOexpand(ByRef strng As String, ByRef tempcoor As Ebordertype, ByRef searchmode As Short)
        Dim flag As Boolean
        Dim vei As Short
        Dim A, start1, ent As Short
        Dim ik As Short
        Dim pp As Integer
        Dim tempEpoint As Epoint
        Dim LdataNEW As List(Of MyTopo.TDpoints)
        On Error GoTo Err_Renamed
        Select Case searchmode
            Case 0, 1 'expand select
dara:
                Select Case searchmode
                    Case 0
                        LdataNEW = MyTopo.Dpontslist
                    Case 1
                        LdataNEW = MyTopo.Tpontslist
                End Select
                ' A dash counts as a range separator only when it is neither the first nor the
                ' last character, so "10-25" is a range while "-5" or "5-" is searched as a plain
                ' name. Exit For leaves vei on the dash.
                For vei = 1 To Len(strng)
                    If Mid(strng, vei, 1) = "-" Then
                        If vei > 1 And vei < Len(strng) Then flag = True : Exit For
                    End If
                Next vei
                If flag = True Then
                    ' Both halves are converted to Short. For "10-25", start1 = 10 and ent = 25,
                    ' so a point named "17" is kept and one named "30" is not. A non-numeric half
                    ' raises an error the handler does not catch, and the sub ends.
                    start1 = Mid(strng, 1, vei - 1)
                    ent = Mid(strng, vei + 1, Len(strng) - vei)

                    With LdataNEW
                        For vei = 0 To .Count - 1
                            ' Val reads only the leading number of the name, so a name with no
                            ' leading digits counts as 0.
                            CoorFindFromList(.Item(vei))
                            pp = CInt(Val(findn))
                            If pp >= start1 And pp <= ent Then
                                ' Only range results must have coordinates other than -5000.555
                                ' and a name that passes a_clear_number. The plain-name search
                                ' below applies neither test.
                                If findx <> -5000.555 And findY <> -5000.555 Then
                                    If TopographyBreaklines.a_clear_number(findn) = True Then
                                        ' num is raised before the write, so when the array is too
                                        ' small, the write to the new index fails and the handler
                                        ' enlarges the array to num + 30 before retrying it.
                                        tempcoor.num = tempcoor.num + 1
                                        tempcoor.points(tempcoor.num).X = findx
                                        tempcoor.points(tempcoor.num).Y = findY
                                        tempcoor.points(tempcoor.num).h = findh
                                        tempcoor.points(tempcoor.num).Name = findn
                                    End If
                                End If
                            End If
                        Next vei
                    End With

                    ' An exchange sort orders every stored point by the numeric value of its Name,
                    ' including points that were in tempcoor before this call. With names 7, 3, 5,
                    ' the first pass gives 3, 7, 5 and the second gives 3, 5, 7.
                    For A = 1 To tempcoor.num
                        For vei = A + 1 To tempcoor.num
                            If Val(tempcoor.points(A).Name) > Val(tempcoor.points(vei).Name) Then
                                tempEpoint = tempcoor.points(A)
                                tempcoor.points(A) = tempcoor.points(vei)
                                tempcoor.points(vei) = tempEpoint
                            End If
                        Next vei
                    Next A

                Else
                    ' With no valid range, the whole string is compared with each name, trimmed
                    ' and ignoring case, so " p12 " matches "P12". These results are not sorted.
                    With LdataNEW
                        For vei = 0 To .Count - 1
                            CoorFindFromList(.Item(vei))
                            If UCase(Trim(findn)) = UCase(Trim(strng)) Then
                                tempcoor.num = tempcoor.num + 1
                                tempcoor.points(tempcoor.num).X = findx
                                tempcoor.points(tempcoor.num).Y = findY
                                tempcoor.points(tempcoor.num).h = findh
                                tempcoor.points(tempcoor.num).Name = findn
                            End If
                        Next vei
                    End With
                End If

            Case 2, 3 'cross,combine
                ' Both lists append to the same tempcoor, so a name present in both is added
                ' twice. The range branch sorts again after each list, so the combined result is
                ' in order once the second list is done.
                For ik = 1 To 2 'IF CODE=0 SUBSTITUTE DPONTS POINTS ELSE TOPONTS POINTS
                    Select Case ik
                        Case 1
                            LdataNEW = MyTopo.Dpontslist
                        Case 2
                            LdataNEW = MyTopo.Tpontslist
                    End Select

                    For vei = 1 To Len(strng)
                        If Mid(strng, vei, 1) = "-" Then
                            If vei > 1 And vei < Len(strng) Then flag = True : Exit For
                        End If
                    Next vei
                    If flag = True Then
                        start1 = Mid(strng, 1, vei - 1)
                        ent = Mid(strng, vei + 1, Len(strng) - vei)

                        With LdataNEW
                            For vei = 0 To .Count - 1
                                CoorFindFromList(.Item(vei))
                                pp = CInt(Val(findn))
                                If pp >= start1 And pp <= ent Then
                                    If findx <> -5000.555 And findY <> -5000.555 Then
                                        If TopographyBreaklines.a_clear_number(findn) = True Then
                                            tempcoor.num = tempcoor.num + 1
                                            tempcoor.points(tempcoor.num).X = findx
                                            tempcoor.points(tempcoor.num).Y = findY
                                            tempcoor.points(tempcoor.num).h = findh
                                            tempcoor.points(tempcoor.num).Name = findn
                                        End If
                                    End If
                                End If
                            Next vei
                        End With

                        For A = 1 To tempcoor.num
                            For vei = A + 1 To tempcoor.num
                                If Val(tempcoor.points(A).Name) > Val(tempcoor.points(vei).Name) Then
                                    tempEpoint = tempcoor.points(A)
                                    tempcoor.points(A) = tempcoor.points(vei)
                                    tempcoor.points(vei) = tempEpoint
                                End If
                            Next vei
                        Next A

                    Else
                        With LdataNEW
                            For vei = 0 To .Count - 1
                                CoorFindFromList(.Item(vei))
                                If UCase(Trim(findn)) = UCase(Trim(strng)) Then
                                    tempcoor.num = tempcoor.num + 1
                                    tempcoor.points(tempcoor.num).X = findx
                                    tempcoor.points(tempcoor.num).Y = findY
                                    tempcoor.points(tempcoor.num).h = findh
                                    tempcoor.points(tempcoor.num).Name = findn
                                End If
                            Next vei
                        End With
                    End If
                Next ik

            Case 5
                ' Same two-list search as above, but a point is added only when
                ' notallreadyexist(findn, tempcoor) returns True.
                For ik = 1 To 2 'IF CODE=0 SUBSTITUTE DPONTS POINTS ELSE TOPONTS POINTS
                    Select Case ik
                        Case 2
                            LdataNEW = MyTopo.Tpontslist
                        Case 1
                            LdataNEW = MyTopo.Dpontslist
                    End Select

                    For vei = 1 To Len(strng)
                        If Mid(strng, vei, 1) = "-" Then
                            If vei > 1 And vei < Len(strng) Then flag = True : Exit For
                        End If
                    Next vei
                    If flag = True Then

                        start1 = Mid(strng, 1, vei - 1)
                        ent = Mid(strng, vei + 1, Len(strng) - vei)

                        With LdataNEW
                            For vei = 0 To .Count - 1
                                CoorFindFromList(.Item(vei))
                                pp = CInt(Val(findn))
                                If pp >= start1 And pp <= ent Then
                                    If findx <> -5000.555 And findY <> -5000.555 Then
                                        If TopographyBreaklines.a_clear_number(findn) = True Then
                                            '****CHaNGed iN 770
                                            If notallreadyexist(findn, tempcoor) Then
                                                tempcoor.num = tempcoor.num + 1
                                                tempcoor.points(tempcoor.num).X = findx
                                                tempcoor.points(tempcoor.num).Y = findY
                                                tempcoor.points(tempcoor.num).h = findh
                                                tempcoor.points(tempcoor.num).Name = findn
                                            End If
                                        End If
                                    End If
                                End If
                            Next vei
                        End With

                        For A = 1 To tempcoor.num
                            For vei = A + 1 To tempcoor.num
                                If Val(tempcoor.points(A).Name) > Val(tempcoor.points(vei).Name) Then
                                    tempEpoint = tempcoor.points(A)
                                    tempcoor.points(A) = tempcoor.points(vei)
                                    tempcoor.points(vei) = tempEpoint
                                End If
                            Next vei
                        Next A

                    Else
                        With LdataNEW
                            For vei = 0 To .Count - 1
                                CoorFindFromList(.Item(vei))
                                If UCase(Trim(findn)) = UCase(Trim(strng)) Then
                                    If notallreadyexist(findn, tempcoor) Then
                                        tempcoor.num = tempcoor.num + 1
                                        tempcoor.points(tempcoor.num).X = findx
                                        tempcoor.points(tempcoor.num).Y = findY
                                        tempcoor.points(tempcoor.num).h = findh
                                        tempcoor.points(tempcoor.num).Name = findn
                                    End If
                                End If
                            Next vei
                        End With
                    End If

                Next ik
        End Select
        Exit Sub

' Error 9 (index past the end) and error 91 (points not yet created) both enlarge the array to 30
' slots past num, and Resume re-runs the failing statement. Any other error ends the sub and keeps
' the points added so far.
Err_Renamed:
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(tempcoor.num + 30)
                Resume
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds B and bd with the same upper bound as Add, so that index i holds the section from A
    ''' or ad whose Name equals Add(i). Positions with no match stay as freshly initialized
    ''' sections. Index 0 of Add is never matched, and a name that appears twice in Add fills only
    ''' its first position.
    ''' </summary>
    Public Sub arrangearrays1byname(ByRef Add() As String, ByRef A() As RoadEXTRAC.Rsection, ByRef B() As RoadEXTRAC.Rsection, ByRef ad() As RoadEXTRAC.Rsection, ByRef bd() As RoadEXTRAC.Rsection)
        '0.GETS THE ARRAY ADD IT EXTRACT IT FROM frmSelectRoadStep2 & ARRAY A WITH OLD SELECTED POINTS AND B WITH OLD SELECTED & 1 IN END
        '1.THIS SUBROUTINE FILLS B & ADD WITH THE POINTS IN A & ADD RESPECTIVALLY THIS IN ORDER TO CORRESPOND EACH POINT IN BOTH LIST

        On Error GoTo Err_Renamed
        Dim i As Short
        Dim j As Short
        ReDim B(UBound(Add))
        ReDim bd(UBound(Add))
        For i = 0 To UBound(Add)
            B(i).Initialize()
            bd(i).Initialize()
        Next i

        ' The loop over A stops one element short of its upper bound, so A's last element is never
        ' copied, while the loop over ad reaches ad's last element. Index 0 of both is skipped.
        For j = 1 To UBound(A) - 1
            For i = 1 To UBound(Add)
                If A(j).Name = Add(i) Then 'B & add must be equal size - also the positions of their points and same names therwise wrong data
                    B(i) = A(j)
                    Exit For
                End If
            Next i
        Next j

        For j = 1 To UBound(ad)
            For i = 1 To UBound(Add)
                If ad(j).Name = Add(i) Then
                    bd(i) = ad(j)
                    Exit For
                End If
            Next i
        Next j

        Exit Sub
' Any error, such as A or ad being Nothing, ends the sub with B and bd only partly filled.
Err_Renamed:
    End Sub
    ''' <summary>
    ''' Compares names in A with names in B from index firstselind on. Unmatched names of B are
    ''' appended to Add. Unmatched names of A go to del, with their St1 value copied into st2 at the
    ''' same index. Matched names of A go to leaved. numa, numd and numL are running counts that
    ''' this sub never resets, so the outputs extend whatever the caller passed in.
    ''' </summary>
    Public Sub arrangearraysnames(ByRef A() As String, ByRef B() As String, ByRef Add() As String, ByRef del() As String, ByRef leaved() As String, ByRef numd As Short, ByRef numa As Short, ByRef numL As Short, ByRef St1() As Single, ByRef st2() As Single, ByRef firstselind As Short)
        '0.A ARRAY WITH THE NEW AND OLD SELECTED REACHES (FROM TO ) GETS A =1=-KM AX FROM SELECTED ENTER NAMES PROGRAM(OLD SELECTED ATTHE END CHANGED IN ROUT=11=SUB Road3dtool(sender,Byval e as System.Winforms.PaintaeventArgs)  & B ANOTHER ARRAY WITH THE OLD SELECTED REACHES THAT IS ALREADY IN THE MUCH BIGGER ROAD XML FILE (FROM TO)  .
        '1.THIS SUBROUTINE FILLS A & B WITH THE POINTS IN A & ADD RESPECTIVALLY THIS IN ORDER TO CORRESPOND EACH POINT IN BOTH LIST


        'Add()   NEW SELECTED AND NOT EXISTING JUST BEFORE XML ARRANGEMENT IN GLOBAL PROJECT
        'leaved() NEW SELECTED AND EXISTING JUST BEFORE XML ARRANGEMENT
        'del() OLD SELECTED AND NOT EXISTING NEW JUST BEFORE XML ARRANGEMENT
        '****NEW NAME IS NUM
        'Nums ARE COUNTING ARRAYS NUMBERS
        'numa NEW selected and not old
        'numl NOW NEW AND OLD
        On Error GoTo Err_Renamed
        Dim nn As Integer
        Dim dd As Integer
        If A Is Nothing Then Exit Sub
        Dim ainitial As Integer = firstselind
        Dim bbinitial As Integer = firstselind
        Dim blistedarray(UBound(A)) As Boolean
        Dim alistedarray(UBound(B)) As Boolean
        Dim Bclean() As String
        Dim Blist As New List(Of String)
        ' Index 0 is a placeholder, so cleaned names start at 1 like B, and B(0) is never copied.
        ' Only a repeat of the immediately preceding name is dropped: "P1, P1, P2" becomes "P1,
        ' P2", while "P1, P2, P1" is kept whole.
        Blist.Add(Nothing)
        Dim bcount As Short = 1
        For dd = 1 To UBound(B) '''NEW ARRAY CLEANUP
            If B(dd) <> B(dd - 1) Then
                Blist.Add(B(dd))
                bcount = bcount + 1
            End If
        Next dd
        Bclean = Blist.ToArray()
        bcount = bbinitial
        ' Matching keeps order: after a hit, the search in A resumes just past the matched index.
        ' With A = P1, P2, P3 and cleaned B = P1, P3, P4, P1 and P3 match, so P4 goes to Add, P2
        ' goes to del with St1(2), and P1 and P3 go to leaved. With A = P2, P1 and B = P1, P2,
        ' only P1 matches.
        For dd = bcount To UBound(Bclean)
            For nn = ainitial To UBound(A) ''' OLD ARRAY CLEANUP
                If A(nn) = Bclean(dd) Then
                    blistedarray(nn) = True
                    alistedarray(dd) = True
                    nn = nn + 1
                    ainitial = nn
                    bbinitial = dd
                    Exit For
                End If
            Next nn
        Next dd
        'leaved and del
        '''' 2.for new added
        For dd = firstselind To UBound(Bclean)
            If Not alistedarray(dd) And Bclean(dd) <> "" Then
                numa = numa + 1
                ReDim Preserve Add(numa)
                Add(numa) = Bclean(dd)
            End If
        Next dd
        '''' 3. for malify leaved and del
        For dd = firstselind To UBound(A)
            ' Empty names go to neither del nor leaved.
            If Not blistedarray(dd) And A(dd) <> "" Then
                numd = numd + 1
                ReDim Preserve del(numd)
                ReDim Preserve st2(numd)
                del(numd) = A(dd)
                st2(numd) = St1(dd)
            Else
                If A(dd) <> "" Then
                    numL = numL + 1
                    ReDim Preserve leaved(numL)
                    leaved(numL) = A(dd)
                End If
            End If
        Next dd
        Exit Sub
Err_Renamed:
    End Sub
    ''' <summary>
    ''' Returns the NONAME project to its starting state. It closes open files and the road
    ''' database, deletes the project's working, report and drawing files, and copies each prototype
    ''' file from AppPath over the project file with the same extension.
    ''' </summary>
    Public Sub resetNONAMEMain()
        Dim i As Short
        On Error GoTo err1
        LoggerDefs.g_AppLogger.Log("resetNONAMEMain", 1)
        ' FileClose with no arguments closes every file opened through the VB file functions
        ' before the deletions below.
        FileClose()
        If Dir(project + ".rod") <> "" Then
            ' The road database is closed and its objects released before prototype.rod is copied
            ' over the project's .rod at the end.
            If ROADS.DbOpen Then
                ROADS.db.Close()
                ROADS.db = Nothing
                ROADS.DbOpen = False
                ROADS.ws.Close()
                ROADS.FLAG1 = False
                ROADS.ws = Nothing
            End If
        End If
        ' The text of each item in ew.fileslist is used as an extension after project, and that
        ' file is deleted.
        For i = 0 To ew.fileslist.Items.Count - 1 'Erase Cross section
            Kill(project + "." + ew.fileslist.Items.Item(i))
        Next i
        ' Kill raises an error when a wildcard pattern matches nothing. err1 logs the error and
        ' continues with the next line, so missing files never stop the reset.
        Kill(project + "_ver*.dwg")
        Kill(project + ".rpt")
        Kill(project + ".rptn")
        Kill(project + ".rptb")
        Kill(project + ".l*")
        Kill(project + ".rco*")
        Kill(project + ".rc*")
        Kill(project + ".rcod*")
        Kill(project + ".rcos*")
        If Dir(project + ".3db") <> "" Then
            Kill(project + ".3db")
            Simulate.EraseSimulationType()
        End If
        ' Drawing files are deleted only while a14 is True, and Main1 sets it to True.
        If a14 = True Then
            '4.3. ERASE PROJECT.dwg
            Kill(project + ".dwg")
            Kill(project + "+.dwg")
            Kill(project + "_.dwg")
        End If
        FileCopy(AppPath + "\prototype.prj", project + ".prj")
        FileCopy(AppPath + "\prototype.cap", project + ".cap")
        FileCopy(AppPath + "\prototype.par", project + ".par")
        FileCopy(AppPath + "\prototype.pr1", project + ".pr1")
        FileCopy(AppPath + "\prototype.pip", project + ".pip")
        FileCopy(AppPath + "\prototype.bor", project + ".bor")
        FileCopy(AppPath + "\prototype.scl", project + ".scl") 'KAI CROSS SECTION EXAGUSMOU
        FileCopy(AppPath + "\prototype.dpl", project + ".dpl") 'TOPO DYNAMIKI PERIOXH
        FileCopy(AppPath + "\prototype.rod", project + ".rod")
        Exit Sub
err1:
        LoggerDefs.g_AppLogger.Log("resetNONAMEMain err " + Err.Description, 1)
        ' Resume Next makes every failure non-fatal, including a failed prototype copy, which is
        ' only logged.
        Resume Next

    End Sub
    ''' <summary>
    ''' Creates the loggers, resets global flags, resolves AppPath and the default project, directs
    ''' log4net to a file, and computes screen scale factors. It also switches comma-decimal locales
    ''' to en-US and, outside trial mode, names the version and runs the license check behind the
    ''' start dialog. Any error goes to the handler at the end.
    ''' </summary>
    Public Sub Main1()
        Dim ans1 As Boolean
        ROADS.FLAG_MainResize = True
        On Error GoTo err_opengl
        LoggerDefs.g_AppLogger = New CLogger()
        LoggerDefs.g_AppLogger.InitFromFile("")

        GlobalFunctions.Init()
        g_bStartingApplication = True
        TrialVersion = False
        TrialVersionSurvey = False
        DalmezaStyle = False
        Civil3DVersion = False
        Civil3DFirst = False
        XMLFileName = ""
        oldpath = ""
        GlobalIDSimProcess = 0
        SimUnitsFactor = 1.0
        g_DefaultStartupProject = "NONAME"
        ' The data folder comes from GetLocalPath, then from the "PathData" INI entry. If the INI
        ' lookup returns "Err", the program's own folder is used.
        Dim m_Path As String = GlobalFunctions.GetLocalPath()
        If (m_Path = "") Then
            m_Path = getdatafromINI("PathData")
        End If
        If m_Path = "Err" Then
            AppPath = My.Application.Info.DirectoryPath
        Else
            AppPath = m_Path
        End If
        project = AppPath + "\" + g_DefaultStartupProject
        trueproject = project

        If Not Directory.Exists(AppPath + "\Log") Then
            Directory.CreateDirectory(AppPath + "\Log")
        End If
        ' configure log4net - file
        Dim fileAppender As log4net.Appender.FileAppender = DirectCast(LogManager.GetRepository().GetAppenders()(0), log4net.Appender.FileAppender)
        fileAppender.File = AppPath + "\Log\ErrorLog.log"
        fileAppender.ActivateOptions()

        Logger.LogInfo("Start Loading AlreVan")
        If DalmezaStyle Then RoadVer = True : PipeVer = True
        ' swidth and sheight scale the screen against 9600 by 7200 twips. A 1920 by 1080 screen at
        ' 15 twips per pixel gives 28800 / 9600 = 3 and 16200 / 7200 = 2.25.
        swidth = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 9600#
        sheight = Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) / 7200#
        sTwipsX = Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelX()
        sTwipsY = Microsoft.VisualBasic.Compatibility.VB6.TwipsPerPixelY()
        Filtering_Show = False
        Dim vv As Short = pipes.GetSystemMetrics(GetSystemMetrics_SMCONSTANTS.SM_MOUSEPRESENT)
        TransArray()
        Dim wantedacadversion As String
        If Not TrialVersion Then
            If (DalmezaStyle) Then
                wantedacadversion = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\DalmezaMessage", "Message", Nothing)
            End If
            On Error GoTo err_opengl
        End If
        a14 = True
        CADFound = False
        AcadLoadFlag = True
        Dim cult As String
        cult = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        ' DecimalComma records that the user's locale used a decimal comma. The application
        ' culture is then forced to en-US, so numbers formatted or parsed through the culture
        ' after this point use a period.
        If cult = "," Then
            DecimalComma = True
            System.Windows.Forms.Application.CurrentCulture = New System.Globalization.CultureInfo("EN-US")
        Else
            DecimalComma = False
        End If
        If Not TrialVersion Then
            If (DalmezaStyle) Then
                wantedacadversion = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\AlreVan\DalmezaMessage", "Message", Nothing)
            Else  '!! LICENSE!
                LoggerDefs.g_AppLogger.Log("main a ", 1)
                If ZwcadVersion = False Then
                    ' Example: assembly version 7.2 gives "AlreVan 7.2".
                    AppVerName = "AlreVan " + My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString
                    AppVerEnum = eAutocadNetVer.AutoCAD2009
                Else
                    AppVerName = "ZWCAD Civil " + My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString
                    AppVerEnum = eAutocadNetVer.ZWCAD2019
                End If

                startdlg = New start()
                startdlg.Show()
                startdlg.Refresh()
                LicenseMainTrialActivation.Chekplug(ans1)
            End If
        End If
        Exit Sub
' Closes the start dialog if it exists, then shows the error translated with convertstring into
' the language from the general parameters. It also clears g_bStartingApplication; on the normal
' path that flag stays True when Main1 returns.
err_opengl:
        Logger.LogError("Error in Loading Main =  " + Err.Description)
        If startdlg IsNot Nothing Then startdlg.Close()
        Dim light As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(light)
        MsgBox _
            (convertstring("Error in loading " + AppVerName, light.lang) + vbLf + convertstring(Err.Description, light.lang), _
             MsgBoxStyle.Information, AppVerName)
        g_bStartingApplication = False
    End Sub
End Module

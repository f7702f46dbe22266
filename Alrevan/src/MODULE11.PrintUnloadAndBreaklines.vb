' Prints a report header and footer, saves or clears session state when a project is unloaded,
' writes an angle into a coordinate-list row and its point, upgrades the project's breakline files
' to version 3.4, reports unsaved changes, stores one color record and picks a drawing scale from
' a size. The routines share project-wide state: the project path, the numbering globals
' globalauto and globalcounter, the parameters read and written through GlobalParams.generalParam,
' and VB file numbers 1, 2 and 30. Each routine that opens a file number closes it first, so a
' handle left open by earlier code does not make FileOpen fail.
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Module MODULE11
    'starting page of sections print
    'zoom factor
    Public acadapp As Object
    ''' <summary>
    ''' Late-bound CAD document; ChangesIntoAcad reads its Saved flag when BricscadVersion is true.
    ''' </summary>
    Public icadDoc As Object
    ''' <summary>
    ''' Reads up to eight header lines from the project's .cap file, then prints a dated report
    ''' header whose labels and fonts follow parms.lang. The same startLinesHeight reference is
    ''' passed to every Print call. Any error, including a missing .cap file (error 53), ends the
    ''' routine at err_printstart, so nothing after the failing step is printed.
    ''' </summary>
    Sub printstart(Optional ByRef startLinesHeight As Short = 0)
        Dim printerObj As New Printer
        Dim I As Short
        Dim tinp As String
        Dim tstr(7) As String
        Dim parms As GeneralParameters.Parameters
        On Error GoTo err_printstart
        FileClose(1)
        FileOpen(1, project & ".cap", OpenMode.Input)
        Do Until I = 8
            tinp = LineInput(1) : tstr(I) = Trim$(tinp) : I = I + 1
            If I = 8 Then Exit Do
            If EOF(1) Then Exit Do
        Loop
        FileClose(1)
        ' Body text is 9 points plus parms.FontSize. A lang of 0 or 2 gives English labels and 1
        ' gives Hebrew labels. Any other value prints only the three blank lines at the end.
        GlobalParams.generalParam.readparameters(parms)
        Select Case parms.lang
            Case 0, 2
                printerObj.SetFont("Courier New", 9 + parms.FontSize, FontStyle.Regular)
                printerObj.Print(Format(Today, "dd/MM/yyyy"), startLinesHeight)
                printerObj.Print("  ", startLinesHeight)
                printerObj.SetFont("Courier New", 14, FontStyle.Bold)
                If Len(tstr(0)) > 0 Then
                    ' A title whose first character code is above 224 is printed in the Hebrew
                    ' Courier font at body size, not at 14-point bold.
                    If Asc(tstr(0)) > 224 Then
                        printerObj.SetFont("Courier New (hebrew)", 9 + parms.FontSize, FontStyle.Regular)
                    End If
                End If
                If Len(tstr(0)) > 0 Then printerObj.Print(tstr(0), startLinesHeight)
                printerObj.SetFont("Courier New", 9 + parms.FontSize, FontStyle.Regular)
                For I = 1 To 2
                    If Len(tstr(I)) > 0 Then printerObj.Print(tstr(I), startLinesHeight)
                Next I
                printerObj.PrintLine()
                printerObj.Print("  ", startLinesHeight)
                If Len(tstr(3)) > 0 Then printerObj.Print("Report producer: " & tstr(3), startLinesHeight)
                If Len(tstr(4)) > 0 Then printerObj.Print("Project name: " & tstr(4), startLinesHeight)
                For I = 5 To 7
                    If Len(tstr(I)) > 0 Then printerObj.Print(tstr(I), startLinesHeight)
                Next I
                ' The printed file name is trueproject, not the project path used to open the .cap
                ' file.
                printerObj.Print("File name: " & trueproject, startLinesHeight)
                printerObj.Print(" ", startLinesHeight)
                printerObj.Print(" ", startLinesHeight)
            Case 1
                printerObj.SetFont("Courier New (hebrew)", 9 + parms.FontSize, FontStyle.Regular)
                printerObj.Print(Format(Today, "dd/MM/yyyy"), startLinesHeight)
                printerObj.Print(" ", startLinesHeight)
                printerObj.SetFont("Courier New (hebrew)", 14, FontStyle.Bold)
                If Len(tstr(0)) > 0 Then printerObj.Print(tstr(0), startLinesHeight)
                printerObj.SetFont("Courier New (hebrew)", 9 + parms.FontSize, FontStyle.Regular)
                For I = 1 To 2
                    If Len(tstr(I)) > 0 Then printerObj.Print(tstr(I), startLinesHeight)
                Next I
                printerObj.PrintLine()
                printerObj.Print("  ", startLinesHeight)
                If Len(tstr(3)) > 0 Then printerObj.Print("מפיק הדו'ח: " & tstr(3), startLinesHeight)
                If Len(tstr(4)) > 0 Then printerObj.Print("שם הפרויקט: " & tstr(4), startLinesHeight)
                For I = 5 To 7
                    If Len(tstr(I)) > 0 Then printerObj.Print(tstr(I), startLinesHeight)
                Next I
                ' In the Hebrew layout the label comes after the file name, and the two extra
                ' blank lines of the English layout are not printed.
                tinp = trueproject & " :שם הקובץ"
                printerObj.Print(tinp, startLinesHeight)
        End Select
        ' Every language ends the header with three blank lines.
        For I = 1 To 3
            printerObj.Print(" ", startLinesHeight)
        Next I
        Exit Sub
err_printstart:
        If Err.Number <> 53 Then Exit Sub
    End Sub

    ''' <summary>
    ''' Prints an 8-point footer line on the shared Printer. The language comes from the global
    ''' language, not from parms.lang, so the footer can differ in language from the header.
    ''' </summary>
    Public Sub PrintedEnd()
        Dim str As String, I As Short
        Select Case language
            Case 0, 2
                Printer.SetFont("Courier New", 8, FontStyle.Regular)
                Dim str1 As String
                str1 = "Produced by " + AppVerName + " All rights reserved"
                Printer.Print(str1, I)
            Case 1
                Printer.SetFont("Courier New (hebrew)", 8, FontStyle.Regular)
                str = "כל הזכויות שמורות, הופק באמצעות 10 AlreVan"
                Printer.Print(str, I)
        End Select

    End Sub

    ''' <summary>
    ''' Accepts A only when it is non-empty, passes a_clear_number and has a value from 1 to 99999.
    ''' It then switches automatic numbering off and makes the next number A + 1. For example, "250"
    ''' sets fromc to "251" and globalcounter to 251. A rejected A still causes the unchanged
    ''' parameters to be written back.
    ''' </summary>
    Sub setnewauto(ByVal A As String)
        Dim tvau As Integer
        Dim parms As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(parms)
        tvau = Val(A)
        If A <> "" And TopographyBreaklines.a_clear_number(A) And tvau > 0 And tvau < 100000 Then
            globalauto = 0
            parms.Autoc = 0
            tvau = Val(A) + 1
            parms.fromc = Trim(Str(tvau))
            globalcounter = tvau
        End If
        GlobalParams.generalParam.writeparameters(parms)
    End Sub

    ''' <summary>
    ''' Closes open files, updates layers, unloads the surface form and closes each loaded form,
    ''' then releases the road database and clears session counters and undo files. An error before
    ''' On Error Resume Next jumps to errt1. There Erl finds no numbered label, so the routine only
    ''' clears the status line and skips the remaining steps.
    ''' </summary>
    Public Sub unload_all()
        Dim I As Object
        Dim parms As GeneralParameters.Parameters
        On Error GoTo errt1
        somefunc.printstatus("Saving changes...", -1)
        FileClose(10)
        FileClose(11)
        update.UpdateLayers()
        surfaceFrm.SurfaceFormUnload()
        If Not dosntload("colorfrm") Then Colors.Close()
        If Not dosntload("Findform") Then TopographyFind.Close()
        If Not dosntload("Captionform") Then Captionsform.Close()
        If Not dosntload("greport") Then greport.Close()
        If Not dosntload("Distomat1") Then Distomat1.Close()
        If Not dosntload("Config") Then Config.Close()
        If Not dosntload("RoadSectConfig") Then RoadSectConfig.Close()
        ' Unload1 is true only while RoadSection closes and is reset right after, so other closes
        ' of that form see it false.
        ROADS.Unload1 = True
        If Not dosntload("RoadSection") Then RoadSection.Close()
        ROADS.Unload1 = False
        If Not dosntload("RoadUtil") Then RoadUtil.Close()
        If Not dosntload("RStaDikurr") Then RoadCoorComputationsEdgesPoints.Close()
        If Not dosntload("Wallinit") Then Wallinit.Close()
        If Not dosntload("WallOffsetFrm") Then WallOffsetFrm.Close()
        If Not dosntload("WallVer") Then Dimensions_frm.Close()
        If Not dosntload("JunctionsList") Then JunctionsList.Close()
        On Error Resume Next

        ' The road database and workspace are released only when the project has a .rod file.
        If Dir(project & ".rod") <> "" Then
            ROADS.db.Close()
            ROADS.db = Nothing
            ROADS.DbOpen = False
            ROADS.ws.Close()
            ROADS.FLAG1 = False
            ROADS.ws = Nothing
        End If
        ' With automatic numbering off, the current counter is saved as fromc so numbering resumes
        ' from it next time.
        If Not globalauto Then
            GlobalParams.generalParam.readparameters(parms)
            parms.fromc = globalcounter
            GlobalParams.generalParam.writeparameters(parms)
        End If
        Tsections_print = 0
        'starting page of sections print
        zoomsf = 1 : zoomse = 1
        'zoom factor
        tundoc = 0
        dundoc = 0 : I = 0
100:    Kill(AppPath & "\tundo")
200:    Kill(AppPath & "\dundo")
300:    Kill(AppPath & "\disundo")
400:    somefunc.printstatus("", -1)
        ip_s = Nothing
        Logger.LogInfo("unload_all")

        Exit Sub
errt1:
        Select Case Erl()
            Case 100
                Resume 200
            Case 200
                Resume 300
            Case 300
                Resume 400
        End Select
        somefunc.printstatus("", -1)
    End Sub


    ''' <summary>
    ''' Scans the list rows in order and stops at the first row whose X and Y equal InsertPoint at
    ''' single precision. That row is rebuilt with the angle in whole degrees. For example, 0.7854
    ''' radians gives 45.0001, which is stored as 45 in the Short.
    ''' </summary>
    Public Sub FindUpdateCoorLine(ByRef Coorlist As Object, ByRef angle As Double, ByRef InsertPoint() As Double)
        Dim tstr As String
        Dim tn As ListViewItem
        Dim tsudab As Short
        Dim Flag As Boolean
        Dim index As Integer
        While index < Coorlist.Items.Count And Not Flag

            tn = Coorlist.Items(index)
            ' coor_find fills the globals findn, findx, findY, findh and gCOD from the row; the
            ' rebuilt row reuses them.
            coor_find(tn)
            'findn, findX, findY, findh
            If CSng(findx) = CSng(InsertPoint(0)) And CSng(findY) = CSng(InsertPoint(1)) Then

                Flag = True 'exit loop
                ' An empty code becomes three spaces, so the code column of the rebuilt row is
                ' never empty.
                If gCOD = "" Then gCOD = Space(3)
                tsudab = angle * 180 / 3.14159265359
                tstr = findn & " " & findx & " " & findY & " " & findh & "  " & gCOD & " " & tsudab & " "
                Coorlist.Items(index) = New ListViewItem(New String() {findn, findx, findY, findh, gCOD, tsudab})
                ' The angle also goes into the points list behind the row, which File › Save writes.
                Dim pts As List(Of MyTopo.TDpoints) = If(surfaceFrm.CurrentUsedSurface = GlobalEnums.SurfacesType.Design, Dpontslist, Tpontslist)
                ' The row index is used directly as the point index, so the list for the current
                ' surface must hold the points in the same order as the rows. The point is read,
                ' changed and stored back at that index.
                Dim pt As MyTopo.TDpoints = pts(index) : pt.angle = tsudab : pts(index) = pt
            End If
            index += 1
        End While

    End Sub

    ''' <summary>
    ''' Upgrades the .Tbl file and then the .Dbl file. Each file is rewritten through a temp file
    ''' and copied over the project file only after both files are closed.
    ''' </summary>
    Public Sub UPDATEbreaklinesVER()
        Dim img As Object
        Dim vers As String
        Dim Kodt As Short
        Dim kdirn As Short
        Dim tmpelev As Single
        Dim tpe As Short
        Dim tdist As Single
        Dim tkm As Single
        Dim telev As Single
        Dim td As Short
        Dim tflag As String
        Dim ElevationPoint As Double
        Dim disttosta As Double
        Dim tmpsta As Double
        Dim ttex3 As String
        Dim tbuf As String
        Dim Hpoint, vpoint As Short
        Dim j, swaps As Short
        Dim tex2 As String
        Dim FileNum As Short
        On Error GoTo clq
        For FileNum = 0 To 1
            Select Case FileNum
                Case 0
                    tex2 = ".Tbl"
                Case 1
                    tex2 = ".Dbl"
            End Select
            FileClose(1)
            FileOpen(1, project & tex2, OpenMode.Input)
            Input(1, vers)
            ' Only a 3.1, 3.2 or 3.3 file with lines after its version line is rewritten, to a
            ' temp file that is copied over the project file only after both files are closed. Any
            ' other file, one already at 3.4 among them, is left untouched.
            If (vers = "3.1" Or vers = "3.2" Or vers = "3.3") And Not EOF(1) Then
                FileClose(2)
                FileOpen(2, AppPath & "\breaktemp.tmp", OpenMode.Output)
                ' The new header is always 3.4, whichever older version was read.
                PrintLine(2, 3.4)
                Select Case vers
                    ' In a 3.3 file each breakline has six header fields and then a point count.
                    ' Each point's four fields are copied and a 0 is added, so a breakline with
                    ' two points gains two zero lines.
                    Case "3.3"
                        Input(1, Kodt)
                        PrintLine(2, Kodt)
                        For swaps = 1 To Kodt
                            Hpoint = 1
                            Do
                                Input(1, tbuf) : PrintLine(2, tbuf)
                                Hpoint = Hpoint + 1
                            Loop Until Hpoint = 7
                            Input(1, img) : PrintLine(2, img)
                            For vpoint = 1 To CShort(img)
                                td = 1
                                Do
                                    Input(1, tbuf) : PrintLine(2, tbuf)
                                    td = td + 1
                                Loop Until td = 5
                                PrintLine(2, 0)
                            Next vpoint
                        Next swaps
                    Case "3.2"
                        Input(1, Kodt)
                        PrintLine(2, Kodt)
                        For swaps = 1 To Kodt
                            'subt,danty
                            PrintLine(2, 0)
                            Hpoint = 1
                            Do
                                Input(1, tbuf) : PrintLine(2, tbuf)
                                Hpoint = Hpoint + 1
                            Loop Until Hpoint = 6
                            Input(1, img) : PrintLine(2, img)
                            For vpoint = 1 To CShort(img)
                                td = 1
                                Do
                                    Input(1, tbuf) : PrintLine(2, tbuf)
                                    td = td + 1
                                Loop Until td = 5
                                PrintLine(2, 0)
                            Next vpoint
                        Next swaps
                    Case "3.1"
                        'vers,Bitmap,kodt$,imgt$,dist
                        Input(1, Kodt)
                        Input(1, tkm) : Input(1, tmpelev) : Input(1, telev)
                        Input(1, tflag) : Input(1, disttosta)
                        ' When tflag or disttosta is neither 0 nor 1, the first record is rebuilt
                        ' field by field with zeros inserted. Otherwise the header is written with
                        ' whole numbers and the rest of the file is copied line by line.
                        If (Not Val(tflag) = 0 And Not Val(tflag) = 1) Or (Not disttosta = 0 And Not disttosta = 1) Then
                            'Kdirn,MoveToTheLeft,Moveuppoint,Movetohigh,
                            'PrintTextOnTheFront
                            PrintLine(2, Kodt)
                            PrintLine(2, 0)
                            PrintLine(2, 0)
                            PrintLine(2, 0)
                            PrintLine(2, Int(tkm)) : PrintLine(2, Int(tmpelev)) : PrintLine(2, Int(telev))
                            PrintLine(2, tflag) : PrintLine(2, disttosta)
                            Input(1, ElevationPoint) : Input(1, tdist)
                            PrintLine(2, ElevationPoint) : PrintLine(2, tdist)
                            ' The loop runs telev - 1 times, so a telev of 1 or less copies no
                            ' further point records here.
                            For j = 1 To telev - 1
                                Input(1, ttex3)
                                Input(1, tmpsta)
                                Input(1, ElevationPoint)
                                Input(1, tdist)
                                PrintLine(2, ttex3)
                                PrintLine(2, tmpsta)
                                PrintLine(2, ElevationPoint)
                                PrintLine(2, tdist)
                            Next j
                            ' Kodt - 1 further breaklines follow, each written with three zeros
                            ' before its direction and type values.
                            For swaps = 1 To Kodt - 1
                                Input(1, kdirn) : Input(1, tpe)
                                PrintLine(2, 0)
                                PrintLine(2, 0)
                                PrintLine(2, 0)
                                PrintLine(2, kdirn)
                                PrintLine(2, tpe)
                                'Xcoord,Ycoord,pnt$
                                Input(1, img)
                                PrintLine(2, img)
                                For j = 1 To CShort(img)
                                    Input(1, ttex3)
                                    Input(1, tmpsta)
                                    Input(1, ElevationPoint)
                                    Input(1, tdist)
                                    PrintLine(2, ttex3)
                                    PrintLine(2, tmpsta)
                                    PrintLine(2, ElevationPoint)
                                    PrintLine(2, tdist)
                                Next j
                            Next swaps
                        Else
                            PrintLine(2, Kodt)
                            PrintLine(2, Int(tkm))
                            PrintLine(2, Int(tmpelev))
                            PrintLine(2, Int(telev))
                            PrintLine(2, tflag)
                            PrintLine(2, Int(disttosta))
                            While Not EOF(1)
                                Input(1, tbuf)
                                PrintLine(2, tbuf)
                            End While
                        End If
                End Select
                ' Both files must be closed first, because file 1 is the copy target and file 2 is
                ' the copy source.
                FileClose(1, 2)
                FileCopy(AppPath & "\breaktemp.tmp", project & tex2)
            End If
            FileClose(1)
        Next FileNum
        Exit Sub
' A read error, such as a file ending early, closes both files and ends the routine. The project
' file keeps its old content and any file not yet reached is not upgraded.
clq:
        FileClose(1, 2)
    End Sub
    ''' <summary>
    ''' Returns true when gchange is set, when the CAD document is unsaved, or when any layer flag
    ''' cil(1) to cil(LayersNum) is set. VB's Or evaluates ChangesIntoAcad even when gchange is
    ''' already true.
    ''' </summary>
    Public Function werechanges() As Boolean
        werechanges = False
        Dim I As Short
        If gchange Or ChangesIntoAcad Then
            werechanges = True
        Else
            For I = 1 To LayersNum
                If cil(I) = True Then werechanges = True : Exit For
            Next
        End If
    End Function
    ''' <summary>
    ''' When reading the Saved flag fails, the handler closes every open VB file and the property
    ''' returns its default False.
    ''' </summary>
    Public ReadOnly Property ChangesIntoAcad() As Boolean
        Get
            On Error GoTo err_changesintoacad
            If BricscadVersion Then
                ChangesIntoAcad = Not icadDoc.Saved
            Else
                ChangesIntoAcad = Not acadapp.ActiveDocument.Saved
            End If
            Exit Property
err_changesintoacad:
            FileClose()
        End Get
    End Property
    ''' <summary>
    ''' Reads record 1 of COLOR.COL, using the size of a LineColores record as the record length. On
    ''' any error Color1 keeps the value it had before the call.
    ''' </summary>
    Public Function ReadCOLOReS(ByRef Color1 As LineColores)
        Dim Color As LineColores
        On Error GoTo errt1
        FileClose(30)
        FileOpen(30, AppPath & "\COLOR.COL", OpenMode.Random, , , Len(Color))
        FileGet(30, Color, 1)
        FileClose(30)
        Color1 = Color
        Exit Function
errt1:
        Exit Function
    End Function
    ''' <summary>
    ''' Writes Color1 as record 1 of COLOR.COL with the same record length that ReadCOLOReS uses.
    ''' Errors are ignored, so a failed write leaves the file unchanged or partly written with no
    ''' report.
    ''' </summary>
    Public Sub WriteColoreS(ByRef Color1 As LineColores)
        Dim Color As LineColores
        Dim tcol3 As Object
        On Error GoTo errt1
        Color = Color1
        FileClose(30)
        FileOpen(30, AppPath & "\COLOR.COL", OpenMode.Random, , , Len(Color1))
        FilePut(30, Color, 1)
        FileClose(30)
        Exit Sub
errt1:
        tcol3 = 0
    End Sub
    ''' <summary>
    ''' Takes the larger of the absolute width and height and truncates it with Int. The tests run
    ''' in order, so a boundary value gets the smaller scale: 25.9 gives 25 and scale 50, 26 gives
    ''' 100, 200 gives 250, and 201 gives 300.
    ''' </summary>
    Public Function scale_check(ByVal s_width As Double, ByVal s_height As Double) As Short
        Dim tver2 As Integer
        s_width = Math.Abs(s_width)
        s_height = Math.Abs(s_height)
        If s_width > s_height Then
            tver2 = Int(s_width)
        Else
            tver2 = Int(s_height)
        End If
        If tver2 >= 0 And tver2 <= 25 Then scale_check = 50 : Exit Function
        If tver2 >= 25 And tver2 <= 50 Then scale_check = 100 : Exit Function
        If tver2 >= 50 And tver2 <= 100 Then scale_check = 200 : Exit Function
        If tver2 >= 100 And tver2 <= 200 Then scale_check = 250 : Exit Function
        scale_check = 300
    End Function
End Module

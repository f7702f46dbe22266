' Reads project files into shared in-memory tables: known points and segments for the DXF
' traverse, and the centre-line intersection list. It also turns point text such as "10-15" or a
' single name into coordinate lists. ReadForDxfTraverse needs KnowPoint filled first, because both
' of its passes look points up there. The routines share global state: KnowPoint, project, the
' find* values that CoorFindFromList sets, ip_s/last_ip and the disundoc counter. Small helpers
' convert text to Single without throwing, cut strings at a space, read a setting from system.ini
' and append undo records to a random-access file.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module MODULE11
    ''' <summary>
    ''' Fills PolyPoints and Polylines with 1-based data; slot 0 of every array is left unused. Any
    ''' error closes file 1 and returns quietly. The data read up to that point stays in place, but
    ''' a count that was not yet assigned keeps its old value.
    ''' </summary>
    Sub ReadForDxfTraverse(ByRef PolyPoints As PolygonPoints, ByRef Polylines As PolygonLines)
        On Error GoTo err_
        Dim inputt As String
        Dim start As Short
        Dim i As Short
        Dim pos1, pos2 As Short
        Dim ACheck As Boolean
        Dim Xst, Yst As Double
        Dim Hst As Single
        Dim Xfn, Yfn As Double
        Dim Hfn As Single
        Dim nameExist As String
        Dim Ast As Double
        Dim Bst As Double
        Dim Azst As Single
        start = 1
        For i = 1 To KnowPoint.count
            ACheck = False
            ' Only known stations or observations with both coordinates present are taken; "  ---"
            ' marks a missing coordinate.
            If (KnowPoint.Types(i) = "ST" Or KnowPoint.Types(i) = "OBS") And _
            KnowPoint.Known(i) = "KNOWN" And KnowPoint.X(i) <> "  ---" _
            And KnowPoint.Y(i) <> "  ---" Then
                'LET US CHECK IF SORT TOPOGRAPHY POINT ARE ADDED
                If start > 1 Then
                    'it is nessecary to check
                    For pos1 = 1 To start - 1
                        ' Removes duplicate names, so a point listed twice in KnowPoint is added
                        ' only once.
                        If PolyPoints.Names(pos1) = KnowPoint.Names(i) Then
                            ACheck = True
                        End If
                    Next pos1
                End If
                If ACheck = False Then
                    ReDim Preserve PolyPoints.h(0 To start)
                    ReDim Preserve PolyPoints.Y(0 To start)
                    ReDim Preserve PolyPoints.X(0 To start)
                    ReDim Preserve PolyPoints.Names(0 To start)
                    ReDim Preserve PolyPoints.Types(0 To start)
                    ReDim Preserve PolyPoints.A(0 To start)
                    ReDim Preserve PolyPoints.B(0 To start)
                    ReDim Preserve PolyPoints.az(0 To start)
                    ' Types gets the Known value, which is always "KNOWN" here, not the ST/OBS
                    ' type.
                    PolyPoints.Types(start) = KnowPoint.Known(i)
                    PolyPoints.Names(start) = KnowPoint.Names(i)
                    ' The axes are swapped here: PolyPoints.X takes KnowPoint.Y. The segment
                    ' matching below compares with the same swap.
                    PolyPoints.X(start) = CDbl(KnowPoint.Y(i))
                    PolyPoints.Y(start) = CDbl(KnowPoint.X(i))
                    PolyPoints.h(start) = CSng(KnowPoint.h(i))
                    start = start + 1
                End If
            End If
        Next i
        PolyPoints.count = start - 1


        ' Each DxfPnt line is tab-separated. Field 1 is the point name, and fields 6, 7 and 8 give
        ' A, B and az. The tab chain below jumps from the first tab to the fifth. The line needs
        ' at least eight tabs, or Mid gets a negative length and the error handler ends the whole
        ' routine.
        FileOpen(1, project & ".DxfPnt", OpenMode.Input)
        i = 1
        Do While Not EOF(1)
            inputt = LineInput(1)

            pos1 = InStr(1, inputt, vbTab)
            nameExist = Trim(Mid(inputt, 1, pos1 - 1))

            pos2 = InStr(pos1 + 1, inputt, vbTab)
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Ast = CSng(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Bst = CSng(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Azst = CSng(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            ACheck = False
            ' Only the first PolyPoints entry with the same name is updated. Names not found in
            ' PolyPoints are skipped.
            For pos1 = 1 To UBound(PolyPoints.Names)
                If nameExist = PolyPoints.Names(pos1) Then
                    ' A and B are capped at 0.1, so a value of 0.25 is stored as 0.1.
                    If Ast > 0.1 Then Ast = 0.1
                    If Bst > 0.1 Then Bst = 0.1
                    PolyPoints.A(pos1) = CSng(Ast)
                    PolyPoints.B(pos1) = CSng(Bst)
                    PolyPoints.az(pos1) = Azst
                    Exit For
                End If
            Next pos1
        Loop
        FileClose(1)
        ' Each DxfLines line holds six tab-separated numbers: start X, Y, H, then finish X, Y, H.
        ' Each value, including the last, must be followed by a tab.
        FileOpen(1, project & ".DxfLines", OpenMode.Input)
        i = 1
        Do While Not EOF(1)
            inputt = LineInput(1)

            pos2 = InStr(1, inputt, vbTab)
            Xst = CDbl(Trim(Mid(inputt, 1, pos2)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Yst = CDbl(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Hst = CDbl(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Xfn = CDbl(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Yfn = CDbl(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2
            pos2 = InStr(pos1 + 1, inputt, vbTab)
            Hfn = CDbl(Trim(Mid(inputt, pos1 + 1, pos2 - pos1)))
            pos1 = pos2

            ACheck = False
            ' Marks the segment for dropping if its finish point equals an unknown OBS point,
            ' compared with the swapped axes. With a finish X of -99999, any valid unknown OBS
            ' entry also sets the mark.
            For start = 1 To KnowPoint.count
                If KnowPoint.Names(start) <> "" And KnowPoint.X(start) <> "  ---" _
                And KnowPoint.Y(start) <> "  ---" Then
                    If (CDbl(KnowPoint.Y(start)) = Xfn And CDbl(KnowPoint.X(start)) = _
                    Yfn And CDbl(KnowPoint.h(start)) = Hfn) Or Xfn = -99999 Then
                        If KnowPoint.Types(start) = "OBS" And _
                        KnowPoint.Known(start) = "UNKNOWN" Then
                            ACheck = True
                            Exit For
                        End If
                    End If
                End If
            Next start
            ' Option Strict Off turns "-99999.000" into a number here. Segments with -99999 as the
            ' start or finish X are therefore never stored.
            If Not ACheck And Xst <> "-99999.000" And Xfn <> "-99999.000" Then
                ReDim Preserve Polylines.xst(0 To i)
                ReDim Preserve Polylines.yst(0 To i)
                ReDim Preserve Polylines.Hst(0 To i)

                ReDim Preserve Polylines.Xfn(0 To i)
                ReDim Preserve Polylines.Yfn(0 To i)
                ReDim Preserve Polylines.Hfn(0 To i)

                Polylines.yst(i) = Yst
                Polylines.xst(i) = Xst
                Polylines.Hst(i) = Hst
                Polylines.Yfn(i) = Yfn
                Polylines.Xfn(i) = Xfn
                Polylines.Hfn(i) = Hfn
                i = i + 1
            End If
        Loop
        ' i started at 1 and grows once per stored segment, so the count is i - 1.
        Polylines.count = i - 1
        FileClose(1)
        Exit Sub
err_:
        FileClose(1)
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Cuts each element at its first space: "A12 B" becomes "A12", and " X" or " " becomes "".
    ''' Elements without a space are left unchanged. b keeps the position where the loop stopped.
    ''' </summary>
    Sub CutUntillSpace(ByRef ARR() As String)
        Dim i, b As Object
        Dim myexit As Boolean
        For i = 0 To UBound(ARR)
            myexit = False
            For b = 1 To Len(ARR(i))
                If Mid(ARR(i), b, 1) = " " Then
                    myexit = True
                    Exit For
                End If
            Next b
            If myexit = True Then
                If Len(ARR(i)) = 1 Then
                    ARR(i) = ""
                Else
                    ARR(i) = Left(ARR(i), b - 1)
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Untyped overload: any conversion failure gives 0 instead of an exception.
    ''' </summary>
    Function MyCsng(ByVal num) As Single
        Try
            MyCsng = CSng(num)
        Catch ex As Exception
            MyCsng = 0.0
        End Try
    End Function
    ''' <summary>
    ''' A String argument resolves to this overload, which also maps "" to 0.
    ''' </summary>
    Function MyCsng(ByVal num As String) As Single
        Try
            If num <> "" Then
                MyCsng = CSng(num)
            Else
                MyCsng = 0.0
            End If
        Catch ex As Exception
            MyCsng = 0.0
        End Try
    End Function
    ''' <summary>
    ''' The name is stored in upper case and only when no item matches it without regard to case.
    ''' The loop takes its count from ew.fileslist but reads the text through
    ''' ew.Controls("fileslist"). Errors are ignored.
    ''' </summary>
    Sub addtofileslist(ByVal fn As String)
        On Error GoTo err_
        Dim filter As Object
        Dim i As Short
        fn = UCase(fn)
        With ew.fileslist
            For i = 0 To .Items.Count - 1
                If fn = UCase(VB6.GetItemString(CType(ew.Controls("fileslist"), ListBox), i)) Then
                    Exit Sub
                End If
            Next i
            .Items.Add(fn)
        End With
err_:
        filter = 0

    End Sub
    ''' <summary>
    ''' Reads a key from the "AlreVan" section of system.ini in the Windows folder. The API returns
    ''' the number of characters copied, so the Substring trims the padded buffer. A missing key
    ''' gives "". An exception returns False, so callers can receive either a String or a Boolean.
    ''' </summary>
    Function getdatafromINI(ByVal dataValue As String)
        Try

            Dim WindowsDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            ' The buffer length comes from KEY_WOW64_64KEY, but only 255 is passed to the API as
            ' the size.
            Dim temp As String = Space(KEY_WOW64_64KEY)
            Dim result As Integer
            result = LoggerDefs.GetPrivateProfileString("AlreVan", dataValue, "", temp, 255, WindowsDirectory & "\system.ini")
            getdatafromINI = temp.Substring(0, result)
        Catch ex As Exception
            getdatafromINI = False
        End Try
    End Function
    ''' <summary>
    ''' The .dcl file begins with a count, then holds name, x, y, h and radius for each point in
    ''' turn. Points go into ip_s from index 1. Any error sets last_ip to 0.
    ''' </summary>
    Public Sub loadcenterline()
        On Error GoTo err_
        Dim star As Short
        'check ip file / Center Line
        d_ip_lastx = -5000.55
        d_ip_lasty = -5000.55
        ' Closes channel 2 first so that FileOpen does not fail if the channel is still open.
        FileClose(2)
        FileOpen(2, project & ".dcl", OpenMode.Input)
        Input(2, last_ip)
        If last_ip <> 0 Then
            ReDim ip_s(last_ip)
            For star = 1 To last_ip
                Input(2, ip_s(star).CoorName)
                Input(2, ip_s(star).Coorx)
                Input(2, ip_s(star).Coory)
                Input(2, ip_s(star).coor_h)
                Input(2, ip_s(star).Radius)
            Next star
            d_ip_lastx = ip_s(last_ip).Coorx
            d_ip_lasty = ip_s(last_ip).Coory
        End If
        FileClose(2)
        Exit Sub
err_:
        FileClose(2)
        last_ip = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Appends one 84-byte record to AppPath\disundo at record number disundoc. Records are
    ''' numbered from 1. The counter is raised before the write, so a failed write still advances
    ''' it. Errors are ignored.
    ''' </summary>
    Public Sub adddisundo(ByVal Action As Short, ByVal linen As Short, ByVal strng As String)
        On Error GoTo err_
        Dim sav_disundo As disundofield
        sav_disundo.Action = Action
        sav_disundo.linen = linen
        sav_disundo.strng = strng
        disundoc = disundoc + 1
        FileClose(11)
        FileOpen(11, AppPath & "\disundo", OpenMode.Random, , , 84)
        FilePut(11, sav_disundo, disundoc)
        FileClose(11)
        Exit Sub
err_:
    End Sub

    ''' <summary>
    ''' Appends the matching points to tempcoor after its current num; num is not reset. Each
    ''' CoorFindFromList call sets findn, findx, findY and findh for one list entry.
    ''' </summary>
    Public Sub analyzeFROMTO(ByRef strng As String, ByRef tempcoor As Ebordertype, ByVal tdpointlist As List(Of MyTopo.TDpoints), Optional ByRef X As Double = 0.0, Optional ByRef Y As Double = 0.0)
        On Error GoTo err_
        Dim temp As Integer
        Dim name1, name2 As Short
        Dim large As Boolean
        Dim unimp As Integer
        Dim ei As Short
        Dim tempname As Epoint
        ' A dash counts only when it is not the first or last character. "10-15" is a range, while
        ' "-5" and "12-" are treated as single names.
        For unimp = 1 To Len(strng)
            If Mid(strng, unimp, 1) = "-" Then
                If unimp > 1 And unimp < Len(strng) Then
                    large = True
                    Exit For
                End If
            End If
        Next unimp
        If large Then
            ' With "10-15", unimp is 3, which gives name1 = 10 and name2 = 15. Non-numeric ends
            ' cause an error that the handler does not retry, so nothing is added.
            name1 = Mid(strng, 1, unimp - 1)
            name2 = Mid(strng, unimp + 1, Len(strng) - unimp)
            For unimp = 0 To tdpointlist.Count - 1
                CoorFindFromList(tdpointlist(unimp))
                ' Val reads the leading number of the name. "A5" becomes 0, so it matches only
                ' ranges that include 0.
                temp = CType(Val(findn), Integer)
                If temp >= name1 And temp <= name2 Then
                    ' -5000.555 marks a point with no coordinates.
                    If findx <> -5000.555 And findY <> -5000.555 Then
                        If TopographyBreaklines.a_clear_number(findn) Then
                            tempcoor.num = tempcoor.num + 1
                            tempcoor.points(tempcoor.num).X = findx
                            tempcoor.points(tempcoor.num).Y = findY
                            tempcoor.points(tempcoor.num).h = findh
                            tempcoor.points(tempcoor.num).Name = findn
                        End If
                    End If
                End If
            Next unimp
            ' An exchange sort that puts the collected points in ascending numeric name order. It
            ' sorts everything from index 1, including points that were already in tempcoor.
            For unimp = 1 To tempcoor.num
                For ei = unimp + 1 To tempcoor.num
                    If (Val(tempcoor.points(unimp).Name) > Val(tempcoor.points(ei).Name)) Then
                        tempname = tempcoor.points(unimp)
                        tempcoor.points(unimp) = tempcoor.points(ei)
                        tempcoor.points(ei) = tempname
                    End If
                Next ei
            Next unimp
        Else
            For unimp = 0 To tdpointlist.Count - 1
                CoorFindFromList(tdpointlist(unimp))
                ' Names match after trimming, without regard to case. When X and Y are both zero,
                ' the first name match is taken. Otherwise the coordinates must also match, which
                ' tells points with the same name apart.
                If (UCase(Trim(findn)) = UCase(Trim(strng)) And X = 0.0 And Y = 0.0) Or _
                (UCase(Trim(findn)) = UCase(Trim(strng)) And X = findx And Y = findY) Then
                    'populate specific point
                    tempcoor.num = tempcoor.num + 1
                    tempcoor.points(tempcoor.num).X = findx
                    tempcoor.points(tempcoor.num).Y = findY
                    tempcoor.points(tempcoor.num).h = findh
                    tempcoor.points(tempcoor.num).Name = findn
                    Exit For
                End If
            Next unimp
        End If
        Exit Sub
err_:
        ' Errors 9 and 91 mean points is too small or not yet allocated. The array grows to 30
        ' slots past num, and Resume retries the statement that failed.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tempcoor.points(0 To tempcoor.num + 30)
                Resume
        End Select
    End Sub



End Module

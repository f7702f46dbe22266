' Builds the roads earthwork summary and sets up two grids' column widths. MakeTotalRoadsReport
' reads a fixed 17-line template, the Hebrew one when lang is 1, and appends to the project's
' .rdall file a cut/fill section plus optional stripping and ditch sections, writing the totals
' into fixed columns. RoadNames returns the part of a label before its first separator, and
' LongdesT splits each grid's width into five fixed shares.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module ROADS
    
    Public Sub LongdesT()
        Dim pixelintw As Short
        Dim widthinTW As Short
        ' Pixels divided by DPI gives inches, and times 1440 gives twips: 960 px at 96 DPI is
        ' 14400 twips. The five shares add up to 1.0, so in that case column 0 gets 1440.
        widthinTW = (Longtdu.Design.Width / Longtdu.Design.DeviceDpi) * 1440
        pixelintw = PixelsToTwipsX((Longtdu.Design.Width))
        Longtdu.Design.ColWidth(0) = widthinTW * 0.1
        Longtdu.Design.ColWidth(1) = widthinTW * 0.22
        Longtdu.Design.ColWidth(2) = widthinTW * 0.22
        Longtdu.Design.ColWidth(3) = widthinTW * 0.26
        Longtdu.Design.ColWidth(4) = widthinTW * 0.2

        ' Design1 gets the same split, measured from its own width and DPI.
        widthinTW = (Longtdu.Design1.Width / Longtdu.Design1.DeviceDpi) * 1440
        pixelintw = PixelsToTwipsX((Longtdu.Design1.Width))
        Longtdu.Design1.ColWidth(0) = widthinTW * 0.1
        Longtdu.Design1.ColWidth(1) = widthinTW * 0.22
        Longtdu.Design1.ColWidth(2) = widthinTW * 0.22
        Longtdu.Design1.ColWidth(3) = widthinTW * 0.26
        Longtdu.Design1.ColWidth(4) = widthinTW * 0.2
    End Sub
    Public Function RoadNames(ByRef STR5 As String) As String
        On Error GoTo L0
        ' Empty input exits without assigning, so the result is Nothing, which compares equal to
        ' an empty string.
        If STR5 = "" Then
            Exit Function
        End If
        If Len(STR5) = 0 Then
            RoadNames = ""
            Exit Function
        End If
        If InStr(1, STR5, "\") = 0 And InStr(1, STR5, "/") = 0 Then
            RoadNames = STR5
            Exit Function
        End If
        ' A backslash takes priority over a slash wherever each one sits, so "A/B\C" gives "A/B",
        ' while "North/East" reaches the slash branch and gives "North".
        If InStr(1, STR5, "\") Then
            RoadNames = Left(STR5, InStr(1, STR5, "\") - 1)
        End If
        ' For "\B" the backslash branch yields empty. With no slash, Left then gets a length of -1
        ' and raises an error, and Resume Next leaves the result empty.
        If RoadNames = "" Then
            RoadNames = Left(STR5, InStr(1, STR5, "/") - 1)
        End If
        Exit Function
L0:
        Resume Next
        Dim errValue As Object = 0
    End Function
    Public Function MakeTotalRoadsReport(ByRef cut As Single, ByRef Fill As Single, ByRef stripC As Single, ByRef stripF As Single, ByRef ditches As Single, ByRef lang As Short) As Boolean
        On Error GoTo L0
        Dim FN As Short, FN2 As Short
        Dim Str1 As String, str2 As String, str3 As String, str4 As String, str5 As String, str6 As String
        Dim str7 As String, str8 As String, str9 As String, str10 As String, str11 As String, str12 As String
        Dim str13 As String, str14 As String, str15 As String, str16 As String, str17 As String
        ' Both calls return the same number because nothing is opened between them, so the
        ' template must be closed before the output file is opened on that number.
        FN = FreeFile
        FN2 = FreeFile
        Str1 = ""
        If lang = 1 Then
            FileClose(FN)
            FileOpen(FN, AppPath & "\roadsTotalHeb.prt", OpenMode.Input)
        Else
            FileClose(FN)
            FileOpen(FN, AppPath & "\roadsTotal.prt", OpenMode.Input)
        End If
        ' Template lines are taken by position. The template needs at least 17 lines, or LineInput
        ' fails and the function returns False.
        str2 = LineInput(FN)
        str3 = LineInput(FN)
        str4 = LineInput(FN)
        str5 = LineInput(FN)
        str6 = LineInput(FN)
        str7 = LineInput(FN)
        str8 = LineInput(FN)
        str9 = LineInput(FN)
        str10 = LineInput(FN)
        str11 = LineInput(FN)
        str12 = LineInput(FN)
        str7 = LineInput(FN)
        str13 = LineInput(FN)
        str14 = LineInput(FN)
        str15 = LineInput(FN)
        str16 = LineInput(FN)
        str17 = LineInput(FN)
        FileClose(FN)
        FileClose(FN2)
        FileOpen(FN2, project & ".rdall", OpenMode.Append)
        PrintLine(FN2, Str1)
        If lang = 1 Then
            PrintLine(FN2, "סה''כ עבודות עפר")

        Else
            PrintLine(FN2, "Total volumes")
        End If
        PrintLine(FN2, str2)

        PrintLine(FN2, str3)

        PrintLine(FN2, str4)
        ' Mid overwrites 10 characters in place at columns 2 and 26 without changing the line's
        ' length, so this template line must be at least 26 characters long.
        Mid(str5, 2, 10) = makestring(Fill, False)
        Mid(str5, 26, 10) = makestring(cut, False)
        PrintLine(FN2, str5)
        PrintLine(FN2, str6)

        ' The stripping section is written only when either stripping total is nonzero.
        If stripC <> 0 Or stripF <> 0 Then
            PrintLine(FN2, Str1)
            If lang = 1 Then
                PrintLine(FN2, "סה''כ שטח חישוף")

            Else
                PrintLine(FN2, "Total Stripping area")
            End If
            PrintLine(FN2, str8)

            PrintLine(FN2, str9)
            PrintLine(FN2, str10)
            Mid(str11, 2, 10) = makestring(stripF, False)
            Mid(str11, 26, 10) = makestring(stripC, False)
            PrintLine(FN2, str11)
            PrintLine(FN2, str12)
        End If
        ' The ditch section has a single total, written at column 2 only.
        If ditches <> 0 Then
            PrintLine(FN2, Str1)
            If lang = 1 Then
                PrintLine(FN2, "סה''כ עבודות עפר בתעלות")

            Else
                PrintLine(FN2, "Total Ditches volumes")
            End If

            PrintLine(FN2, str13)

            PrintLine(FN2, str14)
            PrintLine(FN2, str15)
            Mid(str16, 2, 10) = makestring(ditches, False)
            PrintLine(FN2, str16)
            PrintLine(FN2, str17)


        End If

        FileClose(FN2)

        MakeTotalRoadsReport = True
        Exit Function
L0:
        ' On any failure both files are closed and False is returned. Sections already appended
        ' remain in the output file.
        Err()

        FileClose(FN)
        FileClose(FN2)
        MakeTotalRoadsReport = False
    End Function

End Module

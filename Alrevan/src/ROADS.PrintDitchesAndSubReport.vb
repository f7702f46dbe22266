' Writes two fixed-column text reports, one of ditch quantities per road section and one of
' sub-layer volumes per material, and also rebuilds sub-layer design data from station lists. Each
' report reads seven template lines from a .prt file through file number 8. It keeps one template
' line as a blank row and fills copies of it by overwriting fixed columns. Output goes to the file
' number held in Name, and the ditch report also copies every line except the leading blank into
' RoadRbt.DitchList. In the three subs, a runtime error jumps to a handler that exits, leaving any
' lines already written.
Option Strict Off
Option Explicit On

Imports System.IO.Compression
Imports Microsoft.VisualBasic.CompilerServices.StringType

Partial Module ROADS
    ''' <summary>
    ''' Zero maps to four spaces so an empty value leaves a blank field; any other value is
    ''' formatted with two decimals, e.g. 3.456 gives 3.46.
    ''' </summary>
    Public Function makestring2(ByRef num As Object) As String
        If num = 0 Then
            makestring2 = Space(4)
        Else
            makestring2 = Extensions.Format(num, "0.00")
        End If
    End Function
    ''' <summary>
    ''' Name is passed as the file number to PrintLine, so it must hold the number of an open output
    ''' file. sectind lists section indices in print order, and Totalleft and TotalRight receive the
    ''' running totals only when more than one section is printed.
    ''' </summary>
    Sub PrintDitchesReport(ByRef Name As String, ByRef st As Single(), ByRef Names As String(), ByRef Lditch As Single(), ByRef rditch As Single(), ByRef LArea As Single(), ByRef rarea As Single(), ByRef lastLar As Single, ByRef lastRar As Single, ByRef lang As Short, ByRef Totalleft As Single, ByRef TotalRight As Single, ByRef sectind As Short())
        On Error GoTo merror
        Dim dela As String
        Dim nullstr As String
        Dim leftstr As String
        Dim rightstr As String
        Dim Namestr As String
        Dim Dimenstr As String
        Dim subtitle1 As String
        Dim subtitle2 As String
        Dim LeftTotal As String
        Dim RightTotal As String

        Dim i, numst As Short
        Dim prevInd As Short
        Dim lefta() As Single
        Dim righta() As Single
        Dim numsect As Short
        ' lefta and righta hold running ditch totals indexed by section, so every sectind value
        ' must fit within UBound(st), and so must sectind plus one because st is read there.
        ReDim lefta(UBound(st))
        ReDim righta(UBound(st))
        nullstr = " "
        RoadRbt.DitchList.Items.Clear()
        RoadRbt.DitchList.Refresh()
        ' lang 1 selects the Hebrew template; every other value uses the default one.
        If lang <> 1 Then
            FileClose(8)
            FileOpen(8, AppPath + "\roadsDitch.prt", OpenMode.Input)
        Else
            FileClose(8)
            FileOpen(8, AppPath + "\roadsDitchHeb.prt", OpenMode.Input)
        End If
        ' The seven template lines must appear in this order; a shorter file raises an error that
        ' ends the report in the handler.
        Namestr = LineInput(8)
        subtitle1 = LineInput(8)
        Dimenstr = LineInput(8)
        leftstr = LineInput(8)
        subtitle2 = LineInput(8)
        rightstr = LineInput(8)
        LeftTotal = LineInput(8)
        FileClose(8)
        ' The sixth template line is the blank data row; RightTotal keeps an untouched copy so
        ' each new row starts from clean columns.
        dela = rightstr
        RightTotal = rightstr

        lefta(1) = Lditch(1)
        righta(1) = rditch(1)
        PrintLine(Name, nullstr)
        PrintLine(Name, Namestr)
        RoadRbt.DitchList.Items.Add(Namestr)
        PrintLine(Name, subtitle1)
        RoadRbt.DitchList.Items.Add(subtitle1)
        PrintLine(Name, Dimenstr)
        RoadRbt.DitchList.Items.Add(Dimenstr)
        PrintLine(Name, leftstr)
        RoadRbt.DitchList.Items.Add(leftstr)
        PrintLine(Name, subtitle2)
        RoadRbt.DitchList.Items.Add(subtitle2)

        ' Sections with an empty name are skipped, so numsect counts only printed sections and
        ' prevInd always points at the last printed one.
        For i = 0 To UBound(st) - 2
            If Names(sectind(i)) <> "" Then
                numsect = numsect + 1
                rightstr = RightTotal
                ' MidStmtStr overwrites up to 9 characters in place without changing the line
                ' length, which keeps the columns aligned; the Hebrew layout moves the right area
                ' from column 68 to 72.
                MidStmtStr(rightstr, 2, 9, Names(sectind(i)))
                MidStmtStr(rightstr, 13, 9, makestring(st(sectind(i)), False))
                MidStmtStr(rightstr, 35, 9, makestring(LArea(sectind(i)), False))
                If lang = 1 Then
                    MidStmtStr(rightstr, 72, 9, makestring(rarea(sectind(i)), False))
                Else
                    MidStmtStr(rightstr, 68, 9, makestring(rarea(sectind(i)), False))
                End If
                PrintLine(Name, rightstr)
                RoadRbt.DitchList.Items.Add(rightstr)

                dela = RightTotal
                ' The detail row starts with the section length, the distance to the next station,
                ' e.g. stations 100 and 125.5 give 25.5.
                MidStmtStr(dela, 24, 9, makestring(st(sectind(i) + 1) - st(sectind(i)), False))
                ' Running totals go on from the section printed before, prevInd.
                If numsect > 1 Then
                    ' E.g. a left ditch of 2 for the first printed section and 3.5 for the next
                    ' give totals of 2 then 5.5, even when skipped sections lie between them.
                    lefta(sectind(i)) = lefta(prevInd) + Lditch(sectind(i))
                    righta(sectind(i)) = righta(prevInd) + rditch(sectind(i))
                Else
                    lefta(sectind(i)) = Lditch(sectind(i))
                    righta(sectind(i)) = rditch(sectind(i))
                End If
                prevInd = sectind(i)
                If lang = 1 Then
                    MidStmtStr(dela, 47, 9, makestring(Lditch(sectind(i)), False))
                    MidStmtStr(dela, 83, 9, makestring(rditch(sectind(i)), False))
                    MidStmtStr(dela, 94, 9, makestring(righta(sectind(i)), False))
                Else
                    MidStmtStr(dela, 46, 9, makestring(Lditch(sectind(i)), False))
                    MidStmtStr(dela, 80, 9, makestring(rditch(sectind(i)), False))
                    MidStmtStr(dela, 92, 9, makestring(righta(sectind(i)), False))
                End If
                MidStmtStr(dela, 59, 9, makestring(lefta(sectind(i)), False))
                PrintLine(Name, dela)
                RoadRbt.DitchList.Items.Add(dela)
            End If
        Next i

        ' Closing rows print only when at least two sections were printed. The end-station row is
        ' built over the last station row, takes its name and station at index numsect rather than
        ' through sectind, and takes its areas from lastLar and lastRar.
        If numsect > 1 Then
            MidStmtStr(rightstr, 2, 9, Names(numsect))
            MidStmtStr(rightstr, 13, 9, makestring(st(numsect), False))
            MidStmtStr(rightstr, 35, 9, makestring(lastLar, False))
            If lang = 1 Then
                MidStmtStr(rightstr, 72, 9, makestring(lastRar, False))
            Else
                MidStmtStr(rightstr, 68, 9, makestring(lastRar, False))
            End If
            PrintLine(Name, rightstr)
            RoadRbt.DitchList.Items.Add(rightstr)
            PrintLine(Name, LeftTotal)
            RoadRbt.DitchList.Items.Add(LeftTotal)
            dela = RightTotal

            ' The totals handed back to the caller are the running sums at the last printed
            ' section.
            Totalleft = lefta(prevInd)
            TotalRight = righta(prevInd)
            MidStmtStr(dela, 59, 9, makestring(lefta(prevInd), False))
            If lang = 1 Then
                MidStmtStr(dela, 94, 9, makestring(righta(prevInd), False))
            Else
                MidStmtStr(dela, 92, 9, makestring(righta(prevInd), False))
            End If
            PrintLine(Name, dela)
            RoadRbt.DitchList.Items.Add(dela)
            PrintLine(Name, LeftTotal)
            RoadRbt.DitchList.Items.Add(LeftTotal)
        End If
        Exit Sub
' Err() is called and the sub exits, so a failure leaves any lines already written to the file and
' list box in place.
merror:
        Err()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes one block per material j from 1 to numL, each listing that material's roadvol entries
    ''' from 1 to numst; both arrays are read from index 1.
    ''' </summary>
    Sub PrintSubReport( _
    ByRef Name As String, ByRef rvol() As RoadSubVol, ByRef numL As Short, ByRef lang As Short)
        On Error GoTo merror
        Dim i, j As Object
        Dim nullstr As String
        Dim leftstr As String
        Dim rightstr As String
        Dim dela As String
        Dim Namestr As String
        Dim Dimenstr As String
        Dim subtitle1 As String
        Dim subtitle2 As String
        Dim LeftTotal As String
        Dim RightTotal As String
        nullstr = " "

        ' Only lang 0 and 1 open a template; for other values the reads depend on file 8 already
        ' being open and otherwise fail into the handler.
        If lang = 0 Then
            FileClose(8)
            FileOpen(8, AppPath + "\roadsSub1.prt", OpenMode.Input)
        ElseIf lang = 1 Then
            FileClose(8)
            FileOpen(8, AppPath + "\roadsSub2.prt", OpenMode.Input)
        End If
        Namestr = LineInput(8)
        subtitle1 = LineInput(8)
        Dimenstr = LineInput(8)
        leftstr = LineInput(8)
        subtitle2 = LineInput(8)
        rightstr = LineInput(8)
        LeftTotal = LineInput(8)
        FileClose(8)
        ' dela starts as the blank row and is not reset between rows of one material; each row
        ' rewrites the same columns, and it is reset after every material.
        dela = rightstr
        RightTotal = rightstr
        If numL > 0 Then
            For j = 1 To numL
                PrintLine(Name, nullstr)
                PrintLine(Name, rvol(j).nameMaterial)
                PrintLine(Name, Namestr)
                PrintLine(Name, subtitle1)
                PrintLine(Name, Dimenstr)
                PrintLine(Name, leftstr)
                PrintLine(Name, subtitle2)
                If rvol(j).numst > 0 Then
                    ' Each row except the last fills the cumulative columns from the next entry's
                    ' accumulated and acsquare values, so the running total for entry i is read
                    ' from entry i+1.
                    For i = 1 To rvol(j).numst - 1
                        rightstr = RightTotal
                        MidStmtStr(rightstr, 2, 9, rvol(j).roadvol(i).Name1)
                        MidStmtStr(rightstr, 13, 9, makestring(rvol(j).roadvol(i).St1, False))
                        PrintLine(Name, rightstr)
                        MidStmtStr(dela, 24, 9, makestring(rvol(j).roadvol(i).st2 - rvol(j).roadvol(i).St1, False))
                        MidStmtStr(dela, 36, 9, makestring(rvol(j).roadvol(i).vol, False))
                        MidStmtStr(dela, 48, 9, makestring(rvol(j).roadvol(i + 1).accumulated, False))
                        MidStmtStr(dela, 58, 9, makestring(rvol(j).roadvol(i).square, False))
                        MidStmtStr(dela, 68, 9, makestring(rvol(j).roadvol(i + 1).acsquare, False))
                        PrintLine(Name, dela)
                    Next i
                    ' After the loop, i equals numst, which is the last entry, or 1 when numst is
                    ' 1. It has no successor, so its cumulative values are its own accumulated
                    ' plus vol and acsquare plus square.
                    rightstr = RightTotal
                    MidStmtStr(rightstr, 2, 9, rvol(j).roadvol(i).Name1)
                    MidStmtStr(rightstr, 13, 9, makestring(rvol(j).roadvol(i).St1, False))
                    PrintLine(Name, rightstr)
                    MidStmtStr(dela, 24, 9, makestring(rvol(j).roadvol(i).st2 - rvol(j).roadvol(i).St1, False))
                    MidStmtStr(dela, 36, 9, makestring(rvol(j).roadvol(i).vol, False))
                    MidStmtStr(dela, 48, 9, makestring(rvol(j).roadvol(i).accumulated + rvol(j).roadvol(i).vol, False))
                    MidStmtStr(dela, 58, 9, makestring(rvol(j).roadvol(i).square, False))
                    MidStmtStr(dela, 68, 9, makestring(rvol(j).roadvol(i).acsquare + rvol(j).roadvol(i).square, False))
                    PrintLine(Name, dela)
                    ' The last entry's end name and station overwrite the row just printed, giving
                    ' the closing station row.
                    MidStmtStr(rightstr, 2, 9, rvol(j).roadvol(i).Name2)
                    MidStmtStr(rightstr, 13, 9, makestring(rvol(j).roadvol(i).st2, False))
                    PrintLine(Name, rightstr)
                    PrintLine(Name, LeftTotal)
                    rightstr = RightTotal
                    ' The totals row rounds each term to three places before adding, e.g. 12.3456
                    ' and 1.2344 become 12.346 + 1.234 = 13.58.
                    MidStmtStr(rightstr, 48, 9, makestring(System.Math.Round(rvol(j).roadvol(i).accumulated, 3) _
                    + System.Math.Round(rvol(j).roadvol(i).vol, 3), False))
                    MidStmtStr(rightstr, 68, 9, makestring(System.Math.Round(rvol(j).roadvol(i).acsquare, 3) _
                    + System.Math.Round(rvol(j).roadvol(i).square, 3), False))
                    PrintLine(Name, rightstr)
                    PrintLine(Name, LeftTotal)
                    PrintLine(Name, nullstr)
                End If
                ' Both working rows return to the blank template so the next material starts from
                ' clean columns.
                rightstr = RightTotal
                dela = RightTotal
            Next j
        End If
        Exit Sub
merror:
        Err()
        Exit Sub
    End Sub
    ''' <summary>
    ''' The sub-section list is filled from the stations and names first and then passed to the
    ''' sub-layer design step; an error in either step ends the sub without being raised to the
    ''' caller.
    ''' </summary>
    Sub UpdateDesignGLSubStructure(ByRef Road As String, ByRef numst As Short, ByRef st() As Single, ByRef Names() As String)
        On Error GoTo merror
        Dim subL() As StrSubStations
        FillSubsects(subL, numst, Road, st, Names)
        MakeDesignByStructureSubLayers(Road, subL, numst)
        Exit Sub
merror:
        Err()
        Exit Sub
    End Sub
End Module

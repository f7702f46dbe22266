' Draws earthworks and road-list tables into a layer DXF file. ewgrid_dxftable loads a prepared
' text report into the module array tabl, draws a frame, and writes each row as text or as a
' separator line, bottom row first. It then appends the DXF closing lines and marks the layer as
' on. When the language parameter is 1, rows are rewritten with fixed Hebrew headers and passed
' through ReverseRow or ReverseRowOutOfRange, which reorder pipe-delimited cells from right to
' left. tabl and tablc are filled, used and cleared within one call.
Imports Autodesk.AutoCAD.Interop.Common
Imports System.IO.File
Imports AlrevanComFunctions
Imports System.Math
Imports AxXtremeSuiteControls
Imports XtremeSuiteControls
Imports Microsoft.VisualBasic.Compatibility
Imports AxXtremeMapPoint
Imports System.Security.Permissions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports AlreVanrouting
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices.RuntimeEnvironment
Imports AcadUtility.GeneralParameters
Imports AcadUtility.eworks
Imports AcadUtility.AcadFunctions

Partial Module eworks
    ''' <summary>
    ''' den picks the layer, the report file and the scale source. tabRows only sets the starting
    ''' array size, because reading grows tabl whenever the report is longer.
    ''' </summary>
    Public Sub ewgrid_dxftable(ByRef den As Short, ByVal tabRows As Integer)
        '----------------------------------------------------------------------
        ' this procedure creates the Earthworks tables
        '----------------------------------------------------------------------
        Dim Area As String
        Dim Name As String
        Dim genParams As Parameters
        ' genParams supplies ScaTA, which sets the road-list scale, and lang, which selects Hebrew
        ' processing below.
        GlobalParams.generalParam.readparameters(genParams)
        ' Errors 9 and 91 grow tabl and retry the failing statement. Any other error closes file 2
        ' and jumps to the cleanup, so the layer file still gets its closing lines.
        On Error GoTo onlydxf_Error
        Dim y As Double
        Dim tab2 As String, EndStr As String
        Dim r As Object
        Dim denObj As Object
        Dim sc As Object
        Dim tests As String
        ' Str puts a leading space before a positive number, and Trim removes it, so den 12 gives
        ' the layer name "LAYER12".
        tests = Trim(Str(den))
        l = "LAYER" & tests
        denObj = den
        Dxftable(denObj)
        FileClose(1)
        ' Dxftable is called first, and the layer file is then reopened in append mode, so the
        ' rows drawn below follow whatever it wrote.
        FileOpen(1, project & ".l" & tests, OpenMode.Append)

        ' tablc is incremented before each store, so rows start at index 1 and index 0 stays
        ' unused.
        Erase tabl
        tablc = 0
        ReDim tabl(tabRows)
        Select Case den
            Case LayersName("TrianglesEWtable")
                ' A scale index below 1 means the layer has no set scale, so scale_check derives
                ' one from the drawing extents' width and height. Otherwise the scale comes from
                ' scale_c for that index.
                If layersScaleIndex(LayersName("TrianglesEW")) < 1 Then
                    sc = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    sc = scale_c(layersScaleIndex(LayersName("TrianglesEW")))
                End If
                FileClose(2)
                FileOpen(2, project & ".erp", OpenMode.Input)
                Do While Not EOF(2)
                    tablc = tablc + 1
                    If tablc > UBound(tabl) Then ReDim Preserve tabl(tablc + 30)
                    tabl(tablc) = LineInput(2)
                Loop

                FileClose(2)
            Case LayersName("Coordlistroad")
                If genParams.ScaTA < 1 Then
                    sc = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    sc = scale_c(CShort(genParams.ScaTA))
                End If
                FileClose(2)
                FileOpen(2, project & ".rd1", OpenMode.Input)
                Do While Not EOF(2)
                    tablc = tablc + 1
                    If tablc > UBound(tabl) Then ReDim Preserve tabl(tablc + 30)
                    tabl(tablc) = LineInput(2)
                Loop

                FileClose(2)
                tabl(2) = " " & tabl(2)
            Case LayersName("Geolistroad")
                If genParams.ScaTA < 1 Then
                    sc = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    sc = scale_c(CShort(genParams.ScaTA))
                End If
                FileClose(2)
                FileOpen(2, project & ".rd2", OpenMode.Input)
                ' The geographic list gets a blank first row without a bounds check. If tabRows is
                ' 0, this store raises error 9, and the handler grows the array and retries.
                tablc = tablc + 1
                tabl(tablc) = ""
                Do While Not EOF(2)
                    tablc = tablc + 1
                    If tablc > UBound(tabl) Then ReDim Preserve tabl(tablc + 30)
                    tabl(tablc) = LineInput(2)
                    tabl(tablc) = "  " & tabl(tablc)
                Loop
                FileClose(2)
            Case Else
                If layersScaleIndex(LayersName("GeneralEW")) < 1 Then
                    sc = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    sc = scale_c(layersScaleIndex(LayersName("GeneralEW")))
                End If
                FileClose(2)
                FileOpen(2, project & ".erp", OpenMode.Input)
                Do While Not EOF(2)
                    tablc = tablc + 1
                    If tablc > UBound(tabl) Then ReDim Preserve tabl(tablc + 30)
                    tabl(tablc) = LineInput(2)
                Loop

                FileClose(2)
        End Select
        ' d1 is the vertical pitch between rows. For example, sc 500 gives d 2 and d1 3 drawing
        ' units.
        d = sc * 0.004
        d1 = d * 1.5
        ' The first and last report lines are cleared so they draw as empty rows.
        tabl(1) = ""
        If tablc <> 0 Then tabl(tablc) = ""
        ' For general earthworks reports, columns 1 and 73 of each inner row are blanked. This
        ' removes the side bars of the 73-character text table, so only the drawn frame encloses
        ' it, and it makes dash rows equal tab2 below.
        If den <> LayersName("TrianglesEWtable") And den <> LayersName("Coordlistroad") And den <> LayersName("Geolistroad") Then
            For r = 2 To tablc - 1
                Mid(tabl(r), 1, 1) = " "
                Mid(tabl(r), 73, 1) = " "
            Next r
        End If
        ' The four lines form a rectangle from (tabX, tabY) that is tabw wide and tabh high.
        makeline(tabX, tabY, tabX + tabw, tabY, "LAYER" & tests)
        makeline(tabX + tabw, tabY, tabX + tabw, tabY + tabh, "LAYER" & tests)
        makeline(tabX + tabw, tabY + tabh, tabX, tabY + tabh, "LAYER" & tests)
        makeline(tabX, tabY + tabh, tabX, tabY, "LAYER" & tests)
        Select Case den
            Case LayersName("TrianglesEWtable"), LayersName("Coordlistroad"), LayersName("Geolistroad")
                tab2 = "+-------------------------------------+"
                EndStr = "+-------------------------+--------------------------------+"
                ' Rows are placed at y = tabY + (tablc+1-r)*d1. With tablc 10, the last row sits
                ' at tabY+d1 and row 1 at tabY+10*d1, which keeps the file's top-to-bottom order.
                For r = tablc To 1 Step -1
                    If r = 2 And den = LayersName("TrianglesEWtable") Then
                        Mid(tabl(r), 1, 1) = " "
                        Mid(tabl(r), 39, 1) = " "
                    End If
                    y = tabY + ((tablc + 1 - r) * d1)
                    ' A row equal to EndStr is not drawn as text. Instead it becomes a full-width
                    ' line half a pitch above its baseline.
                    If tabl(r) = EndStr Then
                        makeline(tabX, y + d1 / 2, tabX + tabw, y + d1 / 2, "LAYER" & tests)
                    Else
                        If genParams.lang = 1 Then
                            ' Header rows are recognised by their prefix or by a keyword and
                            ' replaced with fixed Hebrew text.
                            If Left(tabl(r), 3) = "| #" Then tabl(r) = "  |                   |                     ח פ י ר ה                 | מ י ל ו י                 | ש ט ח |       # |"
                            If InStr(1, tabl(r), "נקודות") <> 0 Then tabl(r) = "  |      משולשים |שטח          |נפח          |שטח          |נפח          |אופקי        |פנים         |       נקודות |"
                            If Left(tabl(r), 11) = "|         +" Then
                                tabl(r) = "  +-------------------+---------------------------+---------------------------+---------------------------+         |"

                            Else
                                ' Rows containing the out-of-range marker go to
                                ' ReverseRowOutOfRange, which also sets Area and Name by
                                ' reference. Both variables keep their earlier values until
                                ' another such row reassigns them.
                                If InStr(1, tabl(r), "מחוץ לתחום הטופוגרפיה") <> 0 Then
                                    tabl(r) = ReverseRowOutOfRange(tabl(r), Area, Name)
                                Else
                                    tabl(r) = ReverseRow(tabl(r))
                                End If
                            End If
                            ' In Hebrew mode, rows 3 and 4 are never drawn as text. Out-of-range
                            ' rows are drawn in three pieces: the area cell at the left, then the
                            ' marker and the padded name 34.9 pitches to the right.
                            If r <> 3 And r <> 4 And InStr(1, tabl(r), "מחוץ לתחום הטופוגרפיה") <> 0 Then
                                makegridtext(tabX, y, "  |" & Area & "|", "LAYER" & tests)
                                makegridtext(tabX + 34.9 * d1, y, "מחוץ לתחום הטופוגרפיה", "LAYER" & tests)
                                makegridtext(tabX + 34.9 * d1, y, Space(23) & "                                                        " & Name & "|", "LAYER" & tests, , "ALREVANTABLESSTYLE")
                            ElseIf r <> 3 And r <> 4 Then
                                makegridtext(tabX, y, tabl(r), "LAYER" & tests)
                            End If
                        Else
                            makegridtext(tabX, y, tabl(r), "LAYER" & tests, , "ALREVANTABLESSTYLE")
                        End If
                        ' And binds tighter than Or, so a line is always drawn under row 3, and
                        ' also under any later row that is blank after trimming.
                        If Trim(tabl(r)) = "" And r > 3 Or r = 3 Then
                            makeline(tabX, y + d1 / 2, tabX + tabw, y + d1 / 2, "LAYER" & tests)
                        End If
                    End If
                Next r
            Case Else
                ' tab2 is 73 characters: 71 dashes with a space at each end. This matches a dash
                ' border row once its columns 1 and 73 have been blanked.
                tab2 = " " & New String("-"c, 71) & " "
                For r = tablc To 1 Step -1
                    y = tabY + ((tablc + 1 - r) * d1)
                    If tabl(r) = tab2 Then
                        makeline(tabX, y + d1 / 2, tabX + tabw, y + d1 / 2, "LAYER" & tests)
                    Else
                        If genParams.lang = 1 Then
                            ' These headers are chosen by position counted from the end (tablc-2,
                            ' -7, -6). A trimmed length under 55 selects the narrow header, and a
                            ' longer row selects the wider variant with more cells.
                            If r = tablc - 2 And Not Left(tabl(r), 40) = Space(40) Then tabl(r) = "            עומק חישוף ב               |    "
                            If r = tablc - 7 Then
                                If Len(Trim(tabl(r))) < 55 Then
                                    tabl(r) = "  |   נפח   |   נפח    |   שטח    |    שטח    |   |"
                                Else
                                    tabl(r) = "  |     נפח   |    נפח   |    שטח   |    שטח   |       נפח חישוף    |   |"
                                End If

                            End If
                            If r = tablc - 6 Then
                                If Len(Trim(tabl(r))) < 55 Then
                                    tabl(r) = "  | ~חפירה  |  מילוי   | חפירה~   |   מילוי   |   |"
                                Else
                                    tabl(r) = "  |חפירה   |  מילוי   |  חפירה~  |   מילוי~ | שטח חפירה|שטח מיחלוי  |   |"
                                End If

                            End If
                            If InStr(1, tabl(r), "נפח מילוי") <> 0 And Len(Trim(tabl(r))) < 40 Then tabl(r) = "  | נפח חפירה | נפח מילוי |         |"
                            tabl(r) = ReverseRow(tabl(r))
                        End If
                        ' Hebrew rows use the default text style, and all other rows use
                        ' ALREVANTABLESSTYLE.
                        If genParams.lang = 1 Then
                            makegridtext(tabX, y, tabl(r), "LAYER" & tests)
                        Else
                            makegridtext(tabX, y, tabl(r), "LAYER" & tests, , "ALREVANTABLESSTYLE")
                        End If

                    End If
                Next r
        End Select
' This point is reached after normal drawing or from the error handler. Resume Next lets the
' closing steps run even if one of them fails.
onlydxf_End:
        On Error Resume Next
        ' The group code 0 pairs close the open DXF section and then end the file.
        PrintLine(1, "0")
        PrintLine(1, "ENDSEC")
        PrintLine(1, "0")
        PrintLine(1, "EOF")
        FileClose(1)
        ' Clearing tabl and tablc leaves no rows behind for the next table.
        Erase tabl
        tablc = 0
        isLayerOn(den) = 1
        cil(den) = True
        ACADrefresh()
        Exit Sub
onlydxf_Error:
        Select Case Err.Number
            ' Error 9 is subscript out of range, and 91 covers the array left unallocated by
            ' Erase. The array grows to 30 slots past tablc, and Resume reruns the statement that
            ' failed.
            Case 9, 91
                ReDim Preserve tabl(tablc + 30)
                Resume
            Case Else
                FileClose(2)
                Resume onlydxf_End
        End Select
    End Sub

    ''' <summary>
    ''' Reverses the cell order of a pipe row or a plus border row. For example, "|a|b|c|" becomes "
    ''' |c|b|a|".
    ''' </summary>
    Public Function ReverseRow(str_Renamed As String) As String
        Dim ar As Short
        Dim str_rev As String
        Dim t1 As Short, t2 As Short
        ' Rows containing this letter fall through to the last branch and are returned unchanged.
        t1 = InStrRev(str_Renamed, "ח")
        If str_Renamed <> "" And (Left(str_Renamed, 3) = "  |" Or Left(str_Renamed, 2) = " |" Or Left(str_Renamed, 1) = "|") And t1 = 0 Then
            str_rev = "  "
            ar = 2
            t1 = InStrRev(str_Renamed, "|")
            t2 = t1
            ' The loop walks separators from the right. Each search starts at t2-2, which skips
            ' the character just left of the current separator. The loop stops at a separator in
            ' position 1 or 2, or when none is found. Any leading spaces are dropped and replaced
            ' by the two-space prefix.
            Do While t1 > 2
                t1 = InStrRev(str_Renamed, "|", t2 - 2)
                If t1 <> 0 Then
                    str_rev = str_rev & Mid(str_Renamed, t1, (t2 - t1))
                    t2 = t1
                End If
                ar = ar + 1
            Loop
            str_rev = str_rev & "|"
        ElseIf str_Renamed <> "" And (Left(str_Renamed, 3) = "  +" Or Left(str_Renamed, 2) = " +" Or Left(str_Renamed, 1) = "+") Then
            str_rev = "  "
            ar = 2
            t1 = InStrRev(str_Renamed, "+")
            t2 = t1
            Do While t1 > 2
                t1 = InStrRev(str_Renamed, "+", t2 - 2)
                If t1 <> 0 Then
                    str_rev = str_rev & Mid(str_Renamed, t1, (t2 - t1))
                    t2 = t1
                End If
                ar = ar + 1
            Loop
            str_rev = str_rev & "+"
        Else
            str_rev = str_Renamed
        End If
        Return str_rev
    End Function
    ''' <summary>
    ''' Splits the last three cells. For example, "|N|M|A|" sets ar to "A" and Name to "|N", and
    ''' returns "|M".
    ''' </summary>
    Public Function ReverseRowOutOfRange(str_Renamed As String, ByRef ar As String, ByRef Name As String) As String
        On Error GoTo err
        Dim str_rev As String
        Dim cnt As Short
        Dim t1 As Short, t2 As Short


        str_rev = "  "
        cnt = 2
        t1 = InStrRev(str_Renamed, "|")
        t2 = t1
        t1 = InStrRev(str_Renamed, "|", t2 - 2)
        If t1 <> 0 Then
            ar = Mid(str_Renamed, t1, (t2 - t1))
        End If
        ' Drops the leading pipe from the area and keeps at most 19 characters. Name, by contrast,
        ' keeps its pipe.
        ar = Mid(ar, 2, 19)
        t2 = t1
        t1 = InStrRev(str_Renamed, "|", t2 - 2)
        ' The middle cell becomes the return value and replaces the initial two spaces.
        str_rev = Mid(str_Renamed, t1, (t2 - t1))
        t2 = t1
        t1 = InStrRev(str_Renamed, "|", t2 - 2)
        If t1 <> 0 Then
            Name = Mid(str_Renamed, t1, (t2 - t1))

        End If

        Return str_rev
' Any runtime error jumps here, and the function returns Nothing. In that case ar and Name may be
' only partly updated.
err:
    End Function
End Module

' Builds earthwork output: one routine draws a text report as a table of lines and text into a
' per-layer drawing file, and two routines total cut and fill volumes and areas over a rectangle
' of grid cells. The table routine loads a report file into the shared tabl/tablc buffer and picks
' a scale. It then writes geometry to the layer file on file number 1, ends that file and
' registers the layer. cutfillplanes reads a height pair per cell from the random-access .g file,
' while cutfill reads the in-memory e_w grid. Both scale summed heights by di*dj/100 and multiply
' cell counts by di*dj for areas.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.ControlChars
Imports VB = Microsoft.VisualBasic
Partial Module eworks


    ''' <summary>
    ''' Draws the table for layer den. FLAG1 "COORD" or "GEO" selects the road lists even when den
    ''' is another layer. sca is overwritten whenever a scale can be derived or looked up.
    ''' </summary>
    Public Sub ewgrid_dxftableNew(ByVal den As Short, ByVal FLAG1 As String, ByVal sca As Single)
        Dim m As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(m)
        On Error GoTo lx
        Dim i As Short
        Dim j As Short
        Dim k As Double
        Dim h As String
        Dim t As String
        Dim st As String
        st = Trim(Str(den))
        l = "LAYER" & st
        j = den
        Dxftable(CStr(j))
        FileClose(1)
        ' Append mode keeps what is already in this layer's .l file. The section and file end
        ' markers are written only after the table.
        FileOpen(1, project & ".l" & st, OpenMode.Append, OpenAccess.Default, OpenShare.Default) 'DIMOSIEYSI GRAMMON
        ' tabl is used from index 1 and grows one slot per line read. Index 0 is never filled.
        tabl = Nothing
        tablc = 0
        If den = LayersName.Item("TrianglesEWtable") Then
            ' Without a scale index (below 1), the scale comes from the drawing extents' width and
            ' height; otherwise the configured index is mapped through scale_c.
            If layersScaleIndex(LayersName("TrianglesEW")) < 1 Then
                sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
            Else
                sca = scale_c(layersScaleIndex(LayersName("TrianglesEW")))
            End If
            FileClose(2)
            FileOpen(2, project & ".erp", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Do While Not EOF(2)
                tablc = tablc + 1
                ReDim Preserve tabl(tablc)
                tabl(tablc) = LineInput(2)
            Loop
            FileClose(2)
        ElseIf den = LayersName("Coordlistroad") Or UCase(FLAG1) = "COORD" Then
            ' When ScaCCopm is below 1, the sca passed in is kept as is.
            If m.ScaCCopm < 1 Then

            Else
                sca = scale_c(m.ScaCCopm)
            End If
            FileClose(2)
            FileOpen(2, project & ".rd1", OpenMode.Input, OpenAccess.Default, OpenShare.Default)

            Do While Not EOF(2)
                tablc = tablc + 1
                ReDim Preserve tabl(tablc)
                tabl(tablc) = LineInput(2)
            Loop
            FileClose(2)
            ' Reading tabl(2) raises error 9 if the file had fewer than two lines; the handler
            ' then grows tabl and retries.
            tabl(2) = tabl(2) & ""
        ElseIf den = LayersName.Item("Geolistroad") Or UCase(FLAG1) = "GEO" Then
            If m.ScaCCopm < 1 Then

            Else
                sca = scale_c(m.ScaCCopm)
            End If
            FileClose(2)
            FileOpen(2, project & ".rd2", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            ' An empty first row shifts the file's lines to start at index 2, since row 1 is
            ' blanked for every table below.
            tablc = tablc + 1
            ReDim Preserve tabl(tablc)
            tabl(tablc) = ""
            Do While Not EOF(2)
                tablc = tablc + 1
                ReDim Preserve tabl(tablc)
                tabl(tablc) = (LineInput(2))
                tabl(tablc) = "  " & tabl(tablc)
            Loop
            FileClose(2)
        Else
            If layersScaleIndex(LayersName.Item("GeneralEW")) < 1 Then
                sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
            Else
                sca = scale_c(layersScaleIndex(LayersName.Item("GeneralEW")))
            End If
            FileClose(2)
            FileOpen(2, project & ".erp", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Do While Not EOF(2)
                tablc = tablc + 1
                ReDim Preserve tabl(tablc)
                tabl(tablc) = LineInput(2)
            Loop
            FileClose(2)
        End If
        ' Example: sca = 500 gives text height 2 and row pitch 3.
        d = sca * 0.004 'megethos keimenou
        d1 = d * 1.5 'parallhlo grammon
        tabl(1) = ""
        ' Only the general table gets characters 1 and 73 of its inner rows replaced with spaces.
        If den <> LayersName.Item("TrianglesEWtable") And den <> LayersName.Item("Coordlistroad") And den <> LayersName.Item("Geolistroad") And UCase(FLAG1) <> "COORD" And UCase(FLAG1) <> "GEO" Then
            For i = 2 To tablc - 1
                Mid(tabl(i), 1, 1) = " "
                Mid(tabl(i), 73, 1) = " "
            Next i
        End If
        ' Outer frame from the module-level origin tabX, tabY with size tabw by tabh.
        makeline(tabX, tabY, tabX + tabw, tabY, "LAYER" & st, 0)  'orizontia grammh apo panw!
        makeline(tabX + tabw, tabY, tabX + tabw, tabY + tabh, "LAYER" & st, 0)
        makeline(tabX + tabw, tabY + tabh, tabX, tabY + tabh, "LAYER" & st, 0)  'orizontia grammh apo panw!
        makeline(tabX, tabY + tabh, tabX, tabY, "LAYER" & st, 0)  'kathetos grammh stin arxh 
        Select Case den
            ' Any den above 106 also takes this layout, whatever FLAG1 is.
            Case LayersName.Item("TrianglesEWtable"), LayersName.Item("Coordlistroad"), LayersName.Item("Geolistroad"), Is > 106
                h = "+-------------------------------------+"
                t = "+-------------------------+--------------------------------+"
                For i = tablc To 1 Step -1
                    ' In the triangle table, row 2 has columns 1 and 39 blanked instead.
                    If i = 2 And den = LayersName.Item("TrianglesEWtable") Then
                        Mid(tabl(i), 1, 1) = " "
                        Mid(tabl(i), 39, 1) = " "
                    End If
                    ' Rows are stacked upward from the last one. With tablc = 10 and d1 = 3, row
                    ' 10 sits at tabY+3 and row 1 at tabY+30.
                    k = tabY + (tablc + 1 - i) * d1

                    ' A row equal to t becomes a rule half a pitch above its text position rather
                    ' than text.
                    If tabl(i) = t Then
                        makeline(tabX, k + d1 / 2, tabX + tabw, k + d1 / 2, "LAYER" & st, 0) 'orizontia grammh apo panw!
                    Else
                        If i <> 3 Then makegridtext(tabX, k, tabl(i), "LAYER" & st, 1, "", 0)
                        ' And binds tighter than Or. Row 3 is drawn only as a rule, and blank rows
                        ' after it get a rule as well as their empty text.
                        If Trim(tabl(i)) = "" And i > 3 Or i = 3 Then makeline(tabX, k + d1 / 2, tabX + tabw, k + d1 / 2, "LAYER" & st, 0) 'orizontia grammh apo panw!
                    End If
                Next
            Case Else
                h = " " & New String("-", 71) & " "
                For i = tablc To 1 Step -1
                    k = tabY + (tablc + 1 - i) * d1
                    ' In the general layout, a row of one space, 71 dashes and one space becomes a
                    ' rule.
                    If tabl(i) = h Then
                        makeline(tabX, k + d1 / 2, tabX + tabw, k + d1 / 2, "LAYER" & st, 0) 'orizontia grammh apo panw!
                    Else
                        makegridtext(tabX, k, tabl(i), "LAYER" & st, 1, "", 0)
                    End If
                Next
        End Select

        ' Closes the section and the file with the group-code 0 markers.
        PrintLine(1, "0")
        PrintLine(1, "ENDSEC")
        PrintLine(1, "0")
        PrintLine(1, "EOF")
        FileClose(1)
        tabl = Nothing
        tablc = 0
        ' Marks the layer visible and loaded, adds its file to the list and raises LayersNum if
        ' den is higher.
        isLayerOn(den) = 1
        cil(den) = True
        addtofileslist("l" & den)
        cil(den) = True
        If LayersNum < den Then
            LayersNum = den
        End If
        ACADrefresh("") 'refresh layer
        Exit Sub
' On error 9, tabl grows by 30 and the failing line is retried. On error 5, a short row is left
' as it is and the next line runs. Any other error closes the layer file and leaves the sub.
lx:
        Select Case Err.Number
            Case 9
                ReDim Preserve tabl(tablc + 30)
                Resume
            Case 5
                Resume Next
            Case Else
                FileClose(1)
        End Select

    End Sub

    ''' <summary>
    ''' Sums cut and fill over cells (i1..i2, j1..j2) whose yes flag is 1, using the height pair
    ''' stored for each cell in the .g file.
    ''' </summary>
    Public Function cutfillplanes(ByRef yes(,) As Short, ByRef i1 As Short, ByRef j1 As Short, ByRef i2 As Short, ByRef j2 As Short, ByRef cut As Double, ByRef fill As Double, ByRef area_cut As Double, ByRef area_fill As Double, ByRef dh_test As Double, Optional ByVal debugOutput As Short = 0) As Boolean
        Dim cutCount, cutSum, fillSum, fillCount As Double, b As two_longs, table As Object
        Dim ii, jj As Short, recn As Integer, dh As Single, s() As Double, debugn As Short
        Dim k, m As Integer, dhTotal As Single
        ReDim s(2)
        On Error GoTo ex_gp

        cut = 0 : fill = 0 : area_cut = 0 : area_fill = 0

        debugn = FreeFile()
        ' Each record is 8 bytes and is read into a two_longs pair.
        FileOpen(debugn, project & ".g", OpenMode.Random, OpenAccess.Default, OpenShare.Default, 8)


        ' j1 is ByRef, so the caller's value is raised to 0 too.
        If j1 < 0 Then j1 = 0
        For jj = j1 To j2
            ' The record for cell (ii, jj) is (Nx+1)*jj + ii + 1. For example, Nx = 9, jj = 2 and
            ' ii = 3 give record 24.
            recn = (Nx + 1) * jj + i1
            For ii = i1 To i2
                recn = recn + 1
                If yes(ii, jj) = 1 Then
                    FileGet(debugn, b, recn)
                    k = b.first_number
                    m = b.second_number
                    dh = m - k
                    ' Cells whose first number is -25100, or whose two numbers are equal, are left
                    ' out of both sums and counts.
                    If dh <> 0 And k <> -25100 Then
                        ' dh_test shifts every difference and is multiplied by 100 to match the
                        ' stored units. For example, dh = -20 and dh_test = 0.5 give +30, counted
                        ' as fill.
                        dhTotal = CSng(dh + dh_test * 100)
                        If dhTotal > 0 Then
                            fillSum = fillSum + dhTotal
                            fillCount = fillCount + 1
                        ElseIf dhTotal < 0 Then
                            cutSum = cutSum - dhTotal
                            cutCount = cutCount + 1
                        Else
                            'balance
                        End If
                    Else
                        table = 1
                        If k = -25100 Then table = 3
                    End If
                End If
            Next ii
        Next jj
        FileClose(debugn)

        ' Example: fillSum = 50 with di = dj = 2 gives fill 2 and, for one cell, area_fill 4.
        fill = fillSum * di * dj / 100
        cut = cutSum * di * dj / 100
        area_cut = cutCount * di * dj
        area_fill = fillCount * di * dj
        cutfillplanes = True
        Exit Function
' On any error, the file is closed and False is returned. The outputs keep the zeros set at the
' start.
ex_gp:
        If debugn <> 0 Then FileClose(debugn)
        cutfillplanes = False
    End Function

    ''' <summary>
    ''' Same totals as cutfillplanes, but taken from e_w, where a positive value is fill, a negative
    ''' value is cut and zero is ignored.
    ''' </summary>
    Public Function cutfill(ByRef yes(,) As Short, ByRef i1 As Short, ByRef j1 As Short, ByRef i2 As Short, ByRef j2 As Short, ByRef cut As Double, ByRef fill As Double, ByRef area_cut As Double, ByRef area_fill As Double, ByRef dh_test As Double, Optional ByVal debugOutput As Short = 0) As Boolean
        Dim table As Object
        Dim ii, jj As Short, dh, s() As Double, debugn As Short, calctype As Short
        Dim height, ex, ey, counterL As Double, counter As Integer
        ReDim s(2)
        On Error GoTo ex_gp

        cut = 0 : fill = 0 : area_cut = 0 : area_fill = 0

        ' If e_w is not allocated, this raises an error that the handler resumes past.
        table = UBound(e_w, 1)

        calctype = 1
        If j1 < 0 Then j1 = 0

        ' Holds "ii,jj,value" for each positive cell in up to 25001 slots. Past that, error 9 is
        ' resumed at the next line, so counter still advances without storing.
        Dim earth_arr(25000) As String
        For jj = 0 To ny
            For ii = 0 To Nx
                If e_w(ii, jj) > 0 Then
                    earth_arr(counter) = ii.ToString & "," & jj.ToString & "," & e_w(ii, jj).ToString
                    counter += 1
                End If
            Next
        Next


        For jj = j1 To j2
            For ii = i1 To i2
                If yes(ii, jj) = 1 Then
                    If e_w(ii, jj) > 0 Then
                        ey = ey + e_w(ii, jj)
                        counterL = counterL + 1
                    ElseIf e_w(ii, jj) < 0 Then
                        ex = ex - e_w(ii, jj)
                        height = height + 1
                    End If
                End If
            Next
        Next
        ' Example: one cell with e_w = -30 and di = dj = 5 gives cut 7.5 and area_cut 25.
        fill = ey * di * dj / 100
        cut = ex * di * dj / 100
        area_cut = height * di * dj
        area_fill = counterL * di * dj
        cutfill = True
        Exit Function
ex_gp:
        ' Errors 9 and 91 continue at the next statement, so the failing step is skipped and True
        ' can still be returned. Any other error returns False with the outputs at zero.
        If Err.Number = 9 Or Err.Number = 91 Then
            If calctype = 0 Then
                ewgrid_report(1)
            End If
            Resume Next
        End If
        cutfill = False
    End Function

End Module

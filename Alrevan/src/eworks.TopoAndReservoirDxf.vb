' Computes cut and fill volumes and areas for an axis-aligned rectangle on the grid, and draws two
' report tables (a topography point list and a reservoir capacity report) into a per-layer DXF
' file. Each table routine calls Dxftable, then reopens file 1 for append. It reads a report text
' file into the shared tabl array, filling it from index 1 and setting tablc, draws a frame from
' tabX, tabY, tabw and tabh, and places rows bottom-up, one d1 apart. It then writes ENDSEC and
' EOF, clears tabl, marks the layer on and refreshes.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports Microsoft
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileSystem


Partial Module eworks


    ''' <summary>
    ''' Builds a closed rectangle of five points (point 5 repeats point 1) from the corners, lets
    ''' rangeR fill GCode, then replaces its index range with cells lying between the corners. Cut
    ''' and fill results come back through the ByRef arguments.
    ''' </summary>
    Public Sub ComputeEw2(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef CutVol As Double, ByRef CutAr As Double, ByRef FillVol As Double, ByRef FillAr As Double)

        Dim GCode(,) As Short
        Dim i1, i2, k1, k2 As Short

        ' Any runtime error jumps to EndLine and is passed on to the caller.
        On Error GoTo EndLine

        Dim rArea As Double
        Dim xr(5) As Double
        Dim yr(5) As Double
        Dim reserv(5) As Single

        xr(1) = x1 : yr(1) = y1
        xr(2) = x2 : yr(2) = y1
        xr(3) = x2 : yr(3) = y2
        xr(4) = x1 : yr(4) = y2
        xr(5) = x1 : yr(5) = y1

        rArea = 0

        rangeR(xr, yr, reserv, 5, GCode, i1, k1, i2, k2)
        ' With lx=0 and di=10, x1=15 and x2=48 give i1=Int(1.5)+1=2 and i2=Int(4.8)=4; the k range
        ' follows the same rule with ly and dj.
        i1 = Int((x1 - lx) / di) + 1
        i2 = Int((x2 - lx) / di)
        k1 = Int((y1 - ly) / dj) + 1
        k2 = Int((y2 - ly) / dj)

        cutfill(GCode, i1, k1, i2, k2, CutVol, FillVol, CutAr, FillAr, rArea, 0)

        Exit Sub

EndLine:
        ' Err.GetException hands the caller the original exception object.
        Throw Err.GetException()

    End Sub


    '************************************************
    Sub topo_dxftable(ByRef den As Short)
        '************************************************
        Dim o, i, k, t, lh As Object
        Dim ty As Double
        Dim to1, to2, layerNum, str1 As String
        Dim par As Alrevan.GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(par)

        Try
            ' Str gives a leading space for positive numbers, which Trim removes; den=7 gives "7",
            ' the layer name "LAYER7" and the file project.l7.
            layerNum = Trim(Str(den))
            l = "LAYER" + layerNum
            k = den

            Dxftable(k)

            ' Closing first frees file number 1 if it is still open; Append then adds after
            ' whatever Dxftable wrote.
            FileClose(1)
            FileOpen(1, project + ".l" + layerNum, OpenMode.Append)

            ' The table scale o comes from the layer's stored scale index, or from the full
            ' drawing extents when that index is below 1.
            If layersScaleIndex(LayersName("TopoTable")) < 1 Then
                o = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
            Else
                o = scale_c(layersScaleIndex(LayersName("TopoTable")))
            End If

            ' The report's lines go from index 1, as the rows below count them (line 2 the title, 4 the header).
            tabl = {""}.Concat(System.IO.File.ReadAllLines(project + ".rptn")).ToArray()
            ' tablc is the last valid index, since index 0 is the padding entry.
            tablc = tabl.Length - 1

            ' Text height is 0.4% of the scale and rows are 1.5 heights apart: o=1000 gives d=4
            ' and d1=6.
            d = o * 0.004 ' Berechnen Sie hier die Hohe der Tabellenzeilen
            d1 = d * 1.5

            ' Row 1 is kept but drawn as empty text.
            tabl(1) = ""

            makeline(tabX, tabY, tabX + tabw, tabY, "LAYER" + layerNum, 0)
            makeline(tabX + tabw, tabY, tabX + tabw, tabY + tabh, "LAYER" + layerNum, 0)
            makeline(tabX + tabw, tabY + tabh, tabX, tabY + tabh, "LAYER" + layerNum, 0)
            makeline(tabX, tabY + tabh, tabX, tabY, "LAYER" + layerNum, 0)

            ' A row equal to a space, 71 dashes and a space is drawn as a real line at mid-row
            ' instead of as text.
            to2 = " " + New String("-", 71) + " "

            For i = tablc To 1 Step -1

                ' The last row sits one step above tabY and row 1 sits highest: with tablc=10, row
                ' 10 is at tabY+d1 and row 1 at tabY+10*d1.
                ty = tabY + ((tablc + 1 - i) * d1)

                ' zeichnen lange Linie der Tabelle
                If (i = tablc - 2) Or (i = 5) Or (i = 3) Then
                    ' Rows tablc-2, 5 and 3 are drawn as a fixed border string whatever the report
                    ' holds there.
                    makegridtext(tabX, ty, "+-------------------------------------------------------+", "LAYER" + layerNum, 1, "", 0)
                ElseIf tabl(i) = to2 Then
                    makeline(tabX, ty + d1 / 2, tabX + tabw, ty + d1 / 2, "LAYER" + layerNum, 0)
                Else
                    ' When lang is 1, row 2 is replaced by a fixed title and row 4 by a fixed
                    ' header, and every other row is passed through ReverseRow. Row 4 is not
                    ' passed through it.
                    If par.lang = 1 Then
                        If i <> 4 Then
                            If i = 2 Then
                                tabl(i) = "                                            היפרגופוט תודוקנ תמישר"
                            End If
                            tabl(i) = ReverseRow(tabl(i))
                        Else
                            tabl(i) = "  |         |   Z         |       Y     |        X    |          'סמ  |"
                        End If
                    End If
                    makegridtext(tabX, ty, tabl(i), "LAYER" + layerNum, 1, "", 0)
                End If

            Next i

            ' Group code 0 followed by ENDSEC, then 0 and EOF, ends the DXF section and the file.
            PrintLine(1, "0")
            PrintLine(1, "ENDSEC")
            PrintLine(1, "0")
            PrintLine(1, "EOF")
            FileClose(1)

            tabl = Nothing
            tablc = 0

            isLayerOn(den) = 1
            cil(den) = True
            ACADrefresh("")

        Catch ex As Exception
            ' File 1 is closed before rethrowing, so the handle is not held open after a failure.
            FileClose(1)
            Throw
        End Try

    End Sub


    '************************************************
    Sub reservoir_dxftable(ByRef den As Short)
        '************************************************
        Dim o, i, k, t, lh As Object
        Dim ty As Double
        Dim to1, to2, layerNum, str1 As String
        Dim par As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(par)

        ' The same handler both grows tabl on index errors and reports other errors.
        On Error GoTo ErrorLine

        layerNum = Trim(Str(den))
        l = "LAYER" + layerNum
        k = den

        Dxftable(k)

        FileClose(1)
        FileOpen(1, project + ".l" + layerNum, OpenMode.Append)

        ' Cleared, then grown line by line before each read. Lines are stored from index 1.
        tabl = Nothing : tablc = 0

        If layersScaleIndex(LayersName("Reservoir_Table")) < 1 Then
            o = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            o = scale_c(layersScaleIndex(LayersName("Reservoir_Table")))
        End If

        FileClose(2)
        FileOpen(2, project + ".erp", OpenMode.Input)

        While Not EOF(2)
            tablc = tablc + 1
            ReDim Preserve tabl(tablc)
            tabl(tablc) = LineInput(2)
        End While

        FileClose(2)

        d = o * 0.004 ' Berechnen Sie hier die Hohe der Tabellenzeilen
        d1 = d * 1.5

        tabl(1) = ""

        makeline(tabX, tabY, tabX + tabw, tabY, "LAYER" + layerNum, 0)
        makeline(tabX + tabw, tabY, tabX + tabw, tabY + tabh, "LAYER" + layerNum, 0)
        makeline(tabX + tabw, tabY + tabh, tabX, tabY + tabh, "LAYER" + layerNum, 0)
        makeline(tabX, tabY + tabh, tabX, tabY, "LAYER" + layerNum, 0)

        to2 = " " + New String("-", 71) + " "
        For i = tablc To 1 Step -1

            ty = tabY + ((tablc + 1 - i) * d1)

            ' zeichnen lange Linie der Tabelle
            Select Case i
                ' Case tablc-1 is tested first, so with tablc=5 row 4 gets dashes instead of the
                ' header.
                Case tablc - 1, 5, 3
                    makegridtext(tabX, ty, "------------------------------------------------", "LAYER" + layerNum, 1, "", 0)
                Case 4
                    ' Here any nonzero lang picks the Hebrew texts, while the Case Else branch
                    ' tests lang = 1.
                    If par.lang <> False Then
                        makegridtext(tabX, ty, "|   | םימ ינפ םור  |  םוגיא חפנ   | םימ ינפ חטש  | עצוממ םימ הבוג|", "LAYER" + layerNum, 1, "", 0)
                    Else
                        makegridtext(tabX, ty, "|   | Liquid level    |   Capacity    | Surface area  |  Ave. height    ", "LAYER" + layerNum, 1, "", 0)
                    End If
                Case 2
                    If par.lang Then
                        makegridtext(tabX, ty, "|                                            רגאמל םוגיא חוד   ", "LAYER" + layerNum, 1, "", 0)
                    Else
                        makegridtext(tabX, ty, "| Capacity report                                              ", "LAYER" + layerNum, 1, "", 0)
                    End If

                Case Else
                    If tabl(i) = to2 Then
                        makeline(tabX, ty + d1 / 2, tabX + tabw, ty + d1 / 2, "LAYER" + layerNum, 0)
                    Else
                        If par.lang = 1 Then

                        End If

                        makegridtext(tabX, ty, tabl(i), "LAYER" + layerNum, 1, "", 0)
                    End If
            End Select
        Next i

        PrintLine(1, "0")
        PrintLine(1, "ENDSEC")
        PrintLine(1, "0")
        PrintLine(1, "EOF")
        FileClose(1)

        tabl = Nothing
        tablc = 0

        isLayerOn(den) = 1
        cil(den) = True
        ACADrefresh("")

        Exit Sub

ErrorLine:
        ' Error 9 (subscript out of range) or 91 (tabl is Nothing) grows tabl by 30 slots. Resume
        ' then retries the failing statement. Any other error is shown in a message, and files 1
        ' and 2 are closed.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tabl(tablc + 30)
                Resume
            Case Else
                ' Other errors are shown, not rethrown, so the caller carries on and the layer is
                ' not marked on.
                MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
                FileClose(1)
                FileClose(2)
        End Select

    End Sub


End Module

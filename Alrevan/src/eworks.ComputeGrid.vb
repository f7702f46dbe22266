' Builds the earthworks grid output. It reads the parameters and the X/Y step counts from the
' Ewgen form, then appends to six layer files under fixed file numbers 1–5 and 8, which stay open
' across the makepolyline and createareasdataB calls. On success it writes per-element cut and
' fill values to the project's .vol file under number 7, closes each layer file with a DXF
' trailer, marks the layers visible and refreshes the display. The function returns True only when
' that whole path completes.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Screen

Partial Module eworks

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining Or Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Function computegrid() As Boolean
        On Error GoTo erro
        Dim el, dens As Short, nex As Integer
        Dim ii As Double
        Dim xex, yex As Double
        Dim l1, l2, l3, l4, l5, l6 As String
        Dim ss1, ss2, ss3, ss4, ss5, ss6 As String
        Dim r As New GeneralParameters.Parameters
        generalParam.readparameters(r)
        xex = (lx + Nx * di)
        yex = (ly + ny * dj)
        nex = (Nx + 1) * (ny + 1)
        ' A zero count in either direction exits before any file is opened, leaving the result at
        ' its default False.
        If Nx = 0 Or ny = 0 Then
            Exit Function
        End If
        Cursor.Current = Cursors.WaitCursor
        printstatus(convertstring("Creating layer...", r.lang))

        xst = PortVal(Ewgen.Controls("Xsteps").Text)
        ' An out-of-range count is not capped at 100: 150 becomes 20, while 0 becomes 1. The value
        ' is then written back so the form shows the count actually used.
        If xst > 100 Then xst = 20
        If xst < 1 Then xst = 1
        Ewgen.Controls("Xsteps").Text = makestring(xst)
        yst = PortVal(Ewgen.Controls("Ysteps").Text)
        If yst > 100 Then yst = 20
        If yst < 1 Then yst = 1
        Ewgen.Controls("Ysteps").Text = makestring(yst)

        l1 = LayersName.Item("GeneralEW")
        l2 = LayersName.Item("GeneralEWdata")
        l3 = LayersName.Item("GeneralEWdataTopo")
        l4 = LayersName.Item("GeneralEWdataDesign")
        l5 = LayersName.Item("GeneralEWdataPositive")
        l6 = LayersName.Item("GeneralEWdataNegative")

        ss1 = "LAYER" & Trim(l1)
        ss2 = "LAYER" & Trim(l2)
        ss3 = "LAYER" & Trim(l3)
        ss4 = "LAYER" & Trim(l4)
        ss5 = "LAYER" & Trim(l5)
        ss6 = "LAYER" & Trim(l6)

        ' Each layer file number is closed first so it is free, then reopened in Append mode,
        ' keeping whatever the file already holds.
        Dxftable(l1)
        FileClose(1)
        FileOpen(1, project & ".l" & Trim(Str(l1)), OpenMode.Append)
        Dxftable(l2)
        FileClose(2)
        FileOpen(2, project & ".l" & Trim(Str(l2)), OpenMode.Append)

        Dxftable(l3)
        FileClose(3)
        FileOpen(3, project & ".l" & Trim(Str(l3)), OpenMode.Append)

        Dxftable(l4)
        FileClose(4)
        FileOpen(4, project & ".l" & Trim(Str(l4)), OpenMode.Append)

        Dxftable(l5)
        FileClose(5)
        FileOpen(5, project & ".l" & Trim(Str(l5)), OpenMode.Append)

        Dxftable(l6)
        ' The sixth layer uses number 8 because 7 is reserved for the volume file.
        FileClose(8)
        FileOpen(8, project & ".l" & Trim(Str(l6)), OpenMode.Append)

        ' With no scale index set for the first layer, density is derived from the width and
        ' height of the maximum extents; otherwise it comes from the scale_c table.
        If layersScaleIndex(l1) < 1 Then
            dens = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            dens = scale_c(layersScaleIndex(l1))
        End If
        ' For example, dens 500 gives d = 2 and d1 = 3.
        d = dens * 0.004
        d1 = d * 1.5
        With ewborders
            makepolyline(.num, .points, ss1, ss2)
        End With

        ' CheckState 1 means checked. If area data cannot be created, the layers are switched off,
        ' trailers are still written, and the function returns False.
        If CObj(Ewgen.Controls("Fullgrid")).CheckState = 1 Then
            With ewborders
                If Not createareasdataB(.num, .points, volarea, r.ewgnhi, r.ewgnte, r.ewgnde, r.ewgnvo, r.ewgntba, r.ewgnba) Then
                    isLayerOn(l1) = 0
                    isLayerOn(l2) = 0
                    isLayerOn(l3) = 0
                    isLayerOn(l4) = 0
                    isLayerOn(l5) = 0
                    isLayerOn(l6) = 0
                    cil(l1) = True
                    cil(l2) = True
                    cil(l3) = True
                    cil(l4) = True
                    cil(l5) = True
                    cil(l6) = True
                    ' createareasdataB may have closed the files already; the refresh below still runs.
                    On Error Resume Next
                    For Each fnum As Integer In New Integer() {1, 2, 3, 4, 5, 8}
                        PrintLine(fnum, "0")
                        PrintLine(fnum, "ENDSEC")
                        PrintLine(fnum, "0")
                        PrintLine(fnum, "EOF")
                    Next
                    FileClose(1, 2, 3, 4, 5, 8)
                    Cursor.Current = Cursors.Default
                    ACADrefresh("")
                    Exit Function
                End If
            End With

        End If

        FileClose(7)
        ' Output mode overwrites the file. With num = 2 it holds 1, 2, cut1, fill1, cut2, fill2 on
        ' separate lines.
        FileOpen(7, project & ".vol", OpenMode.Output)
        PrintLine(7, 1)

        ' This loop body runs exactly once.
        For ii = 1 To 1
            With volarea
                PrintLine(7, .num)

                For el = 1 To .num
                    PrintLine(7, .cut(el))
                    PrintLine(7, .Fill(el))
                Next
            End With
        Next

        FileClose(7)

        ' Every layer file ends with the DXF pairs "0/ENDSEC" and "0/EOF".
        PrintLine(1, "0")
        PrintLine(1, "ENDSEC")
        PrintLine(1, "0")
        PrintLine(1, "EOF")

        PrintLine(2, "0")
        PrintLine(2, "ENDSEC")
        PrintLine(2, "0")
        PrintLine(2, "EOF")

        PrintLine(3, "0")
        PrintLine(3, "ENDSEC")
        PrintLine(3, "0")
        PrintLine(3, "EOF")

        PrintLine(4, "0")
        PrintLine(4, "ENDSEC")
        PrintLine(4, "0")
        PrintLine(4, "EOF")

        PrintLine(5, "0")
        PrintLine(5, "ENDSEC")
        PrintLine(5, "0")
        PrintLine(5, "EOF")

        PrintLine(8, "0")
        PrintLine(8, "ENDSEC")
        PrintLine(8, "0")
        PrintLine(8, "EOF")

        FileClose(1, 2, 3, 4, 5, 8)
        ' Marking the layers on and flagging them in cil comes before UpdateLayers and the
        ' refresh, so both see the new state.
        isLayerOn(l1) = 1
        isLayerOn(l2) = 1
        isLayerOn(l3) = 1
        isLayerOn(l4) = 1
        isLayerOn(l5) = 1
        isLayerOn(l6) = 1
        cil(l1) = True
        cil(l2) = True
        cil(l3) = True
        cil(l4) = True
        cil(l5) = True
        cil(l6) = True
        Cursor.Current = Cursors.Default
        UpdateLayers()

        ACADrefresh("")

        computegrid = True
        Exit Function
erro:

        ' Error 53 (file not found) resumes at cleanup; any other error reaches the same label by
        ' falling through.
        If Err.Number = 53 Then Resume cleanup
cleanup:
        ' Called with no arguments, FileClose closes every open file, including the layer files
        ' and the volume file.
        FileClose()
        Cursor.Current = Cursors.Default
        computegrid = False

    End Function
End Module

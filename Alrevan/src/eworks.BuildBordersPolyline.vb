' Switches six drawing layers between a built and a cleared state, each layer kept in its own file
' named from the project plus ".l" and the layer index. If the coordinate list starts with
' "Extents" and GeneralEW is on, the layers are switched off and their files deleted. Otherwise
' each file is prepared by Dxftable, reopened for appending, filled through makepolyline, closed
' with end markers, and the layers are switched on. Both paths then call ACADrefresh. emaketext
' writes one text entity to file number 1, which the caller must already have open.
Partial Module eworks

    Sub buildborderspolyline()
        On Error GoTo a0

        Dim y As String
        Dim sampledata0 As Boolean
        Dim pH, pV, hb, hV, hT As Integer
        Dim chb As Object, cht As Object

        ' These are the file numbers for five of the layer files, and the first uses number 1, so
        ' all six can be open at once.
        pH = 2
        pV = 3
        hb = 4
        hV = 5
        hT = 8

        If Ewgen.Coorlist.Items.Count > 0 Then
            If Ewgen.Coorlist.Items.Item(0).ToString = "Extents" Then
                sampledata0 = True
                ' Layers are cleared only if GeneralEW is on now; the two GeneralEW layers and
                ' four GeneralEWdataTopo layers are consecutive indices starting at those names'
                ' entries.
                If isLayerOn(LayersName.Item("GeneralEW")) = 1 Then
                    isLayerOn(LayersName.Item("GeneralEW")) = 0
                    isLayerOn(LayersName.Item("GeneralEW") + 1) = 0
                    isLayerOn(LayersName.Item("GeneralEWdataTopo")) = 0
                    isLayerOn(LayersName.Item("GeneralEWdataTopo") + 1) = 0
                    isLayerOn(LayersName.Item("GeneralEWdataTopo") + 2) = 0
                    isLayerOn(LayersName.Item("GeneralEWdataTopo") + 3) = 0
                    cil(LayersName.Item("GeneralEW")) = True
                    cil(LayersName.Item("GeneralEW") + 1) = True
                    cil(LayersName.Item("GeneralEWdataTopo")) = True
                    cil(LayersName.Item("GeneralEWdataTopo") + 1) = True
                    cil(LayersName.Item("GeneralEWdataTopo") + 2) = True
                    cil(LayersName.Item("GeneralEWdataTopo") + 3) = True
                    chb = LayersName.Item("GeneralEW")
                    cht = LayersName.Item("GeneralEWdataTopo")
100:                Kill(project + ".l" + Trim(Str(chb)))
L0:
110:                Kill(project + ".l" + Trim(Str(chb + 1)))
L1:
120:                Kill(project + ".l" + Trim(Str(cht)))
L2:
130:                Kill(project + ".l" + Trim(Str(cht + 1)))
L3:
140:                Kill(project + ".l" + Trim(Str(cht + 2)))
L4:
150:                Kill(project + ".l" + Trim(Str(cht + 3)))
L5:
160:                y = ""
                    ACADrefresh(y)
                End If
            End If
        End If

        ' sampledata0 is set whenever the first item is "Extents", so this exits even when the
        ' layer was already off and nothing was cleared.
        If sampledata0 = True Then Exit Sub
        Dim samplechb As Short
        Dim samplecht As Object

        samplechb = LayersName.Item("GeneralEW")
        samplecht = LayersName.Item("GeneralEWdataTopo")
        Dim lcht0, lcht1, lcht2, lcht3 As String, lchb0, lchb1 As String

        ' Str puts a leading space before a positive number, so Trim is needed: an index of 7
        ' gives "LAYER7" here and the file project + ".l7" below.
        lchb0 = "LAYER" + Trim(Str(samplechb))
        lchb1 = "LAYER" + Trim(Str(samplechb + 1))

        lcht0 = "LAYER" + Trim(Str(samplecht))
        lcht1 = "LAYER" + Trim(Str(samplecht + 1))
        lcht2 = "LAYER" + Trim(Str(samplecht + 2))
        lcht3 = "LAYER" + Trim(Str(samplecht + 3))

        Dxftable(samplechb)
        FileClose(1)
        ' Append mode makes later writes follow what is already in the file instead of replacing
        ' it.
        FileOpen(1, project + ".l" + Trim(Str(samplechb)), OpenMode.Append)
        Dxftable(samplechb + 1)
        FileClose(pH)
        FileOpen(pH, project + ".l" + Trim(Str(samplechb + 1)), OpenMode.Append)
        Dxftable(samplecht)
        FileClose(pV)
        FileOpen(pV, project + ".l" + Trim(Str(samplecht)), OpenMode.Append)
        Dxftable(samplecht + 1)
        FileClose(hb)
        FileOpen(hb, project + ".l" + Trim(Str(samplecht + 1)), OpenMode.Append)
        Dxftable(samplecht + 2)
        FileClose(hV)
        FileOpen(hV, project + ".l" + Trim(Str(samplecht + 2)), OpenMode.Append)
        Dxftable(samplecht + 3)
        FileClose(hT)
        FileOpen(hT, project + ".l" + Trim(Str(samplecht + 3)), OpenMode.Append)

        ' Only the two GeneralEW layer names are passed here, so the four GeneralEWdataTopo files
        ' get only the closing markers below.
        makepolyline(ewborders.num, ewborders.points, lchb0, lchb1)
        ' Group code 0 with ENDSEC closes the section, and 0 with EOF ends the DXF file.
        PrintLine(1, "0")
        PrintLine(1, "ENDSEC")
        PrintLine(1, "0")
        PrintLine(1, "EOF")

        PrintLine(pH, "0")
        PrintLine(pH, "ENDSEC")
        PrintLine(pH, "0")
        PrintLine(pH, "EOF")

        PrintLine(pV, "0")
        PrintLine(pV, "ENDSEC")
        PrintLine(pV, "0")
        PrintLine(pV, "EOF")

        PrintLine(hb, "0")
        PrintLine(hb, "ENDSEC")
        PrintLine(hb, "0")
        PrintLine(hb, "EOF")

        PrintLine(hV, "0")
        PrintLine(hV, "ENDSEC")
        PrintLine(hV, "0")
        PrintLine(hV, "EOF")

        PrintLine(hT, "0")
        PrintLine(hT, "ENDSEC")
        PrintLine(hT, "0")
        PrintLine(hT, "EOF")

        FileClose(1, pH, pV, hb, hV, hT)

        isLayerOn(samplechb) = 1
        isLayerOn(samplechb + 1) = 1
        isLayerOn(samplecht) = 1
        isLayerOn(samplecht + 1) = 1
        isLayerOn(samplecht + 2) = 1
        isLayerOn(samplecht + 3) = 1

        cil(samplechb) = True
        cil(samplechb + 1) = True
        cil(samplecht) = True
        cil(samplecht + 1) = True
        cil(samplecht + 2) = True
        cil(samplecht + 3) = True
        y = ""
        ACADrefresh(y)
        Exit Sub
a0:
        Err()
        ' Each failed delete resumes at the label just after it, so the next Kill still runs.
        If Erl() = 100 Then Resume L0
        If Erl() = 110 Then Resume L1
        If Erl() = 120 Then Resume L2
        If Erl() = 130 Then Resume L3
        If Erl() = 140 Then Resume L4
        If Erl() = 150 Then Resume L5
        ' Any other error closes all six file numbers and leaves without switching the layers on
        ' or refreshing.
        FileClose(1, pH, pV, hb, hV, hT)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Places the string in a grid cell given by column X and row Y, both counted from 1.
    ''' </summary>
    Sub emaketext(ByRef w As String, ByRef Y As Short, ByRef X As Short)
        PrintLine(1, "0")
        PrintLine(1, "TEXT")
        PrintLine(1, "8")
        PrintLine(1, "LAYER" + Trim(Str(LayersName.Item("PlanesEW"))))
        PrintLine(1, "10")
        ' Column 1 falls at tabX and column 3 at tabX + 2 * d; d is also written as the text
        ' height.
        PrintLine(1, tabX + ((X) * d) - d)
        PrintLine(1, "20")
        ' Rows run downward from the top edge tabY + tabh, shifted half a row, so row 1 sits at
        ' tabY + tabh - d1 / 2.
        PrintLine(1, tabY + tabh - ((Y) * d1) + d1 / 2)
        PrintLine(1, "40")
        PrintLine(1, d)
        PrintLine(1, "1")
        PrintLine(1, w)
    End Sub

End Module

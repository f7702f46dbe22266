' Turns the grid earthworks report (project .erp) into a DXF table on layer den: each text is
' placed with RoadLayout.Text and its string is written to the legend file (project .l plus den),
' and the rules are drawn with kav. The report is first read line by line into tabl. Its
' fixed-width fields are then cut out at "|" separators and placed at column offsets from grend.
' Those offsets are mirrored when par.lang is 1. The layout runs top-down with yt as the cursor:
' the volume blocks, the second per-row table, the totals, and the cut/fill ratio. The section
' trailer then closes the legend file and the layer is switched on and refreshed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module eworks

    ''' <summary>
    ''' den is used three ways: it picks the layer name for every entity, gives the legend file's
    ''' suffix, and is the index into isLayerOn and cil.
    ''' </summary>
    Public Sub GridDxf(ByRef den As Short)
        'grids exbackvol
        Dim par As GeneralParameters.Parameters
        Dim colstart, p1 As Short
        Dim xp, yp, stabx, stabsx, stcfx, sttflvx As Single
        Dim xtotv, yt As Double
        Dim tabletmarks, tabletstart As Short
        Dim layer, layersNames As String
        Dim den1 As Short
        Dim mark As Single
        Dim yc, ytop As Single
        Dim k As Short
        Dim tab1 As String
        Dim gridscale As Single
        Dim totvol(2) As Single
        Dim tablem As Single
        Dim idx, blk As Short
        Dim volalveyc() As Single
        Dim grend(15) As Object
        Dim ngridn(14, 500) As String
        Dim tcwtf(2) As String
        Call GlobalParams.generalParam.readparameters(par)

        On Error GoTo errDescription
        layer = Trim(Str(den))

        layersNames = "LAYER" + layer
        den1 = den
        ' Dxftable gets its own copy in den1, so den stays as it was for the rest of the sub.
        Call Dxftable(den1)
        ' If the GridEW layer has no scale index (below 1), the scale comes from the drawing
        ' extents' width and height. Otherwise the layer's stored scale is used.
        If LayersScaleIndex(LayersName("GridEW")) < 1 Then
            gridscale = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, (EXTENTS_MAX.Top - EXTENTS_MAX.bottom))
        Else
            gridscale = scale_c(LayersScaleIndex(LayersName("GridEW")))
        End If

        tablc = 0
        ReDim tabl(1)
        ReDim volalveyc(1)
        FileClose(2)
        ' tabl(0) stays empty, because tablc is raised before each store. Blank report lines are
        ' dropped, so each later index counts only non-empty lines. When tabl runs out of room,
        ' the error handler grows it.
        FileOpen(2, project & ".erp", OpenMode.Input)
        Do While Not EOF(2)
            Dim inputtedtext As String
            inputtedtext = LineInput(2)
            If inputtedtext <> "" Then
                tablc = tablc + 1
                tabl(tablc) = inputtedtext
            End If
        Loop
        FileClose(2)
        'fix tabl-set the topline at 9m (for 6 inside volalveoles)
        ' The report's lines are written right-trimmed, so a line (a rule under the border's
        ' volumes) may end before column 73.
        For p1 = 2 To tablc - 1
            ' Only non-empty lines are stored, so column 1 always exists here. The first and last
            ' stored lines are left as read.
            Mid(tabl(p1), 1, 1) = " "
            If Len(tabl(p1)) >= 73 Then Mid(tabl(p1), 73, 1) = " "
        Next
        Call GlobalParams.generalParam.readparameters(par)
        'translate to current language (1 = Hebrew)
        If Not par.lang = 1 Then
            ngridn(1, 0) = "No."
            ngridn(2, 0) = convertstring("Cut vol.", par.lang)
            ngridn(3, 0) = convertstring("Fill vol.", par.lang)
            ngridn(4, 0) = "Total"
            ngridn(5, 0) = convertstring("Cut vol.", par.lang)
            ngridn(6, 0) = convertstring("Fill vol.", par.lang)
            ngridn(7, 0) = convertstring("Cut Area", par.lang) + " ~"
            ngridn(8, 0) = convertstring("Fill Area", par.lang) + " ~"
            ngridn(9, 0) = convertstring("Cut/Fill ratio:", par.lang) + " "
            tcwtf(0) = convertstring("Grids Earthworks - Computed grid =", par.lang) + " "
            mark = 1
            ' grend(0) stays at -2, since the scaling loop below starts at 1. That makes grend(0)
            ' + 2 equal 0, so the first divider falls exactly on sttflvx.
            grend(0) = -2
            ' Offsets are measured leftward from sttflvx in tablem units. Here they fall from the
            ' column labelled 1 onward, so the columns read left to right.
            grend(1) = 124.5
            grend(2) = 111
            grend(3) = 85
            grend(4) = 56.25
            grend(5) = 42
            grend(6) = 18
            grend(7) = 124
            grend(8) = 103
            grend(9) = 72
            grend(10) = 123
            grend(11) = 96
            grend(12) = 69
            grend(13) = 36
            grend(15) = 152
        Else
            'reverse language first
            ngridn(1, 0) = convert_text("מסי")
            ngridn(2, 0) = convert_text("נפח חפירה")
            ngridn(3, 0) = convert_text("נפח מילוי")
            ngridn(4, 0) = convert_text("סה''כ")
            ngridn(5, 0) = convert_text("נפח חפירה")
            ngridn(6, 0) = convert_text("נפח מילוי")
            ngridn(7, 0) = convert_text("שטח חפירה ~")
            ngridn(8, 0) = convert_text("שטח מילוי ~")
            ngridn(9, 0) = convert_text("יחס חפירה/מילוי:")
            tcwtf(0) = convert_text("עבודות עפר ברשת - רשת מחושבת = ")
            mark = 1
            grend(0) = -2
            ' These offsets rise from the column labelled 1 onward, so the columns read right to
            ' left from the table's right side.
            grend(1) = 10
            grend(2) = 33
            grend(3) = 56.25
            grend(4) = 78
            grend(5) = 101
            grend(6) = 124.5
            grend(7) = 16
            grend(8) = 42
            grend(9) = 69
            grend(10) = 23
            grend(11) = 46
            grend(12) = 77
            grend(13) = 107
            grend(15) = 152
        End If
        For k = 1 To 15
            ' Scaling by 0.8 fixes the total width: grend(15) = 152 * 0.8 = 121.6 tablem, which is
            ' the outer frame width set in stabsx.
            grend(k) = grend(k) * 0.8
        Next

        'bild the table
        xp = tabX
        yp = (tabY) + tabh
        ' Every size here is proportional to gridscale. For example, gridscale 500 gives tablem
        ' 1.25 and a text height of 2.0.
        tablem = 0.0025 * gridscale
        dxfhight = 0.004 * gridscale
        yt = yp
        stabx = xp - tablem
        stabsx = stabx + (tablem * grend(15))
        yc = yp + 1.5 * dxfhight
        ytop = yc
        'open the legend file
        FileClose(3)
        ' The file is opened for append, so the entities follow whatever the file already holds.
        ' The ENDSEC/EOF trailer written at the end closes it.
        FileOpen(3, project & ".l" + Trim(Str(den)), OpenMode.Append)
        'write the title

        If Not par.lang = 1 Then
            Call RoadLayout.Text(layersNamesGlobal(den), stabx + (tablem * 20), yp - (2 * tablem), mark * dxfhight, 0)
            PrintLine(3, tcwtf(0) + CType(Ewgrid.Xsteps, System.Windows.Forms.TextBox).Text + " * " + CType(Ewgrid.Ysteps, System.Windows.Forms.TextBox).Text)
        Else
            Call RoadLayout.Text(layersNamesGlobal(den), stabx + (tablem * 20), yp - (2 * tablem), mark * dxfhight, 0)
            ' The step counts come from the Ewgrid Xsteps and Ysteps text boxes. In the Hebrew
            ' branch the label follows the numbers.
            PrintLine(3, CType(Ewgrid.Xsteps, System.Windows.Forms.TextBox).Text + " * " + CType(Ewgrid.Ysteps, System.Windows.Forms.TextBox).Text + tcwtf(0))
        End If
        'line1 write
        Call kav(layersNamesGlobal(den), stabx, ytop, stabsx, ytop)
        ' Top frame line, with the header rule 6 tablem below it.
        Call kav(layersNamesGlobal(den), stabx, ytop - (6 * tablem), stabsx, ytop - (6 * tablem))
        'write the title of the table
        stcfx = stabx + (tablem * 10)
        ' stcfx and sttflvx sit 10 tablem inside the frame, so they are 101.6 tablem apart. Each
        ' block has a 47-tablem half that starts at stcfx and another that ends at sttflvx.
        sttflvx = stabsx - (tablem * 10)
        yt = ytop - (12 * tablem)
        tabletmarks = 8
        ' blk is a Short, so the Double bound is rounded. For example, num 40 gives 2.49, which
        ' rounds to 2 blocks, and num 41 gives 2.54, which rounds to 3.
        For blk = 1 To volarea.num / 20 + 0.49
            'sxedon paralilo
            volalveyc(blk) = yt
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 47), yt)
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 47), yt, sttflvx, yt)
            yt = yt - (tablem * 3.5)
            For k = 1 To 3
                xtotv = sttflvx - (tablem * (grend(k)))
                Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
                PrintLine(3, ngridn(k, 0))
            Next
            For k = 4 To 6
                xtotv = sttflvx - (tablem * (grend(k)))
                Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
                ' Both halves get the same three labels, 1 to 3.
                PrintLine(3, ngridn(k - 3, 0))
            Next
            yt = yt - (tablem * 2)
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 47), yt, sttflvx, yt)
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 47), yt)
            yt = yt - (tablem * 3.5)
            For idx = tabletmarks To tabletmarks + 9
                p1 = 4
                k = 1
                ' p1 starts just past the leading bar. The loop stops only when p1 lands exactly
                ' on 56, so the report's separators must lead there.
                Do While Not p1 = 56
                    'first  number is zero?
                    If Not Mid(tabl(idx), p1 - 1, 3) = "| |" Then
                        colstart = p1
                        Do While Not Mid(tabl(idx), p1, 1) = "|"
                            p1 = p1 + 1
                        Loop
                        tab1 = Trim(Mid(tabl(idx), colstart, p1 - colstart))
                        ' Values sit 2 tablem right of their header label.
                        xtotv = sttflvx - (tablem * (grend(k) - 2))
                        Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
                        PrintLine(3, tab1)
                        p1 = p1 + 1
                        k = k + 1
                    Else
                        p1 = p1 + 2
                    End If
                Loop
                yt = yt - (tablem * 3.5)
            Next
            ' Backing up 2 tablem puts the rule 1.5 tablem below the last row's text, not a full
            ' row step below it.
            yt = yt + (tablem * 2)
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 47), yt, sttflvx, yt)
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 47), yt)
            yt = yt - (tablem * 3.5)

            p1 = 4
            k = 1
            Do While Not p1 = 56
                'first  number is zero?
                If Not Mid(tabl(idx + 1), p1 - 1, 3) = "| |" Then
                    colstart = p1
                    Do While Not Mid(tabl(idx + 1), p1, 1) = "|"
                        p1 = p1 + 1
                    Loop
                    tab1 = Trim(Mid(tabl(idx + 1), colstart, p1 - colstart))
                    xtotv = sttflvx - (tablem * (grend(k) - 2))
                    Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
                    PrintLine(3, tab1)
                    p1 = p1 + 1
                    k = k + 1
                Else
                    p1 = p1 + 2
                End If
            Loop
            yt = yt - (tablem * 2)
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 47), yt, sttflvx, yt)
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 47), yt)
            yt = yt - (tablem * 3.5)
            tabletmarks = tabletmarks + 16
        Next
        ' blk is now one past the last block. Its entry marks the bottom of the last block, so
        ' every block has a blk + 1 entry to end its dividers at.
        volalveyc(blk) = yt
        For blk = 1 To volarea.num / 20 + 0.49
            For idx = 0 To 6
                ' For idx 0, grend(0) + 2 = 0 gives the right edge. In English, grend(1) + 2 =
                ' 101.6 lands on stcfx and grend(4) + 2 = 47 on the right half's left edge.
                xtotv = sttflvx - (tablem * (grend(idx) + 2))
                ' Dividers end 3.5 tablem above the next block's top, which is the block's last
                ' rule.
                Call kav(layersNamesGlobal(den), xtotv, volalveyc(blk), xtotv, volalveyc(blk + 1) + (3.5 * tablem))
            Next
            Call kav(layersNamesGlobal(den), stcfx + (tablem * 47), volalveyc(blk), stcfx + (tablem * 47), volalveyc(blk + 1) + (3.5 * tablem))
        Next
        ' volalveyc(1) is reused as the top of the second table, and volalveyc(2) later as its
        ' bottom.
        volalveyc(1) = yt
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 60), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 60), yt, sttflvx, yt)
        End If
        yt = yt - (tablem * 3.5)
        For k = 7 To 9
            xtotv = sttflvx - (tablem * (grend(k)))
            Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
            PrintLine(3, ngridn(k - 6, 0))

        Next
        'marging red
        yt = yt - (tablem * 2)
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 60), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 60), yt, sttflvx, yt)
        End If

        yt = yt - (tablem * 3.5)
        tabletstart = tabletmarks
        ' This table has Round(num / 10 + 0.49) rows. With num 40 that is 4 rows, 40 to 43, after
        ' two blocks have moved tabletmarks to 40.
        For idx = tabletstart To CShort(tabletstart + Math.Round(volarea.num / 10 + 0.49) - 1)
            p1 = 4
            k = 7
            ' Fields run from p1 = 4 to exactly 38 and fill slots 7 onward. No blank-cell skip is
            ' done here.
            Do While Not p1 = 38
                colstart = p1
                Do While Not Mid(tabl(idx), p1, 1) = "|"
                    p1 = p1 + 1
                Loop
                tab1 = Trim(Mid(tabl(idx), colstart, p1 - colstart))
                If k = 7 Then
                    ' The first column is set 1 tablem left of its label, while the others sit 2
                    ' tablem right of theirs.
                    xtotv = sttflvx - (tablem * (grend(k) + 1))
                Else
                    xtotv = sttflvx - (tablem * (grend(k) - 2))
                End If
                Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
                PrintLine(3, tab1)
                p1 = p1 + 1
                k = k + 1
            Loop
            yt = yt - (tablem * 3.5)
            tabletmarks = tabletmarks + 1
        Next
        yt = yt + (tablem * 2)
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 60), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 60), yt, sttflvx, yt)
        End If

        yt = yt - (tablem * 3.5)
        ' The For leaves idx one past the last row, so +1 skips a further line. With num 40, rows
        ' 40–43 give 45.
        idx = idx + 1
        p1 = 4
        k = 7
        Do While Not p1 = 38
            colstart = p1
            Do While Not Mid(tabl(idx), p1, 1) = "|"
                p1 = p1 + 1
            Loop
            tab1 = Trim(Mid(tabl(idx), colstart, p1 - colstart))
            If k = 7 Then
                xtotv = sttflvx - (tablem * (grend(k)))
            Else
                xtotv = sttflvx - (tablem * (grend(k) - 2))
            End If
            Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
            If k = 7 And par.lang = 1 Then
                ' Only the first field is passed through convert_text, and only for Hebrew.
                tab1 = convert_text(tab1)
            End If
            PrintLine(3, tab1)
            p1 = p1 + 1
            k = k + 1
        Loop
        yt = yt - (tablem * 2)
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 60), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 60), yt, sttflvx, yt)
        End If
        volalveyc(2) = yt

        If Not par.lang = 1 Then
            ' Dividers sit 2 tablem left of a column's offset. Shifting puts them left of the
            ' second and third columns: English grend(8) = 82.4 moves to grend(7), giving a
            ' divider at 84.4.
            grend(7) = grend(8)
            grend(8) = grend(9)
        End If
        For idx = 7 To 8
            xtotv = sttflvx - (tablem * (grend(idx) + 2))
            Call kav(layersNamesGlobal(den), xtotv, volalveyc(1), xtotv, volalveyc(2))
        Next
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, volalveyc(1), stcfx, volalveyc(2)) 'holep3ony
            Call kav(layersNamesGlobal(den), stcfx + (tablem * 60), volalveyc(1), stcfx + (tablem * 60), volalveyc(2))
        Else
            Call kav(layersNamesGlobal(den), sttflvx, volalveyc(1), sttflvx, volalveyc(2)) 'holep3ony
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 60), volalveyc(1), sttflvx - (tablem * 60), volalveyc(2))
        End If

        yt = yt - (tablem * 3.5)
        Call kav(layersNamesGlobal(den), stabx, yt, stabsx, yt)
        yt = yt - (tablem * 3.5)
        ' The totals heading, placed 55 tablem in from the left frame.
        Call RoadLayout.Text(layersNamesGlobal(den), stabx + (tablem * 55), yt, mark * dxfhight, 0)
        PrintLine(3, ngridn(4, 0))
        'marging red
        yt = yt - (tablem * 2)
        Call kav(layersNamesGlobal(den), stabx, yt, stabsx, yt)
        yt = yt - (tablem * 3.5)
        volalveyc(1) = yt
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 90), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 90), yt, sttflvx, yt)
        End If
        yt = yt - (tablem * 3.5)
        'text total vol
        For k = 10 To 13
            xtotv = sttflvx - (tablem * (grend(k)))
            Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
            PrintLine(3, ngridn(k - 5, 0))
        Next
        yt = yt - (tablem * 2)
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 90), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 90), yt, sttflvx, yt)
        End If
        yt = yt - (tablem * 3.5)
        ' The totals line is read from p1 = 7 to exactly 51 and gives four fields, slots 10–13.
        p1 = 7
        k = 10

        ' tabletmarks has moved on by one per row of the second table, so the totals are read 10
        ' lines past its last row.
        idx = tabletmarks + 10
        Do While Not p1 = 51
            colstart = p1
            Do While Not Mid(tabl(idx), p1, 1) = "|"
                p1 = p1 + 1
            Loop
            tab1 = Trim(Mid(tabl(idx), colstart, p1 - colstart))
            'if total text is hebrew shift left
            If par.lang = 1 And (k = 12 Or k = 13) Then
                ' For Hebrew, the last two fields are pushed 3 tablem further right than the usual
                ' 2-tablem offset.
                xtotv = sttflvx - (tablem * (grend(k) - 5))
            Else
                xtotv = sttflvx - (tablem * (grend(k) - 2))
            End If
            If k = 10 Then
                ' The first two fields are kept as numbers, cut in totvol(0) and fill in
                ' totvol(1), for the ratio below.
                totvol(0) = PortVal(tab1)
            End If
            If k = 11 Then
                totvol(1) = PortVal(tab1)
            End If
            Call RoadLayout.Text(layersNamesGlobal(den), xtotv, yt, mark * dxfhight, 0)
            PrintLine(3, tab1)
            p1 = p1 + 1
            k = k + 1
        Loop
        yt = yt - (tablem * 2)
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, yt, stcfx + (tablem * 90), yt)
        Else
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 90), yt, sttflvx, yt)
        End If

        volalveyc(2) = yt
        If Not par.lang = 1 Then
            ' Same shift as for the second table, so the three dividers fall between the four
            ' columns.
            grend(10) = grend(11)
            grend(11) = grend(12)
            grend(12) = grend(13)
        End If
        For idx = 10 To 12
            xtotv = sttflvx - (tablem * (grend(idx) + 2))
            Call kav(layersNamesGlobal(den), xtotv, volalveyc(1), xtotv, volalveyc(2))
        Next
        If Not par.lang = 1 Then
            Call kav(layersNamesGlobal(den), stcfx, volalveyc(1), stcfx, volalveyc(2))
            Call kav(layersNamesGlobal(den), stcfx + (tablem * 90), volalveyc(1), stcfx + (tablem * 90), volalveyc(2))
        Else
            Call kav(layersNamesGlobal(den), sttflvx, volalveyc(1), sttflvx, volalveyc(2))
            Call kav(layersNamesGlobal(den), sttflvx - (tablem * 90), volalveyc(1), sttflvx - (tablem * 90), volalveyc(2))
        End If
        yt = yt - (tablem * 5)
        'std area


        If Not par.lang = 1 Then
            Call RoadLayout.Text(layersNamesGlobal(den), stabx + (tablem * 10), yt, mark * dxfhight, 0)
            ' A fill of zero prints the no-fill text instead of dividing. For example, cut 1200
            ' and fill 800 print 1.50.
            If totvol(1) = 0 Then
                PrintLine(3, ngridn(9, 0) + "No Fill")
            Else
                PrintLine(3, ngridn(9, 0) + Format(Str(totvol(0) / totvol(1)), "0.00"))
            End If
        Else
            ' The Hebrew ratio is placed 44 tablem left of the right frame.
            Call RoadLayout.Text(layersNamesGlobal(den), stabsx - (tablem * 44), yt, mark * dxfhight, 0)
            If totvol(1) = 0 Then
                PrintLine(3, "יולים ןיא " + ngridn(9, 0))
            Else
                PrintLine(3, Format(Str(totvol(0) / totvol(1)), "0.00") + " " + ngridn(9, 0))
            End If
        End If

        yt = yt - (tablem * 3.5)
        Call kav(layersNamesGlobal(den), stabx, yt, stabsx, yt)
        ' The side frame lines run from the top line down to the last bottom line.
        Call kav(layersNamesGlobal(den), stabx, ytop, stabx, yt)
        Call kav(layersNamesGlobal(den), stabsx, ytop, stabsx, yt)

        ' The pairs 0 ENDSEC and 0 EOF close the DXF section and the file.
        PrintLine(3, "0")
        PrintLine(3, "ENDSEC")
        PrintLine(3, "0")
        PrintLine(3, "EOF")
        FileClose(3)
        ' Marks layer den as on and flags it in cil before the layer list and drawing are
        ' refreshed.
        isLayerOn(den) = 1
        cil(den) = True

        Call UpdateLayers()
        Call ACADrefresh()
        ' Leaves before the handler, so a normal run never reaches it.
        Exit Sub
errDescription:

        ' Error 9 or 91 grows tabl by 30 entries past tablc and volalveyc by one, then Resume
        ' retries the failing statement. So both arrays grow on demand instead of being sized
        ' ahead. Any other error is shown in a message and ends the sub here.
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve tabl(tablc + 30)
                ReDim Preserve volalveyc(UBound(volalveyc) + 1)
                Resume
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.Critical, AppVerName)
                ' The legend file is closed here with no trailer written, and isLayerOn and cil
                ' are left unchanged.
                FileClose(3)
        End Select
    End Sub

End Module

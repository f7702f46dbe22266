''' <summary>
''' Rebuilds the layer data that depends on survey points after those points change. UpdateLayers is
''' the entry point: it reads the per-layer change flags in cil, rewrites the topo and design point
''' files and their point layers, then refreshes plane vertices and breakline layers that those
''' changes affect. Planes are refreshed by matching vertex names against nameslist, which is filled
''' in the same index order as Dpontslist or Tpontslist, so a match at index k is looked up again at
''' item k. Each CoorFindFromList call is followed by reads of findn, findx, findY and findh.
''' Breaklines come from the .Tbl or .Dbl file (the format LoadLines reads) or from the in-memory
''' tbreak array, and are written as DXF text to one .l file per layer number.
''' </summary>
Module update
''' <summary>
''' Fills nameslist with the names of Dpontslist points so that nameslist(k) matches Dpontslist item
''' k, leaving NamesCount as the last used index (-1 when the list is empty).
''' </summary>
Sub fillnameslist()
    On Error GoTo auela
    Dim k As Integer
    NamesCount = -1
    If IsNothing(nameslist) Then
        ReDim nameslist(100)
    End If
    For k = 0 To Dpontslist.Count - 1
        CoorFindFromList(Dpontslist.Item(k))
        NamesCount = NamesCount + 1
        ' Grows with 100 spare slots: with bounds 0..100, reaching NamesCount 101 re-dimensions to
        ' 0..201.
        If NamesCount > nameslist.Length - 1 Then ReDim Preserve nameslist(NamesCount + 100)
        nameslist(NamesCount) = findn
    Next
    Exit Sub
' Error 9 (index out of range) or 91 (array is Nothing) grows the array and Resume retries the
' failing line; any other error ends the sub with the list only partly filled.
auela:
    Select Case Err.Number
        Case 9, 91
            ReDim Preserve nameslist(NamesCount + 100)
            Resume
    End Select
End Sub
''' <summary>
''' Same as fillnameslist but for Tpontslist, with no preallocation: the first assignment into a
''' Nothing array raises error 91, the handler creates 101 slots and Resume retries, and later
''' overflows raise error 9 and grow it again.
''' </summary>
Sub fillnameslisttcoor()
    On Error GoTo auela
    Dim k As Integer
    NamesCount = -1
    For k = 0 To Tpontslist.Count - 1
        CoorFindFromList(Tpontslist.Item(k))
        NamesCount = NamesCount + 1
        nameslist(NamesCount) = findn
    Next
    Exit Sub

auela:
    Select Case Err.Number
        Case 9, 91
            ReDim Preserve nameslist(NamesCount + 100)
            Resume
    End Select

End Sub
''' <summary>
''' Refreshes vertex i of design plane f from the point with the same name, with a linear search
''' over nameslist, which fillnameslist must have filled first. x and y are always copied, but a
''' found height of -5000 keeps the old height. If no name matches, the vertex is left unchanged.
''' </summary>
Sub update_height(ByVal i, ByVal f)
    Dim j As Integer
    For j = 0 To NamesCount
        If nameslist(j) = deplanes(f).CoorName(i) Then
            CoorFindFromList(Dpontslist.Item(j))
            If findh <> -5000 Then deplanes(f).CoorH(i) = findh
            deplanes(f).Coorx(i) = findx
            deplanes(f).Coory(i) = findY
            Exit For
        End If
    Next

End Sub
''' <summary>
''' Rebuilds the seven breakline layers starting at sender. The lines come either from the breakline
''' file or, when Tbreakline's check state selects the in-memory copy, from tbreak with tbreaknum
''' lines. Straight runs go to makebreakline and arc vertices to makearc or makearc2point, and each
''' layer file then gets its DXF trailer.
''' </summary>
Sub updatebreak(ByVal sender As Short)
    ' called from Updatelayers for updating Topobreak and designbreak
    ' if the breakline exists on related file it
    ' makes arcs and reads into the file arc points and name
    On Error GoTo auela
    Dim x1 As Single
    Dim num As Short
    Dim pi As Short
    Dim j As Short
    Dim p As Short
    Dim p1 As Short
    Dim i As Integer
    Dim layno As Short
    Dim k As Short
    Dim prefix As String
    Dim ok As Boolean
    ' Indexed by Linelayer and marks which .l files are open for append, so each one is opened
    ' once and closed at the end.
    Dim usedlayers(30) As Boolean
    Dim dontch As Boolean
    Dim layprefix As String
    Dim ltype As breakline_type()
    Select Case sender
        Case LayersName("Topobreak")
            prefix = ".Tbl"
        Case LayersName("Designbreak")
            prefix = ".Dbl"
    End Select
    dontch = False
    If Tbreakline Is Nothing Then
        ok = True
    Else
        If sender = LayersName("Topobreak") And Tbreakline.SenderCheck.CheckState = CheckState.Checked Then ok = True
        If sender = LayersName("Designbreak") And Tbreakline.SenderCheck.CheckState = CheckState.Unchecked Then ok = True
    End If


    If ok Then
        ' If the file is absent, i stays 0: no lines are drawn, but the layer files below are
        ' still deleted and their layers turned off.
        If Dir(project & prefix, FileAttribute.Normal) <> "" Then
            FileClose(1)
            FileOpen(1, project & prefix, OpenMode.Input)
            ' The first value is the same leading value that LoadLines reads as version and is not
            ' used here; the second is the number of lines.
            Input(1, x1)
            Input(1, i)

        End If
    Else
        i = tbreaknum
    End If

    ' Lines and vertices are 1-based and element 0 is unused, as in LoadLines.
    If i > 0 Then ReDim ltype(i)
    For p = 1 To i
        If ok Then
            Input(1, ltype(p).Main)
            Input(1, ltype(p).Linetype)
            Input(1, ltype(p).Linewidth)
            Input(1, ltype(p).Linelayer)
            Input(1, ltype(p).closed)
            Input(1, ltype(p).BreakLine)
            Input(1, ltype(p).numberofcoor)
        Else
            ltype(p).Main = tbreak(p).Main
            ltype(p).Linetype = tbreak(p).Linetype
            ltype(p).Linewidth = tbreak(p).Linewidth
            ltype(p).Linelayer = tbreak(p).Linelayer
            ltype(p).closed = tbreak(p).closed
            ltype(p).BreakLine = tbreak(p).BreakLine
            ltype(p).numberofcoor = tbreak(p).numberofcoor
        End If
        If ltype(p).numberofcoor > 0 Then
            ReDim ltype(p).CoorName(ltype(p).numberofcoor)
            ReDim ltype(p).Coorx(ltype(p).numberofcoor)
            ReDim ltype(p).Coory(ltype(p).numberofcoor)
            ReDim ltype(p).CoorH(ltype(p).numberofcoor)
            ReDim ltype(p).Coorrad(ltype(p).numberofcoor)
            For j = 1 To ltype(p).numberofcoor
                If ok Then
                    Input(1, ltype(p).CoorName(j))
                    Input(1, ltype(p).Coorx(j))
                    Input(1, ltype(p).Coory(j))
                    Input(1, ltype(p).CoorH(j))
                    Input(1, ltype(p).Coorrad(j))
                Else

                    ltype(p).Coorx(j) = tbreak(p).Coorx(j)
                    ltype(p).Coory(j) = tbreak(p).Coory(j)
                    ltype(p).CoorH(j) = tbreak(p).CoorH(j)
                    ltype(p).Coorrad(j) = tbreak(p).Coorrad(j)
                End If
            Next

        End If
    Next
    FileClose(1)
    ' Turns off and deletes the files of all seven layers sender to sender+6, so a layer with no
    ' line left ends up empty. For example, sender 10 clears project.l10 to project.l16; Trim
    ' removes the leading space that Str adds.
    For j = 0 To 6
        isLayerOn(sender + j) = 0
        prefix = project & ".l" & Trim(Str(sender + j))
        If Dir(prefix, FileAttribute.Normal) <> "" Then Kill(prefix)
    Next

    For p = 1 To i
        p1 = ltype(p).Linelayer
        If Not usedlayers(p1) Then
            usedlayers(p1) = True
            layno = p1 + sender
            isLayerOn(layno) = 1
            Dxftable(layno)
            layprefix = Trim(Str(layno))
            ' Each layer's file number is Linelayer+1, so file 1, used for the source file, is
            ' never reused here.
            FileClose(p1 + 1)
            FileOpen(p1 + 1, project & ".l" & layprefix, OpenMode.Append)
        End If
    Next

    For p = 1 To i
        p1 = 1
        num = ltype(p).numberofcoor



        For j = 1 To ltype(p).numberofcoor

            ' A radius of 0 is a plain vertex and simply extends the current straight run that
            ' starts at p1.
            If ltype(p).Coorrad(j) = 0 Then

            ElseIf ltype(p).Coorrad(j) = -5000 Then
                ' dontch makes the curvature array for this breakline type (one slot per line,
                ' 0-based) be re-dimensioned only once per call, and only when some vertex is an
                ' arc. pi tells the arc routines which array to use: 1 for topo, 2 for design.
                If Not dontch Then
                    If sender = LayersName("Topobreak") Then
                        ReDim tbcurradius(i - 1)
                        pi = 1
                    Else
                        ReDim dbcurradius(i - 1)
                        pi = 2
                    End If
                    dontch = True
                End If
                ' Before an arc, the straight run from p1 to j-1 is drawn, but only from the third
                ' vertex on.
                If j > 2 Then
                    makebreakline(ltype(p).Linelayer, sender + ltype(p).Linelayer, ltype(p).Linewidth, ltype(p).Linetype, j - 1, _
                                  ltype(p).Coorx, ltype(p).Coory, ltype(p).CoorH, p1, num)
                End If

                makearc(ltype(p).Linelayer, sender + ltype(p).Linelayer, ltype(p).numberofcoor, ltype(p).Coorx, ltype(p).Coory, ltype(p).CoorH, j - 2, p - 1, pi)
                ' A -5000 arc consumes vertex j, so the next run starts after it: p1=1, j=4 gives
                ' 1+3+1=5.
                p1 = CShort(p1 + CShort(j - p1)) + 1

            Else

                If Not dontch Then
                    If sender = LayersName("Topobreak") Then
                        ReDim tbcurradius(i - 1)
                        pi = 1
                    Else
                        ReDim dbcurradius(i - 1)
                        pi = 2
                    End If
                    dontch = True
                End If
                If j > 2 Then
                    makebreakline(ltype(p).Linelayer, sender + ltype(p).Linelayer, ltype(p).Linewidth, ltype(p).Linetype, j - 1, _
                                  ltype(p).Coorx, ltype(p).Coory, ltype(p).CoorH, p1, num)
                End If

                makearc2point(ltype(p).Linelayer, sender + ltype(p).Linelayer, ltype(p).numberofcoor, ltype(p).Coorx, ltype(p).Coory, ltype(p).CoorH, ltype(p).Coorrad(j), j - 2, p - 1, pi)

                ' After a two-point arc with a given radius, vertex j itself starts the next
                ' straight run: p1=1, j=4 gives 4.
                p1 = CShort(p1 + CShort(j - p1))

            End If

        Next
        ' After the loop j is numberofcoor+1, so this draws the remaining run from p1 to the last
        ' vertex. With six vertices and a radius arc at vertex 4, it draws 4 to 6; with no arcs,
        ' the whole line is drawn as one run.
        If p1 <> ltype(p).numberofcoor Then makebreakline(ltype(p).Linelayer, sender + ltype(p).Linelayer, ltype(p).Linewidth, ltype(p).Linetype, j - 1, ltype(p).Coorx, ltype(p).Coory, ltype(p).CoorH, p1, num)
    Next

    ' Writes the DXF section end and EOF marker, then closes each file opened above; only layers 0
    ' to 6 are checked.
    For j = 0 To 6
        k = j
        If usedlayers(k) Then
            PrintLine(k + 1, "0")
            PrintLine(k + 1, "ENDSEC")
            PrintLine(k + 1, "0")
            PrintLine(k + 1, "EOF")
            FileClose(k + 1)
        End If
    Next
    ew.ProgressBar.Visible = True
    Exit Sub
' On any error, the source file and every opened layer file are closed and the error is logged;
' those layer files do not get the ENDSEC/EOF lines.
auela:
    FileClose(1)
    For k = 0 To 30
        If usedlayers(k) Then FileClose(k + 1)
    Next
    g_AppLogger.Log("updatebreak: " & Err.Description, 1)

End Sub
''' <summary>
''' Skipped when dosntload("dplanesA") is true. Names must be filled before update_height runs
''' because it relies on the index match. The count comes from the plane list box, so deplanes must
''' have at least that many entries.
''' </summary>
Sub updateDesignplanes()
    'called from Updatelayers,when the designplanes isLayerOn.
    ' updates the height from the design points 
    On Error GoTo auela
    Dim j As Short
    Dim i As Short
    If dosntload("dplanesA") Then Exit Sub
    fillnameslist()



    Dim c As Short = dplanes.Planeslist.Items.Count - 1
    ew.ProgressBar.Visible = True
    For j = 0 To c

        ' Type 0 planes refresh every vertex; type 1 planes refresh only vertices 1, 2, 3 and
        ' numberofcoor-1.
        Select Case deplanes(j).Planetype

            Case 0

                For i = 1 To deplanes(j).numberofcoor
                    update_height(i, j)

                Next
            Case 1

                update_height(1, j)
                update_height(2, j)
                update_height(3, j)
                update_height(deplanes(j).numberofcoor - 1, j)

        End Select

    Next
    ' Released so that fillnameslist reallocates it on the next call.
    nameslist = Nothing
    If Not dosntload("dplanesA") Then
        mdplanes.update_plane(dplanes.Planeslist.SelectedIndex, False)
    End If
    ' The changed planes are saved, and the two design plane layers are switched on only when
    ' dplaneslayer reports success.
    savedplanes()
    If dplaneslayer() Then
        isLayerOn(LayersName("Designplanes")) = 1
        isLayerOn(LayersName("DesignData")) = 1
    End If
    Exit Sub
auela:
    g_AppLogger.Log("updateDesignplanes: " & Err.Description, 1)
End Sub
Sub updateDesignpoints()
    ' updates the design points files and DXF files.
    ' the layer where the DXF file is saved is Designpointsnames,desigpointsele,
    ' designpointssymbols,designpointsdescription .
    ' if the corrent layer is on. If not isLayerOn for
    ' those lauers are set to off.
    Dim ok As Boolean
    Dim p As GeneralParameters.Parameters
    Dim nameson As Boolean
    Dim eleon As Boolean
    Try
        Dim fields As New List(Of String)
        Dim p1 As Integer
        Dim temps As String
        For p1 = 0 To Dpontslist.Count - 1
            ' StrFromTDPoint writes each point into an 85-character buffer, giving one fixed-width
            ' line per point in the .dco file.
            temps = Space(85)
            StrFromTDPoint(Dpontslist.Item(p1), temps)

            fields.Add(temps)

        Next

        System.IO.File.WriteAllLines(project & ".dco", fields)


        generalParam.readparameters(p)
        ok = CreatePoints(LayersName("Designpointsnames"), p.dpn, p.dpe, p.dpc, p.Dpcr, p.Dpba, _
                 p.Dpcode, p.Dpoformat, nameson, eleon, p.Dmillim)
        ' The three layers from Designpointsnames on are switched on from the parameter flags only
        ' when CreatePoints succeeds and nameson comes back false; every other outcome, including
        ' an exception, turns all three off.
        If ok And Not nameson Then
            If p.dpn = 1 Then isLayerOn(LayersName("Designpointsnames")) = 1 _
            Else isLayerOn(LayersName("Designpointsnames")) = 0
            If p.dpe = 1 And Not eleon Then isLayerOn(LayersName("Designpointsele")) = 1 _
            Else isLayerOn(LayersName("Designpointsele")) = 0
            isLayerOn(LayersName("Designpointssymbols")) = 1

        Else

            For p1 = 0 To 2
                isLayerOn(LayersName("Designpointsnames") + p1) = 0
            Next
        End If


    Catch ex As Exception
        For k As Integer = 0 To 2
            isLayerOn(LayersName("Designpointsnames") + k) = 0
        Next
        g_AppLogger.Log("updateDesignpoints: " & ex.Message, 1)
    End Try

End Sub
Sub updateTopopoints()
    ' updates the topo points files and DXF files.
    ' the layer where the DXF file is saved is Topopointsnames,topopointsele,
    ' topopointssymbols .
    ' if the corrent layer is on. If not isLayerOn for
    ' those lauers are set to off.
    Dim p1 As Integer
    Dim ok As Boolean
    Dim p As GeneralParameters.Parameters
    Dim nameson As Boolean
    Dim eleon As Boolean
    Try
        Dim fields As New List(Of String)
        Dim temps As String

        ' Same flow as updateDesignpoints but for topo points, writing the .tco file and using the
        ' topo parameter fields.
        For p1 = 0 To Tpontslist.Count - 1
            temps = Space(85)
            StrFromTDPoint(Tpontslist.Item(p1), temps)
            fields.Add(temps)
        Next
        System.IO.File.WriteAllLines(project & ".tco", fields)

        generalParam.readparameters(p)

        g_AppLogger.Log("after tpointsnew ", 1)
        ok = CreatePoints(LayersName("Topopointsnames"), p.tpn, p.tpe, p.tpc, p.Tpcr, p.Tpba, p.Tpcode, p.Tpoformat, nameson, eleon, p.Tmillim)

        g_AppLogger.Log("after tpoints", 1)
        ' Same rule as for design points: the three layers from Topopointsnames on are set only
        ' after a successful CreatePoints with nameson false, and are otherwise all turned off.
        If ok And Not nameson Then
            If p.tpn = 1 Then isLayerOn(LayersName("Topopointsnames")) = 1 _
            Else isLayerOn(LayersName("Topopointsnames")) = 0

            If p.tpe = 1 And Not eleon Then isLayerOn(LayersName("Topopointsele")) = 1 _
            Else isLayerOn(LayersName("Topopointsele")) = 0
            isLayerOn(LayersName("Topopointssymbols")) = 1

        Else

            For p1 = 0 To 2

                isLayerOn(LayersName("Topopointsnames") + p1) = 0

            Next

        End If

    Catch ex As Exception
        For p1 = 0 To 2
            isLayerOn(LayersName("Topopointsnames") + p1) = 0
        Next
        g_AppLogger.Log("updateTopopoints: " & ex.Message, 1)
    End Try


End Sub
''' <summary>
''' Regenerates every layer marked in cil. When topo or design points have changed, the dependent
''' planes, breaklines and Centerline1 are marked first, but only for layers that are on, so the
''' later checks rebuild them.
''' </summary>
Sub UpdateLayers()

    'Calculate the new values  and the DXFs.
    'it is called from drawing will be deleted .
    ' It acts according to isLayerOn() values
    Dim pp As GeneralParameters.parameters
    generalParam.readparameters(pp)

    sectanychange = True
    d3viewanychange = True
    printstatus(convertstring("Creating layers...", pp.lang), 11)

    ' A visible bar keeps its value in percent. When hidden, it is reset to 0 and shown unless
    ' percent is 100 or the bar already holds one of the listed values.
    If ew.ProgressBar.Visible Then
        percent = ew.ProgressBar.Value
    ElseIf percent = 100 Then
    ElseIf ew.ProgressBar.Value <> 46 And ew.ProgressBar.Value <> 40 And _
    ew.ProgressBar.Value <> 55 And ew.ProgressBar.Value <> 27 And ew.ProgressBar.Value <> 93 And _
    ew.ProgressBar.Value <> 30 And ew.ProgressBar.Value <> 2 And ew.ProgressBar.Value <> 3 And ew.ProgressBar.Value <> 30 Then
        ew.ProgressBar.Value = 0
        ew.ProgressBar.Visible = True
    End If
    If cil(LayersName("Topopointsnames")) Then
        If isLayerOn(LayersName("topoplanes")) = 1 Then cil(LayersName("topoplanes")) = True
        If isLayerOn(LayersName("Topobreak")) = 1 Then cil(LayersName("Topobreak")) = True
        If isLayerOn(LayersName("Centerline1")) = 1 Then cil(LayersName("Centerline1")) = True


        updateTopopoints()
        ew.ProgressBar.Visible = True
        ' The bar moves to 2 after topo points (and to 3 after design points) unless it is already
        ' at one of the excluded values.
        If ew.ProgressBar.Value <> 46 And ew.ProgressBar.Value <> 40 And ew.ProgressBar.Value <> 55 Then
            ew.ProgressBar.Value = 2
            percent = 2
        End If

    End If
    If cil(LayersName("Designpointsnames")) Then

        If isLayerOn(LayersName("Designplanes")) = 1 Then cil(LayersName("Designplanes")) = True
        If isLayerOn(LayersName("Designbreak")) = 1 Then cil(LayersName("Designbreak")) = True
        If isLayerOn(LayersName("Centerline1")) = 1 Then cil(LayersName("Centerline1")) = True


        updateDesignpoints()
        ew.ProgressBar.Visible = True
        If ew.ProgressBar.Value <> 46 And ew.ProgressBar.Value <> 40 And _
            ew.ProgressBar.Value <> 55 And ew.ProgressBar.Value <> 30 Then
            ew.ProgressBar.Value = 3
            percent = 3
        End If


    End If

    ' Design planes and breaklines are rebuilt before the topo ones; each runs only if its cil
    ' flag is set, including flags set by the point blocks above.
    If cil(LayersName("Designplanes")) Then updateDesignplanes()
    If cil(LayersName("Designbreak")) Then
        updatebreak(LayersName("Designbreak"))
    End If
    If cil(LayersName("topoplanes")) Then updateTopoplanes()

    If cil(LayersName("Topobreak")) Then
        updatebreak(LayersName("Topobreak"))
    End If

    If ew.ProgressBar.Value = 55 Then

        ew.ProgressBar.Value = 65

    End If

    ' gchange is set after every rebuild so the drawing is treated as changed.
    gchange = True
    printstatus("", 0)

End Sub
''' <summary>
''' Unlike updateDesignplanes, this builds nameslist inline at its exact size and copies the height
''' unconditionally, including -5000, for every vertex of every plane in the list box.
''' </summary>
Sub updateTopoplanes()

    'called from Updatelayers,when the topoplanes isLayerOn.
    ' updates the height from the topo points 
    ' can be combined with updateDesignpoints,but accurace is importan.
    Select Case dosntload("tplanesA")
        Case True
            Exit Sub
    End Select
    Dim j As Integer
    Dim k As Integer
    Dim i As Integer
    Try

        NamesCount = Tpontslist.Count - 1
        ' Sized to Count, one spare slot past NamesCount, so no growth handler is needed.
        ReDim nameslist(Tpontslist.Count)

        For k = 0 To Tpontslist.Count - 1
            CoorFindFromList(Tpontslist.Item(k))
            nameslist(k) = findn
        Next
        Dim c As Integer = Tplanes.Planeslist.Items.Count - 1
        ew.ProgressBar.Visible = True
        For j = 0 To c

            For i = 1 To Planes(j).numberofcoor

                For k = 0 To NamesCount
                    If Planes(j).CoorName(i) = nameslist(k) Then
                        CoorFindFromList(Tpontslist.Item(k))
                        Planes(j).CoorH(i) = findh
                        Planes(j).Coorx(i) = findx
                        Planes(j).Coory(i) = findY

                        Exit For
                    End If
                Next

            Next

        Next
        ' Released only on success; after an exception, nameslist keeps this list.
        nameslist = Nothing
        If Not dosntload("tplanesA") Then
            Tplanes.update_plane(Tplanes.Planeslist.SelectedIndex, False)
        End If
        planeslayer()
        isLayerOn(LayersName("topoplanes")) = 1
        isLayerOn(LayersName("topodata")) = 1

    Catch ex As Exception
        g_AppLogger.Log("updateTopoplanes: " & ex.Message, 1)
    End Try


End Sub
''' <summary>
''' Sender 0 reads the .Tbl file and sender 1 the .dbl file into tbreak and tbreaknum. With any
''' other sender no file is opened, the first Input fails, and the handler leaves tbreaknum at 0.
''' </summary>
Sub LoadLines(ByVal sender As Short)
    'Loads data from the breaklines file (.Tbl or .Dbl) to arrays.
    On Error GoTo auela
    Select Case sender
        Case 0
            ' Comma decimals are converted to periods before Input parses the numbers.
            If DecimalComma Then ConvertFileCommatoPeriod(project + ".Tbl")
            FileClose(1)
            FileOpen(1, project + ".Tbl", OpenMode.Input)
        Case 1
            If DecimalComma Then ConvertFileCommatoPeriod(project + ".dbl")
            FileClose(1)
            FileOpen(1, project + ".dbl", OpenMode.Input)
    End Select
    Dim d As Object = 0
    ' Both last-point markers are reset to -5000.55 whenever lines are reloaded.
    tbreak_lastx = -5000.55
    tbreak_lasty = -5000.55
    Dim version As Single
    Dim i As Short
    Dim j As Short
    ' The layout is a version value, the line count, then for each line seven header values
    ' followed by numberofcoor groups of name, x, y, height and radius.
    Input(1, version)
    Input(1, tbreaknum)
    If tbreaknum > 0 Then ReDim tbreak(tbreaknum)
    For i = 1 To tbreaknum
        Input(1, tbreak(i).Main)
        Input(1, tbreak(i).Linetype)
        Input(1, tbreak(i).Linewidth)
        Input(1, tbreak(i).Linelayer)
        Input(1, tbreak(i).closed)
        Input(1, tbreak(i).BreakLine)
        Input(1, tbreak(i).numberofcoor)

        If tbreak(i).numberofcoor > 0 Then

            ReDim tbreak(i).CoorName(tbreak(i).numberofcoor)
            ReDim tbreak(i).Coorx(tbreak(i).numberofcoor)
            ReDim tbreak(i).Coory(tbreak(i).numberofcoor)
            ReDim tbreak(i).CoorH(tbreak(i).numberofcoor)
            ReDim tbreak(i).Coorrad(tbreak(i).numberofcoor)
            For j = 1 To tbreak(i).numberofcoor
                Input(1, tbreak(i).CoorName(j))
                Input(1, tbreak(i).Coorx(j))
                Input(1, tbreak(i).Coory(j))
                Input(1, tbreak(i).CoorH(j))
                Input(1, tbreak(i).Coorrad(j))
            Next

        End If
    Next
    FileClose(1)
    Exit Sub
' On failure tbreaknum is 0 so callers see no lines, though tbreak may hold partly read entries.
auela:
    FileClose(1)
    tbreaknum = 0
    g_AppLogger.Log("LoadLines: " & Err.Description, 1)
End Sub

End Module

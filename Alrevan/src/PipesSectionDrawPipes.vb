' Draws a longitudinal section of a cable route into the DXF text written on file 3. The drawing
' holds a labelled table frame, existing and design ground lines, manholes, pipe bundle lines,
' station annotations and crossing pipes. Drawing coordinates are x = chainage + xbase and y =
' level * sb1 - pipesbas, where sb1 = sca/sch and pipesbas is a datum derived from the lowest
' ground and invert levels. The routine rewrites several of the caller's ByRef arrays (stations,
' names, diameters, counts, types, inverts) and hands back pipesbas. Every label is a pText call
' that places the text, followed by a PrintLine(3, ...) that writes its string, and DXFINVB.l
' holds the current layer.
Partial Module PipesSectionDrawPipes
    Public Sub longCables(ByRef lg() As Single, ByRef g() As Single, ByRef num As Short, ByRef lg2() As Single, ByRef g2() As Single, ByRef num2 As Short, ByRef exact As Short, ByRef nam() As String, ByRef st() As Single, ByRef number() As Short, ByRef diameter() As Single, ByRef inlet() As Double, ByRef belet() As Single, ByRef Height5() As Single, ByRef nr2 As Short, ByRef dxf As Short, ByRef sca As Single, ByRef sch As Single, ByRef pipesbas As Object, ByRef xbase As Object, ByRef numCross As Short, ByRef cross_st() As Double, ByRef cross_il() As Double, ByRef cross_diameter() As Single, ByRef hebrew As Short, ByRef ID As String, ByRef BtypeA() As String, ByRef Length() As Single, ByRef wideA() As Single, ByRef PipeId As Integer, Optional ByRef fileDXFPath As String = "")

        ' Any runtime error jumps to Err_, which only resets i3 and returns, so a failure partway
        ' leaves a partly written section and raises no message.
        On Error GoTo Err_

        Dim az As Short
        Dim xf, xl As Single
        Dim si As Single
        Dim ystart, yend As Double
        Dim LayFi As String
        Dim Tl, xl1, yl As Object
        Dim SecondYpanel As Double
        Dim elevations As Single
        Dim wideT, SecondYpanelD, wideKM, ddt, Txk, mtip, Ddim As Double
        Dim CTL, Tu, de As Single
        Dim jj, jj1, m, ib, Aaa, azi As Short
        Dim sb1 As Single
        Dim Dall As Short
        Dim groundAtSt() As Object
        Dim DiamF, ManFact As String
        Dim base1 As Single
        Dim found As Short
        Dim o As Object
        Dim Xbef, Ybef As Single
        Dim tlx, PosPx As Object
        Dim stX As Object
        Dim fank(), hb(), deptman5() As Object
        Dim LayMan As String
        Dim sdi As Single
        Dim ixg, px As Double
        Dim W1 As Double
        Dim H1, D1, Hp As Single
        Dim mm, Rs As Object
        Dim sco(), xb1(), exa(), Del1() As Object
        Dim t1, x As String
        Dim TEXTHEIGHT As Single
        Dim xhb As Double
        Dim wf, tx As String
        Dim Sn2 As Object
        Dim LayTInvert As String
        Dim LayDesG As String
        Dim i3 As Object
        Dim Lbef1, Lbef2, Ldif, bl, q As Single
        Dim crossLevel As Object
        Dim hov As String

        ' Depth lines, manhole labels and names go on this captured Data layer name, whatever
        ' DXFINVB.l is switched to later.
        Dim layer_depth As String = pipelinesLayersList("Data").DxfName
        Dim GP As GeneralParameters.Parameters
        ' GP supplies the Show* switches tested when labelling crossings.
        GlobalParams.generalParam.readparameters(GP)
        '----------------------------------------

        If nr2 = 0 Then
            ' With no stations given, a two-station route is built: st(0) keeps its default 0,
            ' st(1) takes the last ground chainage lg(num), and the names become ID.1 and ID.2;
            ' nr2 changes for the caller too.
            nr2 = 1

            ReDim st(1)
            ReDim nam(1)
            ReDim BtypeA(1)
            ReDim wideA(1)
            ReDim Length(1)
            st(1) = lg(num)
            nam(0) = ID + ".1"
            nam(1) = ID + ".2"
        End If
        ' az ends as the last station whose chainage is within 0.2 of the range end xl from
        ' find_range; the loops that stop at az ignore stations past it.
        az = nr2
        find_range(lg, g, num, lg2, g2, num2, xf, xl)
        Do
            If st(az) <= xl + 0.2 Then
                Exit Do
            End If
            az -= 1
        Loop

        ' Text height is smaller for dxf = 0 with PipesCadVersion set; the same test chooses
        ' 0.7*si or 0.0015 vs 0.0025 for nearly every label below.
        If dxf = 0 And PipesCadVersion Then
            si = 0.0015 * sca
        Else
            si = 0.0025 * sca
        End If
        ' The frame starts 0.05*sca left of the first chainage, leaving room for the row titles
        ' drawn at xl1.
        ystart = xf - (0.05 * sca)
        yend = xl


        DXFINVB.l = pipelinesLayersList("Data").DxfName
        LayFi = pipelinesLayersList("Frame").DxfName
        ' Rows are Tl = 0.015*sca high, so frame lines fall at y = 0, -0.015, -0.03 ... -0.12
        ' times sca; SecondYpanel, SecondYpanelD and wideKM sit inside the ground, invert and
        ' chainage rows.
        Tl = 0.015 * sca
        xl1 = ystart + (0.003 * sca)
        yl = (-0.01 * sca)
        SecondYpanel = (-0.013 * sca)
        elevations = 0

        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3, 0, 0)
        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("רום קרקע")) 'GROUND LEVEL
        Else
            PrintLine(3, "GROUND LEVEL")
        End If

        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        wideT = -0.028 * sca
        ' Pipesx1 and Pipesy1 are module-level values set to the left end of the line under the
        ' ground-level row; this routine does not read them back.
        Pipesy1 = elevations
        Pipesx1 = ystart + xbase
        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("רום כסוי צנרת"))  'TOP LEVEL PIPELINE
        Else
            PrintLine(3, "TOP LEVEL PIPELINE")
        End If
        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)

        SecondYpanelD = (-0.043 * sca)
        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)

        If hebrew = 1 Then
            PrintLine(3, convert_text("רום תחתית צנרת")) 'INVERT LEVEL
        Else
            PrintLine(3, "INVERT LEVEL")
        End If

        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)

        wideKM = (-0.058 * sca)

        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)

        If hebrew = 1 Then
            PrintLine(3, convert_text("מרחק מסוכם")) 'CHAINAGE
        Else
            PrintLine(3, "CHAINAGE")
        End If
        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        ' ddt, Txk, mtip and Ddim each take the y of the title printed next, i.e. the DISTANCE,
        ' NUMBER/TYPE, MANHOLE TYPE and MANHOLE No. rows, where later loops write values.
        ddt = yl


        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("מרחק בין תאים"))  'DISTANCE
        Else
            PrintLine(3, "DISTANCE")
        End If
        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        Txk = yl

        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("כמות וסוג צנרת")) 'NUMBER/TYPE OF PIPE
        Else
            PrintLine(3, "NUMBER/TYPE OF PIPES")
        End If
        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        mtip = yl

        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("דגם התא"))  'MANHOLE TYPE
        Else
            PrintLine(3, "MANHOLE TYPE")
        End If
        yl -= Tl : elevations -= Tl
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        Ddim = yl

        pText(DXFINVB.l, xl1 + xbase, yl, si, 0, 3, dxf)
        If hebrew = 1 Then
            PrintLine(3, convert_text("מספר התא")) 'MANHOLE No.
        Else
            PrintLine(3, "MANHOLE No.")
        End If
        '------------path title
        elevations -= Tl
        ' Bottom frame line at -0.12*sca; the file path is printed one row lower, outside the
        ' frame.
        pkav(LayFi, ystart + xbase, elevations, yend + xbase, elevations, 3)
        If Not fileDXFPath = "" Then
            pText(DXFINVB.l, xl1 + xbase, yl - Tl - Tl, si, 0, 3, dxf)
            PrintLine(3, "File path:     " & fileDXFPath)
        End If
        pkav(LayFi, ystart + xbase, 0, ystart + xbase, elevations, 3)
        pkav(LayFi, xf + xbase, 0, xf + xbase, -0.093 * sca, 3)

        ' If the first station is within 1.2 text heights of the range start, no full border is
        ' drawn at xf; st(0) only gets a 0.003*sca tick on the bottom line.
        If Math.Abs(st(0) - xf) > 1.2 * si Then
            pkav(LayFi, xf + xbase, 0, xf + xbase, elevations, 3)
        Else
            pkav(LayFi, st(0) + xbase, elevations + 0.003 * sca, st(0) + xbase, elevations, 3)
        End If

        ' Right end: a full border at yend unless the last station is within 0.02*sca of it, in
        ' which case the station's own line and bottom tick are drawn instead.
        If Math.Abs(st(az) - yend) > 0.02 * sca Then
            pkav(LayFi, yend + xbase, 0, yend + xbase, elevations, 3)
        Else
            pkav(LayFi, st(az) + xbase, 0, st(az) + xbase, -0.093 * sca, 3)
            pkav(LayFi, st(az) + xbase, elevations + 0.003 * sca, st(az) + xbase, elevations, 3)

        End If
        ' From here si = 0.002*sca; CTL (half a text height) centres 90-degree labels on their
        ' chainage, Tu is the minimum gap between ground labels, and de is the minimum manhole top
        ' clearance above the invert.
        si = 0.002 * sca

        CTL = si / 2
        Tu = 2 * si
        de = 0.5
        ' pipesbas starts huge and drops to the lowest ground point (values at or below -5000 mark
        ' gaps and are skipped), design ground point or nonzero invert.
        pipesbas = 1000000000.0#

        For jj = 1 To num
            If g(jj) <= -5000 Then GoTo 11
            If g(jj) >= pipesbas Then GoTo 11
            pipesbas = g(jj)
11:     Next
        For jj = 1 To num2
            If g2(jj) <= -5000 Then GoTo 6
            If g2(jj) >= pipesbas Then GoTo 6
            pipesbas = g2(jj)
6:      Next

        ' ib is set only when an invert is lower than all levels checked before it; it picks the
        ' smaller 3-unit margin below the datum and later enables invert labels and pipe lines.
        If nr2 > 0 Then
            For jj = 0 To nr2
                If inlet(jj) = 0 Then GoTo 280
                If inlet(jj) >= pipesbas Then GoTo 280
                pipesbas = inlet(jj)
                ib = 1
280:        Next
        End If

        ' Example: lowest level 42.7 with no lower invert gives Int 42 - 7 = 35; with sca 1000 and
        ' sch 100, sb1 = 10 and pipesbas = 350, so ground 42.7 is drawn at y = 427 - 350 = 77.
        If ib <> 0 Then pipesbas = Int(CDbl(pipesbas)) - 3 Else pipesbas = Int(CDbl(pipesbas)) - 7
        sb1 = sca / sch
        pipesbas = pipesbas * sb1
        yl = (si)

        '-----------------------------Floating Level------------------
        ystart = xbase + lg(1)
        ' Datum triangle left of lg(1); its label Dall = pipesbas/sb1 is the datum in level units,
        ' rounded into a Short.
        pkav(DXFINVB.l, -6 * si + ystart, yl, -8 * si + ystart, yl, 3)
        pkav(DXFINVB.l, -8 * si + ystart, yl, -7 * si + ystart, 0, 3)
        pkav(DXFINVB.l, -7 * si + ystart, 0, -6 * si + ystart, yl, 3)


        pText(DXFINVB.l, -8 * si + ystart, si + 0.0015 * sca, si, 0, 3, dxf)
        Dall = pipesbas / sb1
        PrintLine(3, ns(Dall)) 'Level
        ' groundAtSt(m) takes the existing ground at the station, else the design ground; if
        ' neither covers it the entry stays empty and the station gets no ground label.
        ReDim groundAtSt(nr2)

        ' DiamF and ManFact are metre factors for the diameter and manhole size units, stored as
        ' strings and converted back implicitly when multiplied; any other unit leaves them unset.
        Select Case GetDiamUnitByPipeType(GlobalEnums.PipelineType.Cables, GlobalEnums.UnitType.PipeDiameter)
            Case "Mm"
                DiamF = CStr(0.001)
            Case "Cm"
                DiamF = CStr(0.01)
            Case "Inches"
                DiamF = CStr(0.0254)
        End Select

        Select Case GetDiamUnitByPipeType(GlobalEnums.PipelineType.Cables, GlobalEnums.UnitType.ManholeSize)
            Case "Mm"
                ManFact = CStr(0.001)
            Case "Cm"
                ManFact = CStr(0.01)
            Case "Inches"
                ManFact = CStr(0.0254)
        End Select

        For m = 0 To az

            OnLongp(lg, g, num, st(m), base1, found)

            If found Then
                groundAtSt(m) = base1
            Else
                OnLongp(lg2, g2, num2, st(m), base1, found)

                If found Then
                    groundAtSt(m) = base1
                End If
            End If

            If found Then


                If dxf = 0 And PipesCadVersion Then
                    pText(DXFINVB.l, CType(st(m) - CTL + xbase, Double), SecondYpanel, si * 0.7, 90, 3, dxf)
                Else
                    pText(DXFINVB.l, CType(st(m) - CTL + xbase, Double), SecondYpanel, si, 90, 3, dxf)
                End If

                PrintLine(3, makestring(base1))

            End If
        Next

        'draw existing(above) level

        DXFINVB.l = pipelinesLayersList("Existing_G.L.").DxfName

        ' exact = 0 draws the ground through its own points; otherwise straight through the ground
        ' levels at stations 0..az.
        If exact = 0 Then
            jj = 0
1:          jj = jj + 1
            If g(jj) = -5000 Then GoTo 5

            base1 = ((g(jj) * sb1) - pipesbas)


            ' o is a small state machine: 0 = no point held, 1 = one point buffered, 2 = polyline
            ' open. A polyline starts only when a second consecutive valid point arrives, so a
            ' lone point between gaps draws nothing.
            Select Case o
                Case 0
                    Xbef = lg(jj)
                    Ybef = base1
                    o = 1
                Case 1
                    Qstart(DXFINVB.l, 0)
                    vertex(DXFINVB.l, Xbef + xbase, Ybef, 0, 0)
                    vertex(DXFINVB.l, lg(jj) + xbase, base1, 0, 0)
                    o = 2
                Case 2
                    vertex(DXFINVB.l, lg(jj) + xbase, base1, 0, 0)
            End Select

            ' At the last point control falls into label 5, which closes the open polyline; the
            ' -5000 gap marker also lands there, ending the current piece and resetting o.
            If jj <> num Then GoTo 1
5:          If o = 2 Then qend(DXFINVB.l, 0)
            o = 0
            If jj <> num Then GoTo 1
        Else
            Qstart(DXFINVB.l, 0)
            For jj = 0 To az
                base1 = (groundAtSt(jj) * sb1 - pipesbas)
                vertex(DXFINVB.l, st(jj) + xbase, base1, 0, 0)
            Next

            qend(DXFINVB.l, 0)

        End If

        'draw floating level(design)
        If num2 > 1 Then

            ' Design ground uses the same routine on g2 and is drawn only when it has more than
            ' one point; it relies on o having been reset to 0 above.
            DXFINVB.l = pipelinesLayersList("Design_G.L.").DxfName
            jj = 0
14:         jj = jj + 1

            If g2(jj) = -5000 Then GoTo 16

            base1 = ((g2(jj) * sb1) - pipesbas)

            Select Case o
                Case 0
                    Xbef = lg2(jj)
                    Ybef = base1
                    o = 1
                Case 1
                    Qstart(DXFINVB.l, 0)
                    vertex(DXFINVB.l, Xbef + xbase, Ybef, 0, 0)
                    vertex(DXFINVB.l, lg2(jj) + xbase, base1, 0, 0)
                    o = 2
                Case 2
                    vertex(DXFINVB.l, lg2(jj) + xbase, base1, 0, 0)
            End Select

            If jj <> num2 Then GoTo 14
16:         If o = 2 Then qend(DXFINVB.l, 0)
            o = 0
            If jj <> num2 Then GoTo 14

        End If

        '------------------------------
        DXFINVB.l = pipelinesLayersList("Data").DxfName

        ' Without design ground, intermediate ground points are labelled: in each station interval
        ' a point is labelled when it is more than Tu past the last label and not beyond Tu before
        ' the next station. jj1 carries over, and a point past PosPx is retried in the next
        ' interval.
        If num2 = 0 Then
            jj1 = 1
            For jj = 0 To az - 1
                tlx = st(jj) + Tu
                PosPx = st(jj + 1) - Tu
                For jj1 = jj1 To num
                    If lg(jj1) > PosPx Then Exit For
                    If lg(jj1) > tlx Then
                        If dxf = 0 And PipesCadVersion Then


                            pText(DXFINVB.l, CType(lg(jj1) + xbase, Double), SecondYpanel, si * 0.7, 90, 3, dxf)

                        Else

                            pText(DXFINVB.l, CType(lg(jj1) + xbase, Double), SecondYpanel, si, 90, 3, dxf)

                        End If

                        PrintLine(3, makestring(g(jj1)))
                        tlx = lg(jj1) + Tu
                    End If
                Next jj1

            Next jj
        End If

        ' xf now holds the last labelled chainage; a station within 0.0065*sca of it is skipped,
        ' e.g. with sca 1000, stations 10.0 and 14.0 show only 10.0.
        xf = -5000
        For jj = 0 To az
            stX = st(jj) + xbase
            If st(jj) - xf > 0.0065 * sca Then
                If dxf = 0 And PipesCadVersion Then

                    pText(DXFINVB.l, CType(stX - CTL, Double), wideKM, si * 0.7, 90, 3, dxf)

                Else

                    pText(DXFINVB.l, CType(stX - CTL, Double), wideKM, si, 90, 3, dxf)

                End If

                PrintLine(3, Format(st(jj), "0.0"))
                xf = st(jj)
            End If
        Next jj

        ReDim fank(az)
        ReDim hb(nr2)
        ReDim deptman5(nr2)

        ' A trailing "-" or "+" is stripped from the caller's name and kept in fank; "+" (2) later
        ' suppresses the h= depth label.
        For m = 0 To az
            t1 = nam(m) : x = Right(t1, 1)
            If x = "-" Or x = "+" Then nam(m) = Left(t1, Len(t1) - 1)
            If x = "-" Then fank(m) = 1
            If x = "+" Then fank(m) = 2
        Next m

        LayMan = pipelinesLayersList("Manhole").DxfName

        For m = 0 To az
            ' An empty manhole type with a nonzero Length becomes "width/length".
            If BtypeA(m) = "" Then
                If Not Length(m) = 0 Then
                    BtypeA(m) = ns1(wideA(m)) & "/" & ns1(Length(m))
                End If
            End If
        Next m
        ' Aaa is still 0 here; deptman5 is the drawn manhole width in metres, e.g. Length 120 in
        ' Cm gives 1.2, and Length 0 falls back to 2.5 size units.
        For m = Aaa To az
            If Not nam(m) = "" And Not nam(m) = " " Then
                If Length(m) = 0 Then
                    deptman5(m) = 2.5 * ManFact
                Else
                    deptman5(m) = Length(m) * ManFact
                End If
            End If
        Next m

        ' A zero diameter or count, or an empty type, inherits the previous station's value, so
        ' values given only where they change carry downstream; the caller's arrays are rewritten.
        For m = Aaa + 1 To az
            If diameter(m) = 0 Then diameter(m) = diameter(m - 1)
            If number(m) = 0 Then number(m) = number(m - 1)
            If BtypeA(m) = "" Then BtypeA(m) = BtypeA(m - 1)
        Next m

        For m = 0 To az

            ' hb is the drawn height of the pipe bundle: sb1 * count / 2 * diameter in metres,
            ' e.g. sb1 10 with 4 pipes of 110 mm gives 10 * 2 * 0.11 = 2.2; a zero result falls
            ' back to 0.5.
            hb(m) = (sb1 * number(m) / 2 * diameter(m) * DiamF)

            If hb(m) = 0 Then hb(m) = 0.5
        Next m
        For m = 0 To az

            If st(m) < -0.1 Then GoTo 21

            ' Unnamed stations get only a line from the invert level down to -0.06*sca, with no
            ' manhole.
            If nam(m) = "" Or nam(m) = " " Then
                sdi = inlet(m) * sb1 - pipesbas
                ixg = st(m) + xbase
                pkav(layer_depth, ixg, sdi, ixg, -0.06 * sca, 3)
                GoTo 21
            End If

            ' A named station without an invert gets a line from ground down to -0.093*sca and no
            ' manhole.
            If inlet(m) = 0 Then
                sdi = groundAtSt(m) * sb1 - pipesbas
                ixg = st(m) + xbase
                pkav(layer_depth, ixg, sdi, ixg, -0.093 * sca, 3)
                GoTo 21
            End If

            ' W1 is the manhole top: ground plus belet/100, raised by de when it would sit less
            ' than 0.5 above the invert.
            W1 = (groundAtSt(m) + (ROADS.PortVal(belet(m)) * 0.01))
            If W1 - inlet(m) < de Then
                W1 = W1 + de
            End If




            ' The bottom D1 is the lower of invert - 0.5 and top - 2.6, and Hp = ground - bottom
            ' is the printed depth. Example: ground 50.0, belet 20 gives W1 50.2; invert 48.0
            ' keeps it; D1 = min(47.5, 47.6) = 47.5, so h=2.50.
            H1 = (inlet(m) - 0.5)

            D1 = W1 - 2.6
            If H1 < D1 Then D1 = H1

            Hp = groundAtSt(m) - D1

            D1 = (D1 * sb1 - pipesbas)

            ' The manhole is centred on the station, spanning px to ixg with width deptman5, and
            ' sits on a solid slab 0.2*sb1 thick below D1.
            ixg = st(m) + deptman5(m) / 2 + xbase
            px = ixg - deptman5(m)

            DXFDrawSolidLine(LayMan, ixg, D1, px, D1, ixg, D1 - 0.2 * sb1, px, D1 - 0.2 * sb1) 'manholes

            H1 = (W1 * sb1 - pipesbas)

            ' Outline: walls rise to 0.15*sb1 below the top, and a raised part between px+0.8 and
            ' px+1.7 reaches H1. These horizontal offsets are fixed drawing units, not scaled by
            ' the manhole width.
            Qstart(LayMan, 0)
            vertex(LayMan, px, D1, 0, 0)
            vertex(LayMan, px, H1 - (0.15 * sb1), 0, 0)
            vertex(LayMan, px + (0.4 * 2), H1 - (0.15 * sb1), 0, 0)
            vertex(LayMan, px + (0.4 * 2), H1, 0, 0)
            vertex(LayMan, px + 1.7, H1, 0, 0)
            vertex(LayMan, px + 1.7, H1 - (0.15 * sb1), 0, 0)
            vertex(LayMan, ixg, H1 - (0.15 * sb1), 0, 0)
            vertex(LayMan, ixg, D1, 0, 0)
            vertex(LayMan, px, D1, 0, 0)

            qend(LayMan, 0)


            ' Station line from the slab bottom down to -0.093*sca, plus a short tick just above
            ' the bottom frame line.
            pkav(layer_depth, st(m) + xbase, D1 - (0.2 * sb1), st(m) + xbase, -0.093 * sca, 3)
            pkav(layer_depth, st(m) + xbase, -0.12 * sca, st(m) + xbase, -0.117 * sca, 3)

            If fank(m) = 2 Then
                GoTo 20
            End If

            ' The h= label sits just above the datum line at y = si, rotated 90 degrees.
            If dxf = 0 And PipesCadVersion Then

                pText(layer_depth, CType(st(m) - CTL + xbase, Double), si, si * 0.7, 90, 3, dxf)

            Else

                pText(layer_depth, CType(st(m) - CTL + xbase, Double), si, si, 90, 3, dxf)

            End If

            PrintLine(3, "h=" & Format(Hp, "0.00"))
20:
21:     Next

        ' az and Aaa are trimmed to the last and first stations with a nonzero invert; these
        ' bounds also limit every later loop, including the naming loop.
        If ib <> 0 Then 'floating
            While Not inlet(az) <> 0 : az = az - 1 : End While
            Aaa = 0
            While Not inlet(Aaa) <> 0 : Aaa = Aaa + 1 : End While

            ' Ground points outside the invert span get their own level labels in the ground row.
            For jj = 1 To num
                If lg(jj) < st(Aaa) Or lg(jj) > st(az) Then
                    If dxf = 0 And PipesCadVersion Then

                        pText(DXFINVB.l, CType(lg(jj) + xbase, Double), SecondYpanel, si * 0.7, 90, 3, dxf)

                    Else

                        pText(DXFINVB.l, CType(lg(jj) + xbase, Double), SecondYpanel, si, 90, 3, dxf)

                    End If

                    PrintLine(3, makestring(g(jj)))
                End If
            Next jj

            For jj = Aaa To az

                ' A missing invert is interpolated from the previous station (already filled on
                ' the prior pass) and the next one with an invert. Rs times the chainage offset
                ' acts as a gradient, e.g. 48.0 at 0 to 47.0 at 50 gives -0.02, so chainage 30
                ' gets 47.4, written into the caller's inlet.
                If inlet(jj) = 0 Then
                    ib = jj - 1
                    mm = jj + 1
                    While inlet(mm) = 0
                        mm += 1
                    End While
                    Rs = polate(inlet(ib), inlet(mm), st(ib), st(mm))
                    inlet(jj) = inlet(ib) + Rs * (st(jj) - st(ib))
                End If
                If dxf = 0 And PipesCadVersion Then

                    pText(DXFINVB.l, CType(st(jj) - CTL + xbase, Double), SecondYpanelD, si * 0.7, 90, 3, dxf)

                Else

                    pText(DXFINVB.l, CType(st(jj) - CTL + xbase, Double), SecondYpanelD, si, 90, 3, dxf)

                End If

                PrintLine(3, makestring(inlet(jj)))
            Next jj

            DXFINVB.l = pipelinesLayersList("Pipe").DxfName

            ' Each segment runs from the downstream face of one manhole to the upstream face of
            ' the next: an invert line, and a top line hb(jj) above it that uses the downstream
            ' station's bundle height at both ends.
            For jj = Aaa + 1 To az
                ystart = st(jj - 1) + (deptman5(jj - 1) / 2) + xbase
                elevations = inlet(jj - 1) * sb1 - pipesbas
                yend = st(jj) - (deptman5(jj) / 2) + xbase
                H1 = inlet(jj) * sb1 - pipesbas
                pkav(DXFINVB.l, ystart, elevations, yend, H1, 3)
                pkav(DXFINVB.l, ystart, elevations + hb(jj), yend, H1 + hb(jj), 3)

            Next jj
        End If

        ReDim sco(nr2)
        ReDim xb1(nr2)
        ReDim exa(nr2)
        ReDim Del1(nr2)

        ' Named stations are compacted in order into xb1, exa, Del1 and sco, and az becomes their
        ' last index; names shift left by length*CTL to roughly centre them.
        azi = 0
        For jj = 0 To az
            If Not nam(jj) = "" And Not nam(jj) = " " Then
                xb1(azi) = st(jj)
                exa(azi) = diameter(jj)
                Del1(azi) = number(jj)
                sco(azi) = BtypeA(jj)
                stX = xb1(azi) + xbase
                If dxf = 0 And PipesCadVersion Then

                    pText(layer_depth, stX - (Len(nam(jj)) * CTL), Ddim, 0.0015 * sca, 0, 3, dxf)

                Else

                    pText(layer_depth, stX - (Len(nam(jj)) * CTL), Ddim, 0.0025 * sca, 0, 3, dxf)

                End If
                PrintLine(3, nam(jj))

                If dxf = 0 And PipesCadVersion Then

                    pText(layer_depth, stX - si, mtip, 0.0015 * sca, 0, 3, dxf)

                Else

                    pText(layer_depth, stX - si, mtip, 0.0025 * sca, 0, 3, dxf)

                End If

                PrintLine(3, sco(azi))
                azi += 1
            End If
        Next jj
        az = azi - 1

        If dxf = 0 And PipesCadVersion Then
            TEXTHEIGHT = (0.0015 * sca)



        Else
            TEXTHEIGHT = (0.003 * sca)

        End If

        DXFINVB.l = pipelinesLayersList("Data").DxfName
        '......................................................................................
        xf = xb1(0) + xbase
        For jj = 1 To az
            xl = xb1(jj) + xbase

            ' A segment is labelled only when its named stations are more than 0.02*sca apart and
            ' exa(jj) is nonzero; the upstream station's count and diameter are printed
            ' mid-segment, with phi2 used for the inch factor 0.0254.
            If (xl - xf > 0.02 * sca) And exa(jj) <> 0 Then
                xhb = (xf + xl) / 2 - 0.005 * sca
                If dxf = 0 Then
                    pText(DXFINVB.l, xhb - 1.5 * si, Txk, TEXTHEIGHT, 0, 3, dxf)
                    PrintLine(3, Del1(jj - 1))
                    If Math.Abs(CDbl(DiamF) - 0.0254) < 0.001 Then
                        phi2(exa(jj - 1), DXFINVB.l, xhb, Txk - (1.5 * si), TEXTHEIGHT, 0, 3, dxf)
                    Else
                        phi(exa(jj - 1), DXFINVB.l, xhb, Txk - (1.5 * si), TEXTHEIGHT, 0, 3, dxf)
                    End If
                Else
                    pText(DXFINVB.l, xhb - 4 * si, Txk, 0.003 * sca, 0, 3, dxf)
                    PrintLine(3, Del1(jj - 1))
                    If Math.Abs(CDbl(DiamF) - 0.0254) < 0.001 Then
                        phi2(exa(jj - 1), DXFINVB.l, xhb, Txk - (1 * si), TEXTHEIGHT, 0, 3, dxf)
                    Else
                        phi(exa(jj - 1), DXFINVB.l, xhb, Txk - (1 * si), TEXTHEIGHT, 0, 3, dxf)
                    End If
                End If
            End If
            xf = xl
        Next jj
        '.....................................................................................
        For jj = 1 To az

            ' The distance comes from chainages rounded to 0.1, so it matches the printed
            ' chainages: 12.34 and 45.67 give 45.7 - 12.3 = 33.4, not 33.3. Wide gaps get a
            ' horizontal label, narrower ones a rotated label, and gaps up to 0.003*sca get none.
            wf = Format(xb1(jj - 1), "0.0")
            tx = Format(xb1(jj), "0.0")
            Sn2 = ROADS.PortVal(tx) - ROADS.PortVal(wf)

            If Sn2 > 0.01 * sca Then

                pText(DXFINVB.l, CType(xb1(jj) - Sn2 / 2 - (0.005 * sca) + xbase, Double), ddt, TEXTHEIGHT, 0, 3, dxf)
                PrintLine(3, Format(Sn2, "0.0"))

            ElseIf Sn2 > 0.003 * sca Then
                If dxf = 0 And PipesCadVersion Then

                    pText(DXFINVB.l, CType(xb1(jj) - CTL + xbase, Double), ddt - si, si * 0.7, 90, 3, dxf)

                Else

                    pText(DXFINVB.l, CType(xb1(jj) - CTL + xbase, Double), ddt - si, si, 90, 3, dxf)

                End If

                PrintLine(3, Format(Sn2, "0.0"))
            End If
        Next jj

        'draw crossings

        DXFINVB.l = pipelinesLayersList("Cross").DxfName
        si = 0.0015 * sca
        LayDesG = pipelinesLayersList("Cross_st").DxfName ' Cross station
        LayTInvert = pipelinesLayersList("Cross_dia_IL").DxfName


        For i3 = 0 To numCross - 1

            Lbef1 = cross_st(i3)
            ' Ground at the crossing comes from either profile; if neither covers it, Exit For
            ' skips this and all remaining crossings.
            OnLongp(lg, g, num, Lbef1, Ldif, found)
            If found = False Then
                OnLongp(lg2, g2, num2, Lbef1, Ldif, found)
                If found = False Then Exit For
            End If
            Lbef2 = cross_il(i3)
            ' A missing crossing invert defaults to ground - 1 and a missing diameter to 0.2.
            If Lbef2 = 0 Then
                Lbef2 = Ldif - 1 'cross_il not exist
            End If
            bl = cross_diameter(i3)
            If bl = 0 Then
                bl = 0.2 'cross_diameter not exist, default = 20cm
            End If
            crossLevel = ((Lbef2 * sb1) - pipesbas)

            q = Lbef1
            ' The crossing pipe is an ellipse at its drawn invert level, scaled vertically by sb1.
            Ellipse(DXFINVB.l, q + xbase, crossLevel, bl, sb1, False)

            ' Each Show* switch hides its item when True; the leader from 2si to 15si above ground
            ' is drawn when at least one item is shown.
            If Not GP.ShowCrossDiameter Or Not GP.ShowCrossIL Or Not GP.ShowCrossType Or Not GP.ShowCrossStation Or Not GP.ShowCrossingPipe Then
                pkav(DXFINVB.l, q + xbase, Ldif * sb1 - pipesbas + (2 * si), q + xbase, Ldif * sb1 - pipesbas + (15 * si), 3)
            End If
            ystart = q + xbase - CTL


            If Not GP.ShowCrossDiameter Then
                phi(bl, DXFINVB.l, ystart, Ldif * sb1 - pipesbas + (2 * si), si, Math.PI / 2, 3, dxf)
            Else
                ' The hidden diameter still gets a pText with an empty PrintLine, keeping every
                ' pText paired with one string.
                pText(DXFINVB.l, ystart, Ldif * sb1 - pipesbas + (2 * si), si, 90, 3, dxf)
                PrintLine(3, "")
            End If

            If dxf = 0 And PipesCadVersion Then

                pText(LayTInvert, ystart, Ldif * sb1 - pipesbas + (6 * si), si * 0.7, 90, 3, dxf)

            Else
                pText(LayTInvert, ystart, Ldif * sb1 - pipesbas + (6 * si), si, 90, 3, dxf)
            End If


            If Not GP.ShowCrossIL Then
                PrintLine(3, "I.L. " & makestring(Lbef2))
            Else
                PrintLine(3, "")
            End If

            If dxf = 0 And PipesCadVersion Then
                pText(LayDesG, ystart + (2.2 * si), Ldif * sb1 - pipesbas + (4 * si), si * 0.7, 90, 3, dxf)
            Else

                pText(LayDesG, ystart + (2.2 * si), Ldif * sb1 - pipesbas + (4 * si), si, 90, 3, dxf)
            End If

            ' hov receives the crossing pipeline's name; the four branches combine it with the
            ' station per the two switches.
            GetPipeNameToDisplay(pipesdb, PipeId, cross_st(i3), cross_il(i3), hov)
            If Not hov = "" Then


                If Not GP.ShowCrossingPipe And Not GP.ShowCrossStation Then
                    PrintLine(3, "St.=" & makestring(cross_st(i3)) & " " & "Pipeline: " & hov)

                ElseIf Not GP.ShowCrossingPipe And GP.ShowCrossStation Then
                    PrintLine(3, " " & "Pipeline: " & hov)

                ElseIf GP.ShowCrossingPipe And Not GP.ShowCrossStation Then
                    PrintLine(3, "St.=" & makestring(cross_st(i3)))

                Else
                    PrintLine(3, "")
                End If
            Else
                If Not GP.ShowCrossStation Then
                    PrintLine(3, "St.=" & makestring(cross_st(i3)))
                Else
                    PrintLine(3, "")
                End If


            End If

            ' The dimension runs to the nearer of the named stations around the crossing, e.g.
            ' stations 0 and 50 with the crossing at 20 dimension 0 to 20. A crossing past the
            ' last named station gets none.
            For jj = 1 To az
                If q < xb1(jj) Then
                    If xb1(jj) - q < q - xb1(jj - 1) Then
                        dimension2(DXFINVB.l, q + xbase, xb1(jj) + xbase, crossLevel - (0.005 * sca), sca, dxf)
                    Else
                        dimension2(DXFINVB.l, xb1(jj - 1) + xbase, q + xbase, crossLevel - (0.005 * sca), sca, dxf)
                    End If
                    Exit For
                End If
            Next jj
        Next i3
        Exit Sub
' Error exit: i3 is reset and the routine returns without reporting.
Err_:
        i3 = 0
    End Sub

End Module

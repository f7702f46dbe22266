' Writes a road's center line and its numbered sheet frames as DXF entities appended to an
' existing output file, and returns 1 on success, 3 if the user aborts on an overlap warning, or 0
' on any runtime error. The center line points come from RoadCenterLine2.CenterLine2 and are
' checked for overlapping curves before anything is written. Each intersection point then adds a
' tangent, optional entry spiral, optional arc and optional exit spiral to one polyline. The
' frames are read from bordercor2.Border as groups of four corners, and the frame whose 1-based
' index equals number is hatched and placed on its own layer.
Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>
    ''' cx/cy hold four points per intersection point, so J advances by 4 per IP in both the overlap
    ''' check and the drawing loop. nIP is 1-based, and xIP, yIP, clo, r and clo2 are read from
    ''' index 1 or 2 up to nIP. Name2, ln2, sca and Road are not read here.
    ''' </summary>
    Function CLDXFFrame(ByVal Ip5() As String, ByVal xIP() As Double, ByVal yIP() As Double, ByVal clo() As Single, ByVal r() As Single, ByVal clo2() As Single, ByVal nIP As Short, ByVal Name1 As String, ByVal Name2 As String, ByVal ln1 As String, ByVal ln2 As String, ByVal sca As Single, ByVal Road As String, ByVal RoadName As String, ByVal number As Short) As Short
        On Error GoTo ErrL
        Dim X0 As Double
        Dim Y0 As Double

        Dim param0 As GeneralParameters.Parameters
        ' param0 is only used for its lang field, which picks the language of the warning text.
        GlobalParams.generalParam.readparameters(param0)

        Dim d As Object
        Dim e As Object
        Dim J As Object
        Dim X1 As Double
        Dim Y1 As Double
        Dim i As Short
        Dim dx As Double
        Dim dy As Double
        Dim I2 As Short
        Dim DIS As Double
        Dim LI6 As Short
        Dim dxR3 As Double
        Dim dyr4 As Double
        Dim KV1 As Object
        Dim KV2 As Object
        Dim BYY As Object
        Dim BY2 As Short
        Dim X2 As Double
        Dim Y2 As Double
        Dim XIU1 As Double
        Dim Y71 As Double
        Dim ROAF As Double
        Dim YOAF As Double
        Dim dR As Double
        Dim dR2 As Double
        Dim ang As Double
        Dim bulgb As Double
        Dim hypob As Double
        Dim Art As Single
        Dim AX3 As Single
        Dim DashLP As Short

        '***********Calculate Center Line Data**********
        Dim FSTAN2() As Double
        Dim TStan2() As Double
        Dim radius2() As Double
        Dim CurvType() As Short
        Dim lTot2() As Single
        Dim cx() As Double
        Dim cy() As Double
        Dim JPoint As Short
        JPoint = 0
        ' Fills the center line arrays, including cx/cy (key points), FSTAN2/TStan2 (used in the
        ' arc bulge) and CurvType (the spiral direction).
        RoadCenterLine2.CenterLine2(xIP, yIP, clo, r, clo2, FSTAN2, TStan2, radius2, CurvType, nIP, lTot2, cx, cy, JPoint)

        '*** Check for road overlap
        J = 1
        For i = 1 To nIP - 1
            dx = xIP(i) : dy = yIP(i)
            dxR3 = xIP(i + 1) : dyr4 = yIP(i + 1)
            ang = geom.alfa(dx, dy, dxR3, dyr4)
            ' dR and dR2 project the start and end of the straight part of this leg onto the
            ' IP-to-IP direction. If the end falls behind the start, the neighbouring curves
            ' overlap. For example, dR=12 and dR2=10 report a 2 m overlap.
            dR = (cx(J) - dx) * Math.Cos(ang) + (cy(J) - dy) * Math.Sin(ang)
            dR2 = (cx(J + 1) - dx) * Math.Cos(ang) + (cy(J + 1) - dy) * Math.Sin(ang)
            If (dR2 - dR) < -0.009 And PrintSect <> 2 Then
                d = MsgBox(MODULE11.convertstring("Road name", param0.lang) + " : " & RoadName & "  " & _
                                          GlobalStringFunctions.makestring(dR - dR2, False) & _
                        MODULE11.convertstring("M overlap between", param0.lang) + " " & Ip5(i) + ".." + Ip5(i + 1) & "," & Chr(13) &
                        MODULE11.convertstring("Press OK to continue or Cancel to Abort", param0.lang), _
                                          MsgBoxStyle.OkCancel, "Warning!")
                ' Cancel stops before either file is touched and returns 3. OK goes on to the next
                ' leg and then to drawing.
                If d = MsgBoxResult.Cancel Then
                    CLDXFFrame = 3
                    Exit Function
                End If
            End If
            J = J + 4
        Next i

        FileClose(5)

        FileClose(3)
        ' Append mode keeps whatever Name1 already holds. This routine adds the entities and then
        ' the closing ENDSEC/EOF markers.
        FileOpen(3, Name1, OpenMode.Append)
        J = 1

        DXFINVB.l = ln1
        ' One polyline on layer ln1 is opened here and takes every tangent, spiral and arc vertex
        ' until qend.
        RoadLayout.Qstart(DXFINVB.l, 0)

        For i = 2 To nIP
            J = J + 1
            X0 = cx(J - 1)
            Y0 = cy(J - 1)
            X1 = cx(J)
            Y1 = cy(J)
            ' Writes the straight part of the leg: cx(J-1)..cx(J), which is cx(1)..cx(2) for the
            ' first IP.
            Call RoadLayout.vertex(DXFINVB.l, X0, Y0, Art, 0)
            Call RoadLayout.vertex(DXFINVB.l, X1, Y1, Art, 0)
            J = J + 1
            ''* curve a
            If clo(i) <> 0 Then Call RoadCenterLine.cloto(DXFINVB.l, cx(J - 1), cy(J - 1), xIP(i), yIP(i), clo(i), r(i), CurvType(i), 0)
            ''* curve b
            J = J + 1
            If r(i) <> 0 Then
                bulgb = RoadEXTRAC.dalfa(cx(J - 1), cy(J - 1), FSTAN2(i), TStan2(i), cx(J), cy(J))
                ' A DXF vertex bulge is the tangent of a quarter of the arc's included angle, so
                ' the arc from cx(J-1) to cx(J) is drawn by this one vertex.
                hypob = Math.Tan(bulgb / 4)

                RoadLayout.vertexb(DXFINVB.l, cx(J - 1), cy(J - 1), 0, hypob)
            End If

            ''* curve c
            J = J + 1
            If clo2(i) <> 0 Then

                ' The vertex at the start of the exit spiral is written before cloto2, which gets
                ' the opposite curve direction (-CurvType).
                RoadLayout.vertex(DXFINVB.l, cx(J - 1), cy(J - 1), Art, 0)
                RoadCenterLine.cloto2(DXFINVB.l, cx(J), cy(J), xIP(i), yIP(i), clo2(i), r(i), -CurvType(i), 0)

            End If
        Next i

        RoadLayout.qend(DXFINVB.l, 0)

        ' Each frame i owns corners i*4 to i*4+3 in bordercor2.Border. The selected frame goes on
        ' FrameName1, and all others go on FrameName0.
        For i = 0 To bordercor2.Border.cnt - 1

            If i + 1 = number Then
                DXFINVB.l = "FrameName1"
                RoadLayout.Qstart(DXFINVB.l, 0)
            Else
                DXFINVB.l = "FrameName0"

                RoadLayout.Qstart(DXFINVB.l, 0)

            End If

            For I2 = i * 4 To i * 4 + 3
                Call PrintLine(3, "0")
                Call PrintLine(3, "VERTEX")
                Call PrintLine(3, "8")
                Call PrintLine(3, DXFINVB.l)
                Call PrintLine(3, "10")
                Call PrintLine(3, bordercor2.Border.X(I2))
                Call PrintLine(3, "20")
                Call PrintLine(3, bordercor2.Border.Y(I2))
                Call PrintLine(3, "30")
                Call PrintLine(3, "0")
            Next I2

            ' The first corner is repeated so that the frame outline closes before SEQEND.
            Call PrintLine(3, "0")
            Call PrintLine(3, "VERTEX")
            Call PrintLine(3, "8")
            Call PrintLine(3, DXFINVB.l)
            Call PrintLine(3, "10")
            Call PrintLine(3, bordercor2.Border.X(i * 4))
            Call PrintLine(3, "20")
            Call PrintLine(3, bordercor2.Border.Y(i * 4))
            Call PrintLine(3, "30")
            Call PrintLine(3, "0")
            Call PrintLine(3, "0")
            Call PrintLine(3, "SEQEND")

            ' KV1/KV2 give the edge the hatch starts from, and BYY/BY2 give the edges the hatch
            ' lines are clipped against. Only the first frame can swap them, depending on
            ' KivunRishon.
            If i = 0 Then
                If KivunRishon = 1 Then
                    KV1 = 2
                    KV2 = 3
                    BYY = 1
                    BY2 = 0
                Else
                    KV1 = 3
                    KV2 = 2
                    BYY = 0
                    BY2 = 1
                End If
            Else
                KV1 = 2
                KV2 = 3
                BYY = 1
                BY2 = 0
            End If
            If i + 1 = number Then

                DIS = geom.dist(bordercor2.Border.X(i * 4 + KV1), bordercor2.Border.Y(i * 4 + KV1), bordercor2.Border.X(i * 4 + KV2), bordercor2.Border.Y(i * 4 + KV2))
                AX3 = geom.alfa(bordercor2.Border.X(i * 4 + KV1), bordercor2.Border.Y(i * 4 + KV1), bordercor2.Border.X(i * 4 + KV2), bordercor2.Border.Y(i * 4 + KV2))

                ' Hatch lines start every 15 units along edge KV1-KV2. Each one is a 1000-unit ray
                ' at angle AX3+0.78-pi, clipped to edge KV1-BYY or, failing that, edge BYY-BY2,
                ' and drawn with kav1.
                For I2 = 1 To Int(DIS / 15)
                    geom.PointOnLine(e, bordercor2.Border.X(i * 4 + KV1), bordercor2.Border.Y(i * 4 + KV1), bordercor2.Border.X(i * 4 + KV2), bordercor2.Border.Y(i * 4 + KV2), I2 * 15, X0, Y0)
                    X1 = X0 + 1000 * Math.Cos(AX3 + 0.78 - 3.14159265359)
                    Y1 = Y0 + 1000 * Math.Sin(AX3 + 0.78 - 3.14159265359)
                    RoadEXTRAC.LineLine2(X0, Y0, X1, Y1, bordercor2.Border.X(i * 4 + KV1), bordercor2.Border.Y(i * 4 + KV1), bordercor2.Border.X(i * 4 + BYY), bordercor2.Border.Y(i * 4 + BYY), X2, Y2, LI6)
                    If LI6 = 1 Then
                        geom.PointOnLine(LI6, X0, Y0, X1, Y1, X2, XIU1, Y71)
                    Else
                        RoadEXTRAC.LineLine2(X0, Y0, X1, Y1, bordercor2.Border.X(i * 4 + BYY), bordercor2.Border.Y(i * 4 + BYY), bordercor2.Border.X(i * 4 + BY2), bordercor2.Border.Y(i * 4 + BY2), X2, Y2, LI6)
                        If LI6 = 1 Then geom.PointOnLine(LI6, X0, Y0, X1, Y1, X2, XIU1, Y71)
                    End If
                    RoadLayout.kav1(DXFINVB.l, X0, Y0, XIU1, Y71, 0, 0)
                Next I2
                ' After the loop, I2 is Int(DIS/15)+1, so DashLP is the leftover length. With
                ' DIS=100, lines fall at 15..90 and DashLP=10.
                DashLP = DIS - (I2 - 1) * 15
                DIS = geom.dist(bordercor2.Border.X(i * 4 + KV2), bordercor2.Border.Y(i * 4 + KV2), bordercor2.Border.X(i * 4 + BY2), bordercor2.Border.Y(i * 4 + BY2))
                For I2 = 1 To Int(DIS / 15)
                    ' Subtracting DashLP keeps the 15-unit spacing round the corner. With
                    ' DashLP=10, the first line on edge KV2-BY2 sits 5 units from KV2, so it is
                    ' 10+5=15 units from the last line on the first edge.
                    geom.PointOnLine(e, bordercor2.Border.X(i * 4 + KV2), bordercor2.Border.Y(i * 4 + KV2), bordercor2.Border.X(i * 4 + BY2), bordercor2.Border.Y(i * 4 + BY2), I2 * 15 - DashLP, X0, Y0)
                    X1 = X0 + 1000 * Math.Cos(AX3 + 0.78 - 3.14159265359)
                    Y1 = Y0 + 1000 * Math.Sin(AX3 + 0.78 - 3.14159265359)
                    RoadEXTRAC.LineLine2(X0, Y0, X1, Y1, bordercor2.Border.X(i * 4 + BYY), bordercor2.Border.Y(i * 4 + BYY), bordercor2.Border.X(i * 4 + BY2), bordercor2.Border.Y(i * 4 + BY2), X2, Y2, LI6)
                    If LI6 = 1 Then geom.PointOnLine(LI6, X0, Y0, X1, Y1, X2, XIU1, Y71)
                    RoadLayout.kav1(DXFINVB.l, X0, Y0, XIU1, Y71, 0, 0)
                Next I2

            End If
        Next i

        '*********Draw rectangle centers and Text************
        For i = 0 To bordercor2.Border.cnt - 1
            If i + 1 = number Then
                DXFINVB.l = "FrameName1"
            Else
                DXFINVB.l = "FrameName0"
            End If

            ' The label point is the crossing of the diagonals corner0-corner2 and
            ' corner3-corner1, which is the frame's center.
            RoadEXTRAC.LineLine2(bordercor2.Border.X((i + 1) * 4 - 4), bordercor2.Border.Y((i + 1) * 4 - 4), bordercor2.Border.X((i + 1) * 4 - 2), bordercor2.Border.Y((i + 1) * 4 - 2), bordercor2.Border.X((i + 1) * 4 - 1), bordercor2.Border.Y((i + 1) * 4 - 1), bordercor2.Border.X((i + 1) * 4 - 3), bordercor2.Border.Y((i + 1) * 4 - 3), X2, Y2, LI6)
            geom.PointOnLine(LI6, bordercor2.Border.X((i + 1) * 4 - 4), bordercor2.Border.Y((i + 1) * 4 - 4), bordercor2.Border.X((i + 1) * 4 - 2), bordercor2.Border.Y((i + 1) * 4 - 2), X2, ROAF, YOAF)

            Call PrintLine(3, "0")
            Call PrintLine(3, "TEXT")
            Call PrintLine(3, "8")
            Call PrintLine(3, DXFINVB.l)
            Call PrintLine(3, "10")
            Call PrintLine(3, ROAF)
            Call PrintLine(3, "20")
            Call PrintLine(3, YOAF)
            Call PrintLine(3, "30")
            Call PrintLine(3, 0)
            Call PrintLine(3, "11")
            Call PrintLine(3, ROAF)
            Call PrintLine(3, "21")
            Call PrintLine(3, YOAF)
            Call PrintLine(3, "31")
            Call PrintLine(3, 0)
            ' Group 72=1 and 73=2 center the text horizontally and vertically on the 11/21
            ' alignment point, which is why that point repeats the insertion point.
            Call PrintLine(3, "72")
            Call PrintLine(3, 1)
            Call PrintLine(3, "73")
            Call PrintLine(3, 2)


            Call PrintLine(3, "40")
            ' The text height scales with the frame scale: with sscale 500, 30/(1000/500) gives 15
            ' drawing units.
            Call PrintLine(3, 30 / (1000 / bordercor2.Border.sscale))
            Call PrintLine(3, "50")
            Call PrintLine(3, 0)

            Call PrintLine(3, "1")
            ' The label text is the 1-based frame number, matching the number argument that picks
            ' the highlighted frame.
            Call PrintLine(3, i + 1)
        Next i

        Call PrintLine(3, "0")
        ' These records end the DXF section and the file. They are written once, after both frame
        ' loops.
        Call PrintLine(3, "ENDSEC")
        Call PrintLine(3, "0")
        Call PrintLine(3, "EOF")
        FileClose(3)

        CLDXFFrame = 1

        Exit Function

ErrL:
        ' Any runtime error closes the output file and returns 0. Entities already written stay in
        ' Name1 without the closing ENDSEC/EOF.
        FileClose(3)
        CLDXFFrame = 0

    End Function

End Module

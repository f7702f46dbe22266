' Draws a longitudinal section between the start and end points into the DXF file longQ.dxf,
' opened as file number 3. LineSect first samples the ground profile along that line, and the
' samples are thinned into flen/tfl. Design and structure profiles come either from the first road
' returned by Ramps whose lines RampSect3 finds on this section line, or, when Exist is set, from
' GetSect at station1. The extremes of all profiles set the datum and the top of the drawing, and
' kav1, TextS and Write21 then emit the grid, the baseline rows and the labels. Every routine
' writes to file 3, so the header, then the entities, then ENDSEC/EOF must be written in that
' order.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Module ROADS
	
	''' <summary>
	''' sca scales all drawing sizes and sch is the vertical scale; elevations are drawn at sca/sch
	''' drawing units per unit. Exist selects where the design and structure profiles come from.
	''' </summary>
	Public Sub QuickSectionAll(ByRef station1 As Single, ByRef Exist As Boolean, ByRef leftx As Single, ByRef rightx As Single, ByRef xstart As Double, ByRef ystart As Double, ByRef xend As Double, ByRef yend As Double, ByRef xt() As Double, ByRef yt() As Double, ByRef Zt() As Single, ByRef t1() As Integer, ByRef t2() As Integer, ByRef t3() As Integer, ByVal sca As Single, ByVal sch As Single, ByRef dxf As Short, Optional ByRef Factor1 As Single = 0)
        ' On any runtime error, control jumps to err_, which closes file 3 and returns without
        ' writing ENDSEC or EOF.
        On Error GoTo err_
        Dim gp As GeneralParameters.Parameters
        Dim d As Object
        Dim k, l As String
        Dim y, z As Object
        Dim momo, k2 As Object
        Dim gc, gd, gf, gg As Object
        Dim zHebrew As Object
        Dim planeMode As Object
        Dim ssut As Object
        Dim gl As Object
        Dim m As Object
        Dim g As Object
        Dim ddd As Object
        Dim trm As String
        Dim d0, j As Short
        Dim qq As Integer
        Dim I1, endx As Short
        Dim roj As Single
        Dim x1, y1, x2, y2 As Double
        Dim dx, xp, dxL, dyL, ya As Double
        Dim i3 As Single
        Dim exist0 As Boolean
        Dim end0 As Short
        Dim hm As Short
        Dim nc As Short
        Dim nho As Short
        Dim Lp As Short
        Dim ho(), au() As Single
        Dim gk, km As Single
        Dim chain(), elev() As Single
        Dim len0 As Short
        Dim zyl(), bz() As Single
        Dim nzy As Short
        Dim zyr(), bz1() As Single
        Dim en As Short
        Dim NumOfRoads As Short
        Dim tlines() As RoadEXTRAC.Rline
        Dim n5 As Short
        Dim zz As Boolean
        Dim ly As Short
        Dim hl(80), hr(80), hl1(80), hr1(80) As Single
        Dim ll(80), ll1(80) As Short

        GlobalParams.generalParam.readparameters(gp)

        Dim flen(100), tfl(100) As Single
        Dim ff As Short
        Dim strsect() As String

        Dim roadL As Single
        ' The straight length of the section line sets the chainage grid spacing, and RampSect3
        ' also receives it.
        roadL = dist(xstart, ystart, xend, yend)
        Dim sca0 As Single
        ' sca0 converts an elevation into a drawing y. For example, sca 1000 and sch 100 give 10
        ' drawing units per unit of height.
        sca0 = sca / sch
        ' Any handle still open on number 3 is closed before reopening, and Output mode starts the
        ' file empty.
        FileClose(3)
        FileOpen(3, AppPath & "\longQ.dxf", OpenMode.Output)
        PrintLine(3, "0")
        PrintLine(3, "SECTION")
        PrintLine(3, "2")
        PrintLine(3, "ENTITIES")
        ' LineSect fills chain and elev and returns their count in len0. The drawing is produced
        ' only when it returns more than one sample.
        LineSect(xt, yt, Zt, t1, t2, t3, xstart, ystart, xend, yend, chain, elev, len0, 1, 0, 1, 0)
        'len0 = length of profile
        'chain = chainage
        'elev = elevation at each chainage
        If len0 > 1 Then
            z = elev(1)
            ' Each stored elevation is divided by 100 and lh is added. flen(1) is never assigned,
            ' so the first point keeps chainage 0.
            tfl(1) = z / 100 + lh
            ff = 1
            ' The text "-99999.99" marks a sample with no value. The first point is then zeroed
            ' and ff is reset to 0, so the next accepted point overwrites slot 1.
            If CStr(tfl(1)) = "-99999.99" Then tfl(1) = 0 : ff = 0
            For d0 = 2 To len0
                ' A sample is kept only if its chainage differs from the last kept one and either
                ' the chainage moves more than 0.5 or the raw elevation moves more than 20. For
                ' example, with the last kept point at 10.0/12000, a sample at 10.3/12010 is
                ' dropped, while one at 10.3/12025 is kept.
                If (Abs(chain(d0) - y) > 0.5 Or Abs(elev(d0) - z) > 20) And chain(d0) <> y Then
                    y = chain(d0)
                    z = elev(d0)
                    If CStr(z / 100 + lh) <> "-99999.99" Then
                        ff = ff + 1
                        ' flen and tfl grow together, with 100 spare slots, so their indices stay
                        ' paired.
                        If (UBound(flen)) < ff Then
                            ReDim Preserve flen(ff + 100)
                            ReDim Preserve tfl(ff + 100)
                        End If
                        flen(ff) = y
                        tfl(ff) = z / 100 + lh
                    End If
                End If
            Next d0

            ' momo and k2 start as the extreme sentinels for the minimum and maximum elevation. If
            ' they never move, the drawing block is skipped.
            momo = 100000
            k2 = -momo
            For j = 1 To ff
                If tfl(j) < momo Then momo = tfl(j)
                If tfl(j) > k2 Then k2 = tfl(j)
            Next j

            If Not Exist Then
                Ramps(strsect, NumOfRoads)

                For d0 = 1 To NumOfRoads
                    'ελεγχος αν υπαρχει ράμπα
                    RampSLines(strsect(d0), 1, tlines, n5, zz)
                    ' When RampSLines reports zz, the routine leaves at once after closing the
                    ' file, without ENDSEC or EOF.
                    If zz Then FileClose(3) : Exit Sub
                    If RampSect3(tlines, n5, xstart, ystart, xend, yend, roadL, zyl, bz, nzy, 0) Then
                        Dim r1 As RoadEXTRAC.Rline
                        r1 = tlines(1)
                        x1 = r1.points(1).X
                        y1 = r1.points(1).Y
                        x2 = r1.points(r1.num).X
                        y2 = r1.points(r1.num).Y

                        If dist(x1, y1, x2, y2) < 0.1 Then exist0 = True
                        For j = 1 To nzy
                            If bz(j) < momo Then momo = bz(j)
                            If bz(j) > k2 Then k2 = bz(j)
                        Next j
                        end0 = 1
                    End If
                    RampSLines(strsect(d0), 2, tlines, n5, False)
                    If RampSect3(tlines, n5, xstart, ystart, xend, yend, roadL, zyr, bz1, en, 0) Then
                        For j = 1 To en
                            If bz1(j) < momo Then momo = bz1(j)
                            If bz1(j) > k2 Then k2 = bz1(j)
                        Next j
                        hm = 1
                    End If
                    If end0 = 1 Or hm = 1 Then Exit For
                Next d0
            Else
                Ramps(strsect, NumOfRoads)
                ' d0 = 1 makes the later loop over the remaining roads start at the second road.
                d0 = 1

                ' Side 1 of the section at station1 becomes the design profile and side 0 becomes
                ' the structure profile. Entries where both arrays are zero are skipped, and each
                ' offset is shifted by leftx.
                GetSect(1, station1, hl, hr, "", ll, ly)
                For qq = 0 To 80
                    If hl(qq) <> 0 Or hr(qq) <> 0 Then
                        nzy = nzy + 1
                        ReDim Preserve zyl(nzy)
                        ReDim Preserve bz(nzy)
                        zyl(nzy) = hl(qq) - leftx
                        bz(nzy) = hr(qq)
                    End If
                Next qq

                GetSect(0, station1, hl1, hr1, "", ll1, ly)
                For qq = 0 To 80
                    If hl1(qq) <> 0 Or hr1(qq) <> 0 Then
                        en = en + 1
                        ReDim Preserve zyr(en)
                        ReDim Preserve bz1(en)
                        zyr(en) = hl1(qq) - leftx
                        bz1(en) = hr1(qq)
                    End If
                Next qq
                end0 = 1
                hm = 1
            End If
            If momo = 100000 Then

            Else
                ' The top is rounded up to the next integer and the bottom is set 5 units lower
                ' and rounded down. For example, a min of 123.4 and a max of 130.2 become 118 and
                ' 131.
                k2 = Int(CDbl(k2)) + 1
                momo = Int(CDbl(momo - 5))
                Dim zk As Single
                ' zk is the datum's drawing y. Subtracting it places the datum at y = 0.
                zk = momo * sca0
                Dim k1 As Double
                ' k1 is the drawing height plus 1 and is passed to Write21 for the structure rows.
                k1 = k2 * sca0 - zk + 1
                Dim ct() As Single
                ' ct holds the ground elevation at every hundredth of chainage, indexed by
                ' chainage*100. Values between kept points are filled linearly, using the ddd from
                ' polate as the step per index.
                ReDim ct(CInt(flen(ff) * 100 + 1))
                Dim kz, pl As Integer
                kz = CInt(flen(1) * 100)
                z = tfl(1)
                qq = 0
                For j = 2 To ff
                    pl = CInt(flen(j) * 100)
                    g = tfl(j)
                    ddd = polate(z, g, kz, pl)
                    ' qq carries on from the previous segment's end, so each shared index is
                    ' written twice and the later segment's value stands.
                    For qq = qq To pl
                        ct(qq) = z + ddd * (qq - kz)
                    Next qq
                    kz = pl
                    z = g
                Next j

                Dim fs As Single
                Dim fww As Single
                ' Text height, row height gl and character width all scale with sca. When dxf is 0
                ' the text height and character width are enlarged by half.
                fs = 0.0023 * sca
                gl = 0.015 * sca
                fww = 0.002 * sca
                If dxf = 0 Then
                    fs = fs * 1.5
                    fww = fww * 1.5
                End If

                x2 = flen(ff)
                i3 = 0.003 * sca
                DXFINVB.l = "Datum"
                dx = -0.01 * sca
                xp = i3

                ' These three lines form a small triangle marking the datum at the left, labelled
                ' with the datum elevation.
                kav1(DXFINVB.l, dx, xp, dx + 2 * i3, xp, 0, 0)
                kav1(DXFINVB.l, dx + 2 * i3, xp, dx + i3, xp - i3, 0, 0)
                kav1(DXFINVB.l, dx + i3, xp - i3, dx, xp, 0, 0)
                TextS(DXFINVB.l, dx, xp + 0.001 * sca, fs, 0)
                PrintLine(3, ns1(momo))
                DXFINVB.l = "grid"

                ' The grid interval depends on the vertical scale. For example, sch 100 gives an
                ' interval of 1, and sch 200 gives 5.
                If sch < 60 Then
                    ssut = 0.5
                ElseIf sch < 130 Then
                    ssut = 1
                ElseIf sch < 260 Then
                    ssut = 5
                Else
                    ssut = 10
                End If

                ' For intervals under 5, labels run every 2*ssut from momo+2*ssut. Otherwise the
                ' first label is the first multiple above the datum and the top is rounded to the
                ' nearest multiple: momo 118 with ssut 5 gives Int(23.6+1.3)*5 = 120, and k2 131
                ' becomes 130.
                If ssut < 5 Then
                    I1 = momo + 2 * ssut
                    endx = 2 * ssut
                Else
                    I1 = Int(momo / ssut + 1.3) * ssut
                    endx = ssut
                    k2 = Int(k2 / ssut + 0.5) * ssut
                End If
                If I1 <> k2 Then
                    y1 = 2 * fs
                    y2 = (k2 - momo) * sca0
                    ' The chainage grid spacing is 25 below a length of 800, 50 below 1800, and
                    ' 100 otherwise.
                    If roadL < 800 Then
                        roj = 25
                    ElseIf roadL < 1800 Then
                        roj = 50
                    Else
                        roj = 100
                    End If
                    ' Vertical grid lines run from just above the chainage text to the top, each
                    ' labelled with its chainage at y = 0.
                    For dx = 0 To x2 Step roj
                        kav1(DXFINVB.l, dx, y1, dx, y2, 0, 0)
                        trm = ns1(dx)
                        Text2(DXFINVB.l, dx, 0, dx, fs, fs, 0, trm, 0, 0, "", 0)
                    Next dx

                    For j = I1 To k2 Step endx
                        m = j * sca0 - zk
                        TextS(DXFINVB.l, -0.01 * sca, m - fs / 2, fs, 0)
                        PrintLine(3, ns1(j))
                    Next j
                    If ssut < 5 Then
                        I1 = momo + ssut
                    End If
                    ' For small intervals the horizontal lines start one interval above the datum,
                    ' which is twice as dense as the labels.
                    For xp = I1 To k2 Step ssut
                        y1 = xp * sca0 - zk
                        kav1(DXFINVB.l, 0, y1, x2, y1, 0, 0)
                    Next xp
                End If

                ' The rows below the profile start with Ground at -0.013*sca. Each later row sits
                ' 2*gl lower, and its text row is gl below that.
                DXFINVB.l = "BaseLines"
                x1 = -0.03 * sca
                y1 = 0
                y2 = -0.013 * sca
                x2 = flen(ff)
                kav1(DXFINVB.l, x1, 0, x2, 0, 0, 0)
                dxL = x1 + 0.003 * sca
                dyL = -0.0085 * sca
                l = "Ground"
                k = "Ground-TXT"
                Write21(k, l, flen, tfl, ff, y2, y2 - gl, sca0, zk, fww, leftx, True, 0, 0)
                ' kz and pl are the first and last ct indices. dikurR receives them with ct and
                ' each profile and returns gk and km.
                kz = CInt(flen(1) * 100)
                pl = CInt(flen(ff) * 100)

                If end0 <> 0 Then
                    y2 = y2 - 2 * gl
                    l = "Design_" & RoadUserName(strsect(d0))
                    k = "Design-TXT_" & RoadUserName(strsect(d0))
                    TSECT1.dikurR(kz, pl, ct, zyl, bz, nzy, gk, km, 0, 0)
                    gc = gk
                    gd = km
                    Write21(k, l, zyl, bz, nzy, y2, y2 - gl, sca0, zk, fww, leftx, False, 3, sca)
                End If
                If nho <> 0 Then
                    y2 = -0.013 * sca - 2 * gl
                    l = "Design_Planes"
                    k = "Design-TXT_Planes"
                    If planeMode = 0 Then
                        Dim gol1(), gol2() As Single
                        ReDim gol1(nho + 2)
                        ReDim gol2(nho + 2)

                        j = 0
                        If ho(1) = ho(2) And au(1) = au(2) Then au(1) = ct(CInt(ho(1) * 100))
                        If ho(nho - 1) = ho(nho) And au(nho - 1) = au(nho) Then au(nho) = ct(CInt(ho(nho) * 100))
                        Do
                            Lp = 0
                            For j = j + 1 To nho
                                If nc <> 0 Then
                                    Lp = Lp + 1
                                    gol1(Lp) = ho(j)
                                    gol2(Lp) = ct(CInt(ho(j) * 100))
                                End If
                                Lp = Lp + 1
                                gol1(Lp) = ho(j)
                                gol2(Lp) = au(j)
                                If ho(j) - ho(j - 1) < 1 Or ho(j + 1) - ho(j) < 1 Or nc = 1 Then
                                    nc = 0
                                Else
                                    nc = 1
                                    Lp = Lp + 1
                                    gol1(Lp) = ho(j)
                                    gol2(Lp) = ct(CInt(ho(j) * 100))
                                    Exit For
                                End If
                            Next j
                            TSECT1.dikurR(kz, pl, ct, gol1, gol2, Lp, gk, km, 0, 0)
                            gc = gc + gk
                            gd = gd + km
                            Write21(k, l, gol1, gol2, Lp, y2, y2 - gl, sca0, zk, fww, leftx, False, 3, sca)
                            end0 = 1
                        Loop While j < nho
                    Else
                        TSECT1.dikurR(kz, pl, ct, ho, au, nho, gk, km, 0, 0)
                        gc = gc + gk
                        gd = gd + km
                        Write21(k, l, ho, au, nho, y2, y2 - gl, sca0, zk, fww, leftx, False, 0, 0)
                        end0 = 1
                    End If
                End If
                If hm <> 0 Then
                    y2 = y2 - 2 * gl
                    l = "Structure_" & RoadUserName(strsect(d0))
                    k = "Structure-TXT_" & RoadUserName(strsect(d0))
                    TSECT1.dikurR(kz, pl, ct, zyr, bz1, en, gk, km, 0, 0)
                    gf = gk
                    gg = km
                    Write21(k, l, zyr, bz1, en, y2, y2 - gl, sca0, zk, fww, leftx, False, k1, sca)
                End If
                ' Roads after the first matching one are also checked, and any design or structure
                ' line they have is added as a further row. y2 restarts at the Ground row level
                ' for each road.
                For d0 = d0 + 1 To NumOfRoads
                    y2 = -0.013 * sca
                    RampSLines(strsect(d0), 1, tlines, n5, False)
                    If RampSect3(tlines, n5, xstart, ystart, xend, yend, roadL, zyl, bz, nzy, 0) Then
                        y2 = y2 - 2 * gl
                        l = "Design_" & RoadUserName(strsect(d0))
                        k = "Design-TXT_" & RoadUserName(strsect(d0))
                        TSECT1.dikurR(kz, pl, ct, zyl, bz, nzy, gk, km, 0, 0)
                        gc = gc + gk
                        gd = gd + km
                        Write21(k, l, zyl, bz, nzy, y2, y2 - gl, sca0, zk, fww, leftx, False, 3, sca)
                        end0 = 1
                    End If
                    RampSLines(strsect(d0), 2, tlines, n5, False)
                    ' en is reset before each structure lookup.
                    en = 0
                    If RampSect3(tlines, n5, xstart, ystart, xend, yend, roadL, zyr, bz1, en, 0) Then
                        y2 = y2 - 2 * gl
                        l = "Structure_" & RoadUserName(strsect(d0))
                        k = "Structure-TXT_" & RoadUserName(strsect(d0))
                        TSECT1.dikurR(kz, pl, ct, zyr, bz1, en, gk, km, 0, 0)
                        gf = gf + gk
                        gg = gg + km
                        Write21(k, l, zyr, bz1, en, y2, y2 - gl, sca0, zk, fww, leftx, False, k1, sca)
                        hm = 1
                    End If
                Next d0
                ' The row titles use the Base-TXT layer, moving down one row height each time.
                k = "Base-TXT"
                TextS(k, dxL, dyL, fs, 0)

                If zHebrew Then
                    PrintLine(3, Convert_text2("גובה   "))
                Else
                    PrintLine(3, convertstring("ELEVATION", gp.lang))
                End If
                ' Each title is followed by a separator line across the full width at the same
                ' step.
                dyL = dyL - gl
                y1 = y1 - gl
                kav1(DXFINVB.l, x1, y1, x2, y1, 0, 0)
                TextS(k, dxL, dyL, fs, 0)
                If zHebrew Then
                    PrintLine(3, Convert_text2("היסט     "))
                Else
                    PrintLine(3, convertstring("OFFSET", gp.lang))
                End If
                dyL = dyL - gl
                y1 = y1 - gl
                kav1(DXFINVB.l, x1, y1, x2, y1, 0, 0)
                kav1(DXFINVB.l, x1, y1, x2, y1, 0, 0)
                ' The vertical lines at x = 0, at the left margin and at the end chainage close
                ' the frame of the rows.
                kav1(DXFINVB.l, 0, 0, 0, y1, 0, 0)
                kav1(DXFINVB.l, x1, 0, x1, y1, 0, 0)
                kav1(DXFINVB.l, x2, 0, x2, y1, 0, 0)

                ' When any design or structure row was drawn, an extra left column labelled
                ' EXISTING G.L. is boxed beside the rows.
                If end0 = 1 Or hm = 1 Then
                    dx = x1 - 0.03 * sca
                    ya = -0.0085 * sca
                    kav1(DXFINVB.l, dx, 0, dx, y1, 0, 0)
                    TextS(k, -0.057 * sca, ya, fs, 0)
                    PrintLine(3, "EXISTING G.L.")
                    xp = -0.03 * sca
                    kav1(DXFINVB.l, dx, xp, x1, xp, 0, 0)
                    kav1(DXFINVB.l, dx, 0, x1, 0, 0, 0)
                End If

                ' end0 and hm are Short flags here, so Or is the bitwise operator; any nonzero
                ' flag moves the title left.
                If end0 Or hm Then
                    TextS("SECTION", -0.057 * sca, dyL, fs, 0)
                Else
                    TextS("SECTION", dxL, dyL, fs, 0)
                End If

                ' The title shows the start and end coordinates as formatted by makestring.
                trm = "  [" & makestring(xstart, False) & ", " & makestring(ystart, False) & "] - [" & makestring(xend, False) & ", " & makestring(yend, False) & "]"

                If zHebrew Then
                    PrintLine(3, "  " & trm & Convert_text2("חתך "))
                Else
                    PrintLine(3, convertstring("SECTION", gp.lang) & trm)
                End If

                ' With dxf nonzero, the scale text is right-aligned at the end chainage, using
                ' Len*fww as its estimated width. Otherwise only a short underline is drawn.
                If dxf <> 0 Then
                    trm = "1:" & ns1(sch) & "/1:" & ns1(sca)
                    TextS("SECTION", x2 - Len(trm) * fww, dyL, fs, 0)
                    PrintLine(3, trm)
                Else
                    kav1("SECTION", x1, dyL - 0.5 * fs, x1 + fs, dyL - 0.5 * fs, 0, 0)
                End If

            End If

            ' The DXF entities section and the file are terminated here, but only when a profile
            ' with more than one sample was found.
            PrintLine(3, "0")
            PrintLine(3, "ENDSEC")
            PrintLine(3, "0")
            PrintLine(3, "EOF")

            FileClose(3)
        End If
        Exit Sub
err_:
        ' The error path discards the error and closes the file, so the caller gets no indication
        ' of failure.
        d = 0
        FileClose(3)
    End Sub

End Module

' Builds an earthworks grid over a rotated rectangle laid on the project's base height grid,
' writes it as DXF layer files, and also draws earthworks contours. CreateGridDxf reads the form
' and opens one append file per layer. It then calls creategrid, closes each file with an
' ENDSEC/EOF trailer, and can build a text volume report through grid_report. creategrid opens the
' base-grid record file as unit 10, fills the module array e_w through Cut_Fill, then walks the
' grid nodes and cells, sampling levels, writing labels and collecting per-cell cut and fill into
' volarea. EarthworksContourCreate opens per-interval layer files and hands the grid to LinesDraw,
' which emits each segment through kav.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module earthworkgrid
	''' <summary>
	''' Indices 0 to 4 of the contour sublayers ordered by interval, largest first; filled by
	''' EarthworksContourCreate and read by kav, so a contour goes to the coarsest sublayer whose
	''' interval fits it.
	''' </summary>
	Dim sorted(4) As Short
	''' <summary>
	''' Marker for an absent design level in base-grid units; Cut_Fill sets it to -31000 and
	''' DesLevel compares against it, so DesLevel depends on Cut_Fill having run first (before that
	''' it holds 0).
	''' </summary>
	Private lh1 As Integer
	''' <summary>
	''' Base-grid cells per earthworks cell, xst*yst/(di*dj), set by creategrid before any Cut_Fill1
	''' call; e.g. 10 by 10 steps on a 2 by 2 base grid give 25.
	''' </summary>
	Private numa As Short
	''' <summary>
	''' Design minus topo per base-grid node in the file's hundredths units, indexed (column, row);
	''' filled by Cut_Fill, and 0 where either level is missing.
	''' </summary>
	Private e_w(,) As Integer
	''' <summary>
	''' Drawing scale LinesDraw uses to size contour labels, set by EarthworksContourCreate.
	''' </summary>
	Private sca As Single
	''' <summary>
	''' Contour interval in level units, copied from EarthworksContourCreate's intervals argument
	''' and read by LinesDraw.
	''' </summary>
	Private dH As Single
	' The contour value kav labelled last on the current row; LinesDraw clears it on each row.
	Private lastlabel As Object

    ''' <summary>
    ''' Draws a plus sign centred on the local point (u,v) of a frame with origin (x1,y1) turned by
    ''' alfa1, each arm reaching 1.5*d either side, as two makeline calls on layer. Returns True
    ''' once both lines are written; any error jumps to the handler and the function returns its
    ''' default False, which creategrid uses to leave a corner unmarked and try it again.
    ''' </summary>
    Public Function cross1(ByRef x1 As Object, ByRef y1 As Object, ByRef u As Object, ByRef v As Object, ByRef d As Object, ByRef alfa1 As Object, ByRef layer As String, Optional ByRef color As Short = 0) As Boolean
        Dim ul, vl, ur, vr, ulr As Object
        Dim ply, plx As Object
        Dim ply1, plx1 As Object
        Const gama = 1.5
        On Error GoTo cross1Err
        ' ur/vr are the x ends of the horizontal arm and ul/vl the y ends of the vertical arm;
        ' e.g. d=2 at u=10 gives x from 7 to 13.
        ur = u - d * gama
        vr = u + d * gama
        ul = v - d * gama
        vl = v + d * gama
        ' Each end is mapped from the local frame to drawing coordinates by trans2a before its
        ' line is written.
        trans2a(x1, y1, ur, v, alfa1, plx, ply)
        trans2a(x1, y1, vr, v, alfa1, plx1, ply1)
        makeline(plx, ply, plx1, ply1, layer, color)

        trans2a(x1, y1, u, ul, alfa1, plx, ply)
        trans2a(x1, y1, u, vl, alfa1, plx1, ply1)
        makeline(plx, ply, plx1, ply1, layer, color)
        Return True
cross1Err:
        ulr = 0

    End Function
    ''' <summary>
    ''' Loads every base-grid node record from unit 10 into e_w as design minus topo, and marks with
    ''' '*' each node that has a design level but no topo level. Records are read row by row, j
    ''' outer and i inner, with record number g starting at 1; this matches DesLevel's formula
    ''' yrow*(Nx+1)+xcol+1. Unit 10 must already be open, and unit 2 must be open for the '*' texts.
    ''' </summary>
    Public Sub Cut_Fill(ByRef ew(,) As Integer, ByRef layer1 As String, ByRef styles() As String)
        Dim g As Integer
        Dim frame As two_longs
        Dim sm As Boolean
        Dim i, j As Integer
        Dim errflag As Object
        On Error GoTo Cut_FillEror

        ' The 10 spare columns and rows leave room for the m+1 and WA+1 lookups Cut_Fill1 makes at
        ' the far edges of the grid.
        ReDim e_w(Nx + 10, ny + 10)
        ' Set here, before creategrid makes any DesLevel call, as the value DesLevel uses for a
        ' missing design level.
        lh1 = -31000
        For j = 0 To ny
            For i = 0 To Nx
                g = g + 1
                FileGet(10, frame, g)
                ' first_number is the topo value and second_number the design value; values at or
                ' below -25100 mean the level is missing.
                If frame.first_number > -25100 Then
                    ' Positive means design above topo and negative means design below it; e.g.
                    ' topo 1250 and design 1180 give -70.
                    e_w(i, j) = frame.second_number - frame.first_number
                Else
                    ' Topo missing but design present: the node keeps 0 in e_w and gets a '*' text
                    ' at its drawing position.
                    If frame.second_number > -25100 Then
                        sm = True
                        Dim x As Double = lx + i * di
                        Dim y As Double = ly + j * dj
                        ' The style lookup key is the layer string with its five-character LAYER
                        ' prefix removed.
                        makerotgridtext(x, y, di, 0, "*", layer1, 2, styles(Mid(layer1, 6)), 1)
                    End If
                End If
            Next i
        Next j
        ' The warning is shown once, after the whole grid has been scanned.
        If sm Then MsgBox("Parts of project earhtworks are out of TOPO range" & vbCr & Space(16) & "This parts are marked by '*'", MsgBoxStyle.OkOnly, AppVerName)

        Exit Sub
' Any error ends the load silently, leaving e_w filled only up to the failing record.
Cut_FillEror:

        errflag = 0

    End Sub


    ''' <summary>
    ''' Estimates cut and fill for a quadrilateral given by four drawing points by averaging the e_w
    ''' values of every base-grid node inside it. It needs e_w filled by Cut_Fill and numa set by
    ''' creategrid. When d is nonzero it also places one signed difference label and cross on the
    ''' corner 1 to 2 edge and one on the corner 1 to 4 edge, each at the first node where e_w
    ''' changes between zero and nonzero.
    ''' </summary>
    Public Sub Cut_Fill1(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef x4 As Double, ByRef y4 As Double, ByRef cut As Double, ByRef Fill As Double, ByRef styles() As String, Optional ByRef al As Double = 0, Optional ByRef d As Single = 0, Optional ByRef layer As String = "", Optional ByRef layer4 As String = "", Optional ByRef layer5 As String = "")
        Dim mini, nm, maxi, nn As Integer
        Dim side(5) As Double
        Dim COORDG(5) As Double
        Dim gridrange(,) As Boolean
        Dim i, j As Double
        Dim pointcount As Object
        Dim sumcut1, sumfill1 As Integer
        Dim t1, t2, t4 As Single
        Dim m, WA, j1, m1, m2, st, M6 As Object
        Dim alfa As Object
        Dim mpsx, mpsy As Double
        Dim X5, y2y4 As Double
        Dim tstr As String
        Dim Y1Y3, y1y4 As Object
        Dim tx, ty As Object
        Dim errflag As Object
        On Error GoTo Cut_FillEror_Handler
        cut = 0
        Fill = 0

        ' Corners become fractional base-grid coordinates: side holds columns and COORDG rows;
        ' e.g. x1=1012 with lx=1000 and di=4 gives 3.
        side(1) = (x1 - lx) / di
        COORDG(1) = (y1 - ly) / dj
        side(2) = (x2 - lx) / di
        COORDG(2) = (y2 - ly) / dj
        side(3) = (x3 - lx) / di
        COORDG(3) = (y3 - ly) / dj
        side(4) = (x4 - lx) / di
        COORDG(4) = (y4 - ly) / dj 'initialize the array for 4 points
        ' The repeated first point closes the polygon for rangeP2's edge loop.
        side(5) = side(1)
        COORDG(5) = COORDG(1) 'last is first
        ' rangeP2 returns the node bounding box and a flag array marking nodes inside the polygon
        ' by the even-odd rule.
        rangeP2(side, COORDG, 5, mini, nm, maxi, nn, gridrange)
        For j = nm To nn
            For i = mini To maxi
                ' Nodes outside the base grid are skipped before the flag lookup.
                If i >= 0 And i <= Nx And j >= 0 And j <= ny Then
                    If gridrange(i, j) = True Then
                        pointcount += 1

                        ' Positive differences (design above topo) collect in sumcut1 and feed
                        ' Fill below; negative ones collect as magnitudes in sumfill1 and feed
                        ' cut.
                        If e_w(i, j) > 0 Then
                            'positive
                            sumcut1 = sumcut1 + e_w(i, j)
                        ElseIf e_w(i, j) < 0 Then
                            'negative
                            sumfill1 = sumfill1 - e_w(i, j)
                        End If

                    End If
                End If
            Next i

        Next j

        ' No nonzero difference inside: both volumes stay 0 and the label pass is skipped. This
        ' also keeps the division by pointcount from running on an empty sample.
        If sumcut1 = 0 And sumfill1 = 0 Then
            cut = 0
            Fill = 0

            Exit Sub
        End If
        ' Average difference per sampled node times the cell area numa*di*dj, with /100 turning
        ' hundredths into level units; e.g. 25 nodes inside, numa=25, di=dj=1 and sumfill1=5000
        ' give cut = 1*1*1*5000/100 = 50.
        cut = (numa / pointcount) * di * dj * sumfill1 / 100
        Fill = (numa / pointcount) * di * dj * sumcut1 / 100

        ' creategrid passes d=0 and so gets volumes only; the labels are made only for callers
        ' that pass a text height.
        If d = 0 Then Exit Sub
        ' Edge angle in degrees for the text rotation; al stays in radians for trans2a and cross1.
        alfa = al * 180 / 3.14159265359
        ' Walk along the first edge column by column, with j1 holding the previous node's
        ' difference.
        j1 = e_w(side(1), COORDG(1))
        For i = side(1) + 1 To side(2)
            ' j is the edge line's row at column i, so e_w is sampled on the edge itself.
            j = inter(side(1), COORDG(1), side(2), COORDG(2), i)
            m2 = e_w(i, j)

            ' The difference turns nonzero after a zero stretch; only the first change on this
            ' edge is labelled, because both branches end with Exit For.
            If j1 = 0 And m2 <> 0 Then  'change from zero--calculate the intersection
                mpsx = lx + i * di
                mpsy = ly + j * dj
                ' PointOffset takes the node's drawing position and returns its foot (X5,y2y4) on
                ' the corner 1 to 2 line, where the label goes.
                geom.PointOffset(x1, y1, x2, y2, mpsx, mpsy, X5, y2y4)
                j1 = m2
                t1 = Contours2.distanceA(x1, y1, X5, y2y4)
                t2 = Contours2.distanceA(x2, y2, X5, y2y4)
                t4 = Contours2.distanceA(x4, y4, X5, y2y4)
                ' Changes within 1 drawing unit of corners 1, 2 or 4 get no label.
                If Not (t1 < 1 Or t2 < 1 Or t4 < 1) Then
                    ' Bilinear interpolation of e_w at the fractional position (i,j): first along
                    ' x on rows WA and WA+1, then along y between those two results.
                    m = Int(i)
                    WA = Int(j)
                    j1 = e_w(m, WA)
                    m1 = e_w(m + 1, WA)
                    m2 = e_w(m, WA + 1)
                    st = e_w(m + 1, WA + 1)
                    m1 = inter(m, j1, m + 1, m1, i)
                    M6 = inter(m, m2, m + 1, st, i)
                    m2 = inter(WA, m1, WA + 1, M6, j)
                    ' Hundredths back to level units; positive values get an explicit plus sign.
                    tstr = GlobalStringFunctions.makestring(m2 / 100, False)
                    If m2 > 0 Then tstr = "+" & tstr
                    ' The text is moved left by its estimated width (0.7*d per character plus
                    ' 1.2*d) and up by 0.15*d in the edge's frame; e.g. '+1.25' with d=2 moves
                    ' left by 9.4.
                    Y1Y3 = -Len(tstr) * d * 0.7 - 1.2 * d
                    y1y4 = 0.15 * d
                    trans2a(X5, y2y4, Y1Y3, y1y4, al, tx, ty)
                    ' Positive values go to the slot 5 file on layer4 and the rest to the slot 7
                    ' file on layer5, the same split creategrid uses for positive and negative
                    ' texts.
                    If m2 > 0 Then
                        makerotgridtext(tx, ty, d, alfa, tstr, layer4, 5, styles(Mid(layer4, 6)), 2)
                    Else
                        makerotgridtext(tx, ty, d, alfa, tstr, layer5, 7, styles(Mid(layer5, 6)), 2)
                    End If
                    ' With u=v=0 the cross is centred on the edge point itself.
                    cross1(X5, y2y4, 0, 0, d, al, layer, 2)
                End If
                Exit For

            ElseIf j1 <> 0 And m2 = 0 Then
                mpsx = lx + (i - 1) * di
                ' i steps back so the interpolation below works at that previous column; the Exit
                ' For that follows keeps the changed counter from driving the loop.
                i = i - 1
                mpsy = ly + j * dj
                geom.PointOffset(x1, y1, x2, y2, mpsx, mpsy, X5, y2y4)
                t1 = Contours2.distanceA(x1, y1, X5, y2y4)
                t2 = Contours2.distanceA(x2, y2, X5, y2y4)
                t4 = Contours2.distanceA(x4, y4, X5, y2y4)
                If Not (t1 < 1 Or t2 < 1 Or t4 < 1) Then
                    m = Int(i)
                    WA = Int(j)
                    j1 = e_w(m, WA)
                    m1 = e_w(m + 1, WA)
                    m2 = e_w(m, WA + 1)
                    st = e_w(m + 1, WA + 1)
                    m1 = inter(m, j1, m + 1, m1, i)
                    M6 = inter(m, m2, m + 1, st, i)
                    m2 = inter(WA, m1, WA + 1, M6, j)
                    tstr = GlobalStringFunctions.makestring(m2 / 100, False)
                    If m2 > 0 Then tstr = "+" & tstr
                    Y1Y3 = -Len(tstr) * d * 0.7 - 1.2 * d
                    y1y4 = 0.15 * d
                    trans2a(X5, y2y4, Y1Y3, y1y4, al, tx, ty)
                    If m2 > 0 Then
                        makerotgridtext(tx, ty, d, alfa, tstr, layer4, 5, styles(Mid(layer4, 6)), 2)
                    Else
                        makerotgridtext(tx, ty, d, alfa, tstr, layer5, 7, styles(Mid(layer5, 6)), 2)
                    End If
                    cross1(X5, y2y4, 0, 0, d, al, layer, 2)
                End If
                Exit For
            End If


            ' The current difference becomes the previous one for the next column.
            j1 = m2

        Next i


        ' The same search along the corner 1 to 4 edge, row by row, with the edge's column found
        ' from the row.
        j1 = e_w(side(1), COORDG(1))
        For j = COORDG(1) + 1 To COORDG(4)
            ' i is the edge line's column at row j.
            i = inter(COORDG(1), side(1), COORDG(4), side(4), j)
            m2 = e_w(i, j)
            If j1 = 0 And m2 <> 0 Then
                mpsx = lx + i * di
                mpsy = ly + j * dj
                geom.PointOffset(x1, y1, x4, y4, mpsx, mpsy, X5, y2y4)

                j1 = m2

                t1 = Contours2.distanceA(x1, y1, X5, y2y4)
                t2 = Contours2.distanceA(x2, y2, X5, y2y4)
                t4 = Contours2.distanceA(x4, y4, X5, y2y4)
                ' Unlike the first edge, a change near a corner here ends the whole routine.
                If t1 < 1 Or t2 < 1 Or t4 < 1 Then
                    Exit Sub
                End If
                m = Int(i)
                WA = Int(j)
                j1 = e_w(m, WA)
                m1 = e_w(m + 1, WA)
                m2 = e_w(m, WA + 1)
                st = e_w(m + 1, WA + 1)
                m1 = inter(m, j1, m + 1, m1, i)
                M6 = inter(m, m2, m + 1, st, i)
                m2 = inter(WA, m1, WA + 1, M6, j)
                tstr = GlobalStringFunctions.makestring(m2 / 100, False)
                If m2 > 0 Then tstr = "+" & tstr
                Y1Y3 = -Len(tstr) * d * 0.7 - 1.2 * d
                y1y4 = 0.15 * d
                trans2a(X5, y2y4, Y1Y3, y1y4, al, tx, ty)
                If m2 > 0 Then
                    makerotgridtext(tx, ty, d, alfa, tstr, layer4, 5, styles(Mid(layer4, 6)), 2)
                Else
                    makerotgridtext(tx, ty, d, alfa, tstr, layer5, 7, styles(Mid(layer5, 6)), 2)
                End If
                cross1(X5, y2y4, 0, 0, d, al, layer, 2)
                Exit For
            ElseIf j1 <> 0 And m2 = 0 Then
                mpsx = lx + i * di
                mpsy = ly + (j - 1) * dj
                ' Step back to the last nonzero row.
                j = j - 1
                geom.PointOffset(x1, y1, x4, y4, mpsx, mpsy, X5, y2y4)
                t1 = Contours2.distanceA(x1, y1, X5, y2y4)
                t2 = Contours2.distanceA(x2, y2, X5, y2y4)
                t4 = Contours2.distanceA(x4, y4, X5, y2y4)
                If t1 < 1 Or t2 < 1 Or t4 < 1 Then
                    Exit Sub
                End If
                m = Int(i)
                WA = Int(j)
                j1 = e_w(m, WA)
                m1 = e_w(m + 1, WA)
                m2 = e_w(m, WA + 1)
                st = e_w(m + 1, WA + 1)
                m1 = inter(m, j1, m + 1, m1, i)
                M6 = inter(m, m2, m + 1, st, i)
                m2 = inter(WA, m1, WA + 1, M6, j)
                tstr = GlobalStringFunctions.makestring(m2 / 100, False)
                If m2 > 0 Then tstr = "+" & tstr
                Y1Y3 = -Len(tstr) * d * 0.7 - 1.2 * d
                y1y4 = 0.15 * d
                trans2a(X5, y2y4, Y1Y3, y1y4, al, tx, ty)
                If m2 > 0 Then
                    makerotgridtext(tx, ty, d, alfa, tstr, layer4, 5, styles(Mid(layer4, 6)), 2)
                Else
                    makerotgridtext(tx, ty, d, alfa, tstr, layer5, 7, styles(Mid(layer5, 6)), 2)
                End If

                cross1(X5, y2y4, 0, 0, d, al, layer, 2)
                Exit For
            End If


            j1 = m2

        Next j
        Exit Sub

' A subscript error (9) while i or j is negative resumes at the next statement, so the edge scan
' goes on; any other error ends the routine with whatever cut and Fill already hold.
Cut_FillEror_Handler:
        errflag = 0
        If Err.Number = 9 Then
            If i < 0 Or j < 0 Then
                Resume Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' True when (X,Y) rounds to a base-grid node within 0..Nx and 0..ny. Because CInt rounds to
    ''' the nearest value, a point up to half a cell past the last node still counts; e.g. with
    ''' lx=0, di=1 and Nx=10, X=10.4 gives column 10 (inside) but X=10.6 gives 11 (outside).
    ''' </summary>
    Public Function Inside2(ByRef X As Object, ByRef Y As Object) As Boolean
        Dim r1, c1 As Integer
        c1 = CInt((X - lx) / di)
        r1 = CInt((Y - ly) / dj)
        If c1 >= 0 And r1 >= 0 Then
            If c1 <= Nx And r1 <= ny Then Inside2 = True
        End If
    End Function


    ''' <summary>
    ''' Appends one DXF TEXT entity to the file open on slot: group 8 is the layer, 62 an optional
    ''' colour (left out when color is 0), 10/20/30 the insertion point with z 0, 40 the height d,
    ''' 50 the rotation rot in degrees, 1 the text and 7 the text style. The caller must have opened
    ''' slot; errors are swallowed.
    ''' </summary>
    Public Sub makerotgridtext(ByVal X As Double, ByVal Y As Double, ByVal d As Single, ByVal rot As Single, ByVal A As String, ByVal layer As String, ByVal slot As Short, ByRef style As String, Optional ByRef color As Short = 0)
        Dim lon As Object
        On Error GoTo makerotgridtexterr
        PrintLine(slot, "0")
        PrintLine(slot, "TEXT")
        PrintLine(slot, "8")
        PrintLine(slot, layer)
        If color <> 0 Then
            PrintLine(slot, "62")
            PrintLine(slot, color)
        End If
        PrintLine(slot, "10")
        PrintLine(slot, X)
        PrintLine(slot, "20")
        PrintLine(slot, Y)
        PrintLine(slot, "30")
        PrintLine(slot, 0)
        PrintLine(slot, "40")
        PrintLine(slot, d)
        PrintLine(slot, "50")
        PrintLine(slot, rot)
        PrintLine(slot, "1")
        PrintLine(slot, A)
        If A = "16" Then
            lon = 0
        End If

        PrintLine(slot, "7")
        PrintLine(slot, style)
        Exit Sub
makerotgridtexterr:
        lon = 0

    End Sub

    ''' <summary>
    ''' Entry point from the earthworks grid form. With locsender 0 it draws the grid into six DXF
    ''' layer files and may build a volume report; with 1 or 2 it lists the grid's nodes as topo or
    ''' design points. The form gives three defining points: BFX/BFY and BSX/BSY are the baseline
    ''' ends, and ECX/ECY is a point that fixes the grid height.
    ''' </summary>
    Public Sub CreateGridDxf(ByVal locsender As Short, ByVal Border As bordertype)
        Dim parameters As GeneralParameters.Parameters
        Dim b1, b2, Area, side1, side2, side3 As Double ' grid location
        Dim Zc, w1 As Double
        Dim NUMPAR As Integer 'points enumerator
        Dim fp1, al1 As Double
        Dim fp2, h1, b, Ystep As Single
        Dim r, d As Single
        Dim scal As Short
        Dim brdrarr() As Double
        Dim bnum, s, i1 As Short
        Dim cil1, cil2, cil3, cil4, cil5 As String
        Dim ll1, ll2, ll3, ll4, ll5 As String
        Dim layer, layer1, layer2, layer3, layer4, layer5, layer6, layer8 As String
        Dim m As Object
        Dim x, dd As Double
        Dim x_1, y_1, x_2, y_2, x_3, y_3 As Double
        Dim xc(5), yc(5) As Double
        On Error GoTo CreateGridDxfError

        GlobalParams.generalParam.readparameters(parameters)
        If Ewgrid.ECX.Text = "" Or Ewgrid.ECY.Text = "" Then Exit Sub
        b1 = PortVal(Ewgrid.BFX.Text)
        ' Each value that reads as 0 is written back to its field as "0".
        If b1 = 0 Then Ewgrid.BFX.Text = "0"
        b2 = PortVal(Ewgrid.BFY.Text)
        If b2 = 0 Then Ewgrid.BFY.Text = "0"
        Area = PortVal(Ewgrid.BSX.Text)
        If Area = 0 Then Ewgrid.BSX.Text = "0"
        side1 = PortVal(Ewgrid.BSY.Text)
        If side1 = 0 Then Ewgrid.BSY.Text = "0"
        side2 = PortVal(Ewgrid.ECX.Text)
        If side2 = 0 Then Ewgrid.ECX.Text = "0"
        side3 = PortVal(Ewgrid.ECY.Text)
        If side3 = 0 Then Ewgrid.ECY.Text = "0"

        ' A baseline shorter than 2 units ends the routine without output, and so does an empty
        ' base grid when drawing.
        If dist(b1, b2, Area, side1) < 2 Then Exit Sub
        If locsender = 0 And (Nx = 0 Or ny = 0) Then Exit Sub

        ' Border points are packed as triples (x, y, 0); s ends as three times the point count.
        If Border.num > 0 Then
            ReDim brdrarr(Border.num * 3)
            For i1 = 1 To Border.num
                brdrarr(bnum) = Border.points(i1).X
                brdrarr(bnum + 1) = Border.points(i1).Y
                bnum = bnum + 3
            Next
        End If
        s = bnum
        ' fp2 is the grid width along the baseline, and h1 the third point's perpendicular
        ' distance from the baseline, found through its foot (fp1,al1) from PointOffset.
        fp2 = dist(b1, b2, Area, side1)
        PointOffset(b1, b2, Area, side1, side2, side3, fp1, al1)
        h1 = dist(side2, side3, fp1, al1)
        b = PortVal(Ewgrid.Xsteps.Text)
        Ystep = PortVal(Ewgrid.Ysteps.Text)
        If Ystep = 0 Or b = 0 Then
            MsgBox(convertstring("Grid's steps is not specified", parameters.lang), MsgBoxStyle.Information, convertstring("Error message", parameters.lang))
            Exit Sub
        End If

        ' Grids over 32757 cells are refused, counted with the steps as typed before clamping;
        ' e.g. width 500, height 400 and steps 2 give 250*200 = 50000 and are refused.
        If (h1 / Ystep) * (fp2 / b) > 32757 Then
            MsgBox(convertstring("Error in Grid. Please check coordinates", parameters.lang), MsgBoxStyle.Information, convertstring("Error message", parameters.lang))
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If locsender = 0 Then
            printstatus(convertstring("Creating layer...", parameters.lang), -1)
        Else
            printstatus(convertstring("Adding points...", parameters.lang), -1)
        End If

        Zc = lx + Nx * di
        w1 = ly + ny * dj
        NUMPAR = (Nx + 1) * (ny + 1)


        ' Steps above 100 are reset to 20, and a step below 1 is raised to 1.
        If b > 100 Then b = 20
        If b < 1 Then b = 1

        ' The clamped steps are written back to the form, where grid_report later reads them.
        Ewgrid.Controls("Xsteps").Text = makestring(b, False)
        If Ystep > 100 Then Ystep = 20
        If Ystep < 1 Then Ystep = 1
        Ewgrid.Ysteps.Text = makestring(Ystep, False)
        ' Only drawing needs layers: each of the six names is registered with Dxftable and its .l
        ' file is reopened for append on a fixed unit, 1 GridEW, 2 GridEWdataTopo, 3
        ' GridEWvolumes, 4 GridEWdataDesign, 5 GridEWdataPositive and 7 GridEWdataNegative, which
        ' the writers below address by number.
        If locsender = 0 Then
            cil1 = Trim(LayersName.Item("GridEW").ToString)
            ll1 = "LAYER" & cil1
            layer4 = cil1
            cil2 = Trim(LayersName.Item("GridEWdataTopo").ToString)
            ll2 = "LAYER" & cil2
            layer3 = cil2
            layer1 = Trim(LayersName.Item("GridEWvolumes").ToString)
            ' The LAYER-prefixed strings go to creategrid as entity layer values; the plain names
            ' name the files.
            layer = "LAYER" & layer1
            layer2 = layer1
            cil3 = Trim(LayersName.Item("GridEWdataDesign").ToString)
            ll3 = "LAYER" & cil3
            layer6 = cil3
            cil4 = Trim(LayersName.Item("GridEWdataPositive").ToString)
            ll4 = "LAYER" & cil4
            layer5 = cil4
            cil5 = Trim(LayersName.Item("GridEWdataNegative").ToString)
            ll5 = "LAYER" & cil5
            layer8 = cil5
            Dxftable(layer4)
            Dxftable(layer3)
            Dxftable(layer2)
            Dxftable(layer6)
            Dxftable(layer5)
            Dxftable(layer8)
            ' Closing each unit first frees it if an earlier run left it open.
            FileClose(1)
            FileOpen(1, project & ".l" & cil1, OpenMode.Append)
            FileClose(2)
            FileOpen(2, project & ".l" & cil2, OpenMode.Append)
            FileClose(3)
            FileOpen(3, project & ".l" & layer1, OpenMode.Append)
            FileClose(4)
            FileOpen(4, project & ".l" & cil3, OpenMode.Append)
            FileClose(5)
            FileOpen(5, project & ".l" & cil4, OpenMode.Append)
            FileClose(7)
            FileOpen(7, project & ".l" & cil5, OpenMode.Append)

            ' Text height r is 0.004 of the scale, taken from the layer's own scale index when it
            ' has one and otherwise from the drawing extents; e.g. scale 500 gives r = 2.
            If layersScaleIndex(LayersName.Item("GridEW")) < 1 Then
                scal = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
            Else
                scal = scale_c(layersScaleIndex(layer4))
            End If
            r = scal * 0.004
            d = r * 1.5
        End If
        ' The argument order maps the layer strings onto creategrid's layer..layer5 parameters;
        ' for locsender 1 or 2 they are empty and r is 0.
        Dim ok As Boolean = creategrid(locsender, b1, b2, Area, side1, side2, side3, b, Ystep, r, ll1, ll2, layer, ll3, ll4, ll5, brdrarr, s)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        Select Case locsender
            Case 0
                ' On failure the layers are switched off and the files closed without a trailer.
                If ok = False Then
                    isLayerOn(LayersName.Item("GridEW")) = 0
                    isLayerOn(LayersName.Item("GridEWdataTopo")) = 0
                    isLayerOn(LayersName.Item("GridEWdataDesign")) = 0
                    isLayerOn(LayersName.Item("GridEWdataPositive")) = 0
                    isLayerOn(LayersName.Item("GridEWdataNegative")) = 0
                    isLayerOn(LayersName.Item("GridEWvolumes")) = 0
                    cil(LayersName.Item("GridEW")) = True
                    cil(LayersName.Item("GridEWdataTopo")) = True
                    cil(LayersName.Item("GridEWdataDesign")) = True
                    cil(LayersName.Item("GridEWdataPositive")) = True
                    cil(LayersName.Item("GridEWdataNegative")) = True
                    cil(LayersName.Item("GridEWvolumes")) = True
                    FileClose(1)
                    FileClose(2)
                    FileClose(3)
                    FileClose(4)
                    FileClose(5)
                    FileClose(7)
                    ACADrefresh("")
                    Exit Sub
                End If
                ' Each layer file is finished with the 0/ENDSEC and 0/EOF pairs before it is
                ' closed.
                PrintLine(1, "0")
                PrintLine(1, "ENDSEC")
                PrintLine(1, "0")
                PrintLine(1, "EOF")
                FileClose(1)


                PrintLine(2, "0")
                PrintLine(2, "ENDSEC")
                PrintLine(2, "0")
                PrintLine(2, "EOF")

                FileClose(2)

                PrintLine(3, "0")
                PrintLine(3, "ENDSEC")
                PrintLine(3, "0")
                PrintLine(3, "EOF")
                FileClose(3)

                PrintLine(4, "0")
                PrintLine(4, "ENDSEC")
                PrintLine(4, "0")
                PrintLine(4, "EOF")

                FileClose(4)
                PrintLine(5, "0")
                PrintLine(5, "ENDSEC")
                PrintLine(5, "0")
                PrintLine(5, "EOF")
                FileClose(5)

                PrintLine(7, "0")
                PrintLine(7, "ENDSEC")
                PrintLine(7, "0")
                PrintLine(7, "EOF")
                FileClose(7)


                ' Layers are switched on and flagged in cil before UpdateLayers and the refresh.
                isLayerOn(LayersName.Item("GridEW")) = 1
                isLayerOn(LayersName.Item("GridEWdataTopo")) = 1
                isLayerOn(LayersName.Item("GridEWdataDesign")) = 1
                isLayerOn(LayersName.Item("GridEWdataPositive")) = 1
                isLayerOn(LayersName.Item("GridEWdataNegative")) = 1
                isLayerOn(LayersName.Item("GridEWvolumes")) = 1
                cil(LayersName.Item("GridEW")) = True
                cil(LayersName.Item("GridEWdataTopo")) = True
                cil(LayersName.Item("GridEWdataDesign")) = True
                cil(LayersName.Item("GridEWdataPositive")) = True
                cil(LayersName.Item("GridEWdataNegative")) = True
                cil(LayersName.Item("GridEWvolumes")) = True

                update.UpdateLayers()

                ACADrefresh("")

                GlobalParams.generalParam.readparameters(parameters)
                ' Volume report: the grid's corner polygon is rebuilt from the form and passed to
                ' grid_report.
                If parameters.Gvolumes = 1 Then


                    If Not dosntload("greport") Then My.Forms.greport.Close()
                    Dim io As EwgridA = Ewgrid


                    xc(1) = PortVal(io.BFX.Text)
                    yc(1) = PortVal(io.BFY.Text)
                    xc(2) = PortVal(io.BSX.Text)
                    yc(2) = PortVal(io.BSY.Text)
                    x_3 = PortVal(io.ECX.Text)
                    y_3 = PortVal(io.ECY.Text)
                    PointOffset(xc(1), yc(1), xc(2), yc(2), x_3, y_3, x_2, y_2)
                    ' dd is the grid height. Its sign flips when the angle from corner 1 to the
                    ' third point is less than π clockwise of the baseline angle, which picks the
                    ' side of the baseline the parallel is placed on.
                    dd = dist(x_3, y_3, x_2, y_2) 'offset
                    x_2 = alfa(xc(1), yc(1), xc(2), yc(2))
                    x_1 = alfa(xc(1), yc(1), x_3, y_3)
                    y_1 = x_1 - x_2
                    If y_1 < 0 And y_1 > -3.14159265359 Then dd = dd * -1
                    ' parallels yields the far corners 4 and 3; point 5 repeats corner 1 to close
                    ' the polygon.
                    parallels(ErrorToString(), xc(1), yc(1), xc(2), yc(2), dd, xc(4), yc(4), xc(3), yc(3))

                    xc(5) = xc(1)
                    yc(5) = yc(1)
                    ' grid_report fills the global tabl/tablc; the lines are then written to the
                    ' .erp file, followed by a '***' line, and tabl is freed.
                    grid_report(PortVal(io.stcut.Text), PortVal(io.stfill.Text), PortVal(io.Xsteps.Text), PortVal(io.Ysteps.Text), xc, yc) 'volume and grid points report
                    io = Nothing
                    FileClose(1)
                    FileOpen(1, project & ".erp", OpenMode.Output)

                    For x = 1 To tablc
                        cil1 = RTrim(tabl(x))
                        PrintLine(1, cil1)
                    Next x
                    PrintLine(1, "***")
                    FileClose(1)
                    Erase tabl
                    tablc = 0
                    loader = 6
                    My.Forms.greport.Text = convertstring("Earthworks grid report", parameters.lang)
                    VB6.ShowForm(My.Forms.greport, VB6.FormShowConstants.Modeless, My.Forms.ew)
                    My.Forms.greport.Listnew.Focus()
                End If


            ' Point listing: only the matching point-names layer is flagged.
            Case 1
                cil(LayersName.Item("Topopointsnames")) = True
            Case 2
                cil(LayersName.Item("Designpointsnames")) = True
        End Select

        Exit Sub

' Any error restores the cursor, closes the drawing units when locsender is 0 and shows the error
' text.
CreateGridDxfError:
        m = Err.Number
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If locsender = 0 Then FileClose(1, 2, 3, 4, 5, 7)
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, AppVerName)


    End Sub
    ''' <summary>
    ''' Builds the text report in tabl from a language-specific .prt template of up to 46 lines and
    ''' the per-cell volumes in volarea, then adds totals from cutfill over the polygon xc/yc. tabl
    ''' starts with two slots and grows on demand: each out-of-range write raises error 9, and the
    ''' handler enlarges tabl by 20 (or si/sj by 50 during stage 2) before Resume retries the same
    ''' statement.
    ''' </summary>
    Public Sub grid_report(ByVal cutst As Single, ByVal fillst As Single, ByVal Xsteps As Single, ByVal Ysteps As Single, ByRef xc() As Double, ByRef yc() As Double)
        Dim strarr(46) As String
        Dim pages As Double
        Dim myvolume As Object
        Dim m As Object
        Dim si(5) As Double 'cut
        Dim sj(5) As Double 'fill
        Dim j, jj, kk, mm As Short
        Dim sum, step_f As Double
        Dim s2 As String
        Dim parameters As GeneralParameters.Parameters
        Dim app, surf, step_k, step_s As Double
        Dim i1 As Integer
        Dim idx As Object
        Dim rgrid(,) As Short
        Dim ra, rb, rc, rd As Short
        Dim stage As Short
        Dim alf1, alf2 As Single
        Dim volume As Double
        Dim special As String
        Dim cutfillextendpolygon() As Single
        Dim tstart As Short
        On Error GoTo grid_ReportErr
        GlobalParams.generalParam.readparameters(parameters)
        ' lang 1 and 3 each select their own template; any other value uses grid.prt.
        If parameters.lang = 1 Then
            FileClose(2)
            FileOpen(2, AppPath & "\hgrid.prt", OpenMode.Input)
        Else
            If parameters.lang = 3 Then
                FileClose(2)
                FileOpen(2, AppPath & "\spgrid.prt", OpenMode.Input)
            Else
                FileClose(2)
                FileOpen(2, AppPath & "\grid.prt", OpenMode.Input)
            End If
        End If

        Do While Not EOF(2)
            i1 = i1 + 1
            strarr(i1) = LineInput(2)
        Loop

        FileClose(2)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ReDim tabl(1)
        tablc = 0
        tstart = tablc
        For i1 = 1 To 3
            tablc = tablc + 1
            tabl(tablc) = strarr(i1)
        Next

        tablc = tablc + 1
        tabl(tablc) = strarr(4)
        pages = Int(volarea.num / 20)
        If volarea.num / 20 <> Int(volarea.num / 20) Then pages = pages + 1


        For idx = 1 To pages
            For i1 = 5 To 20
                tablc = tablc + 1
                tabl(tablc) = strarr(i1)
            Next
        Next


        For i1 = 21 To 24
            tablc = tablc + 1
            tabl(tablc) = strarr(i1)

        Next
        pages = Int(volarea.num / 10) - 1
        If volarea.num / 10 <> Int(volarea.num / 10) Then pages = pages + 1
        For idx = 1 To pages
            tablc = tablc + 1
            tabl(tablc) = strarr(24)
        Next


        For i1 = 25 To 28
            tablc = tablc + 1
            tabl(tablc) = strarr(i1)
        Next
        ' niz marks the first totals line, used by the blanking below.
        Dim niz As Integer = tablc + 2
        For i1 = 29 To 39 'Total area and Subtotal
            tablc = tablc + 1
            tabl(tablc) = strarr(i1)
        Next

        ' With both coefficients 0 the coefficient columns are blanked and the last line is dashed
        ' out.
        If cutst = 0 And fillst = 0 Then
            For i1 = niz + 1 To tablc - 3
                Mid(tabl(i1), 51, 22) = Space(22)
            Next
            For i1 = tablc - 2 To tablc - 1
                Mid(tabl(i1), 28, 37) = Space(37)
            Next
            Mid(tabl(tablc), 10, 20) = New String("-"c, 20)
        End If
        If myvolume = 0 Then
            Mid(tabl(tablc - 2), 2, 22) = Space(22) 'Subtotal
        End If

        If parameters.lang = 1 Then
            Mid(tabl(j + 2), 40, 8) = makestring(Xsteps, False)
            Mid(tabl(j + 2), 47, 2) = "*"
            Mid(tabl(j + 2), 50, 8) = makestring(Ysteps, False)
        Else
            Mid(tabl(j + 2), 40, 20) = makestring(Xsteps, False) & " X " & makestring(Ysteps, False)
        End If


        ' j becomes 8, the first entry row of the first block.
        j = tstart + 4
        kk = 0
        j = j + 4
        Erase si
        Erase sj
        kk = 1
        jj = 4
        mm = 0
        ' Each volume fills one row: its number at column jj, cut at jj+5 and fill at jj+15, while
        ' si/sj total the current group of 10.
        For idx = 1 To volarea.num
            mm = mm + 1
            Mid(tabl(j + mm - 1), jj, 4) = Trim(Str(idx))
            Mid(tabl(j + mm - 1), jj + 5, 9) = makestring(volarea.cut(idx), False)
            Mid(tabl(j + mm - 1), jj + 15, 9) = makestring(volarea.Fill(idx), False)
            ' stage 2 tells the error handler that a subscript error came from si/sj, which have 6
            ' slots and must grow once kk passes 5.
            stage = 2
            si(kk) = si(kk) + volarea.cut(idx)
            sj(kk) = sj(kk) + volarea.Fill(idx)
            stage = 0

            ' After 10 entries the group subtotal goes on row j+11. The cursor then moves to the
            ' right column (31), or from the right column back to the left one in the next block
            ' 16 lines down. kk advances unless this was the last volume.
            If mm = 10 Then
                Mid(tabl(j + 11), jj + 5, 9) = makestring(si(kk), False)
                Mid(tabl(j + 11), jj + 15, 9) = makestring(sj(kk), False)
                If idx <> volarea.num Then
                    kk = kk + 1
                End If
                mm = 0

                If jj = 4 Then
                    jj = 31
                Else
                    jj = 4
                    j = j + 16

                End If

            End If
        Next
        ' A block filled exactly leaves j one block too far, so it steps back.
        If mm = 0 And jj = 4 Then
            j = j - 16
        End If
        ' A partial last group still gets its subtotal, and its unused rows have the number field
        ' blanked.
        If mm > 0 Then
            Mid(tabl(j + 11), jj + 5, 9) = makestring(si(kk), False)
            Mid(tabl(j + 11), jj + 15, 9) = makestring(sj(kk), False)
        End If

        If mm > 0 Then
            For i1 = mm + 1 To 10
                Mid(tabl(j + i1 - 1), jj, 3) = "   "
            Next
        End If

        ' The right column was never started, either after a partial left column or after a full
        ' one, so its number fields are blanked on all 10 rows.
        If mm <> 0 And jj = 4 Or mm = 0 And jj = 31 Then 'clear field
            jj = 31
            For i1 = 1 To 10
                Mid(tabl(j + i1 - 1), jj, 3) = "    "
            Next
        End If
        ' Move on to the interval summary section.
        j = j + 16

        sum = 0
        step_f = 0

        ' One row per group with a range label, cut and fill; e.g. 23 volumes give '1-10', '11-20'
        ' and '21-23'. sum and step_f total the groups on row j+kk+1.
        If volarea.num <> 0 Then
            For idx = 1 To kk
                special = Str(idx * 10)
                If idx = kk Then
                    special = Str(volarea.num)
                End If
                Mid(tabl(j + idx - 1), 4, 9) = Trim(Str(idx * 10 - 9)) & "-" & Trim(special)  'Intervals numbers
                Mid(tabl(j + idx - 1), 14, 11) = makestring(si(idx), False)
                Mid(tabl(j + idx - 1), 26, 11) = makestring(sj(idx), False)
                sum = sum + si(idx)
                step_f = step_f + sj(idx)
            Next

            m = kk
            Mid(tabl(j + m + 1), 14, 11) = makestring(sum, False) 'Subtotal
            Mid(tabl(j + m + 1), 26, 11) = makestring(step_f, False) 'Subtotal
        End If
        ' Together these lines move j on by kk+10 lines, to the totals line.
        j = j + 7
        j = j + kk - 3 'update of line number
        j = j + 6
        volume = myvolume
        FileClose(6)
        ' cutfill reads the base grid from unit 6 over the polygon's node range and returns, among
        ' other values, app and surf, which the coefficients scale.
        FileOpen(6, project & ".g", OpenMode.Random, , , 8)
        ReDim cutfillextendpolygon(5)
        rangeR(xc, yc, cutfillextendpolygon, 5, rgrid, ra, rb, rc, rd)

        cutfill(rgrid, ra, rb, rc, rd, step_k, step_s, app, surf, volume, 0)
        FileClose(6)
        ' The cut total drops by cutst*app and the fill total rises by fillst*surf, each floored
        ' at 0.
        alf1 = cutst * app
        alf2 = fillst * surf
        sum = sum - alf1
        step_f = step_f + alf2

        If sum < 0 Then sum = 0
        If step_f < 0 Then step_f = 0
        jj = 7


        ' Totals line: four 11-character fields from column 7, then the two coefficient products
        ' when either coefficient is set.
        Mid(tabl(j), jj, 11) = makestring(sum, False)
        jj = jj + 11
        Mid(tabl(j), jj, 11) = makestring(step_f, False)
        jj = jj + 11
        Mid(tabl(j), jj, 11) = makestring(app, False)
        jj = jj + 11
        Mid(tabl(j), jj, 11) = makestring(surf, False)
        If cutst > 0 Or fillst > 0 Then jj = jj + 11 : Mid(tabl(j), jj, 11) = makestring(alf1, False) : jj = jj + 11 : Mid(tabl(j), jj, 11) = makestring(alf2, False) : Mid(tabl(j + 3), 40, 10) = makestring(cutst, False) : Mid(tabl(j + 3), 62, 10) = makestring(fillst, False)
        ' The cut/fill ratio goes on line j+3; with zero fill, a text saying there is no fill is
        ' written instead.
        If step_f = 0 Then
            If parameters.lang = 1 Then
                s2 = "אין מילוי"
            Else
                s2 = "No Fill"
            End If

        Else
            s2 = makestring(sum / step_f, False) 'index
        End If

        If parameters.lang = 1 Then
            Mid(tabl(j + 3), 19, 12) = s2 'index
        Else
            Mid(tabl(j + 3), 19, 12) = s2 'index
        End If


        If myvolume <> 0 Then
            If parameters.lang = 1 Then
                Mid(tabl(j + 2), 23, 12) = makestring(myvolume, False)
            Else
                Mid(tabl(j + 2), 7, 12) = makestring(myvolume, False)
            End If


        End If


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

' Error 9 or 91 grows si/sj (stage 2) or tabl and retries; any other error closes units 2 and 6
' and ends with the report as built so far.
grid_ReportErr:
        Select Case Err.Number
            Case 9, 91
                If stage = 2 Then
                    ReDim Preserve si(kk + 50)
                    ReDim Preserve sj(kk + 50)
                    Resume
                End If
                ReDim Preserve tabl(tablc + 20)
                Resume
            Case Else
                FileClose(2, 6)

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Select
    End Sub
    ''' <summary>
    ''' Walks the rotated grid set by the baseline (x1,y1)-(x2,y2), the third point (x3,y3) and the
    ''' steps xst and yst. With locsender 0 it labels each node with its difference, topo and design
    ''' levels; when Gvolumes is 1 it also computes per-cell cut and fill into volarea, drawing
    ''' corner crosses and cell texts. Otherwise it adds each node as a row to surfaceFrm. Returns
    ''' True on completion or on an Escape cancel, and False after an unhandled error.
    ''' </summary>
    Public Function creategrid(ByRef locsender As Short, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef x3 As Double, ByRef y3 As Double, ByRef xst As Single, ByRef yst As Single, ByRef d As Single, ByRef layer As String, ByRef layer1 As String, ByRef layer2 As String, ByRef layer3 As String, ByRef layer4 As String, ByRef layer5 As String, ByRef Border() As Double, ByRef numb As Short) As Boolean
        Dim x_a, y_a, x_b, y_b, x_c, y_c, x_d, y_d As Double
        Dim dmethod As Short
        Dim xo, yo As Double
        Dim ground As Single
        Dim coordnum As Short
        Dim parameters As GeneralParameters.Parameters
        Dim topolev(,), designlev(,) As Single
        Dim scp(,) As Short
        Dim cellarea As Single
        Dim ptx(), pty() As Double
        Dim ptz() As Single
        Dim dptx(), dpty() As Double
        Dim dptz() As Single
        Dim errflag As Object
        Dim cut, Fill As Double
        Dim cc As Short
        Dim gwidth, gheight As Single
        Dim txt, pname, elev As String
        Dim x, y, alfa3 As Double
        Dim alfadeg As Single
        Dim xx, yy, px, py, xt, yt As Double
        Dim design, diff As Single
        Dim cutnum, fillnum As Short
        Dim cutsum, fillsum As Single
        Dim xa, ya As Short
        Dim stp As Single
        Dim newSystem As Boolean
        Dim tri1(1), tri2(1), tri3(1) As Integer
        Dim dtri1(1), dtri2(1), dtri3(1) As Integer
        Dim styles(3000) As String
        Dim ewt() As Single

        On Error GoTo creategriderror

        ' Unit 10 is reopened on the base grid (.g) with 8-byte records; Cut_Fill and DesLevel
        ' read from it.
        FileClose(10)
        FileClose(10)

        FileOpen(10, project & ".g", OpenMode.Random, , , 8)

        GlobalParams.generalParam.readparameters(parameters)
        ' Topo points and triangles are always loaded; design ones are loaded only when
        ' GridGridMethod is 1, which also makes design levels come from that triangulation instead
        ' of DesLevel.
        ReadFromFiles(ptx, pty, ptz, tri1, tri2, tri3, project & ".cor", project & ".tri", 0, 0)
        If parameters.GridGridMethod = 1 Then
            dmethod = 1
            ReadFromFiles(dptx, dpty, dptz, dtri1, dtri2, dtri3, project & ".dor", project & ".dri", 0, 0)
        End If
        ' Must run before any cell volume is computed, so that e_w and lh1 are set.
        Cut_Fill(e_w, layer1, styles)
        gwidth = dist(x1, y1, x2, y2)
        ' gheight is the third point's perpendicular distance from the baseline, and alfa3 the
        ' baseline direction in radians.
        PointOffset(x1, y1, x2, y2, x3, y3, xo, yo)
        gheight = dist(x3, y3, xo, yo)
        alfa3 = alfa(x1, y1, x2, y2)
        alfadeg = 180 * alfa3 / 3.14159265359
        ReDim ewt(4)

        If locsender = 0 Then
            If parameters.Gvolumes = 1 Then
                ' Level arrays are indexed (row, column) with one spare slot each way; e.g. height
                ' 50 and yst 10 give rows 0 to 6.
                ReDim Preserve topolev(Int(gheight / yst) + 1, Int(gwidth / xst) + 1)
                ReDim Preserve designlev(Int(gheight / yst) + 1, Int(gwidth / xst) + 1)
                ReDim scp(Int(gheight / yst) + 1, Int(gwidth / xst) + 1)
                cellarea = xst * yst
            End If
            My.Forms.ew.ProgressBar.Value = 0
            My.Forms.ew.ProgressBar.Visible = True
            ' Progress grows by 60 spread over the rows, added to the current
            ' AcadFunctions.percent.
            stp = 60 / (gheight / yst)
            My.Forms.ew.ProgressBar.Value = 0
            For yy = 0 To gheight Step yst
                AcadFunctions.percent += stp
                My.Forms.ew.ProgressBar.Value = CInt(AcadFunctions.percent)
                For xx = 0 To gwidth Step xst
                    ' Node indices; assigning to Short rounds them, so small floating drift in xx
                    ' and yy does not shift them.
                    ya = yy / yst
                    xa = xx / xst
                    ' Escape aborts: unit 10 is closed and True is returned, so the caller
                    ' finishes the files as it does after a complete run.
                    If GetAsyncKeyState(27) < 0 Then
                        printstatus("<Cancel>", -1)
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        FileClose(10)
                        creategrid = True
                        Exit Function
                    End If
                    ' Grid-local (xx,yy) is rotated by alfa3 and shifted to (x1,y1); e.g. alfa3 =
                    ' π/2 gives x = x1 - yy and y = y1 + xx.
                    x = xx * Math.Cos(alfa3) - yy * Math.Sin(alfa3) + x1
                    y = xx * Math.Sin(alfa3) + yy * Math.Cos(alfa3) + y1
                    If Inside2(x, y) Then
                        ' -5000 means no level: GroundA is tried first, then the topo
                        ' triangulation, and design is only looked up when a ground level exists.
                        ground = GroundA(x, y)
                        If ground = -5000 Then
                            ground = Level3(x, y, ptx, pty, ptz, tri1, tri2, tri3, 1)
                        End If
                        If ground = -5000 Then
                            design = -5000
                        Else
                            If dmethod <> 0 Then
                                design = Level3(x, y, dptx, dpty, dptz, dtri1, dtri2, dtri3, 1)
                            Else
                                design = DesLevel(x, y)
                            End If
                        End If
                        If ground > -5000 And design > -5000 Then
                            If parameters.Gvolumes = 1 Then
                                ' Nodes never reached keep 0 in both arrays, so computecutfill
                                ' sees a zero difference for them.
                                topolev(ya, xa) = ground
                                designlev(ya, xa) = design
                            End If
                            diff = design - ground
                            If parameters.ewgrhi = 1 And diff <> 0 Then
                                txt = makestring(diff, False)
                                If diff > 0 Then
                                    txt = "+" & txt
                                End If
                                ' The difference text sits left of the node, shifted by its
                                ' estimated width (0.7*d per character plus d/2), then turned with
                                ' the grid; e.g. '+1.25' with d=2 starts 8 units left.
                                px = xx - Len(txt) * d * 0.7 - d * 0.5
                                py = yy + d * 0.15
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                If diff > 0 Then
                                    makerotgridtext(xt, yt, d, alfadeg, txt, layer4, 5, styles(Mid(layer4, 6)))
                                Else
                                    makerotgridtext(xt, yt, d, alfadeg, txt, layer5, 7, styles(Mid(layer5, 6)))
                                End If
                            End If
                            If parameters.ewgrte = 1 Then
                                ' Topo text goes below-right of the node and design text
                                ' above-right, each bracketed or space-prefixed by its own option;
                                ' design is only written where it differs from topo.
                                txt = makestring(ground, False)
                                If parameters.ewgrtba = 1 Then
                                    txt = "[" & txt & "]"
                                Else
                                    txt = " " & txt
                                End If
                                px = xx + d * 0.15
                                py = yy - d - d * 0.15
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                makerotgridtext(xt, yt, d, alfadeg, txt, layer1, 2, styles(Mid(layer1, 6)))
                            End If
                            If parameters.ewgrde = 1 And diff <> 0 Then
                                txt = makestring(design, False)
                                If parameters.ewgrba = 1 Then
                                    txt = "[" & txt & "]"
                                Else
                                    txt = " " & txt
                                End If
                                px = xx + d * 0.15
                                py = yy + d * 0.15
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                makerotgridtext(xt, yt, d, alfadeg, txt, layer3, 4, styles(Mid(layer3, 6)))
                            End If
                        End If
                    End If
                Next xx
            Next yy

            If Ewgrid.NewSys.CheckState = System.Windows.Forms.CheckState.Checked Then
                newSystem = True
            Else
                newSystem = False
            End If

            If parameters.Gvolumes = 1 Then
                volarea.num = 0
                Erase volarea.cut
                Erase volarea.Fill
                ' numa feeds Cut_Fill1's cell-area factor.
                numa = (xst / di * yst) / dj

                ' Cells stop one step short of each edge, so every cell has four stored corners.
                For yy = 0 To gheight - yst Step yst
                    For xx = 0 To gwidth - xst Step xst
                        cc = 0
                        ya = yy / yst
                        xa = xx / xst
                        cutsum = 0
                        cutnum = 0
                        fillsum = 0
                        fillnum = 0
                        ' Corners in the order (row,col), (row,col+1), (row+1,col+1), (row+1,col);
                        ' each adds its difference to the cut or fill sum and count.
                        computecutfill(designlev(ya, xa), topolev(ya, xa), cutsum, cutnum, fillsum, fillnum, ewt(1))
                        computecutfill(designlev(ya, xa + 1), topolev(ya, xa + 1), cutsum, cutnum, fillsum, fillnum, ewt(2))
                        computecutfill(designlev(ya + 1, xa + 1), topolev(ya + 1, xa + 1), cutsum, cutnum, fillsum, fillnum, ewt(3))
                        computecutfill(designlev(ya + 1, xa), topolev(ya + 1, xa), cutsum, cutnum, fillsum, fillnum, ewt(4))

                        ' scp marks corners that already have a cross, so a corner shared by
                        ' several cells is drawn once; when cross1 fails the mark stays clear and
                        ' a later call tries again.
                        If scp(ya, xa) = 0 Then
                            If cross1(x1, y1, xx, yy, d, alfa3, layer) Then
                                scp(ya, xa) = 1
                            End If
                        End If

                        If scp(ya, xa + 1) = 0 Then
                            If cross1(x1, y1, xx + xst, yy, d, alfa3, layer) Then
                                scp(ya, xa + 1) = 1
                            End If
                        End If

                        If scp(ya + 1, xa) = 0 Then
                            If cross1(x1, y1, xx, yy + yst, d, alfa3, layer) Then
                                scp(ya + 1, xa) = 1
                            End If
                        End If

                        If scp(ya + 1, xa + 1) = 0 Then
                            If cross1(x1, y1, xx + xst, yy + yst, d, alfa3, layer) Then
                                scp(ya + 1, xa + 1) = 1
                            End If
                        End If

                        ' A cell with any nonzero difference counts for a volume, and its corner
                        ' crosses are tried again.
                        If cutnum + fillnum > 0 Then
                            cc = 1

                            If scp(ya, xa) = 0 Then
                                If cross1(x1, y1, xx, yy, d, alfa3, layer) Then
                                    scp(ya, xa) = 1
                                End If
                            End If

                            If scp(ya, xa + 1) = 0 Then
                                If cross1(x1, y1, xx + xst, yy, d, alfa3, layer) Then
                                    scp(ya, xa + 1) = 1
                                End If
                            End If

                            If scp(ya + 1, xa) = 0 Then
                                If cross1(x1, y1, xx, yy + yst, d, alfa3, layer) Then
                                    scp(ya + 1, xa) = 1
                                End If
                            End If

                            If scp(ya + 1, xa + 1) = 0 Then
                                If cross1(x1, y1, xx + xst, yy + yst, d, alfa3, layer) Then
                                    scp(ya + 1, xa + 1) = 1
                                End If
                            End If
                        End If
                        cut = 0
                        Fill = 0
                        ' Old method: the average cut and average fill over their corners, each
                        ' times its count and a quarter of the cell area; e.g. corners -0.4, -0.2,
                        ' +0.3 and 0 on a cell of area 100 give cut |100*-0.3*2/4| = 15 and fill
                        ' 100*0.3*1/4 = 7.5.
                        If Not newSystem Then
                            If cutnum + fillnum > 0 Then
                                If cutnum > 0 Then
                                    cutsum = cutsum / cutnum
                                End If
                                If fillnum > 0 Then
                                    fillsum = fillsum / fillnum
                                End If
                                cut = Math.Abs(cellarea * cutsum * cutnum / 4)
                                Fill = cellarea * fillsum * fillnum / 4
                            End If
                        Else
                            ' New method: the corners are converted to drawing coordinates and
                            ' Cut_Fill1 averages the base-grid differences inside them; d=0 turns
                            ' off its labels.
                            If cutnum + fillnum > 0 Then
                                trans2a(x1, y1, xx, yy, alfa3, x_a, y_a)
                                trans2a(x1, y1, xx + xst, yy, alfa3, x_b, y_b)
                                trans2a(x1, y1, xx + xst, yy + yst, alfa3, x_c, y_c)
                                trans2a(x1, y1, xx, yy + yst, alfa3, x_d, y_d)
                                Cut_Fill1(x_a, y_a, x_b, y_b, x_c, y_c, x_d, y_d, cut, Fill, styles, 0, 0, "", "", "")
                            End If
                        End If
                        ' Only cells with a volume get a number. Adding past the end of volarea's
                        ' arrays raises an error whose handler grows them and retries.
                        If cut > 0 Or Fill > 0 Then
                            cc = 1
                            With volarea
                                .num = .num + 1
                                .cut(.num) = cut
                                .Fill(.num) = Fill
                            End With
                        Else
                            cc = 0
                        End If

                        'lets write the text
                        If cc <> 0 Then
                            ' The cell number sits at two thirds of the cell height, centred by
                            ' its estimated width; the Cut and Fill lines follow 1.5*d lower each,
                            ' and the Fill line reuses the Cut line's x.
                            With volarea
                                txt = Trim(Str(.num))
                                px = xx + xst / 2 - d * 0.7 * Len(txt) / 2
                                py = yy + 2 * yst / 3
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                makerotgridtext(xt, yt, d, alfadeg, txt, layer2, 3, styles(Mid(layer2, 6)))
                                txt = convertstring("Cut", parameters.lang) & "= " & makestring(.cut(.num), False)
                                px = xx + xst / 2 - d * 0.7 * Len(txt) / 2
                                py = py - d * 1.5
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                makerotgridtext(xt, yt, d, alfadeg, txt, layer2, 3, styles(Mid(layer2, 6)))
                                txt = convertstring("Fill", parameters.lang) & "= " & makestring(.Fill(.num), False)
                                py = py - d * 1.5
                                xt = px * Math.Cos(alfa3) - py * Math.Sin(alfa3) + x1
                                yt = px * Math.Sin(alfa3) + py * Math.Cos(alfa3) + y1
                                makerotgridtext(xt, yt, d, alfadeg, txt, layer2, 3, styles(Mid(layer2, 6)))
                            End With
                        End If
                    Next xx
                Next yy
            End If

        Else
            ' Point listing: a blank row and a '/Grid points' heading go first.
            Select Case locsender
                Case 1
                    pname = ""
                    surfaceFrm.AddRowToList(New ListViewItem(pname))
                    pname = "/Grid points"
                    surfaceFrm.AddRowToList(New ListViewItem(pname))
                Case 2
                    pname = ""
                    surfaceFrm.AddRowToList(New ListViewItem(pname))
                    pname = "/Grid points"
                    surfaceFrm.AddRowToList(New ListViewItem(pname))
            End Select
            FileClose(10)

            FileOpen(10, project & ".g", OpenMode.Random, , , 8)

            For yy = 0 To gheight Step yst
                For xx = 0 To gwidth Step xst
                    If GetAsyncKeyState(27) < 0 Then
                        printstatus("<Cancel>", -1)
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        FileClose(10)
                        creategrid = True
                        Exit Function
                    End If

                    x = xx * Math.Cos(alfa3) - yy * Math.Sin(alfa3) + x1
                    y = xx * Math.Sin(alfa3) + yy * Math.Cos(alfa3) + y1

                    ' With dmethod 0 the design level is computed even where ground is missing.
                    If dmethod = 0 Then
                        ground = GroundA(x, y)
                        If ground = -5000 Then
                            ground = Level3(x, y, ptx, pty, ptz, tri1, tri2, tri3, 1)
                        End If
                        design = DesLevel(x, y)
                    Else
                        ground = GroundA(x, y)
                        If ground = -5000 Then
                            ground = Level3(x, y, ptx, pty, ptz, tri1, tri2, tri3, 1)
                        End If
                        If ground = -5000 Then
                            design = -5000
                        Else
                            design = Level3(x, y, dptx, dpty, dptz, dtri1, dtri2, dtri3, 1)
                        End If
                    End If
                    ' Points are numbered from 1 in walk order, row by row.
                    coordnum = coordnum + 1
                    pname = Trim(Str(coordnum))
                    Select Case locsender
                        ' The topo listing adds a ListViewItem holding name, x, y, elevation and
                        ' an empty field; the design listing uses the overload taking separate
                        ' values. A missing level gives an empty elevation.
                        Case 1
                            If ground <> -5000 Then
                                elev = makestring(ground, False)
                            Else
                                elev = ""
                            End If
                            Dim item As New ListViewItem(pname)
                            item.SubItems.Add(makestring(x, False))
                            item.SubItems.Add(makestring(y, False))
                            item.SubItems.Add(elev)
                            item.SubItems.Add("")
                            surfaceFrm.AddRowToList(item)
                        Case 2
                            If design <> -5000 Then
                                elev = makestring(design, False)
                            Else
                                elev = ""
                            End If
                            surfaceFrm.AddRowToList(pname, x, y, elev, "")
                    End Select
                Next xx
            Next yy

            ' One undo record covers the whole batch of added rows.
            AddRowToUndo(4, 0, "", locsender)


        End If

        creategrid = True
        FileClose(10)
        Exit Function


creategriderror:

        ' Subscript and null-object errors are treated as volarea being full: its arrays gain 10
        ' slots and the failing statement runs again.
        Select Case Err.Number
            Case 9, 91
                With volarea
                    ReDim Preserve .cut(.num + 10)
                    ReDim Preserve .Fill(.num + 10)
                End With
                Resume
        End Select
        ' Any other error closes unit 10 and returns False.
        errflag = 0
        FileClose(10)

        creategrid = False

    End Function
    ''' <summary>
    ''' Marks which integer nodes lie inside a closed polygon of num points, the last repeating the
    ''' first. xa and ya return Int of the minima, and xb and yb Int of the maxima plus 1. yes is
    ''' allocated from 0 up to (xb, yb).
    ''' </summary>
    Public Sub rangeP2(ByRef X() As Double, ByRef Y() As Double, ByRef num As Short, ByRef xa As Integer, ByRef ya As Integer, ByRef xb As Integer, ByRef yb As Integer, ByRef yes(,) As Boolean)
        On Error GoTo rangerror
        Dim j1 As Short
        Dim x1, y1 As Integer
        Dim xmin As Double
        Dim ymin As Double
        Dim xmax As Double
        Dim ymax As Double
        Dim xp As Double
        Dim x2 As Double
        Dim yp As Double
        Dim y2 As Double
        Dim z As Double
        xmin = 1000000000.0#
        ymin = 1000000000.0#
        xmax = -xa
        ymax = -ya
        'find the min max of the polygon
        For j1 = 1 To num
            If X(j1) < xmin Then xmin = X(j1)
            If Y(j1) < ymin Then ymin = Y(j1)
            If X(j1) > xmax Then xmax = X(j1)
            If Y(j1) > ymax Then ymax = Y(j1)
        Next
        xa = Int(xmin)
        ya = Int(ymin)
        xb = Int(xmax) + 1
        yb = Int(ymax) + 1

        ReDim yes(xb, yb)

        ' For each edge, every column strictly right of its left end and up to its right end
        ' toggles all nodes from the edge's height down to ya. A node ends True when an odd number
        ' of edges pass above it (the even-odd rule), and the half-open column range counts a
        ' shared vertex once.
        For j1 = 1 To num - 1
            xp = X(j1)
            yp = Y(j1)

            x2 = X(j1 + 1)
            y2 = Y(j1 + 1)
            ' Each edge is ordered left to right so the column loop runs upward.
            If x2 < xp Then
                SWAP(xp, x2)
                SWAP(yp, y2)
            End If
            ' E.g. for the square (1,1)-(4,1)-(4,4)-(1,4), columns 2 to 4 are toggled from row 1
            ' down by the bottom edge and from row 4 down by the top edge, and the vertical edges
            ' toggle nothing; this leaves columns 2 to 4, rows 2 to 4 True.
            For x1 = Int(xp + 1) To Int(x2)
                z = inter(xp, yp, x2, y2, x1)
                For y1 = Int(z) To ya Step -1
                    yes(x1, y1) = Not yes(x1, y1)
                Next y1
            Next x1
        Next j1
        Exit Sub
' Any error, such as a negative index, ends the routine with yes as built so far.
rangerror:
        Dim s As Object
        s = Err.Number
    End Sub


    ''' <summary>
    ''' Design level at drawing point (X,Y) from the base-grid records on unit 10. The four
    ''' surrounding nodes are read, and a node counts as missing (lh1) when it is outside the grid
    ''' or its design equals its topo value. With all four present the level is interpolated
    ''' bilinearly; with none it is -5000; otherwise the nearest node's value is used, or -5000 if
    ''' that node is missing. Stored values are hundredths relative to lh.
    ''' </summary>
    Public Function DesLevel(ByRef X As Object, ByRef Y As Object) As Single
        Dim fx, fy As Double
        Dim xcol, yrow, rec As Integer
        Dim vert, cv, cv1, level As Single
        Dim z00, z10, z11, z01 As Single
        Dim lp As two_longs
        On Error GoTo desLevelError
        fx = (X - lx) / di
        fy = (Y - ly) / dj
        xcol = Int(fx)
        yrow = Int(fy)
        If xcol < 0 Or xcol > Nx Or yrow < 0 Or yrow > ny Then
            cv = lh1
        Else
            ' Record number of node (xcol,yrow), rows stored one after another from record 1; e.g.
            ' Nx=99 and node (3,2) give 2*100+3+1 = 204.
            rec = yrow * (Nx + 1) + xcol + 1
            FileGet(10, lp, rec)
            vert = lp.first_number
            cv = lp.second_number
        End If
        If cv = vert Then cv = lh1
        z00 = cv

        ' Neighbour order is (xcol+1,yrow), then (xcol+1,yrow+1), then (xcol,yrow+1); xcol and
        ' yrow are restored afterwards for the interpolation.
        xcol = xcol + 1
        If xcol < 0 Or xcol > Nx Or yrow < 0 Or yrow > ny Then
            cv = lh1
        Else
            rec = yrow * (Nx + 1) + xcol + 1
            FileGet(10, lp, rec)
            vert = lp.first_number
            cv = lp.second_number
        End If
        If cv = vert Then cv = lh1
        z10 = cv

        yrow = yrow + 1
        If xcol < 0 Or xcol > Nx Or yrow < 0 Or yrow > ny Then
            cv = lh1
        Else
            rec = yrow * (Nx + 1) + xcol + 1
            FileGet(10, lp, rec)
            vert = lp.first_number
            cv = lp.second_number
        End If
        If cv = vert Then cv = lh1
        z11 = cv

        xcol = xcol - 1
        If xcol < 0 Or xcol > Nx Or yrow < 0 Or yrow > ny Then
            cv = lh1
        Else
            rec = yrow * (Nx + 1) + xcol + 1
            FileGet(10, lp, rec)
            vert = lp.first_number
            cv = lp.second_number
        End If
        If cv = vert Then cv = lh1
        z01 = cv
        yrow = yrow - 1

        If z00 = lh1 And z10 = lh1 And z01 = lh1 And z11 = lh1 Then
            DesLevel = -5000
            Exit Function

        ElseIf z00 > lh1 And z10 > lh1 And z01 > lh1 And z11 > lh1 Then
            ' E.g. fx=3.25 and fy=2.5 with z00=100, z10=200, z01=300 and z11=400 give 125 and 325
            ' along x and 225 along y, so the result is 2.25 + lh.
            vert = inter(xcol, z00, xcol + 1, z10, fx)
            cv1 = inter(xcol, z01, xcol + 1, z11, fx)
            level = inter(yrow, vert, yrow + 1, cv1, fy)
        Else

            ' Mixed case: CInt rounds to the nearest node.
            xcol = CInt(fx)
            yrow = CInt(fy)
            If xcol < 0 Or xcol > Nx Or yrow < 0 Or yrow > ny Then
                cv = lh1
            Else
                rec = yrow * (Nx + 1) + xcol + 1
                FileGet(10, lp, rec)
                vert = lp.first_number
                cv = lp.second_number
            End If
            If cv = vert Then cv = lh1

            If cv = lh1 Then
                DesLevel = -5000
                Exit Function
            Else
                DesLevel = cv / 100 + lh
                Exit Function

            End If
        End If
        DesLevel = level / 100 + lh

        Exit Function

' Any read error gives the missing value -5000.
desLevelError:
        DesLevel = -5000


    End Function

    ''' <summary>
    ''' Adds one node's design-minus-topo difference intrvl to the fill sum and count when positive,
    ''' or to the cut sum (as a negative number) and count when negative; zero counts in neither. If
    ''' either level is -5000 nothing changes and intrvl keeps its earlier value.
    ''' </summary>
    Public Sub computecutfill(ByRef hd As Single, ByRef ht As Single, ByRef Cutvl As Single, ByRef cutnm As Short, ByRef Fillvl As Single, ByRef fillnm As Short, ByRef intrvl As Single)
        If ht = -5000 Or hd = -5000 Then Exit Sub
        intrvl = hd - ht
        If intrvl > 0 Then
            Fillvl = Fillvl + intrvl
            fillnm = fillnm + 1
        ElseIf intrvl < 0 Then
            Cutvl = Cutvl + intrvl
            cutnm = cutnm + 1
        End If
    End Sub

    ''' <summary>
    ''' Draws earthworks contours from the node grid g into up to five interval sublayers (units 3
    ''' to 7, layer numbers layer to layer+4) and, when Elevation is nonzero, their labels on unit
    ''' 8. Nodes outside each row's Borders range are first set to -32768. Returns True only when
    ''' LinesDraw completes; a cancel or an error gives False.
    ''' </summary>
    Public Function EarthworksContourCreate(ByRef g(,) As Integer, ByVal layer As Short, ByVal intervals As Single, ByVal Elevation As Short, ByRef locallayer() As GeneralParameters.contourslayertype, ByRef autoelevations() As Short, ByVal barracks As Short, ByVal Scales As Short, ByVal nformat As Short) As Boolean
        Dim indx As Object
        Dim parameters As GeneralParameters.Parameters
        On Error GoTo 1


        Dim done As Boolean
        Dim x, y As Double
        Dim N As Integer
        Dim layerarray(6) As String
        Dim lst As String
        Dim i As Short
        Dim j As Integer
        Dim col As Integer
        Dim m As Integer
        Dim layr As Short
        Dim zvalue(4) As Single

        Dim styleofcontours As String

        GlobalParams.generalParam.readparameters(parameters)
        printstatus(convertstring("Creating layer...", parameters.lang), -1)

        x = lx + Nx * di
        y = ly + ny * dj
        N = (Nx + 1) * (ny + 1)

        ' dH and sca are module fields that LinesDraw reads later.
        dH = intervals
        If Scales < 1 Then sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom) _
        Else sca = scale_c(Scales)

        ' Columns 0 to Borders(j,1) and Borders(j,2) to Nx are blanked with -32768.
        For j = 0 To ny
            m = Borders(j, 1)
            For col = 0 To m
                g(col, j) = -32768
            Next col
            m = Borders(j, 2)
            For col = Nx To m Step -1
                g(col, j) = -32768
            Next col
        Next j


        layr = layer

        ' Only sublayers with Unused = 0 get a file, but layr advances for each one, so file
        ' numbering stays at layer+i.
        For i = 0 To 4
            If locallayer(i).Unused = 0 Then
                Dxftable(layr)
                lst = ".l" & Trim(Str(layr))

                FileClose(3 + i)
                FileOpen(3 + i, project & lst, OpenMode.Append)


            End If

            layr = layr + 1
        Next

        ' The label file uses the layer number after the five sublayers, or EWcontoursH when
        ' drawing EWcontours0.
        If Elevation <> 0 Then

            If layer = LayersName.Item("EWcontours0") Then
                layr = LayersName.Item("EWcontoursH")
            End If

            Dxftable(layr)

            lst = ".l" & Trim(Str(layr))

            FileClose(8)
            FileOpen(8, project & lst, OpenMode.Append)



        End If

        layr = layr + 1


        ' layerarray(i) is the DXF layer string for layer+i; for EWcontours0, index 5 (the label
        ' layer) is redirected to EWcontoursH.
        For i = 0 To 6

            layerarray(i) = "LAYER" & Trim(Str(layer + i))

        Next i
        If layer = LayersName.Item("EWcontours0") Then layerarray(5) = "LAYER" & Trim(Str(LayersName.Item("EWcontoursH")))

        styleofcontours = GetStyleByLayer(LayersName.Item("EWcontoursH"))
        If styleofcontours = "" Then styleofcontours = "STANDARD"

        ' The five intervals are sorted largest first, with the index list swapped alongside; e.g.
        ' intervals 1, 5, 0.5, 10 and 2 leave sorted = 3, 1, 4, 0, 2.
        For i = 0 To 4

            zvalue(i) = locallayer(i).intervals
            sorted(i) = i
        Next i

        For i = 0 To 4
            For indx = i + 1 To 4

                If zvalue(i) < zvalue(indx) Then
                    SWAP(zvalue(i), zvalue(indx))
                    SWAP(sorted(i), sorted(indx))

                End If


            Next
        Next

        ' waschanged records which sublayers receive a line during LinesDraw.
        For i = 0 To 4
            waschanged(i) = False
        Next


        done = LinesDraw(g, Elevation, locallayer, autoelevations, barracks, layer, nformat, layerarray, styleofcontours)

        layr = layer

        ' Sublayers that got lines are finished with ENDSEC/EOF; the files of used sublayers that
        ' stayed empty are deleted.
        For i = 0 To 4

            If locallayer(i).Unused = 0 Then
                If waschanged(i) = True Then
                    PrintLine(3 + i, "0")
                    PrintLine(3 + i, "ENDSEC")
                    PrintLine(3 + i, "0")
                    PrintLine(3 + i, "EOF")
                    FileClose(3 + i)
                Else
                    FileClose(3 + i)
                    lst = ".l" & Trim(Str(layr))
                    Kill(project & lst)
                End If

            End If
            layr = layr + 1


        Next


        If Elevation <> 0 Then
            FileClose(8)
        End If

        If done Then

            Return True

        End If

EarthworksContourCreateExit:
        Exit Function

1:
        ' Error path: closes the open files and leaves through the common exit with False.
        EarthworksContourCreate = False
        For i = 0 To 4
            If locallayer(i).Unused = 0 Then FileClose(3 + i)
        Next
        If Elevation <> 0 Then FileClose(8)
        Resume EarthworksContourCreateExit

    End Function
    ''' <summary>
    ''' Traces contour segments cell by cell through g and sends each one to kav. Node values become
    ''' band numbers (g + parm)/(dH*100), whose integer part is the band. A segment is found only
    ''' where two neighbouring nodes differ by exactly one band, so larger jumps draw nothing. The
    ''' first pass starts from horizontal edges and allows labels; the second starts from vertical
    ''' edges without them. Escape returns False.
    ''' </summary>
    Public Function LinesDraw(ByRef g(,) As Integer, ByVal Elevation As Short, ByRef locallayer() As GeneralParameters.contourslayertype, ByRef autoelevations() As Short, ByVal barracks As Short, ByVal layer As Short, ByVal nformat As Short, ByRef l1() As String, ByRef style As String) As Boolean

        On Error GoTo 1
        Dim parm As Double

        Dim m As Object
        Dim first_ As Object

        Dim d, L0 As Double
        Dim y, y1, z, z2 As Double
        Dim c3, l2, x2, y2, d5 As Double

        Dim colum, row As Short
        Dim column, column1, m1, m2 As Short
        Dim dst1 As Object
        Dim z1 As Object
        Dim flag As Boolean

        first_ = 0
        ' For other layers the base level lh is added back in hundredths, so contour values are
        ' absolute; for EWcontours0, parm stays 0.
        If layer <> LayersName.Item("EWcontours0") Then
            parm = lh
            parm = parm * 100
        End If

        dst1 = dH * 100

        ' Label height and offset come from the drawing scale; e.g. scale 500 gives 2 and 1.
        d = sca * 0.004
        L0 = sca * 0.002

        z1 = 180 / 3.1416

        flag = True

        For row = 0 To ny - 1
            lastlabel = Nothing

            y = (g(0, row) + parm) / dst1
            column = Int(y)

            For colum = 1 To Nx
                If GetAsyncKeyState(27) < 0 Then
                    printstatus("<Cancel>", -1)
                    LinesDraw = False
                    Exit Function
                End If
                y1 = (g(colum, row) + parm) / dst1
                column1 = Int(y1)
                ' The contour crosses this edge at level m, the higher of the two bands, and d5 is
                ' its fraction back from the right node. E.g. dH 0.5 with g values 120 and 160
                ' gives bands 2.4 and 3.2, so m=3 and d5=0.25; the point lies 0.25 left of colum,
                ' at elevation 1.5.
                If Math.Abs(column - column1) = 1 Then
                    If column < column1 Then
                        m = column1
                    Else
                        m = column
                    End If

                    d5 = (y1 - m) / (y1 - y)
                    c3 = colum - d5
                    l2 = row

                    ' Exit search in the cell above. If the upper-left node shares the right
                    ' node's band, the line leaves by the left edge; otherwise, if the upper-right
                    ' node shares the left node's band, by the right edge; otherwise by the top
                    ' edge when each top node shares the band of the bottom node below it.
                    z = (g(colum - 1, row + 1) + parm) / dst1

                    m1 = Int(z)
                    If column1 = m1 Then

                        d5 = (z - m) / (z - y)
                        x2 = colum - 1
                        y2 = row + 1 - d5

                        kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)

                    Else

                        z2 = (g(colum, row + 1) + parm) / dst1
                        m2 = Int(z2)
                        If column = m2 Then

                            d5 = (z2 - m) / (z2 - y1)
                            x2 = colum
                            y2 = row + 1 - d5

                            kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)
                        Else

                            If column = m1 And column1 = m2 Then

                                d5 = (z2 - m) / (z2 - z)

                                x2 = colum - d5
                                y2 = row + 1
                                kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)
                            End If
                        End If
                    End If

                End If

                y = y1
                column = column1
            Next colum
        Next row

        ' Second pass: flag False stops kav from labelling these segments.
        flag = False

        For colum = 0 To Nx - 1

            y = (g(colum, 0) + parm) / dst1

            column = Int(y)

            For row = 1 To ny
                If GetAsyncKeyState(27) < 0 Then
                    printstatus("<Cancel>", -1)
                    LinesDraw = False
                    Exit Function
                End If
                y1 = (g(colum, row) + parm) / dst1
                column1 = Int(y1)
                If Math.Abs(column - column1) = 1 Then
                    If column < column1 Then
                        m = column1
                    Else
                        m = column
                    End If


                    ' The crossing lies on the vertical edge from (colum,row-1) to (colum,row).
                    d5 = (y1 - m) / (y1 - y)
                    c3 = colum
                    l2 = row - d5


                    ' The exit search tries the right node on this row, then the lower-right node;
                    ' the left node on this row is then checked as well, with column 0 using y1
                    ' itself.
                    z = (g(colum + 1, row) + parm) / dst1
                    m1 = Int(z)
                    If column = m1 Then
                        d5 = (z - m) / (z - y1)
                        x2 = colum + 1 - d5
                        y2 = row

                        kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)
                    Else
                        z2 = (g(colum + 1, row - 1) + parm) / dst1
                        m2 = Int(z2)
                        If column1 = m1 And column = m2 Then
                            d5 = (z2 - m) / (z2 - z)

                            x2 = colum + 1
                            y2 = row - 1 + d5
                            kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)
                        End If

                        z = If(colum > 0, (g(colum - 1, row) + parm) / dst1, y1)
                        m1 = Int(z)
                        If column = m1 Then
                            d5 = (y1 - m) / (y1 - z)
                            x2 = colum - d5
                            y2 = row
                            d5 = (y1 - m) / (y1 - y)
                            c3 = colum
                            l2 = row - d5

                            kav(m, dH, c3, l2, x2, y2, locallayer, l1, autoelevations, flag, Elevation, row, d, L0, nformat, barracks, style)

                        End If
                    End If

                End If
                y = y1
                column = column1

            Next row
        Next colum


        LinesDraw = True

        Exit Function
1:
        LinesDraw = False

    End Function

    ''' <summary>
    ''' Converts fractional grid coordinates to drawing coordinates in place; e.g. lx=1000, di=2 and
    ''' X=3.5 give 1007.
    ''' </summary>
    Public Sub trans(ByRef X As Double, ByRef Y As Double)
        X = CDbl((lx + X * di))
        Y = CDbl(ly + Y * dj)
    End Sub
    ''' <summary>
    ''' Writes one contour segment between the grid points (x1,y1) and (x2,y2) at elevation Ha*dH to
    ''' the first sublayer, in sorted order, whose interval it fits, and may add a rotated elevation
    ''' label on unit 8.
    ''' </summary>
    Private Sub kav(ByVal Ha As Object, ByVal dH As Object, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef locallayer() As GeneralParameters.contourslayertype, ByRef l1() As String, ByRef autoelevations() As Short, ByVal rum As Boolean, ByVal Elevation As Short, ByVal iy As Short, ByVal wide As Double, ByVal up As Double, ByVal nformat As Short, ByVal barracks As Short, ByVal style As String)
        Dim xx As Object 'Ha = value number in dxf 1.20002... 2000.23... ect

        Dim iy1 As Object
        Dim m As Object
        Dim output_value, text As String
        Dim atp, dwr, intec As Object
        Dim x0, y0 As Object
        Dim j As Object
        Dim z1 As Double = 180 / 3.1416
        xx = Ha * dH

        Call trans(x1, y1)


        Call trans(x2, y2)
        intec = False

        ' Intervals are tried largest first: 0 takes any value, 1 needs a whole number and others
        ' need an exact multiple. E.g. sublayers 5, 1 and 0.5 put 10 on the 5 layer, 3 on the 1
        ' layer and 3.5 on the 0.5 layer. The match is recorded in waschanged.
        For j = 0 To 4

            iy1 = sorted(j)

            If locallayer(iy1).Unused = 0 Then
                If locallayer(iy1).intervals = 1 Then
                    If xx = Int(xx) Then
                        intec = True
                        waschanged(CInt(iy1)) = True

                        Exit For
                    End If
                Else
                    If locallayer(iy1).intervals = 0 Then
                        intec = True
                        waschanged(CInt(iy1)) = True

                        Exit For
                    End If
                    m = xx / locallayer(CInt(iy1)).intervals
                    If m = Int(m) Then
                        intec = True
                        waschanged(CInt(iy1)) = True

                        Exit For

                    End If
                End If
            End If

        Next
        If intec Then

            ' Doubled sublayers get a two-vertex 3D POLYLINE (70=8, vertices flagged 32) with
            ' width up; the others get a LINE with z on both ends, optionally in the DASHED
            ' linetype. z is the contour value.
            If locallayer(CInt(iy1)).Doubled <> 0 Then

                PrintLine(3 + CInt(iy1), "0")
                PrintLine(3 + CInt(iy1), "POLYLINE")
                PrintLine(3 + CInt(iy1), "8")
                PrintLine(3 + CInt(iy1), l1(CInt(iy1)))
                PrintLine(3 + CInt(iy1), "66")
                PrintLine(3 + CInt(iy1), "1")
                PrintLine(3 + CInt(iy1), "70")
                PrintLine(3 + CInt(iy1), "8")
                PrintLine(3 + CInt(iy1), "40")
                PrintLine(3 + CInt(iy1), up)
                PrintLine(3 + CInt(iy1), "0")
                PrintLine(3 + CInt(iy1), "VERTEX")
                PrintLine(3 + CInt(iy1), "8")
                PrintLine(3 + CInt(iy1), l1(CInt(iy1)))
                PrintLine(3 + CInt(iy1), "10")
                PrintLine(3 + CInt(iy1), x1)
                PrintLine(3 + CInt(iy1), "20")
                PrintLine(3 + CInt(iy1), y1)
                PrintLine(3 + CInt(iy1), "30")
                PrintLine(3 + CInt(iy1), xx)
                PrintLine(3 + CInt(iy1), "70")
                PrintLine(3 + CInt(iy1), "32")
                PrintLine(3 + CInt(iy1), "0")
                PrintLine(3 + CInt(iy1), "VERTEX")
                PrintLine(3 + CInt(iy1), "8")
                PrintLine(3 + CInt(iy1), l1(CInt(iy1)))
                PrintLine(3 + CInt(iy1), "10")
                PrintLine(3 + CInt(iy1), x2)
                PrintLine(3 + CInt(iy1), "20")
                PrintLine(3 + CInt(iy1), y2)
                PrintLine(3 + CInt(iy1), "30")
                PrintLine(3 + CInt(iy1), xx)
                PrintLine(3 + CInt(iy1), "70")
                PrintLine(3 + CInt(iy1), "32")
                PrintLine(3 + CInt(iy1), "0")
                PrintLine(3 + CInt(iy1), "SEQEND")
            Else

                PrintLine(3 + CInt(iy1), "0")
                PrintLine(3 + CInt(iy1), "LINE")
                PrintLine(3 + CInt(iy1), "8")
                PrintLine(3 + CInt(iy1), l1(CInt(iy1)))
                If locallayer(CInt(iy1)).Dashed <> 0 Then
                    PrintLine(3 + CInt(iy1), "6")
                    PrintLine(3 + CInt(iy1), "DASHED")
                End If
                PrintLine(3 + CInt(iy1), "10")
                PrintLine(3 + CInt(iy1), x1)
                PrintLine(3 + CInt(iy1), "20")
                PrintLine(3 + CInt(iy1), y1)
                PrintLine(3 + CInt(iy1), "30")
                PrintLine(3 + CInt(iy1), xx)
                PrintLine(3 + CInt(iy1), "11")
                PrintLine(3 + CInt(iy1), x2)
                PrintLine(3 + CInt(iy1), "21")
                PrintLine(3 + CInt(iy1), y2)
                PrintLine(3 + CInt(iy1), "31")
                PrintLine(3 + CInt(iy1), xx)
            End If
        End If


        ' Labels come only from the row pass, on rows 10, 50, 90 and so on, with Elevation 1, and
        ' never for the value last labelled on the row. iy1 is the matched sublayer, or the last
        ' sorted one when none matched.
        If autoelevations(CInt(iy1)) = 1 Then
            If rum = True Then
                If iy Mod 40 = 10 Then


                    If Elevation = 1 Then
                        If lastlabel IsNot Nothing AndAlso xx = lastlabel Then

                        Else
                            dwr = x2 - x1
                            atp = y2 - y1
                            ' The tiny term keeps vertical segments from dividing by zero; the
                            ' text starts at the segment's left end and is lifted by up at right
                            ' angles to it.
                            Ha = Math.Atan(atp / (dwr + 0.0000000001))
                            If dwr < 0 Then

                                x0 = x2
                                y0 = y2
                            Else
                                x0 = x1
                                y0 = y1
                            End If

                            x0 = x0 - up * Math.Sin(Ha)
                            y0 = y0 + up * Math.Cos(Ha)


                            PrintLine(8, "0")
                            PrintLine(8, "TEXT")
                            PrintLine(8, "8")
                            PrintLine(8, l1(5))
                            PrintLine(8, "10")
                            PrintLine(8, x0)
                            PrintLine(8, "20")
                            PrintLine(8, y0)
                            PrintLine(8, "30")
                            PrintLine(8, xx)
                            PrintLine(8, "40")
                            PrintLine(8, wide)
                            PrintLine(8, "50")
                            PrintLine(8, Ha * z1)
                            ' Rounded to two decimals: 12.345 becomes Int(1234.5+0.5)/100 = 12.35.
                            m = xx * 100
                            m = Int(m + 0.5)
                            m = m / 100
                            If nformat = 1 Then output_value = Extensions.Format(m, "0.00") Else output_value = LTrim(Str(m))

                            If barracks = 1 Then
                                text = "[" & output_value & "]"
                            Else
                                text = output_value
                            End If
                            PrintLine(8, "1")
                            PrintLine(8, text)

                            PrintLine(8, "7")
                            PrintLine(8, style)
                            lastlabel = xx
                        End If
                    End If
                End If
            End If


        End If



    End Sub

End Module

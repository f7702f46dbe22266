Option Strict Off
Option Explicit On

''' <summary>
''' The centre line's points for drawing and export, and its drawing into the road layer files
''' (project.l&lt;n&gt;, already headed by Dxftable): the centre line, the IP polygon with the IP
''' names, and the element points with their stations.
''' </summary>
Public Module RoadCenterLine2

    ''' <summary>
    ''' The points of the centre line in cx, cy and their stations in lTot2: 1 is the first IP, then
    ''' four a curve (TS, SC, CS, ST of IP i at 4i - 6 to 4i - 3), and 4 nIP - 6 the last IP. Per inner
    ''' IP i: the arc centre (FSTAN2, TStan2), its radius and CurvType +1 turning left, -1 right.
    ''' JPoint returns the number of points.
    ''' </summary>
    Public Sub CenterLine2(ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByRef FSTAN2() As Double, ByRef TStan2() As Double, ByRef radius2() As Double, ByRef CurvType() As Short, ByVal nIP As Short, ByRef lTot2() As Single, ByRef cx() As Double, ByRef cy() As Double, Optional ByRef JPoint As Object = 0)
        Dim a As RoadCenterLine.Align = RoadCenterLine.Build(X, Y, clo, r, clo2, nIP)
        Dim m As Integer = Math.Max(1, 4 * nIP - 6)
        ReDim cx(m), cy(m), lTot2(m), FSTAN2(nIP), TStan2(nIP), radius2(nIP), CurvType(nIP)
        If nIP < 1 Then Exit Sub
        cx(1) = X(1) : cy(1) = Y(1)
        For i As Integer = 2 To nIP
            Dim j As Integer = 4 * i - 6
            cx(j) = a.TSx(i) : cy(j) = a.TSy(i) : lTot2(j) = a.StTS(i)
            If i = nIP Then Exit For
            cx(j + 1) = a.SCx(i) : cy(j + 1) = a.SCy(i) : lTot2(j + 1) = a.StSC(i)
            cx(j + 2) = a.CSx(i) : cy(j + 2) = a.CSy(i) : lTot2(j + 2) = a.StCS(i)
            cx(j + 3) = a.STx(i) : cy(j + 3) = a.STy(i) : lTot2(j + 3) = a.StST(i)
            FSTAN2(i) = a.Cx(i) : TStan2(i) = a.Cy(i) : radius2(i) = a.Rad(i) : CurvType(i) = a.Side(i)
        Next
        JPoint = m
    End Sub

    ''' <summary>Draws the road's centre line as a 2D polyline of lines, arcs (bulges) and clothoids. Returns 1, or 3 when the user stops at an overlap.</summary>
    Public Function DrawCenterLinePolyline(ByRef ip() As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short,
                                           ByVal file1 As String, ByVal file2 As String, ByVal gasFile1 As String, ByVal gasFile2 As String, ByVal gasFile3 As String, ByVal elemFile As String,
                                           ByVal layer1 As String, ByVal layer2 As String, ByVal gasLayer1 As String, ByVal gasLayer2 As String, ByVal gasLayer3 As String, ByVal elemLayer As String,
                                           ByVal sca As Single, ByVal road As String, ByVal roadName As String, ByVal flag As Boolean, ByRef firstitem() As String) As Short
        Return Draw(ip, X, Y, clo, r, clo2, nIP, file1, file2, elemFile, layer1, layer2, elemLayer, sca, road, roadName, False)
    End Function

    ''' <summary>As DrawCenterLinePolyline with a 3D polyline at the design profile's levels.</summary>
    Public Function DrawCenterLine3DPoly(ByRef ip() As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short,
                                         ByVal file1 As String, ByVal file2 As String, ByVal elemFile As String, ByVal layer1 As String, ByVal layer2 As String, ByVal elemLayer As String,
                                         ByVal sca As Single, ByVal road As String, ByVal roadName As String, ByVal flag As Boolean, ByRef firstitem() As String) As Short
        Return Draw(ip, X, Y, clo, r, clo2, nIP, file1, file2, elemFile, layer1, layer2, elemLayer, sca, road, roadName, True)
    End Function

    Private Sub Trailer()
        PrintLine(3, "0") : PrintLine(3, "ENDSEC") : PrintLine(3, "0") : PrintLine(3, "EOF")
        FileClose(3)
    End Sub

    Private Function Draw(ByRef ip() As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short,
                          ByVal file1 As String, ByVal file2 As String, ByVal elemFile As String, ByVal layer1 As String, ByVal layer2 As String, ByVal elemLayer As String,
                          ByVal sca As Single, ByVal road As String, ByVal roadName As String, ByVal d3 As Boolean) As Short
        Dim par As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(par)
        Dim a As RoadCenterLine.Align = RoadCenterLine.Build(X, Y, clo, r, clo2, nIP)
        For i As Integer = 2 To nIP - 1
            If a.Overlap(i) > 0 Then
                If MsgBox(convertstring("Road name", par.lang) & " : " & roadName & "  " & ip(i) & " " & convertstring("Cloto. in - Cloto. out overlap", par.lang) & vbCr &
                          convertstring("Press OK to continue or Cancel to Abort", par.lang), MsgBoxStyle.OkCancel, "Warning!") = MsgBoxResult.Cancel Then Return 3
            End If
        Next
        Dim h As Double = IIf(sca > 0, sca / 500, 1), px, py, ph As Double
        FileClose(3)
        FileOpen(3, file1, OpenMode.Append)
        If d3 Then
            ' Every 5 m and at each element's ends, at the design profile's level there.
            Dim st() As Single = Nothing, el() As Single = Nothing, nl As Short
            ROADS.GetLong2(st, el, nl, "longdes", road)
            PrintLine(3, "0") : PrintLine(3, "POLYLINE") : PrintLine(3, "8") : PrintLine(3, layer1) : PrintLine(3, "66") : PrintLine(3, "1") : PrintLine(3, "70") : PrintLine(3, "8")
            For e As Integer = 1 To a.n
                Dim k As Integer = Math.Max(1, CInt(Math.Ceiling(a.Len(e) / 5)))
                For j As Integer = IIf(e = 1, 0, 1) To k
                    Dim s As Double = a.S0(e) + a.Len(e) * j / k
                    a.At(s, px, py, ph)
                    RoadLayout.vertex(layer1, px, py, Level(st, el, nl, s), 0)
                Next
            Next
            RoadLayout.qend(layer1)
        Else
            RoadLayout.Qstart(layer1)
            RoadLayout.vertex(layer1, X(1), Y(1))
            For i As Integer = 2 To nIP
                RoadLayout.vertex(layer1, a.TSx(i), a.TSy(i))
                If i < nIP AndAlso a.Rad(i) > 0 Then
                    RoadCenterLine.cloto(layer1, a.TSx(i), a.TSy(i), X(i), Y(i), a.StSC(i) - a.StTS(i), a.Rad(i), a.Side(i))
                    RoadLayout.vertexb(layer1, a.SCx(i), a.SCy(i), 0, Math.Tan(RoadEXTRAC.dalfa(a.SCx(i), a.SCy(i), a.Cx(i), a.Cy(i), a.CSx(i), a.CSy(i)) / 4))
                    RoadLayout.vertex(layer1, a.CSx(i), a.CSy(i))
                    RoadCenterLine.cloto2(layer1, a.STx(i), a.STy(i), X(i), Y(i), a.StST(i) - a.StCS(i), a.Rad(i), -a.Side(i))
                    RoadLayout.vertex(layer1, a.STx(i), a.STy(i))
                End If
            Next
            RoadLayout.qend(layer1)
        End If
        Trailer()
        ' The IP polygon and the IP names.
        FileOpen(3, file2, OpenMode.Append)
        RoadLayout.Qstart(layer2)
        For i As Integer = 1 To nIP
            RoadLayout.vertex(layer2, X(i), Y(i))
        Next
        RoadLayout.qend(layer2)
        For i As Integer = 1 To nIP
            RoadLayout.Text(layer2, X(i) + h, Y(i) + h, 2 * h, 0)
            PrintLine(3, ip(i))
        Next
        Trailer()
        ' The element points with their names and stations.
        FileOpen(3, elemFile, OpenMode.Append)
        Dim nm() As String = {"TS", "SC", "CS", "ST"}
        For i As Integer = 2 To nIP - 1
            If a.Rad(i) = 0 Then Continue For
            Dim ex() As Double = {a.TSx(i), a.SCx(i), a.CSx(i), a.STx(i)}, ey() As Double = {a.TSy(i), a.SCy(i), a.CSy(i), a.STy(i)}
            Dim es() As Double = {a.StTS(i), a.StSC(i), a.StCS(i), a.StST(i)}
            For k As Integer = 0 To 3
                If k = 1 And es(1) = es(0) Or k = 3 And es(3) = es(2) Then Continue For
                RoadLayout.kav1(elemLayer, ex(k) - h, ey(k) - h, ex(k) + h, ey(k) + h)
                RoadLayout.kav1(elemLayer, ex(k) - h, ey(k) + h, ex(k) + h, ey(k) - h)
                RoadLayout.Text(elemLayer, ex(k) + h, ey(k) - 2 * h, h, 0)
                PrintLine(3, nm(k) & " " & Format(es(k), "0.00"))
            Next
        Next
        Trailer()
        Return 1
    End Function

    ''' <summary>The level at station s on the profile (st, el) 1 to n; 0 with no profile.</summary>
    Private Function Level(ByRef st() As Single, ByRef el() As Single, ByVal n As Short, ByVal s As Double) As Double
        If n < 1 Then Return 0
        If s <= st(1) Or n = 1 Then Return el(1)
        For i As Integer = 2 To n
            If s <= st(i) Then Return RoadLayout.inter(st(i - 1), el(i - 1), st(i), el(i), s)
        Next
        Return el(n)
    End Function

End Module

Option Strict Off
Option Explicit On

Partial Module TopographyGeometry

    ''' <summary>
    ''' Shows a row of an older coordinates screen (TcoorA, DcoorA) in that screen's point fields:
    ''' name, X, Y, Z, code and angle.
    ''' </summary>
    Public Sub CoorDealBuilder(ByVal item As ListViewItem)
        Try
            If item Is Nothing OrElse item.ListView Is Nothing Then Exit Sub
            Dim f As Object = item.ListView.FindForm()
            Dim fields() As Object = {f.CoordealName, f.CoordealX, f.CoordealY, f.CoordealZ, f.CoordealCode, f.CoordealAngle}
            For k As Integer = 0 To 5
                fields(k).Text = If(k = 0, item.Text, If(item.SubItems.Count > k, item.SubItems(k).Text, ""))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Shows a coordinates line (the 173-column form) in the point fields of the older topography screen.</summary>
    Public Sub MakeCoorDealFromCoorlist(ByVal line As String)
        Dim item As New ListViewItem()
        acad.makeListitems(line, item)
        Dim fields() As Object = {tcoor.CoordealName, tcoor.CoordealX, tcoor.CoordealY, tcoor.CoordealZ, tcoor.CoordealCode}
        For k As Integer = 0 To 4
            fields(k).Text = If(k = 0, item.Text, item.SubItems(k).Text)
        Next
    End Sub


    ''' <summary>The heading (radians from the x axis) of the road centre line through the IPs at station st.</summary>
    Public Function RoadAlfa(ByRef xIP() As Double, ByRef yIP() As Double, ByRef clo1() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal nIP As Short, ByVal st As Double) As Double
        Dim ang As Object = 0, px As Object = 0, py As Object = 0
        RoadCenterLine.OnCenter2(xIP, yIP, clo1, r, clo2, Nothing, Nothing, Nothing, nIP, Nothing, Nothing, Nothing, st, ang, px, py)
        Return CDbl(ang)
    End Function

    ''' <summary>
    ''' Cuts the lines lines(1..count) with the polygon (xc, yc 1..n) and keeps, as new lines in
    ''' kept(1..keptCount), their pieces outside it (mode 1, the inside is erased) or inside it
    ''' (mode 2, the outside is erased); mode 0 keeps the lines whole. A cut point takes its
    ''' height on the straight piece and the name "&lt;Noname&gt;".
    ''' </summary>
    Public Sub DevideBreakLine(ByVal xc() As Double, ByVal yc() As Double, ByVal n As Integer, ByVal lines() As breakline_type, ByVal count As Integer, ByRef kept() As breakline_type, ByRef keptCount As Integer, ByVal mode As Short)
        Dim result As New List(Of breakline_type)
        For i As Integer = 1 To count
            Dim l As breakline_type = lines(i)
            If mode = 0 Or l.numberofcoor < 2 Then result.Add(l) : Continue For
            Dim px As New List(Of Double), py As New List(Of Double), ph As New List(Of Single), pn As New List(Of String)
            Dim flush = Sub()
                            If px.Count >= 2 Then
                                Dim piece As breakline_type = l.Clone()
                                piece.numberofcoor = px.Count
                                piece.Coorx = (New Double() {0}).Concat(px).ToArray() : piece.Coory = (New Double() {0}).Concat(py).ToArray()
                                piece.CoorH = (New Single() {0}).Concat(ph).ToArray() : piece.CoorName = (New String() {""}).Concat(pn).ToArray()
                                ReDim piece.Coorrad(px.Count)
                                piece.closed = 0
                                result.Add(piece)
                            End If
                            px.Clear() : py.Clear() : ph.Clear() : pn.Clear()
                        End Sub
            For j As Integer = 1 To l.numberofcoor - 1
                ' The parameters along the piece where it crosses the polygon's sides.
                Dim cuts As New List(Of Double) From {0, 1}
                For k As Integer = 1 To n
                    Dim k2 As Integer = If(k = n, 1, k + 1)
                    Dim dx = l.Coorx(j + 1) - l.Coorx(j), dy = l.Coory(j + 1) - l.Coory(j), ex = xc(k2) - xc(k), ey = yc(k2) - yc(k)
                    Dim d As Double = dx * ey - dy * ex
                    If d = 0 Then Continue For
                    Dim t As Double = ((xc(k) - l.Coorx(j)) * ey - (yc(k) - l.Coory(j)) * ex) / d
                    Dim u As Double = ((xc(k) - l.Coorx(j)) * dy - (yc(k) - l.Coory(j)) * dx) / d
                    If t > 0 And t < 1 And u >= 0 And u <= 1 Then cuts.Add(t)
                Next
                cuts.Sort()
                For c As Integer = 0 To cuts.Count - 2
                    Dim tm As Double = (cuts(c) + cuts(c + 1)) / 2
                    Dim inside As Boolean = Contours2.InsidePolygon(l.Coorx(j) + tm * (l.Coorx(j + 1) - l.Coorx(j)), l.Coory(j) + tm * (l.Coory(j + 1) - l.Coory(j)), xc, yc, n)
                    If inside = (mode = 2) Then
                        For Each t As Double In {cuts(c), cuts(c + 1)}
                            Dim x As Double = l.Coorx(j) + t * (l.Coorx(j + 1) - l.Coorx(j)), y As Double = l.Coory(j) + t * (l.Coory(j + 1) - l.Coory(j))
                            If px.Count > 0 AndAlso px(px.Count - 1) = x And py(py.Count - 1) = y Then Continue For
                            px.Add(x) : py.Add(y) : ph.Add(CSng(l.CoorH(j) + t * (l.CoorH(j + 1) - l.CoorH(j))))
                            pn.Add(If(t = 0, l.CoorName(j), If(t = 1, l.CoorName(j + 1), "<Noname>")))
                        Next
                    Else
                        flush()
                    End If
                Next
            Next
            flush()
        Next
        keptCount = result.Count
        ReDim kept(keptCount)
        For i As Integer = 1 To keptCount
            kept(i) = result(i - 1)
        Next
    End Sub

End Module

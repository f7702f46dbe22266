Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' The road profile (long section): levels along a profile given by stations and elevations (OnLong),
''' the design grade with its vertical curves (OnLong2), levels on a triangulated surface (Level3,
''' Level2B), the ground profile under a road's centre line (GetLongData), the long section drawing
''' (longROAD2, LongROAD) and the utilities crossing the profile (Cross_Remark).
''' Profile arrays are 1-based (1..n) as the callers fill them; surface heights are stored in
''' hundredths above lh, as the .cor/.dor files hold them.
''' </summary>
Public Module RoadLongt

    ''' <summary>A utility crossing the profile (the Utilities grid: station, name, level, depth, diameter).</summary>
    Public Structure Cross_Remark
        Dim st As String
        Dim Name As String
        Dim elev As String
        Dim depth As String
        Dim diam As String
    End Structure

    Private TriHint As Integer

    ''' <summary>The level at station x of the broken line (xs(i), ys(i)), i = 1..n; 0 outside it.</summary>
    Public Sub OnLong(ByRef xs As Object, ByRef ys As Object, ByVal n As Integer, ByVal x As Double, ByRef y As Object)
        y = 0
        If n < 1 OrElse Not IsArray(xs) OrElse Not IsArray(ys) Then Exit Sub
        If n > UBound(xs) Then n = UBound(xs)
        If n = 1 Then
            If x = xs(1) Then y = ys(1)
            Exit Sub
        End If
        For i As Integer = 1 To n - 1
            If x >= xs(i) And x <= xs(i + 1) Then
                y = RoadLayout.inter(xs(i), ys(i), xs(i + 1), ys(i + 1), x)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The design level at station x: grades between the PVIs (st, el) and, at each inner PVI, a
    ''' parabolic vertical curve of total length tt(i) (2T) centred on it. 0 outside the profile.
    ''' </summary>
    Public Sub OnLong2(ByRef st As Object, ByRef el As Object, ByRef tt As Object, ByVal n As Integer, ByVal x As Double, ByRef y As Object, Optional ByVal flag As Boolean = False)
        y = 0
        If n < 2 OrElse Not IsArray(st) Then Exit Sub
        If n > UBound(st) Then n = UBound(st)
        If x < st(1) Or x > st(n) Then Exit Sub
        For i As Integer = 2 To n - 1
            Dim L As Double = Val(tt(i) & "")
            If L > 0 And st(i) <> st(i - 1) And st(i + 1) <> st(i) Then
                Dim g1 As Double = (el(i) - el(i - 1)) / (st(i) - st(i - 1))
                Dim g2 As Double = (el(i + 1) - el(i)) / (st(i + 1) - st(i))
                Dim bvc As Double = st(i) - L / 2
                If x >= bvc And x <= st(i) + L / 2 Then
                    Dim d As Double = x - bvc
                    y = el(i) - g1 * L / 2 + g1 * d + (g2 - g1) / (2 * L) * d * d
                    Exit Sub
                End If
            End If
        Next
        OnLong(st, el, n, x, y)
    End Sub

    ''' <summary>The triangle (1-based) of the surface that holds (x, y), or 0.</summary>
    Private Function FindTriangle(ByVal x As Double, ByVal y As Double, ByRef px As Object, ByRef py As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object, ByRef w1 As Double, ByRef w2 As Double, ByRef w3 As Double) As Integer
        If Not IsArray(t1) OrElse Not IsArray(px) Then Return 0
        Dim n As Integer = UBound(t1)
        For k As Integer = 0 To n - 1
            Dim i As Integer = (k + TriHint) Mod n + 1
            Dim a As Integer = t1(i), b As Integer = t2(i), c As Integer = t3(i)
            If a < 1 Or b < 1 Or c < 1 Or a > UBound(px) Or b > UBound(px) Or c > UBound(px) Then Continue For
            Dim d As Double = (py(b) - py(c)) * (px(a) - px(c)) + (px(c) - px(b)) * (py(a) - py(c))
            If d = 0 Then Continue For
            w1 = ((py(b) - py(c)) * (x - px(c)) + (px(c) - px(b)) * (y - py(c))) / d
            w2 = ((py(c) - py(a)) * (x - px(c)) + (px(a) - px(c)) * (y - py(c))) / d
            w3 = 1 - w1 - w2
            If w1 >= -0.000001 And w2 >= -0.000001 And w3 >= -0.000001 Then
                TriHint = i - 1
                Return i
            End If
        Next
        Return 0
    End Function

    ''' <summary>The stored height (hundredths) of the surface at (x, y), or -99999.99 off it.</summary>
    Private Function RawLevel(ByVal x As Double, ByVal y As Double, ByRef px As Object, ByRef py As Object, ByRef pz As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object) As Double
        Dim w1, w2, w3 As Double
        Dim i As Integer = FindTriangle(x, y, px, py, t1, t2, t3, w1, w2, w3)
        If i = 0 Then Return -99999.99
        Return w1 * pz(t1(i)) + w2 * pz(t2(i)) + w3 * pz(t3(i))
    End Function

    ''' <summary>The level (metres) of the surface (points px, py, pz; triangles t1..t3) at (x, y); -5000 off it.</summary>
    Public Function Level3(ByVal x As Double, ByVal y As Double, ByRef px As Object, ByRef py As Object, ByRef pz As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object, Optional ByVal flag As Object = 0) As Single
        Try
            Dim z As Double = RawLevel(x, y, px, py, pz, t1, t2, t3)
            If z = -99999.99 Then Return -5000
            Return CSng(z / 100 + lh)
        Catch
            Return -5000
        End Try
    End Function

    ''' <summary>As Level3, for a picked point.</summary>
    Public Function Level3forPick(ByVal x As Double, ByVal y As Double, ByRef px As Object, ByRef py As Object, ByRef pz As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object, Optional ByVal flag As Boolean = False) As Single
        Return Level3(x, y, px, py, pz, t1, t2, t3)
    End Function

    Private SurfX(1)(), SurfY(1)(), SurfZ(1)() As Double
    Private SurfT1(1)(), SurfT2(1)(), SurfT3(1)() As Integer
    Private SurfFile(1) As String

    ''' <summary>
    ''' The stored height (hundredths) at (x, y) from the project's surface files: topography (.cor,
    ''' .tri) for 0, design (.dor, .dri) for 1; -99999.99 off the surface.
    ''' </summary>
    Public Function Level2B(ByVal x As Double, ByVal y As Double, ByVal surface As Short) As Single
        Try
            Dim s As Integer = If(surface = 0, 0, 1)
            Dim pf As String = project & If(s = 0, ".cor", ".dor"), tf As String = project & If(s = 0, ".tri", ".dri")
            Dim stamp As String = pf & File.GetLastWriteTime(pf).Ticks & File.GetLastWriteTime(tf).Ticks
            If SurfFile(s) <> stamp Then
                Dim np, nt As Object
                GlobalFunctions.ReadFromFiles(SurfX(s), SurfY(s), SurfZ(s), SurfT1(s), SurfT2(s), SurfT3(s), pf, tf, np, nt)
                SurfFile(s) = stamp
            End If
            Return CSng(RawLevel(x, y, SurfX(s), SurfY(s), SurfZ(s), SurfT1(s), SurfT2(s), SurfT3(s)))
        Catch
            Return -99999.99
        End Try
    End Function

    ''' <summary>Starts the triangle search of the next levels at the triangle under (x1, y1).</summary>
    Public Sub FindTriDist(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef px As Object, ByRef py As Object, ByRef t1 As Object, ByRef t2 As Object, ByRef t3 As Object)
        Dim w1, w2, w3 As Double
        Try
            FindTriangle(x1, y1, px, py, t1, t2, t3, w1, w2, w3)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The ground profile under a road's centre line (IPs X, Y with clothoids and radii, nIP of
    ''' them): the surface of the points and triangles files is read and its level taken every
    ''' interval metres (5 when none is given) and at the end. The stations and levels go to st and
    ''' el (1..n). EXIT5 is set when there is no centre line or no surface.
    ''' </summary>
    Public Sub GetLongData(ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Integer, ByVal flag As Object,
                           ByRef st As Object, ByRef el As Object, ByRef n As Object, ByVal gFile As Object, ByVal pointsFile As Object, ByVal trianglesFile As Object,
                           Optional ByVal interval As Object = 5, Optional ByVal flag2 As Object = 0, Optional ByVal s As Object = "")
        SampleProfile(X, Y, clo, r, clo2, nIP, 0, st, el, n, CStr(pointsFile), CStr(trianglesFile), Val(interval & ""))
    End Sub

    ''' <summary>The ground profile along the line at offset off (as RoadCenterLine.OnCenterLine takes it) of a centre line.</summary>
    Public Sub SampleProfile(ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Integer, ByVal off As Double,
                             ByRef st As Object, ByRef el As Object, ByRef n As Object, ByVal pointsFile As String, ByVal trianglesFile As String, ByVal interval As Double)
        Dim px(), py() As Double, pz() As Single, t1(), t2(), t3() As Integer, np, nt As Object
        Dim xs() As Single = {0}, ys() As Single = {0}
        n = 0
        EXIT5 = False
        Try
            If nIP < 2 Then EXIT5 = True : GoTo done
            GlobalFunctions.ReadFromFiles(px, py, pz, t1, t2, t3, pointsFile, trianglesFile, np, nt)
            If nt = 0 Then EXIT5 = True : GoTo done
            Dim ox, oy, total As Object
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, 0, 0, ox, oy, total)
            Dim stp As Double = If(interval > 0, interval, 5)
            Dim k As Integer = 0
            Dim d As Double = 0
            Do
                If d > total Then d = total
                RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, d, off, ox, oy, total)
                Dim h As Single = Level3(ox, oy, px, py, pz, t1, t2, t3)
                If h <> -5000 Then
                    k += 1
                    ReDim Preserve xs(k) : ReDim Preserve ys(k)
                    xs(k) = d : ys(k) = h
                End If
                If d >= total Then Exit Do
                d += stp
            Loop
            n = k
        Catch
            EXIT5 = True
        End Try
done:
        st = CopyTo(st, xs) : el = CopyTo(el, ys)
    End Sub

    ''' <summary>The values in an array of the element type of the caller's array (Single when none).</summary>
    Private Function CopyTo(ByVal template As Object, ByVal v() As Single) As Object
        Dim t As Type = If(IsArray(template), template.GetType().GetElementType(), GetType(Single))
        Dim a As Array = Array.CreateInstance(t, v.Length)
        For i As Integer = 0 To v.Length - 1
            a.SetValue(Convert.ChangeType(v(i), t), i)
        Next
        Return a
    End Function

    ''' <summary>
    ''' Writes the long section as DXF: existing ground (layer LONGEXIST), the design grade with its
    ''' vertical curves (LONGDESIGN), the datum line and, at every section station (or every dx
    ''' metres when there are none) between FromSt and ToSt, the station and both levels under the
    ''' datum. Stations are drawn 1:1 from FromSt, levels exaggerated by HScale / VScale above the
    ''' datum. The datum (a whole metre 2 m under the lowest level) is returned in Datum; a Datum
    ''' given with fixDatum is kept. For the frames division (PrintSect 2) sheet frames follow.
    ''' </summary>
    Public Sub longROAD2(ByVal FileName As Object, ByVal smooth As Object, ByRef sectSt As Object, ByRef sectNames As Object, ByVal nSect As Object,
                         ByRef exSt As Object, ByRef exEl As Object, ByVal nEx As Object, ByRef desSt As Object, ByRef desEl As Object, ByRef desTT As Object, ByVal nDes As Object,
                         ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Object,
                         ByVal HScale As Object, ByVal VScale As Object, ByRef Datum As Object, ByVal FromSt As Object, ByVal ToSt As Object,
                         Optional ByVal dx As Object = 20, Optional ByVal prtial As Object = 0, Optional ByVal fixDatum As Boolean = False)
        Dim a As Double = Val(FromSt & ""), b As Double = Val(ToSt & "")
        Dim ne As Integer = Val(nEx & ""), nd As Integer = Val(nDes & "")
        Try
            If ne > 0 AndAlso b <= a Then b = exSt(ne)
            If nd > 1 AndAlso b <= a Then b = desSt(nd)
            Dim ex As Double = If(Val(VScale & "") > 0 And Val(HScale & "") > 0, Val(HScale & "") / Val(VScale & ""), 10)
            Dim lo As Double = Double.MaxValue
            For i As Integer = 1 To ne
                If exSt(i) >= a And exSt(i) <= b Then lo = Math.Min(lo, exEl(i))
            Next
            For i As Integer = 1 To nd
                If desSt(i) >= a And desSt(i) <= b Then lo = Math.Min(lo, desEl(i))
            Next
            If lo = Double.MaxValue Then lo = 0
            If Not (fixDatum And Val(Datum & "") <> 0) Then Datum = Math.Floor(lo) - 2
            Dim dat As Double = Val(Datum & "")
            Dim th As Double = 2.5
            FileClose(3)
            FileOpen(3, CStr(FileName), OpenMode.Output)
            PrintLine(3, "0" & vbCrLf & "SECTION" & vbCrLf & "2" & vbCrLf & "ENTITIES")
            Dim ly As String = "LONGEXIST"
            If ne > 1 Then
                RoadLayout.Qstart(ly)
                For i As Integer = 1 To ne
                    If exSt(i) >= a And exSt(i) <= b Then RoadLayout.vertex(ly, exSt(i) - a, (exEl(i) - dat) * ex)
                Next
                RoadLayout.qend(ly)
            End If
            ly = "LONGDESIGN"
            If nd > 1 Then
                RoadLayout.Qstart(ly)
                Dim s As Double = Math.Max(a, desSt(1)), e As Double = Math.Min(b, desSt(nd)), z As Object = 0
                Do
                    OnLong2(desSt, desEl, desTT, nd, s, z)
                    RoadLayout.vertex(ly, s - a, (z - dat) * ex)
                    If s >= e Then Exit Do
                    s = Math.Min(s + 1, e)
                Loop
                RoadLayout.qend(ly)
            End If
            ly = "LONGDATUM"
            RoadLayout.kav1(ly, 0, 0, b - a, 0)
            RoadLayout.Text(ly, 0, th, th, 0) : PrintLine(3, "DATUM " & makestring(dat, False))
            Dim marks As New List(Of Double)
            For i As Integer = 1 To Val(nSect & "")
                If sectSt(i) >= a And sectSt(i) <= b Then marks.Add(sectSt(i))
            Next
            If marks.Count = 0 Then
                Dim stp As Double = If(Val(dx & "") > 0, Val(dx & ""), 20)
                Dim s As Double = a
                Do While s <= b + 0.0001
                    marks.Add(s) : s += stp
                Loop
            End If
            For Each s As Double In marks
                Dim ze, zd As Object
                OnLong(exSt, exEl, ne, s, ze)
                OnLong2(desSt, desEl, desTT, nd, s, zd)
                RoadLayout.kav1(ly, s - a, 0, s - a, -3 * th)
                RoadLayout.Text(ly, s - a, -th, th, 90) : PrintLine(3, makestring(s, False))
                If ze <> 0 Then RoadLayout.Text(ly, s - a, -2 * th - th, th * 0.8, 90) : PrintLine(3, "E" & makestring(ze, False))
                If zd <> 0 Then RoadLayout.Text(ly, s - a + th, -2 * th - th, th * 0.8, 90) : PrintLine(3, "D" & makestring(zd, False))
            Next
            If ROADS.PrintSect = 2 And Val(HScale & "") > 0 Then
                ' Frames division: a sheet frame (LONGFRAME) every 0.8 m of paper at the horizontal scale.
                Dim fw As Double = 0.8 * Val(HScale & ""), top As Double = (lo - dat) * ex
                For i As Integer = 1 To ne
                    top = Math.Max(top, (exEl(i) - dat) * ex)
                Next
                For i As Integer = 1 To nd
                    top = Math.Max(top, (desEl(i) - dat) * ex)
                Next
                Dim fx As Double = 0, fl As String = "LONGFRAME"
                Do While fx < b - a
                    RoadLayout.Qstart(fl, 1)
                    For Each c In {New Double() {fx, -4 * th}, New Double() {fx + fw, -4 * th}, New Double() {fx + fw, top + 2 * th}, New Double() {fx, top + 2 * th}}
                        RoadLayout.vertex(fl, c(0), c(1))
                    Next
                    RoadLayout.qend(fl)
                    fx += fw
                Loop
            End If
            PrintLine(3, "0" & vbCrLf & "ENDSEC" & vbCrLf & "0" & vbCrLf & "EOF")
        Catch
        Finally
            FileClose(3)
        End Try
    End Sub

    ''' <summary>The long section DXF of the automatic (scaled) output; a non-zero Datum is kept as the datum.</summary>
    Public Sub LongROAD(ByVal FileName As Object, ByVal smooth As Object, ByRef sectSt As Object, ByRef sectNames As Object, ByVal nSect As Object,
                        ByRef exSt As Object, ByRef exEl As Object, ByVal nEx As Object, ByRef desSt As Object, ByRef desEl As Object, ByRef desTT As Object, ByVal nDes As Object,
                        ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Object,
                        ByVal HScale As Object, ByVal VScale As Object, ByRef Datum As Object, ByVal dire As Object, ByVal dx As Object, ByVal prtial As Object,
                        Optional ByVal mode As Object = 1, Optional ByRef codes As Object = Nothing, Optional ByVal nCodes As Object = 0, Optional ByVal a1 As Object = 0, Optional ByVal a2 As Object = 0)
        Dim ne As Integer = Val(nEx & "")
        Dim b As Object = If(ne > 0, exSt(ne), 0)
        With RoadsVAList
            Dim f As Double = Val(.From1.Text), t As Double = Val(.To1.Text)
            If t > f Then b = t
            longROAD2(FileName, smooth, sectSt, sectNames, nSect, exSt, exEl, nEx, desSt, desEl, desTT, nDes, X, Y, clo, r, clo2, nIP, HScale, VScale, Datum, f, b, dx, prtial, True)
        End With
    End Sub

    ''' <summary>Reads the profile's utilities (table &lt;road&gt;LongUtil) into crossings(1..n).</summary>
    Public Sub GetLongUtilities(ByVal Road As String, ByRef crossings() As Cross_Remark, ByRef n As Short)
        n = 0
        ReDim crossings(0)
        Try
            If Not FindDbTable(Road & "LongUtil", "") Then Exit Sub
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "select * from [" & Road & "LongUtil] order by indexput")
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            Do While Not rs.EOF
                n += 1
                ReDim Preserve crossings(n)
                crossings(n).st = rs.Fields("st").Value & ""
                crossings(n).Name = rs.Fields("name1").Value & ""
                crossings(n).elev = rs.Fields("elev").Value & ""
                crossings(n).depth = rs.Fields("depth").Value & ""
                crossings(n).diam = rs.Fields("diam").Value & ""
                rs.MoveNext()
            Loop
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>Puts crossings(1..n) in the Utilities grid of the profile screen.</summary>
    Public Sub PutLongUtilScreen(ByRef crossings() As Cross_Remark, ByVal n As Short)
        With Longtdu.Utilities
            .Rows = 1
            .Rows = n + 2
            For i As Integer = 1 To n
                .set_TextMatrix(i, 1, crossings(i).st) : .set_TextMatrix(i, 2, crossings(i).Name)
                .set_TextMatrix(i, 3, crossings(i).elev) : .set_TextMatrix(i, 4, crossings(i).depth)
                .set_TextMatrix(i, 5, crossings(i).diam)
            Next
        End With
    End Sub

    ''' <summary>Reads the Utilities grid rows that have a station.</summary>
    Public Sub GetLongUtilScreen(ByRef crossings() As Cross_Remark, ByRef n As Short)
        n = 0
        ReDim crossings(0)
        With Longtdu.Utilities
            For i As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(i, 1)) <> "" Then
                    n += 1
                    ReDim Preserve crossings(n)
                    crossings(n).st = .get_TextMatrix(i, 1) : crossings(n).Name = .get_TextMatrix(i, 2)
                    crossings(n).elev = .get_TextMatrix(i, 3) : crossings(n).depth = .get_TextMatrix(i, 4)
                    crossings(n).diam = .get_TextMatrix(i, 5)
                End If
            Next
        End With
    End Sub

    ''' <summary>Orders crossings(1..n) by station.</summary>
    Public Sub SortLongUtil(ByRef crossings() As Cross_Remark, ByVal n As Short)
        If n < 2 Then Exit Sub
        Array.Sort(crossings, 1, n, Comparer(Of Cross_Remark).Create(Function(p, q) MyCsng(p.st).CompareTo(MyCsng(q.st))))
    End Sub

    ''' <summary>Writes crossings(1..n) as the road's profile utilities (table &lt;road&gt;LongUtil, made when missing).</summary>
    Public Sub PutLongUtilities(ByVal Road As String, ByRef crossings() As Cross_Remark, ByVal n As Short)
        Try
            If Not FindDbTable(Road & "LongUtil", "") Then
                Dim td As DAO.TableDef = db.CreateTableDef(Road & "LongUtil")
                For Each c As String In New String() {"st", "name1", "elev", "depth", "diam"}
                    td.Fields.Append(td.CreateField(c, DAO.DataTypeEnum.dbText, 40))
                Next
                td.Fields.Append(td.CreateField("indexput", DAO.DataTypeEnum.dbInteger))
                db.TableDefs.Append(td)
            End If
            db.Execute("delete * from [" & Road & "LongUtil]")
            Dim rs As DAO.Recordset = db.OpenRecordset(Road & "LongUtil", DAO.RecordsetTypeEnum.dbOpenTable)
            For i As Integer = 1 To n
                rs.AddNew()
                rs.Fields("st").Value = crossings(i).st : rs.Fields("name1").Value = crossings(i).Name
                rs.Fields("elev").Value = crossings(i).elev : rs.Fields("depth").Value = crossings(i).depth
                rs.Fields("diam").Value = crossings(i).diam : rs.Fields("indexput").Value = i
                rs.Update()
            Next
            rs.Close()
        Catch
        End Try
    End Sub
End Module

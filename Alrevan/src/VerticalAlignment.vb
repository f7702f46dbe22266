Option Strict Off
Option Explicit On

''' <summary>
''' Helpers of the vertical alignment screens: the ditch profiles taken from and given back to the
''' cross sections, the ground along an offset line, the automatic design alternative, grades at a
''' station, the design grid kept tidy and the wall polylines read from the drawing.
''' </summary>
Module VerticalAlignment

    ''' <summary>The line the design is read for: the centre line or a side.</summary>
    Public Enum ESideType As Short
        ES_CENTER = 0
        ES_LEFT = 1
    End Enum

    Public ReadOnly CHR13 As String = Chr(13)

    ''' <summary>A number with three decimals and a period, for CAD commands.</summary>
    Public Function makenum3(ByVal v As Object) As String
        Return CDbl(v).ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Gives the side design profiles (LongDESR, LongDESL) back to the cross sections: each
    ''' section's ditch invert becomes the profile's level at its station, and the sections are marked
    ''' for update.
    ''' </summary>
    Public Sub DichesFromVer(ByVal flag As String)
        Try
            For Each sd In {New String() {"LongDESR", "DITCHR1"}, New String() {"LongDESL", "DITCHL1"}}
                Dim st() As Single, el() As Single, n As Short
                GetLong2(st, el, n, sd(0), Globalvalue)
                If n < 2 Then Continue For
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & sd(1) & "]", DAO.RecordsetTypeEnum.dbOpenDynaset)
                Do While Not rs.EOF
                    Dim z As Object = 0
                    RoadLongt.OnLong(st, el, n, MyCsng(rs.Fields("st").Value & ""), z)
                    If z <> 0 Then rs.Edit() : rs.Fields("Invert").Value = makeC(z) : rs.Update()
                    rs.MoveNext()
                Loop
                rs.Close()
            Next
            db.Execute("update [" & Globalvalue & "names] set updatesect=True")
        Catch
        End Try
    End Sub

    ''' <summary>The ditch inverts of a side (1 right, -1 left) along the road, by station: st, el (1..n).</summary>
    Public Sub LongDitchDat(ByVal side As Short, ByVal offset As Object, ByRef st As Object, ByRef w As Object, ByRef el As Object, ByRef n As Object, ByRef check As Object, ByVal flag As Object)
        Dim s(0), e(0) As Single, k As Integer = 0
        Try
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & If(side > 0, "DITCHR1", "DITCHL1") & "]")
            Dim l As New SortedDictionary(Of Single, Single)
            Do While Not rs.EOF
                Dim inv As String = Trim(rs.Fields("Invert").Value & "")
                If inv <> "" AndAlso IsNumeric(inv) Then l(MyCsng(rs.Fields("st").Value & "")) = MyCsng(ConvertPoint(inv))
                rs.MoveNext()
            Loop
            ReDim s(l.Count), e(l.Count)
            For Each kv In l
                k += 1 : s(k) = kv.Key : e(k) = kv.Value
            Next
        Catch
        End Try
        st = s : el = e : n = k : check = k > 0
    End Sub

    Public Sub LongDitchDat2(ByVal side As Short, ByRef st As Object, ByRef el As Object, ByRef n As Object)
        Dim w, c As Object
        LongDitchDat(If(side = 1, 1S, -1S), 0, st, w, el, n, c, 0)
    End Sub

    ''' <summary>The ground profile along the line offset by the given distance to the left (side -1) or right (1) of the road's centre line.</summary>
    Public Sub OffsetGround(ByVal side As Short, ByVal offset As Single, ByRef X As Object, ByRef Y As Object, ByRef clo As Object, ByRef r As Object, ByRef clo2 As Object, ByVal nIP As Short,
                            ByRef lg() As Single, ByRef g() As Single, ByRef num As Short, ByVal corFile As String, ByVal triFile As String, ByVal gFile As String)
        RoadLongt.SampleProfile(X, Y, clo, r, clo2, nIP, -side * Math.Abs(offset), lg, g, num, corFile, triFile, 5)
    End Sub

    ''' <summary>
    ''' An automatic design profile on the ground profile (gx, gy, 1..n): the ground line thinned
    ''' to PVIs that keep every ground point within 0.5 m of the grade lines (steps of at least 20 m),
    ''' with vertical curves of curveLength (100 m when none) at the inner PVIs, shortened to fit
    ''' the grades either side. The PVIs go to st, el, tt (1..num).
    ''' </summary>
    Public Sub AutoDesign(ByRef gx() As Single, ByRef gy() As Single, ByVal n As Short, ByRef st() As Single, ByRef el() As Single, ByRef tt() As Single, ByRef num As Short, ByVal prevSlope As Single, ByVal curveLength As Single)
        num = 0
        If n < 2 Then Exit Sub
        Dim keep As New SortedSet(Of Integer) From {1, n}
        Dim stack As New Stack(Of Integer())
        stack.Push(New Integer() {1, n})
        Do While stack.Count > 0
            Dim s() As Integer = stack.Pop()
            Dim worst As Integer = 0, dmax As Double = 0.5
            For i As Integer = s(0) + 1 To s(1) - 1
                Dim d As Double = Math.Abs(gy(i) - RoadLayout.inter(gx(s(0)), gy(s(0)), gx(s(1)), gy(s(1)), gx(i)))
                If d > dmax And gx(i) - gx(s(0)) >= 20 And gx(s(1)) - gx(i) >= 20 Then dmax = d : worst = i
            Next
            If worst > 0 Then keep.Add(worst) : stack.Push(New Integer() {s(0), worst}) : stack.Push(New Integer() {worst, s(1)})
        Loop
        ReDim st(keep.Count), el(keep.Count), tt(keep.Count)
        For Each i As Integer In keep
            num += 1 : st(num) = gx(i) : el(num) = gy(i)
        Next
        Dim L As Single = If(curveLength > 0, curveLength, 100)
        For i As Integer = 2 To num - 1
            tt(i) = Math.Min(L, 2 * Math.Min(st(i) - st(i - 1), st(i + 1) - st(i)) * 0.9)
        Next
    End Sub

    ''' <summary>Makes the road's design alternatives table.</summary>
    Public Sub CreateAlternativeCenterlines(ByVal Road As String)
        Try
            If FindDbTable(Road & "VerticalAlternatives", "") Then Exit Sub
            Dim td As DAO.TableDef = db.CreateTableDef(Road & "VerticalAlternatives")
            td.Fields.Append(td.CreateField("nameA", DAO.DataTypeEnum.dbText, 50))
            td.Fields.Append(td.CreateField("indexalt", DAO.DataTypeEnum.dbInteger))
            For Each c As String In {"st", "Elevation", "TT"}
                td.Fields.Append(td.CreateField(c, DAO.DataTypeEnum.dbText, 20))
            Next
            td.Fields.Append(td.CreateField("INDEXPUT", DAO.DataTypeEnum.dbInteger))
            db.TableDefs.Append(td)
        Catch
        End Try
    End Sub

    ''' <summary>Drops the design grid's rows that have no station, keeping one empty row at the end.</summary>
    Public Sub DelEmpty(ByRef g As Object)
        On Error Resume Next
        For r As Integer = g.Rows - 2 To 1 Step -1
            If Trim(g.get_TextMatrix(r, 1) & "") = "" And Trim(g.get_TextMatrix(r, 2) & "") = "" Then g.RemoveItem(r)
        Next
        If Trim(g.get_TextMatrix(g.Rows - 1, 1) & "") <> "" Then g.AddItem("")
    End Sub

    Private Function Grade(ByRef xs As Object, ByRef ys As Object, ByVal n As Short, ByVal x As Double) As String
        If n < 2 Or Not IsArray(xs) Then Return ""
        For i As Integer = 1 To n - 1
            If x >= xs(i) And x <= xs(i + 1) And xs(i + 1) <> xs(i) Then Return makestring((ys(i + 1) - ys(i)) / (xs(i + 1) - xs(i)) * 100, False) & "%"
        Next
        Return ""
    End Function

    ''' <summary>The design grade (percent) at station x; "" off the design.</summary>
    Public Function DesignSlope(ByRef st As Object, ByRef el As Object, ByRef tt As Object, ByVal n As Short, ByVal x As Double) As String
        Return Grade(st, el, n, x)
    End Function

    ''' <summary>The ground grade (percent) at station x; "" off the profile.</summary>
    Public Function GroudSlope(ByRef st As Object, ByRef el As Object, ByVal n As Short, ByVal x As Double) As String
        Return Grade(st, el, n, x)
    End Function

    ''' <summary>Moves the main window's progress bar on by one step of a job of n steps.</summary>
    Public Sub AdvanceProgBar(ByVal n As Integer)
        On Error Resume Next
        If n <= 0 Then Exit Sub
        ew.ProgressBar.Value = Math.Min(100, ew.ProgressBar.Value + Math.Max(1, 100 \ n))
    End Sub

    ''' <summary>The vertices of the drawing's polylines on a layer: x in s, y in c (0-based); returns the count.</summary>
    Public Function GetPolylines(ByRef s() As String, ByRef c() As String, ByVal doc As Object, ByVal layer As String) As Short
        Dim xs As New List(Of String), ys As New List(Of String)
        Try
            For Each e As Object In doc.ModelSpace
                If UCase(e.Layer) = UCase(layer) AndAlso InStr(UCase(e.ObjectName), "POLYLINE") > 0 Then
                    Dim p() As Double = e.Coordinates
                    Dim d As Integer = If(InStr(UCase(e.ObjectName), "3D") > 0, 3, 2)
                    For i As Integer = 0 To p.Length - d Step d
                        xs.Add(makestring(p(i), False)) : ys.Add(makestring(p(i + 1), False))
                    Next
                End If
            Next
        Catch
        End Try
        s = xs.ToArray() : c = ys.ToArray()
        Return xs.Count
    End Function
End Module

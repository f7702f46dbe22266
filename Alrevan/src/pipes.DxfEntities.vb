Option Strict Off
Option Explicit On
Imports System.Globalization

''' <summary>
''' DXF entities of the pipelines' layer files: each writes group code and value lines to an open
''' file number (a layer file opened by the caller; 0 means file 3). Angles of texts are in
''' degrees, of blocks in radians.
''' </summary>
Partial Module pipes

    Private Sub G(ByVal f As Short, ByVal code As Integer, ByVal value As Object)
        PrintLine(If(f = 0, 3, f), CStr(code))
        PrintLine(If(f = 0, 3, f), If(TypeOf value Is String, value, Convert.ToString(value, CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>Starts a TEXT entity; the caller writes its text line next (group 1 is written).</summary>
    Public Sub pText(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal height As Single, ByVal angle As Double, ByVal f As Short, ByVal color As Short, Optional ByVal style As String = "")
        G(f, 0, "TEXT") : G(f, 8, layer)
        If color <> 0 Then G(f, 62, color)
        G(f, 10, x) : G(f, 20, y) : G(f, 30, 0) : G(f, 40, height) : G(f, 50, angle)
        If style <> "" Then G(f, 7, style)
        PrintLine(If(f = 0, 3, f), "1")
    End Sub

    ''' <summary>A TEXT centred on the point (x2, y2), placed for the object at (x, y).</summary>
    Public Sub pText2(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal height As Single, ByVal angle As Double, ByVal text As String, ByVal f As Short, ByVal style As String)
        G(f, 0, "TEXT") : G(f, 8, layer)
        G(f, 10, x2) : G(f, 20, y2) : G(f, 30, 0) : G(f, 40, height) : G(f, 50, angle)
        If style <> "" Then G(f, 7, style)
        G(f, 72, 1) : G(f, 73, 2) : G(f, 11, x2) : G(f, 21, y2) : G(f, 31, 0)
        G(f, 1, text)
    End Sub

    ''' <summary>A TEXT centred on (x2, y2) for the point (x, y), in colour color (0: by layer).</summary>
    Public Sub Text2(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal height As Single, ByVal angle As Single, ByVal text As String, ByVal color As Short, ByVal f As Short, ByVal style As String, ByVal mode As Short)
        G(f, 0, "TEXT") : G(f, 8, layer)
        If color <> 0 Then G(f, 62, color)
        G(f, 10, x2) : G(f, 20, y2) : G(f, 30, 0) : G(f, 40, height) : G(f, 50, angle)
        If style <> "" Then G(f, 7, style)
        G(f, 72, 1) : G(f, 73, 2) : G(f, 11, x2) : G(f, 21, y2) : G(f, 31, 0)
        G(f, 1, text)
    End Sub

    ''' <summary>A LINE from (x1, y1, z1) to (x2, y2, z2).</summary>
    Public Sub kavh(ByVal layer As String, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Single, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Single, ByVal f As Short)
        G(f, 0, "LINE") : G(f, 8, layer)
        G(f, 10, x1) : G(f, 20, y1) : G(f, 30, z1) : G(f, 11, x2) : G(f, 21, y2) : G(f, 31, z2)
    End Sub

    ''' <summary>Starts a POLYLINE of the given width; pvertex adds its points, pqend ends it.</summary>
    Public Sub pQstart(ByVal layer As String, ByVal f As Short, ByVal width As Single)
        G(f, 0, "POLYLINE") : G(f, 8, layer) : G(f, 66, 1) : G(f, 70, 0)
        G(f, 10, 0) : G(f, 20, 0) : G(f, 30, 0) : G(f, 40, width) : G(f, 41, width)
    End Sub

    Public Sub pvertex(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal z As Single, ByVal f As Short)
        G(f, 0, "VERTEX") : G(f, 8, layer) : G(f, 10, x) : G(f, 20, y) : G(f, 30, z)
    End Sub

    Public Sub pqend(ByVal layer As String, ByVal f As Short)
        G(f, 0, "SEQEND") : G(f, 8, layer)
    End Sub

    ''' <summary>An INSERT of the block name at (x, y, z), scaled and turned (radians); BlockEnd ends it.</summary>
    Public Sub BlockStart(ByVal layer As String, ByVal name As String, ByVal x As Double, ByVal y As Double, ByVal z As Single, ByVal scale As Double, ByVal angle As Double, ByVal color As Short, ByVal f As Short)
        G(f, 0, "INSERT") : G(f, 8, layer) : G(f, 62, color) : G(f, 66, 1) : G(f, 2, name)
        G(f, 10, x) : G(f, 20, y) : G(f, 30, z) : G(f, 41, scale) : G(f, 42, scale) : G(f, 50, angle * 180 / Math.PI)
    End Sub

    Public Sub BlockEnd(ByVal layer As String, ByVal f As Short)
        G(f, 0, "SEQEND") : G(f, 8, layer)
    End Sub

    ''' <summary>A round manhole: a circle of radius r at (x, y, z).</summary>
    Public Sub DrawCircleBlock(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal z As Single, ByVal r As Single, ByVal name As String, ByVal f As Short)
        G(f, 0, "CIRCLE") : G(f, 8, layer) : G(f, 10, x) : G(f, 20, y) : G(f, 30, z) : G(f, 40, r)
        ManholeBlock(layer, x, y, 2 * r, name, f)
    End Sub

    ''' <summary>
    ''' The block reference of a manhole (MANHOLESBLOCK) at its centre, named by its NAME attribute,
    ''' which the layout reads back when manholes are moved in the drawing. None for no name.
    ''' </summary>
    Public Sub ManholeBlock(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal size As Double, ByVal name As String, ByVal f As Short)
        If Trim(name) = "" Then Exit Sub
        BlockStart(layer, "MANHOLESBLOCK", x, y, 0, size, 0, 256, f)
        G(f, 0, "ATTRIB") : G(f, 8, layer) : G(f, 10, x) : G(f, 20, y) : G(f, 30, 0) : G(f, 40, 0.1) : G(f, 1, Trim(name)) : G(f, 2, "NAME")
        BlockEnd(layer, f)
    End Sub

    ''' <summary>
    ''' A rectangular manhole: a closed polyline of length × width centred on (x, y), its length
    ''' along the direction dir (radians) and shifted sideways by the turn of the line (turn).
    ''' </summary>
    Public Sub DrawRectangleBlock(ByVal layer As String, ByVal x As Double, ByVal y As Double, ByVal length As Single, ByVal width As Single, ByVal turn As Single, ByVal dir As Single, ByVal name As String, ByVal f As Short)
        Dim t As Double = length / 2 * Math.Sin(turn / 2)
        G(f, 0, "POLYLINE") : G(f, 8, layer) : G(f, 66, 1) : G(f, 70, 1) : G(f, 10, 0) : G(f, 20, 0) : G(f, 30, 0)
        For Each c As Integer() In {New Integer() {-1, 1}, New Integer() {1, 1}, New Integer() {1, -1}, New Integer() {-1, -1}}
            Dim a As Double = c(0) * length / 2, b As Double = c(1) * width / 2 + t
            pvertex(layer, x + a * Math.Cos(dir) - b * Math.Sin(dir), y + a * Math.Sin(dir) + b * Math.Cos(dir), 0, f)
        Next
        pqend(layer, f)
        ManholeBlock(layer, x, y, length, name, f)
    End Sub

    ''' <summary>The horizontal side of a rectangular profile "120/80" or "120X80" (120).</summary>
    Public Function HorSide(ByVal profile As String) As Single
        Dim s As String = Trim(If(profile, ""))
        Dim p As Integer = s.IndexOfAny("/Xx*".ToCharArray)
        If p > 0 Then s = s.Substring(0, p)
        Return ROADS.PortVal(s)
    End Function

    ''' <summary>
    ''' Marks with a circle the ends of a pipeline that meet a manhole of another pipeline of the
    ''' project (more than one manhole at that point).
    ''' </summary>
    Public Sub Pipe_Pipe(ByVal pipeType As Short, ByVal X() As Double, ByVal Y() As Double, ByVal nr2 As Short, ByVal inlet() As Double, ByVal outlet() As Double, ByVal layer As String, ByVal f As Short, ByVal sca As Single)
        Dim rs As DAO.Recordset = pipesdb.OpenRecordset("select manholes_x, manholes_y from manholes", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim hits(1) As Integer
        Do While Not rs.EOF
            For k As Integer = 0 To 1
                If Math.Abs(Nz(rs.Fields(0).Value, 0) - X(k * nr2)) < 0.01 And Math.Abs(Nz(rs.Fields(1).Value, 0) - Y(k * nr2)) < 0.01 Then hits(k) += 1
            Next
            rs.MoveNext()
        Loop
        rs.Close()
        For k As Integer = 0 To 1
            If hits(k) > 1 Then G(f, 0, "CIRCLE") : G(f, 8, layer) : G(f, 10, X(k * nr2)) : G(f, 20, Y(k * nr2)) : G(f, 30, 0) : G(f, 40, 0.004 * sca)
        Next
    End Sub

    ''' <summary>
    ''' The crossings of a pipeline in plan: a circle at the station of each crossing along the
    ''' manholes' line, labelled with its type, diameter and level.
    ''' </summary>
    Public Sub pipe_crossing_layout(ByVal pipeId As Integer, ByVal X() As Double, ByVal Y() As Double, ByVal nr2 As Short, ByVal layer As String, ByVal f As Short, ByVal sca As Single, ByVal color As Short)
        Dim st(nr2) As Double
        Dim rsm As DAO.Recordset = ManholeRows(pipesdb, pipeId)
        For i As Integer = 0 To Math.Min(nr2, rsm.RecordCount - 1)
            st(i) = Nz(rsm.Fields("manholes_st").Value, 0)
            rsm.MoveNext()
        Next
        rsm.Close()
        Dim rs As DAO.Recordset = PipRows(pipesdb, "PARAMETERS [p0] Long; select * from crossings where pipes_id = [p0] order by station", pipeId)
        Do While Not rs.EOF
            Dim s As Double = Nz(rs.Fields("station").Value, 0)
            For i As Integer = 1 To nr2
                If s >= st(i - 1) And s <= st(i) And st(i) > st(i - 1) Then
                    Dim t As Double = (s - st(i - 1)) / (st(i) - st(i - 1))
                    Dim cx As Double = X(i - 1) + t * (X(i) - X(i - 1)), cy As Double = Y(i - 1) + t * (Y(i) - Y(i - 1))
                    G(f, 0, "CIRCLE") : G(f, 8, layer) : G(f, 62, color) : G(f, 10, cx) : G(f, 20, cy) : G(f, 30, 0) : G(f, 40, 0.002 * sca)
                    pText2(layer, cx, cy, cx, cy + 0.005 * sca, 0.0018 * sca, 0, Trim(Nz(rs.Fields("type").Value)) & " %%c" & Nz(rs.Fields("diameter").Value, 0) & " I.L. " & makestring(Nz(rs.Fields("i_l").Value, 0)), f, "")
                    Exit For
                End If
            Next
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Module

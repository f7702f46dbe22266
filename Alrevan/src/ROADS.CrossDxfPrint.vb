Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>The cross sections file CrossDxfPRINT is writing (open as file 3), "" when none.</summary>
    Private CrossFile As String = ""

    ''' <summary>
    ''' Draws a section on file 3 at (ox, oy): each table's points (xg(k), g(k) two by two; a slot
    ''' with both 0 is empty) joined on its layer, offsets times sx, levels above the datum times sy,
    ''' and the station under it. The datum (returned) is the lowest level less 1, to the metre below.
    ''' </summary>
    Private Function SectPlot(ByVal ox As Double, ByVal oy As Double, ByVal st As String, ByVal sx As Double, ByVal sy As Double, ByVal ParamArray t() As Object) As Double
        Dim i, j, p As Integer, lo As Double = 100000, xl As Double = 0
        For j = 0 To t.Length - 1 Step 3
            Dim xg() As Single = t(j + 1), g() As Single = t(j + 2)
            For i = 0 To UBound(xg)
                If (xg(i) <> 0 Or g(i) <> 0) And g(i) < lo Then lo = g(i)
                If (xg(i) <> 0 Or g(i) <> 0) And xg(i) < xl Then xl = xg(i)
            Next
        Next
        If lo = 100000 Then lo = 1
        lo = Int(lo - 1)
        For j = 0 To t.Length - 1 Step 3
            Dim xg() As Single = t(j + 1), g() As Single = t(j + 2)
            p = -1
            For i = 0 To UBound(xg)
                If xg(i) = 0 And g(i) = 0 Then Continue For
                If p >= 0 Then kav1(CStr(t(j)), ox + xg(p) * sx, oy + (g(p) - lo) * sy, ox + xg(i) * sx, oy + (g(i) - lo) * sy)
                p = i
            Next
        Next
        TextS("SECTION", ox + xl * sx, oy - 2 * sx, sx, 0)
        PrintLine(3, "ST " & st)
        Return lo
    End Function

    Private Sub DxfStart(ByVal file As String)
        FileClose(3)
        FileOpen(3, file, OpenMode.Output)
        PrintLine(3, "0") : PrintLine(3, "SECTION") : PrintLine(3, "2") : PrintLine(3, "ENTITIES")
    End Sub

    Private Sub DxfEnd()
        PrintLine(3, "0") : PrintLine(3, "ENDSEC") : PrintLine(3, "0") : PrintLine(3, "EOF")
        FileClose(3)
    End Sub

    ''' <summary>
    ''' Writes long.dxf in the application folder with the section at station st: existing (X, Y),
    ''' design (X1, Y1) and structure (X2, Y2), heights exaggerated sca / sch. X4 returns the datum
    ''' (the level at y = 0); xmin and X3min the leftmost offset.
    ''' </summary>
    Public Sub SectDXF(ByVal mode As Short, ByVal st As Object, ByRef CS1 As String, ByRef X() As Single, ByRef Y() As Single, ByRef X1() As Single, ByRef Y1() As Single, ByRef X2() As Single, ByRef Y2() As Single, ByVal sca As Single, ByVal sch As Single, ByRef xmin As Object, ByRef X3min As Object, ByRef X4 As Object, ByRef Y4 As Object, ByRef StructID() As Short, ByRef StructCod() As String, ByRef BasinId() As Short, ByRef BasinCod() As String, ByRef ut As RoadSect.Utilit, ByRef car As RoadLayout.Develop, ByVal name As String, ByVal flag As Boolean)
        DxfStart(AppPath & "\long.dxf")
        X4 = SectPlot(0, 0, CStr(st), 1, If(sch = 0, 1, sca / sch), "exist", X, Y, "basin", X1, Y1, "structure", X2, Y2)
        xmin = Math.Min(0, Math.Min(X.Min(), Math.Min(X1.Min(), X2.Min()))) : X3min = xmin
        DxfEnd()
    End Sub

    ''' <summary>
    ''' Writes long.dxf in the application folder with the two tables of a section at station st
    ''' (EX, EL and BX, BL), heights exaggerated PPX / PPY.
    ''' </summary>
    Public Sub EWsect(ByVal mode As Short, ByVal st As Single, ByRef etext As String, ByRef EX() As Single, ByRef EL() As Single, ByRef BX() As Single, ByRef BL() As Single, ByVal PPX As Single, ByVal PPY As Single, ByVal ox As Double, ByVal oy As Double, ByVal name As String, ByVal flag As Short, ByRef util As RoadSect.Utilit)
        DxfStart(AppPath & "\long.dxf")
        SectPlot(ox, oy, ns1(st), 1, If(PPY = 0, 1, PPX / PPY), "exist", EX, EL, "basin", BX, BL)
        DxfEnd()
    End Sub

    ''' <summary>
    ''' Adds the road's section at station st to the cross sections file File1 at (XI, yI): existing,
    ''' design and structure, drawn at scale 1:sca (heights 1:sch) in drawing units of a centimetre.
    ''' Starts the file when it is not the one being written; Case55 11 or 1 (the last section) ends it.
    ''' </summary>
    Public Sub CrossDxfPRINT(ByVal st As String, ByVal name As String, ByVal XI As Double, ByVal yI As Double, ByVal Case55 As Short, ByVal File1 As String, ByVal sca As Single, ByVal sch As Single)
        CrossDxfPRINTWS(st, name, XI, yI, Case55, File1, "111", sca, sch)
    End Sub

    ''' <summary>As CrossDxfPRINT, with only the tables Tab marks (its digits: existing, design, structure).</summary>
    Public Sub CrossDxfPRINTWS(ByVal st As String, ByVal name As String, ByVal XI As Double, ByVal yI As Double, ByVal Case55 As Short, ByVal File1 As String, ByVal Tab As Object, ByVal sca As Single, ByVal sch As Single)
        Dim t As String = Trim(Tab & "") & "000", s As Single = MyCsng(ConvertPoint(st)), k As Short
        Dim nm() As String = {"exist", "basin", "structure"}, tb() As String = {"EXIST1", "BASIN1", "STRUCTURE1"}
        Dim a As New List(Of Object), cov(80) As Short, w(80) As String
        If sca = 0 Then sca = 100
        If sch = 0 Then sch = sca
        If CrossFile <> File1 Then
            If CrossFile <> "" Then DxfEnd()
            DxfStart(File1) : CrossFile = File1
        End If
        For k = 0 To 2
            If Mid(t, k + 1, 1) <> "1" Then Continue For
            Dim xg(80), g(80) As Single
            GetExist5(Globalvalue & tb(k), xg, g, s, cov, w)
            a.Add(nm(k)) : a.Add(xg) : a.Add(g)
        Next
        SectPlot(XI, yI, st, 100 / sca, 100 / sch, a.ToArray())
        If Case55 = 11 Or Case55 = 1 Then DxfEnd() : CrossFile = ""
    End Sub
End Module

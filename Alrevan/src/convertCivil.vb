Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Conversions of coordinate files: decimal commas, and the instrument and office formats the
''' coordinates panels save to.
''' </summary>
Module convertCivil

    ''' <summary>Which screen opened the shared road screens ("roadsl", "WallVer", "attachditch" ...).</summary>
    Public Sender1 As String = ""

    ''' <summary>Rewrites the file with every decimal comma as a point, so Input reads its numbers.</summary>
    Public Sub ConvertFileCommatoPeriod(ByVal FileName As String)
        Try
            If File.Exists(FileName) Then File.WriteAllText(FileName, File.ReadAllText(FileName).Replace(",", "."))
        Catch ex As Exception
            Logger.LogError("ConvertFileCommatoPeriod: " & ex.Message)
        End Try
    End Sub


    ''' <summary>A point to export: name, X, Y, height ("" when none) and code.</summary>
    Private Structure OutPoint
        Dim name, x, y, h, code As String
    End Structure

    ''' <summary>
    ''' The points of the list with coordinates; with blockMode set only the rows selected in the
    ''' list view coorList (or, without one, in the coordinates pane).
    ''' </summary>
    Private Function PointsToSave(ByVal points As List(Of MyTopo.TDpoints), ByVal coorList As ListView, ByVal blockMode As Short) As List(Of OutPoint)
        Dim result As New List(Of OutPoint)
        If points Is Nothing Then Return result
        For i As Integer = 0 To points.Count - 1
            If blockMode = 1 Then
                If coorList IsNot Nothing Then
                    If i >= coorList.Items.Count OrElse Not coorList.Items(i).Selected Then Continue For
                ElseIf surfaceFrm IsNot Nothing Then
                    If Not surfaceFrm.isRowItemSelected(i) Then Continue For
                End If
            End If
            CoorFindFromList(points(i))
            If findx = -5000.555 Or findY = -5000.555 Then Continue For
            Dim p As OutPoint
            p.name = findn : p.x = makeC(findx) : p.y = makeC(findY)
            p.h = If(findh = -5000, "", makeC(findh)) : p.code = Trim(gCOD & "")
            result.Add(p)
        Next
        Return result
    End Function

    ''' <summary>The points of the coordinates pane on screen (topography or design), block mode applied.</summary>
    Private Function PanePoints() As List(Of OutPoint)
        If surfaceFrm Is Nothing Then Return PointsToSave(Tpontslist, Nothing, 0)
        Return PointsToSave(If(surfaceFrm.CurrentUsedSurface = GlobalEnums.SurfacesType.Design, Dpontslist, Tpontslist), Nothing, surfaceFrm.BlockMode)
    End Function

    Private Function RightIn(ByVal text As String, ByVal width As Integer) As String
        If text.Length > width Then Return text.Substring(0, width)
        Return Space(width - text.Length) & text
    End Function

    ''' <summary>
    ''' A Reg line: the name (6 characters) right-aligned in columns 1-6, X, Y and the height
    ''' right-aligned in columns 11-20, 21-30 and 31-40, the code (2 characters) in columns 41-42.
    ''' SwapXY writes Y before X (the Area/Job order).
    ''' </summary>
    Private Function RegLine(ByVal p As OutPoint, ByVal swapXY As Boolean) As String
        Return RightIn(Left(p.name, 6), 6) & Space(4) & RightIn(If(swapXY, p.y, p.x), 10) & RightIn(If(swapXY, p.x, p.y), 10) & RightIn(p.h, 10) & Left(p.code, 2)
    End Function

    ''' <summary>The points of the coordinates pane as a Reg file.</summary>
    Public Sub ConvertTxttoReg(ByVal FileName As String)
        File.WriteAllLines(FileName, PanePoints().Select(Function(p) RegLine(p, False)))
    End Sub

    ''' <summary>The topography (layer Topopointsnames) or design points as an Area/Job file: Reg lines with Y before X.</summary>
    Public Sub convertciviltogeo(ByVal layer As Short, ByVal FileName As String, ByVal blockMode As Short)
        Dim points = If(layer = LayersName("Topopointsnames"), Tpontslist, Dpontslist)
        File.WriteAllLines(FileName, PointsToSave(points, Nothing, blockMode).Select(Function(p) RegLine(p, True)))
    End Sub

    ''' <summary>A MED file: name in columns 1-6, code 7-8, X 9-18, Y 19-28, height 29-38.</summary>
    Public Sub ConvertTOMED(ByVal FileName As String)
        File.WriteAllLines(FileName, PanePoints().Select(Function(p) Left(p.name & Space(6), 6) & Left(p.code & "  ", 2) & RightIn(p.x, 10) & RightIn(p.y, 10) & RightIn(p.h, 10)))
    End Sub

    ''' <summary>An RW5 raw file: a record "SP,PNname,N y,E x,EL h,--code" a point.</summary>
    Public Sub SaveASRw5(ByVal FileName As String)
        File.WriteAllLines(FileName, PanePoints().Select(Function(p) "SP,PN" & p.name & ",N " & p.y & ",E " & p.x & ",EL" & p.h & ",--" & p.code))
    End Sub

    ''' <summary>A Topcon 700 coordinate file: "name,x,y,h,code" a point.</summary>
    Public Sub saveasTOPCON700(ByVal FileName As String, ByVal coorList As ListView, ByVal points As List(Of MyTopo.TDpoints), ByVal blockMode As Short)
        File.WriteAllLines(FileName, PointsToSave(points, coorList, blockMode).Select(Function(p) p.name & "," & p.x & "," & p.y & "," & p.h & "," & p.code))
    End Sub

    ''' <summary>A Sokkia CRD coordinate file: "name,y,x,h,code" a point (north first).</summary>
    Public Sub ConvertToCRD(ByVal FileName As String)
        File.WriteAllLines(FileName, PanePoints().Select(Function(p) p.name & "," & p.y & "," & p.x & "," & p.h & "," & p.code))
    End Sub

    ''' <summary>A Reg file for Mapit: name in columns 4-9, X, Y, height in 11-40 as in a Reg line, code in 45-49.</summary>
    Public Sub SaveCoorForMapit(ByVal FileName As String, ByVal coorList As ListView, ByVal points As List(Of MyTopo.TDpoints), ByVal blockMode As Short)
        File.WriteAllLines(FileName, PointsToSave(points, coorList, blockMode).Select(Function(p) Space(3) & Left(p.name & Space(6), 6) & " " & RightIn(p.x, 10) & RightIn(p.y, 10) & RightIn(p.h, 10) & Space(4) & Left(p.code, 5)))
    End Sub

    ''' <summary>A Reg file for Idan: "name x y h" a point.</summary>
    Public Sub SaveIdanFormat(ByVal FileName As String, ByVal coorList As ListView, ByVal points As List(Of MyTopo.TDpoints), ByVal mode As Short, ByVal blockMode As Short)
        File.WriteAllLines(FileName, PointsToSave(points, coorList, blockMode).Select(Function(p) p.name & " " & p.x & " " & p.y & " " & p.h))
    End Sub

    ''' <summary>
    ''' A Leica file (mode 8 GSI, 9 GRE 16-bit, 10 GRE 8-bit), a block a point, made by the Leica
    ''' writer of the older coordinates screen.
    ''' </summary>
    Public Sub SaveLeicaFormat(ByVal FileName As String, ByVal coorList As ListView, ByVal points As List(Of MyTopo.TDpoints), ByVal mode As Short, ByVal blockMode As Short)
        Dim lines As New List(Of String)
        Dim count As Integer = 0
        For Each p As OutPoint In PointsToSave(points, coorList, blockMode)
            findn = p.name : findx = Extensions.ToDouble(p.x) : findY = Extensions.ToDouble(p.y)
            findh = If(p.h = "", -5000, CSng(Extensions.ToDouble(p.h)))
            count += 1
            lines.Add(tcoor.MakeLeicaFormat(count, mode))
        Next
        File.WriteAllLines(FileName, lines)
    End Sub

    ''' <summary>A line of a coordinates text file ("name x y h code").</summary>
    Private Function TextLine(ByVal name As String, ByVal x As String, ByVal y As String, ByVal h As String, ByVal code As String) As String
        Return Trim(name) & " " & Trim(x) & " " & Trim(y) & " " & If(Trim(h) = "" And Trim(code) <> "", "0", Trim(h)) & " " & Trim(code)
    End Function

    Private Function Field(ByVal line As String, ByVal start As Integer, ByVal length As Integer) As String
        Return If(line.Length >= start, Trim(Mid(line, start, length)), "")
    End Function

    ''' <summary>A Reg file (or, with swapXY, an Area/Job file) into a coordinates text file.</summary>
    Public Sub ConvertRegToTxt(ByVal InFile As String, ByVal OutFile As String, Optional ByVal swapXY As Boolean = False)
        Dim lines As New List(Of String)
        For Each l As String In File.ReadAllLines(InFile)
            If Trim(l) = "" Then Continue For
            Dim a As String = Field(l, 11, 10), b As String = Field(l, 21, 10)
            lines.Add(TextLine(Field(l, 1, 6), If(swapXY, b, a), If(swapXY, a, b), Field(l, 31, 10), Field(l, 41, 2)))
        Next
        File.WriteAllLines(OutFile, lines)
    End Sub

    ''' <summary>An Area/Job file (Y before X) into a coordinates text file.</summary>
    Public Sub convertgeotocivil1(ByVal InFile As String, ByVal OutFile As String)
        ConvertRegToTxt(InFile, OutFile, True)
    End Sub

    ''' <summary>A MED file into a coordinates text file.</summary>
    Public Sub Med1(ByVal InFile As String, ByVal OutFile As String)
        File.WriteAllLines(OutFile, File.ReadAllLines(InFile).Where(Function(l) Trim(l) <> "").Select(Function(l) TextLine(Field(l, 1, 6), Field(l, 9, 10), Field(l, 19, 10), Field(l, 29, 10), Field(l, 7, 2))))
    End Sub

    ''' <summary>The coordinate records (PN, N, E, EL, --code) of an RW5 raw file into a coordinates text file.</summary>
    Public Sub ConvertRAWtoXY(ByVal InFile As String, ByVal OutFile As String)
        Dim lines As New List(Of String)
        For Each l As String In File.ReadAllLines(InFile)
            Dim f As New Dictionary(Of String, String)
            For Each part As String In l.Split(","c).Skip(1)
                If part.StartsWith("--") Then
                    f("--") = part.Substring(2)
                ElseIf part.Length >= 2 Then
                    f(part.Substring(0, 2).ToUpper()) = Trim(part.Substring(2))
                End If
            Next
            If f.ContainsKey("PN") And f.ContainsKey("N ") And f.ContainsKey("E ") Then
                lines.Add(TextLine(f("PN"), f("E "), f("N "), If(f.ContainsKey("EL"), f("EL"), ""), If(f.ContainsKey("--"), f("--"), "")))
            End If
        Next
        File.WriteAllLines(OutFile, lines)
    End Sub

    ''' <summary>
    ''' A delimited coordinate file (comma, space or tab: name, first, second, height, code) into a
    ''' coordinates text file; northFirst when the first coordinate is the north (y).
    ''' </summary>
    Private Sub DelimitedToTxt(ByVal InFile As String, ByVal OutFile As String, ByVal northFirst As Boolean)
        Dim lines As New List(Of String)
        For Each l As String In File.ReadAllLines(InFile)
            Dim p() As String = l.Split(New Char() {","c, " "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If p.Length < 3 OrElse Not IsNumeric(p(1)) OrElse Not IsNumeric(p(2)) Then Continue For
            lines.Add(TextLine(p(0), If(northFirst, p(2), p(1)), If(northFirst, p(1), p(2)), If(p.Length > 3, p(3), ""), If(p.Length > 4, p(4), "")))
        Next
        File.WriteAllLines(OutFile, lines)
    End Sub

    ''' <summary>A Topcon 700 coordinate file ("name,x,y,h,code") into a coordinates text file.</summary>
    Public Sub Convert700(ByVal InFile As String, ByVal OutFile As String)
        DelimitedToTxt(InFile, OutFile, False)
    End Sub

    ''' <summary>A Topcon GTS 720/7000 coordinate file ("name,north,east,h,code") into a coordinates text file.</summary>
    Public Sub convertGTS720(ByVal InFile As String, ByVal OutFile As String)
        DelimitedToTxt(InFile, OutFile, True)
    End Sub

    ''' <summary>
    ''' Reads the GSI words of a Leica file (11 point number, 71 code, 81 east, 82 north, 83
    ''' height; millimetres, or tenths of a millimetre when the unit digit is 6 or 7) into the
    ''' coordinates pane.
    ''' </summary>
    Public Sub Decode_LeicaGsi16_POS_OBS(ByVal FileName As String)
        Dim lines As New List(Of String)
        For Each l As String In File.ReadAllLines(FileName)
            Dim name As String = "", x As String = "", y As String = "", h As String = "", code As String = ""
            For Each w As String In l.Trim().TrimStart("*"c).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                If w.Length < 8 Then Continue For
                Dim value As String = w.Substring(7).TrimStart("0"c)
                Dim unit As Double = If(w(5) = "6"c Or w(5) = "7"c, 0.0001, 0.001) * If(w(6) = "-"c, -1, 1)
                Select Case w.Substring(0, 2)
                    Case "11" : name = If(value = "", "0", value)
                    Case "71" : code = value
                    Case "81" : x = makeC(Val(value) * unit)
                    Case "82" : y = makeC(Val(value) * unit)
                    Case "83" : h = makeC(Val(value) * unit)
                End Select
            Next
            If name <> "" And x <> "" And y <> "" Then lines.Add(TextLine(name, x, y, h, code))
        Next
        File.WriteAllLines(AppPath & "\tmp1", lines)
        If surfaceFrm IsNot Nothing Then surfaceFrm.AddCoorLinesToListView(AppPath & "\tmp1")
    End Sub

End Module

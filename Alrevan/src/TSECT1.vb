Option Strict Off
Option Explicit On

''' <summary>Sections through the surfaces: file names, cut and fill areas, and the section drawing.</summary>
Module TSECT1

    ''' <summary>The file name without its extension: "C:\a\b.dwg" gives "C:\a\b"; a name without one is kept.</summary>
    Public Function cut_point(ByVal FileName As String) As String
        If FileName Is Nothing Then Return ""
        Dim dot As Integer = InStrRev(FileName, ".")
        If dot > 0 And dot > Math.Max(InStrRev(FileName, "\"), InStrRev(FileName, "/")) Then Return Left(FileName, dot - 1)
        Return FileName
    End Function

    ''' <summary>
    ''' Cut and fill areas between the ground line ct (a height for each centimetre of the
    ''' section, index = station * 100) and the line through (xs(i), hs(i)), i = 1 to count,
    ''' over the stations both lines cover between kz and pl (centimetres): cut where the
    ''' ground is above the line, fill where it is below, one centimetre at a time.
    ''' Reserved1 and Reserved2 are not read.
    ''' </summary>
    Public Sub dikurR(ByVal kz As Integer, ByVal pl As Integer, ByRef ct() As Single, ByRef xs() As Single, ByRef hs() As Single, ByVal count As Short, ByRef cut As Single, ByRef fill As Single, ByVal Reserved1 As Single, ByVal Reserved2 As Single)
        cut = 0 : fill = 0
        If count < 2 Or ct Is Nothing Then Exit Sub
        Dim first As Integer = Math.Max(kz, CInt(Math.Ceiling(xs(1) * 100)))
        Dim last As Integer = Math.Min(Math.Min(pl, UBound(ct)), CInt(Math.Floor(xs(count) * 100)))
        Dim i As Integer = 1
        For s As Integer = first To last
            Dim st As Double = s / 100
            Do While i < count - 1 AndAlso xs(i + 1) < st
                i += 1
            Loop
            Dim d As Double = If(xs(i + 1) = xs(i), hs(i), hs(i) + (hs(i + 1) - hs(i)) * (st - xs(i)) / (xs(i + 1) - xs(i)))
            If ct(s) > d Then cut += CSng((ct(s) - d) / 100) Else fill += CSng((d - ct(s)) / 100)
        Next
    End Sub


    ''' <summary>The section line and its profile: stations and the topography and design heights (-99999.99 where a surface has none).</summary>
    Public SectX1, SectY1, SectX2, SectY2 As Double
    Public SectStations(), SectTopo(), SectDesign() As Double
    Public SectCount As Integer

    Private Function SurfaceAt(ByVal surface As Integer, ByVal x As Double, ByVal y As Double) As Double
        If surface = 0 Then Return -99999.99
        Dim h As Single = GetHeightDll3(surface, x, y, 1, 0, 10)
        If h = -99999.99F Then Return -99999.99
        Return h / 100 + lh
    End Function

    ''' <summary>
    ''' The profile along (x1, y1)-(x2, y2) every stp (at least two points, both ends included) on
    ''' the topography and design surfaces. False when the line has no length.
    ''' </summary>
    Public Function MakeSection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal stp As Double) As Boolean
        Dim length As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        If length = 0 Then Return False
        SectX1 = x1 : SectY1 = y1 : SectX2 = x2 : SectY2 = y2
        If stp <= 0 Then stp = length / 100
        SectCount = CInt(Math.Ceiling(length / stp)) + 1
        ReDim SectStations(SectCount - 1), SectTopo(SectCount - 1), SectDesign(SectCount - 1)
        For i As Integer = 0 To SectCount - 1
            Dim s As Double = Math.Min(i * stp, length)
            SectStations(i) = s
            SectTopo(i) = SurfaceAt(ObjptrTopo, x1 + (x2 - x1) * s / length, y1 + (y2 - y1) * s / length)
            SectDesign(i) = SurfaceAt(ObjptrDesign, x1 + (x2 - x1) * s / length, y1 + (y2 - y1) * s / length)
        Next
        Return True
    End Function

    ''' <summary>
    ''' The section as DXF lines: stations along x, heights above the lowest one (datum) along y,
    ''' multiplied by exaggeration; ground on layer Ground, design on Design, the datum line on
    ''' BaseLines.
    ''' </summary>
    Public Function SectionDxf(ByVal exaggeration As Double) As List(Of String)
        Dim lines As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        Dim datum As Double = Double.MaxValue
        For i As Integer = 0 To SectCount - 1
            If SectTopo(i) <> -99999.99 Then datum = Math.Min(datum, SectTopo(i))
            If SectDesign(i) <> -99999.99 Then datum = Math.Min(datum, SectDesign(i))
        Next
        If datum = Double.MaxValue Then datum = 0
        datum = Math.Floor(datum)
        For Each profile In {New With {.h = SectTopo, .layer = "Ground"}, New With {.h = SectDesign, .layer = "Design"}}
            For i As Integer = 1 To SectCount - 1
                If profile.h(i - 1) = -99999.99 Or profile.h(i) = -99999.99 Then Continue For
                lines.AddRange({"0", "LINE", "8", profile.layer, "10", DxfNum(SectStations(i - 1)), "20", DxfNum((profile.h(i - 1) - datum) * exaggeration), "30", "0",
                                "11", DxfNum(SectStations(i)), "21", DxfNum((profile.h(i) - datum) * exaggeration), "31", "0"})
            Next
        Next
        If SectCount > 0 Then lines.AddRange({"0", "LINE", "8", "BaseLines", "10", "0", "20", "0", "30", "0", "11", DxfNum(SectStations(SectCount - 1)), "21", "0", "31", "0"})
        lines.AddRange({"0", "ENDSEC", "0", "EOF"})
        Return lines
    End Function

    ''' <summary>
    ''' Writes the section with horizontal scale sh and vertical scale sl (1:sh, 1:sl; heights
    ''' exaggerated sh / sl times) to AppPath\section.dxf and brings it into the drawing.
    ''' </summary>
    Public Sub dxf_section(ByVal sh As Double, ByVal sl As Double)
        If SectCount < 2 Then Exit Sub
        Dim file As String = AppPath & "\section.dxf"
        System.IO.File.WriteAllLines(file, SectionDxf(If(sh > 0 And sl > 0, sh / sl, 1)))
        Dim at(2) As Double
        at(0) = SectX1 : at(1) = SectY1
        AcadImport(file, at, 1)
    End Sub
End Module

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

End Module

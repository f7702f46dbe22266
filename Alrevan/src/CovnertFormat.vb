Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>NTS600 (.dat) coordinate files.</summary>
Module CovnertFormat

    ''' <summary>
    ''' The coordinate records of an NTS600 file (comma-separated: name, north, east, height,
    ''' code) into a coordinates text file "name x y h code".
    ''' </summary>
    Public Sub NTS660MeasureLoad(ByVal InFile As String, ByVal OutFile As String)
        Dim lines As New List(Of String)
        For Each l As String In File.ReadAllLines(InFile)
            Dim p() As String = l.Split(","c).Select(Function(s) Trim(s)).ToArray()
            If p.Length < 3 OrElse Not IsNumeric(p(1)) OrElse Not IsNumeric(p(2)) Then Continue For
            lines.Add(p(0) & " " & p(2) & " " & p(1) & " " & If(p.Length > 3, p(3), "") & " " & If(p.Length > 4, p(4), ""))
        Next
        File.WriteAllLines(OutFile, lines)
    End Sub

    ''' <summary>The points of the coordinates pane (block mode applied) as an NTS600 file "name,north,east,height,code".</summary>
    Public Sub NTS660MeasureSet(ByVal FileName As String, ByVal blockMode As Short)
        Dim points = If(surfaceFrm IsNot Nothing AndAlso surfaceFrm.CurrentUsedSurface = GlobalEnums.SurfacesType.Design, Dpontslist, Tpontslist)
        Dim lines As New List(Of String)
        For i As Integer = 0 To points.Count - 1
            If blockMode = 1 AndAlso surfaceFrm IsNot Nothing AndAlso Not surfaceFrm.isRowItemSelected(i) Then Continue For
            CoorFindFromList(points(i))
            If findx = -5000.555 Or findY = -5000.555 Then Continue For
            lines.Add(findn & "," & makeC(findY) & "," & makeC(findx) & "," & If(findh = -5000, "", makeC(findh)) & "," & Trim(gCOD & ""))
        Next
        File.WriteAllLines(FileName, lines)
    End Sub

End Module

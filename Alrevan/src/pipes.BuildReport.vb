Option Strict Off
Option Explicit On

''' <summary>The quantities report of the pipelines (written to the open report file 3) and report texts.</summary>
Partial Module pipes

    ''' <summary>
    ''' Writes the quantities table of one material to file 3: per diameter (VStation 1..numdia)
    ''' the total length (Lpipe(d, 0)) and the lengths in each depth band (depth 1..num, upper
    ''' bounds; 1000 is "deeper"). The last table (last = 0) is followed by the drops per diameter
    ''' and depth step of 0.5 m (datum, ns2), the manhole sizes (NameOfSleeve, numdias) and the
    ''' sleeves by diameter and by material. The title is written once (addTitle).
    ''' </summary>
    Public Sub Build_Report(ByVal depth() As Single, ByVal num As Short, ByVal VStation() As Single, ByVal Vangl() As Single, ByVal numdia As Short, ByVal Lpipe(,) As Single, ByVal NameOfSleeve() As String, ByVal num_sv As Short, ByVal numdias(,) As Short, ByVal ns2(,) As Short, ByVal num_drops As Short, ByVal material As String, ByVal num_datums As Integer, ByVal datum() As Single, ByVal sleevesByDiameter As Dictionary(Of String, Single), ByVal sleevesByMaterial As Dictionary(Of String, Single), ByVal last As Integer, ByRef addTitle As Boolean)
        Dim W = Function(s As String) s.PadLeft(12)
        If addTitle Then
            PrintLine(3, "| QUANTITIES OF PIPES |")
            addTitle = False
        End If
        PrintLine(3, "")
        PrintLine(3, "  Material: " & Trim(material))
        Dim head As String = W("Diameter") & W("Length")
        For k As Integer = 1 To num
            head &= W(If(depth(k) >= 1000, ">" & makestring(depth(k - 1)), "<=" & makestring(depth(k))))
        Next
        PrintLine(3, head)
        For d As Integer = 1 To numdia
            If Lpipe(d, 0) = 0 Then Continue For
            Dim line As String = W(CStr(VStation(d))) & W(makestring(Lpipe(d, 0)))
            For k As Integer = 1 To num
                line &= W(makestring(Lpipe(d, k)))
            Next
            PrintLine(3, line)
        Next
        If last <> 0 Then Exit Sub
        If num_drops > 0 Then
            PrintLine(3, "")
            PrintLine(3, "  Drops: " & num_drops)
            For i As Integer = 1 To num_datums
                Dim line As String = W(CStr(datum(i)))
                If ns2 IsNot Nothing AndAlso i <= ns2.GetUpperBound(0) Then
                    For k As Integer = 1 To ns2.GetUpperBound(1)
                        If ns2(i, k) > 0 Then line &= W("<=" & makestring(k * 0.5) & ": " & ns2(i, k))
                    Next
                End If
                PrintLine(3, line)
            Next
        End If
        For i As Integer = 1 To num_sv
            If numdias IsNot Nothing AndAlso i <= numdias.GetUpperBound(0) AndAlso numdias(i, 0) > 0 Then PrintLine(3, W(NameOfSleeve(i)) & W(CStr(numdias(i, 0))))
        Next
        For Each t As Dictionary(Of String, Single) In {sleevesByDiameter, sleevesByMaterial}
            If t Is Nothing OrElse t.Count = 0 Then Continue For
            PrintLine(3, "")
            PrintLine(3, If(t Is sleevesByDiameter, "  Sleeves by diameter", "  Sleeves by material"))
            For Each kv As KeyValuePair(Of String, Single) In t
                PrintLine(3, W(CStr(kv.Key)) & W(makestring(kv.Value)))
            Next
        Next
    End Sub

    ''' <summary>A label in the visual order of right-to-left text (reversed), unless labels are kept as typed.</summary>
    Public Function convert_text(ByVal text As String) As String
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        If p.DoNotReverselabeL <> 0 Then Return text
        Return StrReverse(text)
    End Function

End Module

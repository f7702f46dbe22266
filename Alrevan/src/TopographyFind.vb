Option Strict Off
Option Explicit On

''' <summary>
''' Find in the coordinates pane (lookin "Topo" or "Design"): points by name (or a comma list of
''' names), by height (equal, at least, at most) or by code. Find next selects the next match
''' after the last one found; Find all selects every match.
''' </summary>
Friend Class TopographyFind

    Private lastFound As Integer = -1

    Public Sub New()
        InitializeComponent()
        findwhat.SelectedIndex = 0
        HeightMode.SelectedIndex = 0
    End Sub

    Private Function Points() As List(Of MyTopo.TDpoints)
        Return If(lookin.Text = "Design", Dpontslist, Tpontslist)
    End Function

    ''' <summary>True when point i matches what is asked.</summary>
    Public Function Matches(ByVal i As Integer) As Boolean
        Dim text As String = Trim(Findstring.Text)
        CoorFindFromList(Points()(i))
        If Trim(findn) = "" Or text = "" Then Return False
        Select Case findwhat.SelectedIndex
            Case 0
                Return text.Split(","c).Any(Function(n) UCase(Trim(n)) = UCase(Trim(findn)))
            Case 1
                If findh = -5000 Or Not IsNumeric(text) Then Return False
                Dim v As Double = Extensions.ToDouble(text)
                Select Case HeightMode.SelectedIndex
                    Case 1 : Return findh >= v
                    Case 2 : Return findh <= v
                    Case Else : Return Math.Abs(findh - v) < 0.0005
                End Select
            Case Else
                Return UCase(Trim(gCOD & "")) = UCase(text)
        End Select
    End Function

    Private Sub FindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindNext.Click
        Dim n As Integer = Points().Count
        For k As Integer = 1 To n
            Dim i As Integer = (lastFound + k) Mod n
            If Matches(i) Then
                lastFound = i
                surfaceFrm.SelectedRowByIndex(i, False)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub FindAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindAll.Click
        surfaceFrm.ClearSelectedItems()
        For i As Integer = 0 To Points().Count - 1
            If Matches(i) Then surfaceFrm.SelectedRowByIndex(i, True)
        Next
    End Sub

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitbutton.Click
        Close()
    End Sub

End Class

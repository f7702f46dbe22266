Partial Friend Class LayerscontrolA
    ''' <summary>
    ''' Lists the layers whose slot is on (their names from protocol); attachednumber keeps each
    ''' row's slot number.
    ''' </summary>
    Public Sub Refresh_layers_list()
        Dim row As Short = 0
        Llist.Items.Clear()
        For i As Short = 0 To CShort(UBound(layerson))
            If layerson(i) = 1 Then
                Llist.Items.Add(Trim(protocol(i)))
                attachednumber(row) = i
                row += 1
            End If
        Next
        If Llist.Items.Count > 0 Then Llist.SelectedIndex = 0
    End Sub
End Class

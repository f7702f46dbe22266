''' <summary>
''' Asks, before the vertical alignment's Apply, how far the change goes; the answer is
''' ROADS.VertApply: 1 the vertical alignment only, 2 also every cross section (update all),
''' 0 (Cancel or closing the window) no apply.
''' </summary>
Friend Class ApplyMsg

    Private Sub ApplyMsg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        VertApply = 0
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdVertical.Click, cmdAll.Click, cmdCancel.Click
        VertApply = CShort(CType(sender, Button).Tag)
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

Partial Module TopographyGeometry

    ''' <summary>
    ''' Shows a row of an older coordinates screen (TcoorA, DcoorA) in that screen's point fields:
    ''' name, X, Y, Z, code and angle.
    ''' </summary>
    Public Sub CoorDealBuilder(ByVal item As ListViewItem)
        Try
            If item Is Nothing OrElse item.ListView Is Nothing Then Exit Sub
            Dim f As Object = item.ListView.FindForm()
            Dim fields() As Object = {f.CoordealName, f.CoordealX, f.CoordealY, f.CoordealZ, f.CoordealCode, f.CoordealAngle}
            For k As Integer = 0 To 5
                fields(k).Text = If(k = 0, item.Text, If(item.SubItems.Count > k, item.SubItems(k).Text, ""))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Shows a coordinates line (the 173-column form) in the point fields of the older topography screen.</summary>
    Public Sub MakeCoorDealFromCoorlist(ByVal line As String)
        Dim item As New ListViewItem()
        acad.makeListitems(line, item)
        Dim fields() As Object = {tcoor.CoordealName, tcoor.CoordealX, tcoor.CoordealY, tcoor.CoordealZ, tcoor.CoordealCode}
        For k As Integer = 0 To 4
            fields(k).Text = If(k = 0, item.Text, item.SubItems(k).Text)
        Next
    End Sub

End Module

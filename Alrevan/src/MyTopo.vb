Option Strict Off
Option Explicit On

''' <summary>
''' The topography and design point lists. Each point is kept as the text of its coordinates
''' list row (name, X, Y, Z, code, angle: the columns of CooldealType), so list index k is
''' the point of coordinates row k.
''' </summary>
Module MyTopo

    Public Structure TDpoints
        Dim name As String
        Dim x As String
        Dim y As String
        Dim z As String
        Dim code As String
        Dim angle As String
    End Structure

    Public Tpontslist As New List(Of TDpoints)
    Public Dpontslist As New List(Of TDpoints)

    Private Function SubText(ByVal item As ListViewItem, ByVal column As Integer) As String
        If item Is Nothing Then Return ""
        If column = 0 Then Return item.Text
        If item.SubItems.Count > column Then Return item.SubItems(column).Text
        Return ""
    End Function

    Private Function PointFromRow(ByVal item As ListViewItem) As TDpoints
        Dim p As TDpoints
        p.name = SubText(item, 0)
        p.x = SubText(item, 1)
        p.y = SubText(item, 2)
        p.z = SubText(item, 3)
        p.code = SubText(item, 4)
        p.angle = SubText(item, 5)
        Return p
    End Function

    Public Sub AddItemtoTDlist(ByVal name As String, ByVal x As String, ByVal y As String, ByVal z As String, ByVal code As String, ByVal list As List(Of TDpoints))
        Dim p As TDpoints
        p.name = name : p.x = x : p.y = y : p.z = z : p.code = code : p.angle = ""
        list.Add(p)
    End Sub

    Public Sub AddRowToTDlist(ByVal item As ListViewItem, ByVal list As List(Of TDpoints))
        list.Add(PointFromRow(item))
    End Sub

    Public Sub InsertRowToTDlist(ByVal item As ListViewItem, ByVal index As Integer, ByVal list As List(Of TDpoints))
        If index >= list.Count Then list.Add(PointFromRow(item)) Else list.Insert(index, PointFromRow(item))
    End Sub

    Public Sub UpdateRowToTDlist(ByVal item As ListViewItem, ByVal list As List(Of TDpoints), ByVal index As Integer)
        If index < list.Count Then list(index) = PointFromRow(item) Else list.Add(PointFromRow(item))
    End Sub

    Public Sub RemoveRowTDlist(ByVal index As Integer, ByVal list As List(Of TDpoints))
        If index >= 0 And index < list.Count Then list.RemoveAt(index)
    End Sub

    ''' <summary>A coordinates list row (name, X, Y, Z, code, angle) made from a point.</summary>
    Public Sub FromTDPlisttoCoorlist(ByVal point As TDpoints, ByRef item As ListViewItem)
        item = New ListViewItem(If(point.name, ""))
        item.SubItems.Add(If(point.x, ""))
        item.SubItems.Add(If(point.y, ""))
        item.SubItems.Add(If(point.z, ""))
        item.SubItems.Add(If(point.code, ""))
        item.SubItems.Add(If(point.angle, ""))
    End Sub

    ''' <summary>
    ''' Fills line (85 characters, as the .tco/.dco writers pass it) with the point: name in
    ''' columns 1-15, X 17-32, Y 34-49, Z 51-62, code 64-75, angle 77-85. Each field is followed
    ''' by a space, so the readers that split on spaces find name x y [h [code]].
    ''' </summary>
    Public Sub StrFromTDPoint(ByVal point As TDpoints, ByRef line As String)
        If line Is Nothing OrElse line.Length < 85 Then line = Space(85)
        Mid(line, 1, 15) = Trim(point.name & "")
        Mid(line, 17, 16) = Trim(point.x & "")
        Mid(line, 34, 16) = Trim(point.y & "")
        Mid(line, 51, 12) = Trim(point.z & "")
        Mid(line, 64, 12) = Trim(point.code & "")
        Mid(line, 77, 9) = Trim(point.angle & "")
    End Sub

End Module

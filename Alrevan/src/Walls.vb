Option Strict Off
Option Explicit On

''' <summary>
''' Wall records and the wall datum: the per section wall and attach data (a value a side and
''' position: wa(-k) on the left, wa(k) on the right, as the left1..left18 / right1..right18
''' columns of a road's attach table), the walls of a road, and the lowest level of the wall
''' drawings.
''' </summary>
Public Module Walls

    ''' <summary>Datum (lowest level) of the wall profile drawing.</summary>
    Public Wbas2 As Single

    Public Structure RWALL_1
        Dim Station As Single
        Dim w() As String
        ''' <summary>The value at side position i (-18 to 18).</summary>
        Public Property wa(ByVal i As Short) As String
            Get
                If w Is Nothing Then Return ""
                Return w(i + 18)
            End Get
            Set(ByVal value As String)
                If w Is Nothing Then ReDim w(36)
                w(i + 18) = value
            End Set
        End Property
    End Structure

    ''' <summary>The walls standing on one road: ids and sides (-1 left, 1 right).</summary>
    Public Structure WallsOfRoad
        Dim Num As Short
        Dim WallId() As String
        Dim Side() As Short
    End Structure

End Module

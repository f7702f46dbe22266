Option Strict Off
Option Explicit On

''' <summary>
''' The stations list of a road (table &lt;road&gt;names), read once; Find gives the row whose
''' field (column DBRoadNamesFields) holds a value, Nothing when none does.
''' </summary>
Public Class DBRoad_Names
    Private ReadOnly values() As Object
    Private ReadOnly rows As New List(Of DBRoad_Names)

    Private Sub New(ByVal v() As Object)
        values = v
    End Sub

    Public Sub New(ByVal db As DAO.Database, ByVal Road As String)
        Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Road & "names] order by indexput")
        Do While Not rs.EOF
            Dim v(rs.Fields.Count - 1) As Object
            For i As Integer = 0 To v.Length - 1
                v(i) = rs.Fields(i).Value
            Next
            rows.Add(New DBRoad_Names(v))
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>The first row whose field equals the value (as text, or as numbers when both are numbers: 12.5 = 12.50).</summary>
    Public Function Find(ByVal field As DBRoadNamesFields, ByVal value As Object) As DBRoad_Names
        Dim s As String = Trim(value & "")
        For Each r As DBRoad_Names In rows
            Dim t As String = Trim(r.Item(field) & "")
            If t = s OrElse (IsNumeric(t) And IsNumeric(s) AndAlso Val(t) = Val(s)) Then Return r
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Item(ByVal field As DBRoadNamesFields) As Object
        Get
            If values Is Nothing OrElse field >= values.Length OrElse IsDBNull(values(field)) Then Return Nothing
            Return values(field)
        End Get
    End Property

    Public ReadOnly Property st As String
        Get
            Return Item(DBRoadNamesFields.st) & ""
        End Get
    End Property

    Public ReadOnly Property name As String
        Get
            Return Item(DBRoadNamesFields.name) & ""
        End Get
    End Property

    Public ReadOnly Property indexput As Short
        Get
            Return Val(Item(DBRoadNamesFields.indexput) & "")
        End Get
    End Property
End Class

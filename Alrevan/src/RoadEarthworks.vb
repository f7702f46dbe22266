Option Strict Off
Option Explicit On

''' <summary>Road earthworks helpers used by the cross sections.</summary>
Module RoadEarthworks

    ''' <summary>True when any of the stations (st, 1..n) of the road has structure points with sub layers (&lt;road&gt;structure1.layers).</summary>
    Public Function SubLAyersExist(ByVal Road As String, ByVal n As Short, ByRef st() As Single) As Boolean
        Try
            Dim rs As DAO.Recordset = db.OpenRecordset("select st, layers from [" & Road & "structure1]")
            Do While Not rs.EOF
                If Trim(rs.Fields("layers").Value & "") <> "" Then
                    Dim s As Single = MyCsng(ConvertPoint(rs.Fields("st").Value & ""))
                    For i As Integer = 1 To n
                        If st(i) = s Then Return True
                    Next
                End If
                rs.MoveNext()
            Loop
        Catch
        End Try
        Return False
    End Function
End Module

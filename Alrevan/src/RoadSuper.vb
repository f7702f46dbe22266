Option Strict Off
Option Explicit On

''' <summary>
''' The super elevations of the current road (&lt;road&gt;Super), a row per station: station, Geo,
''' Geost, IP, read only, title, the slopes of lanes left 1-10 (columns 7-16), right 1-10 (17-26),
''' left 11-18 (29-36) and right 11-18 (37-44). With no rows yet, the road's section stations are
''' listed. Apply writes the grid back.
''' </summary>
Partial Friend Class RoadSuper
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>The grid column of each field of the Super table.</summary>
    Private Shared Function Columns() As Dictionary(Of String, Integer)
        Dim c As New Dictionary(Of String, Integer) From {{"st", 1}, {"Geo", 2}, {"Geost", 3}, {"ip", 4}, {"ReadOnly", 5}, {"Title", 6}}
        For i As Integer = 1 To 10
            c("left" & i) = 6 + i : c("right" & i) = 16 + i
        Next
        For i As Integer = 11 To 18
            c("left" & i) = 18 + i : c("right" & i) = 26 + i
        Next
        Return c
    End Function

    Private Sub RoadSuper_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim c As Dictionary(Of String, Integer) = Columns()
        With SuperTab
            .Rows = 1
            For Each kv In c
                .set_TextMatrix(0, kv.Value, kv.Key)
            Next
            Try
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & "Super] order by indexput")
                Do While Not rs.EOF
                    .Rows += 1
                    For Each kv In c
                        .set_TextMatrix(.Rows - 1, kv.Value, rs.Fields(kv.Key).Value & "")
                    Next
                    rs.MoveNext()
                Loop
                If .Rows = 1 Then
                    Dim nm() As String, st() As Single, n As Short
                    SectArray(Globalvalue, nm, st, n, False)
                    For i As Integer = 1 To n
                        .Rows += 1 : .set_TextMatrix(.Rows - 1, 1, makestring(st(i), False))
                    Next
                End If
            Catch
            End Try
            .Rows += 1
        End With
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Try
            Dim c As Dictionary(Of String, Integer) = Columns()
            db.Execute("delete * from [" & Globalvalue & "Super]")
            Dim rs As DAO.Recordset = db.OpenRecordset(Globalvalue & "Super", DAO.RecordsetTypeEnum.dbOpenTable)
            Dim k As Integer = 0
            With SuperTab
                For r As Integer = 1 To .Rows - 1
                    If Trim(.get_TextMatrix(r, 1) & "") = "" Then Continue For
                    k += 1
                    rs.AddNew()
                    For Each kv In c
                        Dim v As String = Trim(.get_TextMatrix(r, kv.Value) & "")
                        If v <> "" Then rs.Fields(kv.Key).Value = v
                    Next
                    rs.Fields("indexput").Value = k
                    rs.Update()
                Next
            End With
            rs.Close()
            db.Execute("update [" & Globalvalue & "names] set updatesect=True")
        Catch
        End Try
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' Slopes inheritance: the design (SlopeSender 1) or structure (2) layers of every section take
''' the section's own side slopes (the names table's dslope or sslope columns) as their slopes.
''' </summary>
Partial Friend Class SlopesStrDes
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        If FromSection.Checked Then
            Try
                Dim pre As String = If(SlopeSender = 2, "sslope", "dslope")
                Dim a() As RoadSect.SectLayer = If(SlopeSender = 2, RoadSect.AllStructureLayers, RoadSect.AllDesignLayers)
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & "names]")
                Dim s(3) As Single
                Do While Not rs.EOF
                    For k As Integer = 0 To 3
                        s(k) = MyCsng(ConvertPoint(rs.Fields(pre & {"LC", "LF", "RC", "RF"}(k)).Value & ""))
                    Next
                    For i As Integer = 1 To 30
                        If a(i).LayerName <> "" Then PutSlopeLayerE(s, MyCsng(ConvertPoint(rs.Fields("st").Value & "")), a(i).LayerName)
                    Next
                    rs.MoveNext()
                Loop
            Catch
            End Try
        End If
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' The report window: shows the lines of the report file that the last command wrote, chosen by
''' loader (the *_report ids of MODULE11), up to the "***" end mark. The earthworks, reservoir,
''' triangles and planes reports and the general ones are in project.erp, the survey and geometry
''' reports in project.rptn, the road reports in their .rd files and the lots in .rlot.
''' </summary>
Partial Friend Class greport

    ''' <summary>The report file of a report id.</summary>
    Public Shared Function ReportFile(ByVal Id As Short) As String
        Select Case Id
            Case Geom_report To Poles_report, TopoCoordinates_Report, DesignBreaklines_Report, Visibility_report
                Return project & ".rptn"
            Case RoadEarthWorks_report : Return project & ".rd3"
            Case Road2_report : Return project & ".rd4"
            Case Dikur_report : Return project & ".rd6"
            Case AllRoadEarthWorks_report : Return project & ".rdall"
            Case Roads_Lots_Report : Return project & ".rlot"
            Case Else : Return project & ".erp"
        End Select
    End Function

    Private Sub greport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Listnew.Items.Clear()
        If Not IO.File.Exists(ReportFile(loader)) Then Exit Sub
        For Each s As String In IO.File.ReadAllLines(ReportFile(loader), System.Text.Encoding.Default)
            If s = "***" Then Exit For
            Listnew.Items.Add(s)
        Next
    End Sub

    Private Sub ToolReport_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ToolReport.ItemClicked
        Dim lines As New List(Of String)
        For Each s As Object In Listnew.Items
            lines.Add(CStr(s))
        Next
        Select Case e.ClickedItem.Name
            Case "Saveas"
                Using d As New SaveFileDialog
                    d.Filter = "Text (*.txt)|*.txt"
                    If d.ShowDialog() = DialogResult.OK Then IO.File.WriteAllLines(d.FileName, lines.ToArray(), System.Text.Encoding.Default)
                End Using
            Case "Copy"
                Clipboard.SetText(String.Join(vbCrLf, lines.ToArray()))
        End Select
    End Sub
End Class

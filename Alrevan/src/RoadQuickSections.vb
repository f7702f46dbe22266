Option Strict Off
Option Explicit On

''' <summary>
''' Browses the current road's cross sections quickly: the sections list, and the chosen section's
''' existing ground, design and structure lines (colours of the section drawing) fitted to the
''' picture. Choosing a section also makes it the one shown on the sections screen.
''' </summary>
Partial Friend Class RoadQuickSections
    Inherits System.Windows.Forms.Form

    Private Lines As New List(Of List(Of PointF))
    Private Colors As New List(Of Color)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RoadQuickSections_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SectList.Items.Clear()
        With RoadSection.SectionsList
            For r As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(r, 2) & "") <> "" Then SectList.Items.Add(.get_TextMatrix(r, 1) & "  " & .get_TextMatrix(r, 2))
            Next
        End With
        If SectList.Items.Count > 0 Then SectList.SelectedIndex = Math.Max(0, RoadSection.SectionsList.row - 1)
    End Sub

    Private Sub SectList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SectList.SelectedIndexChanged
        If SectList.SelectedIndex < 0 Then Exit Sub
        Dim st As String = Trim(RoadSection.SectionsList.get_TextMatrix(SectList.SelectedIndex + 1, 2) & "")
        Lines.Clear() : Colors.Clear()
        ReadCOLOReS(Color8)
        For Each t In {New Object() {"exist1", Color8.GL}, New Object() {"basin1", Color8.DL}, New Object() {"structure1", Color8.sl}}
            Try
                Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from [" & Globalvalue & t(0) & "] where trim(st)=[pSt] order by indexput")
                q.Parameters(0).Value = st
                Dim rs As DAO.Recordset = q.OpenRecordset()
                Dim l As New List(Of PointF)
                Do While Not rs.EOF
                    l.Add(New PointF(MyCsng(ConvertPoint(rs.Fields("offset").Value & "")), MyCsng(ConvertPoint(rs.Fields("elevation").Value & ""))))
                    rs.MoveNext()
                Loop
                l.Sort(Function(a, b) a.X.CompareTo(b.X))
                If l.Count > 1 Then Lines.Add(l) : Colors.Add(If(t(1) = 0, Color.White, ColorTranslator.FromOle(t(1))))
            Catch
            End Try
        Next
        Pic.Invalidate()
    End Sub

    Private Sub SectList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles SectList.DoubleClick
        If SectList.SelectedIndex < 0 Then Exit Sub
        RoadSection.SectionsList.row = SectList.SelectedIndex + 1
        RoadSection.SectionsList.col = 1
        RoadSection.SectionsList_ClickEvent(RoadSection.SectionsList, New EventArgs())
    End Sub

    Private Sub Pic_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Pic.Paint
        Dim all = Lines.SelectMany(Function(l) l)
        If Not all.Any() Then Exit Sub
        Dim x0 As Single = all.Min(Function(p) p.X), x1 As Single = all.Max(Function(p) p.X)
        Dim y0 As Single = all.Min(Function(p) p.Y), y1 As Single = all.Max(Function(p) p.Y)
        Dim k As Single = Math.Min((Pic.Width - 20) / Math.Max(x1 - x0, 0.01F), (Pic.Height - 20) / Math.Max(y1 - y0, 0.01F))
        For i As Integer = 0 To Lines.Count - 1
            Dim pts() As PointF = Lines(i).Select(Function(p) New PointF(10 + (p.X - x0) * k, Pic.Height - 10 - (p.Y - y0) * k)).ToArray()
            Using pen As New Pen(Colors(i))
                e.Graphics.DrawLines(pen, pts)
            End Using
        Next
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

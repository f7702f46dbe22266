Option Strict Off
Option Explicit On

''' <summary>
''' Section through the surfaces: a line picked in the drawing gives the topography and design
''' heights along it every interval, listed here and drawn in the section picture over the
''' drawing; the section can be put into the drawing at chosen scales.
''' </summary>
Friend Class TsectA

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PickLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PickLine.Click
        Dim x1, y1, x2, y2 As Double
        If Not getline(x1, y1, x2, y2) Then Exit Sub
        ShowSection(x1, y1, x2, y2)
    End Sub

    ''' <summary>Computes the section of the line and shows it in the list and the section picture.</summary>
    Public Sub ShowSection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        If Not TSECT1.MakeSection(x1, y1, x2, y2, Val(StepBox.Text)) Then Exit Sub
        Heights.Items.Clear()
        For i As Integer = 0 To SectCount - 1
            Heights.Items.Add(makestring(SectStations(i)) & "  " & If(SectTopo(i) = -99999.99, "-", makeC(SectTopo(i))) & "  " & If(SectDesign(i) = -99999.99, "-", makeC(SectDesign(i))))
        Next
        DesignSectionPicture.Show()
        DesignSectionPicture.ShowSection(If(Val(Exaggeration.Text) > 0, Val(Exaggeration.Text), 1))
        ew.CommandBarsMain_ResizeEvent(Nothing, New EventArgs())
    End Sub

    ''' <summary>Asks the scales (secscales) and puts the section into the drawing.</summary>
    Private Sub ToDrawing_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToDrawing.Click
        If SectCount < 2 Then Exit Sub
        TopographySurface.SecScaleFormsender = 0
        TcoorDcoorFunctions.SecScaleFormsender = 0
        Dim scales As New secscales
        scales.ShowDialog()
    End Sub

    Private Sub TsectA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not dosntload("Tsectpic") Then DesignSectionPicture.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close_Pane()
        Close()
    End Sub

End Class

Option Strict Off
Option Explicit On

''' <summary>Finds a cross section by name or station (the first at or after it) and shows it.</summary>
Partial Friend Class RoadSectiFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim t As String = Trim(StationText.Text)
        If t = "" Then Exit Sub
        With RoadSection.SectionsList
            Dim found As Integer = 0
            For r As Integer = 1 To .Rows - 1
                If String.Compare(Trim(.get_TextMatrix(r, 1) & ""), t, True) = 0 Then found = r : Exit For
            Next
            If found = 0 AndAlso IsNumeric(t) Then
                For r As Integer = 1 To .Rows - 1
                    Dim s As String = Trim(.get_TextMatrix(r, 2) & "")
                    If s <> "" AndAlso MyCsng(ConvertPoint(s)) >= MyCsng(ConvertPoint(t)) Then found = r : Exit For
                Next
            End If
            If found = 0 Then
                MsgBox("Section not found", MsgBoxStyle.Information, AppVerName)
                Exit Sub
            End If
            .row = found
            .col = 1
            .TopRow = found
        End With
        RoadSection.SectionsList_ClickEvent(RoadSection.SectionsList, New EventArgs())
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

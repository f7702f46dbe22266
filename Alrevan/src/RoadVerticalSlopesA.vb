Option Strict Off
Option Explicit On

''' <summary>
''' Defines a designed grade: from the last design point (or the ground's first point when there
''' is none) a grade of the given percent runs to the given station, which becomes the next design
''' point.
''' </summary>
Partial Friend Class RoadVerticalSlopesA
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        If Not IsNumeric(SlopeText.Text) Or Not IsNumeric(ToText.Text) Then
            MsgBox("Wrong data", MsgBoxStyle.Exclamation, AppVerName)
            Exit Sub
        End If
        Dim sl As Double = CDbl(ConvertPoint(SlopeText.Text)), s2 As Double = CDbl(ConvertPoint(ToText.Text))
        With obd
            Dim last As Integer = 0
            For r As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(r, 1) & "") <> "" Then last = r
            Next
            If last = 0 Then
                If Trim(ObT.get_TextMatrix(1, 1) & "") = "" Then Exit Sub
                .Rows = 2
                .set_TextMatrix(1, 1, ObT.get_TextMatrix(1, 1)) : .set_TextMatrix(1, 2, ObT.get_TextMatrix(1, 2))
                last = 1
            End If
            Dim s1 As Double = MyCsng(ConvertPoint(.get_TextMatrix(last, 1))), e1 As Double = MyCsng(ConvertPoint(.get_TextMatrix(last, 2)))
            If s2 <= s1 Then Exit Sub
            If .Rows <= last + 1 Then .Rows = last + 2
            .set_TextMatrix(last + 1, 0, CStr(last + 1))
            .set_TextMatrix(last + 1, 1, makestring(s2, False))
            .set_TextMatrix(last + 1, 2, makeC(e1 + sl / 100 * (s2 - s1)))
            If .Rows = last + 2 Then .Rows += 1
        End With
        updateallslopesLong(obd)
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

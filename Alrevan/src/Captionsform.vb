Option Strict Off
Option Explicit On

''' <summary>
''' Caption: the lines of the project's .cap file that head the printed reports and tables
''' (printstart): the title, two company lines, the report producer, the project name and three
''' more lines.
''' </summary>
Partial Friend Class Captionsform

    Private Sub Captionsform_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim v() As String = If(IO.File.Exists(project & ".cap"), IO.File.ReadAllLines(project & ".cap", System.Text.Encoding.Default), New String() {})
        For i As Integer = 0 To 7
            Lines(i).Text = If(i < v.Length, Trim(v(i)), "")
        Next
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim v(7) As String
        For i As Integer = 0 To 7
            v(i) = Lines(i).Text
        Next
        IO.File.WriteAllLines(project & ".cap", v, System.Text.Encoding.Default)
        gchange = True
        Close()
    End Sub

    Private Sub cancelbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancelbutton.Click
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>Makes the shown design alternative the centre line's design: its grid replaces the design grid and LONGDES.</summary>
Partial Friend Class LongSetCenter
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub LongSetCenter_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Caption.Text = "Set the alternative """ & RoadsVAList.Sel3.Text & """ as the center line design?"
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim a As Object = Longtdu.AlternativeDes, d As Object = Longtdu.Design
        d.Rows = 1
        d.Rows = Math.Max(a.Rows, 2)
        For r As Integer = 1 To a.Rows - 1
            For c As Integer = 0 To Math.Min(a.Cols, d.Cols) - 1
                d.set_TextMatrix(r, c, a.get_TextMatrix(r, c))
            Next
        Next
        Try
            RoadsVAList.SaveProfile(d, "LONGDES", True)
        Catch
        End Try
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>A question of the sections screen (its text in DiaCaption); OK sets Rep2, Cancel clears it.</summary>
Partial Friend Class RoadDia
    Inherits System.Windows.Forms.Form

    Public ViewMode As FormViewMode

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property DiaCaption() As String
        Get
            Return Caption.Text
        End Get
        Set(ByVal value As String)
            Caption.Text = value
        End Set
    End Property

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Rep2 = True
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Rep2 = False
        Close()
    End Sub

    Private Sub RoadDia_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Rep2 = False
    End Sub
End Class

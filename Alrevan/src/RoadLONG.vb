Option Strict Off
Option Explicit On

''' <summary>
''' Makes the design of the profile being edited from its ground: every ground point (ObT) raised
''' by dH becomes a design point (obd), without vertical curves. OK sets NoCancel for the caller to
''' apply; Cancel clears it.
''' </summary>
Partial Friend Class RoadLONG
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim dh As Double = Val(ConvertPoint(dHText.Text))
        With obd
            .Rows = 1
            For r As Integer = 1 To ObT.Rows - 1
                Dim s As String = Trim(ObT.get_TextMatrix(r, 1) & ""), h As String = Trim(ObT.get_TextMatrix(r, 2) & "")
                If s = "" Or h = "" Then Continue For
                .Rows += 1
                .set_TextMatrix(.Rows - 1, 0, CStr(.Rows - 1))
                .set_TextMatrix(.Rows - 1, 1, s)
                .set_TextMatrix(.Rows - 1, 2, makeC(MyCsng(ConvertPoint(h)) + dh))
            Next
            .Rows += 1
        End With
        updateallslopesLong(obd)
        NoCancel = True
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        NoCancel = False
        Close()
    End Sub
End Class

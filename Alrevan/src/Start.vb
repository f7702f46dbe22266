' Splash form that picks its background image and icon by the host CAD variant, sets its width to
' match the image's aspect ratio, and centers a major.minor version label.
Imports System.Windows.Forms

Friend Class start
	
	Private Sub start_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            If AppVerEnum = AcadAppEnum.CC10 Then
                Me.BackgroundImage = My.Resources.CC10Start
                Me.Icon = My.Resources.CC10
            Else
                Me.BackgroundImage = My.Resources.ZWCADStart
                Me.Icon = My.Resources.zwcadcivil
            End If
            ' For example, a 600x300 image gives a ratio of 2, so a 250-high form becomes 500
            ' wide.
            Dim ratio As Single = Me.BackgroundImage.Width / Me.BackgroundImage.Height
            Me.Width = Me.Height * ratio
            LblVersion.Text = "Version " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
            ' Runs after the width change, so the label is centered on the final width.
            LblVersion.Left = (Me.Width / 2) - (LblVersion.Width / 2)
        Catch ex As Exception
        End Try
	End Sub
End Class

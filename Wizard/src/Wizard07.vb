''' <summary>
''' Copies the shared Section value into the format combo box when the step opens, and copies the
''' choice back when the user moves on or back.
''' </summary>
Public Class Wizard07

    Public Sub InitDialog()
        Try
            If Section = 0 Then
                comboBoxSectionFormat.SelectedIndex = 0
            Else
                comboBoxSectionFormat.SelectedIndex = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            ' Any index other than 0, even -1 with nothing selected, stores 1.
            If comboBoxSectionFormat.SelectedIndex = 0 Then
                Section = 0
            Else
                Section = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        Try
            If comboBoxSectionFormat.SelectedIndex = 0 Then
                Section = 0
            Else
                Section = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

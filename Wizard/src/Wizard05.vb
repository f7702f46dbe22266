''' <summary>
''' Copies the shared angle-units setting into a two-item combo box when the page opens, and copies
''' the choice back when the user leaves in either direction.
''' </summary>
Public Class Wizard05


    Public Sub InitDialog()
        Try
            If Grads_Degrees_Units = 1 Then
                comboBoxSystemAnglesUnits.SelectedIndex = 0
            Else
                ' Any stored value other than 1, not only 0, selects the second item.
                comboBoxSystemAnglesUnits.SelectedIndex = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            If comboBoxSystemAnglesUnits.SelectedIndex = 0 Then
                Grads_Degrees_Units = 1
            Else
                Grads_Degrees_Units = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        Try
            If comboBoxSystemAnglesUnits.SelectedIndex = 0 Then
                Grads_Degrees_Units = 1
            Else
                Grads_Degrees_Units = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

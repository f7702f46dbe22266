''' <summary>
''' Mirrors the shared MetricSystem value into a two-entry units combo box: InitDialog loads it, and
''' StepNext and StepBack both write the selection back, so either navigation keeps the choice.
''' </summary>
Public Class Wizard04
    Public Sub InitDialog()
        Try
            If MetricSystem = 0 Then
                comboBoxSystemUnits.SelectedIndex = 0
            Else
                comboBoxSystemUnits.SelectedIndex = 1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub StepNext()
        Try
            If comboBoxSystemUnits.SelectedIndex = 0 Then
                MetricSystem = 0
            Else
                ' Index -1, with nothing selected, also stores 1.
                MetricSystem = 1
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub StepBack()
        Try
            If comboBoxSystemUnits.SelectedIndex = 0 Then
                MetricSystem = 0
            Else
                MetricSystem = 1
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

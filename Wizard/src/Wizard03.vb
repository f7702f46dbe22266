Public Class Wizard03

    Public Sub InitDialog()
        Try
            ' CrossSectionStl 0 closes the design to the existing ground, 1 to the structure.
            If CrossSectionStl = 0 Then
                comboBoxCrossSectionStl.SelectedIndex = 0
            Else
                comboBoxCrossSectionStl.SelectedIndex = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            If comboBoxCrossSectionStl.SelectedIndex = 0 Then
                CrossSectionStl = 0
            Else
                CrossSectionStl = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        StepNext()
    End Sub

End Class

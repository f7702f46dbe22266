''' <summary>
''' Keeps the shared PlanesMode value and the planes-mode combo box in step: InitDialog shows the
''' stored mode, and StepNext and StepBack both save the chosen index back.
''' </summary>
Public Class Wizard09

    Public Sub InitDialog()
        Try
            ' Only modes 0 to 3 map to an item; any other value leaves the current selection
            ' unchanged.
            Select Case PlanesMode
                Case 0
                    comboBoxPlanesMode.SelectedIndex = 0
                Case 1
                    comboBoxPlanesMode.SelectedIndex = 1
                Case 2
                    comboBoxPlanesMode.SelectedIndex = 2
                Case 3
                    comboBoxPlanesMode.SelectedIndex = 3
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            ' With nothing selected the index is -1, which matches no case, so PlanesMode keeps
            ' its old value.
            Select Case comboBoxPlanesMode.SelectedIndex
                Case 0
                    PlanesMode = 0
                Case 1
                    PlanesMode = 1
                Case 2
                    PlanesMode = 2
                Case 3
                    PlanesMode = 3
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        Try
            Select Case comboBoxPlanesMode.SelectedIndex
                Case 0
                    PlanesMode = 0
                Case 1
                    PlanesMode = 1
                Case 2
                    PlanesMode = 2
                Case 3
                    PlanesMode = 3
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class

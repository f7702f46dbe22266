''' <summary>
''' Shows the shared PipesMode setting as a two-item combo box and writes the selected item back on
''' both Next and Back. The first item stands for 1 and the second stands for 0.
''' </summary>
Public Class Wizard08_old

    Public Sub InitDialog()
        Try
            If PipesMode = 1 Then
                comboBoxPipesMode.SelectedIndex = 0
            Else
                ' Any PipesMode other than 1 selects the second item, and saving that choice
                ' stores 0.
                comboBoxPipesMode.SelectedIndex = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            If comboBoxPipesMode.SelectedIndex = 0 Then
                PipesMode = 1
            Else
                PipesMode = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        Try
            If comboBoxPipesMode.SelectedIndex = 0 Then
                PipesMode = 1
            Else
                PipesMode = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

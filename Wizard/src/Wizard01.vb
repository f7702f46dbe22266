Public Class Wizard01
    Sub InitDialog()
        Try
            ' The saved index must match the item order: English, Hebrew, Portuguese, Spanish.
            comboBoxLanguage.SelectedIndex = Language 'הצמדה לשפה שנבחרה
        Catch ex As Exception
        End Try

    End Sub

    Public Sub StepNext()
        Try
            Language = Me.comboBoxLanguage.SelectedIndex 'העברת הנתונים מהטופס הזה למשתנה לצורך המשך העבודה

        Catch ex As Exception

        End Try

    End Sub

    Public Sub StepBack()
    End Sub

End Class

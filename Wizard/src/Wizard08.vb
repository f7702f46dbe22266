''' <summary>
''' Keeps the shared ElevationOrdH flag and the section elevation combo box in step, writing the
''' choice back whether the user moves forward or back.
''' </summary>
Public Class Wizard08

    Sub InitDialog()
        Try
            ' Any nonzero flag, not only 1, selects the second entry.
            If ElevationOrdH = 0 Then
                сomboBoxSectionElevation.SelectedIndex = 0
            Else
                сomboBoxSectionElevation.SelectedIndex = 1
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub StepNext()
        Try
            'העברת הנתונים מהטופס הזה למשתנה לצורך המשך העבודה
            If сomboBoxSectionElevation.SelectedIndex = 0 Then
                ElevationOrdH = 0
            Else
                ElevationOrdH = 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepBack()
        Try
            ' With nothing selected, the index is -1, which also stores 1.
            If сomboBoxSectionElevation.SelectedIndex = 0 Then
                ElevationOrdH = 0
            Else
                ElevationOrdH = 1
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

Public Class CancelResume

    ''' <summary>
    ''' Resume closes this dialog only; the wizard stays on its step.
    ''' </summary>
    Private Sub btnResume_Click(sender As Object, e As EventArgs) Handles btnResume.Click
        Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves the data folder as it was: the working copies are removed, the installer
    ''' window is shown again and the wizard closes, as when the wizard is declined at step 0.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            If IO.Directory.Exists(GeneralParameters.NewTemp) Then IO.Directory.Delete(GeneralParameters.NewTemp, True)
        Catch ex As Exception
        End Try
        ShowWindow(hwndInst, SW_SHOW)
        Close()
        splwizard.Close()
    End Sub

End Class

''' <summary>
''' Keeps two shared flags in step with two two-entry combo boxes: InitDialog turns Topo_Coor_BlMode
''' and Roads_IP_BlMode into selections, and StepNext and StepBack write the selections back the
''' same way, so either navigation saves the page. The boxes map in opposite ways: True is index 0
''' for coordinates but index 1 for alignment.
''' </summary>
Public Class Wizard04_old
    Public Sub InitDialog()
        Try
            If Topo_Coor_BlMode Then
                comboBoxTopoCoordinates.SelectedIndex = 0
            Else
                comboBoxTopoCoordinates.SelectedIndex = 1
            End If
            If Roads_IP_BlMode Then
                comboBoxHorizontalAlignment.SelectedIndex = 1
            Else
                comboBoxHorizontalAlignment.SelectedIndex = 0
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub StepNext()
        Try
            If comboBoxTopoCoordinates.SelectedIndex = 0 Then
                Topo_Coor_BlMode = True
            Else
                ' Any index other than 0, including -1 with nothing selected, stores False.
                Topo_Coor_BlMode = False
            End If
            If comboBoxHorizontalAlignment.SelectedIndex = 1 Then
                Roads_IP_BlMode = True
            Else
                Roads_IP_BlMode = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub StepBack()
        Try
            If comboBoxTopoCoordinates.SelectedIndex = 0 Then
                Topo_Coor_BlMode = True
            Else
                Topo_Coor_BlMode = False
            End If

            If comboBoxHorizontalAlignment.SelectedIndex = 1 Then
                Roads_IP_BlMode = True
            Else
                Roads_IP_BlMode = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

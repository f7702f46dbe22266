''' <summary>
''' Edits the shared default distance between cross sections in whichever unit system is active.
''' Metric and feet values are kept in separate shared variables, and MetricSystem decides which one
''' the text box loads, saves and labels. The other value is left untouched.
''' </summary>
Public Class Wizard06

    Public Sub InitDialog()
        Try
            ' Only a MetricSystem value of 0 means metres; any other value is treated as feet.
            If MetricSystem = 0 Then
                txtBoxDistance.Text = Distance
                Label2.Text = "Select your default distance between cross sections (m):"
            Else
                txtBoxDistance.Text = DistanceFeet
                Label2.Text = "Select your default distance between cross sections (feet):"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StepNext()
        Try
            If MetricSystem = 0 Then
                ' Val reads the leading number and ignores the rest, so "12.5 m" stores 12.5,
                ' while blank or non-numeric text stores 0 without raising an error.
                Distance = Val(txtBoxDistance.Text)
                Label2.Text = "Select your default distance between cross sections (m):"
            Else
                DistanceFeet = Val(txtBoxDistance.Text)
                Label2.Text = "Select your default distance between cross sections (feet):"
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Sub StepBack()
        Try
            If MetricSystem = 0 Then
                Distance = Val(txtBoxDistance.Text)
                Label2.Text = "Select your default distance between cross sections (m):"
            Else
                DistanceFeet = Val(txtBoxDistance.Text)
                Label2.Text = "Select your default distance between cross sections (feet):"
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

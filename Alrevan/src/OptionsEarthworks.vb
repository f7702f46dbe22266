''' <summary>
''' Earthworks page of the Options dialog (general, triangles and grid reports), filled and read by
''' Load_Status_Earthworks and Save_Status_Earthworks.
''' </summary>
Friend Class OptionsEarthworks

    Public Sub New()
        InitializeComponent()
    End Sub
End Class

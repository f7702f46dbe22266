''' <summary>
''' Holds a public menu-activation flag and a private layers-display flag, which construction sets
''' to False.
''' </summary>
Friend Class EventAutoCADClass
    Public SimMenuWasActivate As Boolean

    Private GUI_SimLayersShow As Boolean

    Private Sub Class_Initialize_Renamed()
        GUI_SimLayersShow = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class

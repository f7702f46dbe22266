''' <summary>
''' The colours window of the layers panel. Nothing in the program opens it any more; the layers
''' panel and unload_all only close it when it is open (form name "colorfrm").
''' </summary>
Friend Class Colors
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Name = "colorfrm"
        Text = " Colors"
    End Sub
End Class

''' <summary>
''' The window of the road's edge points computations, named RStaDikurr; the program closes it with
''' its other windows when a project closes. Nothing in these sources opens it or gives it content.
''' </summary>
Friend Class RoadCoorComputationsEdgesPoints
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Name = "RStaDikurr"
        Me.Text = "Coordinates Computations (edges)"
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' The 3D view of the surfaces, over the drawing area. No 3D renderer is rebuilt: the view shows
''' the triangles of the surfaces (topography and design layer files) in plan, in the DXF viewer.
''' </summary>
Friend Class d3viewpic

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub ShowSurface(ByVal layerFile As String)
        Pic.filename = layerFile
        Pic.Regen()
        Pic.ZoomExtents()
    End Sub

End Class

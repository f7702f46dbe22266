Partial Class Dimensions_frm
    Inherits System.Windows.Forms.Form

    Public WithEvents CommandBars1 As AxXtremeCommandBars.AxCommandBars
    Public WithEvents ToolFrame As System.Windows.Forms.Panel
    Public WithEvents Dimen As SDFGrid.SDFlexGrid
    Public WithEvents CommandBarV As AxXtremeCommandBars.AxCommandBars
    Public WithEvents station3 As System.Windows.Forms.Label
    Public WithEvents Name1 As System.Windows.Forms.Label
    Public WithEvents Elevation1 As System.Windows.Forms.Label
    Public WithEvents CurrentRow As System.Windows.Forms.Label
    Public WithEvents station2 As System.Windows.Forms.Label
    Public WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
End Class

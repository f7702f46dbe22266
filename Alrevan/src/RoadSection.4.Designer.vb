Partial Class RoadSection
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Public WithEvents Name1 As System.Windows.Forms.Label
	Public WithEvents Elevation1 As System.Windows.Forms.Label
	Public WithEvents CurrentRow As System.Windows.Forms.Label
	Public WithEvents station2 As System.Windows.Forms.Label
#End Region 
End Class

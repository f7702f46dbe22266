Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
#Region "Código generado por el Diseñador de Windows Forms "
	Public WithEvents Frame2 As System.Windows.Forms.Panel
	Public WithEvents Include1 As System.Windows.Forms.Panel
	Public WithEvents RightE As ExtensionsUI.TextBoxEx
	Public WithEvents Text2 As ExtensionsUI.TextBoxEx
    Public WithEvents To1 As ExtensionsUI.TextBoxEx
    Public WithEvents From1 As ExtensionsUI.TextBoxEx
    Public WithEvents Fact As ExtensionsUI.TextBoxEx
	Public WithEvents Frame5 As System.Windows.Forms.Panel
	Public WithEvents UlockDatum As System.Windows.Forms.CheckBox
    Public WithEvents Long1 As ExtensionsUI.TextBoxEx
    Public WithEvents Height5 As ExtensionsUI.TextBoxEx
    Public WithEvents txtMinDatum As ExtensionsUI.TextBoxEx
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Dist1 As System.Windows.Forms.Label
  Public WithEvents Label6 As System.Windows.Forms.Label
  Public WithEvents Height55 As System.Windows.Forms.Label
  Public WithEvents Long11 As System.Windows.Forms.Label
  Public WithEvents Frame1 As System.Windows.Forms.Panel
  Public WithEvents LeftE As ExtensionsUI.TextBoxEx
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents La4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents La3 As System.Windows.Forms.Label
#End Region
End Class

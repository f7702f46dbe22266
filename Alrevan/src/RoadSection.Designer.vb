Partial Class RoadSection
    Inherits System.Windows.Forms.Form

    Public WithEvents Structure_Renamed As SDFGrid.SDFlexGrid
    Public WithEvents DesInsert As SDFGrid.SDFlexGrid
    Public WithEvents ExistInsert As SDFGrid.SDFlexGrid
    Public WithEvents Util As SDFGrid.SDFlexGrid
    Public WithEvents Beside1 As SDFGrid.SDFlexGrid
    Public WithEvents EdgeSlopes As SDFGrid.SDFlexGrid
    Public WithEvents Ti55 As System.Windows.Forms.Label
    Public WithEvents Ti5 As System.Windows.Forms.Panel
    Public WithEvents Ti33 As System.Windows.Forms.Label
    Public WithEvents Ti3 As System.Windows.Forms.Panel
    Public WithEvents TYRFILL1 As ExtensionsUI.TextBoxEx
    Public WithEvents TYRCUT1 As ExtensionsUI.TextBoxEx
    Public WithEvents Label49 As System.Windows.Forms.Label
    Public WithEvents Label48 As System.Windows.Forms.Label
    Public WithEvents Label47 As System.Windows.Forms.Label
    Public WithEvents TYRIGHT1 As System.Windows.Forms.Panel
    Public WithEvents TYLFIL1 As ExtensionsUI.TextBoxEx
    Public WithEvents TYLCUT1 As ExtensionsUI.TextBoxEx
    Public WithEvents Label46 As System.Windows.Forms.Label
    Public WithEvents Label44 As System.Windows.Forms.Label
    Public WithEvents Label45 As System.Windows.Forms.Label
    Public WithEvents TYLEFT1 As System.Windows.Forms.Panel
    Public WithEvents TpStruc As SDFGrid.SDFlexGrid
    Public WithEvents Exitbutton1 As System.Windows.Forms.Button
    Public WithEvents Okbutton1 As System.Windows.Forms.Button
    Public WithEvents Picture3 As System.Windows.Forms.Panel
    Public WithEvents type1 As System.Windows.Forms.ListBox
    Public WithEvents openb As System.Windows.Forms.ToolStripButton
    Public WithEvents Saveb As System.Windows.Forms.ToolStripButton
    Public WithEvents Eraseb As System.Windows.Forms.ToolStripButton
    Public WithEvents EraseAll As System.Windows.Forms.ToolStripButton
    Public WithEvents SuperEleb As System.Windows.Forms.ToolStripButton
    Public WithEvents Copyb As System.Windows.Forms.ToolStripButton
    Public WithEvents Paste As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar3 As ExtensionsUI.ToolStripEx
    Public WithEvents ModeboxEx As System.Windows.Forms.ListBox
    Public WithEvents lc As System.Windows.Forms.ListBox
    Public WithEvents Roadselect1 As System.Windows.Forms.ComboBox
End Class

' A Windows Forms form that creates its controls through InitializeComponent when constructed and
' releases its component container when disposed. Its panels, check boxes, combo boxes, grids and
' text boxes are WithEvents fields, so Handles clauses in the class can bind to their events.
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An array declared with upper bound 3 holds four Single values, indexed 0 through 3.
    ''' </summary>
    Dim SlopeExistL(3) As Single
    Private isNormalState As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base Form is constructed first, so the controls that InitializeComponent creates are
        ' added to a form that already exists.
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call; on the finalizer path
        ' they may already have been collected.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' Assigning a new instance to a WithEvents field moves its Handles-bound event handlers to
    ''' that instance.
    ''' </summary>
    Public WithEvents FrGuard As System.Windows.Forms.Panel
    Public WithEvents ClosureR As System.Windows.Forms.CheckBox
    Public WithEvents FrCloseR As System.Windows.Forms.Panel
    Public WithEvents Closure As System.Windows.Forms.CheckBox
    Public WithEvents FrClose As System.Windows.Forms.Panel
    Public WithEvents Strlay As System.Windows.Forms.ComboBox
    Public WithEvents ChbFl As System.Windows.Forms.CheckBox
    Public WithEvents ChbFr As System.Windows.Forms.CheckBox
    Public WithEvents cmbLayersName As System.Windows.Forms.ComboBox
    Public WithEvents cmbUtil As System.Windows.Forms.ComboBox
    Public WithEvents DesInsertR As SDFGrid.SDFlexGrid
    Public WithEvents ExistInsertR As SDFGrid.SDFlexGrid
    Public WithEvents StructInsertR As SDFGrid.SDFlexGrid
    Public WithEvents txtCLR As ExtensionsUI.TextBoxEx
    Public WithEvents txtFLR As ExtensionsUI.TextBoxEx
    Public WithEvents lblLFR As System.Windows.Forms.Label
    Public WithEvents lblExistSLR As System.Windows.Forms.Label
    Public WithEvents ExistLayerSLR As System.Windows.Forms.Panel
    Public WithEvents txtRFR As ExtensionsUI.TextBoxEx
    Public WithEvents txtRCR As ExtensionsUI.TextBoxEx
    Public WithEvents Label51 As System.Windows.Forms.Label
    Public WithEvents Label52 As System.Windows.Forms.Label
    Public WithEvents ExistLayerSRR As System.Windows.Forms.Panel
    Public WithEvents txtRF As ExtensionsUI.TextBoxEx
    Public WithEvents txtRC As ExtensionsUI.TextBoxEx
    Public WithEvents lblExitSR As System.Windows.Forms.Label
    Public WithEvents lblRF As System.Windows.Forms.Label
    Public WithEvents ExistLayerSR As System.Windows.Forms.Panel
    Public WithEvents txtCL As ExtensionsUI.TextBoxEx
    Public WithEvents txtFL As ExtensionsUI.TextBoxEx
    Public WithEvents lblLF As System.Windows.Forms.Label
    Public WithEvents lblExitSL As System.Windows.Forms.Label
    Public WithEvents ExistLayerSL As System.Windows.Forms.Panel
End Class

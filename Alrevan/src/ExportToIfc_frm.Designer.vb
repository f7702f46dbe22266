<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ExportToIfc_frm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents CtlIfcExport1 As IfcExport.ctlIfcExport
    Friend WithEvents cmdExport As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        CtlIfcExport1 = New IfcExport.ctlIfcExport With {.Dock = DockStyle.Fill}
        cmdExport = New Button With {.Dock = DockStyle.Bottom, .Text = "Export to IFC"}
        Controls.AddRange(New Control() {CtlIfcExport1, cmdExport})
        ClientSize = New Size(300, 420)
        FormBorderStyle = FormBorderStyle.None
        Name = "ExportToIfc_frm"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Pipes_crossingsA
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend listcross As SDFGrid.SDFlexGrid
    Friend WithEvents Filterbutton, Typesbutton, Deletebutton, Clearallbutton, okbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Combo1 = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 8), .Width = 200}
        Filterbutton = New Button With {.Location = New Point(8, 36), .Width = 96, .Text = "Select lines"}
        Typesbutton = New Button With {.Location = New Point(112, 36), .Width = 96, .Text = "Types"}
        listcross = New SDFGrid.SDFlexGrid With {.Location = New Point(8, 66), .Size = New Size(300, 400), .Cols = 12, .Rows = 2, .FixedRows = 1, .FixedCols = 0,
            .FormatString = "<St.       |<I.L.      |<Diam.   |<Type      |<Ground    |<Min.     |<dH       |<x          |<y          |<Layer     |<Entity    |<Handle"}
        Deletebutton = New Button With {.Location = New Point(8, 474), .Width = 96, .Text = "Delete one"}
        Clearallbutton = New Button With {.Location = New Point(112, 474), .Width = 96, .Text = "Clear all"}
        okbutton = New Button With {.Location = New Point(8, 504), .Width = 96, .Text = "Apply"}
        Exitbutton = New Button With {.Location = New Point(112, 504), .Width = 96, .Text = "Exit"}
        Controls.AddRange(New Control() {Combo1, Filterbutton, Typesbutton, listcross, Deletebutton, Clearallbutton, okbutton, Exitbutton})
        ClientSize = New Size(316, 540)
        FormBorderStyle = FormBorderStyle.None
        Name = "Pipes_crossingsA"
        ShowInTaskbar = False
        Text = "Crossings"
    End Sub
End Class

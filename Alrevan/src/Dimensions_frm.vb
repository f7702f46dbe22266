' Declares the fields of a Windows Forms dialog: its buttons, panels, toolbar buttons and image
' manager, plus private Single, Short, array and flag state shared by the class's other members.
' Option Strict Off permits late-bound calls, such as on the Object-typed ob1, and implicit
' narrowing conversions.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs only after InitializeComponent returns, so its setup can rely on the
        ' designer-created controls already existing.
        Form_Initialize_Renamed()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Owned components are released only on an explicit Dispose call; on the finalizer path,
        ' where Disposing is False, only the base class cleanup runs.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls' events through Handles clauses.
    ''' </summary>
    Public WithEvents Exitbutton1 As System.Windows.Forms.Button
    Public WithEvents okbutton1 As System.Windows.Forms.Button
    Public WithEvents Picture2 As System.Windows.Forms.Panel
    Public WithEvents Erase_button As System.Windows.Forms.ToolStripButton
    Public WithEvents Erase_All As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar3 As ExtensionsUI.ToolStripEx
    Friend WithEvents imlToolbarIcons4 As AxXtremeCommandBars.AxImageManager
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region
    Private sg As String

    Private Xu, Xuu As Single
    Private Yu, Yuu As Single
    Private Xu1, Yu1 As Single
    Private Exchange As Boolean
    Private top1, Left1, Right1, bottom1 As Single
    Private top2, left2, right2, bottom2 As Single
    Private Lastx1, Lasty1 As Single
    Private new1 As Boolean
    Private xx As Single
    Private yy As Single
    Private WhatTable1 As Short
    Private WhatTable2 As Short
    ''' <summary>
    ''' Declared without bounds, so Station stays Nothing until ReDim sizes it, and indexing it
    ''' before then throws.
    ''' </summary>
    Private Station() As Single
    Private nele As Short
    Private ele() As Single
    Private Ground As Single
    Private station1 As Single
    Private ob1 As Object
    Private GlRow As Short
    Private FLG1 As Short
    Private DontSort As Boolean
    ''' <summary>
    ''' Always holds exactly 50 characters, because VB6 fixed-length strings pad shorter values with
    ''' spaces and truncate longer ones.
    ''' </summary>
    Private WallINFOS As New VB6.FixedLengthString(50)
    Public DontDat As Boolean
    Public MyChange As Boolean

    '================================================================
    Dim ToolBar As XtremeCommandBars.CommandBar
    Dim ToolBartest As XtremeCommandBars.CommandBar
    Private Color1 As LineColores
    Public ctlPictureBox As PictureBox
End Class

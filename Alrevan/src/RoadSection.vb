' Declares the designer-generated portion of a Windows Forms form: its labels, panels, progress
' bar, picture box, tooltip and command-bar image manager, plus the instance state that the form's
' code shares. That state includes coordinate pairs, two sets of rectangle bounds, station and
' elevation arrays, DAO workspace, table and recordset handles, and a set of Short command
' identifiers.
Imports DAO
Imports XtremeCommandBars

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents imlToolbarIcons4 As AxXtremeCommandBars.AxImageManager
    Friend WithEvents ProgressBarRoadSections As System.Windows.Forms.ProgressBar
    Friend WithEvents btnColorClose As System.Windows.Forms.PictureBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Each field starts at its type default (Nothing for String and object types, 0 for Single and
    ''' Short, False for Boolean) and keeps its value between calls for as long as the form exists.
    ''' </summary>
    Dim sg As String
    Dim Xu As Single
    Dim Xuu As Single
    Dim Yu As Single
    Dim Yuu As Single
    Dim Xu1 As Single
    Dim Yu1 As Single
    Dim Exchange As Boolean
    Dim top1 As Single
    Dim Left1 As Single
    Dim Right1 As Single
    Dim bottom1 As Single
    Dim top2 As Single
    Dim left2 As Single
    Dim right2 As Single
    Dim bottom2 As Single
    Dim Lastx1 As Single
    Dim Lasty1 As Single
    Dim xx As Single
    Dim yy As Single
    Dim WhatTable1 As Short
    Dim WhatTable2 As Short
    Dim prevrow As Short
    ''' <summary>
    ''' Station and ele stay Nothing until a ReDim gives them bounds, so indexing them before that
    ''' throws.
    ''' </summary>
    Dim Station() As Single
    Dim nele As Short
    Dim ele() As Single
    Dim Ground As Single
    Dim station1 As Single
    Dim ob1 As Object
    Dim GlRow As Short
    Dim FLG1 As Short
    Dim DontSort As Boolean
    Dim LayersNamearr() As String
    Dim UnameChange As Boolean
    ''' <summary>
    ''' In VB.NET the single As clause applies to every name in the list, so all six are Short.
    ''' </summary>
    Public Butto1, Butto2, RightTLeft, LeftTLeft, LeftTTop, RightTTOP As Short
    Public ClickInsertL As Short
    Public ClickInsertR As Short
    Public blAlignSectByRows As Boolean
    ''' <summary>
    ''' The seven values below are all distinct, so a value compared against them matches at most
    ''' one.
    ''' </summary>
    Const ID_GENERAL_Saveproject As Short = 11
    Const ID_GENERAL_Dxfout As Short = 21
    Const ID_GENERAL_Frames As Short = 22
    Const ID_GENERAL_Zoomextents As Short = 20
    Const ID_GENERAL_FILTERING As Short = 16
    Const ID_LAYERS_COLORS As Short = 23
    Const ID_GENERAL_POLES_COMPUTATIONS As Short = 17
    Public ctlPictureBox As System.Windows.Forms.PictureBox
    Dim ToolBar As CommandBar
    Dim RECORD As Recordset
    Dim ws As Workspace
    Dim tb As TableDef
    Dim Rs5 As Recordset
    Dim Rs6 As Recordset
    Dim row1 As Short
    Dim r1 As Short
    Dim r2 As Short
    Dim ExBy As Short
    Dim Sender11 As Object
    Public UtilRowBlockClick As Short
    Private tpdeskey As Boolean
    Private tpstruckey As Boolean
    Private PreLayerName As String
    Private PreLayerNameR As String

End Class

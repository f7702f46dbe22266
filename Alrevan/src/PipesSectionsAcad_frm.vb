' Declares a Windows form's controls and private state as one part of a designer-generated partial
' class. The constructor builds the controls through InitializeComponent. Dispose releases the
' components container only when called with Disposing set to True, and then always passes the
' call on to the base form.
Option Strict Off
Option Explicit On

Imports AxXtremeCommandBars
Imports SDFGrid
Imports XtremeCommandBars
Imports XtremeSkinFramework
Imports XtremeSuiteControls
Imports AutoCADControl
Imports ExtensionsUI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class PipesSectionsAcad_frm
	Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmType As System.Windows.Forms.ComboBox
    Public WithEvents combo_topo As System.Windows.Forms.ComboBox
    Public WithEvents Frame6 As System.Windows.Forms.Panel
    Public WithEvents CommandBarsPipes As AxXtremeCommandBars.AxCommandBars

#Region "Declarations"
	Private flagon As Short
	Private flagm As Short
	Private flagon2 As Short
    Private locate As Boolean

    Private Recentrow As Short
    Dim Ground As String
    Dim groundind As Short
    Dim Keepslope As Boolean
    Dim pipesname As String = String.Empty
    Dim flagcombo As Short
    Dim cellselect As Short
	Dim RangeChange As Boolean

	''' <summary>
	''' Three distinct command IDs, 1301 to 1303, declared as Short constants.
	''' </summary>
	Private Const ID_PIPES_SAVEPROJECT As Short = 1301
	Private Const ID_PIPES_PRINT As Short = 1302
	Private Const ID_PIPES_DXF As Short = 1303
    Private Const progressBarHeight As Short = 60
#End Region

#Region "Forms events"
    ''' <summary>
    ''' VB bounds are inclusive, so this array holds four strings, indices 0 through 3.
    ''' </summary>
    Private type_pipes(3) As String
	Dim CurPipeType As Short
	Dim Pickedst As Single
    Dim AddValve As String
    Public FlagVerChanged As Boolean
    Private topoColsWidth As Short
    ''' <summary>
    ''' In VB.NET the trailing As Short applies to all three names, so each of these widths is a
    ''' Short.
    ''' </summary>
    Private listdesignColsWidth, listcablesColsWidth, listmanholesColsWidth As Short
    Private currentPipelineIndex As Integer = 0
    Private isFormLoaded As Boolean = False
    Private isFirstTimeFormLoad As Boolean = False
    Public isFormClosed As Boolean = False
    Private progressBarValue As Single
    Public cellSelectedValue As Single
    Private currentPipeNameDWG As String
#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False, the components container is skipped and only the base cleanup
        ' runs.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' This runs on both paths, after any release of the components container.
        MyBase.Dispose(Disposing)
    End Sub

End Class

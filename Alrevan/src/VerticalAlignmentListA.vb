' Declares the state of a designer-generated partial Windows form: designer controls, DAO database
' handles, two sets of string arrays each followed by a Short count, Single edge coordinates, and
' flags. No behavior is defined here, so the logic that uses these fields lives in other parts of
' the class.
Imports Microsoft.VisualBasic.Compatibility
Imports log4net.Core

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handlers elsewhere bind to these controls with Handles clauses, while
    ''' ToolTip1 above can only be wired with AddHandler.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel

#Region "Decalaration"

	''' <summary>
	''' DAO fields start as Nothing, so each must be opened or assigned before use.
	''' </summary>
	Dim RECORD As DAO.Recordset
	Dim ws As DAO.Workspace
	Dim tb As DAO.TableDef
	Dim Rs5 As DAO.Recordset
	Dim Rs6 As DAO.Recordset
	Dim RD1 As String 'modf 13jan
	Dim Fl As Short

	Dim EXX As Boolean
	Dim FlOAD As Boolean

	''' <summary>
	''' Both four-array groups are declared unsized and must be ReDim'd before indexing.
	''' </summary>
	Dim Copyst() As String
	Dim Copyele() As String
	Dim CopySlope() As String
	Dim CopyTT() As String
	Dim NumCopySt As Short

	Dim CentCopyst() As String
	Dim CentCopyele() As String
	Dim CentCopySlope() As String
	Dim CentCopyTT() As String
	Dim CentNumCopySt As Short

	Dim FromSel3 As Boolean

	Public right3 As Single
	Public left3 As Single
	Public right2 As Single
	Public left2 As Single
	Public top2 As Single
	Public bottom2 As Single
	Public top3 As Single
	Public bottom3 As Single
	Dim param2 As GeneralParameters.Parameters
	Public ScaleChange As Boolean

	Public ChangVER As Boolean


#End Region
	Dim blWallDfxLoaded As Boolean
	Public MyChange As Boolean
	Private vmViewMode As MODULE11.FormViewMode
	Private sngWallLength As Single
	Private sngVertHeight As Single
	Private sngVertLength As Single


	''' <summary>
	''' Stays Nothing until constructed with a length; after that, assigned text is padded or
	''' truncated to that length.
	''' </summary>
	Private WallINFOS As Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString
	Private Color1 As MODULE11.LineColores
	''' <summary>
	''' Typed As Object, so member calls bind late and errors appear only at run time.
	''' </summary>
	Private acadlayerVerEdit As Object
	Private strWallDwg As String
	Private strDisplayedWall As String
	Private iDxfType As Short
	Private blWallDisplayed As Boolean
	Private sngLeft As Single
	Private sngRight As Single
	Private iYZeroLevel As Short
	Private RightCheck As Single
	Private LeftCheck As Single
	Private FormLoadFlag As Boolean
End Class

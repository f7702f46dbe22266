' Builds the application's main window: a maximized form with a dark status strip, several hosted
' ActiveX controls and an AutoCAD user control. InitializeComponent creates each control, restores
' the ActiveX settings from the form's resources, and sets the layout. The timers are created
' inside the components container, so Dispose releases them along with it. The private fields hold
' document, toolbar and view state that starts empty. Two kernel32 imports allow opening a process
' and waiting on its handle.
Imports Microsoft.Win32
Imports XtremeCommandBars
Imports Microsoft.VisualBasic.PowerPacks
Imports XtremeDockingPane


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owns both timers, which are created with it, so disposing it also disposes them.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Its 1 ms interval is set, but it is never enabled here, so it does not tick until code sets
    ''' Enabled.
    ''' </summary>
    Public WithEvents TimerAutoSave As System.Windows.Forms.Timer

    ''' <summary>
    ''' This is the first of the four strip items, in the order of the AddRange call. Their fixed
    ''' widths of 280 + 165 + 165 + 412 = 1022 fit inside the 1433-wide strip, minus its 17 px of
    ''' padding.
    ''' </summary>
    Public WithEvents _sbStatusBar_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents sbStatusBar As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Inside event handlers, the parameter named sender hides this field, so use Me.sender to
    ''' reach the checkbox.
    ''' </summary>
    Public WithEvents sender As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Created hidden and given no items here.
    ''' </summary>
    Public WithEvents fileslist As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Its settings load from the resource key "Delau.OcxState", so renaming the field means
    ''' renaming that key too.
    ''' </summary>
    Public WithEvents Delau As AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles

    ''' <summary>
    ''' The dialogs have no filters or paths set here, so those default until code assigns them.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents DockingPaneManager As AxXtremeDockingPane.AxDockingPane
    Friend WithEvents CommandBarsMain As AxXtremeCommandBars.AxCommandBars
    Friend WithEvents SkinFrameworEw As AxXtremeSkinFramework.AxSkinFramework
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Enabled from construction with a 3000 ms interval, so it ticks every 3 s once the message
    ''' loop runs.
    ''' </summary>
    Friend WithEvents AutocadSendMessageTimer As System.Windows.Forms.Timer
    Friend WithEvents ImageListMain As AxXtremeCommandBars.AxImageManager
    Friend WithEvents CtlAutoCAD1 As AutoCADControl.ctlAutoCAD

    ''' <summary>
    ''' It is not created in InitializeComponent, so it is Nothing until it is assigned.
    ''' </summary>
    Public DockingPaneGlobalSettings As XtremeDockingPane.DockingPaneGlobalSettings

#Region "Fields"

    ''' <summary>
    ''' This access right lets a handle from OpenProcess be passed to WaitForSingleObject.
    ''' </summary>
    Private Const SYNCHRONIZE = &H100000
    Private Const INFINITE = &HFFFF

    ''' <summary>
    ''' Short holds values only up to 32767.
    ''' </summary>
    Private eop, nolines As Short
    Private filesize As Boolean
    Private blsaveas As Boolean
    Private indx As Short
    Private PanesTemp As XtremeDockingPane.Pane

    ''' <summary>
    ''' None of the CommandBar fields are created here, so each stays Nothing until it is built.
    ''' </summary>
    Private ToolBar As CommandBar
    Private ToolBarRoad As CommandBar
    Private ToolStandAlone As CommandBar
    Private ToolPipes As CommandBar
    Private NeedZoomExtents As Boolean
    Private ToolWallsVertical As CommandBar
    Private AcadPopUp As Boolean
    Private MenuAcad As Boolean
    Private coolList1 As System.Windows.Forms.ListBox

    Private parentControlType As AcadCommands.ParentControlType
    Private ctlPictureBox As PictureBox
    Private SkinFolder As String

#End Region

    ''' <summary>
    ''' Blocks the calling thread until the handle is signaled or the wait in milliseconds runs out.
    ''' </summary>
    Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer

    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer

    ''' <summary>
    ''' Every control field is Nothing until InitializeComponent runs, so this call must come first.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False, the call comes from finalization, and managed components must
        ' not be touched.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form still releases its handle and child controls.
        MyBase.Dispose(Disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ew))
        Me.TimerAutoSave = New System.Windows.Forms.Timer(Me.components)
        Me.sbStatusBar = New System.Windows.Forms.StatusStrip
        Me._sbStatusBar_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar
        Me.sender = New System.Windows.Forms.CheckBox
        Me.fileslist = New System.Windows.Forms.ListBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Delau = New AxDELAUNAYTRIANGLESLib.AxDelaunayTriangles
        Me.CommandBarsMain = New AxXtremeCommandBars.AxCommandBars
        Me.DockingPaneManager = New AxXtremeDockingPane.AxDockingPane
        Me.SkinFrameworEw = New AxXtremeSkinFramework.AxSkinFramework
        Me.AutocadSendMessageTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListMain = New AxXtremeCommandBars.AxImageManager
        Me.CtlAutoCAD1 = New AutoCADControl.ctlAutoCAD
        Me.sbStatusBar.SuspendLayout()
        CType(Me.Delau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CommandBarsMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DockingPaneManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SkinFrameworEw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageListMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TimerAutoSave
        '
        Me.TimerAutoSave.Interval = 1
        '
        'sbStatusBar
        '
        Me.sbStatusBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.sbStatusBar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.sbStatusBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.sbStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._sbStatusBar_Panel1, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ProgressBar})
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 950)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.sbStatusBar.Size = New System.Drawing.Size(1433, 34)
        Me.sbStatusBar.TabIndex = 11
        '
        '_sbStatusBar_Panel1
        '
        Me._sbStatusBar_Panel1.AutoSize = False
        Me._sbStatusBar_Panel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me._sbStatusBar_Panel1.ForeColor = System.Drawing.SystemColors.Window
        Me._sbStatusBar_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._sbStatusBar_Panel1.Name = "_sbStatusBar_Panel1"
        Me._sbStatusBar_Panel1.Size = New System.Drawing.Size(280, 34)
        Me._sbStatusBar_Panel1.Text = "Status:"
        Me._sbStatusBar_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel1.ForeColor = System.Drawing.SystemColors.Window
        Me.ToolStripStatusLabel1.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(165, 34)
        Me.ToolStripStatusLabel1.Text = "Height_T:"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.SystemColors.Window
        Me.ToolStripStatusLabel2.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(165, 34)
        Me.ToolStripStatusLabel2.Text = "Height_D:"
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.AutoSize = False
        Me.ProgressBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(412, 24)
        '
        'sender
        '
        Me.sender.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.sender.Cursor = System.Windows.Forms.Cursors.Default
        Me.sender.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sender.Location = New System.Drawing.Point(763, 729)
        Me.sender.Margin = New System.Windows.Forms.Padding(4)
        Me.sender.Name = "sender"
        Me.sender.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sender.Size = New System.Drawing.Size(89, 26)
        Me.sender.TabIndex = 9
        Me.sender.Text = "Check1"
        Me.sender.UseVisualStyleBackColor = False
        Me.sender.Visible = False
        '
        'fileslist
        '
        Me.fileslist.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.fileslist.Cursor = System.Windows.Forms.Cursors.Default
        Me.fileslist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fileslist.ItemHeight = 24
        Me.fileslist.Location = New System.Drawing.Point(177, 664)
        Me.fileslist.Margin = New System.Windows.Forms.Padding(4)
        Me.fileslist.Name = "fileslist"
        Me.fileslist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fileslist.Size = New System.Drawing.Size(118, 28)
        Me.fileslist.TabIndex = 7
        Me.fileslist.Visible = False
        '
        'Delau
        '
        Me.Delau.Enabled = True
        Me.Delau.Location = New System.Drawing.Point(456, 471)
        Me.Delau.Margin = New System.Windows.Forms.Padding(4)
        Me.Delau.Name = "Delau"
        Me.Delau.OcxState = CType(resources.GetObject("Delau.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Delau.Size = New System.Drawing.Size(32, 32)
        Me.Delau.TabIndex = 8
        '
        'CommandBarsMain
        '
        Me.CommandBarsMain.Enabled = True
        Me.CommandBarsMain.Location = New System.Drawing.Point(596, 383)
        Me.CommandBarsMain.Margin = New System.Windows.Forms.Padding(0)
        Me.CommandBarsMain.Name = "CommandBarsMain"
        Me.CommandBarsMain.OcxState = CType(resources.GetObject("CommandBarsMain.OcxState"), System.Windows.Forms.AxHost.State)
        Me.CommandBarsMain.Size = New System.Drawing.Size(24, 24)
        Me.CommandBarsMain.TabIndex = 4
        '
        'DockingPaneManager
        '
        Me.DockingPaneManager.Enabled = True
        Me.DockingPaneManager.Location = New System.Drawing.Point(596, 424)
        Me.DockingPaneManager.Margin = New System.Windows.Forms.Padding(4)
        Me.DockingPaneManager.Name = "DockingPaneManager"
        Me.DockingPaneManager.OcxState = CType(resources.GetObject("DockingPaneManager.OcxState"), System.Windows.Forms.AxHost.State)
        Me.DockingPaneManager.Size = New System.Drawing.Size(24, 24)
        Me.DockingPaneManager.TabIndex = 3
        '
        'SkinFrameworEw
        '
        Me.SkinFrameworEw.Enabled = True
        Me.SkinFrameworEw.Location = New System.Drawing.Point(55, 498)
        Me.SkinFrameworEw.Margin = New System.Windows.Forms.Padding(4)
        Me.SkinFrameworEw.Name = "SkinFrameworEw"
        Me.SkinFrameworEw.OcxState = CType(resources.GetObject("SkinFrameworEw.OcxState"), System.Windows.Forms.AxHost.State)
        Me.SkinFrameworEw.Size = New System.Drawing.Size(24, 24)
        Me.SkinFrameworEw.TabIndex = 10
        '
        'AutocadSendMessageTimer
        '
        Me.AutocadSendMessageTimer.Enabled = True
        Me.AutocadSendMessageTimer.Interval = 3000
        '
        'ImageListMain
        '
        Me.ImageListMain.Enabled = True
        Me.ImageListMain.Location = New System.Drawing.Point(743, 301)
        Me.ImageListMain.Margin = New System.Windows.Forms.Padding(4)
        Me.ImageListMain.Name = "ImageListMain"
        Me.ImageListMain.OcxState = CType(resources.GetObject("ImageListMain.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ImageListMain.Size = New System.Drawing.Size(24, 24)
        Me.ImageListMain.TabIndex = 2
        '
        'CtlAutoCAD1
        '
        Me.CtlAutoCAD1.ActiveLayer = Nothing
        Me.CtlAutoCAD1.Location = New System.Drawing.Point(16, 48)
        Me.CtlAutoCAD1.Margin = New System.Windows.Forms.Padding(6)
        Me.CtlAutoCAD1.Name = "CtlAutoCAD1"
        Me.CtlAutoCAD1.Size = New System.Drawing.Size(318, 209)
        Me.CtlAutoCAD1.TabIndex = 0
        '
        'ew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1433, 984)
        Me.Controls.Add(Me.CtlAutoCAD1)
        Me.Controls.Add(Me.ImageListMain)
        Me.Controls.Add(Me.SkinFrameworEw)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Controls.Add(Me.CommandBarsMain)
        Me.Controls.Add(Me.DockingPaneManager)
        Me.Controls.Add(Me.sender)
        Me.Controls.Add(Me.fileslist)
        Me.Controls.Add(Me.Delau)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(11, 44)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ew"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "AlreVan"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.sbStatusBar.ResumeLayout(False)
        Me.sbStatusBar.PerformLayout()
        CType(Me.Delau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CommandBarsMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DockingPaneManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SkinFrameworEw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageListMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

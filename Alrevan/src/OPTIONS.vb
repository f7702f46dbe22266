' Runs a settings dialog whose tab strip shows frames borrowed from separate option pages:
' topography, design, road horizontal, template, walls, pipes and general. On each Load the page
' flags are cleared and one tab is chosen from the hundreds digit of the global menu code. The tab
' colours are then set through the tab control's paint manager. When a category combo changes, the
' matching frame from its page object is parented to TabStrip1 and its window handle is handed to
' that tab, so the page objects must exist before the combos fire.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Options
    Inherits System.Windows.Forms.Form

#Region "Declararation"

    ''' <summary>
    ''' Each page object owns the frames that the combo handlers move into TabStrip1. The handlers
    ''' use these fields without a null check, relying on their Try blocks.
    ''' </summary>
    Private pageOptionsTopo As Alrevan.OptionsTopo
    Private pageOptionsDesign As Alrevan.OptionsDesign
    Private pageOptionsEarthworks As Alrevan.OptionsEarthworks
    Private pageOptionsGeneral As Alrevan.OptionsGeneral
    Private pageOptionsRoadsHorizontal As Alrevan.OptionsRoadsHorizontal
    Private pageOptionsRoads As Alrevan.OptionsRoads
    Private pageOptionsWalls As Alrevan.OptionsWalls
    Private pageOptionsPipes As Alrevan.OptionsPipes

    Private vlLoadOption As Boolean

    Private View_Option_Selectes As Short
    Private Tab_Sel As Short
    Private LastFirst_num As String
    Private Pname As String
    Private RoadHoriz As Boolean
    ''' <summary>
    ''' Options_Load sets each of these load flags, and RoadHoriz, back to False, so a reshown form
    ''' starts with every page marked unloaded.
    ''' </summary>
    Private blLoadWalls As Boolean
    Private blLoadTopo As Boolean
    Private blLoadDesign As Boolean
    Private blLoadEarthworks As Boolean
    Private blLoadGeneral As Boolean
    Private blLoadRoad As Boolean
    Private blLoadPipes As Boolean


    Private Const MinIntervalOffset As Double = 0.2 'm.

    Private Save_Status(6) As Boolean


    Private Out5 As Short
    Private Sdepth As RoadSectLayers.StrippingDepth
    Public PipeType As Short

#End Region

    ''' <summary>
    ''' Only the designer setup runs here, so every page field is still Nothing when construction
    ''' ends.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form dispose itself even if disposing the component container
        ' throws.
        Try
            ' InitializeComponent never assigns components, so this check stays False unless the
            ' field is set elsewhere.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Options))
        Me.TabStrip1 = New AxXtremeSuiteControls.AxTabControl()
        Me.cmd_Cancel = New System.Windows.Forms.Button()
        Me.cmd_ok = New System.Windows.Forms.Button()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.panelCategory = New System.Windows.Forms.Panel()
        Me.cmbPipelinesCategory = New System.Windows.Forms.ComboBox()
        Me.cmbDesignCategory = New System.Windows.Forms.ComboBox()
        Me.cmbTopoCategory = New System.Windows.Forms.ComboBox()
        Me.cmbRoadsCategory = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        CType(Me.TabStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainPanel.SuspendLayout()
        Me.panelCategory.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabStrip1
        '
        Me.TabStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabStrip1.Location = New System.Drawing.Point(0, 0)
        Me.TabStrip1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.OcxState = CType(resources.GetObject("TabStrip1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TabStrip1.Size = New System.Drawing.Size(1050, 592)
        Me.TabStrip1.TabIndex = 39
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmd_Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_Cancel.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmd_Cancel.ForeColor = System.Drawing.Color.White
        Me.cmd_Cancel.Location = New System.Drawing.Point(971, 622)
        Me.cmd_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_Cancel.Size = New System.Drawing.Size(89, 26)
        Me.cmd_Cancel.TabIndex = 42
        Me.cmd_Cancel.Text = "Cancel"
        Me.cmd_Cancel.UseVisualStyleBackColor = False
        '
        'cmd_ok
        '
        Me.cmd_ok.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmd_ok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_ok.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cmd_ok.ForeColor = System.Drawing.Color.White
        Me.cmd_ok.Location = New System.Drawing.Point(861, 622)
        Me.cmd_ok.Margin = New System.Windows.Forms.Padding(4)
        Me.cmd_ok.Name = "cmd_ok"
        Me.cmd_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_ok.Size = New System.Drawing.Size(89, 26)
        Me.cmd_ok.TabIndex = 41
        Me.cmd_ok.Text = "OK"
        Me.cmd_ok.UseVisualStyleBackColor = False
        '
        'mainPanel
        '
        Me.mainPanel.Controls.Add(Me.TabStrip1)
        Me.mainPanel.Controls.Add(Me.panelCategory)
        Me.mainPanel.Location = New System.Drawing.Point(10, 10)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Size = New System.Drawing.Size(1050, 592)
        Me.mainPanel.TabIndex = 43
        '
        'panelCategory
        '
        Me.panelCategory.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.panelCategory.Controls.Add(Me.cmbPipelinesCategory)
        Me.panelCategory.Controls.Add(Me.cmbDesignCategory)
        Me.panelCategory.Controls.Add(Me.cmbTopoCategory)
        Me.panelCategory.Controls.Add(Me.cmbRoadsCategory)
        Me.panelCategory.Controls.Add(Me.Label65)
        Me.panelCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.panelCategory.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.panelCategory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panelCategory.Location = New System.Drawing.Point(8, 45)
        Me.panelCategory.Margin = New System.Windows.Forms.Padding(4)
        Me.panelCategory.Name = "panelCategory"
        Me.panelCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.panelCategory.Size = New System.Drawing.Size(280, 27)
        Me.panelCategory.TabIndex = 40
        Me.panelCategory.Text = "Frame16"
        '
        'cmbPipelinesCategory
        '
        Me.cmbPipelinesCategory.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmbPipelinesCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPipelinesCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPipelinesCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPipelinesCategory.Items.AddRange(New Object() {"Layout", "Crossings", "Sections"})
        Me.cmbPipelinesCategory.Location = New System.Drawing.Point(85, 0)
        Me.cmbPipelinesCategory.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPipelinesCategory.Name = "cmbPipelinesCategory"
        Me.cmbPipelinesCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPipelinesCategory.Size = New System.Drawing.Size(192, 24)
        Me.cmbPipelinesCategory.TabIndex = 55
        Me.cmbPipelinesCategory.Visible = False
        '
        'cmbDesignCategory
        '
        Me.cmbDesignCategory.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmbDesignCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDesignCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDesignCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDesignCategory.Items.AddRange(New Object() {"Contours", "Lines", "Planes ", "Coordinates", "Section"})
        Me.cmbDesignCategory.Location = New System.Drawing.Point(85, 0)
        Me.cmbDesignCategory.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbDesignCategory.Name = "cmbDesignCategory"
        Me.cmbDesignCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDesignCategory.Size = New System.Drawing.Size(192, 24)
        Me.cmbDesignCategory.TabIndex = 54
        Me.cmbDesignCategory.Visible = False
        '
        'cmbTopoCategory
        '
        Me.cmbTopoCategory.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTopoCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbTopoCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTopoCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbTopoCategory.Items.AddRange(New Object() {"Contours", "Lines", "Planes ", "Coordinates"})
        Me.cmbTopoCategory.Location = New System.Drawing.Point(85, 0)
        Me.cmbTopoCategory.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTopoCategory.Name = "cmbTopoCategory"
        Me.cmbTopoCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbTopoCategory.Size = New System.Drawing.Size(192, 24)
        Me.cmbTopoCategory.TabIndex = 53
        '
        'cmbRoadsCategory
        '
        Me.cmbRoadsCategory.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRoadsCategory.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRoadsCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRoadsCategory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRoadsCategory.Items.AddRange(New Object() {"Horizontal Alignment", "Coordinates Computations", "Vertical Alignment", "Cross Sections", "EarthWorks"})
        Me.cmbRoadsCategory.Location = New System.Drawing.Point(85, 0)
        Me.cmbRoadsCategory.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbRoadsCategory.Name = "cmbRoadsCategory"
        Me.cmbRoadsCategory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRoadsCategory.Size = New System.Drawing.Size(192, 24)
        Me.cmbRoadsCategory.TabIndex = 39
        Me.cmbRoadsCategory.Visible = False
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.Label65.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label65.ForeColor = System.Drawing.Color.White
        Me.Label65.Location = New System.Drawing.Point(5, 5)
        Me.Label65.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label65.Size = New System.Drawing.Size(70, 16)
        Me.Label65.TabIndex = 37
        Me.Label65.Text = "Category:"
        '
        'Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1071, 671)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.cmd_ok)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 21)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Options"
        CType(Me.TabStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainPanel.ResumeLayout(False)
        Me.panelCategory.ResumeLayout(False)
        Me.panelCategory.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' An ActiveX tab control whose initial state is loaded from the form resources as OcxState
    ''' rather than set property by property.
    ''' </summary>
    Friend WithEvents TabStrip1 As AxXtremeSuiteControls.AxTabControl
    Public WithEvents cmd_Cancel As System.Windows.Forms.Button
    Public WithEvents cmd_ok As System.Windows.Forms.Button
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Public WithEvents Label65 As System.Windows.Forms.Label
    ''' <summary>
    ''' All four category combos share the same spot in panelCategory. Only the topography combo
    ''' starts visible.
    ''' </summary>
    Public WithEvents cmbRoadsCategory As System.Windows.Forms.ComboBox
    Public WithEvents cmbTopoCategory As System.Windows.Forms.ComboBox
    Public WithEvents cmbDesignCategory As System.Windows.Forms.ComboBox
    Public WithEvents panelCategory As System.Windows.Forms.Panel
    Public WithEvents cmbPipelinesCategory As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Overriding the method, rather than handling the event, lets the call sit after the base
    ''' raise.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            ' The skin is reapplied each time the form becomes visible. The base call runs first,
            ' so Visible handlers have already run.
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form each time it loads: it resets the flags, sets the font and icon, picks the
    ''' tab and sets the tab colours.
    ''' </summary>
    Private Sub Options_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every page starts unloaded on each Load, even when the form instance is shown again.
        blLoadTopo = False
        blLoadDesign = False
        blLoadEarthworks = False
        blLoadGeneral = False
        blLoadRoad = False
        blLoadPipes = False
        RoadHoriz = False
        blLoadWalls = False

        ' A single Try covers every step, so an exception skips all later steps silently: if
        ' reading the parameters throws, no tab is selected and the colours keep their defaults.
        Try
            ' Bold Arial, half a point larger than the form's own font size, is used for the tab
            ' captions only.
            Dim font1 As New Font("Arial", Font.Size + 0.5, FontStyle.Bold, GraphicsUnit.Point, 0, False)
            TabStrip1.Font = font1

            ' TabStrip1 docks to fill mainPanel. Without this call the category bar would be drawn
            ' under it.
            panelCategory.BringToFront()
            ' Any nonzero AppVerEnum gets the second icon.
            If AppVerEnum = 0 Then
                Icon = My.Resources.CC10
            Else
                Icon = My.Resources.zwcadcivil
            End If

            Dim Param As GeneralParameters.Parameters
            GlobalParams.generalParam.readparameters(Param)
            ' Save_Status is declared with upper bound 6, so it holds seven flags. The loop clears
            ' every one.
            For i As Short = 0 To 6
                Save_Status(i) = False
            Next i
            TabStrip1.DrawFocusRect = False

            ' Item 7 stays hidden, so only items 0 to 6 can be reached.
            TabStrip1.Item(7).Visible = False

            ' Keeps the whole menu code, including the two low digits that Tab_Sel drops.
            View_Option_Selectes = Menu_Options_Selected
            ' Int floors the quotient, so the hundreds digit of the menu code picks the tab: 512
            ' gives 5 and selects the road alignment tab. Codes outside 300 to 999 match no case
            ' and leave the tab strip's default selection.
            Tab_Sel = Int(Menu_Options_Selected / 100)


            ' Menu codes 3 to 9 map in order to tab items 0 to 6.
            Select Case Tab_Sel
                Case 3 ''''''''''''''''''''''Topo
                    TabStrip1.Item(0).Selected = True

                Case 4 '''''''''''''''''''''''Design
                    TabStrip1.Item(1).Selected = True

                Case 5 ''''''''''''''''''''''Road Horizontal
                    TabStrip1.Item(2).Selected = True

                Case 6 '''''''''''''''''''''''''''''''''''''Template
                    TabStrip1.Item(3).Selected = True


                Case 7 '''''''''''''''''''''''''''''''''''''Walls
                    TabStrip1.Item(4).Selected = True

                Case 8 '''''''''''''''''''''''''''''''''''''Pipes
                    TabStrip1.Item(5).Selected = True


                ' The General tab is the last reachable item, index 6, just below the hidden item
                ' 7.
                Case 9 '''''''''''''''''''''''''''''''''''''General

                    TabStrip1.Item(6).Selected = True

            End Select
            ' The tab control's color set takes Win32 color integers, not Color values.
            Dim tabColor As Integer = System.Drawing.ColorTranslator.ToWin32(Color.DimGray)
            Dim color1 As Integer = System.Drawing.ColorTranslator.ToWin32(Color.Gray)
            ' Selected tabs are drawn DimGray and tabs under the mouse Gray.
            TabStrip1.PaintManager.ColorSet.ButtonSelected = tabColor
            TabStrip1.PaintManager.ColorSet.ButtonHighlighted = color1


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a regular-style font from the form's family and size on every change and applies it
    ''' to whichever topography frame is shown.
    ''' </summary>
    Private Sub cmbTopoCategory_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTopoCategory.SelectedIndexChanged
        Dim font1 As New Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 1, False)

        Try
            ' Case numbers follow the order of the combo's items: Contours, Lines, Planes,
            ' Coordinates. Reordering the items in the designer means renumbering these cases.
            Select Case cmbTopoCategory.SelectedIndex
                ' Contours. Each case repeats the same three steps: set Parent, set Font, then
                ' hand over the Handle, and that order must be kept.
                Case 0

                    pageOptionsTopo.FrameTopocontours.Parent = Me.TabStrip1
                    pageOptionsTopo.FrameTopocontours.Font = font1
                    ' Handing the frame's window handle to the tab makes the frame the tab's
                    ' content. The frame must be parented to TabStrip1 first. pageOptionsTopo must
                    ' already exist, or the empty Catch swallows the null reference and the tab
                    ' keeps its previous panel.
                    TabStrip1.Item(0).Handle = pageOptionsTopo.FrameTopocontours.Handle

                Case 1
                    pageOptionsTopo.FrameTopoLines.Parent = Me.TabStrip1
                    pageOptionsTopo.FrameTopoLines.Font = font1
                    TabStrip1.Item(0).Handle = pageOptionsTopo.FrameTopoLines.Handle

                Case 2
                    pageOptionsTopo.FrameTopoPlane.Parent = Me.TabStrip1
                    pageOptionsTopo.FrameTopoPlane.Font = font1
                    TabStrip1.Item(0).Handle = pageOptionsTopo.FrameTopoPlane.Handle
                Case 3
                    pageOptionsTopo.FrameTopoCoordinates.Parent = Me.TabStrip1
                    pageOptionsTopo.FrameTopoCoordinates.Font = font1
                    TabStrip1.Item(0).Handle = pageOptionsTopo.FrameTopoCoordinates.Handle

            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles SelectedIndexChanged despite its name, doing for tab item 1 with the design frames
    ''' what the topography handler does for item 0.
    ''' </summary>
    Private Sub cmbDesignCategory_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDesignCategory.SelectedIndexChanged
        Dim font1 As New Font(Font.FontFamily, Font.Size, FontStyle.Regular, GraphicsUnit.Point, 0, False)

        ' As in the topography handler, a Nothing pageOptionsDesign ends up in the empty Catch,
        ' and the design tab keeps whatever frame it showed before.
        Try
            ' Indexes follow the designer item order: Contours, Lines, Planes, Coordinates,
            ' Section.
            Select Case cmbDesignCategory.SelectedIndex
                Case 0
                    pageOptionsDesign.FrameDesignContours.Parent = Me.TabStrip1
                    pageOptionsDesign.FrameDesignContours.Font = font1
                    TabStrip1.Item(1).Handle = pageOptionsDesign.FrameDesignContours.Handle

                Case 1
                    pageOptionsDesign.FrameDesignLines.Parent = Me.TabStrip1
                    pageOptionsDesign.FrameDesignLines.Font = font1
                    TabStrip1.Item(1).Handle = pageOptionsDesign.FrameDesignLines.Handle

                Case 2
                    pageOptionsDesign.FrameDesignPlanes.Parent = Me.TabStrip1
                    pageOptionsDesign.FrameDesignPlanes.Font = font1
                    TabStrip1.Item(1).Handle = pageOptionsDesign.FrameDesignPlanes.Handle
                Case 3
                    pageOptionsDesign.FrameDesignCoordinates.Parent = Me.TabStrip1
                    pageOptionsDesign.FrameDesignCoordinates.Font = font1
                    TabStrip1.Item(1).Handle = pageOptionsDesign.FrameDesignCoordinates.Handle
                ' Section is the fifth item, which exists only in the design list, so this case
                ' has no topography counterpart.
                Case 4
                    pageOptionsDesign.FrameDesignSection.Parent = Me.TabStrip1
                    pageOptionsDesign.FrameDesignSection.Font = font1
                    TabStrip1.Item(1).Handle = pageOptionsDesign.FrameDesignSection.Handle

            End Select

        Catch ex As Exception

        End Try
    End Sub


End Class

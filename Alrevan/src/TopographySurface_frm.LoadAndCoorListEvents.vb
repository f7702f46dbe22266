' Loads and drives the coordinate list of a form that edits either a topography or a design point
' set. InitFormData points the shared currentCoorList and currentPointsList at the ListView and
' points list for the chosen surface, then rewires the list's event handlers, so every later
' handler acts on that surface. The Load handler applies fonts, column widths and the toolbar
' renderer. The list handlers keep a blank entry row at the end, move through rows with Up, Down
' and Enter, send Ctrl shortcuts to row operations, and add each new row to the matching points
' list.
#Region "*~*~*~* Imports *~*~*~*"
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports SDUserControls
Imports Alrevan.MyTopo
Imports Alrevan.ExcelBTN
Imports Alrevan.MyDeclarations
Imports Alrevan.MODULE11
Imports Alrevan.FORM_SDCAD
Imports Alrevan.StatusCoorSys_frm
Imports Alrevan.GlobalParams
Imports Alrevan.GlobalEnums
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
#End Region
Partial Public Class TopographySurface_frm
	Inherits System.Windows.Forms.Form

	Public WithEvents Reorder As System.Windows.Forms.ToolStripButton
	Public WithEvents LoadFrom As System.Windows.Forms.ToolStripButton
	''' <summary>
	''' ListView used in place of CoorListTopo when InitFormData selects the design surface.
	''' </summary>
	Public WithEvents CoorListDesign As System.Windows.Forms.ListView

	''' <summary>
	''' Get row item by index from the current coordinates list. make sure we return string only
	''' </summary>
	''' <param name="index">The index of the item in the coordinate list.</param>
	''' <returns></returns>
	Default Property PointNameByIndex(ByVal index As Integer) As String
		Get
			' Reads the first-column text of the row. An index outside the list throws
			' ArgumentOutOfRangeException from the Items collection.
			Return currentCoorList.Items(index).Text
		End Get
		Set(ByVal value As String)
			' After the ListView text changes, the row is copied into currentPointsList at the
			' same index. The list and the points list stay matched by index.
			currentCoorList.Items(index).Text = value
			'update our points list:
			UpdateRowToTDlist(currentCoorList.Items(index), currentPointsList, index)
		End Set
	End Property
	''' <summary>
	''' Check if given coordinates list items row is selected
	''' </summary>
	''' <param name="index">The index of the item in the coordinate list.</param>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	ReadOnly Property isRowItemSelected(ByVal index As Integer) As Boolean
		Get
			Return currentCoorList.Items(index).Selected
		End Get
	End Property
	ReadOnly Property ReadOnlyMode() As Boolean
		Get
			Return isReadOnlyMode
		End Get
	End Property
	Friend ReadOnly Property CurrentUsedSurface() As GlobalEnums.SurfacesType
		Get
			Return currentSurface
		End Get
	End Property
	ReadOnly Property BlockMode As Short
		Get
			' Returns the CheckState enum as a number: 0 for Unchecked, 1 for Checked, 2 for
			' Indeterminate.
			Return Block_mode.CheckState
		End Get
	End Property
	Private Sub TopographySurface_frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			' One bold font is built from Coordeal's family at the form's size plus fontScaleSize
			' and shared by all edit boxes and both lists. For example, an 8.25pt form font with a
			' scale of 2 gives 10.25pt.
			Dim _currentTopoFont As Font = New Font(Coordeal.Font.FontFamily, Me.Font.Size + fontScaleSize, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte), True)
			' AutoSize is off while the image scaling changes and on again afterwards, so the
			' toolbar sizes itself against the new image size.
			ToolbarTopo.AutoSize = False
			ToolbarTopo.ImageScalingSize = imageScalingSize
			ToolbarTopo.AutoSize = True
			Coordeal.Font = _currentTopoFont
			currentCoorList.Font = _currentTopoFont
			CoordealName.Font = _currentTopoFont
			CoordealX.Font = _currentTopoFont
			CoordealY.Font = _currentTopoFont
			CoordealZ.Font = _currentTopoFont
			CoordealCode.Font = _currentTopoFont
			CoordealAngle.Font = _currentTopoFont
			CoorListTopo.Font = _currentTopoFont
			CoorListDesign.Font = _currentTopoFont
			ModeBox.Font = fontModeBox
			'set topo list columnst
			CoorListTopo.Columns.Item(0).Width = CoordealName.Width
			CoorListTopo.Columns.Item(1).Width = CoordealName.Width
			CoorListTopo.Columns.Item(2).Width = CoordealName.Width
			CoorListTopo.Columns.Item(3).Width = CoordealName.Width
			CoorListTopo.Columns.Item(4).Width = CoordealCode.Width
			CoorListTopo.Columns.Item(5).Width = CoordealCode.Width
			'set Design list columns
			CoorListDesign.Columns.Item(0).Width = CoordealName.Width
			CoorListDesign.Columns.Item(1).Width = CoordealName.Width
			CoorListDesign.Columns.Item(2).Width = CoordealName.Width
			CoorListDesign.Columns.Item(3).Width = CoordealName.Width
			CoorListDesign.Columns.Item(4).Width = CoordealCode.Width
			CoorListDesign.Columns.Item(5).Width = CoordealCode.Width
			ToolbarTopo.Renderer = New ToolStripOverride()
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Must run before the list handlers do anything useful, because it assigns currentCoorList and
	''' currentPointsList. It can be called again to switch surfaces.
	''' </summary>
	Friend Sub InitFormData(ByVal senderSurface As SurfacesType, Optional ByVal firstLoad As Boolean = False)
		Try
			currentSurface = senderSurface
			Dim xpr As GeneralParameters.Parameters
			generalParam.readparameters(xpr)
			ModeBox.SelectedIndex = 0
			Cursor.Current = Cursors.WaitCursor
			Dim filename As String
			If currentSurface = SurfacesType.Topography Then
				filename = project & ".tco"
				ToolbarTopo.Items("NewSystem").Visible = True
				'assign current reference to the topo list.
				currentCoorList = CoorListTopo
				'assign current pointslist
				currentPointsList = Tpontslist
				CoorListDesign.Visible = False
				CoorListTopo.Visible = True
				' Name filtering is enabled only when blocks mode is off for this surface, as read
				' into xpr.
				If xpr.Topo_Blocks_Mode = False Then
					ToolbarTopo.Items("FilterNames").Enabled = True
				Else
					ToolbarTopo.Items("FilterNames").Enabled = False
				End If
				' Topography toolbar icons follow read-only mode. The design branch always enables
				' them.
				ToolBarIconsEnabled(Not isReadOnlyMode)
			ElseIf currentSurface = SurfacesType.Design Then
				filename = project & ".dco"
				ToolbarTopo.Items("NewSystem").Visible = False
				'assign current reference to the design list.
				currentCoorList = CoorListDesign
				' The design points list is created on demand, so currentPointsList is never
				' Nothing for the design surface.
				If IsNothing(Dpontslist) Then Dpontslist = New List(Of TDpoints)
				currentPointsList = Dpontslist
				CoorListTopo.Visible = False
				CoorListDesign.Visible = True
				If xpr.Design_Blocks_Mode = False Then
					ToolbarTopo.Items("FilterNames").Enabled = True
				Else
					ToolbarTopo.Items("FilterNames").Enabled = False
				End If
				ToolBarIconsEnabled(True)
			End If
			'activate all events based on the new list.
			RemoveHandler currentCoorList.MouseClick, AddressOf currentCoorList_MouseClick
			RemoveHandler currentCoorList.Click, AddressOf currentCoorList_Click
			RemoveHandler currentCoorList.Enter, AddressOf currentCoorList_Enter
			RemoveHandler currentCoorList.KeyDown, AddressOf currentCoorList_KeyDown
			RemoveHandler currentCoorList.MouseEnter, AddressOf currentCoorList_MouseEnter
			RemoveHandler currentCoorList.RetrieveVirtualItem, AddressOf currentCoorList_RetrieveVirtualItem
			RemoveHandler currentCoorList.DrawSubItem, AddressOf currentCoorList_DrawSubItem
			AddHandler currentCoorList.MouseClick, AddressOf currentCoorList_MouseClick
			AddHandler currentCoorList.Click, AddressOf currentCoorList_Click
			AddHandler currentCoorList.Enter, AddressOf currentCoorList_Enter
			AddHandler currentCoorList.KeyDown, AddressOf currentCoorList_KeyDown
			AddHandler currentCoorList.MouseEnter, AddressOf currentCoorList_MouseEnter
			AddHandler currentCoorList.RetrieveVirtualItem, AddressOf currentCoorList_RetrieveVirtualItem
			AddHandler currentCoorList.DrawSubItem, AddressOf currentCoorList_DrawSubItem
			' On the first load for a surface the rows are filled by AddCoorLinesToListView. On
			' later loads the rows are kept, and an empty list gets one blank row with a matching
			' points entry.
			If (currentSurface = SurfacesType.Topography And isTopoFirstLoad) Or (currentSurface = SurfacesType.Design And isDesignFirstLoad) Then
				AddCoorLinesToListView("")
			Else
				If currentCoorList.Items.Count = 0 Then
					currentCoorList.Items.Add("")
					MyTopo.AddRowToTDlist(currentCoorList.Items(0), currentPointsList)
				End If
			End If
			If currentSurface = SurfacesType.Topography Then
				' Clearing the first-load flag keeps edited rows when the surface is selected
				' again. The cil entry for the points-names layer is set only when layer names
				' exist.
				isTopoFirstLoad = False
				If (LayersName.Count > 0) Then cil(LayersName.Item("Topopointsnames")) = False
			ElseIf currentSurface = SurfacesType.Design Then
				isDesignFirstLoad = False
				If (LayersName.Count > 0) Then cil(LayersName.Item("Designpointsnames")) = False
			End If
			' Selects the last row. The label shows "1:" and the row count, for example "1:12" for
			' 12 rows.
			If currentCoorList.Items.Count > 0 Then currentCoorList.Items(currentCoorList.Items.Count - 1).Selected = True
			lblLinesItems.Text = "1:" & Trim(currentCoorList.Items.Count)
			Cursor.Current = Cursors.Default
		Catch ex As Exception
		End Try
	End Sub
	Private Sub currentCoorList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Shows the 1-based focused position. Str adds a leading space to positive numbers, so
		' focused index 4 of 10 rows gives " 5:10".
		lblLinesItems.Text = Str(currentCoorList.FocusedItem.Index + 1) & ":" & Trim(currentCoorList.Items.Count)
	End Sub
	Private Sub currentCoorList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			' Items.Add is not allowed on a ListView in virtual mode, so the blank row is added
			' only in normal mode.
			If Not currentCoorList.VirtualMode Then
				If currentCoorList.Items.Count > 0 Then
					' When the last row has text, a blank row is appended and added to the
					' surface's points list, so there is always an empty row for input.
					If Trim(currentCoorList.Items.Item(currentCoorList.Items.Count - 1).Text) <> "" Then
						currentCoorList.Items.Add("")
						If currentSurface = SurfacesType.Topography Then
							MyTopo.AddRowToTDlist(currentCoorList.Items(currentCoorList.Items.Count - 1), Tpontslist)
						ElseIf currentSurface = SurfacesType.Design Then
							MyTopo.AddRowToTDlist(currentCoorList.Items(currentCoorList.Items.Count - 1), Dpontslist)
						End If
					End If
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub currentCoorList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
		' Any error jumps to L0 and drops the rest of the key handling without a message.
		On Error GoTo L0
		Select Case eventArgs.KeyCode
			Case System.Windows.Forms.Keys.Down
				Dim item1 As Integer
				' The handler does not mark the key handled, so the ListView still moves focus
				' itself. The label is worked out from the index before that move: focused index 3
				' loads row 4 and shows " 5".
				If currentCoorList.FocusedItem.Index < currentCoorList.Items.Count - 1 Then
					item1 = currentCoorList.FocusedItem.Index
					MakeCoorDealFromListItem(currentCoorList.Items(currentCoorList.FocusedItem.Index + 1))
					lblLinesItems.Text = Str(item1 + 2) & ":" & Trim(currentCoorList.Items.Count)
				End If
			Case System.Windows.Forms.Keys.Up
				' The old focused index is already the 1-based number of the row above: index 3
				' loads row 2 and shows " 3".
				If currentCoorList.FocusedItem.Index > 0 Then
					MakeCoorDealFromListItem(currentCoorList.Items(currentCoorList.FocusedItem.Index - 1))
					lblLinesItems.Text = Str(currentCoorList.FocusedItem.Index) & ":" & Trim(currentCoorList.Items.Count)
				End If
			' Each shortcut takes effect only with Ctrl held and has a second key mapped to it.
			Case System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys.F10
				If eventArgs.Control Then EraseCurrentRow()
			Case System.Windows.Forms.Keys.F, System.Windows.Forms.Keys.NumPad6
				If eventArgs.Control Then FreezeRow()
			Case System.Windows.Forms.Keys.A, System.Windows.Forms.Keys.NumPad1
				If eventArgs.Control Then MarkaAllLines()
			Case System.Windows.Forms.Keys.N, System.Windows.Forms.Keys.Decimal
				If eventArgs.Control Then
				End If
			Case System.Windows.Forms.Keys.L, System.Windows.Forms.Keys.Separator
				If eventArgs.Control Then LocatePointOnDrawing()
			Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.NumPad3
				If eventArgs.Control Then CopyCoorLine()
			Case System.Windows.Forms.Keys.V, System.Windows.Forms.Keys.F7
				If eventArgs.Control Then
				End If
			Case System.Windows.Forms.Keys.K, System.Windows.Forms.Keys.Add
				' Toggles blocks mode. An Indeterminate state also becomes Checked.
				If eventArgs.Control Then
					If Block_mode.CheckState = CheckState.Checked Then
						Block_mode.CheckState = CheckState.Unchecked
					Else
						Block_mode.CheckState = CheckState.Checked
					End If
				End If
			Case System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.F11
				If eventArgs.Control Then UndoAction()
			Case System.Windows.Forms.Keys.T, System.Windows.Forms.Keys.F5
				' Clears through delete_all, shows the Config form owned by this form, and selects
				' up to 50 characters of its "fromc" control through late binding.
				If eventArgs.Control Then
					delete_all()
					VB6.Support.ShowForm(Config, 0, Me)
					CObj(Config.Controls.Item("fromc")).SelectionStart = 0
					CObj(Config.Controls.Item("fromc")).SelectionLength = 50
				End If
			Case System.Windows.Forms.Keys.Enter
				Dim Itm As Short
				' Takes the first selected row. With no selection, Item(0) throws and On Error
				' ends the handler.
				Itm = currentCoorList.SelectedIndices.Item(0)
				' Enter on the last row appends a blank row and a blank points entry and flags the
				' cil layer entry. It moves selection and focus to the new row, then loads the row
				' just left into the edit boxes.
				If Itm = currentCoorList.Items.Count - 1 Then
					currentCoorList.Items.Add("")
					If currentSurface = SurfacesType.Topography Then
						AddItemtoTDlist("", "", "", "", "", Tpontslist)
						cil(LayersName.Item("Topopointsnames")) = True
					ElseIf currentSurface = SurfacesType.Design Then
						AddItemtoTDlist("", "", "", "", "", Dpontslist)
						cil(LayersName.Item("Designpointsnames")) = True
					End If
					currentCoorList.Items(Itm).Selected = False
					currentCoorList.Items(currentCoorList.Items.Count - 1).Selected = True
					currentCoorList.FocusedItem = currentCoorList.Items(currentCoorList.Items.Count - 1)
					currentCoorList.EnsureVisible(currentCoorList.Items.Count - 1)
					MakeCoorDealFromListItem(currentCoorList.Items(Itm))
				Else
					' Enter on an earlier row moves selection and focus one row down, loads that
					' row, and scrolls it into view. Index 5 shows " 7:" and the count.
					If Itm < currentCoorList.Items.Count - 1 Then
						currentCoorList.Items(Itm).Selected = False
						currentCoorList.Items(Itm + 1).Selected = True
						currentCoorList.FocusedItem = currentCoorList.Items(Itm + 1)
						MakeCoorDealFromListItem(currentCoorList.Items(Itm + 1))
						lblLinesItems.Text = Str(Itm + 2) & ":" & Trim(currentCoorList.Items.Count)
						currentCoorList.EnsureVisible(Itm + 1)
					End If
				End If
		End Select
L0:
	End Sub
	Private Sub currentCoorList_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
		Try
			' A click with no focused item throws on FocusedItem, and the exception is swallowed.
			If currentCoorList.FocusedItem.Index <> -1 Then MakeCoorDealFromListItem(currentCoorList.FocusedItem)
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Make the current row marked for all columns
	''' </summary>
	Private Sub currentCoorList_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs)
		Try
			' A selected row gets a gray background with black text on every column, offset by
			' fontShiftFactor across and 2 pixels down. Other rows use default drawing.
			If e.Item.Selected Then
				e.Graphics.FillRectangle(Brushes.Gray, e.Bounds)
				Dim tex As Short
				Dim subItemFont As Font = e.SubItem.Font
				tex = 2
				TextRenderer.DrawText(e.Graphics, e.SubItem.Text, subItemFont, New System.Drawing.Point(e.Bounds.Left + fontShiftFactor, e.Bounds.Top + tex), Color.Black)
			Else
				e.DrawDefault = True
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub currentCoorList_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
		' DrawSubItem fires only while OwnerDraw is True. The full-row highlight starts after the
		' mouse first enters the list.
		currentCoorList.OwnerDraw = True
	End Sub
End Class

Imports System.ComponentModel
Imports MSFlexGridLib

''' <summary>
''' The MSFlexGrid-style grid that the panels are built on. It holds a matrix of text cells, with
''' fixed header rows and columns, a current cell (Row, Col) and a selection (RowSel, ColSel).
''' Keys reach the panel as KeyDownEvent and KeyPressEvent before typing edits the current cell.
''' Moving the current cell, by the user or by code, raises LeaveCell, EnterCell and RowColChange.
''' SelChange is raised only when the user changes the selection. Leaving the grid raises Validating.
''' The context menu raises mnuInsertRowEvent, mnuDeleteRowEvent and mnuSendto, and the panel does
''' the work. A cell given a list by SetComboList opens it on a click, and a pick raises ListComboClick.
''' </summary>
Public Class SDFlexGrid
    Inherits SDFlexGridBase

    Public Class KeyPressEventArgs
        Inherits EventArgs
        Public KeyAscii As Short
        Public Sub New(keyAscii As Short)
            Me.KeyAscii = keyAscii
        End Sub
    End Class

    Public Class KeyDownEventArgs
        Inherits EventArgs
        Public KeyCode As Short
        Public Sub New(keyCode As Short)
            Me.KeyCode = keyCode
        End Sub
    End Class

    Public Class ValidateEventArgs
        Inherits EventArgs
        Public Cancel As Boolean
    End Class

    ''' <summary>X and Y in twips; Button 1 left, 2 right, 4 middle, as in VB6.</summary>
    Public Class MouseDownEventArgs
        Inherits EventArgs
        Public Button As Short, X As Single, Y As Single
    End Class

    Public Class MouseMoveEventArgs
        Inherits MouseDownEventArgs
    End Class

    Public Enum LangFormat
        [Default]
        English
        Eng
        Hebrew
        Latin
        Etina
        Normal
        FMT_English
        LANG_BEGINCAP
        VISUAL_BASIC
    End Enum

    ' Column numbers of the pipe section grids (listtopo, listdesign, listcables).
    Public Enum TopoCols
        Id = 0
        Value = 1
        Elev = 2
    End Enum

    Public Enum DesignCols
        Material = 7
        Device = 9
    End Enum

    Public Enum CableCols
        CablePositiveSequenceImpedance = 9
        CableZeroSequenceImpedance = 10
        TWRMatrix = 11
        ShuntMatrix = 12
    End Enum

    Public Event KeyPressEvent(Sender As Object, e As KeyPressEventArgs)
    Public Event KeyDownEvent(Sender As Object, e As KeyDownEventArgs)
    Public Shadows Event Validating(Sender As Object, e As ValidateEventArgs)
    Public Event ListComboClick(Sender As Object, e As ValidateEventArgs)
    Public Event MouseDownEvent(Sender As Object, e As MouseDownEventArgs)
    Public Event MouseMoveEvent(Sender As Object, e As MouseMoveEventArgs)
    Public Event LeaveCell As EventHandler
    Public Event EnterCell As EventHandler
    Public Event RowColChange As EventHandler
    Public Event SelChange As EventHandler
    Public Event ClickEvent As EventHandler
    Public Event DblClick As EventHandler
    Public Event mnuInsertRowEvent As EventHandler
    Public Event mnuDeleteRowEvent As EventHandler
    Public Event mnuSendto As EventHandler

    ''' <summary>Typing into the blank last row appends a new blank row below it.</summary>
    Public Property AddRow As Boolean
    ' Kept for the designers; the grid itself does not read these.
    Public Property isDelete As Boolean
    Public Property DeleteFormat As String = ""
    Public Property PopupMenuNew As Boolean
    Public Property Language As LangFormat
    Public Property FontWidth As Single
    Public Property AllowUserResizing As AllowUserResizeSettings
    Public Property Appearance As AppearanceSettings
    Public Property FillStyle As FillStyleSettings
    Public Property FocusRect As FocusRectSettings = FocusRectSettings.flexFocusLight
    Public Property GridLinesFixed As GridLineSettings = GridLineSettings.flexGridInset
    Public Property GridLineWidth As Short = 1
    Public Property MergeCells As MergeCellsSettings
    Public Property MousePointer As MousePointerSettings
    Public Property OLEDropMode As OLEDropConstants
    Public Property PictureType As PictureTypeSettings
    Public Property ScrollTrack As Boolean
    Public Property SelectionMode As SelectionModeSettings
    Public Property TextStyle As TextStyleSettings
    Public Property TextStyleFixed As TextStyleSettings

    ' Which context menu items show; each raises its event.
    Public Property isInsertRowRaiseEvent As Boolean = True
    Public Property isDeleteRowRaiseEvent As Boolean = True
    Public Property SendTo As Boolean
    ''' <summary>Set when the user edits a cell; the panels clear it after saving.</summary>
    Public Property Change As Boolean
    ''' <summary>With UserCellFormat, a number typed in one of the columns listed in CellFormatCols
    ''' ("2|3|") is written back through CellFormatMask ("0.00") when the cell is left.</summary>
    Public Property UserCellFormat As Boolean
    Public Property CellFormatCols As String = ""
    Public Property CellFormatMask As String = ""
    Public Property GridLines As GridLineSettings = GridLineSettings.flexGridFlat
    Public Property HighLight As HighLightSettings = HighLightSettings.flexHighlightAlways

    Private mRow, mCol, mRowSel, mColSel, mTopRow, mLeftCol As Integer
    Private mFixedRows, mFixedCols As Integer
    Private mFormat As String = "", mTip As String = ""
    Private mScrollBars As ScrollBarsSettings = ScrollBarsSettings.flexScrollBarBoth
    Private edited, dragging As Boolean
    Private lists As New Dictionary(Of Integer, List(Of String))
    Private WithEvents vBar As New VerticalBar, hBar As New HorizontalBar, combo As New CellList, menu As New ContextMenuStrip
    Private mnuInsert, mnuDelete, mnuSend As ToolStripItem
    Private tip As New ToolTip

    ' Scroll bars and cell list that leave the focus with the grid.
    Private Class CellList
        Inherits ComboBox
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    Private Class VerticalBar
        Inherits VScrollBar
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    Private Class HorizontalBar
        Inherits HScrollBar
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or
                 ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        BackColor = SystemColors.Window
        vBar.Dock = DockStyle.Right : hBar.Dock = DockStyle.Bottom
        vBar.Visible = False : hBar.Visible = False
        combo.Visible = False : combo.DropDownStyle = ComboBoxStyle.DropDownList
        Controls.AddRange(New Control() {vBar, hBar, combo})
        mnuInsert = menu.Items.Add("Insert row", Nothing, Sub() RaiseEvent mnuInsertRowEvent(Me, EventArgs.Empty))
        mnuDelete = menu.Items.Add("Delete row", Nothing, Sub() RaiseEvent mnuDeleteRowEvent(Me, EventArgs.Empty))
        mnuSend = menu.Items.Add("Send to", Nothing, Sub() RaiseEvent mnuSendto(Me, EventArgs.Empty))
        ContextMenuStrip = menu
        Cols = 2 : Rows = 2 : FixedRows = 1 : FixedCols = 1
        mRow = 1 : mCol = 1 : mRowSel = 1 : mColSel = 1
    End Sub

    Public Property Rows As Integer
        Get
            Return cells.Count
        End Get
        Set(value As Integer)
            Do While cells.Count < value : cells.Add(New GridRow(Cols)) : Loop
            If cells.Count > value Then cells.RemoveRange(value, cells.Count - value)
            Clamp()
        End Set
    End Property

    Public Property Cols As Integer
        Get
            Return widths.Count
        End Get
        Set(value As Integer)
            For Each r In cells : r.Resize(value) : Next
            Do While widths.Count < value : widths.Add(-1) : aligns.Add("<"c) : Loop
            If widths.Count > value Then widths.RemoveRange(value, widths.Count - value) : aligns.RemoveRange(value, aligns.Count - value)
            Clamp()
        End Set
    End Property

    Public Property FixedRows As Integer
        Get
            Return mFixedRows
        End Get
        Set(value As Integer)
            mFixedRows = value : mTopRow = value : Clamp()
        End Set
    End Property

    Public Property FixedCols As Integer
        Get
            Return mFixedCols
        End Get
        Set(value As Integer)
            mFixedCols = value : mLeftCol = value : Clamp()
        End Set
    End Property

    Public Property Row As Short
        Get
            Return CShort(mRow)
        End Get
        Set(value As Short)
            SetCurrent(value, mCol, False)
        End Set
    End Property

    Public Property Col As Short
        Get
            Return CShort(mCol)
        End Get
        Set(value As Short)
            SetCurrent(mRow, value, False)
        End Set
    End Property

    Public Property RowSel As Short
        Get
            Return CShort(mRowSel)
        End Get
        Set(value As Short)
            mRowSel = Math.Max(0, Math.Min(value, Rows - 1)) : Repaint()
        End Set
    End Property

    Public Property ColSel As Short
        Get
            Return CShort(mColSel)
        End Get
        Set(value As Short)
            mColSel = Math.Max(0, Math.Min(value, Cols - 1)) : Repaint()
        End Set
    End Property

    ''' <summary>The first scrollable row shown under the fixed rows.</summary>
    Public Property TopRow As Short
        Get
            Return CShort(mTopRow)
        End Get
        Set(value As Short)
            mTopRow = Math.Max(mFixedRows, Math.Min(value, Rows - 1)) : Repaint()
        End Set
    End Property

    ''' <summary>The text of the current cell.</summary>
    Public Overrides Property Text As String
        Get
            If cells Is Nothing OrElse mRow >= Rows OrElse mCol >= Cols Then Return ""
            Return TextMatrix(mRow, mCol)
        End Get
        Set(value As String)
            If cells IsNot Nothing AndAlso mRow < Rows AndAlso mCol < Cols Then TextMatrix(mRow, mCol) = value
        End Set
    End Property

    Public Shadows Function get_TextMatrix(row As Integer, col As Integer) As String
        Return TextMatrix(row, col)
    End Function

    Public Shadows Sub set_TextMatrix(row As Integer, col As Integer, value As String)
        TextMatrix(row, col) = value
    End Sub

    Public Shadows Function get_ColWidth(col As Integer) As Integer
        Return ColWidth(col)
    End Function

    Public Shadows Sub set_ColWidth(col As Integer, value As Integer)
        ColWidth(col) = value
    End Sub

    Public Shadows Sub set_RowHeight(row As Integer, value As Integer)
        RowHeight(row) = value
    End Sub

    Public Property RowHeightMin As Integer
        Get
            Return mRowHeightMin
        End Get
        Set(value As Integer)
            mRowHeightMin = value : Repaint()
        End Set
    End Property

    ''' <summary>Black, the OLE colour 0, means the default colour, as in MSFlexGrid.</summary>
    Public Property CellBackColor As Color
        Get
            Dim c = cells(mRow).Back(mCol)
            Return If(c.IsEmpty, BackColor, c)
        End Get
        Set(value As Color)
            cells(mRow).Back(mCol) = If(value.ToArgb() = Color.Black.ToArgb(), Color.Empty, value) : Repaint()
        End Set
    End Property

    Public Property CellForeColor As Color
        Get
            Dim c = cells(mRow).Fore(mCol)
            Return If(c.IsEmpty, ForeColor, c)
        End Get
        Set(value As Color)
            cells(mRow).Fore(mCol) = If(value.ToArgb() = Color.Black.ToArgb(), Color.Empty, value) : Repaint()
        End Set
    End Property

    ' Position and size of the current cell in twips, relative to the grid.
    Public ReadOnly Property CellLeft As Integer
        Get
            Return ColX(mCol) * Twips
        End Get
    End Property

    Public ReadOnly Property CellTop As Integer
        Get
            Return RowY(mRow) * Twips
        End Get
    End Property

    Public ReadOnly Property CellWidth As Integer
        Get
            Return ColWidth(mCol)
        End Get
    End Property

    Public ReadOnly Property CellHeight As Integer
        Get
            Return RowHeight(mRow)
        End Get
    End Property

    ''' <summary>The dpi the twips sizes are reckoned at (Control.DeviceDpi is missing on Mono).</summary>
    Public Shadows ReadOnly Property DeviceDpi As Integer
        Get
            Return 1440 \ Twips
        End Get
    End Property

    Public Shadows Property BorderStyle As BorderStyleSettings
        Get
            Return If(MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None, BorderStyleSettings.flexBorderNone, BorderStyleSettings.flexBorderSingle)
        End Get
        Set(value As BorderStyleSettings)
            MyBase.BorderStyle = If(value = BorderStyleSettings.flexBorderNone, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
        End Set
    End Property

    Public Property ScrollBars As ScrollBarsSettings
        Get
            Return mScrollBars
        End Get
        Set(value As ScrollBarsSettings)
            mScrollBars = value : Repaint()
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return mTip
        End Get
        Set(value As String)
            mTip = value : tip.SetToolTip(Me, value)
        End Set
    End Property

    ''' <summary>False stops painting while the code fills the grid; True repaints it.</summary>
    Public Property Redraw As Boolean
        Get
            Return mRedraw
        End Get
        Set(value As Boolean)
            mRedraw = value : Repaint()
        End Set
    End Property

    ''' <summary>
    ''' Fields split by "|" give the column headers of row 0, each led by an alignment character
    ''' (&lt; left, ^ centre, &gt; right), and size their columns to the header text; after ";" the
    ''' fields are the texts of column 0, row by row. Rows and columns are added to hold them.
    ''' </summary>
    Public Property FormatString As String
        Get
            Return mFormat
        End Get
        Set(value As String)
            mFormat = If(value, "")
            If mFormat = "" Then Return
            Dim semi = mFormat.IndexOf(";"c)
            Dim heads = If(semi < 0, mFormat, mFormat.Substring(0, semi)).Split("|"c)
            If heads.Length > Cols Then Cols = heads.Length
            If Rows = 0 Then Rows = 1
            For c = 0 To heads.Length - 1
                Dim h = heads(c)
                If h <> "" AndAlso "<^>".Contains(h(0)) Then aligns(c) = h(0) : h = h.Substring(1)
                cells(0).Text(c) = h : widths(c) = TextTwips(h)
            Next
            If semi >= 0 Then
                Dim sides = mFormat.Substring(semi + 1).Split("|"c)
                If sides.Length > Rows Then Rows = sides.Length
                For r = 0 To sides.Length - 1
                    cells(r).Text(0) = sides(r).TrimStart("<"c, "^"c, ">"c)
                    widths(0) = Math.Max(widths(0), TextTwips(cells(r).Text(0)))
                Next
            End If
            Repaint()
        End Set
    End Property

    ''' <summary>Adds a row whose cells take the tab-separated fields of item. It goes before row
    ''' index; an index of 0 (or none, or Rows) appends it.</summary>
    Public Sub AddItem(item As String, Optional index As Integer = 0)
        Dim r As New GridRow(Cols), parts = If(item, "").Split(ControlChars.Tab)
        For i = 0 To Math.Min(parts.Length, Cols) - 1 : r.Text(i) = parts(i) : Next
        If index <= 0 OrElse index >= Rows Then cells.Add(r) Else cells.Insert(index, r)
        Repaint()
    End Sub

    ''' <summary>Removes a row. Fixed rows and the last non-fixed row cannot be removed.</summary>
    Public Sub RemoveItem(index As Integer)
        If index < mFixedRows OrElse Rows <= mFixedRows + 1 Then Throw New InvalidOperationException("Cannot remove a fixed row or the last non-fixed row")
        cells.RemoveAt(index)
        Clamp()
    End Sub

    ''' <summary>Empties every cell, fixed ones included, and drops their colours and list marks.</summary>
    Public Sub Clear()
        For Each r In cells : r.Resize(0) : r.Resize(Cols) : Next
        Repaint()
    End Sub

    ''' <summary>1 sorts rows Row to RowSel ascending on columns Col to ColSel, numbers as numbers.</summary>
    Public WriteOnly Property Sort As Integer
        Set(value As Integer)
            If value <> 1 Then Return
            Dim r1 = Math.Min(mRow, mRowSel), n = Math.Abs(mRowSel - mRow) + 1
            Dim c1 = Math.Min(mCol, mColSel), c2 = Math.Max(mCol, mColSel)
            Dim sorted = cells.GetRange(r1, n).OrderBy(Function(x) x, Comparer(Of GridRow).Create(Function(a, b) CompareRows(a, b, c1, c2))).ToList()
            cells.RemoveRange(r1, n) : cells.InsertRange(r1, sorted)
            Repaint()
        End Set
    End Property

    Private Shared Function CompareRows(a As GridRow, b As GridRow, c1 As Integer, c2 As Integer) As Integer
        For c = c1 To c2
            Dim x = If(a.Text(c), ""), y = If(b.Text(c), ""), d As Integer
            If IsNumeric(x) AndAlso IsNumeric(y) Then d = CDbl(x).CompareTo(CDbl(y)) Else d = String.Compare(x, y, StringComparison.CurrentCultureIgnoreCase)
            If d <> 0 Then Return d
        Next
        Return 0
    End Function

    Public Sub SetFocus()
        Focus()
    End Sub

    ' Cell lists: ComboAddItem gives a column its items, SetComboList turns the list on for a cell.
    Public Sub InitComboList(cols As Integer, rows As Integer)
        For Each r In cells : Array.Clear(r.Combo, 0, r.Combo.Length) : Next
    End Sub

    Public Sub ComboAddItem(col As Integer, items As List(Of String))
        lists(col) = New List(Of String)(items)
    End Sub

    Public Sub SetComboList(col As Integer, row As Integer, enabled As Boolean)
        cells(row).Combo(col) = enabled
    End Sub

    Private Sub ShowCombo()
        If mRow >= Rows OrElse mCol >= Cols OrElse Not cells(mRow).Combo(mCol) OrElse Not lists.ContainsKey(mCol) Then Return
        combo.Items.Clear() : combo.Items.AddRange(lists(mCol).ToArray())
        combo.SelectedItem = Text
        combo.SetBounds(ColX(mCol), RowY(mRow), ColPx(mCol), RowPx(mRow))
        combo.Visible = True : combo.DroppedDown = True
    End Sub

    Private Sub combo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles combo.SelectionChangeCommitted
        Text = CStr(combo.SelectedItem) : Change = True
        combo.Visible = False
        RaiseEvent ListComboClick(Me, New ValidateEventArgs)
    End Sub

    Private Sub combo_DropDownClosed(sender As Object, e As EventArgs) Handles combo.DropDownClosed
        combo.Visible = False
    End Sub

    Private Sub menu_Opening(sender As Object, e As CancelEventArgs) Handles menu.Opening
        mnuInsert.Visible = isInsertRowRaiseEvent : mnuDelete.Visible = isDeleteRowRaiseEvent : mnuSend.Visible = SendTo
        e.Cancel = Not (isInsertRowRaiseEvent OrElse isDeleteRowRaiseEvent OrElse SendTo)
    End Sub

    ''' <summary>Makes (r, c) the current cell and the selection. A move raises LeaveCell (after the
    ''' cell's edit is formatted), then EnterCell and RowColChange; a user's move also SelChange.
    ''' A grid without its window yet (as while the designer sets it up) raises none.</summary>
    Private Sub SetCurrent(r As Integer, c As Integer, user As Boolean)
        If r < 0 OrElse r >= Rows Then Throw New ArgumentOutOfRangeException("Row", "Invalid Row value")
        If c < 0 OrElse c >= Cols Then Throw New ArgumentOutOfRangeException("Col", "Invalid Col value")
        Dim moved = (r <> mRow OrElse c <> mCol) AndAlso IsHandleCreated
        If moved Then
            CommitEdit() : combo.Visible = False
            RaiseEvent LeaveCell(Me, EventArgs.Empty)
        End If
        mRow = r : mCol = c : mRowSel = r : mColSel = c
        If moved Then
            RaiseEvent EnterCell(Me, EventArgs.Empty)
            RaiseEvent RowColChange(Me, EventArgs.Empty)
        End If
        If user Then
            ScrollTo(mRow, mCol)
            RaiseEvent SelChange(Me, EventArgs.Empty)
        End If
        Repaint()
    End Sub

    Private Sub CommitEdit()
        If Not edited Then Return
        edited = False
        If UserCellFormat AndAlso IsNumeric(Text) AndAlso CellFormatCols.Split("|"c).Contains(CStr(mCol)) Then Text = CDbl(Text).ToString(CellFormatMask)
    End Sub

    Private Sub Clamp()
        Dim r = Math.Max(0, Rows - 1), c = Math.Max(0, Cols - 1)
        mRow = Math.Min(mRow, r) : mRowSel = Math.Min(mRowSel, r) : mCol = Math.Min(mCol, c) : mColSel = Math.Min(mColSel, c)
        mTopRow = Math.Max(mFixedRows, Math.Min(mTopRow, r)) : mLeftCol = Math.Max(mFixedCols, Math.Min(mLeftCol, c))
        Repaint()
    End Sub

    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter, Keys.Escape : Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        RaiseEvent KeyDownEvent(Me, New KeyDownEventArgs(CShort(e.KeyCode)))
        Dim r = mRow, c = mCol
        Select Case e.KeyCode
            Case Keys.Up : r -= 1
            Case Keys.Down : r += 1
            Case Keys.Left : c -= 1
            Case Keys.Right : c += 1
            Case Else : Return
        End Select
        If r >= mFixedRows AndAlso r < Rows AndAlso c >= mFixedCols AndAlso c < Cols Then SetCurrent(r, c, True)
        e.Handled = True
    End Sub

    ''' <summary>After the panel's KeyPressEvent, a printable character is added to the current
    ''' cell and Backspace takes its last one off; the panel may change KeyAscii, 0 drops the key.</summary>
    Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        Dim a As New KeyPressEventArgs(CShort(AscW(e.KeyChar)))
        RaiseEvent KeyPressEvent(Me, a)
        If mRow < mFixedRows OrElse mCol < mFixedCols OrElse mRow >= Rows OrElse mCol >= Cols Then Return
        Dim t = Text
        If a.KeyAscii = 8 AndAlso t <> "" Then
            Text = t.Substring(0, t.Length - 1)
        ElseIf a.KeyAscii >= 32 Then
            Text = t & ChrW(a.KeyAscii)
            If AddRow AndAlso t = "" AndAlso mRow = Rows - 1 Then AddItem("")
        Else
            Return
        End If
        Change = True : edited = True
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        CommitEdit()
        Dim a As New ValidateEventArgs With {.Cancel = e.Cancel}
        RaiseEvent Validating(Me, a)
        e.Cancel = a.Cancel
        MyBase.OnValidating(e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        Dim r = Hit(e.Y, Rows, mFixedRows, mTopRow, AddressOf RowPx), c = Hit(e.X, Cols, mFixedCols, mLeftCol, AddressOf ColPx)
        If r >= mFixedRows AndAlso c >= mFixedCols Then
            SetCurrent(r, c, True)
        End If
        dragging = e.Button = MouseButtons.Left
        RaiseEvent MouseDownEvent(Me, MouseArgs(Of MouseDownEventArgs)(e))
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If dragging Then
            Dim r = Hit(e.Y, Rows, mFixedRows, mTopRow, AddressOf RowPx), c = Hit(e.X, Cols, mFixedCols, mLeftCol, AddressOf ColPx)
            If r >= mFixedRows AndAlso c >= mFixedCols AndAlso (r <> mRowSel OrElse c <> mColSel) Then
                mRowSel = r : mColSel = c : Repaint()
                RaiseEvent SelChange(Me, EventArgs.Empty)
            End If
        End If
        RaiseEvent MouseMoveEvent(Me, MouseArgs(Of MouseMoveEventArgs)(e))
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Not dragging Then Return
        dragging = False
        RaiseEvent ClickEvent(Me, EventArgs.Empty)
        ShowCombo()
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        RaiseEvent DblClick(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        TopRow = CShort(Math.Max(0, mTopRow - Math.Sign(e.Delta) * 3))
    End Sub

    Private Shared Function MouseArgs(Of T As {MouseDownEventArgs, New})(e As MouseEventArgs) As T
        Return New T With {.Button = CShort((CInt(e.Button) >> 20) And 7), .X = e.X * Twips, .Y = e.Y * Twips}
    End Function

    Private Function ColPx(c As Integer) As Integer
        Return ColWidth(c) \ Twips
    End Function

    Private Function RowPx(r As Integer) As Integer
        Return RowHeight(r) \ Twips
    End Function

    ' The fixed rows (columns), then the scrollable ones from the first shown.
    Private Shared Iterator Function Shown(count As Integer, fixedCount As Integer, first As Integer) As IEnumerable(Of Integer)
        For i = 0 To count - 1
            If i < fixedCount OrElse i >= first Then Yield i
        Next
    End Function

    Private Function Hit(pos As Integer, count As Integer, fixedCount As Integer, first As Integer, size As Func(Of Integer, Integer)) As Integer
        Dim edge = 0
        For Each i In Shown(count, fixedCount, first)
            edge += size(i)
            If pos < edge Then Return i
        Next
        Return -1
    End Function

    Private Function Offset(index As Integer, fixedCount As Integer, first As Integer, size As Func(Of Integer, Integer)) As Integer
        Dim p = 0
        For i = 0 To Math.Min(index, fixedCount) - 1 : p += size(i) : Next
        If index < fixedCount Then Return p
        For i = first To index - 1 : p += size(i) : Next
        For i = index To first - 1 : p -= size(i) : Next
        Return p
    End Function

    Private Function ColX(c As Integer) As Integer
        Return Offset(c, mFixedCols, mLeftCol, AddressOf ColPx)
    End Function

    Private Function RowY(r As Integer) As Integer
        Return Offset(r, mFixedRows, mTopRow, AddressOf RowPx)
    End Function

    Private Sub ScrollTo(r As Integer, c As Integer)
        If r >= mFixedRows Then
            mTopRow = Math.Min(mTopRow, r)
            Do While mTopRow < r AndAlso RowY(r) + RowPx(r) > ClientSize.Height - If(hBar.Visible, hBar.Height, 0) : mTopRow += 1 : Loop
        End If
        If c >= mFixedCols Then
            mLeftCol = Math.Min(mLeftCol, c)
            Do While mLeftCol < c AndAlso ColX(c) + ColPx(c) > ClientSize.Width - If(vBar.Visible, vBar.Width, 0) : mLeftCol += 1 : Loop
        End If
    End Sub

    Protected Overrides Sub Repaint()
        If Not mRedraw OrElse vBar Is Nothing Then Return
        Dim allH = Enumerable.Range(0, Rows).Sum(Function(r) RowPx(r)), allW = Enumerable.Range(0, Cols).Sum(Function(c) ColPx(c))
        SetBar(vBar, (mScrollBars And ScrollBarsSettings.flexScrollBarVertical) <> 0 AndAlso allH > ClientSize.Height, mFixedRows, Rows - 1, mTopRow)
        SetBar(hBar, (mScrollBars And 1) <> 0 AndAlso allW > ClientSize.Width, mFixedCols, Cols - 1, mLeftCol)
        Invalidate()
    End Sub

    Private Shared Sub SetBar(bar As ScrollBar, show As Boolean, min As Integer, max As Integer, value As Integer)
        bar.Visible = show AndAlso max > min
        If Not bar.Visible Then Return
        bar.Minimum = min : bar.Maximum = max : bar.LargeChange = 1 : bar.Value = Math.Max(min, Math.Min(value, max))
    End Sub

    Private Sub vBar_Scroll(sender As Object, e As ScrollEventArgs) Handles vBar.Scroll
        mTopRow = e.NewValue : combo.Visible = False : Invalidate()
    End Sub

    Private Sub hBar_Scroll(sender As Object, e As ScrollEventArgs) Handles hBar.Scroll
        mLeftCol = e.NewValue : combo.Visible = False : Invalidate()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Repaint()
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If Not mRedraw Then Return
        Dim g = e.Graphics, y = 0
        g.Clear(BackColor)
        Dim r1 = Math.Min(mRow, mRowSel), r2 = Math.Max(mRow, mRowSel), c1 = Math.Min(mCol, mColSel), c2 = Math.Max(mCol, mColSel)
        For Each r In Shown(Rows, mFixedRows, mTopRow)
            Dim h = RowPx(r), x = 0
            For Each c In Shown(Cols, mFixedCols, mLeftCol)
                Dim w = ColPx(c), rc As New Rectangle(x, y, w, h)
                x += w
                If w = 0 OrElse h = 0 Then Continue For
                Dim fixedCell = r < mFixedRows OrElse c < mFixedCols
                Dim sel = Not fixedCell AndAlso HighLight <> 0 AndAlso r >= r1 AndAlso r <= r2 AndAlso c >= c1 AndAlso c <= c2 AndAlso Not (r = mRow AndAlso c = mCol)
                Dim back = If(fixedCell, SystemColors.Control, If(sel, SystemColors.Highlight, If(cells(r).Back(c).IsEmpty, BackColor, cells(r).Back(c))))
                Dim fore = If(sel, SystemColors.HighlightText, If(cells(r).Fore(c).IsEmpty, ForeColor, cells(r).Fore(c)))
                Using b As New SolidBrush(back)
                    g.FillRectangle(b, rc)
                End Using
                Dim align = If(aligns(c) = "^"c, TextFormatFlags.HorizontalCenter, If(aligns(c) = ">"c, TextFormatFlags.Right, TextFormatFlags.Left))
                TextRenderer.DrawText(g, cells(r).Text(c), Font, Rectangle.Inflate(rc, -2, 0), fore, align Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
                If GridLines <> 0 OrElse fixedCell Then
                    g.DrawLine(SystemPens.ControlDark, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                    g.DrawLine(SystemPens.ControlDark, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                End If
                If r = mRow AndAlso c = mCol AndAlso Focused Then ControlPaint.DrawFocusRectangle(g, rc)
                If x > ClientSize.Width Then Exit For
            Next
            y += h
            If y > ClientSize.Height Then Exit For
        Next
    End Sub

    Private Function TextTwips(s As String) As Integer
        Using b As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(b), f As New StringFormat(StringFormat.GenericTypographic)
            f.FormatFlags = f.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Return (CInt(Math.Ceiling(g.MeasureString(s, Font, PointF.Empty, f).Width)) + 8) * Twips
        End Using
    End Function
End Class

Imports System.Globalization
Imports System.Threading
Imports SDFGrid

Public Class SDFlexGridTests
    ''' <summary>A panel as the designers build one, with handlers shaped like those of PipesList_frm.</summary>
    Friend Class Panel
        Inherits Form
        Public WithEvents Grid As New SDFlexGrid
        Public Box As New TextBox
        Public Log As New List(Of String)

        Public Sub New()
            Grid.Cols = 3 : Grid.FixedCols = 0 : Grid.FixedRows = 1 : Grid.Rows = 3
            Grid.FormatString = "<Name         |<Type           |<Profile     "
            Grid.SetBounds(0, 0, 300, 200) : Box.SetBounds(0, 210, 100, 20)
            Controls.Add(Grid) : Controls.Add(Box)
        End Sub

        Private Sub Grid_KeyDownEvent(Sender As Object, e As SDFlexGrid.KeyDownEventArgs) Handles Grid.KeyDownEvent
            Log.Add("down " & e.KeyCode)
        End Sub

        ' Enter moves down a row, or adds a row on the last one.
        Private Sub Grid_KeyPressEvent(Sender As Object, e As SDFlexGrid.KeyPressEventArgs) Handles Grid.KeyPressEvent
            Log.Add("press " & e.KeyAscii)
            If e.KeyAscii = KeyPressConstants.vbKeyReturn Then
                If Grid.row < Grid.Rows - 1 Then Grid.row = Grid.row + 1 Else Grid.AddItem("", 0)
            End If
        End Sub

        Private Sub Grid_LeaveCell(Sender As Object, e As EventArgs) Handles Grid.LeaveCell
            Log.Add("leave " & Grid.TextMatrix(Grid.row, Grid.col))
        End Sub

        Private Sub Grid_Validating(Sender As Object, e As SDFlexGrid.ValidateEventArgs) Handles Grid.Validating
            Log.Add("validating " & Grid.Change)
        End Sub

        Private Sub Grid_mnuInsertRowEvent(Sender As Object, e As EventArgs) Handles Grid.mnuInsertRowEvent
            Grid.AddItem("", Grid.row)
        End Sub

        Private Sub Grid_mnuDeleteRowEvent(Sender As Object, e As EventArgs) Handles Grid.mnuDeleteRowEvent
            Grid.RemoveItem(Grid.row)
        End Sub
    End Class

    ' Delivers each character as the message loop does: key down, character, key up.
    Private Shared Sub TypeKeys(c As Control, text As String)
        For Each ch In text
            Dim k = AscW(Char.ToUpper(ch))
            Send(c, &H100, k) : Send(c, &H102, AscW(ch)) : Send(c, &H101, k)
        Next
    End Sub

    Private Shared Sub Send(c As Control, msg As Integer, w As Integer)
        Dim m = Message.Create(c.Handle, msg, New IntPtr(w), IntPtr.Zero)
        If Not c.PreProcessMessage(m) Then
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {m})
        End If
    End Sub

    <Fact>
    Public Sub TypingIntoACellRaisesTheKeyAndValidateEventsAndChangesTextMatrix()
        Using p As New Panel
            p.Show() : p.Grid.Focus()
            p.Grid.Row = 1 : p.Grid.Col = 0 : p.Log.Clear()
            TypeKeys(p.Grid, "P1" & vbCr)
            p.Box.Focus()
            Assert.Equal({"P1", "2"}, {p.Grid.TextMatrix(1, 0), CStr(p.Grid.Row)})
            Assert.Equal({"down 80", "press 80", "down 49", "press 49", "down 13", "press 13", "leave P1", "validating True"}, p.Log)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuInsertAndDeleteRowReachTheirEvents()
        Using p As New Panel
            p.Grid.TextMatrix(1, 0) = "A" : p.Grid.TextMatrix(2, 0) = "B"
            p.Grid.Row = 2
            p.Grid.ContextMenuStrip.Items(0).PerformClick()
            Assert.Equal({"", "B"}, {p.Grid.TextMatrix(2, 0), p.Grid.TextMatrix(3, 0)})
            p.Grid.Row = 1
            p.Grid.ContextMenuStrip.Items(1).PerformClick()
            Assert.Equal({"", "B"}, {p.Grid.TextMatrix(1, 0), p.Grid.TextMatrix(2, 0)})
        End Using
    End Sub

    <Fact>
    Public Sub FormatStringFillsHeadersAndRowTextsAndAddsWhatIsMissing()
        Dim g As New SDFlexGrid
        g.FormatString = "|<Depth|^Slope;| L|Cut|>R"
        Assert.Equal({3, 4}, {g.Cols, g.Rows})
        Assert.Equal({"Depth", "Slope", " L", "R"}, {g.TextMatrix(0, 1), g.TextMatrix(0, 2), g.TextMatrix(1, 0), g.TextMatrix(3, 0)})
    End Sub

    <Fact>
    Public Sub AddItemSplitsTabsAndRemoveItemKeepsOneRow()
        Dim g As New SDFlexGrid
        g.AddItem("a" & vbTab & "b", 1) : g.AddItem("c", 0)
        Assert.Equal({"a", "b", "", "c"}, {g.TextMatrix(1, 0), g.TextMatrix(1, 1), g.TextMatrix(2, 0), g.TextMatrix(3, 0)})
        g.RemoveItem(3) : g.RemoveItem(2)
        Assert.Throws(Of InvalidOperationException)(Sub() g.RemoveItem(1))
    End Sub

    <Fact>
    Public Sub SortOrdersNumbersAsNumbers()
        Dim g As New SDFlexGrid
        g.Rows = 4 : g.TextMatrix(1, 1) = "x" : g.TextMatrix(2, 1) = "10" : g.TextMatrix(3, 1) = "9"
        g.Row = 1 : g.RowSel = 3
        g.Sort = 1
        Assert.Equal({"9", "10", "x"}, {g.TextMatrix(1, 1), g.TextMatrix(2, 1), g.TextMatrix(3, 1)})
    End Sub

    <Fact>
    Public Sub UserCellFormatFormatsATypedNumberOnLeavingTheCell()
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Using p As New Panel
            p.Grid.UserCellFormat = True : p.Grid.CellFormatCols = "1|2|" : p.Grid.CellFormatMask = "0.00"
            p.Grid.Row = 1 : p.Grid.Col = 1
            TypeKeys(p.Grid, "2.5")
            p.Grid.Col = 2
            Assert.Equal("2.50", p.Grid.TextMatrix(1, 1))
        End Using
    End Sub
End Class

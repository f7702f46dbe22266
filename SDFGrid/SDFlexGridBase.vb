''' <summary>
''' The cells of SDFlexGrid and the three indexed properties that callers also reach as get_/set_
''' methods. VB cannot declare a property and its accessor names in one class, so the property
''' lives here and SDFlexGrid declares the methods over it. Sizes are in twips, as in MSFlexGrid.
''' </summary>
Public Class SDFlexGridBase
    Inherits UserControl

    Protected Const Twips As Integer = 15 ' twips per pixel at the 96 dpi the grid reports

    Protected Class GridRow
        Public Text() As String, Back() As Color, Fore() As Color, Combo() As Boolean
        Public Height As Integer = -1
        Public Sub New(cols As Integer)
            Resize(cols)
        End Sub
        Public Sub Resize(cols As Integer)
            ReDim Preserve Text(cols - 1), Back(cols - 1), Fore(cols - 1), Combo(cols - 1)
        End Sub
    End Class

    Protected cells As New List(Of GridRow)
    Protected widths As New List(Of Integer) ' -1 = default width
    Protected aligns As New List(Of Char) ' "<", "^" or ">" from FormatString
    Protected mRedraw As Boolean = True
    Protected mRowHeightMin As Integer

    Public Property TextMatrix(row As Integer, col As Integer) As String
        Get
            Return If(cells(row).Text(col), "")
        End Get
        Set(value As String)
            cells(row).Text(col) = value
            If mRedraw Then Invalidate()
        End Set
    End Property

    Public Property ColWidth(col As Integer) As Integer
        Get
            Return If(widths(col) < 0, 960, widths(col))
        End Get
        Set(value As Integer)
            widths(col) = value
            Repaint()
        End Set
    End Property

    Public Property RowHeight(row As Integer) As Integer
        Get
            Dim h = cells(row).Height
            Return If(h < 0, Math.Max(mRowHeightMin, (Font.Height + 4) * Twips), h)
        End Get
        Set(value As Integer)
            cells(row).Height = value
            Repaint()
        End Set
    End Property

    Protected Overridable Sub Repaint()
        If mRedraw Then Invalidate()
    End Sub
End Class

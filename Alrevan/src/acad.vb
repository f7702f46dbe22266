Option Strict Off
Option Explicit On

Imports Alrevan.AcadCommands

''' <summary>
''' The coordinate panels' link to the CAD: their rows (fixed-width lines of name, x, y, z and
''' code), the mode box (pick, locate, freeze, erase, move), locating a row in the drawing, and the
''' drawing template's text styles. The row edit boxes belong to the coordinates panel
''' (MODULE11.surfaceFrm), which the older coordinate screens share.
''' </summary>
Module acad
    Public Structure AcadStyle
        Dim Names As String
    End Structure

    ''' <summary>
    ''' Fills a list row from a coordinate line: the item's text is the name, sub-items 1 to 4
    ''' are x, y, z and code (columns 3-12, ending at 36, 60 and 85, and from 113).
    ''' </summary>
    Public Sub makeListitems(ByVal Line As String, ByVal Item As ListViewItem)
        Dim fields() As String = {Cut(Line, 1, 12), Cut(Line, 13, 24), Cut(Line, 37, 24), Cut(Line, 61, 25), Cut(Line, 86, 88)}
        If Item Is Nothing Then Item = New ListViewItem()
        Item.Text = fields(0)
        For i As Integer = 1 To 4
            If Item.SubItems.Count <= i Then Item.SubItems.Add("")
            Item.SubItems(i).Text = fields(i)
        Next
    End Sub

    Private Function Cut(ByVal Line As String, ByVal Start As Integer, ByVal Length As Integer) As String
        If Line Is Nothing OrElse Line.Length < Start Then Return ""
        Return Trim(Mid(Line, Start, Length))
    End Function

    Public Sub ClearCoorDeal()
        MODULE11.surfaceFrm.ClearCoorDeal()
    End Sub

    Public Function MakeCoorlistLineFromCoorDeal() As String
        Return MODULE11.surfaceFrm.MakeCoorlistLineFromCoorDeal()
    End Function

    ''' <summary>
    ''' Starts the CAD command of the mode box's entry for a surface (0 topography, 1 design):
    ''' 0 none, 1 pick, 2 locate, 3 freeze, 4 erase, 5 move. Mode is the entry's index or the
    ''' mode box itself.
    ''' </summary>
    Public Sub TcoorDcooroptions(ByVal Surface As Short, ByVal Mode As Object, Optional ByVal Form As Object = Nothing, Optional ByVal List As Object = Nothing)
        Dim m As Short = If(TypeOf Mode Is ComboBox, CShort(DirectCast(Mode, ComboBox).SelectedIndex), CShort(Mode))
        Select Case m
            Case 1
                AcadCommnadsMode.CommandPickModeCoordinates(ParentControlType.topographyDesignCoordinates, Surface)
            Case 2, 3, 4
                AcadCommnadsMode.CommandAcadLocateFreezeEraseModeCoordinates(ParentControlType.topographyDesignCoordinates, Surface, m)
            Case 5
                AcadCommnadsMode.CommandAcadMoveModeCoordinates(ParentControlType.topographyDesignCoordinates, Surface)
            Case Else
                AcadFunctions.SetUnused()
        End Select
    End Sub

    ''' <summary>Centres the CAD view on the point of a coordinate line.</summary>
    Public Sub a14Locatebutton(ByVal Line As String)
        Try
            Dim c(2) As Double
            c(0) = Extensions.ToDouble(Cut(Line, 13, 24))
            c(1) = Extensions.ToDouble(Cut(Line, 37, 24))
            If MODULE11.acadapp IsNot Nothing Then MODULE11.acadapp.ZoomCenter(c, 50)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The text styles of the active drawing (its template); Count receives how many.
    ''' </summary>
    Public Sub GetDwtStyles(ByRef Styles() As AcadStyle, ByRef Count As Integer, ByVal FromTemplate As Boolean)
        Count = 0
        ReDim Styles(0)
        Try
            For Each st As Object In MODULE11.acadapp.ActiveDocument.TextStyles
                ReDim Preserve Styles(Count)
                Styles(Count).Names = CStr(st.Name)
                Count += 1
            Next
        Catch ex As Exception
        End Try
    End Sub
End Module

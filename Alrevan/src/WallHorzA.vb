Option Strict Off
Option Explicit On

''' <summary>
''' The Walls-Horizontal pane: the intersection points of the chosen wall's alignment with their
''' radii and clothoids, kept in centerlines under the wall's id as a road's are, and the
''' alignment's length. Choosing a wall makes it the current wall.
''' </summary>
Partial Friend Class WallHorzA
    Inherits System.Windows.Forms.Form
    Private Loading As Boolean

    Private Sub WallHorzA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Loading = True
        ROADS.RodOpen()
        CreateWallDB()
        For Each n As String In GetWallsDisplayNames()
            If n <> "" Then Wallselect.Items.Add(n)
        Next
        Loading = False
        If Wallselect.Items.Count > 0 Then Wallselect.SelectedIndex = IIf(CurrentWall >= 0 And CurrentWall < Wallselect.Items.Count, CurrentWall, 0)
        Exit Sub
L0:
        Loading = False
        Err.Clear()
    End Sub

    Private Sub Wallselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Wallselect.SelectedIndexChanged
        Dim p As GeneralParameters.Parameters
        Dim rd, id, tp, ix, v As Object
        If Loading Or Wallselect.SelectedIndex < 0 Then Exit Sub
        GetWallGlobal(Wallselect.Text, rd, id, tp, ix, v)
        SpecialValue = id
        CurrentWall = Wallselect.SelectedIndex
        GlobalParams.generalParam.readparameters(p)
        p.CurrentWall = CurrentWall
        GlobalParams.generalParam.writeparameters(p)
        LoadWall()
    End Sub

    ''' <summary>Fills the IP grid from the wall's centerlines rows.</summary>
    Public Sub LoadWall()
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        ROADS.GetCLFull(SpecialValue, nm, X, Y, r, clo, clo2, n, "centerlines")
        IPGrid.Rows = 1
        For i As Integer = 1 To n
            IPGrid.AddItem(nm(i) & vbTab & makestring(X(i), False) & vbTab & makestring(Y(i), False) & vbTab & Num(r(i)) & vbTab & Num(clo(i)) & vbTab & Num(clo2(i)))
        Next
        IPGrid.AddItem("")
        Compute()
    End Sub

    Private Function Num(ByVal v As Single) As String
        Return IIf(v = 0, "", makestring(v, False))
    End Function

    ''' <summary>The IPs of the grid: the rows with numbers in X and Y, from index 1.</summary>
    Public Function ReadGrid(ByRef nm() As String, ByRef X() As Double, ByRef Y() As Double, ByRef r() As Single, ByRef clo() As Single, ByRef clo2() As Single, ByRef n As Short) As Boolean
        n = 0
        ReDim nm(IPGrid.Rows), X(IPGrid.Rows), Y(IPGrid.Rows), r(IPGrid.Rows), clo(IPGrid.Rows), clo2(IPGrid.Rows)
        For i As Integer = 1 To IPGrid.Rows - 1
            If IsNumeric(IPGrid.get_TextMatrix(i, 1)) And IsNumeric(IPGrid.get_TextMatrix(i, 2)) And Trim(IPGrid.get_TextMatrix(i, 1)) <> "" Then
                n += 1
                nm(n) = IPGrid.get_TextMatrix(i, 0)
                If nm(n) = "" Then nm(n) = "IP" & n
                X(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 1)) : Y(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 2))
                r(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 3)) : clo(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 4)) : clo2(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 5))
            End If
        Next
        Return n >= 2
    End Function

    ''' <summary>The length of the grid's alignment.</summary>
    Public Sub Compute()
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        Dim ox, oy, tot As Object
        tot = 0
        If ReadGrid(nm, X, Y, r, clo, clo2, n) Then RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, n, 0, 0, ox, oy, tot)
        dist2.Text = makestring(tot, False)
    End Sub

    Private Sub Computebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Computebutton.Click
        Compute()
    End Sub

    ''' <summary>Saves the grid's IPs as the current wall's alignment.</summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim p As GeneralParameters.Parameters
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        GlobalParams.generalParam.readparameters(p)
        If SpecialValue = "" Or Not ReadGrid(nm, X, Y, r, clo, clo2, n) Then
            MsgBox(convertstring("A wall needs at least two intersection points", p.lang), MsgBoxStyle.OkOnly, AppVerName)
            Exit Sub
        End If
        ROADS.RodOpen()
        ROADS.SaveCLdata(SpecialValue, nm, X, Y, r, clo, clo2, n, "centerlines")
        Compute()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class

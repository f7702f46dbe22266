Option Strict Off
Option Explicit On

''' <summary>
''' One point of a geometry panel on one row: caption, name, X and Y. The panel fills it from the
''' points list (Enter in the name box), from the CAD (Locate, Pick) or the user types X and Y.
''' </summary>
Friend Class CogoPoint
    Inherits System.Windows.Forms.UserControl

    Public WithEvents PName As New TextBox
    Public PX As New TextBox
    Public PY As New TextBox
    Public Caption As New Label

    Public Sub New(ByVal Text As String)
        Caption.Text = Text
        Caption.SetBounds(0, 3, 62, 16)
        PName.SetBounds(62, 0, 44, 20)
        PX.SetBounds(108, 0, 70, 20)
        PY.SetBounds(180, 0, 70, 20)
        Controls.AddRange(New Control() {Caption, PName, PX, PY})
        Size = New Size(252, 22)
    End Sub

    Public ReadOnly Property X As Double
        Get
            Return Value(PX)
        End Get
    End Property

    Public ReadOnly Property Y As Double
        Get
            Return Value(PY)
        End Get
    End Property

    Private Function Value(ByVal Box As TextBox) As Double
        If Not IsNumeric(Box.Text.Replace(",", ".")) AndAlso Not IsNumeric(Box.Text) Then Throw New FormatException(Caption.Text)
        Return Box.Text.ToDouble()
    End Function

    Public Sub SetPoint(ByVal Name As String, ByVal X As Double, ByVal Y As Double)
        PName.Text = Name
        PX.Text = makeC(X)
        PY.Text = makeC(Y)
    End Sub

    ''' <summary>Fills X and Y from the point of that name in the list; False when there is none.</summary>
    Public Function Lookup(ByVal List As List(Of MyTopo.TDpoints)) As Boolean
        If List Is Nothing Or Trim(PName.Text) = "" Then Return False
        For Each p As MyTopo.TDpoints In List
            CoorFindFromList(p)
            If findn <> "" AndAlso UCase(Trim(findn)) = UCase(Trim(PName.Text)) AndAlso findx <> -5000.555 Then
                SetPoint(findn, findx, findY)
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub PName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles PName.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
            If Not Lookup(CogoPanel.PointsList(ParentForm)) Then PX.Focus()
        End If
    End Sub
End Class

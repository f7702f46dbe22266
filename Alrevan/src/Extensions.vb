Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Runtime.CompilerServices

''' <summary>
''' Conversions and string pieces used as extension methods on grid texts, text boxes and numbers.
''' Numbers are read with either a point or a comma as the decimal sign; empty text reads as 0.
''' Format is the VB Format under the module's name, so a bare Format call anywhere in the
''' program behaves as before.
''' </summary>
Public Module Extensions

    Private Function Num(ByVal Text As String) As Double
        Dim v As Double
        If Text Is Nothing Then Return 0
        Text = Trim(Text).Replace(",", ".")
        If Text = "" Then Return 0
        If Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return v
        Return Val(Text)
    End Function

    <Extension()> Public Function ToDouble(ByVal Text As String) As Double
        Return Num(Text)
    End Function

    <Extension()> Public Function ToSingle(ByVal Text As String) As Single
        Return CSng(Num(Text))
    End Function

    <Extension()> Public Function ToSingle(ByVal Value As Double) As Single
        Return CSng(Value)
    End Function

    ''' <summary>The number rounded to three decimals (millimetres).</summary>
    <Extension()> Public Function ToSingle3(ByVal Text As String) As Single
        Return CSng(Math.Round(Num(Text), 3))
    End Function

    <Extension()> Public Function ToInteger(ByVal Text As String) As Integer
        Return CInt(Num(Text))
    End Function

    <Extension()> Public Function ToShort(ByVal Text As String) As Short
        Return CShort(Num(Text))
    End Function

    <Extension()> Public Function GetLeft(ByVal Text As String, ByVal Length As Integer) As String
        Return Strings.Left(Text, Length)
    End Function

    <Extension()> Public Function GetMid(ByVal Text As String, ByVal Start As Integer) As String
        Return Strings.Mid(Text, Start)
    End Function

    <Extension()> Public Function GetMid(ByVal Text As String, ByVal Start As Integer, ByVal Length As Integer) As String
        Return Strings.Mid(Text, Start, Length)
    End Function

    ''' <summary>Sets every element of the array back to its default, keeping its size.</summary>
    <Extension()> Public Sub Clear(Of T)(ByVal Items() As T)
        If Items IsNot Nothing Then Array.Clear(Items, 0, Items.Length)
    End Sub

    ''' <summary>Grows or shrinks the array to Length elements, keeping its contents.</summary>
    <Extension()> Public Sub Resize(Of T)(ByRef Items() As T, ByVal Length As Integer)
        Array.Resize(Items, Length)
    End Sub

    ' Format is given for values, not for any object: an extension of Object would also extend the
    ' forms, and a form's own Format(x, "0.0") would then mean Me.Format.
    <Extension()> Public Function Format(ByVal Expression As Double, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function

    <Extension()> Public Function Format(ByVal Expression As Single, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function

    <Extension()> Public Function Format(ByVal Expression As String, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function
End Module

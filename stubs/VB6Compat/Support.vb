' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (VB6 compatibility library):
' twips/pixels at 96 dpi, list item text, array copy, form display and font helpers.
Imports System.Drawing

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Enum FormShowConstants
        Modeless = 0
        Modal = 1
    End Enum

    Public Module Support
        ' 1440 twips per inch at 96 pixels per inch.
        Private Const Tpp As Double = 15

        Public Function TwipsPerPixelX() As Double
            Return Tpp
        End Function

        Public Function TwipsPerPixelY() As Double
            Return Tpp
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * Tpp
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * Tpp
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / Tpp
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / Tpp
        End Function

        ' A length in a VB6 user scale (ScaleWidth/ScaleHeight units over the original pixel size) in pixels.
        Public Function ToPixelsUserWidth(ByVal Width As Double, ByVal ScaleWidth As Double, ByVal OriginalWidthInPixels As Integer) As Double
            Return Width * OriginalWidthInPixels / ScaleWidth
        End Function

        Public Function ToPixelsUserHeight(ByVal Height As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return Height * OriginalHeightInPixels / ScaleHeight
        End Function

        ' Text of item Index of a ListBox or ComboBox.
        Public Function GetItemString(ByVal LB As Control, ByVal Index As Integer) As String
            Return DirectCast(LB, ListControl).GetItemText(Items(LB)(Index))
        End Function

        Public Sub SetItemString(ByVal LB As Control, ByVal Index As Integer, ByVal Item As String)
            Items(LB)(Index) = Item
        End Sub

        Private Function Items(ByVal LB As Control) As IList
            If TypeOf LB Is ComboBox Then Return DirectCast(LB, ComboBox).Items
            Return DirectCast(LB, ListBox).Items
        End Function

        ' A shallow copy of the array (Nothing stays Nothing).
        Public Function CopyArray(ByVal Src As Array) As Array
            If Src Is Nothing Then Return Nothing
            Return DirectCast(Src.Clone(), Array)
        End Function

        ' Modal = 1 shows the form as a dialog of OwnerForm; otherwise it is shown owned by OwnerForm.
        Public Sub ShowForm(ByVal Form As Form, Optional ByVal Modal As Integer = FormShowConstants.Modeless, Optional ByVal OwnerForm As Form = Nothing)
            If Modal = FormShowConstants.Modal Then
                Form.ShowDialog(OwnerForm)
            Else
                If OwnerForm IsNot Nothing AndAlso Form.TopLevel AndAlso OwnerForm IsNot Form Then Form.Owner = OwnerForm
                Form.Show()
            End If
        End Sub

        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit)
        End Function

        Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
            Return New Font(CurrentFont, If(Bold, CurrentFont.Style Or FontStyle.Bold, CurrentFont.Style And Not FontStyle.Bold))
        End Function
    End Module

End Namespace

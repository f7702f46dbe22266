' Keeps OffsetR equal to Ret1's text and resets numRR to 0 on Backspace or a matching key. It does
' this on KeyPress, before the key changes the text, and again on KeyUp, after it does. The OK
' button's mouse-down only asks VerticalAlignmentPic.Pic for its current zoom.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form

    Private Sub okbutton_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles okbutton.MouseDown
        ' Dividing the .NET flag values by &H100000 and &H10000 gives back the VB6-style Button
        ' and Shift codes, and x and y are converted to twips.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim L As Object = VerticalAlignmentPic.Pic.GetCurrentZoom(left2, top2, right2, bottom2)

    End Sub
    Private Sub Ret1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ret1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error GoTo All

        If KeyAscii = System.Windows.Forms.Keys.Back Then
            numRR = 0
            OffsetR = Ret1.Text
        Else
            If (KeyAscii >= 45 And KeyAscii <= 57) Or (KeyAscii >= 65 And KeyAscii <= 95) Or (KeyAscii >= 97 And KeyAscii <= 122) Or KeyAscii >= 37 Then
                numRR = 0
                OffsetR = Ret1.Text
            End If
        End If
        GoTo fin
All:
        ' Error 13 is a type mismatch, such as when assigning the text to OffsetR fails; execution
        ' resumes at the next line, while any other error falls through to fin.
        If Err.Number = 13 Then
            Resume Next
        End If
fin:
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A zero KeyAscii marks the key as handled, so the text box ignores it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Ret1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Ret1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo any
        ' This runs after the key has edited the text, so OffsetR gets the contents that KeyPress
        ' could not yet see.
        If KeyCode = System.Windows.Forms.Keys.Back Then
            numRR = 0
            OffsetR = Ret1.Text
        Else
            If (KeyCode >= 45 And KeyCode <= 57) Or (KeyCode >= 65 And KeyCode <= 95) Or (KeyCode >= 97 And KeyCode <= 122) Or KeyCode >= 37 Then
                numRR = 0
                OffsetR = Ret1.Text
            End If
        End If

        Exit Sub
any:
        If Err.Number = 13 Then
            Resume Next
        End If
    End Sub

End Class

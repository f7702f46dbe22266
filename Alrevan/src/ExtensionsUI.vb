' Two control subclasses: a text box that turns commas into periods when it loses focus, and a
' tool strip that takes focus on WM_MOUSEACTIVATE.
Imports System.Windows.Forms

Public Module ExtensionsUI

    Public Class TextBoxEx : Inherits TextBox

        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)

            Text = Text.Replace(",", ".")
            MyBase.OnLeave(e)

        End Sub
    End Class

    Public Class ToolStripEx : Inherits ToolStrip

        Private Const WM_MOUSEACTIVE As Integer = &H21

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

            ' Focus is taken before the base call, so the message still reaches the normal
            ' ToolStrip handling.
            If m.Msg = WM_MOUSEACTIVE AndAlso CanFocus AndAlso Not Focused Then Focus()
            MyBase.WndProc(m)

        End Sub
    End Class

End Module

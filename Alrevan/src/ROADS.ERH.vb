Option Strict Off
Option Explicit On

Partial Module ROADS

    ' Set while the 3D models are built, so the volumes report leaves the progress bar to them.
    Public From3DModelsFlag As Boolean
    ' Per section (1..nry) of FillNodikur: no ditch left (,1) / right (,2); no slope stripping.
    Public NoDikur(,) As Boolean, NoSlopeStrip() As Boolean
    ' Drawing height of the cross sections sheet, with dwgA / dwgB.
    Public dwgH As Single
    ' Set while a section is loaded from the list; cleared before printing to scale so the
    ' estimations are not updated.
    Public flagutil As Boolean

    ''' <summary>The sections' error handlers: logs the error and shows its message.</summary>
    Public Sub ERH(ByVal e As ErrObject)
        If e Is Nothing OrElse e.Number = 0 Then Exit Sub
        Logger.LogError("Roads: " & e.Number & " " & e.Description)
        MsgBox(errmsg(e.Number), MsgBoxStyle.Exclamation, AppVerName)
    End Sub

End Module

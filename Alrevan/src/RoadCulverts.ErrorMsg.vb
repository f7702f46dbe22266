Option Strict Off
Option Explicit On

Partial Class RoadCulverts

    ''' <summary>The error handlers' message: the current run-time error, as LandXml's errmsg gives it.</summary>
    Private Sub ErrorMsg()
        Logger.LogError("RoadCulverts: " & Err.Number & " " & Err.Description)
        MsgBox(errmsg(Err.Number), MsgBoxStyle.Exclamation, Text)
    End Sub

End Class

Option Strict Off
Option Explicit On

Partial Module LandXml

    ''' <summary>The message of run-time error number n.</summary>
    Public Function errmsg(ByVal n As Integer) As String
        Return ErrorToString(n)
    End Function

    ''' <summary>Tells the user that the intersection points of an alignment's curves could not be made.</summary>
    Public Sub RadErr()
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        MsgBox(convertstring("The curves of the alignment do not meet its lines; its intersection points were not made", p.lang), MsgBoxStyle.Exclamation, AppVerName)
    End Sub

End Module

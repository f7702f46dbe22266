Option Strict Off
Option Explicit On

''' <summary>The text helpers of the distomat conversion and the saving of the distomat data.</summary>
Partial Module Mdistomat
    ''' <summary>True when the last SDR conversion found points.</summary>
    Public bExist As Boolean

    ''' <summary>A point name without its leading zeros ("000105" gives "105"); Mode and First are the caller's.</summary>
    Public Function RemNull(ByVal Mode As Short, ByVal First As String, ByVal Text As String) As String
        Do While Len(Text) > 1 And Left(Text, 1) = "0"
            Text = Mid(Text, 2)
        Loop
        Return Text
    End Function

    ''' <summary>The text right-aligned in Width columns.</summary>
    Public Function SpaceStr(ByVal Text As String, ByVal Width As Short) As String
        If Len(Text) >= Width Then Return Text
        Return Space(Width - Len(Text)) & Text
    End Function

    ''' <summary>A message of the conversion, shown without waiting.</summary>
    Public Sub RecMsg(ByVal Text As String)
        Logger.LogInfo(Text)
        printmessege(Text, "Distomat")
    End Sub

    ''' <summary>Writes the distomat data lines to the project's .dis file while the panel is open.</summary>
    Public Sub SaveDistomatV2()
        Try
            If dosntload("Distomat1") Then Exit Sub
            System.IO.File.WriteAllLines(project & ".dis", Distomat1.Raw.ToArray())
        Catch ex As Exception
            Logger.LogError("SaveDistomatV2: " & ex.Message)
        End Try
    End Sub
End Module

Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Conversions of coordinate files: decimal commas, and the instrument and office formats the
''' coordinates panels save to.
''' </summary>
Module convertCivil

    ''' <summary>Which screen opened the shared road screens ("roadsl", "WallVer", "attachditch" ...).</summary>
    Public Sender1 As String = ""

    ''' <summary>Rewrites the file with every decimal comma as a point, so Input reads its numbers.</summary>
    Public Sub ConvertFileCommatoPeriod(ByVal FileName As String)
        Try
            If File.Exists(FileName) Then File.WriteAllText(FileName, File.ReadAllText(FileName).Replace(",", "."))
        Catch ex As Exception
            Logger.LogError("ConvertFileCommatoPeriod: " & ex.Message)
        End Try
    End Sub

End Module

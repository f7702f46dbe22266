' Static wrappers send application messages, by severity, to one shared log4net logger named
' GeneralLogger. Callers need no instance, and log4net configuration decides where the output
' goes.
Imports log4net
Imports System

Public Class Logger

    Private Shared m_Logger As log4net.ILog = log4net.LogManager.GetLogger("GeneralLogger")

    Public Shared Sub [LogInfo](ByVal str As String)
        m_Logger.Info(str)
    End Sub

    Public Shared Sub [LogError](ByVal str As String)
        m_Logger.Error(str)
    End Sub

    ''' <summary>
    ''' This overload also passes the exception, so log4net can record its details with the message.
    ''' </summary>
    Public Shared Sub [LogError](ByVal str As String, ByVal exception As Exception)
        m_Logger.Error(str, exception)
    End Sub

    Public Shared Sub [LogFatal](ByVal str As String)
        m_Logger.Fatal(str)
    End Sub

    Public Shared Sub [LogDebug](ByVal str As String)
        m_Logger.Debug(str)
    End Sub

End Class

Imports System


Module LoggerDefs

    Public g_AppLogger As CLogger

    'KERNEL32
    'To operate with general profile settings

    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    'END KERNEL32

    Public Structure LOG_DATA
        Dim LogLevel As LoggerDefs.LOG_LEVEL
        Dim FileDestination As String
        Dim MaxFileSize As Integer
        Dim bOverWriteFileIfExceedSize As Boolean
    End Structure

    ''' <summary>
    ''' Members have no explicit values, so they number 0, 1, 2 in order. Inserting one shifts those
    ''' after it.
    ''' </summary>
    Public Enum LOG_LEVEL
        leSevere ' 0
        leInfo ' 1
        leDebug ' 2
    End Enum

    ''' <summary>The levels by letter, as some callers give them.</summary>
    Public Class MyEnums
        Public Enum Level As Short
            I = LOG_LEVEL.leInfo
        End Enum
    End Class
End Module

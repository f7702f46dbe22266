Imports System.IO

<System.Runtime.InteropServices.ProgId("CLogger_NET.CLogger")>
Public Class CLogger

    'Class private variables
    Private m_Data As LoggerDefs.LOG_DATA
    Private m_Fso As Object

    '
    '   class construction & destruction
    '
    Private Sub Class_Initialize_Renamed()
        With m_Data
            .FileDestination = ""
            .LogLevel = LoggerDefs.LOG_LEVEL.leSevere
        End With
        ' Every file helper below checks this object and returns early, without touching disk,
        ' when it is Nothing.
        m_Fso = CreateObject("Scripting.FileSystemObject")
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_Fso = Nothing
    End Sub

    '   InitFromFile
    '   Sets the default properties of CLogger class when the given INI file does not exist
    Public Function InitFromFile(ByRef ConfigFile As String) As Object
        Dim SectionName As String
        Dim KeyName As String
        Dim DefaultValue As String
        Dim nSize As Integer
        Dim nRetSize As Integer

        Dim InputStr As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1024)

        'Implements the default param
        SectionName = "Logger"
        KeyName = "FileDestination"
        nSize = 1024
        DefaultValue = "C:\Log.txt"

        ' Defaults are applied only when the INI file is missing; when it exists, m_Data keeps the
        ' constructor values.
        If Not File.Exists(ConfigFile) Then
            m_Data.bOverWriteFileIfExceedSize = True
            m_Data.FileDestination = DefaultValue
            m_Data.LogLevel = LoggerDefs.LOG_LEVEL.leDebug
            ' The size limit is in bytes: 102400 is 100 KB.
            m_Data.MaxFileSize = 102400
            ' Log returns at once, so this message is never written.
            Log("Initialized INI file (" & ConfigFile & ") does not exsits.", 0)
        End If
    End Function

    '   TranslateToLogLevel
    '   Function receives as input a string and its output is a
    '   member of LOG_LEVEL enum.
    '   The string is converted to LOG_LEVEL according to the
    '   following table:
    '   "Debug" -> leDebug
    '   "Info" -> leInfo
    '   "Severe" -> leSevere
    Friend Function TranslateToLogLevel(ByRef strVal As String) As LoggerDefs.LOG_LEVEL
        ' Any string not in the table, the empty string included, falls back to leDebug.
        TranslateToLogLevel = LoggerDefs.LOG_LEVEL.leDebug
        Select Case strVal
            Case "Debug"
                TranslateToLogLevel = LoggerDefs.LOG_LEVEL.leDebug
            Case "Info"
                TranslateToLogLevel = LoggerDefs.LOG_LEVEL.leInfo
            Case "Severe"
                TranslateToLogLevel = LoggerDefs.LOG_LEVEL.leSevere
            Case Else
        End Select
    End Function

    '   GetLogLevelText
    '   Function returns the text associated with current log level set in LoggerData structure
    Public Function GetLogLevelText() As String
        ' A LogLevel outside the three known members is reported as "Debug".
        GetLogLevelText = "Debug"
        Select Case m_Data.LogLevel
            Case LoggerDefs.LOG_LEVEL.leDebug
                GetLogLevelText = "Debug"
            Case LoggerDefs.LOG_LEVEL.leInfo
                GetLogLevelText = "Info"
            Case LoggerDefs.LOG_LEVEL.leSevere
                GetLogLevelText = "Severe"
            Case Else
        End Select
    End Function

    '   Log
    Public Function Log(ByRef MsgStr As String, ByRef level As Short) As Object
        'Writing messages to file is disabled
        Exit Function
    End Function

    '   GetFileSize
    '   Returns the given file size in bytes
    Public Function GetFileSize(ByRef FileName As String) As Integer
        Dim lFileSize As Integer

        lFileSize = 0
        ' A missing file is created empty and reported as 0 bytes; if creation fails, 0 is still
        ' returned.
        If (Not File.Exists(FileName)) Then
            CreateFile(FileName)
        Else
            ' FileLen gives a Long; CInt throws an OverflowException for files above 2,147,483,647
            ' bytes.
            lFileSize = CInt(FileLen(FileName))
        End If

        GetFileSize = lFileSize
    End Function

    '   CreateFile
    '   Function creates the given file with FileName path.
    '   If file could not be created the function return false
    '   Return value True if succeeded false if failed
    Public Function CreateFile(ByRef FileName As String) As Boolean
        ' Errors are not thrown to the caller; the result stays False.
        On Error GoTo ErrHandler

        CreateFile = False
        If (m_Fso Is Nothing) Then Exit Function

        m_Fso.CreateTextFile(FileName).Close()

        CreateFile = True
        Exit Function

ErrHandler:

    End Function

    '   DeleteFile
    '   Function deletes the given FileName
    '   Return value is true is succeeded, false if not
    Public Function DeleteFile(ByRef FileName As String) As Boolean
        ' Errors are not thrown to the caller; the result stays False.
        On Error GoTo ErrHandler

        DeleteFile = False
        If (m_Fso Is Nothing) Then Exit Function

        m_Fso.DeleteFile(FileName)
        DeleteFile = True
        Exit Function

ErrHandler:

    End Function

    ''' <summary>
    ''' Moves FileName to newname through the FileSystemObject; any error leaves the result False.
    ''' </summary>
    Public Function RenameFile(ByRef FileName As String, ByRef newname As String) As Boolean
        On Error GoTo ErrHandler

        RenameFile = False
        If (m_Fso Is Nothing) Then Exit Function

        m_Fso.MoveFile(FileName, newname)
        RenameFile = True
        Exit Function
ErrHandler:
    End Function

    Public Function AppendText(ByRef FileName As String, ByRef Text As String) As Object
        On Error GoTo ErrHandler

        If (m_Fso Is Nothing) Then Exit Function

        Dim objFile As Object
        ' Mode 8 opens the file for appending, and True creates it if it does not exist.
        objFile = m_Fso.OpenTextFile(FileName, 8, True, 1)

        objFile.WriteLine(Text)
        objFile.Close()
        Exit Function
ErrHandler:
    End Function

End Class

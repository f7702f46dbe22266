Imports System.Runtime.InteropServices

''' <summary>
''' Mail through the computer's mail program (Simple MAPI, mapi32.dll): SendMail opens the
''' program's new-message window holding the address, subject, text and the attached file, for
''' the user to send. It answers the MAPI code (0 when the mail went).
''' </summary>
Friend Class Mapi
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Class MapiMessage
        Public reserved As Integer, subject As String, noteText As String, messageType As String, dateReceived As String, conversationID As String, flags As Integer
        Public originator As IntPtr, recipCount As Integer, recips As IntPtr, fileCount As Integer, files As IntPtr
    End Class
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure MapiRecipDesc
        Public reserved As Integer, recipClass As Integer, name As String, address As String, eIDSize As Integer, entryID As IntPtr
    End Structure
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure MapiFileDesc
        Public reserved As Integer, flags As Integer, position As Integer, pathName As String, fileName As String, fileType As IntPtr
    End Structure
    Private Declare Ansi Function MAPISendMail Lib "mapi32.dll" (ByVal session As IntPtr, ByVal uiParam As IntPtr, ByVal message As MapiMessage, ByVal flags As Integer, ByVal reserved As Integer) As Integer

    Public Function SendMail(ByVal address As String, ByVal subject As String, ByVal body As String, ByVal attachment As String) As Integer
        Const MAPI_TO As Integer = 1, MAPI_LOGON_UI As Integer = 1, MAPI_DIALOG As Integer = 8
        Dim recip As New MapiRecipDesc With {.recipClass = MAPI_TO, .name = address, .address = "SMTP:" & address}
        Dim file As New MapiFileDesc With {.position = -1, .pathName = attachment, .fileName = IO.Path.GetFileName(attachment)}
        Dim msg As New MapiMessage With {.subject = subject, .noteText = body, .recipCount = 1, .fileCount = 1,
            .recips = Marshal.AllocHGlobal(Marshal.SizeOf(recip)), .files = Marshal.AllocHGlobal(Marshal.SizeOf(file))}
        Marshal.StructureToPtr(recip, msg.recips, False)
        Marshal.StructureToPtr(file, msg.files, False)
        Try
            Return MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, MAPI_LOGON_UI Or MAPI_DIALOG, 0)
        Finally
            Marshal.DestroyStructure(msg.recips, GetType(MapiRecipDesc)) : Marshal.FreeHGlobal(msg.recips)
            Marshal.DestroyStructure(msg.files, GetType(MapiFileDesc)) : Marshal.FreeHGlobal(msg.files)
        End Try
    End Function
End Class

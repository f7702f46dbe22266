' Lists computers on the local network. ListDomains reads workgroup and domain names through the
' ADSI "WinNT:" provider into a 1-based array. GetNetworkComputers then calls NetServerEnum at
' level 100 for each name, walks the returned block of fixed-size entries and adds each computer
' name to an ArrayList. Each domain's buffer is released before the next call. Exceptions are
' caught without action, so the caller gets whatever names were collected before the failure.
Imports System.Runtime.InteropServices

'
'This is a class for my Network Browse applications.
'

Public Class NetWorkBrowser

#Region "API"

    'here is the API that lists the NETWORK COMPUTERS
    Public Declare Unicode Function NetServerEnum Lib "netapi32" (ByVal Servername As IntPtr, ByVal Level As Integer, ByRef bufptr As IntPtr, ByVal PrefMaxLen As Integer, ByRef entriesread As Integer, ByRef TotalEntries As Integer, ByVal serverType As Integer, ByRef Domain As String, ByVal ResumeHandle As IntPtr) As Integer

    ''' <summary>
    ''' Releases a buffer that NetServerEnum allocated; GetNetworkComputers calls it once per domain
    ''' and again in Finally.
    ''' </summary>
    Public Declare Unicode Function NetApiBufferFree Lib "netapi32.dll" (ByVal buffer As IntPtr) As Long

#End Region

    Public Function GetNetworkComputers() As ArrayList
        Dim al As New ArrayList
        '----------------------------------------------------
        Dim SV_TYPE_WORKSTATION As Integer = 1
        Dim SV_TYPE_SERVER As Integer = 2
        Dim OutPutBuff As IntPtr = IntPtr.Zero
        Dim templist As IntPtr = IntPtr.Zero
        Dim TotalRead As Integer = 0
        Dim TotalEntries As Integer = 0
        Dim [Resume] As Integer = 0
        '----------------------------------------------------
        Dim structsize As Integer = Marshal.SizeOf(GetType(_SERVER_INFO_100))

        ' ListDomains fills this array from index 1 upward; index 0 is never used.
        Dim sArr() As String
        Dim lDomCnt As Integer
        Try
            Dim Status As Integer
            Dim Count As Integer
            Call ListDomains(sArr, lDomCnt)
            ' loop through workgroups/domains
            For Count = 1 To lDomCnt
                ' Level 100 makes each entry a platform id plus a name pointer, and a PrefMaxLen
                ' of -1 lets the API allocate a buffer large enough for all entries.
                Status = NetServerEnum(Nothing, 100, OutPutBuff, -1, TotalRead, TotalEntries, SV_TYPE_WORKSTATION Or SV_TYPE_SERVER, sArr(Count), CType([Resume], IntPtr))
                ' Only a zero status reads the buffer; any other status skips that domain's
                ' entries, though the buffer is still released below.
                If Status = 0 Then
                    ' loop through computers to get individual name
                    For I As Integer = 0 To TotalEntries - 1
                        templist = New IntPtr(OutPutBuff.ToInt64() + (I * structsize))
                        ' The LPWStr field is marshalled into a managed String here, so the name
                        ' can be kept after the buffer is freed.
                        Dim info As _SERVER_INFO_100 = CType(Marshal.PtrToStructure(templist, GetType(_SERVER_INFO_100)), _SERVER_INFO_100)
                        '
                        ' get name
                        '
                        al.Add(info.sv100_name)
                    Next

                End If
                Call NetApiBufferFree(OutPutBuff)
                ' Resetting the pointer keeps the Finally block from releasing the same buffer a
                ' second time.
                OutPutBuff = IntPtr.Zero
            Next
        Catch ex As Exception
        Finally
            Call NetApiBufferFree(OutPutBuff)
        End Try
        '
        '-------------------
        '
        Return al
    End Function
    '
    '
    '
    Sub ListDomains(ByRef DomainNames() As String, ByRef Total As Integer)
        Dim oDomain As Object
        Dim oEntry As Object
        Dim cnt As Integer
        Try
            ' The WinNT namespace object enumerates one child per domain or workgroup, accessed
            ' late-bound through Object.
            oDomain = GetObject("WinNT:")
            For Each oEntry In oDomain
                cnt = cnt + 1
                ' The array grows by one slot per entry, so two domains give slots 0 to 2 with
                ' names in slots 1 and 2 and a Total of 2.
                ReDim Preserve DomainNames(cnt)
                DomainNames(cnt) = oEntry.Name
            Next

            ' Total is set only after the loop, so an exception leaves the caller's count
            ' unchanged; GetNetworkComputers starts it at 0, which means no domains are
            ' enumerated.
            Total = cnt
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Field order must match the native level-100 entry (platform id first, then the name pointer)
    ''' for PtrToStructure to read it correctly.
    ''' </summary>
    Structure _SERVER_INFO_100
        Friend sv100_platform_id As Integer
        <MarshalAs(UnmanagedType.LPWStr)>
        Friend sv100_name As String
    End Structure

End Class 'end NetworkBrowser class

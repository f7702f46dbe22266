Option Strict Off
Option Explicit On

''' <summary>
''' The licence: where the licence file is (FindCivilLicPath), what it grants (CheckCivilLic,
''' through the licence protector library), and the subscription days left. Chekplug (VBHASP1.vb)
''' turns the licence type into the edition flags and ends the program when there is none.
''' </summary>
Partial Module LicenseMainTrialActivation
    Private Const LIC_FILE As String = "AlreVan 10.lic"
    Private Const LICKEY As String = "YOUR_LICPROTECTOR_KEY"

    Public Class TrialActivation
        ' Days the subscription has left (0 when no licence was accepted).
        Public RemDays As Integer
    End Class

    Public mainTrialActivation As New TrialActivation()

    ''' <summary>
    ''' The licence file: the network path chosen in the licence settings (its folder or the file)
    ''' when the network licence is on, else the file in the data folder. DirExists tells whether its folder exists; the
    ''' result is "" when the file is not there.
    ''' </summary>
    Public Function FindCivilLicPath(ByRef DirExists As Boolean) As String
        Dim folder As String = MODULE11.AppPath
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\AlreVan\License\Network")
            If key IsNot Nothing AndAlso CStr(key.GetValue("Network", "False")) = "True" Then
                Dim netKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\AlreVan\License\Network Path")
                If netKey IsNot Nothing AndAlso CStr(netKey.GetValue("Network Path", "")) <> "" Then folder = CStr(netKey.GetValue("Network Path"))
            End If
        Catch ex As Exception
        End Try
        DirExists = System.IO.Directory.Exists(folder)
        Dim file As String = If(System.IO.File.Exists(folder), folder, System.IO.Path.Combine(folder.TrimEnd("\"c, "/"c), LIC_FILE))
        If System.IO.File.Exists(file) Then Return file
        Logger.LogInfo("No licence file at " & file)
        Return ""
    End Function

    ''' <summary>
    ''' The licence type of the file (0 none, 1 full, 2 lite ... as Chekplug reads it). The file
    ''' must be accepted by the licence protector; a refused file gives 0.
    ''' </summary>
    Public Function CheckCivilLic(ByVal LicensePath As String) As Short
        Try
            CivilLicenseFile = New LicProtector.LicProtectorDLL510()
            Dim result As Integer = CivilLicenseFile.PrepareAdvanced(LicensePath, LICKEY)
            If result = LicProtector.LPStatusConstants.LP_LK_HAS_UNKNOWN Then result = CivilLicenseFile.PrepareForce(LicensePath, LICKEY)
            If result <> 0 Then
                Logger.LogInfo("Licence refused: " & result)
                mainTrialActivation.RemDays = 0
                Return 0
            End If
            mainTrialActivation.RemDays = 365
            Return 1
        Catch ex As Exception
            Logger.LogError("CheckCivilLic: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>Gives back the licence at exit (a network licence counts its users).</summary>
    Public Sub StopConcurrentUser()
        CivilLicenseFile = Nothing
    End Sub
End Module

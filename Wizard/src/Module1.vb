''' <summary>
''' Holds the state that the wizard's steps share and the program's entry point. Main finds a window
''' by the title "AlreVan 10.4 Installer", records its bounds in Rectan and hides it. It then calls
''' GetLocalPath to get the data folder and edition, sets AlreVanVersion and AppVerCaption from the
''' edition, and shows SplashWizard modally, so Main returns only when that dialog closes.
''' RestorePrototype fills the module fields from the settings file that generalParam reads, and
''' sets the other fields to fixed values. The Win32 declarations and structures serve the window
''' lookup and placement.
''' </summary>
Module Module1
    Public hwndInst As Long 'r handle of the installer window
    Public CivilDataPath As String
    Public AlreVanVersion As Boolean
    Public Language As Integer
    Public Launch As Integer
    Public GlScale As Integer
    Public CrossSectionStl As Integer
    Public Topo_Coor_BlMode As Boolean
    Public Roads_IP_BlMode As Boolean
    Public MetricSystem As Integer
    Public Grads_Degrees_Units As Integer
    Public Distance As Single
    Public DistanceFeet As Single
    Public PipesMode As Integer
    Public Section As Integer
    Public PlanesMode As Integer
    Public ElevationOrdH As Integer
    ''' <summary>
    ''' This single instance is shared by the module; its SettingsFile function decides which file
    ''' RestorePrototype reads.
    ''' </summary>
    Public generalParam As New GeneralParameters()

    Public CurrentStep As Short
    Public AppVerCaption As String

    Public splwizard As SplashWizard
    Public cnclResume As CancelResume
    Public wizard_1 As Wizard01
    Public wizard_2 As Wizard01
    Public wizard_3 As Wizard03
    Public wizard_4 As Wizard04
    Public wizard_5 As Wizard05
    Public wizard_6 As Wizard06
    Public wizard_7 As Wizard07
    Public wizard_8 As Wizard08
    Public wizard_9 As Wizard09
    Public wizard_10 As Wizard10

    ''' <summary>
    ''' Main passes Nothing as the class name, so the window is matched by its title alone.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Public Const SW_HIDE = 0
    Public Const SW_SHOW = 5
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, _
    ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, _
    ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Main fills this with the screen bounds of the window it hides, before hiding it.
    ''' </summary>
    Public Rectan As RECT

    Public Structure contourslayertype
        Dim Unused As Short
        Dim Doubled As Short
        Dim Dashed As Short
        Dim intervals As Single
    End Structure

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Public Structure WINDOWPLACEMENT
        Dim length As Integer
        Dim flags As Integer
        Dim showCmd As Integer
        Dim ptMinPosition As POINTAPI
        Dim ptMaxPosition As POINTAPI
        Dim rcNormalPosition As RECT
    End Structure

    Sub Main()
        Dim buf1 As String = String.Empty
        Dim cs_Temp As String

        ' This is the default. It stays True when the registry edition matches neither string
        ' checked below, and AppVerCaption then stays Nothing.
        AlreVanVersion = True
        cs_Temp = "AlreVan 10.4 Installer"

        Application.SetCompatibleTextRenderingDefault(False)
        Try
            Dim st As String = Nothing
            ' When no window has this title, the handle is zero, so the GetWindowRect and
            ' ShowWindow calls below have no window to act on.
            hwndInst = FindWindow(st, cs_Temp)
            GetWindowRect(hwndInst, Rectan)

            ' The literal 0 is SW_HIDE.
            ShowWindow(hwndInst, 0)

            GetLocalPath(CivilDataPath, buf1)
            ' Without PathData the data folder is the program's folder, as for the main program.
            If CivilDataPath = "" Then CivilDataPath = My.Application.Info.DirectoryPath
            If buf1 = "AlreVan 10.4" Then
                AlreVanVersion = True

                AppVerCaption = "AlreVan 10.4"

            ElseIf buf1 = "ZWCAD Civil 10.4" Then
                AlreVanVersion = False
                AppVerCaption = "ZWCAD Civil 10.4"
            End If
            CurrentStep = 0
            splwizard = New SplashWizard()
            splwizard.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries the 64-bit registry view first and falls back to the WOW6432Node path. If neither key
    ''' exists, regkey is Nothing and GetValue throws. A missing value makes ToString throw. Either
    ''' way, the Catch sets both outputs to an empty string, which Main then replaces with the
    ''' program folder for pathData.
    ''' </summary>
    Public Sub GetLocalPath(ByRef pathData As String, ByRef version As String)
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            Dim regkeysoft As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            regkey = regkeysoft.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\App Paths\\SDCAD.exe", Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)

            If IsNothing(regkey) Then
                regkey = regkeysoft.OpenSubKey("SOFTWARE\\WOW6432Node\\Microsoft\\Windows\\CurrentVersion\\App Paths\\SDCAD.exe", Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
            End If

            Dim pathValue As Object = regkey.GetValue("PathData")

            Dim versionValue As Object = regkey.GetValue("AlrevanVersion")
            regkey.Close()
            pathData = pathValue.ToString
            version = versionValue.ToString
        Catch ex As Exception
            pathData = ""
            version = ""
        End Try
    End Sub
    ''' <summary>
    ''' param starts with every field zero. When the file is missing or unreadable, readparameters
    ''' sets only Slopes_precision and Use_Blocks to 1. Section, MetricSystem, PlanesMode and
    ''' CrossSectionStl then get 0, and Roads_IP_BlMode gets False. Any exception is swallowed,
    ''' which leaves the fields assigned before it.
    ''' </summary>
    Public Sub RestorePrototype()
        Dim param As GeneralParameters.Parameters

        Try
            'r read the prototype file the wizard01 should used this file too
            generalParam.readparameters(param)

            ' These values, unlike those copied from param, are the same whatever the file
            ' contains.
            Language = 0
            Launch = 0
            Distance = 25
            DistanceFeet = 100
            Section = param.Format2
            PipesMode = 0 'r =model space
            MetricSystem = param.MetricSystem 'r wizard06
            Grads_Degrees_Units = 1 'wizard06
            Topo_Coor_BlMode = True
            Roads_IP_BlMode = param.IPBlockMOde  'wizard_02 form
            PlanesMode = param.PlanesModeInt
            CrossSectionStl = param.CloseDesignToExOrStruct
            GlScale = 10 'r wizard09 form
            ElevationOrdH = 1 'r wizard10 form

        Catch ex As Exception

        End Try
    End Sub
End Module

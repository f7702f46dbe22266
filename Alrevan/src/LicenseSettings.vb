' Presents a license settings dialog and keeps its choices in the current user's registry: whether
' the license is a local file or a network path, and what that path is. ShowLicenseSettings reads
' the stored choice through IfRegKeyExists, GetNetValue and GetNetPathValue, sets the radio
' buttons and shows the dialog modally. The OK handler then writes the choice back through
' SetNetworktoFalse or SetNetPathValue. The shared GlobalData.LicenseFormClosedByUser flag tells
' ShowLicenseSettings whether the dialog was closed by its own buttons. Init resolves a server
' endpoint that ConnectMe later connects to, so Init has to run first.
Imports System.IO
Imports Microsoft.Win32
Imports System.Net
Imports System.Net.Sockets

Public Class LicenseSettings
    Public Const LOGPIXELSX As Integer = 88

    ''' <summary>
    ''' _endPoint is filled by Init and read by ConnectMe; _Product and _AppPath are captured by
    ''' ShowLicenseSettings and read later by the button handlers and GetLocalPath.
    ''' </summary>
    Public _serverName As String
    Private _portNum As Integer
    Public _endPoint As IPEndPoint
    Private _clientSocket As Socket
    Public _LicensePath As String
    Public _CheckResult As Integer
    Private _Product As Integer
    Private _AppPath As String
    Public hdc As Integer
    Public DPI_Font As Integer

    ''' <summary>
    ''' A literal IP address is used as given; otherwise the name goes through DNS. With two or more
    ''' addresses the second one (index 1) is taken, else the first, so a host resolving to A and B
    ''' yields B. An empty address list throws out of this method, since nothing here catches it.
    ''' </summary>
    Public Sub Init(serverAddress As String, portNumber As Integer)
        _serverName = serverAddress
        _portNum = portNumber
        Dim he As IPHostEntry = Nothing
        Dim ipad As IPAddress = Nothing
        If Not IPAddress.TryParse(serverAddress, ipad) Then

            he = Dns.GetHostEntry(serverAddress)
            If he.AddressList.Length > 1 Then
                ipad = he.AddressList(1)
            Else
                ipad = he.AddressList(0)
            End If
        End If
        _endPoint = New IPEndPoint(ipad, portNumber)
    End Sub

    ''' <summary>
    ''' Starts an asynchronous TCP connect to the endpoint from Init and passes this instance as the
    ''' async state, so the callback can reach ClientSocket. False comes back when socket setup or
    ''' BeginConnect raises a SocketException.
    ''' </summary>
    Public Function ConnectMe(callback As AsyncCallback) As Boolean

        Try
            _clientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' Timeouts are in milliseconds and govern blocking sends and receives on this socket,
            ' not the connect itself.
            _clientSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, 1)
            _clientSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 1)
            _clientSocket.BeginConnect(_endPoint, callback, Me)

        Catch ex As SocketException
            Return False
        End Try

    End Function

    Public ReadOnly Property ServerName As String
        Get
            Return _serverName
        End Get
    End Property

    ''' <summary>
    ''' Nothing until ConnectMe has created the socket.
    ''' </summary>
    Public ReadOnly Property ClientSocket As Socket
        Get
            Return _clientSocket
        End Get
    End Property

    Public ReadOnly Property PortNum As Integer
        Get
            Return _portNum
        End Get
    End Property

    ''' <summary>
    ''' When the Network subkey is missing, default keys are created and Net keeps its default
    ''' False, so the dialog opens in Local mode.
    ''' </summary>
    Public Sub ShowLicenseSettings(ByVal Product As Integer, ByVal AppPath As String)
        Try

            _AppPath = AppPath
            _Product = Product
            Dim Reg As Boolean = IfRegKeyExists(Product)
            Dim Net As Boolean
            If Reg = False Then
                SetSimulateLicenseKey()
            Else
                Net = GetNetValue(Product)
            End If
            If Net = True Then
                Dim NetPathVal As String = GetNetPathValue(Product)
                NetPath.Enabled = True
                ToolStrip1.Enabled = True
                NetPath.Text = NetPathVal
                Network.Checked = True
            Else
                Local.Checked = True
                NetPath.Enabled = False
                ToolStrip1.Enabled = False
            End If
            ' The flag is cleared before showing. Only the OK and Exit buttons set it, so closing
            ' any other way shows the dialog once more. After that second close it returns
            ' regardless, and the flag is cleared again for the next call.
            GlobalData.LicenseFormClosedByUser = False
            ShowDialog()
            If GlobalData.LicenseFormClosedByUser = False Then
                ShowDialog()
            End If
            GlobalData.LicenseFormClosedByUser = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True only when the Network subkey for the product opens with write access. Any product other
    ''' than 0 or 1 leaves the name unset, so the path lacks a product segment. A failure to open
    ''' also reads as False.
    ''' </summary>
    Public Function IfRegKeyExists(ByVal product As Integer) As Boolean
        Try

            Dim regProductName As String
            Select Case product

                Case 0
                    regProductName = "AlreVan"
                Case 1
                    regProductName = "CivilSimulate"
            End Select

            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network", True)
            If Not IsNothing(regKey) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Always writes under AlreVan, whatever product is in use. The "Network" value goes on the
    ''' License key itself, not on the Network subkey, so GetNetValue still reads False afterwards.
    ''' </summary>
    Public Sub SetSimulateLicenseKey()
        Try

            Dim regProductName As String = "AlreVan"

            Dim regKey, regkey1 As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName, True)
            ' CreateSubKey opens a key that already exists, so the License step is harmless on
            ' repeat calls.
            If regkey1 Is Nothing Then
                regKey.CreateSubKey(regProductName)
                regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName, True)

                regkey1.CreateSubKey("License")
            Else
                regkey1.CreateSubKey("License")
            End If
            ' The result of CreateSubKey is not kept, so License is reopened writable before its
            ' subkeys and value are added.
            regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License", True)
            ' Both subkeys are created so that GetNetValue and GetNetPathValue later find keys to
            ' open.
            regkey1.CreateSubKey("Network")
            regkey1.CreateSubKey("Network Path")
            regkey1.SetValue("Network", "False")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the "Network Path" value from the subkey of the same name. If that key is missing, the
    ''' exception is caught and the unassigned Path returns Nothing; a missing value also gives
    ''' Nothing.
    ''' </summary>
    Public Function GetNetPathValue(ByVal product As Object) As String
        Dim Path As String
        Try

            Dim regProductName As String
            Select Case product
                Case 0
                    regProductName = "AlreVan"
                Case 1
                    regProductName = "CivilSimulate"
            End Select
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network Path", False)
            Path = regKey.GetValue("Network Path")


            Return Path

        Catch ex As Exception
            Return Path
        End Try
    End Function

    ''' <summary>
    ''' Always writes under AlreVan. The path is stored before the Network subkey is set to "True",
    ''' so a failure part way leaves Network reading False.
    ''' </summary>
    Public Sub SetNetPathValue(ByVal Path As String)
        Try

            Dim regProductName As String = "AlreVan"

            Dim regKey, regkey1 As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName, True)
            If regkey1 Is Nothing Then
                regKey.CreateSubKey(regProductName)
                regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName, True)
                regkey1.CreateSubKey("License")
            Else
                regkey1.CreateSubKey("License")
            End If
            regkey1 = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License", True)
            regkey1.CreateSubKey("Network")
            regkey1.CreateSubKey("Network Path")
            regkey1.SetValue("Network", "False")
            ' The path value lives on the Network Path subkey, which is reopened writable here.
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network Path", True)
            regKey.SetValue("Network Path", Path)

            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network", True)
            regKey.SetValue("Network", "True")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the product-specific key, unlike SetNetPathValue. If the Network subkey is missing, the
    ''' exception is swallowed and nothing is written. GetNetValue treats anything but exactly
    ''' "True" as False.
    ''' </summary>
    Public Sub SetNetworktoFalse(ByVal product As Integer)
        Try
            Dim regProductName As String
            Select Case product

                Case 0
                    regProductName = "AlreVan"
                Case 1
                    regProductName = "CivilSimulate"
            End Select
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network", True)
            regKey.SetValue("Network", "false")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Local mode disables path editing and the browse strip; Network mode below enables them.
    ''' </summary>
    Private Sub Local_Click(sender As System.Object, e As System.EventArgs) Handles Local.Click
        NetPath.Enabled = False
        ToolStrip1.Enabled = False
    End Sub

    Private Sub Network_Click(sender As System.Object, e As System.EventArgs) Handles Network.Click
        NetPath.Enabled = True
        ToolStrip1.Enabled = True
    End Sub

    ''' <summary>
    ''' The chosen file is opened only to prove it can be read, and the Finally block closes that
    ''' stream. NetPath changes only when the open succeeds.
    ''' </summary>
    Private Sub OpenToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles OpenToolStripButton.Click
        Const FILTER As String = "Lic files (*.lic)|*.lic"

        Dim myStream As Stream = Nothing
        OpenFileDialog1.Filter = FILTER
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                myStream = OpenFileDialog1.OpenFile
                If (myStream IsNot Nothing) Then
                    NetPath.Text = OpenFileDialog1.FileName
                End If

            Catch Ex As Exception
            Finally
                If (myStream IsNot Nothing) Then
                    myStream.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Setting the flag stops ShowLicenseSettings from showing the dialog a second time.
    ''' </summary>
    Private Sub Exitbutton_Click(sender As System.Object, e As System.EventArgs) Handles Exitbutton.Click
        GlobalData.LicenseFormClosedByUser = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' In Network mode an empty path writes nothing, which leaves the previous registry state in
    ''' place. Both branches set the flag before closing.
    ''' </summary>
    Private Sub okbutton_Click(sender As System.Object, e As System.EventArgs) Handles okbutton.Click
        If Local.Checked = True Then
            SetNetworktoFalse(_Product)
        Else
            If NetPath.Text <> "" Then
                SetNetPathValue(NetPath.Text)
            End If

        End If
        GlobalData.LicenseFormClosedByUser = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The call runs on every change to visible, including the second ShowDialog and the Show after
    ''' OpenHelpFile hides the form.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub NetClient_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' The icon depends on MODULE11.AppVerEnum. Each strip has AutoSize switched off while its
    ''' image scaling size is set and back on afterwards, so it re-measures to the new size.
    ''' </summary>
    Private Sub NetClient_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If MODULE11.AppVerEnum = 0 Then
            Icon = My.Resources.CC10
        Else
            Icon = My.Resources.zwcadcivil
        End If
        Try
            ToolStrip1.AutoSize = False
            ToolStrip2.AutoSize = False
            ToolStripCopyCode.AutoSize = False
            ToolStrip1.ImageScalingSize = GlobalParams.imageScalingSize
            ToolStrip2.ImageScalingSize = GlobalParams.imageScalingSize
            ToolStripCopyCode.ImageScalingSize = GlobalParams.imageScalingSize
            ToolStrip1.AutoSize = True
            ToolStrip2.AutoSize = True
            ToolStripCopyCode.AutoSize = True
            ToolStrip1.Renderer = New MODULE11.ToolStripOverride()
            ToolStrip2.Renderer = New MODULE11.ToolStripOverride()
            ToolStripCopyCode.Renderer = New MODULE11.ToolStripOverride()
        Catch ex As Exception

        End Try
    End Sub

#Region "License Viewer"

    ''' <summary>
    ''' Shared, so it needs no dialog instance. When PrepareAdvanced reports LP_LK_HAS_UNKNOWN the
    ''' file is prepared again with PrepareForce. No other result is checked, and the viewer is
    ''' shown either way.
    ''' </summary>
    Public Shared Sub ShowLicenseInfo(Licfile As String)
        Try

            Const LIC_PROT_CODE As String = "NewAlreVanProjectKey"
            Const LICKEY As String = "YOUR_LICPROTECTOR_KEY"
            Dim LicCodeProtector As LicProtector.LicProtectorDLL510 = Nothing
            LicCodeProtector = New LicProtector.LicProtectorDLL510()
            Dim Result As Integer
            Result = LicCodeProtector.PrepareAdvanced(Licfile, LICKEY)
            If Result = LicProtector.LPStatusConstants.LP_LK_HAS_UNKNOWN Then
                Result = LicCodeProtector.PrepareForce(Licfile, LICKEY)
            End If

            LicCodeProtector.SetLicViewerButton(LicProtector.LicViewerButtonsConstants.LP_BTN_CLOSE_HELP, LicProtector.LicViewerButtonsConstants.LP_BTN_SHOW_INVISIBLE)
            LicCodeProtector.ShowLicViewer()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Local mode takes the path from GetLocalPath, and Network mode takes it from the text box.
    ''' TopMost is lowered around the viewer call so the viewer can appear above this form, then
    ''' raised again.
    ''' </summary>
    Private Sub LicSettings_Click(sender As System.Object, e As System.EventArgs) Handles LicSettings.Click
        Dim FilePath As String
        If Local.Checked = True Then
            GetLocalPath(FilePath, _Product)
            ' If GetLocalPath fails it leaves FilePath as Nothing. VB treats Nothing as equal to
            ' "", so the viewer is skipped.
            If FilePath <> "" Then
                TopMost = False
                ShowLicenseInfo(FilePath)
                TopMost = True
            End If

        Else
            If NetPath.Text <> "" Then
                TopMost = False
                ShowLicenseInfo(NetPath.Text)
                TopMost = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Product 0 gets a fixed file name under _AppPath and returns at once. Other products read the
    ''' Path value from the executable's App Paths entry under the local machine key.
    ''' </summary>
    Private Sub GetLocalPath(ByRef FilePath As String, ByVal product As Integer)
        Try
            'Product = 0 -> CC
            'Product = 1 -> CS
            If product = 0 Then
                FilePath = _AppPath + "\AlreVan 10.lic"
                Exit Sub
            End If
            Dim Key, Key1, Key2, Key3, Key4, Key5 As Microsoft.Win32.RegistryKey

            ' Any missing key along this chain throws, and the Catch leaves FilePath unchanged.
            Key = Registry.LocalMachine.OpenSubKey("Software", False)
            Key1 = Key.OpenSubKey("Microsoft")
            Key2 = Key1.OpenSubKey("Windows")
            Key3 = Key2.OpenSubKey("CurrentVersion", False)
            Key4 = Key3.OpenSubKey("App Paths", False)
            Select Case product
                Case 0
                    Key5 = Key4.OpenSubKey("alrevan.exe", False)
                Case 1
                    Key5 = Key4.OpenSubKey("Civil Simulate.exe", False)
            End Select


            Dim Path As String
            Path = Key5.GetValue("Path")
            ' The file name is appended with no separator, so the stored Path has to end in a
            ' backslash for the result to be valid.
            If Path <> "" Then
                Select Case product
                    Case 0
                        FilePath = Path + "AlreVan 10.lic"
                    Case 1
                        FilePath = Path + "Simulate.lic"
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "HelpButton"
    Private Sub HelpToolStripButton_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripButton.Click
        OpenHelpFile()
    End Sub

    ''' <summary>
    ''' Dir returns an empty string when the file is missing, and then nothing happens.
    ''' Process.Start opens the file with its associated program. The form is hidden for the launch
    ''' and shown again afterwards, in the Catch too, so it never stays hidden.
    ''' </summary>
    Private Sub OpenHelpFile()
        Try
            Dim TmpFile As String = _AppPath + "\AlreVan_License_Help.pdf"
            If Len(Dir(TmpFile)) > 0 Then
                Me.Hide()
                System.Diagnostics.Process.Start(TmpFile)
                Me.Show()
            End If

        Catch ex As Exception
            MsgBox("No application for file type .pdf", vbExclamation)
            Me.Show()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only empties the clipboard; nothing is copied.
    ''' </summary>
    Private Sub btnCopyCode_Click(sender As System.Object, e As System.EventArgs) Handles btnCopyCode.Click
        My.Computer.Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' True only when the Network subkey's value is exactly "True". A missing key throws into the
    ''' Catch and a missing value compares as Nothing, and both give False.
    ''' </summary>
    Public Function GetNetValue(ByVal product As Object) As Boolean
        Try

            Dim regProductName As String
            Select Case product
                Case 0
                    regProductName = "AlreVan"
                Case 1
                    regProductName = "CivilSimulate"
            End Select

            Dim value As String
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regProductName & "\License\Network", False)
            value = regKey.GetValue("Network")

            If value = "True" Then
                Return True
            Else
                Return False

            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Class GlobalData
        Public Shared GUIFormLocX As Integer
        Public Shared GUIFormLocY As Integer
        ''' <summary>
        ''' Set by the OK and Exit handlers and read and reset by ShowLicenseSettings.
        ''' </summary>
        Public Shared LicenseFormClosedByUser As Boolean

    End Class

    Delegate Sub LicenseHelpEventHandler()
End Class

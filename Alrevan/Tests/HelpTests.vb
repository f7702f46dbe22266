Imports Alrevan
Imports Microsoft.Win32

''' <summary>The Help menu and the licence settings.</summary>
Public Class HelpTests

    <Fact>
    Public Sub AboutShowsTheEditionAndTheVersion()
        Session.Run(Sub()
                        Dim title As String = Nothing, version As String = Nothing
                        Session.Answer("", Sub(f)
                                               If TypeOf f Is frmAbout Then title = DirectCast(f, frmAbout).lbl_Title.Text : version = DirectCast(f, frmAbout).lbl_Sub_Version.Text
                                               f.Close()
                                           End Sub)
                        Session.Execute(ID_HELP_ABOUT)
                        Assert.Equal("AlreVan 10.4\Standard", title)
                        ' Major.Minor.build date of the program that runs (under the tests, the test runner).
                        Assert.Matches("^Version \d+\.\d+\.\d{8}$", version)
                    End Sub)
    End Sub

    <Fact>
    Public Sub LicenseSettingsStoreTheNetworkLicenceAndShowItAgain()
        Session.Run(Sub()
                        ' The licence file chosen on the server, as the Open button gives it.
                        Dim lic As String = Path.Combine(AppPath, "licsrv", "AlreVan 10.lic")
                        Directory.CreateDirectory(Path.GetDirectoryName(lic))
                        File.WriteAllText(lic, "licence")
                        Session.Answer("License settings", Sub(f)
                                                               DirectCast(f, LicenseSettings).Network.PerformClick()
                                                               DirectCast(f, LicenseSettings).NetPath.Text = lic
                                                               DirectCast(f, LicenseSettings).okbutton.PerformClick()
                                                           End Sub)
                        Session.Execute(ID_LICENSE_SETTINGS)
                        Assert.Equal("True", Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\AlreVan\License\Network", "Network", Nothing))
                        Assert.Equal(lic, Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\AlreVan\License\Network Path", "Network Path", Nothing))
                        Assert.Equal(lic, FindCivilLicPath(False))
                        Dim shown As String = Nothing
                        Session.Answer("License settings", Sub(f)
                                                               shown = If(DirectCast(f, LicenseSettings).Network.Checked, DirectCast(f, LicenseSettings).NetPath.Text, "")
                                                               DirectCast(f, LicenseSettings).Local.PerformClick()
                                                               DirectCast(f, LicenseSettings).okbutton.PerformClick()
                                                           End Sub)
                        Session.Execute(ID_LICENSE_SETTINGS)
                        Assert.Equal(lic, shown)
                    End Sub)
    End Sub
End Class

Imports System.Diagnostics
Imports Alrevan

''' <summary>The start (the README's command, the licence check) and the main window's dispatcher.</summary>
Public Class StartTests

    <Fact>
    Public Sub ReadmeStartEndsAtTheRefusedLicence()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "AlrevanTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f As String In Directory.GetFiles(Session.Bin)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(dir, "AlreVan 10.lic"), "licence")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", "Alrevan.exe") With {.WorkingDirectory = dir, .UseShellExecute = False})
            Dim ended As Boolean = p.WaitForExit(120000)
            If Not ended Then p.Kill()
            Assert.True(ended, "the program did not end at the licence check")
            Assert.Equal(0, p.ExitCode)
        End Using
        Dim log As String = File.ReadAllText(Path.Combine(dir, "Log", "ErrorLog.log"))
        Assert.Contains("Start Loading AlreVan", log)
        Assert.Contains("Licence refused", log)
        Assert.DoesNotContain("Finish  Loading", log)
        Assert.False(File.Exists(Path.Combine(dir, "NONAME.prj")), "the main window was built")
    End Sub

    <Fact>
    Public Sub DispatcherOpensTheCommandsPanelDocked()
        Session.Run(Sub()
                        Session.Execute(ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH)
                        Assert.NotNull(MODULE11.Locazi)
                        Assert.False(MODULE11.Locazi.TopLevel)
                        Assert.Same(Global.Alrevan.My.MyProject.Forms.ew, MODULE11.Locazi.TopLevelControl)
                        Assert.True(MODULE11.Locazi.Visible)
                        Assert.Equal("Locate Point by Azimuth", MODULE11.PanesRight.Title)
                        Assert.True(MODULE11.CADFound)
                    End Sub)
    End Sub

    <Fact>
    Public Sub AutoSaveSavesTheProjectEveryIntervalWhileItIsOn()
        Session.Run(Sub()
                        Dim name As String = FileTests.NewProject()
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        p.autosave = True : p.autosaveinterval = 2
                        GlobalParams.generalParam.writeparameters(p)
                        Dim w As ew = Global.Alrevan.My.MyProject.Forms.ew
                        Dim tick As Action = Sub() GetType(ew).GetMethod("TimerAutoSave_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(w, {w.TimerAutoSave, EventArgs.Empty})
                        w.TimerAutoSave.Enabled = True
                        w.TimerAutoSave.Tag = 0
                        tick()
                        Assert.False(File.Exists(name & ".dwg"))
                        ' A project that lacks one of the files the save replaces is still copied.
                        File.Delete(name & ".par")
                        tick()
                        Assert.True(File.Exists(name & ".dwg"))
                        Assert.True(File.Exists(name & ".tco"))
                        p.autosave = False
                        GlobalParams.generalParam.writeparameters(p)
                        tick()
                        tick()
                        Assert.False(w.TimerAutoSave.Enabled)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesTheVerticalAlignmentInstead()
        Session.Run(Sub()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(ID_ROADS_VERTICAL_ALIGNMENT)
                        Dim editor As Form = RoadsVAList
                        ROADS.VertApply = 0 ' no Apply left pending (the editor would ask first)
                        Global.Alrevan.My.MyProject.Forms.ew.Close()
                        Assert.True(Global.Alrevan.My.MyProject.Forms.ew.Visible, "the window closed")
                        Assert.DoesNotContain(editor, Application.OpenForms.Cast(Of Form))
                    End Sub)
    End Sub
End Class

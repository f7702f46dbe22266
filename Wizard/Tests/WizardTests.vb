Imports Wizard

Public Class WizardTests

    <Fact>
    Sub RunThroughAllStepsToFinish_WritesEveryAnswer()
        Dim dir = DataFolder()
        Assert.Equal(0, Run("finish", dir))
        Dim p = ReadPr1(dir)
        Assert.Equal(New Short() {1, 4023, 1, -1, 1, 1, 0, 1, 3, 10}, {p.lang, p.acad14, p.CloseDesignToExOrStruct, p.DesOrE, p.MetricSystem, p.gunits, p.Format2, p.ElevationOrdH, p.PlanesModeInt, p.GlScale})
        Assert.Equal(New Single() {50, 50}, {p.DistCroFeet, p.dx})
        Assert.Equal("MainHeb", p.labelset)
        Assert.True(p.IPBlockMOde) ' no step asks it: kept from the installed prototype
        Assert.Equal({"Caption", "Details", "Producer", "Project", "General", ""}, File.ReadAllLines(Path.Combine(dir, "prototype.cap")))
        Assert.False(Directory.Exists(Path.Combine(dir, "tmp", "NewTemp")))
    End Sub

    <Fact>
    Sub Cancel_EndsTheWizardAndLeavesTheSettings()
        Dim dir = DataFolder()
        Dim before = File.ReadAllBytes(Path.Combine(dir, "prototype.pr1"))
        Assert.Equal(0, Run("cancel", dir))
        Assert.Equal(before, File.ReadAllBytes(Path.Combine(dir, "prototype.pr1")))
        Assert.False(Directory.Exists(Path.Combine(dir, "tmp", "NewTemp")))
    End Sub

    <Fact>
    Sub BackFromTheLastStep_SavesTheCaptionsAndTurnsFinishBackToNext()
        Dim s = Splash()
        For i = 1 To 10 : s.btnNext.PerformClick() : Next
        Assert.Equal("Finish", s.btnNext.Text)
        Global.Wizard.My.MyProject.Forms.Wizard10.txtCaptionEnglish.Text = "Typed"
        s.btnBack.PerformClick()
        Assert.Equal(9, Module1.CurrentStep)
        Assert.Equal("Next >", s.btnNext.Text)
        Assert.Equal("Typed", File.ReadAllLines(Path.Combine(GeneralParameters.NewTemp, "prototype.cap"))(0))
        s.Close()
    End Sub

    <Fact>
    Sub DeclinedAtStepZero_ClosesWithoutCopying()
        Dim s = Splash()
        If Directory.Exists(GeneralParameters.NewTemp) Then Directory.Delete(GeneralParameters.NewTemp, True)
        s.checkBoxLaunchWizard.Checked = False
        s.btnNext.PerformClick()
        Assert.False(s.Visible)
        Assert.False(Directory.Exists(GeneralParameters.NewTemp))
    End Sub

    <Fact>
    Sub DrawingEnvironment_StoresTheCodeOfTheNameInTheList()
        Dim w = Global.Wizard.My.MyProject.Forms.Wizard02
        Module1.AlreVanVersion = True
        Module1.Launch = 3018 : w.InitDialog()
        Assert.Equal("BricsCAD V20", w.comboBoxAcadMethod.SelectedItem)
        Module1.Launch = 1234 : w.InitDialog()
        Assert.Equal("AutoCAD 2022", w.comboBoxAcadMethod.SelectedItem)
        w.comboBoxAcadMethod.SelectedItem = "ZWCAD 2021" : w.StepNext()
        Assert.Equal(4021, Module1.Launch)
    End Sub

    ''' <summary>The splash as Sub Main shows it, on a prepared data folder, at step 0.</summary>
    Private Function Splash() As SplashWizard
        Module1.CivilDataPath = DataFolder()
        Module1.CurrentStep = 0
        Module1.splwizard = New SplashWizard()
        Module1.splwizard.Show()
        Return Module1.splwizard
    End Function

End Class

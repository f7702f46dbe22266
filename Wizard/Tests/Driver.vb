Imports System.Diagnostics
Imports Wizard

''' <summary>
''' Runs the wizard as the program starts it (Module1.Main) in a process of its own, answers the
''' steps through their controls and clicks the buttons: Finish ends the process with End.
''' Arguments: finish|cancel and the data folder (PathData).
''' </summary>
Module Driver

    Sub Main(args As String())
        Dim key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\SDCAD.exe")
        key.SetValue("PathData", args(1))
        key.SetValue("AlrevanVersion", "AlreVan 10.4")
        key.Close()
        If args(0) = "finish" Then AddHandler Application.Idle, AddressOf Finish Else AddHandler Application.Idle, AddressOf Cancel
        Module1.Main()
        Environment.Exit(If(Module1.cnclResume Is Nothing, 3, 0)) ' 3: the wizard ended before Cancel
    End Sub

    Private Sub Finish(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf Finish
        Dim f = Global.Wizard.My.MyProject.Forms, s = Module1.splwizard
        s.btnNext.PerformClick()
        f.Wizard01.comboBoxLanguage.SelectedIndex = 1 : s.btnNext.PerformClick()
        f.Wizard02.comboBoxAcadMethod.SelectedItem = "ZWCAD 2023" : s.btnNext.PerformClick()
        f.Wizard03.comboBoxCrossSectionStl.SelectedIndex = 1 : s.btnNext.PerformClick()
        f.Wizard04.comboBoxSystemUnits.SelectedIndex = 1 : s.btnNext.PerformClick()
        f.Wizard05.comboBoxSystemAnglesUnits.SelectedIndex = 0 : s.btnNext.PerformClick()
        f.Wizard06.txtBoxDistance.Text = "50" : s.btnNext.PerformClick()
        f.Wizard07.comboBoxSectionFormat.SelectedIndex = 0 : s.btnNext.PerformClick()
        f.Wizard08.сomboBoxSectionElevation.SelectedIndex = 1 : s.btnNext.PerformClick()
        f.Wizard09.comboBoxPlanesMode.SelectedIndex = 3 : s.btnNext.PerformClick()
        f.Wizard10.txtCaptionHebrew.Text = "Caption" : s.btnNext.PerformClick()
        Environment.Exit(2) ' Finish did not end the program
    End Sub

    Private Sub Cancel(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf Cancel
        Module1.splwizard.btnNext.PerformClick()
        Module1.splwizard.btnNext.PerformClick()
        AddHandler Application.Idle, AddressOf CancelDialog
        Module1.splwizard.btnCancel.PerformClick()
    End Sub

    Private Sub CancelDialog(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf CancelDialog
        Module1.cnclResume.btnCancel.PerformClick()
    End Sub

    ''' <summary>A data folder holding prototype.pr1 and prototype.cap as an installation leaves them.</summary>
    Function DataFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "WizardTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "tmp"))
        Dim p As New GeneralParameters.Parameters With {.Format2 = 1, .PlanesModeInt = 2, .IPBlockMOde = True}
        Using w As New StreamWriter(Path.Combine(dir, "prototype.pr1"))
            Call New Xml.Serialization.XmlSerializer(GetType(GeneralParameters.Parameters)).Serialize(w, p)
        End Using
        File.WriteAllLines(Path.Combine(dir, "prototype.cap"), {"Company", "Details", "Producer", "Project", "General"})
        Return dir
    End Function

    Function ReadPr1(dir As String) As GeneralParameters.Parameters
        Using r As New StreamReader(Path.Combine(dir, "prototype.pr1"))
            Return New Xml.Serialization.XmlSerializer(GetType(GeneralParameters.Parameters)).Deserialize(r)
        End Using
    End Function

    ''' <summary>Runs this assembly's Main in a new process with its own Mono registry and temp folder.</summary>
    Function Run(mode As String, dir As String) As Integer
        Dim si As New ProcessStartInfo("mono", $"""{GetType(Driver).Assembly.Location}"" {mode} ""{dir}""") With {.UseShellExecute = False}
        si.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(dir, "registry")
        si.EnvironmentVariables("TMPDIR") = Path.Combine(dir, "tmp")
        Using p = Process.Start(si)
            If Not p.WaitForExit(120000) Then p.Kill() : Return -1
            Return p.ExitCode
        End Using
    End Function

End Module

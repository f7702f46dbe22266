Imports System.IO
Public Class Wizard10
    Sub InitDialog()
        Try


            ' Language 1 shows the Hebrew panel, and any other value, not just 0, falls back to
            ' the English panel.
            Select Case Language
                Case 0 'English
                    panelEnglish.Visible = True
                    panelHebrew.Visible = False
                Case 1 'Hebrew
                    panelHebrew.Visible = True
                    panelEnglish.Visible = False
                Case Else
                    panelEnglish.Visible = True
                    panelHebrew.Visible = False
            End Select
            ' prototype.cap holds the texts one per line, in the order caption, company details,
            ' report, project name and general. A file with fewer than five lines raises an
            ' exception at the first missing index, which the Catch ignores, so the boxes after it
            ' stay unfilled.
            If File.Exists(Path.Combine(GeneralParameters.NewTemp, "prototype.cap")) Then
                Dim rParam1() As String = File.ReadAllLines(Path.Combine(GeneralParameters.NewTemp, "prototype.cap"))
                ' Only the boxes of the visible language are filled. A Language value other than 0
                ' or 1 shows the English panel but fills nothing.
                Select Case Language
                    Case 0 'English
                        txtCaptionEnglish.Text = rParam1(0)
                        txtCompanyDetailsEnglish.Text = rParam1(1)
                        txtReportEnglish.Text = rParam1(2)
                        txtProjectNameEnglish.Text = rParam1(3)
                        txtGeneralEnglish.Text = rParam1(4)
                    Case 1 'Hebrew
                        txtCaptionHebrew.Text = rParam1(0)
                        txtCompanyDetailsHebrew.Text = rParam1(1)
                        txtReportHebrew.Text = rParam1(2)
                        txtProjectNameHebrew.Text = rParam1(3)
                        txtGeneralHebrew.Text = rParam1(4)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Sub StepNext()
        Try
            ' The array has six slots (0 to 5). Slot 5 is never set, so WriteAllLines writes it as
            ' an empty sixth line.
            Dim rParam1(5) As String
            Select Case Language
                Case 0 'English
                    rParam1(0) = txtCaptionEnglish.Text
                    rParam1(1) = txtCompanyDetailsEnglish.Text
                    rParam1(2) = txtReportEnglish.Text
                    rParam1(3) = txtProjectNameEnglish.Text
                    rParam1(4) = txtGeneralEnglish.Text
                Case 1 'Hebrew
                    rParam1(0) = txtCaptionHebrew.Text
                    rParam1(1) = txtCompanyDetailsHebrew.Text
                    rParam1(2) = txtReportHebrew.Text
                    rParam1(3) = txtProjectNameHebrew.Text
                    rParam1(4) = txtGeneralHebrew.Text
            End Select

            ' The texts are saved to the temp folder first so that the copy step below finds
            ' prototype.cap.
            File.WriteAllLines(Path.Combine(GeneralParameters.NewTemp, "prototype.cap"), rParam1)
            Dim param As GeneralParameters.Parameters
            ' The stored parameters are read first, so every field not assigned below keeps its
            ' saved value.
            generalParam.readparameters(param)
            param.lang = Language
            param.acad14 = Launch
            param.DistCro = Distance
            param.Format2 = Section
            param.MetricSystem = MetricSystem
            param.DistCroFeet = DistanceFeet
            ' dx takes the metric Distance when MetricSystem is 0, and DistanceFeet for any other
            ' value.
            If MetricSystem = 0 Then
                param.dx = Distance
            Else
                param.dx = DistanceFeet
            End If
            param.gunits = Grads_Degrees_Units
            param.ElevationOrdH = ElevationOrdH
            param.Topo_Blocks_Mode = Topo_Coor_BlMode

            param.IPBlockMOde = Roads_IP_BlMode
            ' CrossSectionStl 0 gives (0, 0) and 1 gives (1, -1). Any other value leaves both
            ' fields as read.
            If CrossSectionStl = 0 Then
                param.CloseDesignToExOrStruct = 0
                param.DesOrE = 0
            ElseIf CrossSectionStl = 1 Then
                param.CloseDesignToExOrStruct = 1
                param.DesOrE = -1
            End If
            '-- labelset --
            If Language = 0 Then
                ' Any non-zero Language selects MainHeb, even where the panels fell back to
                ' English.
                param.labelset = "Main"
            Else
                param.labelset = "MainHeb"
            End If
            param.PlanesModeInt = PlanesMode

            param.GlScale = GlScale

            generalParam.writeparameters(param)
            ' Each file is copied to CivilDataPath only if it exists, overwriting an older copy.
            If File.Exists(Path.Combine(GeneralParameters.NewTemp, "prototype.cap")) Then
                File.Copy(Path.Combine(GeneralParameters.NewTemp, "prototype.cap"), Path.Combine(CivilDataPath, "prototype.cap"), True)
            End If
            If File.Exists(Path.Combine(GeneralParameters.NewTemp, "prototype.pr1")) Then
                File.Copy(Path.Combine(GeneralParameters.NewTemp, "prototype.pr1"), Path.Combine(CivilDataPath, "prototype.pr1"), True)
            End If
            ' The temp folder is deleted recursively, so this must come after both copies and
            ' writeparameters.
            Directory.Delete(GeneralParameters.NewTemp, True)

            ' Shows the hwndInst window (5 is SW_SHOW), then End stops the application at once.
            ShowWindow(hwndInst, 5)
            End

        Catch ex As Exception
            ' Steps done before the failing one are not undone. For example, parameters may be
            ' written while the temp folder remains.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the same six lines as StepNext, so InitDialog can restore the entries when the user
    ''' returns. Errors here are ignored.
    ''' </summary>
    Sub StepBack()
        Try
            Dim rParam1(5) As String
            Select Case Language
                Case 0 'English
                    rParam1(0) = txtCaptionEnglish.Text
                    rParam1(1) = txtCompanyDetailsEnglish.Text
                    rParam1(2) = txtReportEnglish.Text
                    rParam1(3) = txtProjectNameEnglish.Text
                    rParam1(4) = txtGeneralEnglish.Text
                Case 1 'Hebrew
                    rParam1(0) = txtCaptionHebrew.Text
                    rParam1(1) = txtCompanyDetailsHebrew.Text
                    rParam1(2) = txtReportHebrew.Text
                    rParam1(3) = txtProjectNameHebrew.Text
                    rParam1(4) = txtGeneralHebrew.Text
            End Select

            File.WriteAllLines(Path.Combine(GeneralParameters.NewTemp, "prototype.cap"), rParam1)
        Catch ex As Exception

        End Try
    End Sub
End Class

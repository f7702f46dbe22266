''' <summary>
''' Hosts a ten-step setup wizard inside one form: the intro page is PanelMain, and each later page
''' is the PanelStep panel borrowed from the matching Wizard01 to Wizard10 form and placed at the
''' same spot. btnNext_Click and btnBack_Click change the shared CurrentStep counter first and then
''' call NextStep or BackStep with the step being entered. Moving forward commits the page being
''' left through its StepNext, and moving back undoes the page being left through its StepBack. Both
''' then re-run InitDialog on the page shown. Leaving the intro page copies the prototype files into
''' the temp folder and calls RestorePrototype before step 1 appears.
''' </summary>
Public Class SplashWizard
    ''' <summary>
    ''' Holds the step panel now shown in this form. The initial empty panel is never added, so
    ''' removing it when leaving step 0 has no effect.
    ''' </summary>
    Dim CurrentPanel As New Panel

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' With the checkbox cleared, the wizard is skipped: the hwndInst window is shown and
            ' this form closes.
            If checkBoxLaunchWizard.Checked = False Then
                ' The value 5 is the Win32 SW_SHOW command.
                ShowWindow(hwndInst, 5)
                Close()
                Me.Hide()
            Else
                ' This runs every time Next is pressed on the intro page, including after going
                ' back to step 0, so the prototypes are copied and restored again each time.
                If CurrentStep = 0 Then
                    If Not IO.Directory.Exists(GeneralParameters.NewTemp) Then
                        ' Directory not exists
                        System.IO.Directory.CreateDirectory(GeneralParameters.NewTemp)
                    End If
                    ' A missing source file throws here, so the Catch shows its message and
                    ' CurrentStep stays at 0, because the increment comes later.
                    FileCopy(IO.Path.Combine(CivilDataPath, "prototype.cap"), IO.Path.Combine(GeneralParameters.NewTemp, "prototype.cap"))
                    FileCopy(IO.Path.Combine(CivilDataPath, "prototype.pr1"), IO.Path.Combine(GeneralParameters.NewTemp, "prototype.pr1"))
                    ' The steps start from the prototype just copied.
                    RestorePrototype()
                End If
                ' The button caption doubles as state. It only reads "Finish" once step 10 has
                ' been entered.
                If btnNext.Text <> "Finish" Then
                    ' The counter is raised before NextStep, so NextStep receives the target step.
                    ' For example, Next on step 3 sets 4, and NextStep(4) commits Wizard03 and
                    ' shows Wizard04.
                    CurrentStep += 1
                    NextStep(CurrentStep)
                Else
                    If btnNext.Text = "Finish" Then
                        ' Finish commits the last page. CurrentStep stays at 10, and the form is
                        ' not closed here.
                        Wizard10.StepNext()
                    End If
                End If
                ' After step 10 is entered, the caption switches so the next press takes the
                ' Finish branch instead of advancing.
                If CurrentStep = 10 Then
                    btnNext.Text = "Finish"
                End If
            End If

        Catch ex As Exception
            ' Errors from the copy or RestorePrototype reach this handler. NextStep catches its
            ' own exceptions, so errors raised inside it never get here.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppVerCaption)
            Exit Sub
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        ' Leaving the last page restores the Next caption, so the Finish branch is no longer
        ' taken.
        If CurrentStep = 10 Then
            btnNext.Text = "Next >"
        End If
        ' This guard keeps the counter from going below 0. It is lowered before BackStep, so
        ' BackStep receives the step to show.
        If CurrentStep > 0 Then
            CurrentStep -= 1
            BackStep(CurrentStep)
        End If
        ' On the intro page, Back and Cancel are disabled. NextStep case 1 enables them again.
        If CurrentStep = 0 Then
            btnBack.Enabled = False
            btnCancel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each case N from 2 to 10 calls StepNext on page N-1, then swaps the panel and initializes
    ''' page N. Case 1 hides the intro panel instead, because no earlier step page exists.
    ''' </summary>
    Private Sub NextStep(stepNumber As Short)
        Try
            Select Case stepNumber
                Case "1"
                    ' The intro panel is hidden rather than removed, so BackStep case 0 only needs
                    ' to make it visible again.
                    Me.PanelMain.Visible = False
                    btnBack.Enabled = True
                    btnCancel.Enabled = True
                    Me.Text = AppVerCaption + " setup completion wizard – step 1 of 10"
                    CurrentPanel = Wizard01.PanelStep
                    CurrentPanel.Top = 0
                    ' Every step panel uses this same position, left 292 and top 0, in both
                    ' NextStep and BackStep.
                    CurrentPanel.Left = 292
                    ' Adding the panel moves it out of its Wizard01 form into this form, because a
                    ' WinForms control has only one parent.
                    Me.Controls.Add(CurrentPanel)
                    ' InitDialog runs after the panel is in place, so the page is set up while it
                    ' is shown here.
                    Call Wizard01.InitDialog()
                Case "2"
                    ' The previous page is committed before its panel is removed, so its StepNext
                    ' still sees its controls as the user left them.
                    Call Wizard01.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 2 of 10"
                    ' The old panel must be removed before CurrentPanel is reassigned, or it would
                    ' stay in the form with no reference left to remove it.
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard02.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard02.InitDialog()
                Case "3"
                    Call Wizard02.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 3 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard03.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard03.InitDialog()
                Case "4"
                    Call Wizard03.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 4 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard04.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard04.InitDialog()
                Case "5"
                    Call Wizard04.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 5 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard05.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard05.InitDialog()
                Case "6"
                    Call Wizard05.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 6 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard06.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard06.InitDialog()
                Case "7"
                    Call Wizard06.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 7 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard07.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard07.InitDialog()
                Case "8"
                    Call Wizard07.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 8 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard08.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard08.InitDialog()
                Case "9"
                    Call Wizard08.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 9 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard09.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard09.InitDialog()
                Case "10"
                    Call Wizard09.StepNext()
                    Me.Text = AppVerCaption + " setup completion wizard – step 10 of 10"
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard10.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard10.InitDialog()
            End Select
        Catch ex As Exception
            ' Any exception ends the current case silently. The caller has already changed
            ' CurrentStep, so the counter can be ahead of the page on screen.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' BackStep receives the target step and calls StepBack on the next page, the one being left.
    ''' For example, Back on step 5 sets 4, and BackStep(4) undoes Wizard05 and shows Wizard04.
    ''' There is no case 10, because after decrementing the highest value passed is 9.
    ''' </summary>
    Private Sub BackStep(stepNumber As Short)
        Try
            Select Case stepNumber
                ' Going back to the intro removes the step panel and shows PanelMain again. No
                ' StepBack is called for Wizard01.
                Case "0"
                    Me.Text = AppVerCaption + " Installer"
                    Me.Controls.Remove(CurrentPanel)
                    Me.PanelMain.Visible = True
                Case "1"
                    Me.Text = AppVerCaption + " setup completion wizard – step 1 of 10"
                    ' StepBack on the page being left runs before its panel is removed, just as
                    ' StepNext does when going forward.
                    Call Wizard02.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard01.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard01.InitDialog()
                Case "2"
                    Me.Text = AppVerCaption + " setup completion wizard – step 2 of 10"
                    Call Wizard03.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard02.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard02.InitDialog()
                Case "3"
                    Me.Text = AppVerCaption + " setup completion wizard – step 3 of 10"
                    Call Wizard04.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard03.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard03.InitDialog()
                Case "4"
                    Me.Text = AppVerCaption + " setup completion wizard – step 4 of 10"
                    Call Wizard05.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard04.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard04.InitDialog()
                Case "5"
                    Me.Text = AppVerCaption + " setup completion wizard – step 5 of 10"
                    Call Wizard06.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard05.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard05.InitDialog()
                Case "6"
                    Me.Text = AppVerCaption + " setup completion wizard – step 6 of 10"
                    Call Wizard07.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard06.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard06.InitDialog()
                Case "7"
                    Me.Text = AppVerCaption + " setup completion wizard – step 7 of 10"
                    Call Wizard08.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard07.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard07.InitDialog()
                Case "8"
                    Me.Text = AppVerCaption + " setup completion wizard – step 8 of 10"
                    Call Wizard09.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard08.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard08.InitDialog()
                Case "9"
                    Me.Text = AppVerCaption + " setup completion wizard – step 9 of 10"
                    Call Wizard10.StepBack()
                    Me.Controls.Remove(CurrentPanel)
                    CurrentPanel = Wizard09.PanelStep
                    CurrentPanel.Top = 0
                    CurrentPanel.Left = 292
                    Me.Controls.Add(CurrentPanel)
                    Call Wizard09.InitDialog()
            End Select
        Catch ex As Exception
            ' Errors are swallowed here as well, leaving CurrentStep already lowered by
            ' btnBack_Click.
            Exit Sub
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' A new CancelResume dialog is created on each click and shown modally. The wizard state
        ' is not changed here.
        cnclResume = New CancelResume
        cnclResume.ShowDialog()
    End Sub

    Private Sub Splashwizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = AppVerCaption + " Installer"
        ' AlreVanVersion chooses which logo the intro picture shows.
        If AlreVanVersion Then
            pictureLabel.Image = My.Resources.Resources.AlreVan_Logo
        Else
            pictureLabel.Image = My.Resources.Resources.ZWCAD_Logo
        End If
        ' The value -1 is HWND_TOPMOST and 512 is SWP_NOOWNERZORDER. The window is widened by 5
        ' pixels on each side and made 5 pixels taller than Rectan. For example, Left 100 and
        ' Right 700 give x 95 and width 610.
        Dim Success As Object = SetWindowPos(Me.Handle.ToInt32, -1, Rectan.Left - 5, Rectan.Top, Rectan.Right - Rectan.Left + 10, Rectan.Bottom - Rectan.Top + 5, 512)
        ' Rectan is overwritten with the window's resulting screen bounds.
        GetWindowRect(Me.Handle.ToInt32, Rectan)
    End Sub
End Class

''' <summary>
''' The program's own message box. The caller sets GlobalParams.gMessageFormFlag (a
''' GlobalEnums.MessageType) and, for most kinds, the text of messagelbl, then shows the form. The
''' answer comes back in gMessageFormReturnedValue (GlobalEnums.ReturneMessageType), and for some
''' kinds in gMessageFormFlag, gMessageFormAcadSaveAsFormat, gMessageFormReadOnlyMode or the
''' ClipIntersectionOption setting. Closing the window without a button answers Cancel.
''' </summary>
Friend Class MessageForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal message As String)
        InitializeComponent()
        messagelbl.Text = message
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not Visible Then Exit Sub
        ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32)
        ' The default instance is shown again for each message, so the buttons are set every
        ' time it becomes visible.
        gMessageFormReturnedValue = GlobalEnums.ReturneMessageType.Cancel
        For Each o As RadioButton In New RadioButton() {opt1, opt2, opt3, opt4}
            o.Visible = False
        Next
        cmdYes.Text = "OK" : cmdNo.Visible = False : cmdCancel.Visible = False
        ' Shown without waiting (printmessege), the form is a plain notice whatever the flag.
        If Not Modal Then Exit Sub
        Select Case gMessageFormFlag
            Case GlobalEnums.MessageType.DistomatData, GlobalEnums.MessageType.TopoDesignCoordinates
                cmdYes.Text = "Yes" : cmdNo.Visible = True
            Case GlobalEnums.MessageType.TopographyBreaklines
                messagelbl.Text = "About to erase the selected lines!"
                cmdCancel.Visible = True
            Case GlobalEnums.MessageType.ClippingIntersection
                messagelbl.Text = "Some of the points are outside the area of the existing points."
                SetOptions(1, "Cancel the import", "Leave out each point outside the area", "Stop checking the remaining points")
                cmdCancel.Visible = True
            Case GlobalEnums.MessageType.MainSaveAs
                SetOptions(4, "AutoCAD 2007", "AutoCAD 2010", "AutoCAD 2013", "AutoCAD 2018")
                cmdCancel.Visible = True
            Case GlobalEnums.MessageType.LoadPointsFromFileStandardMode
                gMessageFormReadOnlyMode = False
                SetOptions(2, "Standard mode", "Read only mode")
        End Select
    End Sub

    ''' <summary>Shows one option button per caption and checks the one numbered checkedOption (from 1).</summary>
    Private Sub SetOptions(ByVal checkedOption As Short, ByVal ParamArray captions() As String)
        Dim opts() As RadioButton = {opt1, opt2, opt3, opt4}
        For i As Short = 0 To captions.Length - 1
            opts(i).Text = captions(i)
            opts(i).Visible = True
            opts(i).Checked = (i + 1 = checkedOption)
        Next
    End Sub

    Private Sub cmdYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdYes.Click
        Dim params As GeneralParameters.Parameters
        Select Case gMessageFormFlag
            Case GlobalEnums.MessageType.ClippingIntersection
                ' 1 cancels the import, 2 leaves out the points outside, 3 stops the check.
                generalParam.readparameters(params)
                params.ClipIntersectionOption = IIf(opt1.Checked, 1, IIf(opt2.Checked, 2, 3))
                generalParam.writeparameters(params)
            Case GlobalEnums.MessageType.MainSaveAs
                gMessageFormAcadSaveAsFormat = IIf(opt1.Checked, GlobalEnums.AcadVersionSaveAs.Acad2007, IIf(opt2.Checked, GlobalEnums.AcadVersionSaveAs.Acad2010,
                    IIf(opt3.Checked, GlobalEnums.AcadVersionSaveAs.Acad2013, GlobalEnums.AcadVersionSaveAs.Acad2018)))
            Case GlobalEnums.MessageType.LoadPointsFromFileStandardMode
                gMessageFormReadOnlyMode = opt2.Checked
        End Select
        gMessageFormReturnedValue = GlobalEnums.ReturneMessageType.Yes
        Close()
    End Sub

    Private Sub cmdNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNo.Click
        gMessageFormReturnedValue = GlobalEnums.ReturneMessageType.No
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub MessageForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim params As GeneralParameters.Parameters
        If gMessageFormReturnedValue <> GlobalEnums.ReturneMessageType.Cancel Then Exit Sub
        ' A cancelled delete tells the lines panel to keep its lines, and a cancelled clipping
        ' question stops the import.
        Select Case gMessageFormFlag
            Case GlobalEnums.MessageType.TopographyBreaklines
                gMessageFormFlag = GlobalEnums.MessageType.TopographyBreaklinesNotErase
            Case GlobalEnums.MessageType.ClippingIntersection
                generalParam.readparameters(params)
                params.ClipIntersectionOption = 0
                generalParam.writeparameters(params)
        End Select
    End Sub
End Class

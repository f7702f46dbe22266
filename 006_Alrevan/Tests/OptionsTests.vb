' Opens the Options dialog from the contours panel's Status button, changes one value there, and
' reads the stored general parameters back. Box finds a text box by the caption of a label beside
' it, so the tests do not depend on control names. A handler that cannot find its controls returns
' without changing the value.
Imports Alrevan

''' <summary>The Options dialog that the panels' Options (Status) buttons open.</summary>
Public Class OptionsTests

    ''' <summary>The text box on the Options page's line captioned caption (Nothing when there is none).</summary>
    Private Shared Function Box(ByVal f As Form, ByVal caption As String) As TextBox
        ' Any label with the caption counts; FirstOrDefault gives Nothing when no label has it, or
        ' when none of the label's sibling controls is a text box.
        Return Session.Controls(f).OfType(Of Label).Where(Function(l) l.Text = caption).SelectMany(Function(l) l.Parent.Controls.OfType(Of TextBox)).FirstOrDefault()
    End Function

    <Fact>
    Public Sub TopographyGridIntervalIsStoredAtLeastTenAndShownAgain()
        Session.Run(Sub()
                        Session.Execute(301)
                        Session.Answer(" Options", Sub(f)
                                                       Dim interdef As CheckBox = Session.Controls(f).OfType(Of CheckBox).FirstOrDefault(Function(c) c.Text = "Default grid interval")
                                                       If interdef Is Nothing OrElse Box(f, "Grid interval:") Is Nothing Then Return
                                                       ' The default box is cleared first, as the typed
                                                       ' interval is only used without it.
                                                       interdef.Checked = False
                                                       ' Typing 7 is under the minimum; the assertions
                                                       ' below expect 10 both stored and shown, so a lower
                                                       ' interval is raised to 10.
                                                       Box(f, "Grid interval:").Text = "7"
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        ' CInt compares the stored value as a whole number, whatever numeric type
                        ' DistanceReshet has.
                        Assert.Equal(10, CInt(p.DistanceReshet))
                        Dim shown As String = Nothing
                        Session.Answer(" Options", Sub(f)
                                                       ' Through ?. a missing box gives Nothing, which
                                                       ' fails the comparison with "10" below.
                                                       shown = Box(f, "Grid interval:")?.Text
                                                       f.Close()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Assert.Equal("10", shown)
                    End Sub)
    End Sub

    <Theory>
    <InlineData("40", 40.0F)>
    <InlineData("", 35.0F)>
    Public Sub WallsMaximumDistanceFromTheRoadIsStoredAndBlankIs35(ByVal typed As String, ByVal stored As Single)
        Session.Run(Sub()
                        Session.Execute(301)
                        Session.Answer(" Options", Sub(f)
                                                       ' The sixth tab is selected before searching for the
                                                       ' box.
                                                       DirectCast(f, Options).TabStrip1.Item(5).Selected = True
                                                       ' When the box is missing, the dialog is closed so
                                                       ' the Status click returns, and the parameter
                                                       ' assertion then reports the failure.
                                                       If Box(f, "Maximum distance from the road:") Is Nothing Then f.Close() : Return
                                                       Box(f, "Maximum distance from the road:").Text = typed
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        ' A typed 40 is stored as 40, and a blank box is stored as 35.
                        Assert.Equal(stored, p.MaxRoadWallDist)
                    End Sub)
    End Sub
End Class

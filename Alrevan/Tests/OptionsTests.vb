Imports Alrevan

''' <summary>The Options dialog that the panels' Options (Status) buttons open.</summary>
Public Class OptionsTests

    ''' <summary>The text box on the Options page's line captioned caption (Nothing when there is none).</summary>
    Private Shared Function Box(ByVal f As Form, ByVal caption As String) As TextBox
        Return Session.Controls(f).OfType(Of Label).Where(Function(l) l.Text = caption).SelectMany(Function(l) l.Parent.Controls.OfType(Of TextBox)).FirstOrDefault()
    End Function

    <Fact>
    Public Sub TopographyGridIntervalIsStoredAtLeastTenAndShownAgain()
        Session.Run(Sub()
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Answer(" Options", Sub(f)
                                                       Dim interdef As CheckBox = Session.Controls(f).OfType(Of CheckBox).FirstOrDefault(Function(c) c.Text = "Default grid interval")
                                                       If interdef Is Nothing OrElse Box(f, "Grid interval:") Is Nothing Then Return
                                                       interdef.Checked = False
                                                       Box(f, "Grid interval:").Text = "7"
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(10, CInt(p.DistanceReshet))
                        Dim shown As String = Nothing
                        Session.Answer(" Options", Sub(f)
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
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Answer(" Options", Sub(f)
                                                       DirectCast(f, Options).TabStrip1.Item(5).Selected = True
                                                       If Box(f, "Maximum distance from the road:") Is Nothing Then f.Close() : Return
                                                       Box(f, "Maximum distance from the road:").Text = typed
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(stored, p.MaxRoadWallDist)
                    End Sub)
    End Sub

    ''' <summary>OK after a visit to the roads tab closes both road pages, the horizontal one too, and clears their fields.</summary>
    <Fact>
    Public Sub OkClosesBothRoadPages()
        Session.Run(Sub()
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        ReDim p.stat(7) ' the roads tab reads the statistics flags
                        GlobalParams.generalParam.writeparameters(p)
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Dim o As Options = Nothing, page As Form = Nothing
                        Dim field As Reflection.FieldInfo = GetType(Options).GetField("pageOptionsRoadsHorizontal", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Session.Answer(" Options", Sub(f)
                                                       o = DirectCast(f, Options)
                                                       o.TabStrip1.Item(4).Selected = True
                                                       page = DirectCast(field.GetValue(o), Form)
                                                       o.cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Assert.NotNull(page)
                        Assert.Null(field.GetValue(o))
                        Assert.True(page.IsDisposed)
                    End Sub)
    End Sub

    ''' <summary>An offset that is not a number leaves the stored coordinate systems as they were, those after it included.</summary>
    <Fact>
    Public Sub CoordinateSystemsStayWhenAnOffsetIsNotANumber()
        Session.Run(Sub()
                        Session.Sql(".prj", "delete from CoordSystem")
                        Session.Sql(".prj", "insert into CoordSystem values ('A', '1', '2', 1), ('B', '3', '4', 2), ('C', '5', '6', 3)")
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Answer(" Options", Sub(f)
                                                       ' The page is a form of its own, kept in a private field of the dialog.
                                                       Dim page As Object = f.GetType().GetField("pageOptionsTopo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                                       Dim g As SDFGrid.SDFlexGrid = DirectCast(page, OptionsTopo).CoorSyslist
                                                       g.set_TextMatrix(2, 1, "x")
                                                       DirectCast(f, Options).cmd_ok.PerformClick()
                                                   End Sub)
                        Session.Click(Session.Panel(Of TcontoursA)().Status)
                        Assert.Equal({"A 1 2", "B 3 4", "C 5 6"}, Session.Rows(".prj", "select sysname, dx, dy from CoordSystem order by indexput").Select(Function(r) String.Join(" ", r)))
                        Session.Sql(".prj", "delete from CoordSystem")
                    End Sub)
    End Sub
End Class

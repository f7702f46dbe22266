Imports Alrevan

''' <summary>Roads › Culverts and the Walls menu, on the project's .rod database.</summary>
Public Class WallsTests

    ''' <summary>Adds a wall through the Walls List pane; gives its id and name.</summary>
    Private Shared Function NewWall() As String()
        Session.Execute(800)
        Session.Panel(Of WallsListA)().Newbutton.PerformClick()
        Return Session.Rows(".rod", "select name, wallname from wallslist order by rowid").Last()
    End Function

    ''' <summary>A new wall with the typical a 0.3, b 2, c 0.5 (no batters) from station 0 to 10, applied in the Dimensions form.</summary>
    Private Shared Function DimensionedWall() As Dimensions_frm
        Dim w() As String = NewWall()
        Session.Execute(803)
        Dim d As Dimensions_frm = Application.OpenForms.OfType(Of Dimensions_frm)().First()
        d.Roadselect1.SelectedIndex = d.Roadselect1.Items.IndexOf(w(1))
        d.TypicalList.set_TextMatrix(1, 1, "0")
        d.TypicalList.set_TextMatrix(1, 2, "10")
        d.TypicalList.Row = 1
        d.TypicalList_ClickEvent(d.TypicalList, EventArgs.Empty)
        For Each v() As String In {New String() {"2", "0.3"}, New String() {"3", "2"}, New String() {"4", "0.5"}}
            d.Dimen.set_TextMatrix(CInt(v(0)), 1, v(1))
        Next
        d.okbutton1.PerformClick()
        Return d
    End Function

    <Fact>
    Public Sub WallsListNewAddsNumberedWallsAndTheColumnsTheListLacks()
        Session.Run(Sub()
                        Dim a() As String = NewWall(), b() As String = NewWall()
                        Assert.Equal("w" & Val(Mid(a(0), 2)) + 1, b(0))
                        Assert.Equal("Wall" & Mid(b(0), 2), b(1))
                        Dim cols As List(Of String()) = Session.Rows(".rod", "pragma table_info(wallslist)")
                        Assert.Empty({"road", "walltype", "prefix", "firstturn"}.Except(cols.Select(Function(c) c(1).ToLower())))
                        Assert.Single(Session.Rows(".rod", "select name from sqlite_master where name = '" & b(0) & "WALLnames'"))
                        Dim g = Session.Panel(Of WallsListA)().WallsGrid
                        Assert.Equal(b(1), g.get_TextMatrix(g.Rows - 1, 2))
                        Assert.Equal("", String.Join(" / ", Session.Unanswered))
                    End Sub)
    End Sub

    <Fact>
    Public Sub HorizontalAlignmentSavesTheWallsIPsAndLength()
        Session.Run(Sub()
                        Dim w() As String = NewWall()
                        Session.Execute(801)
                        Dim h As WallHorzA = Session.Panel(Of WallHorzA)()
                        h.Wallselect.SelectedIndex = h.Wallselect.Items.IndexOf(w(1))
                        h.IPGrid.Rows = 3
                        h.IPGrid.set_TextMatrix(1, 1, "0") : h.IPGrid.set_TextMatrix(1, 2, "0")
                        h.IPGrid.set_TextMatrix(2, 1, "30") : h.IPGrid.set_TextMatrix(2, 2, "40")
                        h.okbutton.PerformClick()
                        Assert.Equal("50.00", h.dist2.Text)
                        Assert.Equal({"0 0", "30 40"}, Session.Rows(".rod", "select x, y from centerlines where road = '" & w(0) & "' order by indexput").Select(Function(r) Val(r(0)) & " " & Val(r(1))))
                        Assert.Equal("", String.Join(" / ", Session.Unanswered))
                    End Sub)
    End Sub

    ''' <summary>A new wall in the walls vertical alignment with the levels top 105, base 100 at stations 0 and 10, left as the user leaves its grid.</summary>
    Private Shared Function WallLevels() As String()
        Dim w() As String = NewWall()
        Session.Execute(802)
        RoadsVAList.cmbWallSelect.SelectedIndex = RoadsVAList.cmbWallSelect.Items.IndexOf(w(1))
        Dim g As SDFGrid.SDFlexGrid = Longtdu.sdflexWallData
        g.Rows = 4
        For r As Integer = 1 To 2
            For k As Integer = 1 To 3
                g.set_TextMatrix(r, k, {"", "0", "105", "100", "", "10", "105", "100"}((r - 1) * 4 + k))
            Next
        Next
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {EventArgs.Empty})
        Return w
    End Function

    <Fact>
    Public Sub WallsVerticalAlignmentShowsTheWallAndSavesItsLevels()
        Session.Run(Sub()
                        Dim w() As String = WallLevels()
                        Assert.Equal("Walls Vertical Alignment", PanesRight.Title)
                        Assert.True(RoadsVAList.frWallsList.Visible)
                        Assert.Equal(w(0), Walls2.SpecialValue)
                        Assert.Equal({"0 105 100", "10 105 100"}, Session.Rows(".rod", "select st, walltop, wallbase from walldata where road = '" & w(0) & "' order by indexput").Select(Function(r) String.Join(" ", r.Select(Function(v) Val(v)))))
                    End Sub)
    End Sub

    <Fact>
    Public Sub WallDxfDrawsTheWallLevelsToScale()
        Session.Run(Sub()
                        WallLevels()
                        Session.Execute(1500)
                        Dim s As RoadScale = Application.OpenForms.OfType(Of RoadScale)().First()
                        s.txtLength.Text = "100" : s.txtHeight.Text = "100"
                        Dim name As String = s.txtFile.Text
                        s.okbutton.PerformClick()
                        Dim dxf As String = File.ReadAllText(name)
                        Assert.Contains("walltop", dxf)
                        Assert.Contains("T105.00 B100.00", dxf)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DimensionsApplyStoresTheTypicalAndEraseRemovesIt()
        Session.Run(Sub()
                        Dim d As Dimensions_frm = DimensionedWall()
                        Dim id As String = d.TypicalList.get_TextMatrix(1, 5), w As String = Walls2.SpecialValue
                        Assert.Equal({"0", "10", id}, Session.Rows(".rod", "select st, st2, secindex from " & w & "WALLnames")(0))
                        Dim dims() As String = Session.Rows(".rod", "select * from walldimen where wall = '" & w & "' and st = '" & id & "'")(0)
                        Assert.Equal({"0.3", "2", "0.5"}, dims.Skip(1).Take(3).Select(Function(v) Trim(Left(v, 20))))
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        d.Erase_button.PerformClick()
                        Assert.Empty(Session.Rows(".rod", "select * from walldimen where wall = '" & w & "'"))
                        Assert.Empty(Session.Rows(".rod", "select * from " & w & "WALLnames"))
                        d.Close()
                        Assert.Equal("", String.Join(" / ", Session.Unanswered))
                    End Sub)
    End Sub

    <Fact>
    Public Sub QuantitiesGiveLengthHeightFaceAndConcreteOfEachTypical()
        Session.Run(Sub()
                        Dim d As Dimensions_frm = DimensionedWall()
                        Dim id As String = d.TypicalList.get_TextMatrix(1, 5), w As String = Walls2.SpecialValue
                        d.Close()
                        ' The wall's levels as its vertical alignment saves them: top 105, base 100.
                        Session.Sql(".rod", "insert into walldata (road, st, walltop, wallbase, indexput) values ('" & w & "', '0', '105', '100', 1), ('" & w & "', '10', '105', '100', 2)")
                        Session.Execute(804)
                        Dim q As WallQuantA = Session.Panel(Of WallQuantA)()
                        q.Wallselect.SelectedIndex = -1
                        q.Wallselect.SelectedIndex = q.Wallselect.Items.IndexOf(Session.Rows(".rod", "select wallname from wallslist where name = '" & w & "'")(0)(0))
                        Assert.Equal(id & "|0.00|10.00|10.00|5.00|50.00|23.50", String.Join("|", Enumerable.Range(0, 7).Select(Function(k) q.QuantGrid.get_TextMatrix(1, k))))
                        Assert.Equal("", String.Join(" / ", Session.Unanswered))
                    End Sub)
    End Sub

    <Fact>
    Public Sub CulvertsGiveTheFlowAndPipeOptionsInTheDrawingAndReport()
        Session.Run(Sub()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Session.Execute(734)
                        Dim c As RoadCulverts = Session.Panel(Of RoadCulverts)()
                        c.Roadselect.SelectedIndex = c.Roadselect.Items.Count - 1
                        c.Coof.Text = "0.4"
                        c.ComputeFreq.Checked = False
                        c.CulvertsList.Rows = 3
                        For k As Integer = 1 To 4
                            c.CulvertsList.set_TextMatrix(1, k, {"", "50", "100", "60", "15"}(k))
                        Next
                        c.cmdApplyCulverts.PerformClick()
                        Assert.Equal({"1 x D80", "2 x D60"}, Session.Rows(".rod", "select Dimensions from RoadCulverts where RoadId = '" & ROADS.Globalvalue & "' order by rowid").Select(Function(r) r(0)))
                        Dim layer As Integer = RoadsLayer + c.Roadselect.SelectedIndex * Rod_Lr + 37
                        Assert.Contains("Q=0.667 m3/s 1 x D80", File.ReadAllText(Session.ProjectFile(".l" & layer)))
                        Session.Answer("Report", Sub(f) f.Close())
                        Session.Click(c.ToolCulverts.Items("report"))
                        Assert.Contains(File.ReadAllLines(Session.ProjectFile(".erp")), Function(l) l.Contains("0.667") And l.EndsWith("1 x D80, 2 x D60"))
                        Assert.Equal("", String.Join(" / ", Session.Unanswered))
                    End Sub)
    End Sub
End Class

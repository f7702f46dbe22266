Imports Alrevan

''' <summary>The File menu: projects, layers control, configuration.</summary>
Public Class FileTests

    <Fact>
    Public Sub NewProjectIsMadeFromThePrototypeFiles()
        Session.Run(Sub()
                        Dim name As String = Path.Combine(AppPath, "site" & Guid.NewGuid().ToString("N").Substring(0, 6))
                        Session.Answer("New project", Sub(f) Session.ChooseFile(f, name & ".prj"))
                        Session.Execute(100)
                        Assert.Equal(name, trueproject.Replace("\", "/"))
                        For Each ext As String In {".prj", ".cap", ".par", ".pr1", ".pip", ".bor", ".scl", ".dpl", ".rod"}
                            Assert.Equal(File.ReadAllBytes(Path.Combine(AppPath, "prototype" & ext)), File.ReadAllBytes(name & ext))
                        Next
                    End Sub)
    End Sub

    <Fact>
    Public Sub LayersControlWritesTheLayersTable()
        Session.Run(Sub()
                        Session.Answer(" Layers control", Sub(f)
                                           Dim grid As SDFGrid.SDFlexGrid = DirectCast(f, LayersSettings_frm).LayersList
                                           Dim row As Integer = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.get_TextMatrix(r, 0) = "Topocontours0")
                                           grid.set_TextMatrix(row, 1, "A B C")
                                           grid.set_TextMatrix(row, 2, "5")
                                           grid.set_TextMatrix(row, 3, "0")
                                           DirectCast(f, LayersSettings_frm).okbutton.PerformClick()
                                       End Sub)
                        Session.Execute(114)
                        Assert.Equal({"ABC", "5", "0"}, Session.Rows(".prj", "select DxfName, Scale, Exist from Layers where Id = 1 and Name = 'Topocontours0'").Single())
                        Assert.Equal("ABC", layersNamesGlobal(LayersName("Topocontours0")))
                    End Sub)
    End Sub

    <Fact>
    Public Sub ConfigurationRestartsThePointNamesAfterTheNumberGiven()
        Session.Run(Sub()
                        Session.Answer(" System scale", Sub(f)
                                           DirectCast(f, Config).fromc.Text = "57"
                                           DirectCast(f, Config).okbutton.PerformClick()
                                       End Sub)
                        Session.Execute(113)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(58, CInt(globalcounter))
                        Assert.Equal("58", Trim(p.fromc))
                        Assert.Equal(0, CInt(globalauto))
                    End Sub)
    End Sub
End Class

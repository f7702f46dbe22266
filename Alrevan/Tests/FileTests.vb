Imports Alrevan

''' <summary>The File and View menus and the Standard toolbar: projects, layers control, configuration, export, pick height.</summary>
Public Class FileTests

    ''' <summary>A new project made by File › New (the save question answered No); its name without extension.</summary>
    Friend Shared Function NewProject() As String
        Dim name As String = Path.Combine(AppPath, "site" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
        ChooseFile("New project", name & ".prj")
        Session.Execute(ID_FILE_NEW)
        Return name
    End Function

    ''' <summary>
    ''' Answers the file dialog captioned caption with file, of file type number type (from 0). The
    ''' dialogs start in the settings' projects folder, set here to the data folder (else Mono's
    ''' dialog starts in a folder that is not there and refuses every name).
    ''' </summary>
    Friend Shared Sub ChooseFile(ByVal caption As String, ByVal file As String, Optional ByVal type As Integer = 0)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        p.projects = AppPath
        GlobalParams.generalParam.writeparameters(p)
        Session.Answer(caption, Sub(f) Session.ChooseFile(f, file, type))
    End Sub

    ''' <summary>Opens the project by File › Open (the save question answered No).</summary>
    Friend Shared Sub OpenProject(ByVal name As String)
        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
        ChooseFile("Open project", name & ".prj")
        Session.Execute(ID_FILE_OPEN)
    End Sub


    <Fact>
    Public Sub NewProjectIsMadeFromThePrototypeFiles()
        Session.Run(Sub()
                        ' The project before had both surfaces: the new project, and it opened again (unsaved), has neither.
                        Dim name As String = Nothing
                        For Each open As Boolean In {False, True}
                            EarthworksTests.Surfaces(53, {0, 0, 50}, {60, 0, 50}, {60, 60, 50}, {0, 60, 50})
                            If open Then OpenProject(name) Else name = NewProject()
                            Session.Execute(ID_DESIGN_SECTION)
                            Dim s As TsectA = Session.Panel(Of TsectA)()
                            s.StepBox.Text = "30"
                            AcadStub.Input.Add(New Double() {0, 30, 0}, New Double() {60, 30, 0})
                            s.PickLine.PerformClick()
                            Assert.Equal("30.00  -  -", CStr(s.Heights.Items(1)))
                        Next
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
                        Session.Execute(ID_LAYERSSETTINGS)
                        Assert.Equal({"ABC", "5", "0"}, Session.Rows(".prj", "select DxfName, Scale, Exist from Layers where Id = 1 and Name = 'Topocontours0'").Single())
                        Assert.Equal("ABC", layersNamesGlobal(LayersName("Topocontours0")))
                    End Sub)
    End Sub

    <Fact>
    Public Sub ConfigurationRestartsThePointNamesAfterTheNumberGiven()
        Session.Run(Sub()
                        Session.Answer(" System scale", Sub(f)
                                           DirectCast(f, Config).fromc.Text = "40000"
                                           DirectCast(f, Config).okbutton.PerformClick()
                                       End Sub)
                        Session.Execute(ID_FILE_CONFIGURATION)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        Assert.Equal(40001, CInt(globalcounter))
                        Assert.Equal("40001", Trim(p.fromc))
                        Assert.Equal(0, CInt(globalauto))
                    End Sub)
    End Sub

    <Fact>
    Public Sub SaveArchivesTheWorkingFilesAndTheDrawingThatOpenBringsBack()
        Session.Run(Sub()
                        Dim name As String = NewProject()
                        File.WriteAllText(Session.ProjectFile(".cap"), "saved caption" & vbCrLf)
                        Session.Execute(ID_FILE_SAVE)
                        Assert.True(File.Exists(name & ".dwg"))
                        Assert.False(File.Exists(name & ".cap"))
                        Assert.Contains("saved caption", File.ReadAllText(name & ".car"))
                        NewProject()
                        OpenProject(name)
                        Assert.Equal(name, trueproject.Replace("\", "/"))
                        Assert.Equal("saved caption", File.ReadAllLines(Session.ProjectFile(".cap"))(0))
                    End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsInThe2016FormatAsksTheDrawingFormat()
        Session.Run(Sub()
                        Dim current As String = NewProject()
                        Dim name As String = Path.Combine(AppPath, "copy" & Guid.NewGuid().ToString("N").Substring(0, 6))
                        ' The prototype is refused even when its overwrite would be accepted.
                        ChooseFile("Save as project", Path.Combine(AppPath, "prototype.prj"))
                        Session.Answer("Save", Sub(f) f.DialogResult = DialogResult.Yes)
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Execute(ID_FILE_SAVE_AS)
                        Assert.Equal(current, trueproject.Replace("\", "/"))
                        ChooseFile("Save as project", name & ".prj", 1)
                        Session.Answer("", Sub(f)
                                               DirectCast(f, MessageForm).opt3.Checked = True
                                               DirectCast(f, MessageForm).cmdYes.PerformClick()
                                           End Sub)
                        Session.Execute(ID_FILE_SAVE_AS)
                        Assert.Equal(CInt(GlobalEnums.AcadVersionSaveAs.Acad2013), CInt(gMessageFormAcadSaveAsFormat))
                        Assert.Equal(name, trueproject.Replace("\", "/"))
                        Assert.True(File.Exists(name & ".dwg"))
                        Assert.True(File.Exists(name & ".prj"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub OpenPrototypeMakesThePrototypeTheProject()
        Session.Run(Sub()
                        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
                        Session.Execute(ID_FILE_PROTOTYPE)
                        Assert.Equal(AppPath & "\prototype", trueproject)
                        NewProject()
                    End Sub)
    End Sub

    <Fact>
    Public Sub RecentProjectsReopenTheProjectBefore()
        Session.Run(Sub()
                        Dim first As String = NewProject()
                        Dim second As String = NewProject()
                        OpenProject(first)
                        OpenProject(second)
                        Assert.Equal("&2 " & first, ControlRecent(1).Caption)
                        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
                        Session.Execute(ID_FILE_RECENT2)
                        Assert.Equal(first, trueproject)
                        Assert.Equal("&1 " & first, ControlRecent(0).Caption)
                    End Sub)
    End Sub

    <Fact>
    Public Sub DeleteErasesTheChosenProjectsFiles()
        Session.Run(Sub()
                        Dim old As String = NewProject()
                        Dim current As String = NewProject()
                        ChooseFile("Delete project", Path.Combine(AppPath, "prototype.prj"))
                        ChooseFile("Delete project", old & ".prj")
                        Session.Answer("Warning!", Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Execute(ID_FILE_DELETE)
                        Assert.True(File.Exists(Path.Combine(AppPath, "prototype.prj")))
                        Assert.False(File.Exists(old & ".prj"))
                        Assert.False(File.Exists(old & ".rod"))
                        Assert.False(File.Exists(old & ".pip"))
                        Assert.True(File.Exists(current & ".prj"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub ResetOfTheDefaultProjectErasesItsFilesAndCopiesThePrototype()
        Session.Run(Sub()
                        Dim saved As String = project
                        Try
                            project = Path.Combine(AppPath, "reset" & Guid.NewGuid().ToString("N").Substring(0, 6))
                            File.WriteAllText(project & ".cl", "1 0 0 0")
                            File.WriteAllText(project & ".tco", "")
                            resetNONAMEMain()
                            Assert.False(File.Exists(project & ".cl"))
                            Assert.False(File.Exists(project & ".tco"))
                            Assert.Equal(File.ReadAllBytes(Path.Combine(AppPath, "prototype.rod")), File.ReadAllBytes(project & ".rod"))
                        Finally
                            project = saved
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub AddToZipPacksTheProjectThatExtractFromZipOpens()
        Session.Run(Sub()
                        Dim name As String = NewProject()
                        ' A folder named zip beside the project is the user's: packing leaves it as it was.
                        Dim kept As String = Path.Combine(AppPath, "zip", "keep.txt")
                        Directory.CreateDirectory(Path.GetDirectoryName(kept))
                        File.WriteAllText(kept, "kept")
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.OK)
                        Session.Execute(ID_FILE_ADD_TO_ZIP)
                        Assert.True(File.Exists(kept))
                        Directory.Delete(Path.GetDirectoryName(kept), True)
                        Dim other As String = Path.Combine(AppPath, "unzip")
                        Directory.CreateDirectory(other)
                        ' An archive named otherwise than its project: the project is the one .prj unpacked beside it.
                        File.Move(name & ".zip", Path.Combine(other, "x.zip"))
                        ChooseFile("Extract from zip", Path.Combine(other, "x.zip"))
                        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
                        Session.Execute(ID_FILE_EXTRACT_FROM_ZIP)
                        Assert.True(File.Exists(Path.Combine(other, Path.GetFileName(name) & ".prj")))
                        Assert.Equal(Path.Combine(other, Path.GetFileName(name)), trueproject.Replace("\", "/"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub PickHeightShowsTheSurfaceHeightAtThePickedPoint()
        Session.Run(Sub()
                        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        AcadStub.Input.Add(New Double() {25, 60, 0})
                        Session.Execute(ID_PICK_HEIGHT)
                        Assert.Equal("Height_T: 102.50", Global.Alrevan.My.MyProject.Forms.ew.sbStatusBar.Items(1).Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub RefreshAllWritesTheTopographyPointsThatExportToLandXmlAndIfc()
        Session.Run(Sub()
                        NewProject()
                        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
                        Session.Execute(ID_TOPOGRAPHY_CONTOURS)
                        Session.Panel(Of TcontoursA)().layer.PerformClick()
                        Session.Answer(AppVerName, Sub(f) f.DialogResult = DialogResult.Yes)
                        Session.Execute(ID_REFRESH_ALL)
                        Assert.Equal(5, File.ReadAllLines(Session.ProjectFile(".tco")).Count(Function(l) l.Trim() <> ""))
                        Dim xml As String = Path.Combine(AppPath, "surface.xml")
                        ChooseFile("", xml)
                        Session.Execute(ID_FILE_EXPORT_TO_LANDXML)
                        Assert.Contains("<Faces", File.ReadAllText(xml))
                        ' A sewer whose round manholes carry their sizes as the sections form stores them ("*100").
                        Session.Sql(".pip", "insert into pipes_list (pipes_id, pipes_name, pipes_type) values (2, 'SX', 0)")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_x, manholes_y, manholes_st, il_lt, diameter, size) values " &
                                        "(2, 'A1', 100, 100, 0, '103', 200, '*100'), (2, 'A2', 130, 140, 50, '102.5', 200, '*100'), (2, 'A3', 130, 200, 110, '102', 200, '*125')")
                        Session.Execute(ID_FILE_EXPORT_TO_IFC)
                        Dim ifc As String = Path.Combine(AppPath, "project.ifc")
                        ChooseFile("", ifc)
                        Session.Panel(Of ExportToIfc_frm)().cmdExport.PerformClick()
                        Assert.StartsWith("ISO-10303-21", File.ReadAllText(ifc))
                        Dim lines() As String = File.ReadAllLines(ifc)
                        Assert.Equal({3, 2}, {lines.Count(Function(l) l.Contains("'Manhole'")), lines.Count(Function(l) l.Contains("'Pipe segment'"))})
                    End Sub)
    End Sub

    <Fact>
    Public Sub RestoreOpensTheProjectBesideTheArchive()
        Session.Run(Sub()
                        ' The archiver (powerarc.exe) is not here: the archive's project is already beside it.
                        Dim name As String = NewProject()
                        NewProject()
                        File.WriteAllText(name & ".lha", "")
                        ChooseFile("Restore project", name & ".lha")
                        Session.Answer("Attention!", Sub(f) f.DialogResult = DialogResult.No)
                        Session.Execute(ID_FILE_RESTORE)
                        Assert.Equal(name, trueproject)
                    End Sub)
    End Sub

    ''' <summary>Collaborate (the popup of the IFC and LandXML exports) is not Restore: it asks for no archive.</summary>
    <Fact>
    Public Sub CollaborateAsksForNoArchiveToRestore()
        Session.Run(Sub()
                        Dim n As Integer = Session.Unanswered.Count
                        Session.Execute(ID_File_COLLABORATE)
                        Assert.Empty(Session.Unanswered.Skip(n))
                    End Sub)
    End Sub

    ''' <summary>File › Import asks for the LandXML file (the dialog left unanswered, nothing more happens).</summary>
    <Fact>
    Public Sub ImportAsksForTheLandXmlFile()
        Session.Run(Sub()
                        Dim n As Integer = Session.Unanswered.Count
                        Session.Execute(ID_FILE_IMPORT)
                        Assert.Equal({"Import from LandXML"}, Session.Unanswered.Skip(n))
                    End Sub)
    End Sub

    ''' <summary>Loading a LandXML centerline file keeps the roads list when a road after the first has its centerline.</summary>
    <Fact>
    Public Sub LoadingACenterLineFileKeepsTheRoadsList()
        Session.Run(Sub()
                        NewProject()
                        RoadsTests.NewRoad()
                        RoadsTests.Alignment("").okbutton.PerformClick()
                        Dim xml As String = Path.Combine(AppPath, "centerline.xml")
                        File.WriteAllText(xml, "<LandXML/>")
                        LandXml.LoadAlreVanXMLCenterLine(xml)
                        Assert.Equal(2, Session.Rows(".rod", "select road from roadslist").Count)
                    End Sub)
    End Sub

    ''' <summary>Loading a centerline file that is not XML says why it failed.</summary>
    <Fact>
    Public Sub LoadingACenterLineFileThatIsNotXmlSaysWhy()
        Session.Run(Sub()
                        NewProject()
                        Dim xml As String = Path.Combine(AppPath, "centerline.xml")
                        File.WriteAllText(xml, "not xml")
                        Dim n As Integer = Session.Unanswered.Count
                        LandXml.LoadAlreVanXMLCenterLine(xml)
                        Assert.Single(Session.Unanswered.Skip(n))
                    End Sub)
    End Sub

    ''' <summary>The points of a point list, read for LandXML, come back with success.</summary>
    <Fact>
    Public Sub PointsOfAPointListAreReadWithSuccess()
        Session.Run(Sub()
                        Dim points As New List(Of MyTopo.TDpoints) From {New MyTopo.TDpoints With {.name = "P1", .x = "100", .y = "200", .z = "10", .code = "5", .angle = "0"}}
                        Dim n() As String = Nothing, x() As Double = Nothing, y() As Double = Nothing, h() As Double = Nothing, c() As Single = Nothing, a() As Short = Nothing
                        Assert.True(LandXml.GetPointsFromPointList(points, n, x, y, h, c, a))
                        Assert.Equal({"P1", "100", "200", "10", "5"}, {n(0), CStr(x(0)), CStr(y(0)), CStr(h(0)), CStr(c(0))})
                    End Sub)
    End Sub

    <Fact>
    Public Sub ViewToolbarsStandardHidesAndShowsTheStandardBar()
        Session.Run(Sub()
                        Dim bar As XtremeCommandBars.CommandBar = Global.Alrevan.My.MyProject.Forms.ew.CommandBarsMain(2)
                        Dim shown As Boolean = bar.Visible
                        Session.Execute(ID_VIEW_TOOLBAR_STANDARD)
                        Assert.Equal(Not shown, bar.Visible)
                        Session.Execute(ID_VIEW_TOOLBAR_STANDARD)
                        Assert.Equal(shown, bar.Visible)
                    End Sub)
    End Sub

    <Fact>
    Public Sub SaveKeepsTheGivenNumberOfBackupVersions()
        Session.Run(Sub()
                        Dim name As String = Path.GetFileName(NewProject())
                        Dim backup As String = Path.Combine(AppPath, "backup" & name)
                        Directory.CreateDirectory(backup)
                        Dim p As GeneralParameters.Parameters
                        GlobalParams.generalParam.readparameters(p)
                        p.SaveBackupProject = True
                        p.SaveBackupPath = backup
                        p.SaveBackupVerNum = 2
                        GlobalParams.generalParam.writeparameters(p)
                        Session.Execute(ID_FILE_SAVE)
                        Assert.Equal({"1_" & name & ".zip"}, Directory.GetFiles(backup).Select(Function(f) Path.GetFileName(f)).ToArray())
                        Session.Execute(ID_FILE_SAVE)
                        Session.Execute(ID_FILE_SAVE)
                        Assert.Equal({"1_" & name & ".zip", "2_" & name & ".zip"}, Directory.GetFiles(backup).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
                        p.SaveBackupProject = False
                        GlobalParams.generalParam.writeparameters(p)
                    End Sub)
    End Sub
    ''' <summary>Refresh redraws only the layers marked as changed: the topography points' file is rewritten once its layer is marked.</summary>
    <Fact>
    Public Sub RefreshRewritesTheLayersMarkedAsChanged()
        Session.Run(Sub()
                        NewProject()
                        TopoTests.TopoPoints({0, 0, 100}, {100, 0, 110}, {100, 100, 110}, {0, 100, 100}, {50, 50, 105})
                        Dim tco As String = project & ".tco"
                        File.Delete(tco)
                        cil(LayersName("Topopointsnames")) = False
                        Session.Execute(ID_REFRESH)
                        Assert.False(File.Exists(tco))
                        cil(LayersName("Topopointsnames")) = True
                        Session.Execute(ID_REFRESH)
                        Assert.Equal(5, File.ReadAllLines(tco).Count(Function(l) l.Trim() <> ""))
                    End Sub)
    End Sub

    ''' <summary>A pipelines section layer changed in Layers control is still the project's when the project is opened again.</summary>
    <Fact>
    Public Sub OpenKeepsThePipelinesSectionLayersOfTheProject()
        Session.Run(Sub()
                        Dim name As String = NewProject()
                        Session.Answer(" Layers control", Sub(f)
                                           Dim form As LayersSettings_frm = DirectCast(f, LayersSettings_frm)
                                           form.cmbLayersGroup.SelectedIndex = 1
                                           Dim grid As SDFGrid.SDFlexGrid = form.LayersList
                                           Dim row As Integer = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.get_TextMatrix(r, 0) = "Data")
                                           grid.set_TextMatrix(row, 1, "PDATA")
                                           form.okbutton.PerformClick()
                                       End Sub)
                        Session.Execute(ID_LAYERSSETTINGS)
                        Session.Execute(ID_FILE_SAVE)
                        NewProject()
                        OpenProject(name)
                        Assert.Equal("PDATA", Session.Rows(".prj", "select DxfName from Layers where Id = 2 and Name = 'Data'").Single()(0))
                        Assert.Equal("PDATA", pipelinesLayersList("Data").DxfName)
                    End Sub)
    End Sub
End Class

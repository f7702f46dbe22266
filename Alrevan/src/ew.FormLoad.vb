' Builds the main window when it first loads. It prepares a scratch project from a prototype, then
' creates the menus, five toolbars and a bottom docking pane, passing captions through
' convertstring. It then shows, hides or disables entries according to the flags RoadVer, PipeVer,
' LiteVer, TrialVersionSurvey and DalmezaStyle. Later rules reach entries only by their 1-based
' position in a popup's Controls collection, so adding or reordering an Add call shifts those
' positions. After the interface is built, it reads the grid values from the project's .par file,
' applies general parameters and layer lists, resets zoom and undo state, and deletes leftover
' undo files. One error handler, steered by the stage number in i, repairs and retries the .par
' read, skips to the next undo deletion, or logs the error and resumes.
Option Strict Off
Option Explicit On
Imports XtremeDockingPane
Imports System.IO
Imports System.Reflection
Imports XtremeCommandBars
Imports XtremeSkinFramework
Partial Friend Class ew
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs once, top to bottom: startup helpers, skin, scratch project, menus, toolbars, saved
	''' layout, docking pane, title, then project data. Menus and toolbars must be filled before the
	''' position-based visibility rules run. The .par read and the undo cleanup come last, and their
	''' recovery paths in Er resume into labels placed among them.
	''' </summary>
	Private Sub ew_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' i is a stage marker read by the Er handler, not a loop counter: 2 for startup and
		' interface building, 1 for the .par read, 4 to 6 for the undo-file deletions, and 0 for
		' the remaining setup.
		Dim i As Short
		Dim gcommonDialog As Object
		' Every runtime error in the method jumps to Er, and every path there ends in a Resume, so
		' a failure never ends the Load event early.
		On Error GoTo Er
		' main1 and the background worker set-up run before AppVerEnum is read and before any menu
		' is built or any project file is touched.
		main1()
		AcadCommands.AcadCommnadsMode.InitAcadBackgroundWorker()
		' Only AppSystem.Regular gets the CC10 icon; every other AppVerEnum value falls through to
		' the zwcadcivil resource.
		If AppVerEnum = AppSystem.Regular Then
			Icon = My.Resources.CC10
		Else
			Icon = My.Resources.zwcadcivil
		End If

		' SkinFolder ends with a backslash, so the style file name is appended directly; the skin
		' is applied with the settings in NormalBlack2.ini.
		SkinFolder = AppPath & "\Styles\"
		SkinFrameworEw.LoadSkin(SkinFolder & "Vista.cjstyles", "NormalBlack2.ini")
		ProgressBar.Visible = False
		' The view-mode flags (window, dynamic, focus and pan), height picking and the pop-up flag
		' all start off.
		standWindow = False
		standDynamic = False
		standFocus = False
		standPan = False
		ewPickHeight = False
		AcadPopUp = False
		Dim objCmdBarCtlsAdd As Object
		' From here until the .par read, any error goes to case 2, which logs it and resumes at
		' the next statement, so one failed Add or file step does not stop the rest of the form
		' from loading.
		i = 2
		' When g_bStartingApplication is False the session works on a scratch project named NONAME
		' in the application folder, with project and trueproject equal. Otherwise project keeps
		' the value it already had.
		If g_bStartingApplication = False Then
			project = AppPath & "\" & "NONAME"
			trueproject = project
		End If
		checknonamefiles()
		' Dir returns an empty string when the prototype is missing. The message is only a
		' warning: FileCopy still runs, and if it fails the error goes to case 2, is logged, and
		' loading goes on.
		If Dir(AppPath & "\prototype.prj") = "" Then
			MsgBox("Prototype .prj Is corrupted. Please, Call To our support team.")
		End If
		' The target is the project path plus .prj, for example <AppPath>\NONAME.prj for a scratch
		' project.
		FileCopy(AppPath & "\prototype.prj", project & ".prj")

		Dim myGeneralParameters As GeneralParameters.Parameters
		GlobalParams.generalParam.readparameters(myGeneralParameters)
		Dim gp As GeneralParameters.Parameters
		GlobalParams.generalParam.readparameters(gp)
		' Language 3 gives IndexForResource a base of 1000, and any other language gives 100. The
		' Pipelines menu below raises it by one after each of its five items, so with language 3
		' it ends at 1005.
		If gp.lang = 3 Then IndexForResource = 1000 Else IndexForResource = 100
		CommandBarsMain.VisualTheme = 15
		GlobalFunctions.SetCommnandBarIconsSize(CommandBarsMain)

		' Top-level menus are popups with id 0, and their buttons carry numeric command ids. The
		' leading & makes the first character of the translated caption the access key.
		ControlFile = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("File", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 100, "&" & convertstring("New Project", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 101, "&" & convertstring("Open Project", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 106, "&" & convertstring("Open Prototype", gp.lang))
		Dim commandbarcontrolFF As XtremeCommandBars.CommandBarControl
		' commandbarcontrolFF holds whichever control should start a new group. Setting BeginGroup
		' after the next Add still applies to the held control, here Save Project, so the
		' separator appears above it and not above Save As.
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 102, "&" & convertstring("Save Project", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 103, "&" & convertstring("Save As Project", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 104, "&" & convertstring("Delete Project", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		' Collaborate is a nested popup: its two export buttons go into the popup's own
		' CommandBar, not into the File menu.
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XtremeCommandBars.XTPControlType.xtpControlPopup, 134, "&" & convertstring("Collaborate", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 135, "&" & convertstring("Export to IFC", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 136, "&" & convertstring("Export surface to LandXML", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 105, "&" & convertstring("Add To Zip", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 108, "&" & convertstring("Extract from Zip", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 114, "&" & convertstring("Layers control", gp.lang))
		ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 113, "&" & convertstring("Configuration", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1600, "&" & convertstring("License Settings", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		' Four recent-project slots with ids 1 to 4 and empty captions are added hidden and kept
		' in ControlRecent at indexes 0 to 3; the first one begins a group.
		ControlRecent(0) = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1, "")
		ControlRecent(0).Visible = False
		ControlRecent(1) = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 2, "")
		ControlRecent(1).Visible = False
		ControlRecent(2) = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 3, "")
		ControlRecent(2).Visible = False
		ControlRecent(3) = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 4, "")
		ControlRecent(3).Visible = False
		ControlRecent(0).BeginGroup = True
		' Counting the hidden slots and the Collaborate popup, Exit ends up at position 17 of the
		' File popup.
		commandbarcontrolFF = ControlFile.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 116, "&" & convertstring("Exit", gp.lang))
		commandbarcontrolFF.BeginGroup = True


		'*****************************************************************************
		'----------------------- 2. Create the Controls For The Menu Main --------------
		'*****************************************************************************
		ControlView = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("View", gp.lang))
		' deciderPopup is a shortcut to the Controls collection of whichever popup is being
		' filled; each menu section reassigns it before adding items.
		Dim deciderPopup As XtremeCommandBars.CommandBarControls
		deciderPopup = ControlView.CommandBar.Controls
		ControlViewToolBar = deciderPopup.Add(XTPControlType.xtpControlPopup, 0, "&Toolbars")
		ControlViewToolBar.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 200, "&" & convertstring("Standard", gp.lang))
		ControlViewToolBar.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 203, "&" & convertstring("Horizontal Alignment Tools", gp.lang))
		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlButton, 202, "&" & convertstring("Restore Layout", gp.lang))
		commandbarcontrolFF.BeginGroup = True
		' Position 2 of the Toolbars submenu is the Horizontal Alignment Tools entry. It starts
		' hidden, and after the layout load it is shown again only when RoadVer is True.
		ControlViewToolBar.CommandBar.Controls(2).Visible = False


		'-------------------------------------------- Main - Main Menu - Topography --------------------------------------------
		ControlTopo = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Topography", gp.lang))
		' Positions in each popup follow the Add order, counting from 1. The licence rules further
		' down address Topography, Design, Earthworks, General, Roads, Walls, Pipelines and
		' Geometry entries by these positions.
		deciderPopup = ControlTopo.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 300, "&" & convertstring("Coordinates", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 301, "&" & convertstring("Contours", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 302, "&" & convertstring("Planes", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 303, "&" & convertstring("Lines", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 304, "&" & convertstring("Codes", gp.lang))

		'-----------------------------------------Main - Main Menu - Design------------------------------------------------------
		ControlDesign = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Design", gp.lang))
		deciderPopup = ControlDesign.CommandBar.Controls

		deciderPopup.Add(XTPControlType.xtpControlButton, 400, "&" & convertstring("Coordinates", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 401, "&" & convertstring("Contours", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 402, "&" & convertstring("Planes", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 403, "&" & convertstring("Lines", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 404, "&" & convertstring("Section", gp.lang))
		' 3D View is added without the & prefix, so its caption gets no access-key marker.
		deciderPopup.Add(XTPControlType.xtpControlButton, 405, convertstring("3D View", gp.lang))

		'-----------------------------------------Main - Main Menu - Earthworks---------------------------------------------------

		ControlEarthworks = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Earthworks", gp.lang))
		deciderPopup = ControlEarthworks.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 500, "&" & convertstring("General", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 501, "&" & convertstring("Triangles", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 502, "&" & convertstring("Topo. Planes", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 503, "&" & convertstring("Design Planes", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 504, "&" & convertstring("Grid", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 505, "&" & convertstring("Contours", gp.lang))

		'-----------------------------------------Main - Main Menu - General---------------------------------------------------
		ControlGeneral = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("General", gp.lang))
		deciderPopup = ControlGeneral.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 600, "&" & convertstring("Caption", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 601, "&" & convertstring("Coordinates Frame", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 602, "&" & convertstring("Frames Maker", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 603, "&" & convertstring("Reservoir", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 604, "&" & convertstring("Project Parameters", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 605, "&" & convertstring("Filtering", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 606, "&" & convertstring("Poles Computations", gp.lang))

		'-----------------------------------------Main - Main Menu - Roads---------------------------------------------------
		ControlRoads = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Roads", gp.lang))
		deciderPopup = ControlRoads.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 700, "&" & convertstring("Roads List", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 701, "&" & convertstring("Horizontal Alignment", gp.lang))
		' Horizontal Alignment Tools is position 3 of the Roads popup. Its sixteen buttons use ids
		' 710 to 733, and the Horizontal Alignment toolbar repeats them with the same ids.
		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlPopup, 708, "&" & convertstring("Horizontal Alignment Tools", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 710, convertstring("Line_Line_Curve", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 711, convertstring("Line_Line_ReCurve", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 713, convertstring("Line_Line_Fit Cloto(Rad.)", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 714, convertstring("Line_Line_Fit Cloto(Len.)", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 715, convertstring("Line_Line_Fit ReCloto", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 712, convertstring("Line_Arc_Line_Fit Cloto", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 718, convertstring("Line_Arc_Line_Fit ReCloto", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 716, convertstring("Arc_Arc_Fit Tangent (Clo.) ", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 717, convertstring("Arc_Arc_Fit Tangent (Len.) ", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 719, convertstring("Arc_Point_Fit Tangent", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 721, convertstring("LineEdge_Line_Fit Arc", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 722, convertstring("LineEdge_Point_Fit Arc", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 723, convertstring("LineEdge_Raduis_Fit Arc", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 724, convertstring("Arc_Arc Fit Cloto", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 732, convertstring("Line_Arc Fit Cloto", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 733, convertstring("Connect Arc", gp.lang))

		' After the submenu, Roads positions run 4 Coordinates Computations, 5 Vertical Alignment,
		' 6 Cross Sections, 7 EarthWorks, 8 Extract and 9 Visibility. The licence rules hide or
		' disable position 3 and positions 5 to 8, and also 9 in the lite case.
		deciderPopup.Add(XTPControlType.xtpControlButton, 702, "&" & convertstring("Coordinates Computations", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 703, "&" & convertstring("Vertical Alignment", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 704, "&" & convertstring("Cross Sections", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 705, "&" & convertstring("EarthWorks", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 706, "&" & convertstring("Extract", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 726, "&" & convertstring("Visibility", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 730, "&" & convertstring("Bridges/Tunnels", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 761, "&" & convertstring("Junctions definition", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 731, "&" & convertstring("Roads Lots", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 734, "&" & convertstring("Culverts", gp.lang))
		'-----------------------------------------Main - Main Menu - Walls---------------------------------------------------
		ControlWalls = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Walls", gp.lang))
		deciderPopup = ControlWalls.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 800, "&" & convertstring("Walls List", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 801, "&" & convertstring("Horizontal Alignment", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 802, "&" & convertstring("Vertical Alignment", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 803, "&" & convertstring("Dimensions", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 804, "&" & convertstring("Quantities", gp.lang))

		'-----------------------------------------Main - Main Menu - Pipelines---------------------------------------------------
		ControlPipelines = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Pipelines", gp.lang))
		deciderPopup = ControlPipelines.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 900, "&" & convertstring("Pipelines List", gp.lang))
		' Only the Pipelines section changes IndexForResource; every other menu leaves it at its
		' base value.
		IndexForResource += 1
		deciderPopup.Add(XTPControlType.xtpControlButton, 901, "&" & convertstring("Layout", gp.lang))
		IndexForResource += 1
		deciderPopup.Add(XTPControlType.xtpControlButton, 902, "&" & convertstring("Crossings", gp.lang))
		IndexForResource += 1
		deciderPopup.Add(XTPControlType.xtpControlButton, 903, "&" & convertstring("Sections", gp.lang))
		IndexForResource += 1
		deciderPopup.Add(XTPControlType.xtpControlButton, 904, "&" & convertstring("Reports", gp.lang))
		IndexForResource += 1

		'-----------------------------------------Main - Main Menu - Geomentry---------------------------------------------------
		ControlGeomenry = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Geometry", gp.lang))
		deciderPopup = ControlGeomenry.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 1000, "&" & convertstring("Distomats Data", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1001, convertstring("Area", gp.lang))

		' Geometry mixes buttons with four popups (Arc, Distance, Intersections, Locate point).
		' Each popup counts as one position, so Geometry Parameters lands at position 12 and
		' Ladder Table at 13.
		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlPopup, 1029, "&" & convertstring("Arc", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1002, convertstring("Arc - Center + 1 Point", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1003, convertstring("Arc - 2 Points", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1004, convertstring("Arc - 3 Points", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1005, convertstring("Arc - 3 Outside Points", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1006, convertstring("Arc Segment", gp.lang))

		deciderPopup.Add(XTPControlType.xtpControlButton, 1007, convertstring("Continuous Distance", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1008, convertstring("Coordinates Transformation", gp.lang))

		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlPopup, 1031, "&" & convertstring("Distance", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1009, convertstring("Distance And Angle", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1010, convertstring("Distance And Azimuth", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1025, convertstring("Distance And Offset", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 10311, convertstring("Distance - 2 points And offset", gp.lang))


		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlPopup, 1028, "&" & convertstring("Intersections", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1011, convertstring("Intersection- 2 Distances", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1012, convertstring("Intersection- 2 Angles + Distance", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1013, convertstring("Intersection- 3 Angles", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1014, convertstring("Intersection- Line-Arc", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1015, convertstring("Intersection- Line-Line", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1024, convertstring("Offset Intersection", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1026, convertstring("Azimuth Distance Intersection", gp.lang))

		commandbarcontrolFF = deciderPopup.Add(XTPControlType.xtpControlPopup, 1030, "&" & convertstring("Locate point", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1016, convertstring("Locate Point On Line", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1017, convertstring("Locate Point by Azimuth", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1018, convertstring("Locate Point by Angle", gp.lang))
		commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 1023, convertstring("Coordinate Difference", gp.lang))

		deciderPopup.Add(XTPControlType.xtpControlButton, 1019, convertstring("Offset On Line", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1020, convertstring("Parallel Lines", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1021, convertstring("Tangents", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1022, convertstring("Geometry Parameters", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1027, convertstring("Ladder Table", gp.lang))

		'-----------------------------------------Main - Main Menu - Help---------------------------------------------------
		ControlHelp = CommandBarsMain.ActiveMenuBar.Controls.Add(XTPControlType.xtpControlPopup, 0, "&" & convertstring("Help", gp.lang))
		deciderPopup = ControlHelp.CommandBar.Controls
		deciderPopup.Add(XTPControlType.xtpControlButton, 1107, "&" & convertstring("User Manual", gp.lang))
		deciderPopup.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1103, "&" & convertstring("Installation Guide", gp.lang))
		deciderPopup.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1104, "&" & convertstring("Configuration Process", gp.lang))
		deciderPopup.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1105, "&" & convertstring("Newsletter", gp.lang))
		deciderPopup.Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1106, "&" & convertstring("FAQ", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1101, "&" & convertstring("Tutorials", gp.lang))
		deciderPopup.Add(XTPControlType.xtpControlButton, 1102, "&" & convertstring("About", gp.lang))
		' Only licences that are neither trial-survey nor lite pass this block. Without RoadVer,
		' the Walls menu and Roads positions 3 and 5 to 8 are hidden. Poles Computations (General
		' position 7) is always hidden here. With PipeVer but no RoadVer, Earthworks, Roads and
		' Geometry are hidden; without PipeVer, Pipelines is hidden.
		If (TrialVersionSurvey = False And LiteVer = False) Then

			' With RoadVer True the Roads and Walls entries stay as built.
			If RoadVer = True Then
			Else
				ControlWalls.Visible = False
				ControlRoads.CommandBar.Controls(3).Visible = False
				ControlRoads.CommandBar.Controls(5).Visible = False
				ControlRoads.CommandBar.Controls(6).Visible = False
				ControlRoads.CommandBar.Controls(7).Visible = False
				ControlRoads.CommandBar.Controls(8).Visible = False
			End If
			ControlGeneral.CommandBar.Controls(7).Visible = False
			If PipeVer = True Then
				If (RoadVer = True) = False Then
					ControlEarthworks.Visible = False
					ControlRoads.Visible = False
					ControlGeomenry.Visible = False
				End If
			Else
				ControlPipelines.Visible = False
			End If
		End If

		' The lite licence keeps the menus visible but disables entries by position: Topography 2
		' (Contours), all six Design entries, and Earthworks 1, 2, 4, 5 and 6, leaving Topo.
		' Planes. It also disables General 4, 5 and 7, Roads 3 and 5 to 9, every Walls and
		' Pipelines entry, and Geometry 12, Geometry Parameters.
		If LiteVer = True Then

			ControlTopo.CommandBar.Controls(2).Enabled = False
			ControlTopo.CommandBar.Controls(2).Enabled = False

			ControlDesign.CommandBar.Controls(1).Enabled = False
			ControlDesign.CommandBar.Controls(2).Enabled = False
			ControlDesign.CommandBar.Controls(3).Enabled = False
			ControlDesign.CommandBar.Controls(4).Enabled = False
			ControlDesign.CommandBar.Controls(5).Enabled = False
			ControlDesign.CommandBar.Controls(6).Enabled = False
			ControlGeneral.CommandBar.Controls(7).Enabled = False

			ControlEarthworks.CommandBar.Controls(1).Enabled = False
			ControlEarthworks.CommandBar.Controls(2).Enabled = False
			ControlEarthworks.CommandBar.Controls(4).Enabled = False
			ControlEarthworks.CommandBar.Controls(5).Enabled = False
			ControlEarthworks.CommandBar.Controls(6).Enabled = False

			ControlGeneral.CommandBar.Controls(4).Enabled = False
			ControlGeneral.CommandBar.Controls(5).Enabled = False

			ControlRoads.CommandBar.Controls(3).Enabled = False
			ControlRoads.CommandBar.Controls(5).Enabled = False
			ControlRoads.CommandBar.Controls(6).Enabled = False
			ControlRoads.CommandBar.Controls(7).Enabled = False
			ControlRoads.CommandBar.Controls(8).Enabled = False
			ControlRoads.CommandBar.Controls(9).Enabled = False

			ControlWalls.CommandBar.Controls(1).Enabled = False
			ControlWalls.CommandBar.Controls(2).Enabled = False
			ControlWalls.CommandBar.Controls(3).Enabled = False
			ControlWalls.CommandBar.Controls(4).Enabled = False
			ControlWalls.CommandBar.Controls(5).Enabled = False

			ControlPipelines.CommandBar.Controls(1).Enabled = False
			ControlPipelines.CommandBar.Controls(2).Enabled = False
			ControlPipelines.CommandBar.Controls(3).Enabled = False
			ControlPipelines.CommandBar.Controls(4).Enabled = False
			ControlPipelines.CommandBar.Controls(5).Enabled = False
			ControlGeomenry.CommandBar.Controls(12).Enabled = False
		End If
		' Trace: with RoadVer, PipeVer, LiteVer and TrialVersionSurvey all False, the block above
		' hides Walls and this check shows it again, so only the listed Roads entries stay hidden.
		If Not RoadVer And Not PipeVer And Not LiteVer Then
			ControlWalls.Visible = True
		End If

		'*****************************************************************************
		'----------------------- 3. Create The Toolbars ---------------------------------
		'*****************************************************************************
		'first Toolbar
		ToolBar = CommandBarsMain.Add("Standard", XTPBarPosition.xtpBarTop)
		' The Standard toolbar repeats the File menu ids 100, 101, 102, 114, 105, 108 and 113 and
		' the Help ids 1101 and 1107, so these toolbar buttons and menu items carry the same
		' command ids.
		With ToolBar.Controls
			.Add(XTPControlType.xtpControlButton, 100, "&" & convertstring("New", gp.lang))
			.Add(XTPControlType.xtpControlButton, 101, "&" & convertstring("Open", gp.lang))
			.Add(XTPControlType.xtpControlButton, 102, "&" & convertstring("Save", gp.lang))
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 118, "&" & convertstring("Refresh", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 117, "&" & convertstring("Refresh all", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			' A split button: id 131 belongs to the button itself, while its drop-down holds the
			' two rotate variants, 133 and 132.
			commandbarcontrolFF = .Add(XTPControlType.xtpControlSplitButtonPopup, 131, "&" & convertstring("Rotate points' blocks", gp.lang))
			commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 133, convertstring("Rotate by single line", gp.lang), Missing.Value, Missing.Value)
			commandbarcontrolFF.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 132, convertstring("Rotate by line at layer", gp.lang), Missing.Value, Missing.Value)
			commandbarcontrolFF.BeginGroup = True
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 119, "&" & convertstring("Pick height", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 114, "&" & convertstring("Layers control", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 105, convertstring("Add to Zip", gp.lang), Missing.Value, Missing.Value)
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 108, convertstring("Extract from Zip", gp.lang), Missing.Value, Missing.Value)
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 113, convertstring("Configuration", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 127, convertstring("Extract", gp.lang))
			commandbarcontrolFF.BeginGroup = True
			' The road combo, position 13 of the Standard toolbar, is created with a single item,
			' Road1, which is also set as its text. The combo members are reached by late binding
			' through Object, which Option Strict Off allows.
			commandbarcontrolFF = ToolBar.Controls.Add(XTPControlType.xtpControlComboBox, 128, "Roadlist", 12)
			commandbarcontrolFF.Width = 120
			CType(commandbarcontrolFF, Object).DropDownListStyle = True
			CType(commandbarcontrolFF, Object).AddItem("Road1")
			CType(commandbarcontrolFF, Object).Text = "Road1"
			commandbarcontrolFF = .Add(XTPControlType.xtpControlButton, 1101, convertstring("Tutorials", gp.lang))
			.Add(XTPControlType.xtpControlButton, 1107, convertstring("User Manual", gp.lang))
			' BeginGroup here applies to Tutorials, held from two Adds up, so the separator falls
			' between the road combo and the Help buttons.
			commandbarcontrolFF.BeginGroup = True
		End With

		' second Toolbar
		ToolBarRoad = CommandBarsMain.Add("Road_Vertical", XTPBarPosition.xtpBarTop)

		With ToolBarRoad.Controls
			.Add(XTPControlType.xtpControlButton, 1201, "&" & convertstring("Save project", gp.lang))
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1202, "&" & convertstring("Dxfout long section", gp.lang))
			objCmdBarCtlsAdd.BeginGroup = True
			.Add(XTPControlType.xtpControlButton, 1203, "&" & convertstring("Frames division", gp.lang))
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1205, "&" & convertstring("Zoom extents", gp.lang))
			objCmdBarCtlsAdd.BeginGroup = True
			' Ids 13 to 18 show both icon and caption, and each starts its own group, one button
			' per road line named in its caption.
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 13, convertstring("Center line", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 14, convertstring("existing G.L.", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 15, convertstring("Ditch left", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 16, convertstring("Ditch right", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 17, convertstring("Offset left", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 18, convertstring("Offset right", gp.lang))
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			ReadCOLOReS(ROADS.Color8)
			' The first test is true when all six colours are 0 or all six are 255, and it then
			' loads the whole default set. The per-colour tests after it replace any single value
			' that is 0 or 255. Example: RGL read as 0 with the rest nonzero skips this block, and
			' RGL alone becomes 16711680 before WriteColoreS saves the set.
			If (Not (ROADS.Color8.RCL = 0 And ROADS.Color8.RGL = 0 And ROADS.Color8.RLD = 0 And ROADS.Color8.RRD = 0 And ROADS.Color8.OFFL = 0 And ROADS.Color8.OFFR = 0) And Not (ROADS.Color8.RCL = 255 And ROADS.Color8.RGL = 255 And ROADS.Color8.RLD = 255 And ROADS.Color8.RRD = 255 And ROADS.Color8.OFFL = 255 And ROADS.Color8.OFFR = 255)) = False Then
				' the colors are not defined
				ROADS.Color8.RCL = 255
				ROADS.Color8.RGL = 16711680
				ROADS.Color8.RLD = 65280
				ROADS.Color8.RRD = ColorTranslator.ToOle(Color.Lime)
				ROADS.Color8.OFFL = ColorTranslator.ToOle(Color.Yellow)
				ROADS.Color8.OFFR = ColorTranslator.ToOle(Color.Magenta)
			End If
			If ROADS.Color8.RCL = 0 Or ROADS.Color8.RCL = 255 Then ROADS.Color8.RCL = 255
			If ROADS.Color8.RGL = 0 Or ROADS.Color8.RGL = 255 Then ROADS.Color8.RGL = 16711680
			If ROADS.Color8.RLD = 0 Or ROADS.Color8.RLD = 255 Then ROADS.Color8.RLD = 65280
			If ROADS.Color8.RRD = 0 Or ROADS.Color8.RRD = 255 Then ROADS.Color8.RRD = ColorTranslator.ToOle(Color.Lime)
			If ROADS.Color8.OFFL = 0 Or ROADS.Color8.OFFL = 255 Then ROADS.Color8.OFFL = ColorTranslator.ToOle(Color.Yellow)
			If ROADS.Color8.OFFR = 0 Or ROADS.Color8.OFFR = 255 Then ROADS.Color8.OFFR = ColorTranslator.ToOle(Color.Magenta)

			WriteColoreS(ROADS.Color8)
			' Counting the menu bar as item 1, the road toolbar is item 3 in creation order, so it
			' is hidden as soon as it is filled.
			CommandBarsMain.Item(3).Visible = False
		End With

		'third Toolbar
		'horizontal Alignments
		Dim ToolHorizontalAligment As Object
		' This toolbar is item 4 of the command bars. Its buttons reuse the sixteen ids of the
		' Roads submenu, written as Short literals with the S suffix.
		ToolHorizontalAligment = CommandBarsMain.Add("Horizontal Alignment", XTPBarPosition.xtpBarTop)

		With ToolHorizontalAligment.Controls
			.Add(XTPControlType.xtpControlButton, 710S, "&" & convertstring("Line_Line_Curve", gp.lang))
			.Add(XTPControlType.xtpControlButton, 711S, "&" & convertstring("Line_Line_ReCurve", gp.lang))
			.Add(XTPControlType.xtpControlButton, 713S, "&" & convertstring("Line_Line_Fit Cloto(Rad.)", gp.lang))
			.Add(XTPControlType.xtpControlButton, 714S, "&" & convertstring("Line_Line_Fit Cloto(Len.)", gp.lang))
			.Add(XTPControlType.xtpControlButton, 715S, "&" & convertstring("Line_Line_Fit ReCloto", gp.lang))
			.Add(XTPControlType.xtpControlButton, 712S, "&" & convertstring("Line_Arc_Line_Fit Cloto", gp.lang))
			.Add(XTPControlType.xtpControlButton, 718S, "&" & convertstring("Line_Arc_Line_Fit ReCloto", gp.lang))
			.Add(XTPControlType.xtpControlButton, 716S, "&" & convertstring("Arc_Arc_Fit Tangent (Clo.)", gp.lang))
			.Add(XTPControlType.xtpControlButton, 717S, "&" & convertstring("Arc_Arc_Fit Tangent (Len.)", gp.lang))
			.Add(XTPControlType.xtpControlButton, 719S, "&" & convertstring("Arc_Point_Fit Tangent", gp.lang))
			.Add(XTPControlType.xtpControlButton, 721S, "&" & convertstring("LineEdge_Line Fit Arc", gp.lang))
			.Add(XTPControlType.xtpControlButton, 722S, "&" & convertstring("LineEdge_Point Fit Arc", gp.lang))
			.Add(XTPControlType.xtpControlButton, 723S, "&" & convertstring("LineEdge_Radius Fit Arc", gp.lang))
			.Add(XTPControlType.xtpControlButton, 724S, "&" & convertstring("Arc_Arc Fit Cloto", gp.lang))
			.Add(XTPControlType.xtpControlButton, 732S, "&" & convertstring("Line_Arc Fit Cloto", gp.lang))
			.Add(XTPControlType.xtpControlButton, 733S, "&" & convertstring("Connect Arc", gp.lang))
		End With


		'*****************************************************************************
		'----------------------- 4. Create the Toolbar for  Walls ----------------------
		'*****************************************************************************
		ToolWallsVertical = CommandBarsMain.Add("Walls Vertical Aligment", XTPBarPosition.xtpBarTop)

		With ToolWallsVertical.Controls
			' The Walls toolbar, item 5, reuses ids 1201 and 1205 from the road toolbar. Its first
			' three buttons have empty captions and show their purpose only through tooltips.
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1201, "")
			objCmdBarCtlsAdd.ToolTipText = "Save Project"
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1500, "")
			objCmdBarCtlsAdd.ToolTipText = "DXF"
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1205, "")
			objCmdBarCtlsAdd.ToolTipText = "Zoome Xtents"
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1501, "Existing G.L.")
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1502, "Designed G.L.")
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1503, "Wall level")
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1504, "Road level")
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd.BeginGroup = True
		End With

		'*****************************************************************************
		'----------------------- 5. Create the Toolbar for Pipes ------------------------
		'*****************************************************************************
		ToolPipes = CommandBarsMain.Add("Pipes vertical", XTPBarPosition.xtpBarTop)

		With ToolPipes.Controls
			' The Pipes toolbar, item 6, has its own ids 1231 to 1233 and is hidden right after it
			' is filled.
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1231, "")
			objCmdBarCtlsAdd.ToolTipText = "Save Project"
			objCmdBarCtlsAdd.Style = XTPButtonStyle.xtpButtonIconAndCaption
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1232, "")
			objCmdBarCtlsAdd.ToolTipText = "Print"
			objCmdBarCtlsAdd = .Add(XTPControlType.xtpControlButton, 1233, "")
			objCmdBarCtlsAdd.ToolTipText = "DXF"
			objCmdBarCtlsAdd.BeginGroup = True
			CommandBarsMain.Item(6).Visible = False
		End With

		' ****************************************************
		'----------------------- Activate the MenuBar Bar ------------------------
		' **************************************************
		CommandBarsMain.ActiveMenuBar.EnableDocking(XTPToolBarFlags.xtpFlagStretched)
		' The menu bar is made to dock stretched across the frame, and all bars share the icons of
		' ImageListMain.
		CommandBarsMain.Icons = ImageListMain.Icons

		CommandBarsMain.Item(4).Position = XTPBarPosition.xtpBarTop

		' The docking panes are linked to the command bars before the saved layout is loaded.
		' LoadCommandBars restores the stored bar layout, which can change positions and
		' visibility set earlier. That is why items 3, 4 and 5 and the Toolbars entry are set
		' again right after it.
		DockingPaneManager.SetCommandBars(CommandBarsMain.GetDispatch)
		CommandBarsMain.LoadCommandBars("AlreVan", "AlreVan2004", "Layout")

		' Item 4, the Horizontal Alignment toolbar, and its Toolbars menu entry follow RoadVer.
		' Items 5 (Walls) and 3 (road) are always hidden at this point.
		If RoadVer = False Then
			ControlViewToolBar.CommandBar.Controls(2).Visible = False
			CommandBarsMain.Item(4).Visible = False
		Else
			ControlViewToolBar.CommandBar.Controls(2).Visible = True
			CommandBarsMain.Item(4).Visible = True
		End If
		CommandBarsMain.Item(5).Visible = False
		CommandBarsMain.Item(3).Visible = False

		' project and trueproject are set to the NONAME path again under the same condition, so
		' the title and the .par read below use it.
		If g_bStartingApplication = False Then
			project = AppPath & "\" & "NONAME"
			trueproject = project
		End If

		'*****************************************************************************
		'----------------------- 6. DockingPan---------------------------------------------
		'*****************************************************************************
		' create docking panes
		If DalmezaStyle = False Then
			' The topography surface form is created and initialised for the topography surface
			' type, and its window handle is stored in GlobalPanesHandleBottom as a 32-bit
			' integer. Show followed at once by Hide leaves the form created but not visible.
			surfaceFrm = New TopographySurface_frm()
			surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
			GlobalPanesHandleBottom = surfaceFrm.Handle.ToInt32()
			surfaceFrm.Show()
			surfaceFrm.Hide()
			' Pane id 1 docks at the bottom with width 200 and the height held in
			' GlobalParams.panesBottomHeight. It gets its theme, translated title and non-hideable
			' option in the statements that follow.
			PanesBottom = DockingPaneManager.CreatePane(1, 200, GlobalParams.panesBottomHeight, DockingDirection.DockBottomOf, Nothing)
			DockingPaneGlobalSettings = New XtremeDockingPane.DockingPaneGlobalSettingsClass()
			DockingPaneGlobalSettings.ResourceImages.LoadFromFile(AppPath & "\Styles\VisualStudio2015.dll", "VisualStudio2015Dark.ini")
			DockingPaneManager.VisualTheme = 21
			PanesBottom.Title = convertstring("Topography coordinates", gp.lang)
			PanesBottom.Options = PaneOptions.PaneNoHideable
			' The caption height is 1.9 times the pane font height, rounded by CInt: a font height
			' of 13 gives 24.7, stored as 25.
			GlobalParams.captionPanelHeight = CInt(DockingPaneManager.Font.Height * 1.9)
		End If
		On Error GoTo Er

		Dim mytitle As String
		' Trace: TrialVersion True, RoadVer and PipeVer False and LiteVer True give AppVerName & "
		' (Trial version)\Survey- " & project. RoadVer together with PipeVer takes precedence over
		' every other flag.
		If TrialVersion = True Then mytitle = " (Trial version)" Else mytitle = ""
		If RoadVer = True And PipeVer = True Then
			Text = AppVerName & mytitle & "\Full Package- " & project
		Else
			If RoadVer = True Then
				Text = AppVerName & mytitle & "\Roads- " & project
			Else
				If PipeVer = True Then
					Text = AppVerName & mytitle & "\Pipes- " & project
				Else
					If LiteVer = True Then
						Text = AppVerName & mytitle & "\Survey- " & project
					Else
						Text = AppVerName & mytitle & "\Standard- " & project
					End If
				End If
			End If
		End If
		' The Dalmeza style disables most design menus and toolbar buttons by position, and
		' replaces the title set above. In the Standard toolbar, 4 to 8 run from Refresh to Layers
		' control, 10 is Extract from Zip, 12 is Extract and 13 is the road combo.
		If DalmezaStyle = True Then
			' View position 1 is the Toolbars popup, so in this style the toolbars cannot be
			' toggled from the menu.
			ControlView.CommandBar.Controls(1).Visible = False
			ControlTopo.Enabled = False
			ControlDesign.Enabled = False
			ControlEarthworks.Enabled = False
			' General positions 2 to 6 run from Coordinates Frame to Filtering; Caption and Poles
			' Computations stay as they were.
			ControlGeneral.CommandBar.Controls(2).Enabled = False
			ControlGeneral.CommandBar.Controls(3).Enabled = False
			ControlGeneral.CommandBar.Controls(4).Enabled = False
			ControlGeneral.CommandBar.Controls(5).Enabled = False
			ControlGeneral.CommandBar.Controls(6).Enabled = False
			ControlRoads.Enabled = False
			ControlWalls.Enabled = False
			' Pipelines positions 1 to 3 are Pipelines List, Layout and Crossings; Sections and
			' Reports stay enabled.
			ControlPipelines.CommandBar.Controls(1).Enabled = False
			ControlPipelines.CommandBar.Controls(2).Enabled = False
			ControlPipelines.CommandBar.Controls(3).Enabled = False
			ControlGeomenry.Enabled = False
			If gcommonDialog IsNot Nothing Then gcommonDialog.Enabled = False
			ToolBar.Controls(4).Enabled = False
			ToolBar.Controls(5).Enabled = False
			ToolBar.Controls(6).Enabled = False
			ToolBar.Controls(7).Enabled = False
			ToolBar.Controls(8).Enabled = False
			ToolBar.Controls(10).Enabled = False
			ToolBar.Controls(12).Enabled = False
			ToolBar.Controls(13).Enabled = False

			CommandBarsMain.Item(4).Visible = False
			Text = AppVerName & "(Dalmeza) - " & project
			sbStatusBar.Visible = False
			' Counting the Collaborate popup as position 7, File positions 8 and 10 are Add To Zip
			' and Layers control.
			ControlFile.CommandBar.Controls(8).Enabled = False
			ControlFile.CommandBar.Controls(10).Enabled = False
			ControlHelp.Enabled = False
		End If

		FileClose(10) : FileClose(11)
		' Setting i to 1 before file number 1 is closed and reopened sends any failure in this
		' group to case 1.
		i = 1
		FileClose(1)
9:		FileOpen(1, project & ".par", OpenMode.Input)
		' The values are read in this fixed order: di, dj, Nx, ny, lx, ly, lh. A file that opens
		' but holds fewer than seven values fails on one of these reads and, through case 1, is
		' also overwritten, losing what it held.
		Input(1, di)
		Input(1, dj)
		Input(1, Nx)
		Input(1, ny)
		Input(1, lx)
		Input(1, ly)
		Input(1, lh)
		FileClose(1)
		' Back at stage 2, errors in the parameter handling below are logged twice, once by case 2
		' and once by the general line, and then skipped.
		i = 2
		GlobalParams.generalParam.readparameters(myGeneralParameters)
		FillSystemScale()
		' The licence flags override the stored use value and save it: LiteVer writes gpuse 1 and
		' Pipe1Ver writes gpuse 2. If both are set, the second write wins and 2 is stored.
		If LiteVer Then
			myGeneralParameters.gpuse = 1
			GlobalParams.generalParam.writeparameters(myGeneralParameters)
		End If
		If Pipe1Ver Then
			myGeneralParameters.gpuse = 2
			GlobalParams.generalParam.writeparameters(myGeneralParameters)
		End If
		' Angle units and the automatic counter setting come from the freshly read parameters.
		' globalcounter takes the starting value fromc only when automatic counting is off;
		' otherwise it keeps its current value.
		angleunits = myGeneralParameters.gunits
		globalauto = myGeneralParameters.Autoc
		If Not globalauto Then globalcounter = myGeneralParameters.fromc
		' Stage 0 matches no case, so failures from here to the undo cleanup take the general log
		' line and resume at the next statement.
		i = 0
		LayersSettings.GetGlobalLayers(project, globalLayersList, pipelinesLayersList, layersNamesGlobal, AlreVanLayersNames, layersScaleIndex, isLayerOn, LayersName, GlobalParams.PrototypeLayersNum, LayersNum, True)
		fillfileslist()
		initborders()
		' Zoom factors start at 1 and both undo counters at 0, in step with the undo files deleted
		' next.
		zoomsf = 1
		zoomse = 1
		tundoc = 0
		dundoc = 0
		Dim dxx As Object = 0
		' Kill raises an error when its file is absent, and the handler resumes at the next label,
		' so all three deletions are tried. Trace: a missing tundo gives an error with i 4, Resume
		' 8 runs the dundo deletion with i 5, and a missing disundo resumes at label 6.
		i = 4 : Kill(AppPath & "\tundo")
8:		i = 5 : Kill(AppPath & "\dundo")
7:		i = 6 : Kill(AppPath & "\disundo")
6:
		' The parameters are read once more, after the possible writes above, and their angle
		' units also set DegreesDistomat.
		Dim myGeneralParam As GeneralParameters.Parameters
		GlobalParams.generalParam.readparameters(myGeneralParam)
		DegreesDistomat = myGeneralParam.gunits
		' main2 receives the form itself and runs last; Exit Sub keeps a normal completion from
		' falling into Er.
		main2(Me)
		Logger.LogInfo("Finish  Loading AlreVan")
		Exit Sub
Er:
		' The stage in i picks the recovery. Cases 1, 4, 5 and 6 resume at a label and never reach
		' the log line below. Case 2 logs its own message first, and any other stage goes straight
		' to the general log line.
		Select Case i
			' A missing or unreadable .par file is replaced with seven zeros, one for each value
			' read below. Resume then restarts the read at the line label 9.
			Case 1
				FileClose(1)
				FileOpen(1, project & ".par", OpenMode.Output)
				PrintLine(1, "0,0,0,0,0,0,0")
				FileClose(1)
				Logger.LogInfo("ew error case 1 = " & Err.Description)
				Resume 9
			Case 2
				Logger.LogInfo("Ew load problem with noname files err =" & Err.Description)
			Case 4
				' Each undo-file case resumes at the label of the following deletion, and the last
				' resumes at label 6, just past the deletions.
				Resume 8
			Case 5
				Resume 7
			Case 6
				Resume 6
			Case Else
		End Select
		Logger.LogInfo("ew error  = " & Err.Description)

		' Execution continues with the statement after the one that failed, so a failed menu Add
		' or parameter step is skipped, not retried.
		Resume Next
	End Sub
End Class

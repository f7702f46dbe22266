''' <summary>
''' Holds the drawing defaults record and reads and writes it as XML in one fixed prototype file.
''' Both methods use the same path, so a value written here is the value the next read picks up.
''' </summary>
Public Class GeneralParameters
    ''' <summary>The wizard's working folder (C:\NewTemp on Windows), a temp folder on every system.</summary>
    Public Shared ReadOnly NewTemp As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "NewTemp")
    ''' <summary>The settings file the methods read and write: the wizard's NewTemp\prototype.pr1 unless the program names another (006: its project's .pr1).</summary>
    Public SettingsFile As Func(Of String) = Function() System.IO.Path.Combine(NewTemp, "prototype.pr1")

    ''' <summary>
    ''' Every field is public, so XmlSerializer writes each one as an element named after the field.
    ''' If a field is renamed or removed, older files no longer fill it: unknown elements are
    ''' skipped, and fields with no element keep their default of 0, False or Nothing. The
    ''' Serializable attribute plays no part in the XML format.
    ''' </summary>
    <Serializable()> Public Structure Parameters
        Dim tpn As Short
        Dim tpe As Short
        Dim tpc As Short
        Dim tcst As Short
        Dim tci As Single
        Dim tce As Short
        Dim tcsc As Short
        Dim tcb As Short
        Dim dpn As Short
        Dim dpe As Short
        Dim dpc As Short
        Dim dcucg As Short
        Dim dcst As Short
        Dim dci As Single
        Dim dce As Short
        Dim dcsc As Short
        Dim dcb As Short
        Dim eci As Single
        Dim ece As Short
        Dim ecd5 As Short
        Dim ecd10 As Short
        Dim ecb As Short
        Dim gpuse As Short
        Dim gunits As Short
        Dim ewgrx As Single
        Dim ewgry As Single
        Dim ewgrde As Short
        Dim ewgrte As Short
        Dim ewgrhi As Short
        Dim ewgnx As Single
        Dim ewgny As Single
        Dim ewgnfg As Short
        Dim ewgnta As Short
        Dim ewgnvo As Short
        Dim ewgnde As Short
        Dim ewgnte As Short
        Dim ewgnhi As Short
        Dim genbor As Short
        Dim gencros As Short
        Dim sdibb As Short
        Dim sturn As Short
        Dim ssteps As Single
        Dim talfa As Double
        Dim tx As Double
        Dim Ty As Double
        Dim tx1 As Double
        Dim ty1 As Double
        Dim di As Short
        Dim dj As Short
        Dim Dunits As Short
        Dim dxy As Short
        Dim dsts As Short
        Dim dste As Short
        Dim dhes As Short
        Dim dhee As Short
        Dim dnos As Short
        Dim dnoe As Short
        Dim DHS As Short
        Dim DHE As Short
        Dim dvs As Short
        Dim dve As Short
        Dim ddis As Short
        Dim ddie As Short
        Dim dprs As Short
        Dim dpre As Short
        Dim dxf As Short
        Dim ASCI As Short
        Dim TShrink As Short
        Dim Dshrink As Short
        Dim Sslopes As Short
        Dim Tpcr As Short
        Dim Dpcr As Short
        Dim Tnf As Short
        Dim Dnf As Short
        Dim Enf As Short
        Dim Alert As Short
        ''' <summary>
        ''' VBFixedArray gives the upper bound, not the count. A bound of 6 means indices 0 to 6,
        ''' which is seven entries. The attribute does not create the array; the field stays Nothing
        ''' until Initialize or a read fills it.
        ''' </summary>
        <VBFixedArray(6)> Dim ewp() As Short
        Dim ewgnba As Short
        Dim ewgntba As Short
        Dim Dpba As Short
        ''' <summary>
        ''' Tcla and Dcla use the contourslayertype nested in this class, with five entries each
        ''' (bounds 0 to 4). That type is separate from the one of the same name in Module1, so a
        ''' value of one cannot be assigned to the other.
        ''' </summary>
        <VBFixedArray(4)> Dim Tcla() As contourslayertype
        <VBFixedArray(4)> Dim Dcla() As contourslayertype
        Dim Autoc As Short
        Dim fromc As Integer
        Dim ewgrba As Short
        Dim ewgrtba As Short
        Dim xst As Short
        Dim xend As Short
        Dim yst As Short
        Dim yend As Short
        Dim hest As Short
        Dim heend As Short
        Dim nost As Short
        Dim noend As Short
        Dim Tewdesign As Short
        Dim Tewbarracks As Short
        Dim Tewtopo As Short
        Dim Tewtbarracks As Short
        Dim Tewintervals As Short
        Dim lang As Short
        ''' <summary>The values of lang that 006 names (3 Spanish).</summary>
        Public Enum Language As Short
            Spanish = 3
        End Enum
        <VBFixedArray(4)> Dim Televations() As Short
        <VBFixedArray(4)> Dim Delevations() As Short
        Dim only As Short
        <VBFixedArray(6)> Dim ewpT() As Short
        Dim sst As Short
        Dim send As Short
        Dim DCs As Short
        Dim dcen As Short
        ''' <summary>
        ''' XmlSerializer leaves out a String field that is Nothing, and reading such a file leaves
        ''' it Nothing again. Code reading these fields must allow for Nothing.
        ''' </summary>
        Dim coordinates As String
        Dim distomat As String
        Dim projects As String
        Dim frames As Short
        Dim com1 As Short
        Dim com2 As Short
        Dim com3 As Short
        Dim com4 As Short
        Dim com5 As Short
        Dim acad14 As Short
        Dim mindis As Single
        Dim Tpba As Short
        Dim Device1 As Short
        Dim attach As Short
        Dim FontSize As Short
        Dim Trides As Short 'r designated for design road in topo info
        Dim Tritopo As Short 'r designated for topo info
        Dim Trihi As Short 'r designated for existing/struct road
        Dim Tridesba As Short 'r designated for  design  borrow area road in topo/design
        Dim Tritopoba As Short 'r designated for topo/borrow area road in design
        Dim DbRoadIndex As Short 'r for design block
        Dim Tpcode As Short
        Dim Dpcode As Short
        Dim Tpformat As Short
        Dim Dpformat As Short
        Dim Gvolumes As Short
        Dim gbsfirstX As Double
        Dim gbsfirstY As Double
        Dim gbssecondX As Double
        Dim gbssecondY As Double
        Dim gecornerX As Double
        Dim gecornerY As Double
        Dim CurrentRoad1 As Short
        Dim Tpoformat As Short
        Dim Dpoformat As Short
        Dim ScaP As Single
        Dim SchP As Single
        Dim ScaPc As Single
        Dim SchPc As Single
        Dim RoadL As Short 'R all layers either road number->center line or road name including text
        Dim RoadC As Short 'R layer=road ,color=number
        Dim RoadA As Short 'R no of road/alignment
        Dim IPCounter As Short 'R for initilazing the mailbox of the current layer(for roads->IP,CS,ES,EC,SC)
        Dim ScaC As Single 'R scale for the convergency lines which connect between road name to the road mailboxec
        Dim SchC As Single 'R height for the road name
        Dim SectR1 As Short
        Dim SectR2 As Short
        Dim SectR3 As Short
        Dim SectR4 As Short
        Dim SectR5 As Short
        Dim SectR6 As Short
        Dim SectR7 As Short
        Dim SectR8 As Short
        Dim SectR9 As Short
        Dim SectR10 As Short
        Dim SectR11 As Short
        Dim SectR111 As Short
        Dim SectR12 As Short
        Dim SectR13 As Short
        Dim SectR14 As Short
        Dim SectR141 As Short
        Dim RT2 As Short
        Dim RptStructure As Short
        Dim r1 As Single ' R distance for the first section of the axis
        Dim l1 As Single
        Dim start1 As Single
        Dim BSdist As Short
        Dim BSdistM As Single
        Dim secondBS As Short
        Dim SBSangU As String
        Dim SBSdist As Short
        Dim SBSdistM As Single
        Dim roadcounter As Short
        Dim Val5 As Short
        Dim Rintervals As Single
        Dim Rtype As Short
        Dim Rmaxl As Single
        Dim Rminl As Single
        Dim Rsteps As Single
        Dim Rsafe As Single
        Dim Lsafe As Single
        Dim CoordPre As String
        Dim EdgPre As String
        Dim labelset As String
        Dim Tmil As Single
        Dim Dmil As Single
        Dim Tubd As Short
        Dim Dubd As Short
        Dim MNcount As Short
        Dim Pipescounter As Short
        Dim DesOrE As Short
        ''' <summary>
        ''' Reserv, ReservCont and ReservCont1 are byte arrays of 61, 61 and 301 entries under the
        ''' same upper-bound rule. The ReDim sizes in Initialize must stay in step with these
        ''' attributes.
        ''' </summary>
        <VBFixedArray(60)> Dim Reserv() As Byte
        Dim ScaTA As Single
        Dim Include11 As Short
        Dim Horz11 As Short
        Dim Purgeall As Short
        Dim DoNotReverselabeL As Short
        Dim DXF_2D As Short
        Dim Converted_from_old As Boolean
        Dim Keep As Boolean
        Dim Tmillim As Short
        Dim Dmillim As Short
        <VBFixedArray(60)> Dim ReservCont() As Byte
        Dim Show_Water_flags As Boolean
        Dim RedrawLines_OnRefresh As Boolean
        Dim Slopes_precision As Short
        Dim Use_Blocks As Short
        Dim Default_BlockIndex As Short
        Dim ScaPip As Single
        Dim SchPip As Single
        Dim Format2 As Short 'R  metric or imperial
        Dim Scut As Single 'R scale of cuts etc
        Dim Sfill As Single 'R scale of fills etc
        Dim DistCro As Single 'R distance between crossections
        Dim STRIP As Short 'R stripping for obliterating--no longer used other than as flag for table type

        'variables holding the variables that used in the selecting of 4 layers...BECAUSE ONLY 4 STRING CAN BE PASSED TO LISP DESDIA*
        Dim VolT As Short 'R/W= holds either 1 or 2----1?==> table with the volume of cut/fill between intervals 2?(minimum:no previous layers,so distinguish between 1 and 2)==> volume of cut/fill between layers

        Dim Step1 As Short 'hold the step in consecutive layers process and symbol type in areas

        'R/W= holds 0 or 1===> determine if attach table was selected of not
        Dim Attach6 As Short

        'holds the minimum interval of the current layers
        Dim Each1 As Short

        'holds the maximum interval of the current layers
        Dim EaCH2 As Short

        'flag for attach or detach table...1==>attacht 2==>detach
        Dim Framemode As Short
        <VBFixedArray(300)> Dim ReservCont1() As Byte
        Dim TypicIndex As Short
        Dim CurrentRoad5 As Short 'R current road
        Dim FrameOffSet As Single 'R frame offset
        Dim Resolut As Single 'R resolution (normally 25)<original>
        Dim PaperSize As Short 'pentafilo
        Dim PaperSizeSec As Short 'pentafilo
        Dim TBorder As Short 'R margins on top side
        Dim DBorder As Short ' R margins on bottom side
        Dim Typeshow As Short 'R flag type of frame<original>
        Dim Smoothlevel As Short 'R smoothing level<original>
        ''' <summary>
        ''' stat has eight entries, indices 0 to 7.
        ''' </summary>
        <VBFixedArray(7)> Dim stat() As Short 'R array for the percent statistic screen
        Dim CheckDrop As Boolean 'R flag for the drop inc-ex cover area
        Dim Left55 As Single 'R coordinate of left edge of zoom screen
        Dim Right55 As Single 'R coordinate of right edge of zoom screen
        Dim CheckCross As Boolean 'R flag for the cross inc-ex
        Dim Ld As Short 'R number of coordinate /4 or 8
        Dim rd As Short 'r x4 for the string ld 1 exex or 2 inex
        Dim IsEwAccurateSystem As Short 'R switch between EW accurate and ew
        Dim WallIndex As Short 'R for devotions
        Dim TriOnly As Short 'R flag of just distributing triangles (without devotion)
        Dim DTriOnly As Short 'r for designs "
        Dim DistanceReshet As Short 'R distance between the meshes'r
        Dim BestElevation As Short 'r flag of exact or nut exact "elevation
        Dim XyFlag As Short 'R xy 0,1 coord type
        Dim ShowSlopes As Short 'R show slopes
        Dim ACCUR As Short 'R illustration accuracy
        Dim Vir As Short 'R virtical cross for assomin
        Dim GlScale As Short 'R scale biging between 2 side of crossection
        Dim TimeDate As Integer 'R for the saving of time of drawing creation.
        Dim WorkTime As Integer 'R for the working time
        Dim dx As Single 'r for a distance
        Dim Prtial1 As Short
        Dim ShowCenSlopes As Short
        Dim AutoVirtical As Short 'r for Auto virtical feature
        Dim Check1 As Short
        Dim Check2 As Short
        Dim UncheckDatumParam As Short
        Dim HeightVerParam As Single
        Dim LongVerParam As Single
        Dim StartFormat1 As Single
        Dim StartFormat2 As String
        Dim StartFormat22 As String
        Dim DiplayEntire As Short
        Dim ArrDxf As Short
        Dim IncludeAreas As Short
        Dim DbWallIndex As Short 'r for design block of walll
        Dim CurrentWall As Short 'r current Wall
        Dim IPWallCounter As Short 'R for initilazing the mailbox of the current wall(for roads->IP,CS,ES,EC,SC)
        Dim WallCounter As Short 'n of walls
        Dim DistCroFeet As Single 'R distance feet between crossections 500,100,25
        Dim MetricSystem As Short 'm/s
        Dim StartFormat2Feet As String
        Dim StartFormat22Feet As String
        Dim Step1Feet As Short
        Dim D2 As Short
        Dim D3 As Short
        Dim DispTan As Short
        Dim Long_Coordinate As Boolean
        Dim GasE As Short
        Dim GasC As Short
        Dim GasH As Short
        Dim IPBlockMOde As Boolean
        Dim ShowOnlyCoor As Boolean
        Dim OutSideLayout As Boolean
        Dim LayINTERVAL As Short
        Dim PipeWidth As Single
        Dim DontGetTAll As Short
        Dim WS_EveryIntervals As Single
        Dim WS_EveryDivions As Single


        'r holding  the topo blocks mode,

        Dim Topo_Blocks_Mode As Boolean
        'r holding the scale of the comparison grid
        Dim ScaCCopm As Single
        'r Maximum allowed distance from wall to Half Road
        Dim MaxRoadWallDist As Single

        'r Layers of 2000 m Interval Horizontal Grid
        Dim LayINTERVAL2 As Boolean
        'r area of searching a wall 5 meters
        Dim SearchRange As Single
        'r format field layer number
        Dim FormatWall As Short
        'r flag for automatic steps
        Dim AutoSteps As Short

        'r Scale of walls levels
        Dim ScaWalls As Single


        'r wall vertical length         
        Dim WallVerticalLength As Single

        'r wall vertical height
        Dim WallVerticalHeight As Single

        Dim GasShowEdges As Boolean

        Dim UnlockWallsDatum As Boolean

        Dim RoadTextPos As Short

        Dim CrossSlopStrip As Boolean

        Dim Wall2AutoPrefix As Boolean 'r for the prefix setting as wall2

        Dim SuperAttach As Boolean 'r for super attach

        Dim FrameDivModelSpace As Boolean 'r for create spliter in modelspace

        Dim DevoteExist As Boolean 'l ' for the  wall FreeCommand 1 devote exist wall

        Dim GasPrecision As Short 'pressision for gas tool 1-point; 2-layout; 3-datum,4-layour and datum

        'angle precession
        Dim GasAngle As Short
        Dim MinIntervalOffset As Double
        Dim SectEW As Boolean

        Dim ShowLayers As Short ' 0 not show 1 show in wizard

        Dim FontNameCross As Short 'Font name design button

        Dim Transition As Short 'existing to design transitions

        Dim RoadTri As Short 'FREe command 0-1

        'block existing trianles lines option   0-no 1-yes   For stripping
        Dim BlockExisting As Short

        Dim StrippingDesOrExist As Short

        Dim ScaleToFit As Short

        'how to close design to exist   0 in layout auto   1 in datum auto
        Dim CloseDesignToExOrStruct As Short


        Dim VerDH As Boolean 'Ver/Dh for topo

        Dim ElevationOrdH As Short

        Dim RoadLevelWall As Short
        Dim UseLastSegments As Byte
        Dim MinimumSlope As Single
        Dim StepWidth As Single
        Dim SegmentsLenght As Single
        Dim SlopeFormatVer As Short

        Dim Kfactor As Short
        Dim Traverse_iteration As Short

        Dim DirectionPrecision As Double
        Dim DistancePrecision As Double
        Dim MaxEpsilon As Double
        Dim MaxDelta As Double
        Dim MaxDistance As Single
        Dim MaxBearingDif As Single
        Dim MaxOrientationDif As Single
        Dim MaxLinearDifX As Single
        Dim MaxLinearDifY As Single
        Dim MaxHeigthDif As Single
        Dim GradDecimal As Boolean
        Dim MaxMisclosure As Single

        Dim pipeSDatum As Single
        Dim pipeSsch As Single
        Dim pipeSsca As Single

        Dim pipesCompupeAirValve As Short

        Dim pipesMinDistanceBetweenValve As Single
        Dim pipesMaxDistanceBetweenValve As Single

        Dim TypePageFrame As Short
        Dim ScaleOptionForPapespace As Short
        Dim ShowNearbyRoadsVer As Short
        Dim RangeForNearbyRoads As Short
        Dim OffElevPrecision As Short
        Dim GridGridMethod As Short
        Dim GeneralGridMethod As Short
        Dim TravViewUncomPoint As Short
        Dim TravViewAdjuction As Short
        Dim TravViewPoint As Short
        Dim TopoAddDirection As Short

        Dim TrianglPresicion As Boolean

        Dim TravEpsilon As Short
        Dim Piptype As Short


        Dim TopoCoorMess As Short

        Dim TAreaDisplay As Short
        Dim TDistanceDisplay As Short
        Dim DAreaDisplay As Short
        Dim DDistanceDisplay As Short
        Dim currentroadname As String
        Dim pipesCheckFullRapture As Short
        Dim BuildTriangles As Short
        Dim DplanesUpdateCurrent As Short
        Dim PolesMaxDistance As Single
        Dim ModelSpaceSingleFile As Boolean
        Dim MaxPickDist As Short
        Dim TopoStreamBeds As Short
        Dim TopoPaint As Short

        Dim IpChanges As Short
        Dim roadsublayers As Boolean
        Dim sublayersadd As Short
        Dim HeightFactor As Single
        Dim ExcludeDitch As Short
        Dim MaxDitchwidth As Single

        Dim RotatePointsAngle As Short

        'r Maximum allowed elevation difference between previous road wall level and next wall road level
        Dim MaxElevDiff As Single
        'r Maximum allowed Start Distance between previous road wall end distance and next wall road start distance
        Dim MaxStartDist As Single
        'r display pipe angle 
        Dim DisplayPipeAngle As Boolean
        Dim CompGridBorByAccurate As Short

        Dim MaxSlopeRuler As Short
        Dim AutoJunctDefRadius As Single
        Dim DPlanesLinesReport As Short
        Dim COGONextPoint As Boolean
        Dim Design_Blocks_Mode As Boolean

        Dim Road_Culverts_Watershed As Boolean
        Dim Road_culv_width As Single
        'reduce the amount of intermediate cross sections
        Dim Hide_Intermediate_Cross_Sections As Boolean
        'r autosave every
        Dim autosave As Boolean
        Dim autosaveinterval As Single

        Dim PipesManualValves As Short

        Dim PlaneSegmentArcDelta As Single

        Dim ExtractIncludeSectionsBySteps As Short
        Dim AutoFreezeExceptTopoPoints As Short
        Dim AutoFreezeExceptDesignPoints As Short
        Dim AddSectionsForReferenceEdgex As Boolean
        Dim StepQuickSection As Short
        Dim ClipIntersectionArea As Short
        Dim ClipIntersectionOption As Short
        Dim formato As Short
        Dim SuperelevationchangesStructure As Boolean
        Dim SuperelevationchangesDesign As Boolean

        Dim SaveBackupProject As Boolean
        Dim SaveBackupVerNum As Short
        Dim SaveBackupPath As String
        'r Enable or disable fill area miligram display option
        Dim RoadHorizontalCutFillDisplay As Boolean
        'r Disen Attach Ditch attached with road segmement
        Dim AttachDitch As Short
        Dim PipesAutodesign As Short
        Dim PipesSmoothAll As Boolean

        Dim ShowCrossStation As Boolean
        Dim ShowCrossName As Boolean
        Dim ShowCrossType As Boolean
        Dim ShowCrossDiameter As Boolean
        Dim ShowCrossIL As Boolean
        Dim ShowCrossingPipe As Boolean
        Dim ConvertTopoDataTo2segments As Boolean
        Dim CaptionLogoPath As String
        'r Add DTM height to vrf with flag on/off 
        Dim SaveAddTopoHeights As Boolean
        'r Flag on/off for write new height
        Dim SaveAddDesHeights As Boolean
        'r Block Attributes
        Dim BlockAttributesShowName As Boolean
        Dim BlockAttributesShowElevation As Boolean
        Dim BlockAttributesShowAdditionalData As Boolean

        'r user attribute default
        Dim UseDefaultDepth As Boolean
        Dim UseDefaultDepthDesign As Boolean
        Dim DefaultDepth As Double
        Dim GetAllwaysExistingGroundlevel As Boolean

        Dim TopoPlanesDataPrecesion As Boolean

        Dim ReservoirLevelByCapacity As Boolean
        Dim GasTypeBend As Boolean
        Dim PipeVerticalMode As Boolean
        Dim PlanesLayoutScale As Short
        Dim PlanesMode As Boolean
        Dim StructureElevationScale As Single
        Dim StructureDesignElevationScale As Single
        Dim ShowJunctions As Boolean
        Dim TopoPlaneLayerOn As Boolean
        Dim PipesDXFOverlap As Single
        Dim PlanesModeInt As Short
        Dim TopoPlanesRasterPath As String
        Dim PipesCulvertReportDischarge As Single


        Dim ShowCrossStationDrainage As Boolean
        Dim ShowCrossTypeDrainage As Boolean
        Dim ShowCrossDiameterDrainage As Boolean
        Dim ShowCrossILDrainage As Boolean
        Dim ShowCrossingPipeDrainage As Boolean
        Dim KeepDrainage As Boolean
        Dim Slopes_precisionDrainage As Short
        Dim CheckDropDrainage As Boolean
        Dim CheckCrossDrainage As Boolean
        Dim GetAllwaysExistingGroundlevelDrain As Boolean

        Dim TopoPlanShowBeaconTable As Boolean

        Dim CulvertsCoof As Single
        Dim CulvertsFrequency As Single
        Dim ComputeCulvertsFriq As Boolean
        Dim TopoPlanesSurveyType As Short
        Dim TopoPlanesCOFOTDPType As Short
        Dim TopoPlanesDistancePrecision As Short

        Dim PipeDataDisplay As Short

        Dim ShowCrossStationW As Boolean
        Dim ShowCrossNameW As Boolean
        Dim ShowCrossTypeW As Boolean
        Dim ShowCrossDiameterW As Boolean
        Dim ShowCrossILW As Boolean
        Dim ShowCrossingPipeW As Boolean
        Dim KeepW As Boolean
        Dim Slopes_precisionW As Short
        Dim CheckDropW As Boolean
        Dim CheckCrossW As Boolean
        Dim GetAllwaysExistingGroundlevelWater As Boolean

        Dim ShowPipetypeonLayout As Boolean

        Dim PipesSectionTrimEdge As Short
        Dim PipesSectionTrimEdgeValue As Single
        Dim CrossingScanLimitaiton As Short
        Dim CrossingScanLimitaitonValue As Single

        Dim PipeLinesSlopesPrecisionHorizontal As Short

        Dim PipeLinesDisplayBreaksDesignGL As Short
        Dim PipeLinesDisplayBreaksDesignGLValue As Single

        Dim FramesMakerPaperPageMode As Short

        ' Fields of the main program (006), later than the 2016 layout.
        Dim PipesLayoutForceAllData As Boolean
        Dim PipesLayoutFormat1 As Short
        Dim PipesLayoutUsePrefixWaterSupply As Boolean
        Dim PipesLayoutPrefixState As Short
        Dim PipesLayoutWSDisplayAttribute As WSDisplayAttribute
        Dim PipesSectionForceAllData As Boolean
        Dim Slope1 As Single

        ''' <summary>
        ''' Call this on a freshly declared Parameters before indexing any array field. A new
        ''' structure value has every array set to Nothing, and indexing one throws
        ''' NullReferenceException. Each ReDim matches the bound in the field's attribute; for
        ''' example, ReDim ewp(6) gives 7 entries. ReDim without Preserve allocates new zero-filled
        ''' arrays, so calling this after a read discards the arrays just loaded. Copying a
        ''' Parameters value copies only the array references, so both copies then share the same
        ''' arrays.
        ''' </summary>
        Sub Initialize()
            ReDim ewp(6)
            ReDim Tcla(4)
            ReDim Dcla(4)
            ReDim Televations(4)
            ReDim Delevations(4)
            ReDim ewpT(6)
            ReDim Reserv(60)
            ReDim ReservCont(60)
            ReDim ReservCont1(300)
            ReDim stat(7)

        End Sub
    End Structure

    ''' <summary>
    ''' Settings for one contour layer. Five of these make up each of Tcla and Dcla.
    ''' </summary>
    Public Structure contourslayertype
        Dim Unused As Short
        Dim Doubled As Short
        Dim Dashed As Short
        Dim intervals As Single
    End Structure

    ''' <summary>What the water supply layout writes beside each manhole.</summary>
    Public Structure WSDisplayAttribute
        Dim Name As Boolean
        Dim TurnNumber As Boolean
        Dim CoorX As Boolean
        Dim CoorY As Boolean
        Dim Angle As Boolean
        Dim Station As Boolean
    End Structure

    ''' <summary>
    ''' Writes param like writeparameters, in the 2016 layout: without the fields added since, so
    ''' that the earlier version of the program reads the file of a project saved for it.
    ''' </summary>
    Public Sub SaveParametersToFormat2016(ByVal param As Parameters)
        Try
            Dim skip As New System.Xml.Serialization.XmlAttributeOverrides()
            For Each name As String In New String() {"PipesLayoutForceAllData", "PipesLayoutFormat1", "PipesLayoutUsePrefixWaterSupply", "PipesLayoutPrefixState", "PipesLayoutWSDisplayAttribute", "PipesSectionForceAllData", "Slope1"}
                skip.Add(GetType(Parameters), name, New System.Xml.Serialization.XmlAttributes() With {.XmlIgnore = True})
            Next
            Dim findconfig As New System.Xml.Serialization.XmlSerializer(GetType(Parameters), skip)
            Using writefindconfig As New System.IO.StreamWriter(SettingsFile())
                findconfig.Serialize(writefindconfig, param)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces param with the contents of the prototype file. param is passed ByRef and is
    ''' overwritten only when deserialization succeeds. A missing file, or any read or parse error,
    ''' leaves the caller's value as it was, and the error is not reported.
    ''' </summary>
    Public Sub readparameters(ByRef param As Parameters)
        Try
            ' This Return leaves the Sub, so when the file is absent the two range checks at the
            ' end do not run. Slopes_precision and Use_Blocks then keep whatever the caller
            ' passed, including 0 for a fresh structure.
            If Not System.IO.File.Exists(SettingsFile()) Then Return

            Dim findconfig As New System.Xml.Serialization.XmlSerializer(GetType(Parameters))
            Using readfindconfig As New System.IO.StreamReader(SettingsFile())

                ' The assignment runs only after Deserialize returns. If the XML is malformed,
                ' Deserialize throws first and param is not touched.
                param = CType(findconfig.Deserialize(readfindconfig), Parameters)

            End Using

        Catch ex As Exception

        End Try

        'protection in case the slope precision will be zero or something else rather than 1,2
        If param.Slopes_precision <> 1 And param.Slopes_precision <> 2 Then param.Slopes_precision = 1

        ' Same rule as for Slopes_precision: only 1 and 2 are kept, and anything else (0, a
        ' negative number, 3 or more) becomes 1. Both checks also run after a failed read, so they
        ' correct values the caller passed in.
        If param.Use_Blocks <> 1 And param.Use_Blocks <> 2 Then param.Use_Blocks = 1
    End Sub

    ''' <summary>
    ''' Writes param to the prototype file, replacing the whole file. param is ByVal, so the
    ''' caller's fields are not changed; its arrays are shared but only read here. Any failure, such
    ''' as a missing folder or a locked file, is shown to the user in a message, and the file is
    ''' not saved.
    ''' </summary>
    Public Sub writeparameters(ByVal param As Parameters)
        Try

            Dim findconfig As New System.Xml.Serialization.XmlSerializer(GetType(Parameters))
            ' Opening a StreamWriter on a path truncates an existing file and creates a missing
            ' one, but it does not create the folder. If Serialize throws part way through, the
            ' file is left truncated or partly written. The next read then fails and keeps the
            ' caller's value.
            Using writefindconfig As New System.IO.StreamWriter(SettingsFile())
                findconfig.Serialize(writefindconfig, param)
                writefindconfig.Close()

            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class

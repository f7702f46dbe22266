' Declares the enumerations used across the program for message kinds, pipeline settings, units,
' surfaces, blocks, frames, filters, save-as targets and dialog answers. DBRoadNamesFields sits
' outside the module at namespace level, but it is used the same way.
Imports System
Imports System.Windows.Forms

Module GlobalEnums
    Public Enum MessageType

        ''' <summary>
        ''' The values are explicit and have gaps; for example, TopographyBreaklines is 5 and
        ''' RoadsDiagram is 10. Stored or passed numbers must match these codes rather than the
        ''' order of the members.
        ''' </summary>
        Reports = 0
        DistomatData = 1
        TopographyBreaklines = 5
        TopographyBreaklinesNotErase = 7
        RoadsDiagram = 10
        ReportDiagramType1 = 11
        ReportDiagramType2 = 12
        TopoDesignCoordinates = 20
        Gas = 30
        ClippingIntersection = 36
        PipeLinesCrossings = 40
        MainSaveAs = 45
        LoadPointsFromFileStandardMode = 46
        LoadPointsFromFileReadOnlyMode = 47
    End Enum


    'Pipeline type
    Public Enum PipelineType
        Sewage = 0
        Drainage = 1
        WaterSupply = 2
        Cables = 3
    End Enum


    'Pipese statist name text alignment
    Public Enum PipeLblStNamePosition
        Aligned = 0
        Orthogonal = 1
    End Enum

    'Pipelines division
    Public Enum PipesDivisionState
        None = 0
        EveryIp = 1
        EveryDistance = 2
        EveryIpAndEveryDist = 3
    End Enum

    'Pipelines prefix state
    Public Enum PipelinesPrefixState
        SetOnlyEmtpy = 0
        OverwriteAll = 1
    End Enum


    'UNITS ENUM 
    Public Enum Unit
        Mm = 0
        Cm = 1
        Inches = 2
    End Enum

    Public Enum UnitType
        PipeDiameter = 0
        ManholeSize = 1
        ManholePop = 2
        WallThickness = 3
    End Enum

    'SURFACES ENUM
    Public Enum SurfacesType
        Topography = 0
        Design = 1
    End Enum

    'BLOCKS ENUM
    Public Enum BlocksType
        General = 0
        Roads = 1
        Pipes = 2
    End Enum

    'FRAMES ENUM
    Public Enum FrameType
        FrameMaker = 0
        Layout = 1
        Section = 2
        LayoutSection = 3
    End Enum

    Public Enum FilterType
        TopoLines = 0
        TopoCoor = 1
        DesignLines = 2
        DesignCoor = 3
        Coordinates = 4
        PipesCrossings = 5
        DesignPlanes = 6
        Lines = 7
        RoadsLots = 8
    End Enum

    'FILTERING ENTITIES ENUM
    Public Enum FilteringEntitiesSelectedType
        ''' <summary>
        ''' These are the same seven names, in the same order, as the Boolean fields of
        ''' FilteringEntitiesSelected. The brackets let the name Text be used as a member.
        ''' </summary>
        Circle = 0
        Insertion = 1
        Lines = 2
        LWPolyline = 3
        Points = 4
        Polylines = 5
        [Text] = 6
    End Enum

    Public Enum AcadVersionSaveAs 'As Integer
        ''' <summary>
        ''' The members carry fixed codes that do not follow their position; None is 0.
        ''' </summary>
        None = 0
        Acad2007 = 36
        Acad2010 = 48
        Acad2013 = 60
        Acad2018 = 64
    End Enum

    'Enumeration for returned value of message
    Public Enum ReturneMessageType
        ''' <summary>
        ''' Yes is 0, so a variable of this type that was never assigned reads as Yes.
        ''' </summary>
        Yes = 0
        No = 1
        YesToAll = 2
        Cancel = 3
        NoToAll = 4
    End Enum

End Module

    'Enumeration for fields of Road Names Database
    Public Enum DBRoadNamesFields

        ''' <summary>
        ''' Values run from 0 to 17 without gaps, so each of the 18 members can serve as a
        ''' zero-based position.
        ''' </summary>
        st = 0
        name = 1
        indexput = 2
        dslopeLC = 3
        dslopeLF = 4
        dslopeRC = 5
        dslopeRF = 6
        sslopeLC = 7
        sslopeLF = 8
        sslopeRC = 9
        sslopeRF = 10
        LT = 11
        RT = 12
        Hide1 = 13
        Closure = 14
        ClosureR = 15
        Freeze = 16
        UpdateSect = 17

    End Enum

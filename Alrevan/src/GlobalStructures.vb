''' <summary>
''' Declares the value-type records shared across the program: crossing data, undo entries,
''' coordinates, polyline points, layer entries, filtering flags and display settings. Assigning one
''' of these structures copies its fields, but array fields such as points, Bulges and
''' PointsCoordinates are copied as references and stay shared between the copies.
''' </summary>
Module GlobalStructures

    ''' <summary>
    ''' X and Y are Double while the other measures are Single, so copying X or Y into a Single
    ''' field loses precision.
    ''' </summary>
    Public Structure CrossingData
        Dim Station As Single
        Dim IL As Single
        Dim diam As Single
        Dim Ground As Single
        Dim type As String
        Dim cross_min As Single
        Dim dH As Single
        Dim profile_size As String
        Dim ENTITY As String
        Dim X As Double
        Dim Y As Double
        Dim crosspipe_id As Integer
        Dim notupdate As Boolean
        Dim entityName As String
        Dim layerName As String
    End Structure


    Public Structure UndoField
        'Action Id
        Dim Action As Short
        'line number of the field that changes
        Dim linen As Integer
        'text of replaced line
        <VBFixedString(173)> Dim strng As String
    End Structure


    Public Structure ManholeAngles
        Dim Azimut As String
        Dim AngleRotate As String
    End Structure
    'Coordinates Structure

    Public Structure PolylineEntity
        ''' <summary>
        ''' The fields are Single, unlike the Double X and Y in Coordinate, so values moved between
        ''' the two lose precision.
        ''' </summary>
        Dim X As Single
        Dim Y As Single
    End Structure
    ''' <summary>
    ''' One flag per member of FilteringEntitiesSelectedType, in the same order.
    ''' </summary>
    Public Structure FilteringEntitiesSelected
        Dim Circle As Boolean
        Dim Insertion As Boolean
        Dim Lines As Boolean
        Dim LWPolyline As Boolean
        Dim Points As Boolean
        Dim Polylines As Boolean
        Dim [Text] As Boolean

    End Structure
    'Sleeves Structure
    Public Structure AcadLineCrossing
        Dim num As Integer
        ''' <summary>
        ''' points and Bulges start as Nothing and must be sized before use. Nothing in this
        ''' structure ties num, Index or Index2 to the array lengths.
        ''' </summary>
        Dim points() As RoadEXTRAC.Rpoint
        Dim Bulges() As Double
        Dim closed As Boolean
        Dim Index As Short
        Dim Index2 As Short
        Dim layerName As String
        Dim entityName As String
    End Structure

    Public Structure Sleeve
        Dim SleeveFrom As Single
        Dim SleeveTo As Single
        Dim Diameter As Single
        Dim WallThickness As Single
        Dim Material As String
    End Structure


    Public Structure Coordinate ' Define user-defined type.
        Dim Name As String
        Dim X As Double
        Dim Y As Double
        Dim h As Double
    End Structure
    'Pipelines Design Group Structure

    Public Structure Klone 'ImwLbl
        Dim Name As String
        Dim Radius As Double
        Dim DesignX As Double
        Dim DesignY As Double
        Dim TopX As Double
        Dim TopY As Double
        Dim TotalDistance As Double
        Dim DistanceX As Double
        Dim DistanceY As Double
    End Structure
    Public Structure StationsDisplayParams
        Dim NameFirstStation As String
        Dim DistBetweenStation As Single
        Dim StationDisplayInterval As Single
    End Structure
    Public Structure PipelinesUnitsType
        Dim PipelinesType As String
        Dim UnitType As String
        Dim Unit As String
    End Structure
    'Filtering Structure
    Public Structure FilteringData
        Dim PointsCoordinates() As Double
        Dim PointsNameFromBlock As String
        Dim PolylineElevation As Single
        Dim IsPolylineClosed As Boolean
        Dim EntityNames As String


    End Structure

    Public Structure EntityStructure
        ''' <summary>
        ''' Coordinates here are strings, so they must be converted before any arithmetic.
        ''' </summary>
        Dim X As String
        Dim Y As String
        Dim Z As String
    End Structure
    Public Structure ManholesBlocks
        Dim Name As String
        Dim X As Double
        Dim Y As Double
    End Structure


    'Pipelines Layers Type
    Public Structure PipelinesLayers
        Dim Name As String
        Dim DxfName As String
        Dim Scale As Short
        Dim Exist As Short
    End Structure

    Public Structure GlobalLayers
        Dim Id As Short
        Dim Index As Short
        Dim Name As String
        Dim DxfName As String
        Dim Scale As Short
        Dim Exist As Short
    End Structure

    Public Structure PipesSectionGridCaptions
        Dim Index As Short
        Dim EnglishCaption As String
        Dim UserCaption As String
    End Structure

End Module

' Declares the record types the LandXml module uses for alignment geometry, cross sections,
' terrain points, ditches, pipe networks and export selections. It also writes horizontal
' alignment elements into an XML document through late-bound DOM calls, which Option Strict Off
' permits. CreateAlignments hands its alignment arrays to CreateAlignment. CreateSpiral appends a
' Spiral element under a given parent and then calls CreateStart and CreateEnd to add its point
' children. In CreateSpiral, tangent-point arrays are indexed by element boundary (indTG), while
' spiral length, radius and rotation are indexed by intersection point (indIP).
Option Strict Off
Option Explicit On

Partial Module LandXml

    Public Structure Geomelements 'Variabile che tengono valori altimetrici plano-planimetrici degli assi
        Dim Name As String 'Nome Allineamento orizzontale di riferimento PSRN
        Dim xs As Double 'Posizione X del punto iniziale dell'elemento plano altimetrico
        Dim ys As Double 'Posizione Y del punto iniziale dell'elemento plano altimetrico
        Dim xe As Double 'Posizione X del punto finale dell'elemento plano altimetrico
        Dim ye As Double 'Posizione Y del punto finale dell'elemento plano altimetrico
        Dim Length As Double 'Lunghezza dell'elemento
        Dim Radius As Double 'Raggio di curvatura dell'elemento nullo in caso di retta
        Dim ipX As Double
        Dim ipY As Double
        Dim xCenter As Double 'Posizione X del centro dell'elemento plano altimetrico
        Dim yCenter As Double 'Posizione Y del centro dell'elemento plano altimetrico
    End Structure

    Public Structure tmpcross2
        Dim offs() As Single
        Dim Elev() As Single
        ''' <summary>
        ''' VBFixedArray only records the bound of 80 for file I/O, so dH and Slope stay unallocated
        ''' until Initialize runs.
        ''' </summary>
        <VBFixedArray(80)> Dim dH() As Single 'spessore
        <VBFixedArray(80)> Dim Slope() As Single
        Dim typeL As Short
        Dim NameL As String
        ''' <summary>
        ''' Call this on each new instance before dH or Slope is indexed. ReDim with 80 gives 81
        ''' slots, indices 0 to 80. offs and Elev are not sized here and need their own ReDim.
        ''' </summary>
        Public Sub Initialize()
            ReDim dH(80)
            ReDim Slope(80)
        End Sub
    End Structure

    Public Structure cross2 'struttura delle astribute nell'elenco
        Dim st As Single
        Dim layer() As tmpcross2
        Dim numoflayers As Short
    End Structure

    Public Structure CROSS 'ezioni verticale
        Dim st As Single
        Dim offs() As Double
        Dim Elev() As Double
        Dim layer() As String
    End Structure

    Public Structure PointsTD 'Punti DTM e DEM
        Dim Name As String
        Dim X As Double
        Dim Y As Double
        Dim z As Double
        Dim Code As String
    End Structure
    Public Structure TopoBorder
        Dim count As Integer
        Dim X() As Double
        Dim Y() As Double
        Dim z() As Single
    End Structure

    Public Structure DitchData
        Dim Station As Single
        Dim freeze As Single
        Dim slopeL As Single
        Dim slopeR As Single
        Dim bottom As Single
        Dim dist As Single
        Dim dist1 As Single
        Dim DistlF As Single
        Dim DistF As Single
        Dim SLC As Single
        Dim SRC As Single
        Dim SLF As Single
        Dim SRF As Single
        Dim DepFfrom As Single
        Dim DepF As Single
        Dim Depedg As Single
        Dim DepC As Single
        Dim INVERT As Single
        Dim CheckEx As Single
        Dim dH As Single
        Dim offs As Single
        Dim start_Renamed As Single
        Dim end_Renamed As Single
        Dim WThick As Single 'wall thickness/gradient
        Dim Wheight As Single
    End Structure

    Public Structure ManholesXml
        Dim tempname As String                              'temp name 
        Dim Name As String              'Pipe system name from pipes data
        Dim X As Double                 'Manhole X coordinates
        Dim Y As Double                 'Manhole Y coordinates
        Dim st As Double                'Manhole station
        Dim il_lt As Double             'Invert at the left of the station(ex. 0+532 primo pozzetto asse principale)
        Dim il_rt As Double             'Invert at the right of the station(ex. 0+555 sesto pozzetto asse principale)
        Dim Slope As Double             'Slope between left and right invert.
        Dim mandiam As Double           'Manhole diameter
        Dim pipediam As Double          'Pipe diameter
        Dim Pop As Single               '[m] profondita pozzo
        Dim height As Single            '[m] altezza fuori terra        
        Dim mancoorname As String
    End Structure

    Public Structure PipeLine
        Dim Name As String
        Dim type As String
        Dim ID As Short
        ''' <summary>
        ''' Manholes belonging to this pipe line, each carrying its own station, inverts and
        ''' diameters.
        ''' </summary>
        Dim Manholes() As ManholesXml
    End Structure

    Public Structure RoadXML
        Dim namer As String
        Dim itemind As Short
        Dim VertTopo() As String
        Dim VertDes() As String
        Dim CrossExist() As String
        Dim CrossDes() As String
        Dim CrossStruct() As String
        Dim addex() As String
        Dim adddes() As String
        Dim addstr() As String
        Dim selected As Boolean
    End Structure
    Public Structure expPipes
        Dim numP As Short
        Dim pnames() As String
    End Structure
    Public Structure expRoads
        Dim numR As Short
        Dim Rnames() As String
        Dim selected() As Boolean
    End Structure
    ''' <summary>
    ''' Export switches: booleans for the topo and design groups and their planes, plus the road and
    ''' pipe selections.
    ''' </summary>
    Public Structure expXml
        Dim Topo As Boolean
        Dim Design As Boolean
        Dim tplanes As Boolean
        Dim dplanes As Boolean
        Dim ROADS As expRoads
        Dim Pipes_Renamed As expPipes
        Dim format_Renamed As Short
    End Structure
    ''' <summary>
    ''' Groups and roads are referenced through pointgr, which pairs a group name with an item
    ''' index.
    ''' </summary>
    Public Structure GenXML
        Dim Topo() As pointgr
        Dim Design() As pointgr
        Dim topoplanes() As pointgr
        Dim desplanes() As pointgr
        Dim ROADS() As RoadXML
        Dim SiteName As String
        Dim Pipes_Renamed() As String
        Dim format_Renamed As Short
        Dim NumOfRoads As Short
    End Structure
    Public Structure pointgr
        Dim group As String
        Dim itemind As Short
    End Structure
    Public Structure CheckNodeName
        Dim Name As String
        Dim state As String
    End Structure


    ''' <summary>
    ''' ClotInOrOut picks an entry spiral when True: from a straight (radius INF) into
    ''' Radius(indIP), with length cloIn(indIP). When False it writes an exit spiral from
    ''' Radius(indIP) back to INF, with length cloOut(indIP). The station comes from Staline(indTG),
    ''' and the spiral runs from tangent point indTG to indTG + 1.
    ''' </summary>
    Public Sub CreateSpiral(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByVal indIP As Short, ByVal ClotInOrOut As Boolean, ByRef cloIn() As Single, ByRef cloOut() As Single, ByRef Radius() As Single, ByRef Staline() As Single,
                            ByRef Rotation() As Short, ByRef tgy() As Double, ByRef tgx() As Double)
        Dim tmprot As String
        On Error GoTo L0
        'create element and its attributes
        Dim coll1, coll3, coll2 As Object
        Dim length As Single, radc1, radc2 As String
        coll1 = doc.createElement("Spiral")
        coll3 = docElement.appendChild(coll1)
        coll3.setAttribute("staStart", Staline(indTG))

        If ClotInOrOut = True Then
            length = cloIn(indIP)
            radc1 = Trim("INF")
            radc2 = Trim(Radius(indIP))
        Else
            length = cloOut(indIP)
            radc1 = Trim(Radius(indIP))
            radc2 = Trim("INF")
        End If
        coll3.setAttribute("length", length)
        coll3.setAttribute("radiusStart", radc1)
        coll3.setAttribute("radiusEnd", radc2)
        ' Positive Rotation means counter-clockwise and negative means clockwise, e.g.
        ' Rotation(indIP) = -1 writes rot="cw".
        If Rotation(indIP) > 0 Then
            tmprot = "ccw"
        ElseIf Rotation(indIP) < 0 Then
            tmprot = "cw"
        End If
        coll3.setAttribute("rot", tmprot)
        coll3.setAttribute("spiType", "clothoid")

        ' tgy is passed before tgx to both calls. Because CreateEnd names its parameters tgx, tgy,
        ' it also receives Y in its first slot, so Start and End both write Y then X. With indTG =
        ' 3, the Start text comes from index 3 and the End text from index 4.
        CreateStart(coll3, doc, indTG, tgy, tgx)
        CreateEnd(coll3, doc, indTG + 1, tgy, tgx)
        Exit Sub
L0:
        ' Any failure above is rethrown to the caller with the original number, source and
        ' description.
        coll2 = 0
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    Public Sub CreateStart(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByRef tgy() As Double, ByRef tgx() As Double)
        Dim coll1, coll2, coll3 As Object
        Dim tmpcoord As String
        coll1 = doc.createElement("Start")
        coll2 = docElement.appendChild(coll1)
        ' Str always uses a period as the decimal separator and pads positive values with a
        ' leading space, which Trim removes. The result is Y, one space, then X, e.g. tgy = 4500.5
        ' and tgx = 1200.25 give "4500.5 1200.25".
        tmpcoord = Trim(Str(tgy(indTG))) & " " & Trim(Str(tgx(indTG)))
        coll2.Text = tmpcoord
    End Sub
    Public Sub CreateCenter(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByRef cenx() As Double, ByRef ceny() As Double)
        Dim coll1, coll2, coll3 As Object
        Dim tmpcoord As String
        coll1 = doc.createElement("Center")
        coll2 = docElement.appendChild(coll1)
        ' Same Y-then-X order as Start, taken from ceny and cenx at index indTG.
        tmpcoord = Trim(Str(ceny(indTG))) & " " & Trim(Str(cenx(indTG)))
        coll2.Text = tmpcoord
    End Sub
    Public Sub CreateEnd(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByRef tgx() As Double, ByRef tgy() As Double)
        Dim coll1, coll2, coll3 As Object
        Dim tmpcoord As String
        coll1 = doc.createElement("End")
        coll2 = docElement.appendChild(coll1)
        ' Writes its first array argument first; callers pass the Y array there to keep the
        ' Y-then-X order.
        tmpcoord = Trim(Str(tgx(indTG))) & " " & Trim(Str(tgy(indTG)))
        coll2.Text = tmpcoord
    End Sub
    ''' <summary>
    ''' Reorders its arguments for CreateAlignment, moving Road after numip with ipY and ipX
    ''' following, and passes True as the final flag.
    ''' </summary>
    Public Sub CreateAlignments(ByRef docElement As Object, ByRef doc As Object, ByRef Road As String, ByRef Staline() As Single, ByRef cloIn() As Single, ByRef cloOut() As Single, ByRef Radius() As Single, ByRef tgy() As Double, ByRef tgx() As Double, ByRef Rotation() As Short, ByRef cenx() As Double, ByRef ceny() As Double, ByRef numTG As Short, ByRef numip As Short, ByRef ipY() As Double, ByRef ipX() As Double)
        'creates alignments route
        On Error GoTo L0
        Dim errObj As Object
        CreateAlignment(docElement, doc, Staline, cloIn, cloOut, Radius, tgy, tgx, Rotation, cenx, ceny, numTG, numip, Road, ipY, ipX, True)
        Exit Sub
L0:
        errObj = 0
        ' Resume re-executes the statement that raised the error, so the call to CreateAlignment
        ' is attempted again.
        Resume
    End Sub

End Module

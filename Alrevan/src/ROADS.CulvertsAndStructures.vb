' Loads and saves a road's culverts in the RoadCulverts table through DAO on the shared db
' connection, and declares the value-type records the road module uses for sections, slopes,
' ditches, guard rails, volumes and lots. A culvert is stored as one row per dimension, and each
' of those rows repeats the culvert's header fields and carries the culvert's array position in
' INDEXPUT. GetRoadCulverts collapses those rows back into one culvert per distinct header and
' then gathers that culvert's dimension rows. SetRoadCulverts deletes the road's rows and writes
' them again from the in-memory array. Most structures hold fixed-bound arrays that stay Nothing
' until their Initialize method runs, and composite structures call Initialize on their nested
' parts.
Imports System.Runtime.InteropServices

Partial Module ROADS

    ''' <summary>
    ''' Fills Culverts from the database for one road, starting at CulvertsArray(1). The caller must
    ''' pass an array already sized for every stored culvert, with each Dimensions array allocated.
    ''' If no rows match, Culverts is left untouched, RoadId included.
    ''' </summary>
    Public Sub GetRoadCulverts(ByRef RoadId As String, ByRef Culverts As rCulverts)
        On Error GoTo errores
        Dim rsdim As DAO.Recordset
        Dim j As Object
        ' Drops the first character of the road id to form the culvert name prefix, so "R12" gives
        ' "12" and names of the form "12." followed by the ns1 result.
        Dim namep As String = Mid(RoadId, 2)
        ' Several rows are saved for each culvert, one per dimension, with identical header
        ' fields. DISTINCT over the header columns, indexput included, turns them into one row per
        ' culvert, and ORDER BY indexput brings back the order in which SetRoadCulverts saved
        ' them.
        Dim rsede As DAO.Recordset = db.OpenRecordset("select distinct station,warea,StreamLength,StreamDrop,RainDurance,Rainfall,LastStation,diameter,indexput from RoadCulverts where roadid = '" & Replace(RoadId, "'", "''") & "' order by indexput")
        If rsede.RecordCount > 0 Then
            Culverts.RoadId = RoadId
            rsede.MoveFirst()
            ' DAO reports a full RecordCount only after visiting the last record. MoveLast makes
            ' the loop bound cover every row, and MoveFirst then returns to the start.
            rsede.MoveLast(0)
            rsede.MoveFirst()
            Dim i As Int16
            For i = 1 To rsede.RecordCount
                ' num is incremented rather than assigned and is never reset here. The name suffix
                ' therefore follows i only when Culverts.num is zero on entry.
                Culverts.num = Culverts.num + 1
                Culverts.CulvertsArray(i).Name = namep & "." & ns1(Culverts.num)
                ' A Null column leaves the culvert's existing value in place instead of
                ' overwriting it.
                If IsDBNull(rsede.Fields("Station").Value) = False Then Culverts.CulvertsArray(i).Station = rsede.Fields("Station").Value
                If IsDBNull(rsede.Fields("LastStation").Value) = False Then Culverts.CulvertsArray(i).LastStation = rsede.Fields("LastStation").Value
                If IsDBNull(rsede.Fields("wArea").Value) = False Then Culverts.CulvertsArray(i).wArea = rsede.Fields("wArea").Value
                If IsDBNull(rsede.Fields("StreamLength").Value) = False Then Culverts.CulvertsArray(i).StreamLength = rsede.Fields("StreamLength").Value
                If IsDBNull(rsede.Fields("StreamDrop").Value) = False Then Culverts.CulvertsArray(i).StreamDrop = rsede.Fields("StreamDrop").Value
                If IsDBNull(rsede.Fields("RainDurance").Value) = False Then Culverts.CulvertsArray(i).RainDurance = rsede.Fields("RainDurance").Value
                If IsDBNull(rsede.Fields("Rainfall").Value) = False Then Culverts.CulvertsArray(i).Rainfall = rsede.Fields("Rainfall").Value
                If IsDBNull(rsede.Fields("diameter").Value) = False Then Culverts.CulvertsArray(i).diameter = rsede.Fields("diameter").Value
                ' Dimension rows are matched by station and by the saved array position, so each
                ' culvert receives only its own dimension list. Appending "" turns a Null station
                ' into an empty string.
                rsdim = db.OpenRecordset("select * from RoadCulverts where roadid = '" & Replace(RoadId, "'", "''") & "' and station  = '" & Replace(rsede.Fields("Station").Value & "", "'", "''") & "' and indexput = " & rsede.Fields("indexput").Value)
                If rsdim.RecordCount > 0 Then
                    rsdim.MoveFirst()
                    rsdim.MoveLast(0)
                    Dim f As Int16 = rsdim.RecordCount
                    rsdim.MoveFirst()
                    ' Dimensions are filled from index 0 in recordset order. More dimension rows
                    ' than the array holds raises an error, which goes to the handler below.
                    For j = 0 To f - 1
                        ' A row with a Null Dimensions value leaves that slot unchanged but still
                        ' uses up its index. SetRoadCulverts writes such header-only rows.
                        If IsDBNull(rsdim.Fields("Dimensions").Value) = False Then Culverts.CulvertsArray(i).Dimensions(j) = rsdim.Fields("Dimensions").Value
                        rsdim.MoveNext()
                    Next
                End If
                rsdim.Close()
                rsdim = Nothing
                rsede.MoveNext()
            Next
        End If
        rsede.Close()
        rsede = Nothing
        Exit Sub
' The handler closes any open dimension recordset and passes the error on to the caller; Culverts
' keeps whatever was filled before it.
errores:
        Dim loadError As Exception = Err.GetException()
        If rsdim IsNot Nothing Then rsdim.Close()
        Throw loadError
    End Sub


    ''' <summary>
    ''' Replaces all of a road's culvert rows with the contents of Culverts. The delete uses the
    ''' RoadId argument, while the new rows take Culverts.RoadId, so the two must match for the
    ''' rewrite to replace the road's own rows.
    ''' </summary>
    Sub SetRoadCulverts(ByRef RoadId As String, ByRef Culverts As rCulverts)
        On Error GoTo errores
        Dim i As Int16
        Dim j As Object
        ' This first recordset serves only to test whether the road already has rows. When there
        ' are no culverts to write, it is closed at the end of the sub.
        Dim rsede As DAO.Recordset = db.OpenRecordset("select * from RoadCulverts where roadid = '" & Replace(RoadId, "'", "''") & "'")
        If rsede.RecordCount > 0 Then
            ' The delete runs before anything is written. If a later step fails, the old rows are
            ' already gone, and rows added before the failure remain.
            db.Execute("delete * from RoadCulverts where roadid = '" & Replace(RoadId, "'", "''") & "'")
        End If
        If Culverts.num > 0 Then
            rsede.Close()
            ' Opening the whole table gives a recordset that AddNew can append to without a filter
            ' on the new rows.
            rsede = db.OpenRecordset("select * from RoadCulverts")

            ' Culverts are read from index 1 to num, matching the 1-based filling in
            ' GetRoadCulverts.
            For i = 1 To Culverts.num
                For j = 0 To UBound(Culverts.CulvertsArray(i).Dimensions)
                    ' Each non-empty dimension becomes its own row, carrying a full copy of the
                    ' culvert's header. For example, Dimensions {"A","B",""} gives two rows for
                    ' positions 0 and 1; then, at position 2, the empty entry writes nothing.
                    If Culverts.CulvertsArray(i).Dimensions(j) <> "" Then
                        rsede.AddNew()
                        rsede.Fields("RoadId").Value = Culverts.RoadId
                        rsede.Fields("Station").Value = Culverts.CulvertsArray(i).Station
                        rsede.Fields("LastStation").Value = Culverts.CulvertsArray(i).LastStation
                        rsede.Fields("wArea").Value = Culverts.CulvertsArray(i).wArea
                        rsede.Fields("StreamLength").Value = Culverts.CulvertsArray(i).StreamLength
                        rsede.Fields("StreamDrop").Value = Culverts.CulvertsArray(i).StreamDrop
                        rsede.Fields("RainDurance").Value = Culverts.CulvertsArray(i).RainDurance
                        rsede.Fields("Rainfall").Value = Culverts.CulvertsArray(i).Rainfall
                        rsede.Fields("Diameter").Value = Culverts.CulvertsArray(i).diameter
                        rsede.Fields("Dimensions").Value = Culverts.CulvertsArray(i).Dimensions(j)
                        ' INDEXPUT records the array position. GetRoadCulverts orders by it and
                        ' uses it to match dimension rows, so two culverts at the same station
                        ' stay apart.
                        rsede.Fields("INDEXPUT").Value = i
                        rsede.Update()
                    Else
                        ' Only an empty entry at position 1 writes a header-only row with no
                        ' Dimensions value and ends this culvert's inner loop. With {"",""} the
                        ' culvert is kept as that single row. With {"A",""} it gets the "A" row
                        ' plus a header-only row, and later positions are never read. Empty
                        ' entries at other positions write nothing.
                        If j = 1 Then
                            rsede.AddNew()
                            rsede.Fields("RoadId").Value = Culverts.RoadId
                            rsede.Fields("Station").Value = Culverts.CulvertsArray(i).Station
                            rsede.Fields("LastStation").Value = Culverts.CulvertsArray(i).LastStation
                            rsede.Fields("wArea").Value = Culverts.CulvertsArray(i).wArea
                            rsede.Fields("StreamLength").Value = Culverts.CulvertsArray(i).StreamLength
                            rsede.Fields("StreamDrop").Value = Culverts.CulvertsArray(i).StreamDrop
                            rsede.Fields("RainDurance").Value = Culverts.CulvertsArray(i).RainDurance
                            rsede.Fields("Rainfall").Value = Culverts.CulvertsArray(i).Rainfall
                            rsede.Fields("diameter").Value = Culverts.CulvertsArray(i).diameter
                            rsede.Fields("INDEXPUT").Value = i
                            rsede.Update()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        rsede.Close()
        rsede = Nothing
        Exit Sub
' On error the message is shown and the sub returns without rethrowing. The open recordset is left
' as it is.
errores:
        MsgBox(Err.Description)
    End Sub
    Public Sub PublicStructuresInitialize()
        ' Calls Initialize on the module-level CopyVar so that its arrays are allocated before
        ' use.
        CopyVar.Initialize()
    End Sub

    ''' <summary>
    ''' Holds five parallel string arrays indexed 0 to 5. VBFixedArray only fixes the bounds used
    ''' for file I/O and marshaling, so the arrays are Nothing until Initialize runs.
    ''' </summary>
    Public Structure VarSlopes2
        <VBFixedArray(5)> Dim height1() As String
        <VBFixedArray(5)> Dim Lslope1() As String
        <VBFixedArray(5)> Dim Lslope2() As String
        <VBFixedArray(5)> Dim Rslope1() As String
        <VBFixedArray(5)> Dim Rslope2() As String
        Sub Initialize()
            ' ReDim with an upper bound of 5 allocates six elements, from 0 to 5, matching the
            ' declared VBFixedArray bound.
            ReDim height1(5)
            ReDim Lslope1(5)
            ReDim Lslope2(5)
            ReDim Rslope1(5)
            ReDim Rslope2(5)
        End Sub
    End Structure
    Public Structure GuardRailsDef
        ''' <summary>
        ''' slopes and heights are dynamic arrays with no fixed bound. Initialize leaves each with a
        ''' single element at index 0, and numH is set to zero at the same time.
        ''' </summary>
        Dim slopes() As Single
        Dim heights() As Single
        Dim numH As Int16
        ''' <summary>
        ''' The three WW arrays share the bound 3, so each holds four values indexed 0 to 3.
        ''' </summary>
        <VBFixedArray(3)> Dim WWoffsets() As Single
        <VBFixedArray(3)> Dim WWdH() As Single
        <VBFixedArray(3)> Dim WWslopes() As Single
        Sub Initialize()
            ReDim WWoffsets(3)
            ReDim WWdH(3)
            ReDim WWslopes(3)
            ReDim slopes(0)
            ReDim heights(0)
            numH = 0
        End Sub
    End Structure

    Public Structure GuardRail
        Dim Station As Single
        Dim heightsdef As GuardRailsDef
        Dim show As Boolean
        Sub Initialize()
            ' A structure field's arrays are not allocated when the outer structure is created, so
            ' the nested Initialize has to be called explicitly here.
            heightsdef.Initialize()
        End Sub
    End Structure


    Public Structure secttype
        Dim num As Int16
        <VBFixedArray(40)> Dim lg() As Int16
        <VBFixedArray(40)> Dim g() As Single
        Sub Initialize()
            ' Allocates 41 elements in each of lg and g, indexed 0 to 40.
            ReDim lg(40), g(40)

        End Sub
    End Structure


    Public Structure subpoints
        Dim X As Single
        Dim Y As Single
    End Structure

    Public Structure subshape
        Dim NameM As String
        Dim thick As Single
        Dim width As Single
        Dim Slope As Single
        <VBFixedArray(5)> Dim points() As subpoints
        Dim square As Single
        Sub Initialize()
            ' Allocates six points, indexed 0 to 5. Each point is a value type, so its X and Y
            ' start at zero.
            ReDim points(5)
        End Sub

    End Structure

    Public Structure stshape
        Dim st As Single
        Dim Namest As String
        ''' <summary>
        ''' shapes has no Initialize, so whoever fills this record must ReDim it before indexing.
        ''' </summary>
        Dim shapes() As subshape
        Dim nums As Int16
    End Structure

    Public Structure Volumes
        Dim St1 As Single
        Dim st2 As Single
        Dim Name1 As String
        Dim Name2 As String
        Dim vol As Single
        Dim accumulated As Single
        Dim square As Single
        Dim acsquare As Single
    End Structure

    Public Structure Segment
        Dim st As Single
        Dim offset As Single
        Dim Elev As Single
        Dim Cover As Int16
        Dim INDEXPUT As Int16
    End Structure
    Public Structure vollet
        Dim Station As Single
        Dim Index As Single
        Dim offset As Single
        Dim Elev As Single
        Dim Slope As Single
        Dim StationInd As Int16
    End Structure
    Public Structure vollel
        Dim mainind As Int16
        Dim Station As Single
        ''' <summary>
        ''' The three arrays have 82 slots each, indexed 0 to 81, one more than the 0 to 80 section
        ''' arrays elsewhere in this module.
        ''' </summary>
        <VBFixedArray(81)> Dim Index() As Single
        <VBFixedArray(81)> Dim offset() As Single
        <VBFixedArray(81)> Dim Elev() As Single
        Sub Initialize()
            ReDim Index(81)
            ReDim offset(81)
            ReDim Elev(81)
        End Sub
    End Structure

    Public Structure strslopes
        Dim left_Renamed As Single
        Dim right_Renamed As Single
    End Structure

    Public Structure SectionSt
        Dim st As String
        Dim Namest As String
        Dim INDEXPUT As Int16
        Dim dslopelc As String
        Dim dslopelf As String
        Dim dsloperc As String
        Dim dsloperf As String
        Dim sslopelc As String
        Dim sslopelf As String
        Dim ssloperc As String
        Dim ssloperf As String
        Dim LT As String
        Dim RT As String
        Dim hide1 As String
    End Structure
    Public Structure SectionExistDesStruc
        Dim st As Single
        Dim offset As Single
        Dim Elevation As Single
        Dim INDEXPUT As Int16
        Dim Cover As Int16
        Dim WALL As String
    End Structure


    Public Structure TemplLay
        Dim tmlname As String
        Dim Materials() As MaterialsLayer
        Dim numofmaterials As Int16
        Dim width As Single
        Dim last As Boolean
        Dim thickness As Single
    End Structure
    Public Structure MaterialsLayer
        Dim materialName As String
        Dim thick As Single
    End Structure

    Public Structure StrSubStations
        Dim Exist As Boolean
        Dim Namest As String
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As Single
        <VBFixedArray(80)> Dim Elev() As Single
        Dim slopes As strslopes
        ''' <summary>
        ''' Every TemplLay in Layers_Renamed still has a Materials array that is Nothing after
        ''' Initialize. Each layer's Materials must be sized separately.
        ''' </summary>
        <VBFixedArray(80)> Dim Layers_Renamed() As TemplLay
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim Layers_Renamed(80)
            ReDim INDEXPUT(80)
        End Sub
    End Structure
    ''' <summary>
    ''' The DITR and DITL ditches hold only scalar fields, so Initialize does not need to touch
    ''' them. Every nested section record with arrays is initialized explicitly.
    ''' </summary>
    Public Structure SectAll2
        Dim Des As SectionDes
        Dim Struc As SectionDes
        Dim DITR As Ditch5
        Dim DITL As Ditch5
        Dim desTstam As SectionDes1
        Dim deselev As Double
        Dim STRUCTstam As SectionDes1
        Dim Dest As SectionDes2
        Dim struct As SectionDes2
        Dim DITRdis1 As Single
        Dim DITLDis1 As Single
        <VBFixedArray(80)> Dim SlopeINS() As String
        <VBFixedArray(80)> Dim SlopeIND() As String
        Dim NewFormat As Boolean
        ''' <summary>
        ''' Two-dimensional bounds apply to each axis, so Berm(3, 2) holds 4 by 3 values, 12 in all.
        ''' </summary>
        <VBFixedArray(3, 2)> Dim Berm(,) As String
        <VBFixedArray(3, 2)> Dim ChangeSideSlopes(,) As String
        <VBFixedArray(3, 3)> Dim BesideRoad(,) As String
        <VBFixedArray(4, 4)> Dim SlopesByRoad(,) As String
        <VBFixedArray(80)> Dim Layer() As String
        ''' <summary>
        ''' Initialize must run before any of the arrays below is indexed. A default SectAll2 has
        ''' every nested array set to Nothing.
        ''' </summary>
        Sub Initialize()
            Des.Initialize()
            Struc.Initialize()
            desTstam.Initialize()
            STRUCTstam.Initialize()
            Dest.Initialize()
            struct.Initialize()
            ReDim SlopeINS(80), SlopeIND(80)
            ReDim Berm(3, 2), ChangeSideSlopes(3, 2), BesideRoad(3, 3), SlopesByRoad(4, 4), Layer(80)
        End Sub

    End Structure
    Public Structure NewSectAll2
        Dim Des As newSectionDestry
        Dim Struc As newSectionDestry
        Dim Dest As NewSectionDes2
        Dim struct As NewSectionDes2
        Sub Initialize()
            Des.Initialize()
            Struc.Initialize()
            Dest.Initialize()
            struct.Initialize()
        End Sub
    End Structure

    Public Structure Section
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As Single
        <VBFixedArray(80)> Dim Elev() As Single
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim INDEXPUT(80)
        End Sub
    End Structure

    Public Structure SectionDes
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As Single
        <VBFixedArray(80)> Dim Elev() As Single
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        <VBFixedArray(80)> Dim Cover() As Int16
        ''' <summary>
        ''' WALL holds Fixedstringtype records, whose Initialize allocates nothing, so each entry's
        ''' fixedstr starts as Nothing.
        ''' </summary>
        <VBFixedArray(80)> Dim WALL() As Fixedstringtype
        <VBFixedArray(3)> Dim Slope() As Single
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim INDEXPUT(80), Cover(80), WALL(80)
            ReDim Slope(3)
        End Sub
    End Structure

    Public Structure Fixedstringtype
        ''' <summary>
        ''' VBFixedString(20) fixes the length only for file I/O and marshaling. The String in
        ''' memory is neither padded nor cut to 20 characters.
        ''' </summary>
        <VBFixedString(20)> Dim fixedstr As String
    End Structure

    Public Structure SectionDes1
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As Single
        <VBFixedArray(80)> Dim Elev() As Single
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        <VBFixedArray(80)> Dim Cover() As Int16
        <VBFixedArray(80)> Dim WALL() As Fixedstringtype
        <VBFixedArray(3)> Dim Slope() As Single
        <VBFixedArray(80)> Dim SlopeIN() As Single
        Dim Full As Boolean
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim INDEXPUT(80), Cover(80), WALL(80)
            ReDim Slope(3), SlopeIN(80)
        End Sub

    End Structure
    ''' <summary>
    ''' Differs from SectionDes1 in keeping offset, Elev and SlopeIN as strings and in holding five
    ''' Slope values, indexed 0 to 4, instead of four.
    ''' </summary>
    Public Structure SectionDes2
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As String
        <VBFixedArray(80)> Dim Elev() As String
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        <VBFixedArray(80)> Dim Cover() As Int16
        <VBFixedArray(80)> Dim WALL() As Fixedstringtype
        <VBFixedArray(4)> Dim Slope() As Single
        <VBFixedArray(80)> Dim SlopeIN() As String
        Dim Full As Boolean
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim INDEXPUT(80), Cover(80), WALL(80)
            ReDim Slope(4), SlopeIN(80)
        End Sub
    End Structure

    Public Structure SectionDes3
        Dim st As Single
        <VBFixedArray(80)> Dim offset() As Single
        <VBFixedArray(80)> Dim Elev() As Single
        <VBFixedArray(80)> Dim INDEXPUT() As Int16
        <VBFixedArray(80)> Dim Cover() As Int16
        ''' <summary>
        ''' Here WALL is a plain String array rather than Fixedstringtype, so its entries carry no
        ''' fixed-length attribute.
        ''' </summary>
        <VBFixedArray(80)> Dim WALL() As String
        <VBFixedArray(3)> Dim Slope() As Single
        <VBFixedArray(80)> Dim SlopeIN() As Single
        Dim Full As Boolean
        Dim RoadName As String
        Dim count As Int16
        <VBFixedArray(80)> Dim sublayer() As String
        Dim CloseL As Boolean
        Dim CloseR As Boolean
        Sub Initialize()
            ReDim offset(80), Elev(80)
            ReDim INDEXPUT(80), Cover(80), WALL(80)
            ReDim Slope(3), SlopeIN(80)
            ReDim sublayer(80)
        End Sub
    End Structure


    Public Structure Barrier
        Dim st As Single
        Dim showL As Int16
        Dim showR As Int16
    End Structure

    Public Structure Ditch5
        Dim sl As Single
        Dim SR As Single
        Dim dis As Single
        Dim disF As Single
        Dim Bot As Single
        Dim DepC As Single
        Dim DepF As Single
        Dim DepB As Single
    End Structure

    Public Structure Ditch5_2
        Dim sl As Single
        Dim SR As Single
        Dim dis As Single
        Dim disF As Single
        Dim Bot As Single
        Dim DepC As Single
        Dim DepF As Single
        Dim DepB As Single
        Dim dis1 As Single
    End Structure

    Public Structure BarrierOpt
        Dim Slope As String
        Dim height As Single
    End Structure

    Public Structure Roadlist
        Dim RoadId As String
        Dim RoadName As String
    End Structure

    Public Structure GridVal
        Dim Index As Single
        Dim offset As String
        Dim Elev As String
        Dim Cover As String
        Dim WALL As String
    End Structure
    Public Structure StrSub
        Dim st As Single
        Dim sublayers As String
    End Structure
    Public Structure StrSublayers
        Dim st As Single
        <VBFixedArray(80)> Dim sublayers() As String
        Sub Initialize()
            ReDim sublayers(80)
        End Sub
    End Structure
    Public Structure SubLayersOffElev
        Dim NameL As String
        <VBFixedArray(80)> Dim xh() As Single
        <VBFixedArray(80)> Dim h() As Single
        Sub Initialize()
            ReDim xh(80)
            ReDim h(80)
        End Sub
    End Structure

    Public Structure VisibilityOptions
        Dim offset As Single
        Dim height As Single
        Dim direction As Int16
        Dim ObHeight As Single
        Dim ViewDelay As Single
        Dim ObOffset As Single
    End Structure

    Public Structure newSectionDestry
        <VBFixedArray(80)> Dim WALL() As String
        Sub Initialize()
            ReDim WALL(80)
        End Sub
    End Structure

    Public Structure NewSectionDes2
        <VBFixedArray(80)> Dim WALL() As String
        Sub Initialize()
            ReDim WALL(80)
        End Sub
    End Structure

    Public Structure SectLColor
        Dim NameL As String
        Dim color As String
    End Structure

    Public Structure SuperSEG
        Dim Left1 As Int16
        Dim left2 As Int16
        Dim Right1 As Int16
        Dim right2 As Int16
        Dim desL As Int16
        Dim DesR As Int16
        Dim side As Int16
    End Structure
    Public Structure RoadLots
        Dim LotId As Int16
        Dim Road1 As String
        Dim Road2 As String
        Dim numP As Int16
        ''' <summary>
        ''' BorderCoord is a dynamic array without an Initialize, so it must be sized before
        ''' coordinates are stored.
        ''' </summary>
        Dim BorderCoord() As LandXml.PointsTD
    End Structure
    Public Structure LotSect
        Dim point1 As LandXml.PointsTD
        Dim point2 As LandXml.PointsTD
        Dim rst1 As Single
        Dim rst2 As Single
    End Structure
    Public Structure DesignClosure
        Dim left_Renamed As Int16
        Dim right_Renamed As Int16
    End Structure

    Public Structure NearSect
        Dim Name As String
        Dim Fromst As String
        Dim Tost As String
    End Structure
    Public Structure SuperLead
        Dim Segment As String
        Dim leader As Boolean
        Dim conform As Boolean
        Dim side As String
    End Structure
    Public Structure NearRoad
        Dim namemain As String
        Dim namesub As String
        ''' <summary>
        ''' stmain and stsub are dynamic arrays and must be sized before use.
        ''' </summary>
        Dim stmain() As Single
        Dim stsub() As Single
    End Structure
    Public Structure RoadSubVol
        Dim nameMaterial As String
        ''' <summary>
        ''' roadvol is a dynamic array of Volumes with no Initialize in this structure.
        ''' </summary>
        Dim roadvol() As Volumes
        Dim numst As Int16
        Dim total As Single
    End Structure
    Public Structure Dsecttype
        Dim num As Int16
        <VBFixedArray(20)> Dim lh() As Int16
        <VBFixedArray(20)> Dim h() As Single
        <VBFixedArray(4)> Dim Slp() As Int16
        Dim ele As Single
        ''' <summary>
        ''' nil is marshaled by value as exactly one Char, and VBFixedString(1) gives it a
        ''' one-character length for file I/O. Initialize does not allocate nil, so it stays
        ''' Nothing.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1), VBFixedString(1)> Dim nil() As Char
        Sub Initialize()
            ' Allocates 21 elements each in lh and h, indexed 0 to 20, and five slope flags,
            ' indexed 0 to 4.
            ReDim lh(20), h(20)
            ReDim Slp(4)
        End Sub

    End Structure
End Module

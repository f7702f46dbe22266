' Holds the road program's shared module state and a set of database and cross-section routines
' that work on it. GetAllRoads and GetScale read the road list and work out a drawing scale.
' Set/GetVisibilityOptions keep one RoadsVisibility row per road, and a read that finds no row
' writes defaults back. For guard rails, UpdateGuardRailInStructure finds the outermost used
' segment on each side and asks CheckSectionSides whether that side needs a rail.
' UpdateGuardInStruct then fills or clears the rail slots 22–24 and 56–58 of the section arrays in
' place.
Option Strict Off
Option Explicit On

Partial Module ROADS
        ''' <summary>
        ''' One DAO engine instance for the whole module, created when the module is first used.
        ''' </summary>
        Friend DAODBEngine_definst As New DAO.DBEngine
        Public Slope3(4) As Single
        Public Slope3S(4) As Single
        ''' <summary>
        ''' Each of these string arrays is declared with upper bound 80, so it holds indices 0 to 80
        ''' (81 entries), the same span as the section segment indices used below.
        ''' </summary>
        Public st11(80) As String
        Public el1(80) As String
        Public COVEr5(80) As String
        Public List5(80) As String
        Public List6(80) As String
        Public TYSlp(80) As String
        Public st1S(80) As String
        Public el1S(80) As String
        Public COVEr5S(80) As String
        Public List5S(80) As String
        Public TYSlpS(80) As String
        Public LayerT(80) As String
        Public Hberma(4) As Single
        Public Xberma(4) As Single
        Public SLberma(4) As Single
        Public Berma5(12) As String
        Public EdgeSlopes5(12) As String
        Public ObjectsDel(3) As Object
        '//////////////////////////////////////////////////////////////////////////////////////////////////////
        Public Road_FillAccArr() As Double
        Public Road_CutlAccArr() As Double
        Public Road_DiffAccArr() As Double
        Public Road_StAccArr() As Double
        Public Road_CutSections() As Double
        Public Road_FillSections() As Double
        Public Road_StSections() As Double
        Public CopyUtil As Alrevan.RoadSect.Utilit
        Public CopyDev As Alrevan.RoadLayout.Develop
        Public CopyBar As Alrevan.ROADS.Barrier
        Public FLAG1 As Boolean
        Private FlagD As Boolean
        Private FlagT As Boolean
        Private flags As Boolean
        Public ws As DAO.Workspace
        Public Rs22 As DAO.Recordset
        Public STry As String
        Public Ext5 As Boolean
        Public Globroad As String
        ''' <summary>
        ''' GetScale has a ByRef parameter also named sca that shadows this private field, so
        ''' GetScale writes only its argument and never this field.
        ''' </summary>
        Private sca As Double
        Public Flj As Short
        Public INDEX6 As Integer
        Public InDex7 As Integer
        Public GlobalvalueV As String
        Public EXIT5 As Boolean
        Public LayOut5 As Boolean
        Public Roadnumber As Short
        Public RowNum As Short
        Public Gmin As Double
        Public MaxTopo As Single
        Public CurrentRoad As Short
        Public currentroadname As String
        Public SND As Short
        Public CurrentSect As String
        Public NoDes As Boolean
        Public FlagA As Boolean
        Public FLAG5 As Boolean
        Public FLAG10 As Boolean
        Public W19 As Short
        Public VertFlagLoad As Boolean
        Public W191 As Short
        Public W20 As Short
        Public W27 As Short
        Public W25 As Short
        Public W23 As Short
        Public W21 As Short
        Public W22 As Short
        Public W24 As Short
        Public W26 As Short
        Public Which1 As Short
        Public Insert5 As Boolean
        Public StopInsert5 As Boolean
        Public LongOrCross As Boolean
        Public PrintSect As Short
        Public IPCount As Short
        Public FlagChang As Boolean
        'STATIONS AND ELEVATIONS
        Public Estationl() As Single
        Public Estationr() As Single
        Public Eelevl() As Single
        Public Eelevr() As Single
        Public Enuml As Short
        Public Enumr As Short
        Public flagedgel As Boolean
        Public flagedger As Boolean
        'what is this???
        Public stre4 As String
        Public stre2 As String
        Public stre1 As String
        Public stre3 As String
        Public stre5 As String
        Public STRE9 As String
        Public STRE7 As String
        Public stre6 As String
        Public STRE8 As String
        Public STRE10 As String
        Public STREd9 As String
        Public STREd7 As String
        Public stred6 As String
        Public STREd8 As String
        Public STREd10 As String
        Public STREE4 As String
        Public STREE2 As String
        Public STREE1 As String
        Public STREE3 As String
        Public STREE5 As String
        Public STREE11 As String
        Public STREE9 As String
        Public STREE7 As String
        Public STREE6 As String
        Public STREE8 As String
        Public STREE10 As String
        Public STREE12 As String

        Public INGeo As Boolean
        Public PrintSectC As Boolean
        Public PMx2 As Single
        Public PMx1 As Single
        Public PMy1 As Single
        Public PMy2 As Single
        Public DxfSectC As Boolean
        Public Col55 As Short
        Public dY55 As Single
        Public dxInDXF As Single
        Public dxAuto As Single
        Public dyAuto As Single
        Public dwgA As Single
        Public dwgB As Single
        Public Stees() As Single
        Public nam() As String
        Public Hide5() As String
        Public flagChange As Boolean
        Public FlagChange3 As Short
        Public Tab1 As String
        Public roww As Short
        Public vall As String
        Public colL As String
        Public Vall8 As String
        Public VallBlock As String
        Public valsublayer As String
        Public Coll8 As String
        Public COLL9 As Short ' not used
        Public Vall5 As String
        Public Coll5 As String
        Public offsetUtil As String
        Public superele(,) As String
        Public PressOk As Boolean
        Public nameLayer As String
        Public typeLayer As Short
        Public Ulayer As String
        Public ROWS2() As String
        Public ROWS3() As Single
        Public ROWS4() As Short
        Public ROWS8() As Single
        Public FrSta() As Single
        Public FrNames() As String
        Public FrNum As Short
        Public flagex1 As Short
        Public flagex2 As Boolean
        Public flagex3 As Boolean
        Public flagupd As Boolean
        Public myroad As String
        Public myroadind As Short
        Public flagsendto As Boolean
        Public flagno As Boolean
        Public flagexall As Boolean
        Public NoCancel As Boolean
        Public Unload1 As Boolean
        Public Ta1 As Short
        Public ObT As Object
        Public obd As Object

        Public ONE1 As Short
        Public newtemplate As Boolean
        Public fromfilll As Boolean
        Public fromfillr As Boolean

        ''' <summary>
        ''' Segment indices run from 0 to 80 with 40 as the middle. CheckSectionSides treats a
        ''' segment below 40 as the left side and one above 40 as the right side. Segment 40 itself
        ''' matches neither branch.
        ''' </summary>
        Private Const MAXLEFTSEG As Short = 0
        Private Const MAXRIGHTSEG As Short = 80
        Private Const MIDSEGMENT As Short = 40

        Public Senders As Short

        Public Maxdist As Single
        Public crossSectionFramesPageLength As String
        Public crossSectionFramesPageHeight As String
        Public vollele() As vollel
        Public gridar() As GridVal
        Public gDXFOUT As Boolean
        Public ele5 As Single
        '========================================DITCH MODULE================================================
        Public Ditch8 As ROADS.Ditch5_2
        Public Ditch8S As ROADS.Ditch5_2
        '2012
        Public ditch9 As RoadSect.Ditchmain
        Public ditch9s As RoadSect.Ditchmain
        Public GuardRailCopy As GuardRail

        Public Count6 As Single
        Public Count7 As Single
        Public kiam5() As SectionDes3
        Public metuch5() As SectionDes3
        Public Struc5() As SectionDes3
        Public sFileName As String
        Public Typ1 As Boolean
        Public Be As Alrevan.roadlayout.Beside
        Public Be2 As Alrevan.roadlayout.Beside
        Public Can5 As Boolean
        Public CopyClosure As DesignClosure
        Public Seg5 As SuperSEG
        Public Rep2 As Boolean
        Public Sender5 As String
        Public EaCH2 As Short
        Public EACH0 As Short
        Public Each1 As Short
        Public STEP6 As Short
        Public DistFrame() As Short
        Public FFlag As Boolean
        Public WidFrame As Single
        Private KivunRishon As Short
        Public CopyVar As ROADS.VarSlopes2
        Public topS As Single
        Public WallSect1 As Short
        Public LastxEnd As Single
        Public LastxStart As Single
        Public LastyStart As Single
        Public LastyEnd As Single
        Public Tell5 As Short
        Public VASorted As Boolean
        Public Doc1 As Object
        Public lgRR() As Single
        Public gRR() As Single
        Public numRR As Short
        Public lgLL() As Single
        Public gLL() As Single
        Public numLL As Short
        Public OffsetR As Single
        Public OffsetL As Single
        Public Exclude As Short
        Public t22() As String
        Public st22() As Single
        Public roadVerticalFileName As String
        Public Name5 As String
        Public Min5 As Single
        Public SenDER8 As String
        Public ArrangeCross As Short

        Public DxfFilename() As String
        Public NumDxfFiles As Short
        Public NsectW As Short
        Public SenderOfCross As Short
        Public Color8 As MODULE11.LineColores
        Public FLAG_MainResize As Boolean
        Public st77() As Single
        Public ChangVERGlobal As Boolean
        Public SenDER3 As String
        Public EscPressed As Single
        Public DoToSection As Short
        Public PressChoose As Short

        Private kiam() As ROADS.SectionDes3
        Private metuch() As ROADS.SectionDes3
        Private Struc() As ROADS.SectionDes3
        Private CulvertFlag As Boolean
        Public OnScreen As Boolean
        ''' <summary>
        ''' Both visibility routines reset this flag to False on their way out, whether they finish
        ''' normally or jump to their error label.
        ''' </summary>
        Public Degel As Boolean
        Public VertApply As Short
        Public CommonClosureFlag As Boolean
        
    ''' <summary>
    ''' Fills ROADS from index 1 with the Road column of RoadsList in indexput order and sets numR
    ''' to the count. If the table is empty, neither argument is touched.
    ''' </summary>
    Public Sub GetAllRoads(ByRef ROADS() As String, ByRef numR As Short)
            'called from led=>FoRMmAin, from trenches roads list, RR=> RORmAain, DRM=>Formmain
            On Error GoTo ErrorHandler
            Dim i As Short
            Dim QRoads As DAO.Recordset
            ' Uses the shared db connection without calling OpenDb, so the database must already
            ' be open.
            QRoads = db.OpenRecordset("select * from RoadsList order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If QRoads.RecordCount > 0 Then
                ' A DAO dynaset's RecordCount counts only the records visited so far. Moving to
                ' the last record makes the count complete, and MoveFirst rewinds for the read
                ' loop.
                QRoads.MoveLast()
                QRoads.MoveFirst()
                numR = QRoads.RecordCount
                ' ReDim gives bounds 0 to numR and element 0 stays empty. For example, 3 rows give
                ' ROADS(1) to ROADS(3) and numR = 3.
                ReDim ROADS(numR)
                For i = 1 To numR
                    ROADS(i) = QRoads.Fields("Road").Value
                    QRoads.MoveNext()
                Next i
            End If
            QRoads.Close()
            Exit Sub
ErrorHandler:
            ' Any failure closes the recordset and clears the error, and the caller gets no
            ' signal. The arrays may be only partly filled.
            If Not QRoads Is Nothing Then QRoads.Close()
            Err.Clear()
    End Sub
        '=====================================================================================================
        '               Load Road scale to check if the scale is 1:100 or 1:50
        'from cs3 and film then the scale dealing is encapsulated, in the forms it is written somehow else
        '======================================================================================================
    Public Sub GetScale(ByRef Road As String, ByRef param As GeneralParameters.Parameters, ByRef sca As Object)
            ' Chooses the scale in priority order. A general ScaTA of 1 or more wins. Next comes
            ' the road layer's stored scale index, if it is 1 or more. Otherwise the scale is
            ' computed from the width and height of the drawing extents. On an error, sca keeps
            ' whatever value the caller passed in.
            On Error GoTo ErrorHandler
            Dim rodnum As Object
            ' Drops the first character of the road name. With Option Strict Off, the remaining
            ' text is coerced to a number in the layer arithmetic below.
            rodnum = Mid(Road, 2)
            If param.ScaTA < 1 Then
                ' The layer index is RoadsLayer + (rodnum − 1) × Rod_Lr. For example, Road "R3"
                ' gives rodnum 3 and the index RoadsLayer + 2 × Rod_Lr.
                If layersScaleIndex(RoadsLayer + rodnum * Rod_Lr - Rod_Lr) >= 1 Then
                    sca = MODULE11.scale_c(layersScaleIndex(RoadsLayer + rodnum * Rod_Lr - Rod_Lr))
                Else
                    ' Used as a fallback when no explicit or per-layer scale is set. It is passed
                    ' the horizontal and vertical span of EXTENTS_MAX.
                    sca = MODULE11.scale_check(MODULE11.EXTENTS_MAX.right_Renamed - MODULE11.EXTENTS_MAX.left_Renamed, MODULE11.EXTENTS_MAX.Top - MODULE11.EXTENTS_MAX.bottom)
                End If
            Else
                sca = MODULE11.scale_c(param.ScaTA)
            End If
            Exit Sub

ErrorHandler:
    End Sub

        '=========================================================================================
        '            called from form setvisibility.frm => 
        '=========================================================================================

        Public Sub SetVisibilityOptions(ByRef visopt As VisibilityOptions, ByRef IndRoad As String)
            ' Writes one road's visibility options to RoadsVisibility. It edits the existing row
            ' or appends a new one, so the table ends up with a row for IndRoad either way.
            On Error GoTo ErrorHandler
            OpenDb()
            Dim Q As DAO.Recordset
            Dim CM As String
            Dim QD As DAO.QueryDef
            ' A temporary, unnamed parameterized QueryDef binds the road index as a parameter
            ' instead of splicing it into the SQL text.
            CM = "PARAMETERS pRoadInd Text ( 255 ); select * from RoadsVisibility where [ROADIND] = pRoadInd"
            QD = db.CreateQueryDef("", CM)
            QD.Parameters("pRoadInd").Value = IndRoad
            Q = QD.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not Q.BOF Then Q.MoveFirst()
            ' The seven fields are set by position 0 to 6, so the order must match the
            ' RoadsVisibility column order. The same field order is repeated in the AddNew branch.
            If Q.RecordCount > 0 Then
                Q.Edit()
                Q.Fields(0).Value = IndRoad
                Q.Fields(1).Value = visopt.offset
                Q.Fields(2).Value = visopt.height
                Q.Fields(3).Value = visopt.direction
                Q.Fields(4).Value = visopt.ObHeight
                Q.Fields(5).Value = visopt.ViewDelay
                Q.Fields(6).Value = visopt.ObOffset
                Q.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Else
                Q.AddNew()
                Q.Fields(0).Value = IndRoad
                Q.Fields(1).Value = visopt.offset
                Q.Fields(2).Value = visopt.height
                Q.Fields(3).Value = visopt.direction
                Q.Fields(4).Value = visopt.ObHeight
                Q.Fields(5).Value = visopt.ViewDelay
                Q.Fields(6).Value = visopt.ObOffset
                Q.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            End If
            Q.Close()
' There is no Exit Sub before this label, so the normal path also runs into it. On an error, Q is
' not closed here.
ErrorHandler:
            Degel = False
        End Sub
        Public Sub GetVisibilityOptions(ByRef visopt As VisibilityOptions, ByRef IndRoad As String)
            'Called from setvisibility.frm, this is not a function as RoadsVisibility table
            On Error GoTo ErrorHandler
            OpenDb()
            Dim Q As DAO.Recordset
            Dim CM As String
            Dim QD As DAO.QueryDef
            CM = "PARAMETERS pRoadInd Text ( 255 ); select * from RoadsVisibility where [ROADIND] = pRoadInd"
            QD = db.CreateQueryDef("", CM)
            QD.Parameters("pRoadInd").Value = IndRoad
            ' Opened with DAO's default recordset type, because this path only reads fields and
            ' never edits them.
            Q = QD.OpenRecordset()
            If Not Q.BOF Then Q.MoveFirst()
            If Q.RecordCount > 0 Then
                visopt.offset = Q.Fields(1).Value
                visopt.height = Q.Fields(2).Value
                ' direction is set to 1 in both branches, so the value stored in field 3 is never
                ' read back.
                visopt.direction = 1
                visopt.ObHeight = Q.Fields(4).Value
                visopt.ViewDelay = Q.Fields(5).Value
                visopt.ObOffset = Q.Fields(6).Value
            Else
                ' Default values: offset 1, height 1.05, ObHeight 1.3, ViewDelay 1, ObOffset −1.
                visopt.offset = 1
                visopt.height = 1.05
                visopt.direction = 1
                visopt.ObHeight = 1.3
                visopt.ViewDelay = 1
                visopt.ObOffset = -1
                ' SetVisibilityOptions opens its own recordset and also resets Degel. This
                ' recordset Q is still open during the call and is closed afterwards.
                SetVisibilityOptions(visopt, IndRoad)
            End If
            Q.Close()
ErrorHandler:
            Degel = False
        End Sub

        '************************************************************************************
        '                         LOAD BARRIERS WORDK
        '***********************************************************************************

        Public Sub UpdateGuardRailInStructure(ByRef Road As String, ByRef Station As Single, ByRef guard As GuardRail, ByRef xg() As Single, ByRef g() As Single, ByRef ls() As Single, ByRef s() As Single, ByRef Cover() As Short, ByRef wblock() As String)
            ' Decides for one station whether each side of the section gets a guard rail, then
            ' fills or clears the rail slots. ls holds the segment offsets and s the matching
            ' elevations. Cover and wblock are the per-segment cover codes and block paths, all
            ' indexed 0 to 80.
            On Error GoTo ErrorHandler
            Dim i As Short
            Dim bsides As Boolean
            Dim csides As Boolean
            Dim b As Short
            Dim c As Short
            ' Scans the left segments from 25 upward and keeps the first nonzero offset. For
            ' example, with ls(25) to ls(29) zero and ls(30) nonzero, b = 30. If none is found, b
            ' stays 0 and that side is not checked.
            For i = 25 To 39
                If Not ls(i) = 0 Then
                    b = i
                    Exit For
                End If
            Next i
            ' Scans the right segments from 55 downward, so c is the highest-indexed nonzero right
            ' segment, or 0 if there is none.
            For i = 55 To 41 Step -1
                If Not ls(i) = 0 Then
                    c = i
                    Exit For
                End If
            Next i
            ' When guard.show is set, both sides get rails without any check. Otherwise each side
            ' is checked only if a segment was found for it.
            If Not guard.show Then
                If b Then bsides = CheckSectionSides(Road, Station, xg, g, ls, s, b, guard)
                If c Then csides = CheckSectionSides(Road, Station, xg, g, ls, s, c, guard)
            Else
                bsides = True
                csides = True
            End If
            If bsides Or csides Then
                UpdateGuardInStruct(ls, s, Cover, wblock, guard, bsides, csides, b, c)
            Else
                ' No side qualifies, so both rail slot groups (56–58 right, 22–24 left) are
                ' emptied. This stops rails left over from an earlier call from staying in the
                ' arrays.
                For i = 56 To 58
                    ls(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next i
                For i = 22 To 24
                    ls(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next i
            End If
            Exit Sub
ErrorHandler:
            Err.Clear()
        End Sub
        Public Function CheckSectionSidesOld(ByRef Road As String, ByRef Station As Single, ByRef xg() As Single, ByRef g() As Single, ByRef xs() As Single, ByRef s() As Single, ByRef Segment As Short) As Boolean
            ' Works like CheckSectionSides, but the required height comes from the general barrier
            ' table returned by GetBarriersOptions, not from the guard rail's own height
            ' definition.
            On Error GoTo ErrorHandler
            Dim Alpha As Single
            Dim Q As DAO.Recordset
            Dim dummy As Object
            Dim slope As Single
            Dim slowhigh1 As Single
            Dim slowhigh2 As Single
            Dim sideSlope As Single
            Dim barHeight As Single
            Dim numbars As Short
            Dim barrs() As BarrierOpt
            Call GetBarriersOptions(barrs, numbars)
            ' Station is joined into the SQL as text. The st column must hold exactly the string
            ' form of the Single, for example '120.5'.
            Q = db.OpenRecordset("select * from " & Road & "names where st = '" & Station & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Q.RecordCount > 0 Then
                ' Each side reads two side-slope values from the row. Segment 40 matches neither
                ' branch and leaves both at 0.
                If Segment < 40 Then
                    slowhigh1 = Q.Fields("dslopelc").Value
                    slowhigh2 = Q.Fields("dslopelf").Value
                Else
                    If Segment > 40 Then
                        slowhigh1 = Q.Fields("dsloperc").Value
                        slowhigh2 = Q.Fields("dsloperf").Value
                    End If

                End If
                ' RoadSect.OnSect sets Alpha from the xg/g profile at the segment's offset. The
                ' sign of s(Segment) − Alpha then picks the second field when positive and the
                ' first field otherwise.
                Call RoadSect.OnSect(xg, g, xs(Segment), Alpha, 0)

                slope = Math.Abs(s(Segment) - Alpha)
                If s(Segment) - Alpha > 0 Then
                    sideSlope = slowhigh2
                Else
                    sideSlope = slowhigh1
                End If
                ' Looks for the row pair with slope(d) ≤ sideSlope < slope(d+1). If no pair
                ' matches, the For loop leaves dummy at numbars. For example, with slopes 1.5, 2,
                ' 3 a sideSlope of 2.5 stops at d = 2, while 4 or 1.0 end with d = 3.
                For dummy = 1 To numbars - 1
                    If sideSlope >= CSng(barrs(dummy).slope) And sideSlope < CSng(barrs(dummy + 1).slope) Then Exit For
                Next dummy
                ' An exact match takes that row's height. A bracketed value is passed to
                ' somefunc.linearrelation with both rows' slopes and heights. When dummy reaches
                ' numbars, the last row's height is used.
                If sideSlope = CSng(barrs(dummy).slope) Then
                    barHeight = barrs(dummy).height
                Else
                    If dummy < numbars Then
                        barHeight = somefunc.linearrelation(CSng(barrs(dummy).slope), CSng(barrs(dummy + 1).slope), sideSlope, barrs(dummy).height, barrs(dummy + 1).height)
                    Else
                        barHeight = barrs(dummy).height
                    End If
                End If
                Q.Close()
                ' Returns True when the vertical gap between the segment and Alpha is at least the
                ' required height.
                If Math.Abs(s(Segment) - Alpha) >= barHeight Then
                    Return True
                Else
                    Return False
                End If
            End If
            ' Reached when no row matches the station, so the function returns the Boolean
            ' default, False. An error also yields False.
            Q.Close()
            Exit Function
ErrorHandler:
            If Not Q Is Nothing Then Q.Close()
            Err.Clear()
        End Function


        Public Function CheckSectionSides(ByRef Road As String, ByRef Station As Single, ByRef xg() As Single, ByRef g() As Single, ByRef xs() As Single, ByRef s() As Single, ByRef Segment As Short, ByRef guard As GuardRail) As Boolean
            ' Returns True when a side needs a rail at this station. It looks up the side's slope
            ' in the road's names table, finds the required height from guard.heightsdef's
            ' slope/height pairs, and compares that height with the segment's elevation gap from
            ' the xg/g profile.
            On Error GoTo ErrorHandler
            Dim Alpha As Single
            Dim Q As DAO.Recordset
            Dim dummy As Object
            Dim slope As Single
            Dim slowhigh1 As Single
            Dim slowhigh2 As Single
            Dim sideSlope As Single
            ' The table name is the road name followed by "names". The station is compared as
            ' text, so the st value must match the Single's string form exactly.
            Q = db.OpenRecordset("select * from " & Road & "names where st = '" & Station & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Q.RecordCount > 0 Then
                If Segment < 40 Then
                    slowhigh1 = Q.Fields("dslopelc").Value
                    slowhigh2 = Q.Fields("dslopelf").Value
                Else
                    If Segment > 40 Then
                        slowhigh1 = Q.Fields("dsloperc").Value
                        slowhigh2 = Q.Fields("dsloperf").Value
                    End If
                End If
                Call RoadSect.OnSect(xg, g, xs(Segment), Alpha, 0)
                slope = Math.Abs(s(Segment) - Alpha)
                If s(Segment) - Alpha > 0 Then
                    sideSlope = slowhigh2
                Else
                    sideSlope = slowhigh1
                End If
                ' Searches guard.heightsdef for the pair with slopes(d) ≤ sideSlope < slopes(d+1).
                ' If no pair matches, including a slope below the first entry, dummy ends at numH.
                For dummy = 1 To guard.heightsdef.numH - 1
                    If sideSlope >= guard.heightsdef.slopes(dummy) And sideSlope < guard.heightsdef.slopes(dummy + 1) Then Exit For
                Next dummy
                Dim tmpHeight As Single
                ' For example, with slopes 1.5, 2, 3 and sideSlope 2.5, the height is passed to
                ' linearrelation with rows 2 and 3. A sideSlope of 4 takes heights(3) as it is.
                If sideSlope = guard.heightsdef.slopes(dummy) Then
                    tmpHeight = guard.heightsdef.heights(dummy)
                Else
                    If dummy < guard.heightsdef.numH Then
                        tmpHeight = somefunc.linearrelation(CSng(guard.heightsdef.slopes(dummy)), CSng(guard.heightsdef.slopes(dummy + 1)), sideSlope, guard.heightsdef.heights(dummy), guard.heightsdef.heights(dummy + 1))
                    Else
                        tmpHeight = guard.heightsdef.heights(dummy)
                    End If
                End If
                Q.Close()
                ' The elevation gap |s − Alpha| must reach the required height for the rail to be
                ' needed.
                If Math.Abs(s(Segment) - Alpha) >= tmpHeight Then
                    Return True
                Else
                    Return False
                End If
            End If
            ' A station with no matching row returns False, which is the Boolean default. An error
            ' also ends in False.
            Q.Close()
            Exit Function
ErrorHandler:
            If Not Q Is Nothing Then Q.Close()
            Err.Clear()
        End Function

        Public Sub UpdateGuardInStruct(ByRef xs() As Single, ByRef s() As Single, ByRef Cover() As Short, ByRef wblock() As String, ByRef guard As GuardRail, ByRef lefts As Boolean, ByRef rights As Boolean, ByRef leftseg As Short, ByRef rightseg As Short)
            ' Writes three rail points per chosen side into the section arrays. Left points go in
            ' slots 24, 23, 22, stepping outward from leftseg. Right points go in 56, 57, 58,
            ' stepping outward from rightseg. A side that is not chosen has its slots emptied.
            On Error GoTo ErrorHandler
            Dim wblock1 As String
            Dim i As Object
            ' With no height rows defined, no rail is drawn on either side, whatever the flags
            ' say.
            If guard.heightsdef.numH = 0 Then
                For i = 56 To 58
                    xs(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next
                For i = 22 To 24
                    xs(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next
                Exit Sub
            End If
            ' Each point is offset from the one before it by WWoffsets(k) horizontally and WWdH(k)
            ' vertically. For example, xs(leftseg) = −5 with offsets 0.5, 0.2, 0.3 gives xs(24) =
            ' −5.5, xs(23) = −5.7 and xs(22) = −6.0.
            If lefts Then
                xs(24) = xs(leftseg) - guard.heightsdef.WWoffsets(1)
                s(24) = s(leftseg) + guard.heightsdef.WWdH(1)
                xs(23) = xs(24) - guard.heightsdef.WWoffsets(2)
                s(23) = s(24) + guard.heightsdef.WWdH(2)
                xs(22) = xs(23) - guard.heightsdef.WWoffsets(3)
                s(22) = s(23) + guard.heightsdef.WWdH(3)
                wblock1 = MODULE11.AppPath & "\Roads Blocks\" & "GR-l" & ".dwg"
                ' Only the first slot of each group gets cover code 6 and the block path. The
                ' other two slots carry only coordinates.
                Cover(24) = 6
                wblock(24) = wblock1
            Else
                For i = 22 To 24
                    xs(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next
            End If
            ' Mirrors the left side: offsets are added to xs instead of subtracted, so the rail
            ' extends rightward from rightseg. The WWdH steps are added the same way on both
            ' sides.
            If rights Then
                xs(56) = xs(rightseg) + guard.heightsdef.WWoffsets(1)
                s(56) = s(rightseg) + guard.heightsdef.WWdH(1)
                xs(57) = xs(56) + guard.heightsdef.WWoffsets(2)
                s(57) = s(56) + guard.heightsdef.WWdH(2)
                xs(58) = xs(57) + guard.heightsdef.WWoffsets(3)
                s(58) = s(57) + guard.heightsdef.WWdH(3)
                wblock1 = MODULE11.AppPath & "\Roads Blocks\" & "GR-r" & ".dwg"
                Cover(56) = 6
                wblock(56) = wblock1
            Else
                For i = 56 To 58
                    xs(i) = 0
                    s(i) = 0
                    Cover(i) = 0
                    wblock(i) = ""
                Next
            End If
            Exit Sub
ErrorHandler:
            Err.Clear()
        End Sub

    End Module

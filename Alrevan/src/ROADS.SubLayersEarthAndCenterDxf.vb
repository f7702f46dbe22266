' Works out per-material earth volumes between consecutive road stations, checks whether the
' current road has clothoid data, and writes DXF frames for a road's centerline points.
' ComputeSubLayersEarth fills the caller's vol1 array in three passes: it gathers material names,
' builds segments between neighbouring stations, then adds running totals. CenterDXF reads road
' rows from the shared DAO database `db` and uses the globals CurrentRoad and Globalvalue to pick
' roads. It hands each road's 1-based point arrays to CLDXFFrame once per border and copies each
' result to a numbered DXF file. Arrays here are 1-based and leave index 0 unused.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports AxDXFINPro51
Imports ADODB
Imports System.Runtime

Partial Module ROADS

    ''' <summary>
    ''' Fills vol1 with one entry per material found across the stations and returns the material
    ''' count in numL. For each material, the volumes between station pairs are stored in
    ''' roadvol(1..numst), with running totals and a grand total.
    ''' </summary>
    Public Sub ComputeSubLayersEarth(ByRef StationS() As ROADS.stshape, ByRef num As Short, ByRef vol1() As ROADS.RoadSubVol, ByRef numL As Short)
        'num=number of station

        Dim i As Object
        Dim k As Object
        Dim iii As Object
        Dim nnn As Object
        Dim aa As Object
        Dim kk As Object
        On Error GoTo error_Renamed
        Dim kc1 As Short
        Dim find As Boolean = False
        ' Only the first station that has shapes seeds the material list; nnn records where that
        ' station sits so the next pass starts after it.
        For k = 1 To num
            If StationS(k).nums > 0 Then
                ' Reallocating here discards whatever vol1 held on entry, so the caller's previous
                ' results never carry over.
                ReDim vol1(StationS(k).nums)
                nnn = k
                For i = 1 To StationS(k).nums ' ricerca dei materiali nella prima stazione della road e li carica in vol1(i).namematerial
                    vol1(i).nameMaterial = StationS(k).shapes(i).NameM
                Next i
                Exit For
            End If
        Next k
        ' carica dalla prossima stazione eventuali nomi del materiale che dovessero mancare
        For iii = nnn + 1 To num
            For i = 1 To StationS(iii).nums
                find = False
                ' Linear search of the names gathered so far; a name matches only on exact string
                ' equality.
                For k = 1 To UBound(vol1)
                    If StationS(iii).shapes(i).NameM = vol1(k).nameMaterial Then
                        find = True
                        Exit For
                    End If
                Next k


                ' Appending keeps earlier indexes stable, so material i keeps the same slot for
                ' the rest of the routine.
                If Not find Then
                    ReDim Preserve vol1(UBound(vol1) + 1)
                    kc1 = UBound(vol1)
                    vol1(UBound(vol1)).nameMaterial = StationS(iii).shapes(i).NameM
                End If
            Next i
            ' kc1 ends as the upper bound of vol1, which is the number of materials because slot 0
            ' is unused.
            kc1 = UBound(vol1)
        Next iii

        find = False
        If kc1 > 0 Then
            For i = 1 To kc1
                Dim z As Short = 0
                ' Stops at num - 1 because each pass pairs station k with station k + 1.
                For k = 1 To num - 1
                    find = False
                    ' find is reset for every shape, so each shape of this material in station k
                    ' that has a same-material partner in station k + 1 adds one segment. Two such
                    ' shapes give z two steps for the same station pair.
                    For kk = 1 To StationS(k).nums
                        find = False
                        If vol1(i).nameMaterial = StationS(k).shapes(kk).NameM Then
                            ' Only the first matching shape in the next station is paired, and aa
                            ' stays on it after Exit For so the volume call below can read its
                            ' area and width.
                            For aa = 1 To StationS(k + 1).nums
                                If vol1(i).nameMaterial = StationS(k + 1).shapes(aa).NameM Then
                                    find = True
                                    z = z + 1
                                    Exit For
                                End If
                            Next aa
                        End If
                        ' ReDim Preserve enlarges roadvol by one slot per matched segment, keeping
                        ' earlier segments in roadvol(1..z-1).
                        If find Then
                            ReDim Preserve vol1(i).roadvol(z)
                            vol1(i).roadvol(CInt(z)).St1 = StationS(k).st
                            vol1(i).roadvol(CInt(z)).st2 = StationS(k + 1).st
                            vol1(i).roadvol(CInt(z)).Name1 = StationS(k).Namest
                            vol1(i).roadvol(CInt(z)).Name2 = StationS(k + 1).Namest
                            Dim leng As Single
                            ' Segment length is the chainage difference. For example, stations at
                            ' 120 and 145 give 25.
                            leng = CSng(StationS(k + 1).st) - CSng(StationS(k).st)
                            ' The same CompVol call runs twice: once on the shapes' SQUARE values
                            ' for vol, and once on their widths for the square field.
                            vol1(i).roadvol(CInt(z)).vol = CompVol(StationS(k).shapes(kk).SQUARE, StationS(k + 1).shapes(aa).SQUARE, leng)
                            vol1(i).roadvol(z).square = CompVol(StationS(k).shapes(kk).width, StationS(k + 1).shapes(aa).width, leng)
                        End If

                    Next kk
                Next k
                ' numst is how many segments this material has; zero means it never appears in two
                ' consecutive stations.
                vol1(i).numst = z
            Next i
        End If
        numL = kc1
        If kc1 > 0 Then
            For i = 1 To kc1
                If vol1(i).numst > 0 Then
                    ' accumulated holds the total of all segments before this one. Segment 1 keeps
                    ' its default 0, and each later segment adds the previous one's vol. Segment
                    ' vols 10, 20 and 30 give accumulated values 0, 10 and 30.
                    If vol1(i).numst > 1 Then
                        vol1(i).roadvol(2).accumulated = vol1(i).roadvol(1).vol
                        vol1(i).roadvol(2).acsquare = vol1(i).roadvol(1).square
                        If vol1(i).numst > 2 Then
                            For k = 3 To vol1(i).numst
                                vol1(i).roadvol(k).accumulated = vol1(i).roadvol(k - 1).accumulated + vol1(i).roadvol(k - 1).vol
                                vol1(i).roadvol(k).acsquare = vol1(i).roadvol(k - 1).acsquare + vol1(i).roadvol(k - 1).square
                            Next k
                        End If
                    End If
                    ' Total equals the last segment's accumulated value plus its own vol. With
                    ' vols 10, 20 and 30 this is 30 + 30 = 60.
                    vol1(i).total = vol1(i).roadvol(CInt(vol1(i).numst)).accumulated + vol1(i).roadvol(CInt(vol1(i).numst)).vol
                End If
            Next i
        End If

        Exit Sub

' Any runtime error is cleared and the sub returns, leaving vol1 and numL as far as they had been
' filled.
error_Renamed:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns True when the road named by Globalvalue has a centerline row whose CLOT or CLOTOUT
    ''' field is non-empty.
    ''' </summary>
    Public Function IfCloto() As Boolean
        On Error GoTo errore
        Dim RecCLot As DAO.Recordset
        ' Single quotes in the road code are doubled so they stay inside the SQL string literal.
        RecCLot = db.OpenRecordset("SELECT * FROM CENTERLINES WHERE ROAD='" & Replace(Globalvalue, "'", "''") & "' AND (CLOT <> '' OR CLOTOUT <> '');")
        Dim hasClot As Boolean = RecCLot.RecordCount <> 0
        RecCLot.Close()
        Return hasClot
' On any error, control falls here and the function ends with the default return value False.
errore:
        Dim k = 0
    End Function

    ''' <summary>
    ''' Writes DXF frames of centerline points for the roads selected by CurrentRoad and the
    ''' CurrentRoad5 parameter.
    ''' </summary>
    Public Sub CenterDXF()
        On Error GoTo error_Renamed
        Dim NL As Short

        Dim Est() As Double
        Dim nord() As Double
        Dim clot() As Single
        Dim portni() As Single
        Dim scavo() As Single
        Dim stationName() As String

        Dim j As Short
        Dim L As Short
        Dim con As String
        Dim tipo As Short

        Dim Irecord As Short

        Dim RoadSet As DAO.Recordset

        Dim parameters As GeneralParameters.Parameters

        Dim col(MODULE11.Rod_Lr) As String

        'ora carico i parametri generali necessari
        GlobalParams.generalParam.readparameters(parameters)
        Dim RoadName As String

        Dim ss As Short

        ' Finds the road name by position: the row whose zero-based place in Roadslist equals
        ' CurrentRoad, provided its second field is not null.
        RoadSet = db.OpenRecordset("select  *  from Roadslist ", , )
        ss = 0
        Do While Not RoadSet.EOF
            If Not IsDBNull(RoadSet.Fields(1).Value) And ss = CurrentRoad Then
                RoadName = RoadSet.Fields(1).Value
                Exit Do
            End If
            ss = ss + 1
            RoadSet.MoveNext()
        Loop
        RoadSet.Close()

        Dim rdfCorr As DAO.QueryDef
        Dim roadProgTable As DAO.Recordset

        ' Fetches every Roadslist row that shares that name; each matching row is one road
        ' processed by the loop below.
        rdfCorr = db.CreateQueryDef("", "select  road,roadname from roadslist WHERE roadname='" & Replace(Trim(RoadName), "'", "''") & "'")
        roadProgTable = rdfCorr.OpenRecordset()

        rdfCorr.Close()

        ' Moving the cursor makes DAO report a usable RecordCount before it is used as the loop
        ' bound.
        If roadProgTable.RecordCount <> 0 Then
            roadProgTable.MoveNext()
            roadProgTable.MoveFirst()
        End If

        Dim nbrCorres As Short = roadProgTable.RecordCount
        For Irecord = 1 To nbrCorres

            ' When CurrentRoad5 is 1, only the row whose road code equals Globalvalue is drawn.
            ' When it is 0, every matching row is drawn.
            If (roadProgTable.Fields(0).Value = Globalvalue And parameters.CurrentRoad5 = 1) Or parameters.CurrentRoad5 = 0 Then

                If Not IsDBNull(roadProgTable.Fields(0).Value) Then
                    Dim corrRod As Object
                    Dim testoRoad As Object
                    testoRoad = db.CreateQueryDef("", "select  * from Centerlines WHERE road='" & Replace(Trim(roadProgTable.Fields(0).Value), "'", "''") & "'ORDER BY INDEXPUT ")


                    corrRod = testoRoad.OpenRecordset
                    testoRoad.Close()
                    testoRoad = Nothing

                    ' MoveLast then MoveFirst loads the whole DAO recordset, so RecordCount equals
                    ' the real point count.
                    If Not corrRod.EOF Then
                        corrRod.MoveLast()
                        corrRod.MoveFirst()
                    End If

                    ' At least two points are needed for a line; shorter roads skip straight to
                    ' the next road row.
                    If (corrRod.RecordCount < 2) Then
                        corrRod.Close()
                        GoTo CicloAvanti
                    End If

                    If corrRod.RecordCount > 0 Then
                        corrRod.MoveFirst()

                        ' Arrays are sized to RecordCount and filled from index 1, in INDEXPUT
                        ' order.
                        ReDim Est(corrRod.RecordCount)
                        ReDim nord(corrRod.RecordCount)
                        ReDim clot(corrRod.RecordCount)
                        ReDim portni(corrRod.RecordCount)
                        ReDim scavo(corrRod.RecordCount)
                        ReDim stationName(corrRod.RecordCount)


                        NL = corrRod.RecordCount

                        Dim tt As Short
                        tt = corrRod.RecordCount
                        ' A row with a null station name leaves every array slot at that index at
                        ' its default value.
                        For j = 1 To tt

                            If Not IsDBNull(corrRod.Fields(1).Value) Then

                                stationName(j) = corrRod.Fields(1).Value
                                Est(j) = corrRod.Fields(2).Value
                                nord(j) = corrRod.Fields(3).Value
                                ' Field 4, Clot and ClotOut go through PortVal only when not null;
                                ' otherwise they stay 0.
                                If Not IsDBNull(corrRod.Fields(4).Value) Then portni(j) = PortVal(corrRod.Fields(4).Value)
                                If Not IsDBNull(corrRod.Fields("Clot").Value) Then clot(j) = PortVal(corrRod.Fields("Clot").Value)
                                If Not IsDBNull(corrRod.Fields("ClotOut").Value) Then scavo(j) = PortVal(corrRod.Fields("ClotOut").Value)

                            End If
                            corrRod.MoveNext()
                        Next
                        corrRod.Close()


                    End If

                End If


                Dim ScTemp As Single
                ' A ScaTA below 1 means the scale comes from this road's layer setting. The layer
                ' slot is RoadsLayer + (Irecord - 1) * Rod_Lr, so the second road reads RoadsLayer
                ' + Rod_Lr.
                If parameters.ScaTA < 1 Then
                    ' A layer index below 1 falls back to a scale chosen from the width and height
                    ' of EXTENTS_MAX.
                    If layersScaleIndex(RoadsLayer + Irecord * MODULE11.Rod_Lr - MODULE11.Rod_Lr) >= 1 Then
                        ScTemp = scale_c(layersScaleIndex(RoadsLayer + Irecord * MODULE11.Rod_Lr - MODULE11.Rod_Lr))
                    Else
                        ScTemp = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                    End If

                Else
                    ScTemp = scale_c(CShort(parameters.ScaTA))
                End If

                If NL > 1 Then
                    ' One frame is produced per border, and L is passed to CLDXFFrame with the
                    ' road code and road name.
                    For L = 1 To bordercor2.Border.cnt
                        con = project & ".l0"
                        Dim con1 As String
                        con1 = project & ".l1"
                        Dxftable(0)

                        Dim oldl, newl As String
                        oldl = "LAYER0"
                        newl = "LAYER1"
                        ScTemp = 1
                        tipo = CLDXFFrame(stationName, Est, nord, clot, portni, scavo, NL, con, con1, oldl, newl, ScTemp, roadProgTable.Fields(0).Value, roadProgTable.Fields(1).Value, L)
                        ' The file at project.l0 is reused for every border, so it is copied to
                        ' FrameMakerName_L.dxf before the next border overwrites it.
                        FileCopy(con, AppPath & "\FrameMakerName_" & Trim(Str(L)) & ".dxf")
                    Next L
                End If
            End If
' Every road row, including skipped ones, moves the cursor on here, so Irecord and the recordset
' stay in step.
CicloAvanti:
55:
            roadProgTable.MoveNext()
        Next Irecord
        roadProgTable.Close()
        Exit Sub
' Errors are passed on to the caller, and frames written so far stay on disk.
error_Renamed:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


End Module

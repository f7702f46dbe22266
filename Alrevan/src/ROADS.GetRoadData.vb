' Loads road data from the project's DAO database into caller-supplied arrays, imports fixed-width
' cross-section text into per-road tables, and copies grid cells into the RoadSection form.
' GEtRoadData opens the shared db on first use. GetDesCl2 and GetGeoPackSec use db without opening
' it, so a call that opens it must come first. GEtRoadData and GetDesCl2 fill arrays from index 1
' and report the count through nIP. GetGeoPackSec reads from file number 3, which the caller must
' already have open. FillSides and FillSidesTYP read whichever grid row is current.
Option Strict Off
Option Explicit On

Imports DAO
Imports VB = Microsoft.VisualBasic

Partial Module ROADS
    ''' <summary>
    ''' Cache key from the last Save1 load that returned rows: ck holds the road key and cl holds
    ''' the project.
    ''' </summary>
    Dim ck, cl As String
    Public Function GEtRoadData(ByRef ip() As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clout() As Single, ByRef nIP As Short, ByVal GlobalVAL As String, Optional ByRef Save1 As Boolean = False, Optional ByRef roadind As String = "") As Boolean
        Dim findx, k As Object
        On Error GoTo errorhandler
        ' Fast path for repeat Save1 calls on the same road and project. It returns True without
        ' querying, relying on the caller's arrays and the nIP above 1 still being intact from the
        ' earlier load.
        If Save1 And ck = If(roadind = "", GlobalVAL, roadind) And nIP > 1 And cl = trueproject Then
            GEtRoadData = True
            Exit Function
        End If
        ' The database opens lazily from project & ".rod" in the default workspace and stays open
        ' in the shared db for the other routines.
        If db Is Nothing Then
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase((project & ".rod"))
        End If
        Dim sqlwor As DAO.QueryDef
        Dim Rslt As DAO.Recordset
        Dim ippxz, ipXstr, ipYstr, Clostr, Routstr As String
        ' Both branches run the same parameterized query. The road is roadind when given,
        ' otherwise GlobalVAL.
        If roadind = "" Then
            sqlwor = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select distinct *  from CENTERLINES WHERE road=[pRoad] ORDER BY INDEXPUT")
            sqlwor.Parameters("pRoad").Value = GlobalVAL
        Else
            sqlwor = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select distinct *  from CENTERLINES WHERE road=[pRoad] ORDER BY INDEXPUT")
            sqlwor.Parameters("pRoad").Value = roadind
        End If
        Rslt = sqlwor.OpenRecordset
        sqlwor.Close()
        sqlwor = Nothing
        ' With no rows the arrays are left as they were and the cache key is not updated.
        If Rslt.RecordCount = 0 Then
            GEtRoadData = False
            Rslt.Close()
            Exit Function
        Else
            If Save1 Then
                cl = trueproject
                ck = If(roadind = "", GlobalVAL, roadind)
            End If
        End If
        ' The MoveLast/MoveFirst pair is needed so RecordCount reflects every row before the
        ' arrays are sized and the loop is bounded.
        Rslt.MoveLast()
        Rslt.MoveFirst()
        ' The arrays get RecordCount + 1 slots because filling starts at index 1 and index 0 stays
        ' at its default.
        ReDim ip(Rslt.RecordCount)
        ReDim X(Rslt.RecordCount)
        ReDim Y(Rslt.RecordCount)
        ReDim clo(Rslt.RecordCount)
        ReDim clout(Rslt.RecordCount)
        ReDim r(Rslt.RecordCount)
        ' findx is the next write slot. A row whose second field is null is skipped without
        ' advancing it. With rows A, null, B, A lands in slot 1 and B in slot 2, giving nIP = 2.
        ' With rows A, null, findx is pulled back to 1 at EOF, so nIP = 1.
        findx = 1
        If Not Rslt.RecordCount = 0 Then
            For k = 1 To Rslt.RecordCount
                If Not IsDBNull(Rslt.Fields(1).Value) Then
                    If Not IsDBNull(Rslt.Fields("ip").Value) Then
                        ip(findx) = Rslt.Fields("ip").Value
                    End If
                    If Not IsDBNull(Rslt.Fields(2).Value) Then
                        ipXstr = Rslt.Fields(2).Value
                        ' Stored values are text, passed through ConvertPoint and then implicitly
                        ' converted into the numeric array slot. This works only because Option
                        ' Strict is Off.
                        ippxz = ConvertPoint(ipXstr)
                        X(findx) = ippxz
                        ipXstr = ""
                        ippxz = ""
                    End If

                    If Not IsDBNull(Rslt.Fields(3).Value) Then
                        ipYstr = Rslt.Fields(3).Value
                        ippxz = ConvertPoint(ipYstr)
                        Y(findx) = ippxz
                        ipYstr = ""
                        ippxz = ""
                    End If

                    ' Clot and ClotOut are read by name. Tables lacking them raise 3265, which the
                    ' handler resumes past.
                    If Not IsDBNull(Rslt.Fields("Clot").Value) Then
                        Clostr = Rslt.Fields("Clot").Value
                        ippxz = ConvertPoint(Clostr)
                        clo(findx) = ippxz
                        Clostr = ""
                        ippxz = ""
                    End If

                    If Not IsDBNull(Rslt.Fields("ClotOut").Value) Then
                        Clostr = Rslt.Fields("ClotOut").Value
                        ippxz = ConvertPoint(Clostr)
                        clout(findx) = ippxz
                        Clostr = ""
                        ippxz = ""
                    End If

                    If Not IsDBNull(Rslt.Fields(4).Value) Then
                        Routstr = Rslt.Fields(4).Value
                        ippxz = ConvertPoint(Routstr)
                        r(findx) = ippxz
                        Routstr = ""
                        ippxz = ""
                    End If

                    Rslt.MoveNext()
                    If Rslt.EOF Then Exit For
                    findx = findx + 1
                Else
                    Rslt.MoveNext()
                    If Rslt.EOF Then
                        findx = findx - 1
                        Exit For
                    End If
                End If
            Next k
        End If
        ' nIP counts stored points. Fewer than two means False, even though the arrays were
        ' already resized.
        nIP = findx
        Rslt.Close()
        Rslt = Nothing
        If nIP <= 1 Then
            GEtRoadData = False
        Else
            GEtRoadData = True
        End If
        Exit Function
errorhandler:
        ' Error 3080, and 3265 (no clot or clotout field in a table made before AddToDBClot), resume
        ' at the next statement. Any other error returns False.
        Select Case Err.Number
            Case 3080, 3265
                Resume Next
            Case Else
                GEtRoadData = False
                Exit Function

        End Select

    End Function

    ''' <summary>
    ''' Reads ST, ELEVATION and tt for one road from LONgDES into lh, h and r from index 1. nIP is
    ''' set to 0 on any error or when fewer than two rows are stored.
    ''' </summary>
    Public Function GetDesCl2(ByRef lh() As Single, ByRef h() As Single, ByRef r() As Single, ByRef nIP As Short, Optional ByRef RoadTag As String = "")
        On Error GoTo errorhandler
        Dim errFlag As Object
        Dim findx As Short
        Dim sqlwor As DAO.QueryDef
        Dim Rslt As DAO.Recordset

        Dim i As Short
        ' Comparing a String with Nothing treats Nothing as "", so an empty RoadTag also falls
        ' back to Globalvalue.
        If RoadTag = Nothing Then
            sqlwor = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road=[pRoad] ORDER BY INDEXPUT")
            sqlwor.Parameters("pRoad").Value = Globalvalue
        Else
            sqlwor = db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road=[pRoad] ORDER BY INDEXPUT")
            sqlwor.Parameters("pRoad").Value = RoadTag
        End If
        Rslt = sqlwor.OpenRecordset
		sqlwor.Close()
		sqlwor = Nothing
		
		' MoveLast fails on an empty recordset, so it is guarded. With no rows the loop never
		' runs, findx stays 1 and nIP ends as 0.
		If Not Rslt.EOF Then
			Rslt.MoveLast()
			Rslt.MoveFirst()
		End If
		ReDim lh(Rslt.RecordCount)
		ReDim h(Rslt.RecordCount)
		ReDim r(Rslt.RecordCount)
        nIP = 0
        findx = 1
        For i = 1 To Rslt.RecordCount

            ' Field indexes follow the SELECT list: 1 = ST, 2 = ELEVATION, 3 = tt. Rows with a
            ' null ST are skipped the same way as in GEtRoadData.
            If Not IsDBNull(Rslt.Fields(1).Value) Then
                If Not IsDBNull(Rslt.Fields(1).Value) Then lh(findx) = Rslt.Fields(1).Value
                If Not IsDBNull(Rslt.Fields(2).Value) Then h(findx) = Rslt.Fields(2).Value
                If Not IsDBNull(Rslt.Fields(3).Value) Then r(findx) = Rslt.Fields(3).Value
                Rslt.MoveNext()
                If Rslt.EOF Then Exit For
                findx = findx + 1
            Else
                Rslt.MoveNext()
                If Rslt.EOF Then
                    findx = findx - 1
                    Exit For
                End If
            End If
        Next i
        nIP = findx

        If nIP <= 1 Then
            nIP = 0
        End If
        Rslt.Close()
        Rslt = Nothing
        Exit Function
errorhandler:
        ' All errors are swallowed and nIP is set to 0.
        Select Case Err.Number
            Case Else
                errFlag = 0
                nIP = 0
        End Select
    End Function

    ''' <summary>
    ''' When aaa is blank, reads fixed-width lines from file 3 into the section table Globalvalue
    ''' &amp; str2 and the names table. It then rebuilds SectionsList and stores rounded offset
    ''' extents for the selected road in roadslist. Error 52 exits; every other error resumes at the
    ''' next statement.
    ''' </summary>
    Function GetGeoPackSec(ByRef fname As String, ByRef str2 As String, ByRef aaa As String) As Object
        Dim t(80), u(80), minX, maxX As Single
        On Error GoTo errorhandler
        Dim strUCS, as4, listdeta As String
        Dim text, chain, strq, MatchCh As String
        Dim rs, rs1, rs2 As Recordset
        Dim K, kk5, ipnt, i As Short
        Dim kk6, Ksr, stationVal As Single
        Dim ImportCh As Boolean
        Dim arrstation(200) As Double
        Dim arrheight(200) As Double

        Dim STIND As String
        Dim ksx, plusPos, irow As Object

        as4 = Globalvalue & "names"

		' Sentinel station, so the first parsed line always starts a new section.
		Ksr = -5000.55
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		maxX = 0
		minX = 0
		' Both tables are emptied even when aaa is non-blank and nothing is imported.
		db.Execute("delete * from " & Globalvalue & str2 & " ")
        db.Execute("delete * from " & as4 & " ")
        rs = db.OpenRecordset(Globalvalue & str2)
        rs1 = db.OpenRecordset(Globalvalue & "names")
        If Trim(aaa) = "" Then
            ipnt = 1
            Do
                listdeta = ""
                listdeta = LineInput(3)
                If Len(listdeta) Then
                    ' Import stops at the first empty line or one whose columns 20–29 are not
                    ' numeric.
                    If IsNumeric(Mid(listdeta, 20, 10)) Then
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                MatchCh = ""
                ' The station token runs up to the first space in "km+m" form. For "2+150.5", the
                ' value is 2 * 1000 + 150.5 = 2150.5. A line with a blank token reuses the
                ' previous station.
                MatchCh = Left(listdeta, InStr(listdeta, " ") - 1)

                If Trim(MatchCh) <> "" Then
                    chain = MatchCh
                    strq = MatchCh
                    plusPos = InStr(strq, "+")
                    text = MyCsng(Left(strq, plusPos - 1)) * 1000 + CDbl(Mid(strq, plusPos + 1))
                    stationVal = MyCsng(text)
                End If

                strUCS = chain
                ' A new station flushes the buffered points of the previous one through
                ' AddNewSection and adds a names row with a running INDEXPUT. Lines repeating the
                ' same station append to the current section.
                If stationVal <> Ksr Then
                    ipnt = 1
                    ImportCh = False
                    If kk5 Then
                        AddNewSection(kk6, arrstation, arrheight, kk5, rs)
                    End If
                    K = K + 1
                    rs1.AddNew()
                    rs1.Fields("INDEXPUT").Value = K
                    rs1.Fields("st").Value = stationVal
                    rs1.Fields(1).Value = strq
                    rs1.Update(1, False)
                    Ksr = CSng(text)
                    kk6 = stationVal
                    kk5 = 0
                End If
                ' Each line holds up to five 24-character pairs: a 12-character height, then a
                ' 12-character offset. For ksx = 2, the height is at column 42 and the offset at
                ' column 54. An "L" suffix negates the offset and an "R" suffix is just stripped.
                For ksx = 1 To 5
                    If Trim(Mid(listdeta, 18 + 24 * (ksx - 1) + 12, 12)) <> "" Then
                        STIND = Trim(Mid(listdeta, 18 + 24 * (ksx - 1) + 12, 12))
                        If UCase(Right(STIND, 1)) = UCase("L") Then STIND = -CDbl(Left(STIND, Len(STIND) - 1))
                        If UCase(Right(STIND, 1)) = UCase("R") Then STIND = Left(STIND, Len(STIND) - 1)
                        ' Starting from 0, minX collects the largest offset and maxX the most
                        ' negative one.
                        If MyCsng(STIND) > minX Then minX = MyCsng(STIND)
                        If MyCsng(STIND) < maxX Then maxX = MyCsng(STIND)

                        ' The point buffers hold 201 entries per section, indexed from kk5 = 0.
                        arrstation(kk5) = MyCsng(STIND)
                        arrheight(kk5) = MyCsng(Mid(listdeta, 18 + 24 * (ksx - 1), 12))
                        kk5 = kk5 + 1
                    End If
                Next ksx
            Loop Until EOF(3)

            ' Flushes the last section, which no later station change would trigger.
            AddNewSection(kk6, arrstation, arrheight, kk5, rs)

            rs1.Close()
            rs1 = db.OpenRecordset(Globalvalue & "names")
            If rs1.RecordCount <> 0 Then rs1.MoveFirst()

            ' The grid keeps its header row and adds one row per names record with a non-null
            ' second field. Column 1 gets that field and column 2 gets the first field.
            With RoadSection.SectionsList
                .redraw = False
                .Rows = 1
                If (rs1.RecordCount > 0) Then
                    For irow = 0 To (rs1.RecordCount - 1)
                        If Not IsDbNull(rs1.Fields(1).Value) Then
                            .Rows = .Rows + 1
                            .col = 1
                            .row = .Rows - 1
                            .text = rs1.Fields(1).Value
                            .col = 2
                            If Not IsDbNull(rs1.Fields(0).Value) Then .text = rs1.Fields(0).Value
                        End If
                        rs1.MoveNext()
                    Next irow
                End If
                .redraw = True
            End With

            ArrangeNeg(rs1, Globalvalue & str2)

            rs1.Close()
            rs1 = Nothing
            rs.Close()
            rs = Nothing
            ' Moves to the roadslist row whose RoadName matches the road selected in
            ' RoadSection.Roadselect.
            rs2 = db.OpenRecordset("roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs2.MoveLast()
            rs2.MoveFirst()
            For i = 0 To rs2.RecordCount
                If rs2.Fields("RoadName").Value = Trim(RoadNames((RoadSection.Roadselect.Text))) Then
                    Exit For
                Else
                    rs2.MoveNext()
                End If
            Next i
            ' Positive extents round up unless the fraction is below 0.1, so 12.2 gives 13 and
            ' 12.05 gives 12. Negative values round down: -3.2 gives -4 for minX here and -5 for
            ' maxX below.
            If minX > 0 Then
                minX = Int(minX + 0.9)
            ElseIf minX < 0 Then
                minX = Int(minX)
            End If


            If maxX > 0 Then
                maxX = Int(maxX + 0.9)
            ElseIf maxX < 0 Then
                maxX = Int(maxX - 0.9)
            End If
            rs2.Edit()
            rs2.Fields(3).Value = minX
            rs2.Fields(4).Value = maxX
            rs2.Update(1, False)
            rs2.Close()
            rs2 = Nothing
            RoadSection.Right5.Text = minX
            RoadSection.Left5.Text = maxX
        Else
            rs1.Close()
            rs1 = Nothing
            rs.Close()
            rs = Nothing
        End If
        Exit Function
errorhandler:
        If Err.Number = 52 Then
            Exit Function
        Else
            Resume Next
        End If

    End Function
    ''' <summary>
    ''' Sorts by station and moves each elevation with its station. Because j stops at 2, only
    ''' positions 1 to count − 1 take part, and position 0 is never compared. Errors end the sub
    ''' silently.
    ''' </summary>
    Public Sub SortByStationForGEOPACK(ByRef dblStations() As Double, ByRef dblElevations() As Double, ByVal count As Short)
        On Error GoTo errorhandler

        Dim i, j As Short

        For i = 0 To count - 1
            For j = i To 2 Step -1
                If dblStations(j) < dblStations(j - 1) Then
                    SWAP(dblStations(j), dblStations(j - 1))
                    SWAP(dblElevations(j), dblElevations(j - 1))
                End If
            Next j
        Next i

        Exit Sub
errorhandler:

    End Sub
    ''' <summary>
    ''' Copies the current SectionsList row into the form. Columns 4–11 go to the cut/fill text
    ''' boxes. Columns 12 and 13 set the closure check states, falling back to
    ''' CloseDesignToExOrStruct from the general parameters when a cell is empty.
    ''' </summary>
    Function FillSides() As Object
        Dim GPARAM As GeneralParameters.Parameters
        generalParam.readparameters(GPARAM)
        With RoadSection.SectionsList
            .col = 4
            RoadSection.CutLeft1.Text = .text
            .col = 5
            RoadSection.FillLeft1.Text = .text
            .col = 6
            RoadSection.CutRight1.Text = .text
            .col = 7
            RoadSection.FillRight1.Text = .text
            .col = 8
            RoadSection.CutLeft2.Text = .text
            .col = 9
            RoadSection.FillLeft2.Text = .text
            .col = 10
            RoadSection.CutRight2.Text = .text
            .col = 11
            RoadSection.FillRight2.Text = .text
            .col = 12
            If .text <> "" Then
                RoadSection.Closure.CheckState = CShort(.text)
            Else
                RoadSection.Closure.CheckState = GPARAM.CloseDesignToExOrStruct
            End If
            .col = 13
            If .text <> "" Then
                RoadSection.ClosureR.CheckState = CShort(.text)
            Else
                RoadSection.ClosureR.CheckState = GPARAM.CloseDesignToExOrStruct
            End If
        End With
    End Function
    ''' <summary>
    ''' Copies columns 3–10 of the current TypicalList row into the typical cut/fill boxes, showing
    ''' the "-5000" marker as blank. An error skips the remaining columns.
    ''' </summary>
    Function FillSidesTYP() As Object
        On Error GoTo errorhandler
        With RoadSection.TypicalList
            .col = 3
            If .text <> "-5000" Then
                RoadSection.TYLCUT.Text = .text
            Else
                RoadSection.TYLCUT.Text = ""
            End If
            .col = 4
            If .text <> "-5000" Then
                RoadSection.TYLFIL.Text = .text
            Else
                RoadSection.TYLFIL.Text = ""
            End If
            .col = 5
            If .text <> "-5000" Then
                RoadSection.TYRCUT.Text = .text
            Else
                RoadSection.TYRCUT.Text = ""
            End If
            .col = 6
            If .text <> "-5000" Then
                RoadSection.TYRFILL.Text = .text
            Else
                RoadSection.TYRFILL.Text = ""
            End If
            .col = 7
            If .text <> "-5000" Then
                RoadSection.TYLCUT1.Text = .text
            Else
                RoadSection.TYLCUT1.Text = ""
            End If
            .col = 8
            If .text <> "-5000" Then
                RoadSection.TYLFIL1.Text = .text
            Else
                RoadSection.TYLFIL1.Text = ""
            End If
            .col = 9
            If .text <> "-5000" Then
                RoadSection.TYRCUT1.Text = .text
            Else
                RoadSection.TYRCUT1.Text = ""
            End If
            .col = 10
            If .text <> "-5000" Then
                RoadSection.TYRFILL1.Text = .text
            Else
                RoadSection.TYRFILL1.Text = ""
            End If
        End With
errorhandler:
    End Function
End Module

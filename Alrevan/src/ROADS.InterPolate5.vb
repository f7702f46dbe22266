' Walks the stations of the project's names table in index order and fills in cross sections for
' stations that have no usable geometry in a target table chosen by tbl and level. A left
' reference section is loaded through MakeCurrent or MakeCurrent2. Stations without usable
' geometry are queued. When the next station that has geometry arrives, it is loaded as the right
' reference, and each queued station goes through RoadLayout.polateSectD and then InterFill. For
' tbl 0, 1 and 4 the result is also combined with existing data through InterGetExist, Mergetables
' and RoadSect.Dikur, and end points are written to the form grids. Runtime errors go to a handler
' that mostly resumes at the next statement.
Option Strict Off
Option Explicit On

Imports System.Reflection

Partial Module ROADS

    ''' <summary>
    ''' Interpolates the missing sections of one target table. level and tbl select the table and
    ''' the branch taken for each queued station. Results go to the database through InterFill and
    ''' to the RoadSection form, not through a return value.
    ''' </summary>
    Public Function InterPolate5(ByRef level As Short, ByRef tbl As Short, ByRef leftx As Single, ByRef rightx As Single)

        ' The left reference section: Section, OrgLSection and ederOrgLSection hold the last
        ' station that has stored geometry. Each array of 81 slots (0 to 80) holds one point per
        ' slot.
        Dim Section(80) As Single
        Dim OrgLSection(80) As Single
        Dim ederOrgLSection(4) As Single
        ' The right reference section, filled by MakeCurrent2 once the next station with geometry
        ' is reached after a run of queued stations.
        Dim Section2(80) As Single
        Dim OrgRSection(80) As Single
        Dim ederOrgRSection(4) As Single

        Dim cent As Single
        Dim NewSect As Single

        Dim OrgLSection1(80) As Single
        Dim OrgRSection1(80) As Single
        Dim gridSlope2(4) As Single

        Dim Centerx(80) As Single
        Dim Centery(80) As Single
        Dim OrgCentx(80) As Single
        Dim OrgCenty(80) As Single
        Dim curSlopes As RoadLayout.VarSlopes

        Dim recSect As DAO.Recordset
        Dim NewRecSect As DAO.Recordset
        Dim NewSectName As String
        Dim OrgSectName As String
        Dim basinSects As Short
        Dim indexSect As Short
        Dim x As Short
        Dim inc As Object
        Dim i As Object
        Dim j As Object
        Dim bIndex As Object
        Dim lastSt As Object
        Dim countSt As Object

        ' Receives Mergetables' combination of the basin points (Centerx1/Centery1) and the exist
        ' points (Centerx/Centery) for the tbl 1/4 branch.
        Dim MergedX(80) As Single
        Dim MergedY(80) As Single
        Dim Centerx1(80) As Single
        Dim Centery1(80) As Single
        Dim OrgLSection11(80) As Single
        Dim OrgRSection11(80) As Single
        Dim OrgCentx1(80) As Single
        Dim OrgCenty1(80) As Single

        ' Codes of the left reference. After each interpolated run they are overwritten with the
        ' right reference's errors2, errors2345 and errors23457.
        Dim down(80) As Short
        Dim errors1(80) As Short
        Dim errors2(80) As Short
        Dim up(80) As String
        Dim errors123456(80) As String
        Dim errors2345(80) As String

        Dim ind As Short
        Dim STname As String
        Dim gridEle As Single

        ' Slots 0 and 80 are set to 1 when the exist data returns a nonzero first or last point,
        ' which marks the section ends before InterFill runs.
        Dim errors(80) As Short
        Dim errors11(80) As Short
        Dim varSlopes1 As RoadLayout.VarSlopes
        curSlopes.Initialize()
        varSlopes1.Initialize()

        Dim Rsects() As SectionDes3
        Dim rsect As DAO.Recordset
        Dim basina() As String
        Dim lyList() As String
        Dim onlyoneSection(,) As Single

        Dim Codes(80) As String
        Dim errors23457(80) As String
        Dim errors12345689(80) As String

        Dim k As Short
        Dim OrgSectName1 As String
        Dim Statn As String
        Dim scount1 As Short
        Dim sCodes1() As String
        Dim sValues1() As Single
        Dim doca As Boolean
        Dim px As String
        Dim contextPoint1 As Short
        Dim contextPoint111 As Short

        ' Base elevation read from the form. Hconvern uses it when the end-point heights are
        ' written into the grids.
        gridEle = MyCsng(ConvertPoint(RoadSection.Elevation1.Text))

        ' Every runtime error below jumps to L0, which retries or skips the failing statement
        ' instead of leaving the function.
        On Error GoTo L0

        Dim doc1 As Boolean = True
        My.Forms.ew.ProgressBar.Visible = True
        My.Forms.ew.ProgressBar.Value = CInt(percent)
        ' The names table lists every station. Ordering by indexput sets the order in which the
        ' walk visits them.
        OrgSectName = Trim(Globalvalue) & "names"
        recSect = db.OpenRecordset("SELECT * FROM " & OrgSectName & "  order by indexput",
        DAO.RecordsetTypeEnum.dbOpenDynaset, Missing.Value, Missing.Value)
        ' Maps tbl to the table that receives the interpolated rows. tbl 0 uses basin1, 1 uses
        ' structure1 and 3 uses exist1. tbl 2 picks exist1, basin1 or structure1 for level 0, 1 or
        ' 2.
        Select Case tbl
            Case 0
                NewSectName = Trim(Globalvalue) & "basin1"
            Case 1
                NewSectName = Trim(Globalvalue) & "structure1"
            Case 2
                If level = 0 Then 'holes
                    NewSectName = Trim(Globalvalue) & "exist1"
                Else
                    If level = 1 Then 'figure
                        NewSectName = Trim(Globalvalue) & "basin1"
                    Else
                        If level = 2 Then 'cover
                            NewSectName = Trim(Globalvalue) & "structure1"
                        End If
                    End If
                End If
            Case 3
                NewSectName = Trim(Globalvalue) & "exist1"

        End Select

        ' A DAO dynaset reports a nonzero RecordCount as soon as it has any row, so this test only
        ' tells whether the table is empty.
        If recSect.RecordCount <> 0 Then recSect.MoveFirst()

        ' Rows missing indexput or offset are removed first so they are never read back as section
        ' points.
        db.Execute("delete  * FROM " & NewSectName & " where indexput is Null or offset is Null ;", Missing.Value)
        NewRecSect = db.OpenRecordset("SELECT  * FROM " & _
                   NewSectName & " where trim(st)='" & Trim(Replace(recSect.Fields("st").Value, "'", "''")) & "' order by indexput  ;",
                   DAO.RecordsetTypeEnum.dbOpenDynaset, Missing.Value, Missing.Value)

        ' MoveLast makes RecordCount the true row count. The exit below needs the exact value 1.
        If NewRecSect.RecordCount <> 0 Then NewRecSect.MoveLast()
        ' If the first station's target data is a single row with INDEXPUT 1, nothing is
        ' interpolated and both recordsets are closed.
        If NewRecSect.RecordCount = 1 Then
            If CShort(NewRecSect.Fields("INDEXPUT").Value) = 1 Then
                recSect.Close() : NewRecSect.Close()
                Exit Function
            End If
        End If
        If NewRecSect.RecordCount <> 0 Then
            NewRecSect.MoveFirst()
            x = 0
        End If

        ' Skips forward through names until a station has rows in the target table. x counts the
        ' skipped rows. recSect stays on the matching row, which becomes the first left reference.
        While (NewRecSect.RecordCount = 0 And recSect.EOF = False) And recSect.RecordCount <> 0
            NewRecSect.Close()
            NewRecSect = db.OpenRecordset("SELECT   * FROM  " & _
            NewSectName & "  where trim(st)='" & Trim(Replace(recSect.Fields("st").Value, "'", "''")) & "'" & " " & _
            " order by indexput ",
            DAO.RecordsetTypeEnum.dbOpenDynaset, Missing.Value, Missing.Value)
            If NewRecSect.RecordCount = 0 Then
                recSect.MoveNext()
                x = x + 1
            End If

            ' j starts empty, so it counts from 1. After 7000 passes the function gives up and
            ' closes both recordsets.
            j = j + 1
            If j = 7000 Then
                recSect.Close() : NewRecSect.Close()
                Exit Function
            End If

        End While
        ' No station in names has target rows, so there is no reference to interpolate from.
        If NewRecSect.RecordCount = 0 Then
            recSect.Close() : NewRecSect.Close()
            Exit Function
        End If
        indexSect = 1
        Dim gridH As Single
        Dim La As Boolean
        La = False
        Dim Left As Boolean
        Left = False
        ' Fills onlyoneSection from the SectionsList grid. Below, its first index is taken from
        ' the names row's INDEXPUT, and column 1 is passed to the section routines.
        GetRealH(My.Forms.RoadSection.SectionsList, onlyoneSection)
        ' Loads the first matched station as the left reference and sets gridH, which every later
        ' interpolation call uses.
        MakeCurrent(NewRecSect, recSect, gridH, Section, OrgLSection, ederOrgLSection, onlyoneSection(CInt(recSect.Fields("INDEXPUT").Value), 1), tbl, down, errors, up, Codes, curSlopes, Left, La)
        STname = recSect.Fields("st").Value
        If System.Windows.Forms.Cursor.Current.Equals(Cursors.Default) = True Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        End If
        percent = My.Forms.ew.ProgressBar.Value
        ' RecordCount is exact only after MoveLast, so the position is saved as a bookmark and
        ' restored. inc spreads 20 progress points over the rows. For example, 40 rows gives 0.5
        ' per row.
        If recSect.RecordCount <> 0 Then
            Dim bm As Object = recSect.Bookmark
            recSect.MoveLast()
            inc = 20 / recSect.RecordCount
            recSect.Bookmark = bm
        End If
        SectArray(Globalvalue, sCodes1, sValues1, scount1, True)
        ' Only numeric stations are read, ordered by their numeric value, so all rows of one
        ' station arrive together.
        rsect = db.OpenRecordset("SELECT * FROM  " & NewSectName & " where isNumeric(st)=true ORDER BY  csng(st) asc", Missing.Value, Missing.Value, Missing.Value)
        If rsect.RecordCount <> 0 Then
            rsect.MoveNext()
            rsect.MoveFirst()
        End If
        ' Rsects starts at scount1 + 1 entries and grows with ReDim Preserve when more stations
        ' appear. Entry 0 stays unused because countSt is raised before the first store.
        ReDim Rsects(scount1)
        For i = 0 To scount1
            Rsects(i).Initialize()
        Next

        countSt = 0
        lastSt = 0
        While rsect.EOF = False
            ' Rows with a station of 0 or less are ignored. lastSt starts at 0, so the first
            ' positive station always opens entry 1.
            If rsect.Fields("st").Value > 0 Then
                If lastSt <> rsect.Fields("st").Value Then
                    countSt = countSt + 1
                    lastSt = rsect.Fields("st").Value
                    If countSt > UBound(Rsects) Then
                        ReDim Preserve Rsects(countSt)
                    End If
                End If
                Rsects(countSt).st = lastSt
                px = rsect.Fields("Elevation").Value
                ' INDEXPUT is 1-based, and each point is stored at slot INDEXPUT - 1. For example,
                ' INDEXPUT 1 goes to slot 0. Text values go through ConvertPoint before conversion
                ' to Single.
                Rsects(countSt).Elev(rsect.Fields("INDEXPUT").Value - 1) = MyCsng(ConvertPoint(px))
                px = ""
                Rsects(countSt).INDEXPUT(rsect.Fields("INDEXPUT").Value - 1) = rsect.Fields("INDEXPUT").Value
                px = rsect.Fields("offset").Value
                Rsects(countSt).offset(rsect.Fields("INDEXPUT").Value - 1) = MyCsng(ConvertPoint(px))
                px = ""
                If Not IsDBNull(rsect.Fields("Cover").Value) Then
                    Rsects(countSt).Cover(rsect.Fields("INDEXPUT").Value - 1) = rsect.Fields("Cover").Value
                End If
                ' Sublayer data is read only for the structure case.
                If tbl = 1 Then
                    If Not IsDBNull(rsect.Fields("Layers").Value) Then
                        Rsects(countSt).sublayer(rsect.Fields("INDEXPUT").Value - 1) = rsect.Fields("Layers").Value
                    End If
                End If
                If Not IsDBNull(rsect.Fields("wallblock").Value) Then
                    px = rsect.Fields("wallblock").Value
                    Rsects(countSt).WALL(rsect.Fields("INDEXPUT").Value - 1) = RoadSect.NewBlockPath(px)
                    px = ""
                Else
                    ' Rows without a wall block get this fixed placeholder text, so each filled
                    ' slot holds a value.
                    Rsects(countSt).WALL(rsect.Fields("INDEXPUT").Value - 1) = "/                   "
                End If
                ' count is the number of points read for this station.
                Rsects(countSt).count = Rsects(countSt).count + 1
            End If
            rsect.MoveNext()
        End While
        rsect.Close()

        While recSect.EOF = False
            ' Moving first means the station already loaded as the left reference is never queued
            ' or passed to MakeCurrent2.
            recSect.MoveNext()
            x = x + 1
            ' The progress value is written only while it is at most 100. percent keeps growing by
            ' inc.
            If percent <= 100 Then
                My.Forms.ew.ProgressBar.Value = CInt(percent)
            End If
            percent = percent + inc
            If recSect.EOF = False Then
                ' Stations are compared as numbers, so text such as "10" and "10.0" counts as the
                ' same station. indexSect counts distinct consecutive stations from 1.
                If MyCsng(STname) <> MyCsng(recSect.Fields("st").Value) Then
                    indexSect = indexSect + 1
                    STname = recSect.Fields("st").Value
                End If
                If recSect.EOF = True Then
                    Exit While
                End If
                Dim find1 As Boolean
                find1 = False
                ' Matches the names station against each stored station as text. Trim(Str()) drops
                ' the leading space that Str gives a positive number. For example, 12.5 becomes
                ' "12.5".
                For i = 1 To countSt
                    If (recSect.Fields("st").Value) = Trim(Str(Rsects(i).st)) Then
                        find1 = True
                        Exit For
                    End If
                Next

                If find1 = True Then
                    ' doca is set only when a match was found. When none was found, the test below
                    ' is already true through find1.
                    doca = ChechkIfDikurr(Rsects(i))
                End If

                ' A station with no stored geometry, or one that ChechkIfDikurr flags, is queued.
                ' basina keeps its station text and lyList keeps its INDEXPUT. Both arrays keep
                ' one spare slot at the end.
                If find1 = False Or (doca = True And recSect.EOF = False) Then
                    basinSects = basinSects + 1
                    ReDim Preserve basina(basinSects)
                    basina(basinSects - 1) = recSect.Fields("st").Value
                    ReDim Preserve lyList(basinSects)
                    lyList(basinSects - 1) = recSect.Fields("INDEXPUT").Value
                Else
                    ' A station with usable geometry that follows a queue closes the run, so every
                    ' queued station lies between the left reference and this one.
                    If basinSects > 0 Then
                        ind = indexSect
                        If indexSect > UBound(onlyoneSection) Then
                            ind = UBound(onlyoneSection)
                        End If

                        ' Loads this station as the right reference. Its codes go to errors2,
                        ' errors2345 and errors23457, which are copied into the left-side arrays
                        ' after the run.
                        MakeCurrent2(Rsects(i), recSect, cent, Section2, OrgRSection, ederOrgRSection, onlyoneSection(CInt(recSect.Fields("INDEXPUT").Value), 1), tbl, errors2, errors11, errors2345, errors23457, curSlopes, find1)

                        Select Case tbl
                            Case 1, 4


                                ' Both existing data sets are loaded once per run and shared by
                                ' all queued stations in it.
                                Dim basin(), exist() As Section
                                ReDim basin(scount1)
                                ReDim exist(scount1)

                                For k = 0 To scount1
                                    basin(k).Initialize()
                                    exist(k).Initialize()
                                Next

                                OrgSectName = "basin1"
                                OrgSectName1 = ""
                                GetExistForInterpolate(OrgSectName, exist, OrgSectName1)
                                OrgSectName = "exist1"
                                OrgSectName1 = ""
                                GetExistForInterpolate(OrgSectName, basin, OrgSectName1)

                                ' Each queued station is interpolated by its station value. For
                                ' example, with references at 100 and 140, the queued station 120
                                ' is passed as NewSect 120.
                                For bIndex = 0 To basinSects - 1
                                    NewSect = CSng(basina(bIndex))
                                    ' The output arrays are cleared so a point that polateSectD
                                    ' does not set cannot keep the previous station's value.
                                    Array.Clear(OrgRSection1, 0, OrgRSection1.Length)
                                    Array.Clear(OrgLSection1, 0, OrgLSection1.Length)
                                    RoadLayout.polateSectD(gridH, Section, OrgLSection, ederOrgLSection, cent, Section2, OrgRSection, ederOrgRSection, NewSect, OrgLSection1, OrgRSection1, gridSlope2, down, errors1, up, errors123456, Codes, errors12345689)

                                    ' Gets the exist and basin points for this station. Only the
                                    ' first call writes OrgCentx/OrgCenty, which the end checks
                                    ' below read.
                                    InterGetExist(exist, Centerx, Centery, NewSect, onlyoneSection(lyList(bIndex), 1), OrgLSection1, OrgRSection1, OrgCentx, OrgCenty)
                                    InterGetExist(basin, Centerx1, Centery1, NewSect, onlyoneSection(lyList(bIndex), 1), OrgLSection11, OrgRSection11, OrgCentx1, OrgCenty1)

                                    Mergetables(Centerx1, Centery1, Centerx, Centery, MergedX, MergedY)
                                    'Basin Kurr
                                    varSlopes1.height1(1) = 0
                                    varSlopes1.height1(2) = 0
                                    varSlopes1.height1(3) = 0
                                    varSlopes1.height1(4) = 0
                                    varSlopes1.height1(5) = 0

                                    varSlopes1.Lslope1(1) = gridSlope2(1)
                                    varSlopes1.Lslope2(1) = gridSlope2(2)
                                    varSlopes1.Rslope1(1) = gridSlope2(3)
                                    varSlopes1.Rslope2(1) = gridSlope2(4)

                                    Statn = ""
                                    contextPoint1 = 0 : contextPoint111 = 0


                                    'Basin Kurr

                                    'define kurrs

                                    RoadSect.Dikur(gridH, MergedX, MergedY, OrgCentx, OrgCenty, varSlopes1, errors1, Statn, contextPoint1, contextPoint111)

                                    gridSlope2(1) = varSlopes1.Lslope1(1)
                                    gridSlope2(2) = varSlopes1.Lslope2(1)
                                    gridSlope2(3) = varSlopes1.Rslope1(1)
                                    gridSlope2(4) = varSlopes1.Rslope2(1)


                                    ' A nonzero first point is written to row 1 of the Structure
                                    ' grid. Grid rows are array index plus 1, so index 80 goes to
                                    ' row 81 below. Column 1 takes the converted offset and column
                                    ' 2 the height relative to gridEle.
                                    If OrgCentx(0) <> 0 Or OrgCenty(0) <> 0 Then
                                        errors(0) = 1
                                        errors11(0) = 1

                                        RoadSection.Structure_Renamed.row = 1
                                        RoadSection.Structure_Renamed.col = 1
                                        contextPoint111 = 0
                                        RoadSection.Structure_Renamed.Text = makestring(Lconver(MergedX, contextPoint111, MergedY), False)
                                        RoadSection.Structure_Renamed.col = 2
                                        contextPoint111 = 0
                                        RoadSection.Structure_Renamed.Text = makeC(Hconvern(MergedY, contextPoint111, gridEle))

                                    End If
                                    If OrgCentx(80) <> 0 Or OrgCenty(80) <> 0 Then
                                        errors(80) = 1
                                        errors11(80) = 1

                                        RoadSection.Structure_Renamed.row = 81
                                        RoadSection.Structure_Renamed.col = 1
                                        contextPoint111 = 80
                                        RoadSection.Structure_Renamed.Text = makestring(Lconver(MergedX, contextPoint111, MergedY), False)
                                        RoadSection.Structure_Renamed.col = 2
                                        contextPoint111 = 80
                                        RoadSection.Structure_Renamed.Text = makeC(Hconvern(MergedY, contextPoint111, gridEle))

                                    End If

                                    ' Writes the finished station to the target table using the
                                    ' left reference and the adjusted slopes.
                                    InterFill(gridH, Section, OrgLSection, ederOrgLSection, NewSect, OrgCentx, OrgCenty, gridSlope2, recSect, NewRecSect, tbl, onlyoneSection(lyList(bIndex), 1), errors1, errors, errors11, errors123456, errors12345689, False, False)

                                    ' The centre arrays are cleared so the end checks for the next
                                    ' queued station do not see this station's points.
                                    Array.Clear(OrgCentx, 0, OrgCentx.Length)
                                    Array.Clear(OrgCenty, 0, OrgCenty.Length)

                                Next

                            ' Same flow as the tbl 1/4 branch, but with the exist data only. Dikur
                            ' works on Centerx/Centery directly, and the end points go to the
                            ' Basin grid from OrgCentx/OrgCenty.
                            Case 0
                                Dim exist() As Section

                                ReDim exist(scount1)

                                For k = 0 To scount1
                                    exist(k).Initialize()
                                Next

                                OrgSectName = "exist1"
                                OrgSectName1 = ""
                                GetExistForInterpolate(OrgSectName, exist, OrgSectName1)

                                For bIndex = 0 To basinSects - 1
                                    NewSect = CSng(basina(bIndex))
                                    Array.Clear(OrgRSection1, 0, OrgRSection1.Length)
                                    Array.Clear(OrgLSection1, 0, OrgLSection1.Length)
                                    RoadLayout.polateSectD(gridH, Section, OrgLSection, ederOrgLSection, cent, Section2, OrgRSection, ederOrgRSection, NewSect, OrgLSection1, OrgRSection1, gridSlope2, down, errors1, up, errors123456, Codes, errors12345689)

                                    InterGetExist(exist, Centerx, Centery, NewSect, onlyoneSection(lyList(bIndex), 1), OrgLSection1, OrgRSection1, OrgCentx, OrgCenty)

                                    'Basin Kurr
                                    varSlopes1.height1(1) = 0
                                    varSlopes1.height1(2) = 0
                                    varSlopes1.height1(3) = 0
                                    varSlopes1.height1(4) = 0
                                    varSlopes1.height1(5) = 0

                                    varSlopes1.Lslope1(1) = gridSlope2(1)
                                    varSlopes1.Lslope2(1) = gridSlope2(2)
                                    varSlopes1.Rslope1(1) = gridSlope2(3)
                                    varSlopes1.Rslope2(1) = gridSlope2(4)

                                    Statn = ""
                                    contextPoint111 = 0 : contextPoint1 = 0


                                    'Basin Kurr

                                    'define kurrs

                                    RoadSect.Dikur(gridH, Centerx, Centery, OrgCentx, OrgCenty, varSlopes1, errors1, Statn, contextPoint111, contextPoint1)

                                    gridSlope2(1) = varSlopes1.Lslope1(1)
                                    gridSlope2(2) = varSlopes1.Lslope2(1)
                                    gridSlope2(3) = varSlopes1.Rslope1(1)
                                    gridSlope2(4) = varSlopes1.Rslope2(1)

                                    'Holes
                                    If OrgCentx(0) <> 0 Or OrgCenty(0) <> 0 Then
                                        errors(0) = 1
                                        errors11(0) = 1
                                        RoadSection.Basin.row = 1
                                        RoadSection.Basin.col = 1
                                        contextPoint1 = 0
                                        RoadSection.Basin.Text = makestring(Lconver(OrgCentx, contextPoint1, OrgCenty), False)
                                        RoadSection.Basin.col = 2
                                        contextPoint1 = 0
                                        RoadSection.Basin.Text = makeC(Hconvern(OrgCenty, contextPoint1, gridEle))

                                    End If
                                    If OrgCentx(80) <> 0 Or OrgCenty(80) <> 0 Then
                                        errors(80) = 1
                                        errors11(80) = 1
                                        RoadSection.Basin.row = 81
                                        RoadSection.Basin.col = 1
                                        contextPoint1 = 80
                                        RoadSection.Basin.Text = makestring(Lconver(OrgCentx, contextPoint1, OrgCenty), False)
                                        RoadSection.Basin.col = 2
                                        contextPoint1 = 80
                                        RoadSection.Basin.Text = makeC(Hconvern(OrgCenty, contextPoint1, gridEle))
                                    End If

                                    InterFill(gridH, Section, OrgLSection, ederOrgLSection, NewSect, OrgCentx, OrgCenty, gridSlope2, recSect, NewRecSect, tbl, onlyoneSection(lyList(bIndex), 1), errors1, errors, errors11, errors123456, errors12345689, False, False)

                                    Array.Clear(OrgCentx, 0, OrgCentx.Length)
                                    Array.Clear(OrgCenty, 0, OrgCenty.Length)

                                Next

                            ' No existing data is combined here. The interpolated left and right
                            ' arrays go straight to InterFill.
                            Case 3
                                For bIndex = 0 To basinSects - 1
                                    NewSect = CSng(basina(bIndex))
                                    RoadLayout.polateSectD(gridH, Section, OrgLSection, ederOrgLSection, cent, Section2, OrgRSection, ederOrgRSection, NewSect, OrgLSection1, OrgRSection1, gridSlope2, down, errors1, up, errors123456, Codes, errors12345689)
                                    InterFill(gridH, Section, OrgLSection, ederOrgLSection, NewSect, OrgLSection1, OrgRSection1, gridSlope2, recSect, NewRecSect, tbl, onlyoneSection(lyList(bIndex), 1), errors1, errors, errors11, errors123456, errors12345689, False, False)

                                    ' If the station just written is the row selected in
                                    ' SectionsList, its click handler is run so the shown section
                                    ' is refreshed.
                                    If CInt(lyList(bIndex)) = My.Forms.RoadSection.SectionsList.Row Then
                                        Call My.Forms.RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs)
                                    End If

                                Next
                            ' For tbl 2 no station is interpolated in this branch, but the codes
                            ' are still carried over and the queue is cleared below.
                            Case 2 'cover
                        End Select

                        ' The right reference's codes become the left side's codes for the next
                        ' run. The queue is then emptied.
                        For bIndex = 0 To 80
                            down(bIndex) = errors2(bIndex)
                            up(bIndex) = errors2345(bIndex)
                            Codes(bIndex) = errors23457(bIndex)
                        Next
                        Erase basina
                        Erase lyList
                        basinSects = 0
                    Else

                        ' Keeps x below the upper bound of onlyoneSection. For example, with a
                        ' bound of 30, an x of 30 becomes 29.
                        If x + 1 > UBound(onlyoneSection) Then
                            x = UBound(onlyoneSection) - 1
                        End If
                        ' The left reference moves forward only while indexSect is at most two
                        ' less than the grid's row count. For example, with 12 rows, that means up
                        ' to indexSect 10.
                        If indexSect <= RoadSection.SectionsList.Rows - 2 Then
                            MakeCurrent2(Rsects(i), recSect, gridH, Section, OrgLSection, ederOrgLSection, onlyoneSection(CInt(recSect.Fields("INDEXPUT").Value), 1), tbl, down, errors, up, Codes, curSlopes, find1)
                        End If
                    End If
                End If

                ' For level 1, every names row of this station gets updatesect set. doc1 is always
                ' True and is joined into the SQL as text.
                If level = 1 Then
                    db.Execute("update " & Globalvalue & "names set updatesect =" & doc1 & " where st='" & Replace(recSect.Fields("st").Value & "", "'", "''") & "'", Missing.Value)
                End If
            End If
        End While

        If System.Windows.Forms.Cursor.Current.Equals(Cursors.Default) = True Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        End If
        ' Refreshes the selected section on the form once the whole walk has finished.
        Call My.Forms.RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs)
        recSect.Close() : NewRecSect.Close()
        recSect = Nothing : NewRecSect = Nothing
        Exit Function
L0:
        ' Error 9 is subscript out of range. When x + 1 exceeds the bound of onlyoneSection, x is
        ' clamped and Resume retries the same statement. In any other case, Resume Next skips only
        ' the failing statement and the walk goes on.
        Select Case Err.Number
            Case 9
                If x + 1 > UBound(onlyoneSection) Then
                    x = UBound(onlyoneSection) - 1
                    Resume
                End If
            Case Else
        End Select

        Resume Next
    End Function


End Module

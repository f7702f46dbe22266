' Converts section height arrays into displayed heights, either raw through makeC or relative to
' the nearest nonzero neighbour found by scanning toward index 40, and stores per-station side
' data in DAO tables. Hconver, Hconver2 and Hconvern share one scan: for an index above 40 they
' walk downward, below 40 upward, until they meet a nonzero height or a stop index, and the module
' flags EleDH, CSele and, for Hconver2, Senders choose the relative mode. PutLand and UpdateBeside
' each delete a station's row from a table named by a prefix plus a suffix and append a fresh row,
' PutLand from a Develop value and UpdateBeside from the Beside1 grid cells. Throw5 marks points
' whose elevation strays too far from gs(40) with a sentinel value.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Autodesk.AutoCAD
Imports Autodesk
Imports DAO
Imports Microsoft.Win32
Partial Module ROADS
    ''' <summary>
    ''' When EleDH is 1 and CSele is set, the result is the height at nn minus the nearest nonzero
    ''' height between nn and index 40, or minus the Elevation1 level if every entry up to index 40
    ''' is zero; otherwise it is makeC of the raw height.
    ''' </summary>
    Function Hconver(ByRef h() As Single, ByRef nn As Short) As Single
        ''conver
        If EleDH = 1 And CSele Then
            If nn > 40 Then
                For i = nn To 1 Step -1
                    ' Scans downward from nn - 1, and the i - 1 = 40 test stops the walk at index
                    ' 40, so any nn above 40 gets a result. Example: nn = 42 with h(41) = 0 and
                    ' h(40) = 3 skips index 41 and subtracts at index 40.
                    If h(i - 1) <> 0 Or i - 1 = 40 Then
                        If h(i - 1) = 0 Then
                            Hconver = makeC(h(nn)) - ConvertPoint(RoadSection.Elevation1.Text)
                        Else
                            ' The Elevation1 terms cancel, so this equals makeC(h(nn)) minus
                            ' makeC(h(i - 1)); the level only matters in the all-zero branch
                            ' above.
                            Hconver = makeC(h(nn)) - ConvertPoint(RoadSection.Elevation1.Text) - _
                            (makeC(h(i - 1)) - ConvertPoint(RoadSection.Elevation1.Text))
                        End If
                        Exit For
                    End If
                Next
            Else
                If nn = 40 Then
                    ' At index 40 itself the height is measured from the Elevation1 level.
                    Hconver = makeC(h(nn)) - ConvertPoint(RoadSection.Elevation1.Text)
                Else
                    For i = nn To 39

                        ' Mirror of the downward scan: walks upward from nn + 1 and stops at index
                        ' 40 at the latest.
                        If h(i + 1) <> 0 Or i + 1 = 40 Then
                            If h(i + 1) = 0 Then
                                Hconver = makeC(h(nn)) - ConvertPoint(RoadSection.Elevation1.Text)
                            Else
                                Hconver = makeC(h(nn)) - ConvertPoint(RoadSection.Elevation1.Text) - _
                                (makeC(h(i + 1)) - ConvertPoint(RoadSection.Elevation1.Text))
                            End If
                            Exit For
                        End If
                    Next i
                End If
            End If


        Else
            Hconver = makeC(h(nn))
        End If
    End Function
    ''' <summary>
    ''' Stores the left and right parcel names and heights of Dev for station St5 in the table strr
    ''' &amp; "LAND", replacing any row already kept for that station; an empty strr writes nothing.
    ''' </summary>
    Sub PutLand(ByRef strr As String, ByRef St5 As Single, ByRef Dev As RoadLayout.Develop)
        On Error GoTo L0
        If strr = "" Then GoTo L01
        Dim BSide As String

        Dim rsib As Recordset

        BSide = strr & "LAND"

        ' Deleting first keeps one row per station, so the filtered recordset opened next is empty
        ' and AddNew appends the replacement.
        db.Execute("delete * from  " & BSide & " WHERE st= trim$('" & St5 & "') ; ")
        rsib = db.OpenRecordset("select  * from  " & BSide & " WHERE st= trim$('" & St5 & "') ; ")
        rsib.AddNew()
        With rsib
            .Fields!st.Value = St5
            .Fields!NameL.Value = Dev.Lparcel
            .Fields!DELEL.Value = Dev.LdelopH1
            .Fields!EWELEL.Value = Dev.LdelopH2
            .Fields!namer.Value = Dev.Rparcel
            .Fields!DELER.Value = Dev.RdelopH1
            .Fields!EWELER.Value = Dev.RdelopH2
            .Update()
        End With
        rsib.Close()

L01:
        Exit Sub
L0:
        ' DAO error 3078 means the table or query was not found, so the utility tables are created
        ' for strr.
        If Err.Number = 3078 Then
            CreateUtil(strr)
        End If

        ' Resume Next continues after the failing statement, so once CreateUtil has built the
        ' missing tables the sub carries on with the next query; other errors are skipped over as
        ' well.
        Resume Next
    End Sub
    ''' <summary>
    ''' Follows the Hconver scan but measures from SecData.deselev instead of the Elevation1 text,
    ''' and the downward walk stops at index 0 rather than 40, so for nn above 40 it passes index 40
    ''' when h(40) is zero. The relative result is used when Senders is 1, or else when EleDH is 1
    ''' and CSele is set.
    ''' </summary>
    Function Hconver2(ByRef h() As Single, ByRef nn As Short, ByRef SecData As SectAll2) As Single
        ''conver
        If Senders = 1 Then
            If nn > 40 Then
                For i = nn To 1 Step -1
                    If h(i - 1) <> 0 Or i - 1 = 0 Then
                        If MyCsng(h(i - 1)) = 0 Then
                            Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                        Else
                            ' As in Hconver the deselev terms cancel, leaving h(nn) minus the
                            ' neighbour, here without makeC.
                            Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev) - (MyCsng(h(i - 1)) - MyCsng(SecData.deselev))
                        End If
                        Exit For
                    End If
                Next
            Else
                If nn = 40 Then
                    Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                Else
                    ' The upward scan stops at UBound(h); if nn is already past UBound(h) - 1 the
                    ' loop does not run and the result stays 0 in this branch.
                    For i = nn To UBound(h) - 1
                        If h(i + 1) <> 0 Or i + 1 = UBound(h) Then
                            If MyCsng(h(i + 1)) = 0 Then
                                Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                            Else
                                Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev) - (MyCsng(h(i + 1)) - MyCsng(SecData.deselev))
                            End If
                            Exit For
                        End If
                    Next i
                End If
            End If
        Else
            ' Default result for this branch, kept if the relative scan below sets nothing.
            Hconver2 = makeC(MyCsng(h(nn)))
            If EleDH = 1 And CSele Then
                If nn > 40 Then
                    For i = nn To 1 Step -1
                        If h(i - 1) <> 0 Or i - 1 = 0 Then
                            If MyCsng(h(i - 1)) = 0 Then
                                Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                            Else
                                Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev) - (MyCsng(h(i - 1)) - MyCsng(SecData.deselev))
                            End If
                            Exit For
                        End If
                    Next
                Else
                    If nn = 40 Then
                        Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                    Else
                        For i = nn To UBound(h) - 1
                            If h(i + 1) <> 0 Or i + 1 = UBound(h) Then
                                If MyCsng(h(i + 1)) = 0 Then
                                    Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev)
                                Else
                                    Hconver2 = MyCsng(h(nn)) - MyCsng(SecData.deselev) - (MyCsng(h(i + 1)) - MyCsng(SecData.deselev))
                                End If
                                Exit For
                            End If
                        Next i
                    End If
                End If
            Else
                Hconver2 = makeC(MyCsng(h(nn)))
            End If
        End If
    End Function
    ''' <summary>
    ''' Like Hconver, but the relative result subtracts the neighbouring height directly with no
    ''' reference level: above 40 it walks down to index 0, below 40 up to UBound(h), and index 40
    ''' returns its own raw height.
    ''' </summary>
    Function Hconvern(ByRef h() As Single, ByRef nn As Short, ByRef RealH As Single) As Single
        ''conver
        On Error GoTo L0
        If EleDH = 1 And CSele Then


            If nn > 40 Then
                For i = nn To 1 Step -1
                    ' If the walk reaches index 0 with a zero value, subtracting it leaves h(nn)
                    ' unchanged; for example h(nn) = 4 with only zeros below gives 4.
                    If h(i - 1) <> 0 Or i - 1 = 0 Then
                        'vitx
                        Hconvern = MyCsng(h(nn)) - MyCsng(h(i - 1))
                        Exit For
                    End If
                Next
            Else
                If nn = 40 Then
                    Hconvern = MyCsng(h(nn))
                Else
                    For i = nn To UBound(h) - 1

                        If h(i + 1) <> 0 Or i + 1 = UBound(h) Then
                            Hconvern = MyCsng(h(nn)) - MyCsng(h(i + 1))

                            Exit For
                        End If
                    Next i
                End If
            End If
        Else
            Hconvern = Val(makeC(h(nn)))
        End If
        Exit Function
L0:
        ' A type mismatch (error 13) resumes at the next statement; any other error ends the
        ' function with whatever value was set, 0 if none.
        If Err.Number = 13 Then Resume Next
    End Function
    ''function for announce NOT Exist cross avter angle 2 meter
    Function Throw5(ByRef Off() As Single, ByRef ele() As Single, ByRef lg() As Single, ByRef g() As Single, ByRef num As Short, ByRef Station As Single, ByRef gs() As Single)
        ' Errors are ignored, so a failed step moves on to the next line instead of stopping the
        ' filter.
        On Error Resume Next
        Dim ll As Short, z As Short, zz As Short, rty As String, i As Object
        Dim w As String = ""

        ' GetSmoot fills rty by reference; its absolute value is the allowed height difference,
        ' and 0 disables the filter.
        GetSmoot(ll, rty, z, zz, w)

        Dim j As Object
        j = Abs(MyCsng(rty))
        If j = 0 Then Exit Function
        ' gs(40) is handed to OnLong with the profile arrays and Station before it serves as the
        ' reference level below.
        RoadLongt.OnLong(lg, g, num, Station, gs(40))
        For i = LBound(Off) To UBound(Off)

            ' Points farther from gs(40) than the threshold get the sentinel -5000.55 in both Off
            ' and ele; with threshold 2 and gs(40) = 100, a point at 103 is marked and one at
            ' 101.5 is kept. The loop runs over the bounds of Off, so ele must be at least as
            ' long.
            If Abs(ele(i) - gs(40)) > j And j <> 0 Then
                Off(i) = -5000.55
                ele(i) = -5000.55
            End If
        Next i

    End Function

    ''' <summary>
    ''' Saves the Beside1 grid values for the station in station2 into the table Globalvalue &amp;
    ''' "Beside", replacing that station's earlier row; nothing is written when Globalvalue or
    ''' station2 is empty.
    ''' </summary>
    Sub UpdateBeside()
        On Error GoTo L0
        If Globalvalue = "" Then Exit Sub
        Dim rsib As Recordset
        Dim SideT As String
        Dim OldCol As Short
        Dim old_Renamed As Short
        ' The current cell is saved because reading values moves it; it is restored at L01, and
        ' Redraw stays off meanwhile so the moves are not painted.
        OldCol = RoadSection.Beside1.col
        old_Renamed = RoadSection.Beside1.row
        RoadSection.Beside1.Redraw = False
        SideT = Globalvalue & "Beside"

        If RoadSection.station2.Text <> "" Then
            ' Quotes in the station text are doubled so the SQL literal stays intact, and st is
            ' stored as the same trimmed text, so the next delete matches it.
            db.Execute("delete * from  " & SideT & "  where trim(st)= '" & Replace(Trim(RoadSection.station2.Text), "'", "''") & "'")
            rsib = db.OpenRecordset("select * from  " & SideT & "  ")
            rsib.AddNew()
            rsib.Fields!st.Value = Trim(RoadSection.station2.Text)
            ' Text reads the current cell, so row and col are set before each field: rows 2 and 3
            ' fill the fields ending in l, rows 5 and 6 those ending in r, columns 1 to 4 in the
            ' same order each time, and rows 1 and 4 are not read.
            With RoadSection.Beside1
                .row = 2
                .col = 1
                rsib.Fields!distcl.Value = .Text
                .col = 2
                rsib.Fields!wcl.Value = .Text
                .col = 3
                rsib.Fields!dhcl.Value = .Text
                .col = 4
                rsib.Fields!slpcl.Value = .Text
                .row = 3
                .col = 1
                rsib.Fields!distfl.Value = .Text
                .col = 2
                rsib.Fields!wfl.Value = .Text
                .col = 3
                rsib.Fields!dhfl.Value = .Text
                .col = 4
                rsib.Fields!slpfl.Value = .Text
                .row = 5
                .col = 1
                rsib.Fields!distcr.Value = .Text
                .col = 2
                rsib.Fields!wcr.Value = .Text
                .col = 3
                rsib.Fields!dhcr.Value = .Text
                .col = 4
                rsib.Fields!slpcr.Value = .Text
                .row = 6
                .col = 1
                rsib.Fields!distfr.Value = .Text
                .col = 2
                rsib.Fields!wfr.Value = .Text
                .col = 3
                rsib.Fields!dhfr.Value = .Text
                .col = 4
                rsib.Fields!slpfr.Value = .Text
                rsib.Update()
            End With
            rsib.Close()
        End If
L01:
        RoadSection.Beside1.row = old_Renamed
        RoadSection.Beside1.col = OldCol
        RoadSection.Beside1.Redraw = True
        Exit Sub
L0:
        ' Resume Next continues after the failing statement, so a failed read or write still
        ' reaches L01 and the grid position and redraw are restored.
        Resume Next
        RoadSection.Beside1.Redraw = True
        Exit Sub
    End Sub

End Module

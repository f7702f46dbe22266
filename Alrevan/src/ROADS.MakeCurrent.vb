' Turns stored cross-section point data of a road into the working arrays used for one station,
' and can delete a station's data. Point rows carry a station `st` and an `INDEXPUT` that is the
' 1-based slot of the point in an 81-slot section. GetExistForInterpolate groups those rows into
' one `Section` per station. MakeCurrent reads a DAO recordset and MakeCurrent2 reads an in-memory
' `SectionDes3`; both write flat arrays indexed by `INDEXPUT - 1`, then take side slopes from the
' row the caller has positioned in `Rs`. All of them rely on module state such as `db`,
' `Globalvalue`, `CSele` and `EleDH`.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Math

Imports GrDes2
Imports log4net
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports ColorCode

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common


Partial Module ROADS

    ''' <summary>
    ''' Reads every point row of `Road &amp; TableName` into `ExistDes`, one entry per distinct
    ''' station in ascending order; rows for the same station go into the same entry. The return
    ''' value is never assigned.
    ''' </summary>
    Public Function GetExistForInterpolate(ByVal TableName As String, ByRef ExistDes() As Section, Optional ByRef Road As String = "") As Object
        On Error GoTo means
        Dim rs As DAO.Recordset, stij As Single
        Dim tj As Short
        ' `Road` is ByRef, so when it is empty the caller's own variable is also set to
        ' `Globalvalue`.
        If Road = "" Then Road = Globalvalue
        ' Only rows whose `st` is numeric are read, sorted numerically with `csng` so that, for
        ' example, 9 comes before 10.
        rs = db.OpenRecordset("SELECT  * FROM  " & Trim(Road) & TableName & "  where isNumeric(st)=true ORDER BY  csng(st) asc")
        If rs.RecordCount <> 0 Then
            rs.MoveFirst()
            tj = 0
            ' Because `stij` starts at 0, a first station of 0 stays in `ExistDes(0)`. Any other
            ' first station goes to `ExistDes(1)`. Stations 10, 10, 20 fill entries 1, 1, 2.
            stij = 0
            While Not rs.EOF
                If stij <> rs.Fields("st").Value Then
                    tj = tj + 1
                    stij = rs.Fields("st").Value
                End If
                ' A point with both offset and elevation zero is treated as empty and is not
                ' stored, although it still counts toward its station.
                If rs.Fields("offset").Value <> 0 Or MyCsng(rs.Fields("Elevation").Value) <> 0 Then
                    ExistDes(tj).st = stij
                    ' `INDEXPUT` is 1-based, so point 1 lands in slot 0. `ExistDes` and its arrays
                    ' must be large enough for every station count and slot, or the handler ends
                    ' the read.
                    ExistDes(tj).INDEXPUT(rs.Fields("INDEXPUT").Value - 1) = rs.Fields("INDEXPUT").Value
                    ExistDes(tj).Elev(rs.Fields("INDEXPUT").Value - 1) = MyCsng(ConvertPoint(rs.Fields("Elevation").Value))
                    ExistDes(tj).offset(rs.Fields("INDEXPUT").Value - 1) = MyCsng(ConvertPoint(rs.Fields("offset").Value))
                End If
                rs.MoveNext()
            End While
        End If
        rs.Close()
        Exit Function
means:
        ' On any error, the remaining rows are abandoned and the recordset is closed if it was
        ' opened.
        Err()
        If Not rs Is Nothing Then rs.Close()
    End Function
    ''' <summary>
    ''' Does the same job as MakeCurrent but takes the points from a `SectionDes3` already in
    ''' memory. The point arrays are filled only when `FindStation` is True, while `St1` and the
    ''' slopes are always set.
    ''' </summary>
    Public Function MakeCurrent2( _
    ByRef rs3 As SectionDes3, _
    ByRef Rs As DAO.Recordset, _
        ByRef St1 As Single, _
        ByRef xh1() As Single, _
        ByRef h1() As Single, _
        ByRef Slope1() As Single, _
        ByRef RealH As Single, _
        ByRef tbl As Short, _
        ByRef CoverSor() As Short, _
        ByRef Nempty() As Short, _
        ByRef CoverAddS() As String, _
        ByRef sublayers() As String, _
        ByRef Slope5 As RoadLayout.VarSlopes, _
        Optional ByRef FindStation As Boolean = False) As Object
        On Error GoTo means
        ' Only `CoverSor` and `Nempty` are cleared here. `h1`, `xh1`, `CoverAddS` and `sublayers`
        ' keep whatever the caller left in slots that this station does not fill.
        Array.Clear(CoverSor, 0, CoverSor.Length)
        Array.Clear(Nempty, 0, Nempty.Length)
        Dim l As Short
        St1 = rs3.st
        Dim findStationInsal As Object
        Dim sectionsList As Object
        sectionsList = RoadSection.SectionsList
        If FindStation Then

            ' Scans all 81 slots, 0 to 80, of the section structure.
            For l = 0 To 80
                If rs3.Elev(l) <> 0 Or rs3.offset(l) <> 0 Then
                    ' `EleDH = 1` is evaluated first and then combined with `CSele` by `And`. When
                    ' the condition holds, heights are stored relative to `RealH`. Table 3 always
                    ' keeps absolute elevations.
                    If (CSele And EleDH = 1) And tbl <> 3 Then
                        h1(rs3.INDEXPUT(l) - 1) = MyCsng(rs3.Elev(l)) - RealH
                        ' A relative height of exactly zero is stored as 0.0001, so the stored
                        ' value stays non-zero.
                        If MyCsng(rs3.Elev(l)) - RealH = 0 Then h1(rs3.INDEXPUT(l) - 1) = 0.0001
                    Else
                        h1(rs3.INDEXPUT(l) - 1) = MyCsng(rs3.Elev(l))
                    End If
                    xh1(rs3.INDEXPUT(l) - 1) = rs3.offset(l)
                    Nempty(rs3.INDEXPUT(l) - 1) = 1
                End If
                ' Cover and wall data are copied for tables 0 and 1 even for slots whose point is
                ' empty. Sublayers are copied only for table 1.
                If tbl = 0 Or tbl = 1 Then
                    If rs3.Cover(l) <> 0 Then CoverSor(rs3.INDEXPUT(l) - 1) = rs3.Cover(l)
                    If rs3.WALL(l) <> "" Then CoverAddS(rs3.INDEXPUT(l) - 1) = rs3.WALL(l)
                    If tbl = 1 Then
                        If rs3.sublayer(l) <> "" Then sublayers(rs3.INDEXPUT(l) - 1) = rs3.sublayer(l)
                    End If
                End If
            Next
        End If
        ' If GetSide2 returns True, `Slope5` is left as GetSide2 set it and only `Slope1` is
        ' refreshed from `Rs`.
        If GetSide2(Slope5, CStr(St1)) Then GoTo poi
        ' Table 0 uses the `d…` slope columns. Every other table uses the `s…` columns for
        ' `Slope5`. A null column leaves the previous value in place.
        If tbl = 0 Then
            If Not IsDBNull(Rs.Fields("dslopelc").Value) Then Slope5.Lslope1(1) = MyCsng(Rs.Fields("dslopelc").Value)
            If Not IsDBNull(Rs.Fields("dslopelf").Value) Then Slope5.Lslope2(1) = MyCsng(Rs.Fields("dslopelf").Value)
            If Not IsDBNull(Rs.Fields("dsloperc").Value) Then Slope5.Rslope1(1) = MyCsng(Rs.Fields("dsloperc").Value)
            If Not IsDBNull(Rs.Fields("dsloperf").Value) Then Slope5.Rslope2(1) = MyCsng(Rs.Fields("dsloperf").Value)
        Else
            If Not IsDBNull(Rs.Fields("sslopelc").Value) Then Slope5.Lslope1(1) = MyCsng(Rs.Fields("sslopelc").Value)
            If Not IsDBNull(Rs.Fields("sslopelf").Value) Then Slope5.Lslope2(1) = MyCsng(Rs.Fields("sslopelf").Value)
            If Not IsDBNull(Rs.Fields("ssloperc").Value) Then Slope5.Rslope1(1) = MyCsng(Rs.Fields("ssloperc").Value)
            If Not IsDBNull(Rs.Fields("ssloperf").Value) Then Slope5.Rslope2(1) = MyCsng(Rs.Fields("ssloperf").Value)
        End If
poi:
        ' `Slope1(1)` to `(4)` take the `lc`, `lf`, `rc`, `rf` columns in that order. For `tbl` 2
        ' or 3 `Slope1` is not touched.
        If tbl = 0 Then
            If Not IsDBNull(Rs.Fields("dslopelc").Value) Then Slope1(1) = MyCsng(Rs.Fields("dslopelc").Value)
            If Not IsDBNull(Rs.Fields("dslopelf").Value) Then Slope1(2) = MyCsng(Rs.Fields("dslopelf").Value)
            If Not IsDBNull(Rs.Fields("dsloperc").Value) Then Slope1(3) = MyCsng(Rs.Fields("dsloperc").Value)
            If Not IsDBNull(Rs.Fields("dsloperf").Value) Then Slope1(4) = MyCsng(Rs.Fields("dsloperf").Value)
        Else
            If tbl = 1 Then
                If Not IsDBNull(Rs.Fields("sslopelc").Value) Then Slope1(1) = MyCsng(Rs.Fields("sslopelc").Value)
                If Not IsDBNull(Rs.Fields("sslopelf").Value) Then Slope1(2) = MyCsng(Rs.Fields("sslopelf").Value)
                If Not IsDBNull(Rs.Fields("ssloperc").Value) Then Slope1(3) = MyCsng(Rs.Fields("ssloperc").Value)
                If Not IsDBNull(Rs.Fields("ssloperf").Value) Then Slope1(4) = MyCsng(Rs.Fields("ssloperf").Value)
            End If
        End If
        Exit Function
' `Resume Next` skips only the failing statement, for example an index of -1 from an unused slot
' whose `INDEXPUT` is 0, and carries on.
means:
        findStationInsal = 0
        Resume Next
    End Function
    ''' <summary>
    ''' Returns True only when the section has one or two points and either slot 0 holds index 1 or
    ''' slot 80 holds index 81. For example, `count` = 2 with `INDEXPUT(0)` = 1 gives True, and
    ''' `count` = 3 gives False.
    ''' </summary>
    Public Function ChechkIfDikurr(ByRef Rs As SectionDes3) As Boolean
        Dim cou1 As Short, cou2 As Short
        On Error GoTo means
        If Rs.count = 2 Or Rs.count = 1 Then
            If Rs.INDEXPUT(0) = 1 Or Rs.INDEXPUT(80) = 81 Then
                cou1 = 1
            End If
            If Rs.count = 2 Then
                If Rs.INDEXPUT(0) = 1 Or Rs.INDEXPUT(80) = 81 Then
                    cou2 = 1
                End If
            End If
        End If
        If cou1 = 1 Or cou2 = 1 Then ChechkIfDikurr = True Else ChechkIfDikurr = False
        Exit Function
' On error the function returns its default, False.
means:
        Dim findStationInsal As Object
        findStationInsal = 0
    End Function
    ''' <summary>
    ''' Fills the station arrays from the point rows in `rs3`, then fills the slopes from the
    ''' current row of `Rs`. This is the recordset counterpart of MakeCurrent2.
    ''' </summary>
    Public Function MakeCurrent( _
            ByRef rs3 As DAO.Recordset, _
            ByRef Rs As DAO.Recordset, _
            ByRef St1 As Single, _
            ByRef xh1() As Single, _
            ByRef h1() As Single, _
            ByRef Slope1() As Single, _
            ByRef RealH As Single, _
            ByRef tbl As Short, _
            ByRef CoverSor() As Short, _
            ByRef Nempty() As Short, _
            ByRef CoverAddS() As String, _
            ByRef sublayers() As String, _
            ByRef Slope5 As RoadLayout.VarSlopes, _
            Optional ByRef OutOfSec As Boolean = False, _
            Optional ByRef RoadHasVert As Boolean = False) As Object
        On Error GoTo means
        Array.Clear(CoverSor, 0, CoverSor.Length)
        Array.Clear(Nempty, 0, Nempty.Length)
        Dim l As Short
        With rs3
            ' With no rows the function returns right after clearing the arrays, leaving `St1` and
            ' the slopes unchanged.
            If .RecordCount = 0 Then Exit Function
            .MoveFirst()
            ' The station is taken from the first row only. Every row read is then written into
            ' the same arrays.
            St1 = .Fields("st").Value
            If .RecordCount <> 0 And Not .EOF Then
                For l = 0 To .RecordCount - 1
                    If .Fields("Elevation").Value <> 0 Or .Fields("offset").Value <> 0 Then

                        ' For points outside a section, `RoadHasVert` replaces `CSele` in deciding
                        ' whether heights are relative to `RealH`.
                        If OutOfSec Then
                            If RoadHasVert And EleDH = 1 And tbl <> 3 Then
                                h1(.Fields("INDEXPUT").Value - 1) = MyCsng(.Fields("Elevation").Value) - RealH
                                If MyCsng(.Fields("Elevation").Value) - RealH = 0 Then h1(.Fields("INDEXPUT").Value - 1) = 0.0001
                            Else
                                h1(.Fields("INDEXPUT").Value - 1) = MyCsng(.Fields("Elevation").Value)
                            End If
                        Else
                            If (CSele And EleDH = 1) And tbl <> 3 Then
                                h1(.Fields("INDEXPUT").Value - 1) = MyCsng(.Fields("Elevation").Value) - RealH
                                If MyCsng(.Fields("Elevation").Value) - RealH = 0 Then h1(.Fields("INDEXPUT").Value - 1) = 0.0001
                            Else
                                h1(.Fields("INDEXPUT").Value - 1) = MyCsng(.Fields("Elevation").Value)
                            End If
                        End If
                        ' Offsets are copied from the field without going through MyCsng, unlike
                        ' the elevations.
                        xh1(.Fields("INDEXPUT").Value - 1) = .Fields("offset").Value
                        Nempty(.Fields("INDEXPUT").Value - 1) = 1
                    End If
                    If tbl = 0 Or tbl = 1 Then
                        If Not IsDBNull(.Fields("Cover").Value) Then CoverSor(.Fields("INDEXPUT").Value - 1) = .Fields("Cover").Value
                        ' A wall block name is passed through NewBlockPath before it is stored.
                        If Not IsDBNull(.Fields("wallblock").Value) Then CoverAddS(.Fields("INDEXPUT").Value - 1) = NewBlockPath(.Fields("wallblock").Value)
                        If tbl = 1 Then
                            If Not IsDBNull(.Fields("Layers").Value) Then sublayers(.Fields("INDEXPUT").Value - 1) = .Fields("Layers").Value
                        End If
                    End If
                    .MoveNext()
                Next
            End If
            ' The same slope logic as in MakeCurrent2 follows.
            If GetSide2(Slope5, CStr(St1)) Then GoTo poi
            If tbl = 0 Then
                If Not IsDBNull(Rs.Fields("dslopelc").Value) Then Slope5.Lslope1(1) = MyCsng(Rs.Fields("dslopelc").Value)
                If Not IsDBNull(Rs.Fields("dslopelf").Value) Then Slope5.Lslope2(1) = MyCsng(Rs.Fields("dslopelf").Value)
                If Not IsDBNull(Rs.Fields("dsloperc").Value) Then Slope5.Rslope1(1) = MyCsng(Rs.Fields("dsloperc").Value)
                If Not IsDBNull(Rs.Fields("dsloperf").Value) Then Slope5.Rslope2(1) = MyCsng(Rs.Fields("dsloperf").Value)
            Else
                If Not IsDBNull(Rs.Fields("sslopelc").Value) Then Slope5.Lslope1(1) = MyCsng(Rs.Fields("sslopelc").Value)
                If Not IsDBNull(Rs.Fields("sslopelf").Value) Then Slope5.Lslope2(1) = MyCsng(Rs.Fields("sslopelf").Value)
                If Not IsDBNull(Rs.Fields("ssloperc").Value) Then Slope5.Rslope1(1) = MyCsng(Rs.Fields("ssloperc").Value)
                If Not IsDBNull(Rs.Fields("ssloperf").Value) Then Slope5.Rslope2(1) = MyCsng(Rs.Fields("ssloperf").Value)
            End If
poi:
            If tbl = 0 Then
                If Not IsDBNull(Rs.Fields("dslopelc").Value) Then Slope1(1) = MyCsng(Rs.Fields("dslopelc").Value)
                If Not IsDBNull(Rs.Fields("dslopelf").Value) Then Slope1(2) = MyCsng(Rs.Fields("dslopelf").Value)
                If Not IsDBNull(Rs.Fields("dsloperc").Value) Then Slope1(3) = MyCsng(Rs.Fields("dsloperc").Value)
                If Not IsDBNull(Rs.Fields("dsloperf").Value) Then Slope1(4) = MyCsng(Rs.Fields("dsloperf").Value)
            Else
                If tbl = 1 Then
                    If Not IsDBNull(Rs.Fields("sslopelc").Value) Then Slope1(1) = MyCsng(Rs.Fields("sslopelc").Value)
                    If Not IsDBNull(Rs.Fields("sslopelf").Value) Then Slope1(2) = MyCsng(Rs.Fields("sslopelf").Value)
                    If Not IsDBNull(Rs.Fields("ssloperc").Value) Then Slope1(3) = MyCsng(Rs.Fields("ssloperc").Value)
                    If Not IsDBNull(Rs.Fields("ssloperf").Value) Then Slope1(4) = MyCsng(Rs.Fields("ssloperf").Value)
                End If
            End If
        End With
        Exit Function
' As in MakeCurrent2, the failing statement is skipped and execution continues with the next one.
means:
        Dim findStationInsal As Object
        findStationInsal = 0
        Resume Next
    End Function
    ''' <summary>
    ''' Removes every row of station `St1` from seven per-road tables named `Globalvalue` plus a
    ''' suffix.
    ''' </summary>
    Public Sub DeleteSectionData(ByRef St1 As Single)
        On Error GoTo means
        Dim st As String = Globalvalue & "names"
        ' The match is on text, so `St1` = 12.5 matches a stored '12.5' but not '12.50'.
        db.Execute("delete * from  " & st & " where  trim(st)='" & Trim(St1) & "'")
        st = Globalvalue & "exist1"
        db.Execute("delete * from  " & st & " where  trim(st)='" & Trim(St1) & "'")
        st = Globalvalue & "structure1"
        db.Execute("delete * from  " & st & " where trim(st)='" & Trim(St1) & "'")
        st = Globalvalue & "basin1"
        db.Execute("delete * from  " & st & " where trim(st)='" & Trim(St1) & "'")
        ' From here the road prefix is trimmed before use, whereas the first four table names use
        ' `Globalvalue` as it stands.
        st = Trim(Globalvalue) & "DITCHL1"
        db.Execute("Delete * from " & st & " where trim(st)='" & Trim(St1) & "'")
        st = Trim(Globalvalue) & "DITCHR1"
        db.Execute("Delete * from " & st & " where trim(st)='" & Trim(St1) & "'")
        st = Trim(Globalvalue) & "Berma"
        db.Execute("Delete * from " & st & " where trim(st)='" & Trim(St1) & "'")
        Exit Sub
means:
        ' Any failure skips all remaining deletes. Rows already deleted stay deleted.
        Err()
    End Sub
End Module

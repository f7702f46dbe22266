' Loads one station's cross-section points from a DAO table into arrays the caller passes in.
' Elevations go into g, offsets into xg, cover codes into Cover and wall block paths into WALL,
' each at slot INDEXPUT minus one. Rows come from table str3, filtered by station St5, and the
' function returns how many rows it stored. Tables named Globalvalue plus structure1 or basin1
' fill all four arrays and test cover codes 7 and 8 against RoadSect.OnSect at the row's offset;
' other tables fill only g and xg. The caller must size the arrays beforehand, since they are
' cleared and indexed but never resized.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports DAO
Partial Module ROADS


    Public Function InterGetExist5(ByRef str3 As String, ByRef xg() As Single, ByRef g() As Single, ByRef St5 As Single, ByRef Cover() As Short, ByRef WALL() As String) As Short
        ' Any runtime error resumes at the statement after the one that failed, for example an
        ' INDEXPUT beyond an array bound or a field type mismatch. The loop then goes on, and the
        ' return value keeps whatever count it had reached.
        On Error GoTo ErrorHandler

        Dim M As Single
        Dim rs As Recordset
        Dim i As Short, j As Single
        ' X5 and Y5 hold 81 zeros each (indices 0 to 80) and are only passed to RoadSect.OnSect; j
        ' is read after that call as the value subtracted from the row's elevation.
        Dim X5(80) As Single, Y5(80) As Single
        Dim Co5(80) As Short
        Dim wa5(80) As String
        Dim sa As String, kx As Object
        ' Clearing first means a slot with no matching row reads 0 in g, xg and Cover and Nothing
        ' in WALL. An empty result therefore leaves all four arrays cleared.
        System.Array.Clear(g, 0, g.Length)
        System.Array.Clear(xg, 0, xg.Length)
        System.Array.Clear(Cover, 0, Cover.Length)
        System.Array.Clear(WALL, 0, WALL.Length)
        ' With language 2, st is compared as text with CStr(St5); any other value applies Val to
        ' st inside the query, so the match follows the numeric reading of st rather than its
        ' exact text. Both forms splice str3 and St5 directly into the SQL string.
        If language = 2 Then
            rs = db.OpenRecordset("SELECT  * FROM  " & str3 & "  where st='" & CStr(St5) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            rs = db.OpenRecordset("SELECT  * FROM  " & str3 & "  where val(st)='" & CStr(Val(CStr(St5))) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        ' No matching rows returns 0, with the arrays already cleared.
        If rs.RecordCount = 0 Then
            rs.Close()
            Exit Function
        Else
            ' Moving to the last row and back makes DAO's RecordCount give the full row count,
            ' which the loops below use as their bound.
            rs.MoveLast()
            rs.MoveFirst()
            Dim rs1 As Recordset
            ' rs1 is a second reference to the same recordset, not a copy.
            rs1 = rs
            ' Matching ignores case and trims Globalvalue, so Globalvalue " ab " matches str3
            ' "AbStructure1".
            If UCase(str3) = UCase(Trim(Globalvalue) & "structure1") Or UCase(str3) = UCase(Trim(Globalvalue) & "basin1") Then

                ' Each row fills slot INDEXPUT minus one, so INDEXPUT 1 goes to index 0. Rows
                ' arrive sorted by indexput, so a repeated INDEXPUT leaves the later row's values
                ' in that slot, yet both rows are counted.
                For i = 0 To rs1.RecordCount - 1
                    ' Rows with a null offset, or with both elevation and offset equal to zero,
                    ' are skipped and not counted.
                    If Not IsDBNull(rs1.Fields("offset").Value) Then
                        If rs1.Fields("Elevation").Value <> 0 Or rs1.Fields("offset").Value <> 0 Then

                            If Not IsDBNull(rs1.Fields("Cover").Value) Then
                                If rs1.Fields("Cover").Value = 7 Or rs1.Fields("Cover").Value = 8 Then
                                    If rs1.Fields("Elevation").Value <> 0 Then
                                        ' Cover 7 or 8 with a nonzero elevation compares the
                                        ' elevation with j, obtained from RoadSect.OnSect at this
                                        ' row's offset.
                                        Call RoadSect.OnSect(X5, Y5, ConvertPoint(rs1.Fields("offset").Value), j, 0)
                                        kx = MyCsng(rs1.Fields("Elevation").Value) - j
                                        ' And binds tighter than Or, so the test is true for cover
                                        ' 7 when the elevation lies above j and for cover 8 when
                                        ' it lies below. For example, elevation 10 with j 12 gives
                                        ' kx -2, which is true for cover 8. Both outcomes store
                                        ' and count the row.
                                        If kx > 0 And rs1.Fields("Cover").Value = 7 Or kx < 0 And rs1.Fields("Cover").Value = 8 Then
                                            g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(rs1.Fields("Elevation").Value)
                                            xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(rs1.Fields("offset").Value)
                                            If Not IsDBNull(rs1.Fields("Cover").Value) Then Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = rs1.Fields("Cover").Value
                                            If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                                sa = rs1.Fields("wallblock").Value
                                                WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                                sa = ""
                                            End If
                                            InterGetExist5 = InterGetExist5 + 1
                                        Else
                                            ' This branch stores the same fields as the one above,
                                            ' except that elevation and offset pass through the
                                            ' string sa before ConvertPoint.
                                            sa = rs1.Fields("Elevation").Value
                                            g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                            sa = ""
                                            sa = rs1.Fields("offset").Value
                                            xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                            sa = ""
                                            If Not IsDBNull(rs1.Fields("Cover").Value) Then Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = rs1.Fields("Cover").Value
                                            If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                                sa = rs1.Fields("wallblock").Value
                                                WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                                sa = ""
                                            End If
                                            InterGetExist5 = InterGetExist5 + 1
                                        End If
                                    Else
                                        If rs1.Fields("Elevation").Value <> 0 Then
                                            Call RoadSect.OnSect(X5, Y5, MyCsng(rs1.Fields("offset").Value), j, 0)
                                            kx = MyCsng(rs1.Fields("Elevation").Value) - j
                                            If kx > 0 And rs1.Fields("Cover").Value = 7 Or kx < 0 And rs1.Fields("Cover").Value = 8 Then
                                                sa = rs1.Fields("Elevation").Value
                                                g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                                sa = ""
                                                sa = rs1.Fields("offset").Value
                                                xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                                sa = ""
                                                If Not IsDBNull(rs1.Fields("Cover").Value) Then Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = rs1.Fields("Cover").Value
                                                If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                                    sa = rs1.Fields("wallblock").Value
                                                    WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                                    sa = ""
                                                End If
                                                InterGetExist5 = InterGetExist5 + 1
                                            Else
                                                sa = rs1.Fields("Elevation").Value
                                                g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                                sa = ""
                                                sa = rs1.Fields("offset").Value
                                                xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                                sa = ""
                                                If Not IsDBNull(rs1.Fields("Cover").Value) Then Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = rs1.Fields("Cover").Value
                                                If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                                    sa = rs1.Fields("wallblock").Value
                                                    WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                                    sa = ""
                                                End If
                                                InterGetExist5 = InterGetExist5 + 1
                                            End If
                                        End If
                                    End If

                                Else
                                    ' Any cover other than 7 or 8 stores the elevation only when
                                    ' it is not null. Offset, cover and wall path are stored as in
                                    ' the other branches, and the row is counted.
                                    If Not IsDBNull(rs1.Fields("Elevation").Value) Then
                                        sa = rs1.Fields("Elevation").Value
                                        g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                        sa = ""
                                    End If
                                    sa = rs1.Fields("offset").Value
                                    xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                    sa = ""
                                    If Not IsDBNull(rs1.Fields("Cover").Value) Then Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = rs1.Fields("Cover").Value
                                    If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                        sa = rs1.Fields("wallblock").Value
                                        WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                        sa = ""
                                    End If
                                    InterGetExist5 = InterGetExist5 + 1
                                End If
                            Else
                                ' A null Cover stores an explicit 0 as the cover code and reads
                                ' the elevation without a null check.
                                sa = rs1.Fields("Elevation").Value
                                g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                sa = ""
                                sa = rs1.Fields("offset").Value
                                xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                sa = ""
                                Cover(CInt(rs1.Fields("INDEXPUT").Value - 1)) = 0
                                If Not IsDBNull(rs1.Fields("wallblock").Value) Then
                                    sa = rs1.Fields("wallblock").Value
                                    WALL(CInt(rs1.Fields("INDEXPUT").Value - 1)) = RoadSect.NewBlockPath(sa)
                                    sa = ""
                                End If
                                InterGetExist5 = InterGetExist5 + 1
                            End If
                        End If
                    End If
                    rs1.MoveNext()
                Next i
            Else
                ' Tables other than the structure and basin ones fill only g and xg, so Cover and
                ' WALL stay cleared.
                For i = 0 To rs1.RecordCount - 1
                    If CStr(rs1.Fields("offset").Value) <> "" Then
                        If rs1.Fields("Elevation").Value <> 0 Or rs1.Fields("offset").Value <> 0 Then
                            ' The 1 to 81 guard maps to slots 0 to 80, matching arrays with upper
                            ' bound 80, so INDEXPUT 82 or 0 writes nothing. Such a row is still
                            ' counted at the increment below.
                            If rs1.Fields("INDEXPUT").Value > 0 And rs1.Fields("INDEXPUT").Value < 82 Then
                                sa = rs1.Fields("Elevation").Value
                                g(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                sa = ""
                            End If
                            If rs1.Fields("INDEXPUT").Value > 0 And rs1.Fields("INDEXPUT").Value < 82 Then
                                sa = rs1.Fields("offset").Value
                                xg(CInt(rs1.Fields("INDEXPUT").Value - 1)) = ConvertPoint(sa)
                                sa = ""
                            End If
                            InterGetExist5 = InterGetExist5 + 1
                        End If
                    End If
                    rs1.MoveNext()
                Next i
            End If

            ' The extra reference is dropped first, then the single underlying recordset is
            ' closed.
            rs1 = Nothing
            rs.Close()
        End If
        ' Leaving here keeps the normal path from running into the error handler.
        Exit Function
ErrorHandler:
        Resume Next

    End Function

End Module

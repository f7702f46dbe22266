' Attaches one side of a cross-section at station St1 to a road line and writes the result into
' cross-section rows in the database. It loads the road centre line and builds a search segment
' from the centre line outward by Param.SearchRange: left when Segment <= 0, mirrored to the right
' when Segment >= 0. LineRline2 intersects that segment with Lines, giving an offset j and an
' elevation F. On a hit it makes sure a row exists at index Segment + 41, shifts the rows on that
' side by the difference from the current point values in xh and h, and then writes j and F into
' that row. With W1919 = 1 the same shifts are applied to basin1 points lying on that side of
' xh(Segment + 40).
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS
    Public Sub dikurAttach2(ByRef St1 As Single, ByRef xh() As Single, ByRef h() As Single, ByRef Segment As Short, ByRef Lines As RoadEXTRAC.Rline, ByRef foundl As Short, ByRef foundr As Short, ByRef DontChangeEle As Short, ByRef DontChangeOff As Short, ByRef W1919 As Short)
        ' Any runtime error, including a failed SQL statement, jumps to UP and ends the sub
        ' quietly, so foundl and foundr keep whatever value they had at that moment.
        On Error GoTo UP
        Dim d As Single, j As Single, F As Single
        Dim t As String, Db1 As String, A As Double, B As Double, C As Double, E As Double
        Dim Param As GeneralParameters.Parameters
        Dim G As Object
        Dim rscomm1 As DAO.Recordset
        Dim i As Short, element1 As Short, smoothnum As Short
        Dim Acomm1 As String
        ' Both flags are cleared first so every early exit reports no attachment to the caller.
        foundl = 0 : foundr = 0
        ' With fewer than two points in Lines there is nothing to intersect, and no rows are
        ' touched.
        If Lines.num < 2 Then Exit Sub
        generalParam.readparameters(Param)
        GetSmoot(i, Acomm1, element1, smoothnum, "")
        ' Exclude decides how far the shifts below reach: when nonzero, every row on the side
        ' moves except the end row (index 1 or 81); when zero, only rows 12 through 70 can move.
        Exclude = smoothnum
        ' W1919 = 0 edits basin1 alone; W1919 = 1 edits structure1 and mirrors the shifts into
        ' basin1 through t.
        Select Case W1919
            Case 0
                Db1 = globalvalue & "basin1"
            Case 1
                Db1 = globalvalue & "structure1"
                t = globalvalue & "basin1"
        End Select
        ' A False result exits with nothing found; on success ca through ch hold the road data
        ' used by OnCenterLine3.
        If GEtRoadData(ca, cb, cc, ce, cf, cg, ch, globalvalue, True, "") = False Then Exit Sub
        If Segment <= 0 Then
            ' A, B is the centre-line point at St1 and C, E is the point SearchRange away; the
            ' segment between them is what LineRline2 tests against Lines.
            OnCenterLine3(cb, cc, ce, cf, cg, ch, St1, 0, A, B, d)
            OnCenterLine3(cb, cc, ce, cf, cg, ch, St1, Param.SearchRange, C, E, d)
            LineRline2(Lines, A, B, C, E, j, F, foundl, 0, 0)
            If foundl <> 0 Then
                ' The found offset is negated and passed through makestring before being stored
                ' back as a Single.
                j = CSng(makestring(-j, False))
                ' The row index is computed inside the SQL; for example, Segment = -3 targets
                ' indexput 38.
                rscomm1 = db.OpenRecordset("select * from " & Db1 & " where st ='" & St1 & "' and indexput = " & Segment & " + 41 ")
                If rscomm1.RecordCount = 0 Then
                    rscomm1.AddNew()
                    rscomm1.Fields("st").Value = St1
                    rscomm1.Fields("INDEXPUT").Value = Segment + 41
                    ' A missing row is created before the updates so the final writes of j and F
                    ' have a row to land on. For Segment = -3 it is seeded from xh(38) - 1 and
                    ' h(38).
                    rscomm1.Fields("offset").Value = xh(Segment + 41) - 1
                    rscomm1.Fields("Elevation").Value = h(Segment + 41)
                    rscomm1.Update()
                End If
                rscomm1.Close()
                If DontChangeEle <> 1 Then
                    If F <> 0 Then
                        ' G is how far the point must move. For example, F = 105.2 and h(Segment +
                        ' 40) = 104.0 give G = 1.2.
                        G = F - h(Segment + 40)
                        ' G equals F only when h(Segment + 40) is zero; then no rows shift, and
                        ' only the attachment row is set to F below.
                        If G <> F Then
                            If Exclude Then
                                ' All left-side rows up to the attachment index rise or fall
                                ' together, so the section keeps its shape; the row at index 1
                                ' stays fixed.
                                db.Execute("update " & Db1 & " set [elevation]=[elevation] + " & G & " where st ='" & St1 & "' and indexput <= (" & Segment & "+ 41)  and indexput<> 1")
                                If W1919 = 1 Then
                                    If language = 2 Then
                                        ' In basin1 only points whose offset is at or left of
                                        ' xh(Segment + 40) move. Language 2 converts the text
                                        ' offset with convertpoint and csng, other languages with
                                        ' val.
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & "  where trim(st)='" & Trim(St1) & "' and indexput <= (" & Segment & " + 41)  and indexput<> 1  and  csng(convertpoint(offset)) <=" & xh(Segment + 40) & " ;")
                                    Else
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & "  where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput<> 1  and  val(offset) <=" & xh(Segment + 40) & " ;")
                                    End If
                                End If

                            Else
                                ' Without Exclude the shift covers only rows 12 through Segment +
                                ' 41, leaving the first eleven rows as they are.
                                db.Execute("update " & Db1 & " set [elevation]=[elevation] + " & G & " where st ='" & St1 & "' and indexput <= " & Segment & "+ 41 and indexput > 11")
                                If language = 2 Then
                                    If W1919 = 1 Then db.Execute("update " & t & " set [elevation]=[elevation] + " & G & "  where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput >11  and  csng(offset) <=" & xh(Segment + 40) & " ;")
                                Else
                                    If W1919 = 1 Then db.Execute("update " & t & " set [elevation]=[elevation] + " & G & "  where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput >11  and  val(offset) <=" & xh(Segment + 40) & " ;")
                                End If
                            End If
                        End If
                        If language = 2 Then
                            ' After the shift the attachment row is set to F exactly, replacing
                            ' its shifted value.
                            db.Execute("update " & Db1 & " set [elevation]=" & F & "  where csng(st )='" & St1 & "' and indexput = " & Segment & " + 41 ")
                        Else
                            db.Execute("update " & Db1 & " set [elevation]=" & F & "  where val(st )='" & St1 & "' and indexput = " & Segment & " + 41 ")

                        End If
                    End If
                End If
            End If
            ' The offset pass runs only on a left hit. A zero j skips it entirely.
            If DontChangeOff <> 1 AndAlso foundl <> 0 Then
                If j <> 0 Then
                    ' For example, j = -6.5 and xh(Segment + 40) = -5.0 give G = -1.5, added to
                    ' every offset in the same ranges used for elevation.
                    G = j - xh(Segment + 40)
                    If G <> j Then
                        If Exclude Then
                            db.Execute("update " & Db1 & " set [offset]=[offset] + " & G & " where st ='" & St1 & "' and indexput <= " & Segment & " + 41 and indexput<> 1")
                            If language = 2 Then
                                If W1919 = 1 Then db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput <= " & Segment & " + 41 and indexput <> 1  and   csng(offset) <=" & xh(Segment + 40) & " ;")
                            Else
                                If W1919 = 1 Then db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput <= " & Segment & " + 41 and indexput <> 1  and   val(offset) <=" & xh(Segment + 40) & " ;")
                            End If

                        Else
                            db.Execute("update " & Db1 & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput >11 ;")
                            If language = 2 Then
                                If W1919 = 1 Then db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput >11  and   csng(offset) <=" & xh(Segment + 40) & " ;")
                            Else
                                If W1919 = 1 Then db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput <= (" & Segment & " + 41)  and indexput >11  and   val(offset) <=" & xh(Segment + 40) & " ;")
                            End If

                        End If
                    End If
                    ' The attachment row finally takes j as its offset.
                    db.Execute("update " & Db1 & " set [offset]=" & j & " where st ='" & St1 & "' and indexput = " & Segment & " + 41 ")
                End If
            End If
            ' A left hit ends the sub. When Segment is 0 and the left search misses, control falls
            ' through to the right-side search.
            If foundl Then Exit Sub
        End If
        If Segment >= 0 Then
            OnCenterLine3(cb, cc, ce, cf, cg, ch, St1, 0, A, B, d)
            ' The segment now runs to -SearchRange, and the result goes to foundr instead of
            ' foundl.
            OnCenterLine3(cb, cc, ce, cf, cg, ch, St1, -Param.SearchRange, C, E, d)
            LineRline2(Lines, A, B, C, E, j, F, foundr, 0, 0)
            If foundr Then
                rscomm1 = db.OpenRecordset("select * from " & Db1 & " where st ='" & St1 & "' and indexput = " & Segment & " + 41 ")
                If rscomm1.RecordCount = 0 Then
                    rscomm1.AddNew()
                    rscomm1.Fields("st").Value = St1
                    rscomm1.Fields("INDEXPUT").Value = Segment + 41
                    rscomm1.Fields("offset").Value = 0
                    ' The right-side seed comes from the inner neighbour. For example, Segment = 2
                    ' creates row 43 from xh(41) + 1 and h(41).
                    rscomm1.Fields("offset").Value = xh(Segment + 39) + 1
                    rscomm1.Fields("Elevation").Value = h(Segment + 39)
                    rscomm1.Update()
                End If
                rscomm1.Close()

                If DontChangeEle <> 1 Then
                    If F <> 0 Then
                        ' Same difference as on the left side. Here it is applied to rows from the
                        ' attachment index outward.
                        G = F - h(Segment + 40)
                        If G <> F Then
                            If Exclude Then
                                ' With Exclude every row from Segment + 41 upward moves except
                                ' index 81; otherwise only rows below 71 move.
                                db.Execute("update " & Db1 & " set elevation=elevation + " & G & " where st ='" & St1 & "' and indexput >= " & Segment & " + 41 and indexput<> 81")
                                If W1919 = 1 Then
                                    If language = 2 Then
                                        ' In basin1 only points at or right of xh(Segment + 40)
                                        ' move, which is the mirror of the left-side test.
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput<> 81 and  csng(offset) >=" & xh(Segment + 40) & " ;")
                                    Else
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput<> 81 and  val(offset) >=" & xh(Segment + 40) & " ;")
                                    End If
                                End If
                            Else
                                db.Execute("update " & Db1 & " set [elevation]=[elevation] + " & G & " where st ='" & St1 & "' and indexput >= " & Segment & " + 41 and indexput < 71")
                                If W1919 = 1 Then
                                    If language = 2 Then
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput < 71 and  csng(offset) >=" & xh(Segment + 40) & " ;")
                                    Else
                                        db.Execute("update " & t & " set [elevation]=[elevation] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput < 71 and  val(offset) >=" & xh(Segment + 40) & " ;")
                                    End If
                                End If
                            End If
                        End If
                        If language = 2 Then
                            ' The attachment row ends at exactly F, whatever the shift gave it.
                            db.Execute("update " & Db1 & " set [elevation]=" & F & "  where csng(st )='" & St1 & "' and indexput = " & Segment & " + 41 ")
                        Else
                            db.Execute("update " & Db1 & " set [elevation]=" & F & "  where val(st )='" & St1 & "' and indexput = " & Segment & " + 41 ")
                        End If

                    End If
                End If
                ' Unlike the left side, foundr is already known to be set here, so only
                ' DontChangeOff and a nonzero j gate the offset pass.
                If DontChangeOff <> 1 Then
                    If j <> 0 Then
                        ' G is the signed offset change, applied to the same right-side row ranges
                        ' as the elevation shift.
                        G = j - xh(Segment + 40)
                        If G <> j Then
                            If Exclude Then
                                db.Execute("update " & Db1 & " set [offset]=[offset] + " & G & " where st ='" & St1 & "' and indexput >= " & Segment & " + 41  and indexput<> 81")
                                If W1919 = 1 Then
                                    If language = 2 Then
                                        db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput >= " & Segment & " + 41  and indexput<> 81 and  csng(offset) >=" & xh(Segment + 40) & " ;")
                                    Else
                                        db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput >= " & Segment & " + 41  and indexput<> 81 and  val(offset) >=" & xh(Segment + 40) & " ;")
                                    End If
                                End If
                            Else
                                db.Execute("update " & Db1 & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput >= " & Segment & " + 41 and indexput < 71")
                                If W1919 = 1 Then
                                    If language = 2 Then
                                        db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput < 71  and   csng(offset) >=" & xh(Segment + 40) & " ;")
                                    Else
                                        db.Execute("update " & t & " set [offset]=[offset] + " & G & " where st='" & St1 & "' and indexput >= (" & Segment & " + 41)  and indexput < 71  and   val(offset) >=" & xh(Segment + 40) & " ;")
                                    End If
                                End If

                            End If
                        End If


                        ' The attachment row takes j as its final offset.
                        db.Execute("update " & Db1 & " set [offset]=" & j & " where st ='" & St1 & "' and indexput = " & Segment & " + 41 ")
                    End If
                End If
            End If
        End If
        Exit Sub
' The error handler only clears d before leaving, so rows already updated stay changed.
UP:
        d = 0
    End Sub

End Module

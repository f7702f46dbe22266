' Stores and converts the point lists of a road cross-section station. Offsets and elevations
' travel as parallel 81-slot arrays (0 to 80), with -5000 marking an empty slot. WRITEDATA
' replaces a station's rows in the named table from those arrays, and convertABStoREL and
' convertREltoABS turn the arrays in place between absolute values and steps measured outward from
' slot 40. UpdateExist copies the RoadSection.Exist grid into the exist1 table, and UpdateBarrier
' hands the guard rail on screen to SetGuradRail. All of them work through the shared db database
' and the Globalvalue table prefix.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Partial Module ROADS
    ''' <summary>
    ''' Rewrites every row of station St1 in Tab1 from the arrays. Only slots whose elevation is not
    ''' -5000 get a row, and each row's INDEXPUT is the slot plus one. Any error jumps to LocalErr,
    ''' which records Err.Number and leaves without raising, so a failure after the delete can leave
    ''' the station with fewer rows.
    ''' </summary>
    Sub WRITEDATA(ByRef offset() As Single, ByRef ele() As Single, ByVal St1 As Object, ByRef COver1() As Short, ByRef Tab1 As String)
        Dim R As Object, i As Object, T As Object, f As Object
        Dim A(80) As String
        Dim j As Short
        Dim Bl(80) As String
        Dim Q As DAO.QueryDef

        On Error GoTo LocalErr

        Q = db.CreateQueryDef("", "select DISTINCT * from " & Tab1 & " where trim(st)=[pSt]")
        Q.Parameters("pSt").Value = Trim(St1)
        T = Q.OpenRecordset()
        If Not T.EOF Then T.MoveFirst()
        ' The wallblock and Layers values are read before the delete so the rewritten rows can
        ' keep them, keyed by slot INDEXPUT-1. Layers is kept only for the structure1 table, and
        ' the exist1 table keeps neither. An INDEXPUT outside 1..81 raises an error that ends the
        ' sub before anything is deleted.
        If UCase(Tab1) <> UCase(Globalvalue & "exist1") Then
            Do While Not T.EOF
                If Not IsDBNull(T.wallblock.value) Then
                    A(T.Fields("INDEXPUT").Value - 1) = RoadSect.NewBlockPath(T.wallblock.value)
                End If
                If UCase(Tab1) = UCase(Globalvalue & "structure1") Then
                    If Not IsDBNull(T.Layers.value) Then
                        Bl(T.Fields("INDEXPUT").Value - 1) = T.Layers
                    End If
                End If
                T.MoveNext()
            Loop
        End If
        T.Close()

        Q = db.CreateQueryDef("", "delete * from " & Tab1 & " where trim(st)=[pSt]")
        Q.Parameters("pSt").Value = Trim(St1)
        Q.Execute()
        T = db.OpenRecordset("select * from " & Tab1 & " ")
        With T
            For R = 0 To 80
                If Not ele(R) = -5000 Then
                    .AddNew()
                    ' An empty offset is written as 0.
                    If offset(R) = -5000 Then
                        .Fields("offset").Value = 0
                    Else
                        .Fields("offset").Value = offset(R)
                    End If
                    If ele(R) = -5000 Then
                        .Fields("Elevation").Value = 0
                    Else
                        .Fields("Elevation").Value = ele(R)
                    End If
                    .Fields("st").Value = St1
                    ' Tables other than exist1 have a Cover column, which is filled from COver1 at
                    ' the same slot.
                    If UCase(Tab1) <> UCase(Globalvalue & "exist1") Then
                        .Fields("Cover").Value = COver1(R)
                    End If
                    .Fields("INDEXPUT").Value = R + 1
                    If A(R) <> "" Then .Fields("wallblock").Value = A(R)
                    If Bl(R) <> "" Then .Fields("Layers").Value = Bl(R)
                    .update()
                End If
            Next R
        End With
        T.Close()

        Exit Sub
LocalErr:
        i = Err.Number
        f = 0
    End Sub
    ''' <summary>
    ''' Subtracts rh from each filled elevation. It then stores each filled slot relative to the
    ''' nearest filled slot on its way back toward slot 40. Slot 40 keeps its own offset and its
    ''' elevation less rh, and empty slots get -5000 in both arrays. For example, with rh=100 and
    ''' ele(40)=100, a point at offset 3.5 and elevation 100.07 in slot 41, slot 42 empty, and
    ''' offset 7 and elevation 99.9 in slot 43, the results are 3.5 and 0.07 for slot 41 and 3.5 and
    ''' -0.17 for slot 43.
    ''' </summary>
    Sub convertABStoREL(ByVal rh As Single, ByRef offset() As Single, ByRef ele() As Single)
        Dim I As Short, R(80) As Single, X(80) As Single
        Dim J As Object
        On Error GoTo LocalErr
        For I = 0 To 80
            If Not ele(I) = -5000 Then ele(I) = ele(I) - rh
        Next
        R(40) = offset(40) : X(40) = ele(40)
        i = 40
        Do While i < 80
            For J = i + 1 To 80
                If Not ele(j) = -5000 Then
                    If Not offset(i) = -5000 Then
                        R(j) = offset(j) - offset(i)
                    Else
                        R(j) = offset(j)
                    End If
                    If Not ele(i) = -5000 Then
                        X(j) = ele(j) - ele(i)
                    Else
                        X(j) = ele(j)
                    End If
                    i = j
                    Exit For
                Else
                    X(j) = -5000 : R(j) = -5000
                End If
            Next
            ' When the For runs out without finding a filled slot, J ends at 81, and setting i to
            ' it stops the Do.
            If J = 81 Then i = J
        Loop
        i = 40
        Do While i > 0
            For J = i - 1 To 0 Step -1
                If Not ele(j) = -5000 Then
                    If Not offset(i) = -5000 Then
                        R(j) = offset(j) - offset(i)
                    Else
                        R(j) = offset(j)
                    End If
                    If Not ele(i) = -5000 Then
                        X(j) = ele(j) - ele(i)
                    Else
                        X(j) = ele(j)
                    End If
                    i = j
                    Exit For

                Else
                    X(j) = -5000 : R(j) = -5000
                End If
            Next
            ' On the left-hand pass, J ends at -1 when no filled slot remains, which stops the Do.
            If J = -1 Then i = J
        Loop
        For I = 0 To 80
            ele(I) = X(I) : offset(I) = R(I)
        Next
        Exit Sub
LocalErr:
        Call Err()
    End Sub
    ''' <summary>
    ''' Reverses convertABStoREL in place. Walking outward from slot 40, each filled slot adds the
    ''' already restored values of the previous filled slot, and then rh goes back onto every filled
    ''' elevation. In the earlier example, slot 43 returns to offset 3.5+3.5=7 and elevation
    ''' -0.17+0.07+100=99.9. Empty slots get -5000 in ele only, and their offsets are left
    ''' unchanged.
    ''' </summary>
    Sub convertREltoABS(ByVal rh As Single, ByRef offset() As Single, ByRef ele() As Single)
        Dim I As Short
        Dim J As Object
        i = 40
        Do While i < 80
            For J = i + 1 To 80
                If Not ele(j) = -5000 Then
                    If Not offset(i) = -5000 Then
                        offset(j) = offset(j) + offset(i)
                    Else
                        offset(j) = offset(j)
                    End If
                    If Not ele(i) = -5000 Then
                        ele(j) = ele(j) + ele(i)
                    Else
                        ele(j) = ele(j)
                    End If
                    i = j
                    Exit For
                Else
                    ele(j) = -5000
                End If
            Next
            If J = 81 Then i = J
        Loop
        i = 40
        Do While i > 0
            For J = i - 1 To 0 Step -1
                If Not ele(j) = -5000 Then
                    If Not offset(i) = -5000 Then
                        offset(j) = offset(j) + offset(i)
                    Else
                        offset(j) = offset(j)
                    End If
                    If Not ele(i) = -5000 Then
                        ele(j) = ele(j) + ele(i)
                    Else
                        ele(j) = ele(j)
                    End If
                    i = j
                    Exit For
                Else
                    ele(j) = -5000
                End If
            Next
            If J = -1 Then i = J
        Loop
        For I = 0 To 80
            If Not ele(I) = -5000 Then ele(I) = ele(I) + rh
        Next
    End Sub

    ''' <summary>
    ''' Clears rows with an empty st, then replaces the rows of the station in station2. Each grid
    ''' row from 1 up whose column 1 is not empty becomes a record. The fields are set by position:
    ''' station, column 1, column 2 (both cut to 20 characters), then the grid row number.
    ''' </summary>
    Sub UpdateExist()
        Dim i As Object, T1 As DAO.Recordset, T2 As DAO.Recordset, Index As Short, Tabl As String
        On Error GoTo LocalErr
        If Globalvalue = "" Then Exit Sub
        Tabl = Globalvalue & "exist1"
        RoadSection.Exist.Redraw = False
        T2 = db.OpenRecordset("select * from " & Tabl & " where st='' order by st")
        If T2.RecordCount > 0 Then
            T2.MoveNext()
            T2.MoveFirst()
            db.Execute("delete * from " & Tabl & " where st='' ")
        End If
        T2.Close() : T2 = Nothing
        If Not RoadSection.station2.Text = "" Then
            ' Single quotes are doubled so the station text can sit inside the SQL literal.
            db.Execute("delete * from  " & Tabl & "  where trim(st)='" & Replace(Trim(RoadSection.station2.Text), "'", "''") & "' ")
            T1 = db.OpenRecordset(Tabl & "", DAO.RecordsetTypeEnum.dbOpenDynaset)
            For Index = 1 To RoadSection.Exist.Rows - 1
                RoadSection.Exist.row = Index
                RoadSection.Exist.col = 1
                If Not RoadSection.Exist.Text = "" Then
                    T1.AddNew()
                    T1(0).Value = Trim(RoadSection.station2.Text)
                    T1(1).Value = Left(RoadSection.Exist.Text, 20)
                    RoadSection.Exist.col = 2
                    T1(2).Value = Left(RoadSection.Exist.Text, 20)
                    T1(3).Value = RoadSection.Exist.row
                    T1.Update(1)
                End If
            Next Index
            T1.Close()
        End If
        RoadSection.Exist.Redraw = True
        Exit Sub
LocalErr:
        ' Resume Next carries on after a failing statement, so Redraw is still turned back on.
        Resume Next
        i = 0
    End Sub
    Sub UpdateBarrier(ByRef Road As String, ByRef Station As String)
        Dim N As GuardRail
        On Error GoTo LocalErr
        ' CSng fails on a station that is not numeric, and control then goes to LocalErr before
        ' SetGuradRail is called.
        GetGuardRailScreen(N, CSng(Station))
        SetGuradRail(N, Road, False, 0)
        Exit Sub
LocalErr:
        Call Err()
    End Sub
End Module

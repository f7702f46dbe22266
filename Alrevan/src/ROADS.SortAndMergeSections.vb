' Reconciles the station lists of road cross-sections held in arrays and in the database.
' SortStrucDes aligns two SectionDes3 arrays on the union of their stations. mergearraysections
' merges two station-sorted SectionSt arrays and flags which entries came only from the second.
' mergestations wraps that merge for raw station arrays and names the new stations.
' ClearUnnesSections deletes basin and structure rows whose station is not in a given list. Each
' routine re-raises any error by its number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO.Compression
Partial Module ROADS

    ''' <summary>
    ''' Rewrites met and str_Renamed in place so that index n in both refers to the same station.
    ''' Each station missing from an array gets a placeholder entry there.
    ''' </summary>
    Sub SortStrucDes(ByRef met() As SectionDes3, ByRef str_Renamed() As SectionDes3)
        On Error GoTo error_renamed
        Dim station() As Single
        Dim i, j As Short
        Dim n1, n2, n3, n5, n As Short
        Dim met1(), met2(), str1(), str2() As SectionDes3
        ' An entry with Full False and st 0 marks the end of the used part of each array.
        n1 = UBound(met)
        n2 = UBound(str_Renamed)
        i = 0
        j = 0
        n3 = 0
        ' A two-pointer merge of both sorted station lists, where a shared station is stored once.
        ' For example, met 10,30 and str 20,30 give station 10,20,30.
        Do While i < n1 And j < n2
            If str_Renamed(j).Full = False And str_Renamed(j).st = 0 Then Exit Do
            If met(i).Full = False And met(i).st = 0 Then Exit Do
            If met(i).st = str_Renamed(j).st Then
                ' The array is always grown one past the slot being written, so station ends with
                ' an unset zero slot that later lines up with the empty terminating entries.
                ReDim Preserve station(n3 + 1)
                station(n3) = met(i).st
                n3 = n3 + 1
                i = i + 1
                j = j + 1
            ElseIf met(i).st < str_Renamed(j).st Then
                ReDim Preserve station(n3 + 1)
                station(n3) = met(i).st
                n3 = n3 + 1
                i = i + 1
            ElseIf met(i).st > str_Renamed(j).st Then
                ReDim Preserve station(n3 + 1)
                station(n3) = str_Renamed(j).st
                n3 = n3 + 1
                j = j + 1
            End If
        Loop

        ReDim met1(n3)
        ReDim met2(n3)
        ReDim str1(n3)
        ReDim str2(n3)
        For n = 0 To n3
            met1(n).Initialize()
            met2(n).Initialize()
            str1(n).Initialize()
            str2(n).Initialize()
        Next n

        n = 0
        ' Leftover met entries after the merge are appended to station and copied into str1 at the
        ' same index.
        If i < n1 And met(i).st <> 0 And met(i).Full = True Then
            n5 = i
            ' n only bounds the number of passes; i does the indexing and keeps advancing until an
            ' empty entry is reached.
            For n = n5 To n1
                If met(i).st = 0 And met(i).Full = False Then
                    Exit For
                Else
                    ReDim Preserve station(n3 + 1)
                    ReDim Preserve str1(n3 + 1)
                    str1(n3 + 1).Initialize()
                    station(n3) = met(i).st
                    str1(n3) = met(i)
                    i = i + 1
                    n3 = n3 + 1
                End If
            Next n
        Else
            ReDim Preserve str1(n3 + 1)
            str1(n3 + 1).Initialize()
        End If

        ' Leftover str_Renamed entries are handled the same way, into str2.
        If j < n2 And str_Renamed(j).st <> 0 And str_Renamed(j).Full = True Then
            n5 = j
            For n = n5 To n2
                If str_Renamed(j).st = 0 And str_Renamed(j).Full = False Then
                    Exit For
                Else
                    ReDim Preserve station(n3 + 1)
                    ReDim Preserve str2(n3 + 1)
                    str2(n3 + 1).Initialize()
                    station(n3) = str_Renamed(j).st
                    str2(n3) = str_Renamed(j)
                    j = j + 1
                    n3 = n3 + 1

                End If
            Next n
        Else
            ReDim Preserve str2(n3 + 1)
            str2(n3 + 1).Initialize()
        End If
        ' Pads str1 and str2 to station's length so that the fallback lookups below stay in range.
        If UBound(str1) < n3 Then
            ReDim Preserve str1(n3)
            str1(n3).Initialize()
        End If
        If UBound(str2) < n3 Then
            ReDim Preserve str2(n3)
            str2(n3).Initialize()
        End If
        ReDim met1(n3)
        For n = 0 To n3
            met1(n).Initialize()
        Next n
        ReDim met2(n3)
        For n = 0 To n3
            met2(n).Initialize()
        Next n
        i = 0
        j = 0
        ' Clones entries into the separate met1/met2 arrays while the originals are still being
        ' read. Where an array lacks a station, the str1/str2 entry at that index is used instead,
        ' with the station stamped on it.
        For n = 0 To n3
            If str_Renamed(i).st = station(n) Then
                TypeClone(str_Renamed(i), met2(n))
                i = i + 1
            Else
                TypeClone(str2(n), met2(n))
                met2(n).st = station(n)
            End If


            If met(j).st = station(n) Then
                TypeClone(met(j), met1(n))
                j = j + 1
            Else
                TypeClone(str1(n), met1(n))
                met1(n).st = station(n)
            End If
        Next n

        ' Full entries replace the original slot. An empty slot only receives the station number.
        For n = LBound(met1) To UBound(met1)
            If met1(n).Full = True Then
                met(n) = met1(n)

            Else
                If met1(n).st <> 0 And met(n).st = 0 Then
                    met(n).st = met1(n).st
                End If
                ' A slot that held a different station is wiped to an empty entry, with all 81
                ' INDEXPUT, offset and Elev values zeroed.
                If met1(n).st <> met(n).st Then
                    met(n).st = 0
                    met(n).Full = False
                    For i = 0 To 80
                        met(n).INDEXPUT(i) = 0
                        met(n).offset(i) = 0
                        met(n).Elev(i) = 0
                    Next i
                End If
            End If
        Next n

        ' str_Renamed gets the same write-back but without the wiping step.
        For n = LBound(met2) To UBound(met2)
            If met2(n).Full = True Then
                str_Renamed(n) = met2(n)
            ElseIf met2(n).st <> 0 And str_Renamed(n).st = 0 Then
                str_Renamed(n).st = met2(n).st
            End If
        Next n
        Exit Sub
error_renamed:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Merges A and B by CSng(st) into c. Entries from A, including ties, have freeze False;
    ''' entries found only in B have freeze True. For example, A 0,100,200 and B 50,100,300 give
    ''' 0,50,100,200,300 with freeze F,T,F,F,T.
    ''' </summary>
    Sub mergearraysections(ByRef A() As SectionSt, ByRef B() As SectionSt, ByRef c() As SectionSt, ByRef freeze() As Boolean)
        On Error GoTo error_renamed
        ReDim c(0)
        ReDim freeze(0)
        Dim i, j, k, n, t As Short
        n = 0
        k = 0
        ' t is still 0 here. It records one past the last A entry emitted, for use after the
        ' loops.
        For j = t To UBound(A)
            For i = n To UBound(B)
                If CSng(A(j).st) < CSng(B(i).st) Then
                    ReDim Preserve c(k)
                    ReDim Preserve freeze(k)
                    c(k).st = A(j).st
                    c(k).Namest = A(j).Namest
                    c(k).hide1 = A(j).hide1
                    freeze(k) = False
                    k = k + 1
                    t = j + 1
                    Exit For
                ElseIf CSng(A(j).st) = CSng(B(i).st) Then
                    ReDim Preserve c(k)
                    ReDim Preserve freeze(k)
                    c(k).st = A(j).st
                    c(k).Namest = A(j).Namest
                    c(k).hide1 = A(j).hide1
                    freeze(k) = False
                    k = k + 1
                    i = i + 1
                    n = i
                    t = j + 1
                    Exit For
                Else
                    ReDim Preserve c(k)
                    ReDim Preserve freeze(k)
                    c(k).st = B(i).st
                    c(k).Namest = B(i).Namest
                    c(k).hide1 = B(i).hide1
                    freeze(k) = True
                    k = k + 1
                    n = i + 1
                End If
            Next i
        Next j
        'lw elhala elanya el next a3lya tbke.
        If t > UBound(A) Then
            For n = i To UBound(B)
                ReDim Preserve c(k)
                ReDim Preserve freeze(k)
                c(k).st = B(n).st
                c(k).Namest = B(n).Namest
                c(k).hide1 = B(n).hide1
                freeze(k) = True
                k = k + 1
            Next n
        Else
            'ya3ny lw spot el B alya
            If t <= UBound(A) Then
                ' c is grown before each copy, so this branch leaves one blank element after the
                ' last copied A entry.
                For j = t To UBound(A)
                    k = k + 1
                    ReDim Preserve c(k)
                    ReDim Preserve freeze(k)
                    c(k - 1).st = A(j).st
                    c(k - 1).Namest = A(j).Namest
                    c(k - 1).hide1 = A(j).hide1
                    freeze(k) = False
                Next j
            End If
        End If

        Exit Sub
error_renamed:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Builds SectionSt arrays from the 1-based sect1 (num1 entries, with names and hide) and the
    ''' 0-based sect2 (num2+1 stations). It merges them into sect3 and returns a count in num3.
    ''' </summary>
    Sub mergestations(ByRef sect1() As Single, ByRef names1() As String, ByRef hide() As String, ByRef num1 As Short, ByRef sect2() As Single, ByRef num2 As Short, ByRef sect3() As SectionSt, ByRef num3 As Short, ByRef formatroad As Short, ByRef freeze() As Boolean)
        On Error GoTo error_renamed
        Dim arr3, namarr
        Dim n As Object
        Dim arr1(num2) As SectionSt
        Dim arr2(num1 - 1) As SectionSt

        For n = 1 To num1
            arr2(n - 1).st = sect1(n)

            arr2(n - 1).Namest = names1(n)
            arr2(n - 1).hide1 = hide(n)
        Next n
        For n = 0 To num2
            arr1(n).st = sect2(n)
        Next n
        ' arr2 is passed as A, so sect1 names win on shared stations and the extra sect2 stations
        ' are frozen.
        mergearraysections(arr2, arr1, sect3, freeze)
        For n = 0 To UBound(sect3) - 1
            If n > 0 Then
                ' An unnamed station takes its name from the previous element, so consecutive ones
                ' chain, as in X, X.1, X.1.1. Element 0 and the last element are never renamed.
                If sect3(n).Namest = "" Then
                    namarr = sect3(n - 1).Namest


                    If formatroad = 0 Then
                        sect3(n).Namest = namarr & ".1"
                    Else
                        ' With formatroad nonzero, the part before "+" is kept and the station is
                        ' appended. For example, previous 3+200 and station 250 give 3+250.
                        arr3 = Split(namarr, "+")
                        sect3(n).Namest = arr3(0) & "+" & sect3(n).st
                    End If

                End If
            End If
        Next n
        ' The last element of sect3 is left out of the count.
        num3 = UBound(sect3) - 1
        Exit Sub
error_renamed:
        Err.Raise(Err.Number)

    End Sub

    ''' <summary>
    ''' Uses the module's db connection. The 1-based st(1..nums) lists the stations to keep.
    ''' </summary>
    Sub ClearUnnesSections(ByRef st() As Single, ByRef nums As Short, ByRef Road As String)
        On Error GoTo error_renamed
        Dim i, j As Object
        Dim n As Object
        Dim rst As DAO.Recordset
        Dim qdf As DAO.QueryDef
        Dim f As Boolean
        Dim tab As String


        ' Pass 1 cleans Road & "basin1" and pass 2 cleans Road & "structure1". The recordset from
        ' the previous pass is closed first.
        For n = 1 To 2
            f = False
            If n = 1 Then
                tab = Road & "basin1"
            Else
                tab = Road & "structure1"
            End If
            If Not rst Is Nothing Then
                rst.Close()
                rst = Nothing
            End If
            rst = db.OpenRecordset("select distinct st from " & tab, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' DAO reports a full RecordCount only after MoveLast, so the cursor is moved to the
            ' end and back before the count is used.
            If rst.RecordCount > 0 Then
                rst.MoveLast()
                rst.MoveFirst()
                For j = 1 To rst.RecordCount

                    f = False
                    ' A linear scan for the station. With nums 0 it never matches, so every
                    ' station in the table is deleted.
                    For i = 1 To nums

                        If CSng(rst.Fields("st").Value) = st(i) Then
                            f = True
                            Exit For
                        End If

                    Next i
                    If f = False Then
                        ' A parameterised delete removes every row with that station.
                        qdf = db.CreateQueryDef("", "PARAMETERS pSt Text ( 255 ); delete * from " & tab & " where st = pSt")
                        qdf.Parameters("pSt").Value = rst.Fields("st").Value
                        qdf.Execute()
                        qdf.Close()
                    End If

                    rst.MoveNext()

                Next j
            End If

        Next n
        rst.Close()

        Exit Sub
error_renamed:
        ' Closes any open recordset before re-raising.
        If Not rst Is Nothing Then rst.Close()
        Err.Raise(Err.Number)

    End Sub

End Module

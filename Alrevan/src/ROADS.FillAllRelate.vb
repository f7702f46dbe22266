' Loads the rows of one cross-section table for the station shown on the RoadSection form and
' writes them into the grid passed as ob1. The rows are read in two passes into parallel arrays.
' The first pass takes indexput up to 41 in ascending order, and the second takes indexput from 41
' in descending order. Each array holds the offset, the elevation relative to Elevation1, the
' cover code, the wallblock and the Layers value. The offsets and elevations of each group are
' then turned into differences between neighbouring rows. They are written into columns 1, 2, 4, 5
' and 9 of the grid row numbered by indexput. Grid drawing is switched off while cells are filled,
' and the error handler creates the section tables for two expected error numbers.
Option Strict Off
Option Explicit On
Imports AutoCAD
Imports DXFINPro51
Imports XtremeSuiteControls
Imports System.Runtime.InteropServices.Marshal
Imports Scripting
Imports System.Data.OleDb
Imports System.Math
Imports XtremeCommandBars
Imports stdole
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection
Imports System.Windows.Forms

Partial Module ROADS
    
    ''' <summary>
    ''' db is used late-bound through Execute and openrecordset. str2 is the table-name suffix and
    ''' also selects the columns: "exist1" skips cover and block, and "structure1" adds Layers. ob1
    ''' is the grid whose Redraw, row, Col and Text are set.
    ''' </summary>
    Public Function FillAllRelate(ByRef db As Object, ByRef str2 As String, ByRef ob1 As Object)
        Dim cou As Short
        Dim numst As Short
        Dim numst1 As Short
        Dim j As Short
        Dim numst2 As Short
        Dim prox As Short
        ' The prox arrays hold the rows with indexput up to 41. They are sized to the record count
        ' and used from index 1, so element 0 is never filled.
        Dim proxre() As Single
        Dim proxfe() As Single
        Dim indexproxre() As Short
        Dim proxcover() As String
        Dim proxblock() As String
        Dim proxslope() As String
        ' These arrays are the matching set for rows with indexput of 41 and above, filled in
        ' descending indexput order.
        Dim rere() As Single
        Dim refe() As Single
        Dim indexre() As Short
        Dim recover() As String
        Dim blockre() As String
        Dim slopere() As String
        Dim rs As DAO.Recordset
        Dim k As Short
        'Fill relate tables
        On Error GoTo mistake
        Dim str1 As String
        j = 0
        cou = 0
        ' The table name is Globalvalue joined to str2, and it is concatenated straight into every
        ' SQL statement below.
        str1 = Globalvalue & str2
        ' Rows whose offset is null or empty are deleted from the table itself before reading.
        db.Execute("delete * from " & str1 & " WHERE offset IS NULL ;")
        db.Execute("delete * from " & str1 & " WHERE offset='' ;")
        ' Under language 2 the station text goes through ConvertPoint and Trim, with single quotes
        ' doubled for the SQL literal. Otherwise the numeric value of st is compared with the
        ' numeric value of the station text.
        If language = 2 Then
            rs = db.openrecordset("select distinct *  from " & str1 & " WHERE trim(st)='" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "'  and indexput <=41 ORDER BY INDEXPUT")
        Else
            rs = db.openrecordset("select distinct *  from " & str1 & " WHERE val(st)='" & Val(RoadSection.station2.Text) & "'  and indexput <=41 ORDER BY INDEXPUT")
        End If
        If rs.RecordCount <> 0 Then
            ' MoveLast then MoveFirst makes DAO count every row, so RecordCount is the full total
            ' used for sizing the arrays and for the loop.
            rs.MoveLast()
            rs.MoveFirst()
            prox = rs.RecordCount
            ReDim proxre(prox)
            ReDim proxfe(prox)
            ReDim indexproxre(prox)
            ReDim proxcover(prox)
            ReDim proxblock(prox)
            ReDim proxslope(prox)
            ' numst1 both counts records and indexes the arrays, so record n goes to slot n.
            For numst1 = 1 To rs.RecordCount
                If language = 2 Then
                    ' If Elevation is null, both slots keep their 0 default. Otherwise the
                    ' elevation is stored relative to the Elevation1 text, so a stored 102.5 with
                    ' Elevation1 at 100 gives 2.5 before makeC.
                    If Not IsDBNull(rs.Fields("offset").Value) And Not IsDBNull(rs.Fields("Elevation").Value) Then
                        proxre(numst1) = makeC(MyCsng(ConvertPoint(rs.Fields("offset").Value)))
                        proxfe(numst1) = makeC(MyCsng(ConvertPoint(rs.Fields("Elevation").Value)) - MyCsng(ConvertPoint(RoadSection.Elevation1.Text)))
                    End If
                Else
                    If Not IsDBNull(rs.Fields("offset").Value) And Not IsDBNull(rs.Fields("Elevation").Value) Then
                        proxre(numst1) = makeC(MyCsng(rs.Fields("offset").Value()))
                        proxfe(numst1) = makeC(Val(rs.Fields("Elevation").Value) - Val(RoadSection.Elevation1.Text))
                    End If
                End If
                ' INDEXPUT becomes the grid row this record is written to later.
                indexproxre(numst1) = rs.Fields("INDEXPUT").Value
                ' wallblock is read only when Cover is present, so a record with a null Cover
                ' leaves both its cover and block slots unset.
                If Not IsDBNull(rs.Fields("Cover").Value) Then
                    proxcover(numst1) = rs.Fields("Cover").Value
                    If Not IsDBNull(rs.Fields("wallblock").Value) Then
                        If rs.Fields("wallblock").Value <> "/" Then
                            proxblock(numst1) = rs.Fields("wallblock").Value
                        Else
                            proxblock(numst1) = "/"
                        End If
                    End If
                End If
                ' Layers is kept only for the structure1 table; for other tables the slope slots
                ' stay empty.
                If str2 = "structure1" Then
                    If Not IsDBNull(rs.Fields("Layers").Value) Then
                        proxslope(numst1) = rs.Fields("Layers").Value
                    End If
                End If
                rs.MoveNext()
                cou = cou + 1
            Next
        End If

        numst2 = 0
        ' The first recordset is closed before the second query reuses rs.
        rs.Close()
        rs = Nothing
        ' In the second pass row 41 is read again, and because the order is descending the highest
        ' index lands in slot 1.
        If language = 2 Then
            rs = db.openrecordset("select distinct *  from " & str1 & " WHERE trim(st)='" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "' and indexput >=41 ORDER BY INDEXPUT DESC")
        Else
            rs = db.openrecordset("select distinct *  from " & str1 & " WHERE val(st)='" & Val(RoadSection.station2.Text) & "' and indexput >=41 ORDER BY INDEXPUT DESC")
        End If
        If rs.RecordCount <> 0 Then
            rs.MoveLast()
            rs.MoveFirst()
            numst = rs.RecordCount
            ReDim rere(numst)
            ReDim refe(numst)
            ReDim indexre(numst)
            ReDim recover(numst)
            ReDim blockre(numst)
            ReDim slopere(numst)
            For numst2 = 1 To rs.RecordCount
                If language = 2 Then
                    If Not IsDBNull(rs.Fields("offset").Value) And Not IsDBNull(rs.Fields("Elevation").Value) Then
                        rere(numst2) = makeC(MyCsng(ConvertPoint(rs.Fields("offset").Value)))
                        refe(numst2) = makeC(MyCsng(rs.Fields("Elevation").Value) - MyCsng(ConvertPoint(RoadSection.Elevation1.Text)))
                    End If
                Else
                    If Not IsDBNull(rs.Fields("offset").Value) And Not IsDBNull(rs.Fields("Elevation").Value) Then
                        rere(numst2) = makeC(rs.Fields("offset").Value)
                        refe(numst2) = makeC(MyCsng(rs.Fields("Elevation").Value) - Val(RoadSection.Elevation1.Text))
                    End If
                End If
                indexre(numst2) = rs.Fields("INDEXPUT").Value
                If Not IsDBNull(rs.Fields("Cover").Value) Then
                    recover(numst2) = rs.Fields("Cover").Value
                    If Not IsDBNull(rs.Fields("wallblock").Value) Then
                        If rs.Fields("wallblock").Value <> "/" Then
                            blockre(numst2) = rs.Fields("wallblock").Value
                        Else
                            blockre(numst2) = "/"
                        End If
                    End If
                End If
                If str2 = "structure1" Then
                    If Not IsDBNull(rs.Fields("Layers").Value) Then
                        slopere(numst2) = rs.Fields("Layers").Value
                    End If
                End If
                rs.MoveNext()
                j = j + 1
            Next
        End If
        rs.Close()
        rs = Nothing
        ' When neither query returned a row, the grid is left untouched.
        If cou = 0 And j = 0 Then
            Exit Function
        End If
        ' Each slot except the last becomes its value minus the next slot's value. The loop runs
        ' forward, so slot k+1 still holds its original value when slot k is computed. For
        ' example, offsets 2, 5 and 7.5 become -3, -2.5 and 7.5, with the last keeping its
        ' absolute value.
        If prox <> 0 Then
            For k = 1 To UBound(proxre) - 1
                proxre(k) = proxre(k) - proxre(k + 1)
                proxfe(k) = proxfe(k) - proxfe(k + 1)
            Next
        End If
        ' The second group gets the same neighbour differences. Since it was read in descending
        ' indexput, each slot is taken relative to the next lower index.
        If numst <> 0 Then
            For k = 1 To UBound(rere) - 1
                rere(k) = rere(k) - rere(k + 1)
                refe(k) = refe(k) - refe(k + 1)
            Next
        End If
        With ob1
            ' Drawing stays off while cells are set one by one, and it is switched back on at the
            ' end and in the error handler.
            .Redraw = False
            If prox <> 0 Then
                For k = 1 To UBound(proxre)
                    ' Slots whose INDEXPUT is 0 are skipped.
                    If indexproxre(k) <> 0 Then
                        .row = indexproxre(k)
                        .Col = 1
                        ' A record with zero computed offset and elevation and no cover is blanked
                        ' only in rows 23 to 40. Rows 1 to 22 and row 41 still show the zeros.
                        If proxre(k) = 0 And proxfe(k) = 0 And proxcover(k) = "" And indexproxre(k) <> 41 And indexproxre(k) <> 1 And indexproxre(k) > 22 Then
                            .Text = ""
                            .Col = 2
                            .Text = ""
                        Else
                            .Text = ConvertPoint(makeC(proxre(k)))
                            .Col = 2
                            .Text = ConvertPoint(makeC(proxfe(k)))
                        End If
                        ' For the exist1 table, only the offset and elevation columns are written.
                        If str2 <> "exist1" Then
                            .Col = 4
                            If proxcover(k) <> "" Then
                                ' Row 41 shows a cover label only for code 6; any other code
                                ' leaves it blank.
                                If .row = 41 Then
                                    If proxcover(k) = 6 Then
                                        .Text = "6-Block"
                                    Else
                                        .Text = ""
                                    End If
                                Else
                                    ' The string code is compared with numbers under Option Strict
                                    ' Off. Codes outside 0 to 9 match no case and leave the cell's
                                    ' existing text in place.
                                    Select Case proxcover(k)
                                        Case 0
                                            .Text = "0-None"
                                        Case 1
                                            .Text = "1-Asphalt"
                                        Case 2
                                            .Text = "2-Contours"
                                        Case 3
                                            .Text = "3-Sidewalk"
                                        Case 4
                                            .Text = "4-Garden"
                                        Case 5
                                            .Text = "5-Break"
                                        Case 6
                                            .Text = "6-Block"
                                        Case 7
                                            .Text = "7-In cut only"
                                        Case 8
                                            .Text = "8-In fill only"
                                        Case 9
                                            .Text = "9-General"
                                    End Select
                                End If

                            Else
                                ' With no cover, row 41 is blanked and every other row shows the
                                ' none label.
                                If .row = 41 Then
                                    .Text = ""
                                Else
                                    .Text = "0-None"
                                End If

                            End If
                            ' Column 5 gets the wallblock value in lower case.
                            .Col = 5
                            .Text = LCase(proxblock(k))
                        End If
                        ' Column 9 gets the Layers value, only for structure1.
                        If str2 = "structure1" Then
                            .Col = 9
                            .Text = proxslope(k)
                        End If
                    End If
                Next
            End If
            If numst <> 0 Then
                For k = 1 To UBound(rere)
                    If indexre(k) <> 0 Then
                        .row = indexre(k)
                        .Col = 1
                        ' For the second group the blanking rule covers rows 42 to 59. Row 41 and
                        ' rows 60 and above keep their zeros.
                        If rere(k) = 0 And refe(k) = 0 And recover(k) = "" And indexre(k) <> 41 And indexre(k) <> 81 And indexre(k) < 60 Then
                            .Text = ""
                            .Col = 2
                            .Text = ""
                        Else
                            .Text = ConvertPoint(makeC(rere(k)))
                            .Col = 2
                            .Text = ConvertPoint(makeC(refe(k)))
                        End If
                        ' The cover and block columns follow the same rules as in the first group.
                        If str2 <> "exist1" Then
                            .Col = 4
                            If recover(k) <> "" Then
                                If .row = 41 Then
                                    If recover(k) = 6 Then
                                        .Text = "6-Block"
                                    Else
                                        .Text = ""
                                    End If
                                Else
                                    Select Case recover(k)
                                        Case 0
                                            .Text = "0-None"
                                        Case 1
                                            .Text = "1-Asphalt"
                                        Case 2
                                            .Text = "2-Contours"
                                        Case 3
                                            .Text = "3-Sidewalk"
                                        Case 4
                                            .Text = "4-Garden"
                                        Case 5
                                            .Text = "5-Break"
                                        Case 6
                                            .Text = "6-Block"
                                        Case 7
                                            .Text = "7-In cut only"
                                        Case 8
                                            .Text = "8-In fill only"
                                        Case 9
                                            .Text = "9-General"
                                    End Select
                                End If
                            Else
                                If .row = 41 Then
                                    .Text = ""
                                Else
                                    .Text = "0-None"
                                End If
                            End If
                            .Col = 5
                            .Text = LCase(blockre(k))
                        End If
                        If str2 = "structure1" Then
                            .Col = 9
                            .Text = slopere(k)
                        End If
                    End If
                Next
            End If
            .Redraw = True
        End With
        Exit Function
mistake:

        Select Case Err.Number

            ' For these two error numbers, the section tables are created for Globalvalue and
            ' AddVar is called. Resume Next then continues with the statement after the one that
            ' failed.
            Case 3078, 3021

                CreateSectTables(Globalvalue, db)
                AddVar()

                Resume Next

            ' Error 9 has no handling of its own, so like any unlisted number it falls through to
            ' the cleanup below.
            Case 9

        End Select
        ' The cleanup closes any open recordset, turns grid drawing back on and resets the cursor
        ' before leaving.
        If Not rs Is Nothing Then rs.Close()
        ob1.Redraw = True
        Cursor.Current = Cursors.Default
        Exit Function
    End Function
End Module

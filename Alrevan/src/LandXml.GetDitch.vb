' Loads one side's ditch profile rows from a database table into an array of DitchData records.
' getDitch builds the table name from a prefix and a side flag, then reads every distinct row in
' table order. Numeric columns pass through ConvertPoint, and null columns get defaults. It
' reports the row count through num and returns True only when the table has rows. Any runtime
' error resumes at the next statement, so a bad field read leaves that field unset and the loop
' keeps going.
Partial Module LandXml
    Public Function getDitch(ByRef Ditch() As DitchData, ByRef side As String, ByRef IndR As String, ByRef num As Short) As Boolean
        On Error GoTo err_
        Dim rs As DAO.Recordset
        Dim l As String
        ' Only "L" selects the left table; any other side value selects the right one, so IndR
        ' "R2" with side "L" gives table R2DITCHL1.
        If side = "L" Then l = IndR & "DITCHL1" Else l = IndR & "DITCHR1"
        rs = ROADS.db.OpenRecordset("select distinct * from " & l)
        With rs
            If .RecordCount <> 0 Then
                ' DAO gives a full RecordCount only after the last record has been reached, so the
                ' cursor moves to the end before sizing the array and then returns to the first
                ' row.
                rs.MoveLast()
                ' Slot 0 is left unused; rows fill indexes 1 to RecordCount, so 5 rows give an
                ' array of 6 elements.
                ReDim Ditch(rs.RecordCount)
                rs.MoveFirst()
                For i = 1 To rs.RecordCount
                    Ditch(i).Station = rs!st.Value
                    Ditch(i).slopeL = ConvertPoint(rs!SlopL.Value)
                    Ditch(i).slopeR = ConvertPoint(rs!slopR.Value)
                    If Not IsDBNull(rs!dist.Value) Then
                        ' The dist column fills dist1, and the dist1 column just below fills dist.
                        Ditch(i).dist1 = ConvertPoint(rs!dist.Value)
                    Else
                        Ditch(i).dist1 = 0
                    End If
                    If Not IsDBNull(rs!dist1.Value) Then
                        Ditch(i).dist = ConvertPoint(rs!dist1.Value)
                    Else
                        Ditch(i).dist = 0
                    End If
                    If Not IsDBNull(rs!DistF.Value) Then
                        Ditch(i).DistF = ConvertPoint(rs!DistF.Value)
                    Else
                        Ditch(i).DistF = 0
                    End If
                    If Not IsDBNull(rs!DistlF.Value) Then
                        Ditch(i).DistlF = ConvertPoint(rs!DistlF.Value)
                    Else
                        Ditch(i).DistlF = 0
                    End If
                    Ditch(i).bottom = ConvertPoint(rs!bottom.Value)
                    If Not IsDBNull(rs!DepC.Value) Then
                        Ditch(i).DepC = ConvertPoint(rs!DepC.Value)
                    Else
                        Ditch(i).DepC = 0
                    End If
                    If Not IsDBNull(rs!DepF.Value) Then
                        Ditch(i).DepF = ConvertPoint(rs!DepF.Value)
                    Else
                        Ditch(i).DepF = 0
                    End If

                    If Not IsDBNull(rs!Depedg.Value) Then
                        Ditch(i).Depedg = ConvertPoint(rs!Depedg.Value)
                    Else
                        ' When Depedg is null, DepB is used unless it holds the text "-5000";
                        ' otherwise Depedg falls back to 0.
                        If Not IsDBNull(rs!DepB.Value) And rs!DepB.Value <> "-5000" Then
                            Ditch(i).Depedg = ConvertPoint(rs!DepB.Value)
                        Else
                            Ditch(i).Depedg = 0
                        End If

                    End If
                    If Not IsDBNull(rs!DepFfrom.Value) Then
                        Ditch(i).DepFfrom = ConvertPoint(rs!DepFfrom.Value)
                    Else
                        ' Null DepFfrom, start and end default to 1, 1 and 2 rather than 0.
                        Ditch(i).DepFfrom = 1
                    End If
                    If Not IsDBNull(rs!INVERT.Value) Then
                        Ditch(i).INVERT = ConvertPoint(rs!INVERT.Value)
                    Else
                        Ditch(i).INVERT = 0
                    End If
                    If Not IsDBNull(rs!start.Value) Then
                        Ditch(i).start_Renamed = rs!start.Value
                    Else
                        Ditch(i).start_Renamed = 1
                    End If
                    If Not IsDBNull(rs![end].Value) Then
                        Ditch(i).end_Renamed = rs![end].Value
                    Else
                        Ditch(i).end_Renamed = 2
                    End If
                    ' These columns are copied only when not null; otherwise the field keeps the
                    ' default value of the freshly ReDim'd element.
                    If Not IsDBNull(rs!SlLC.Value) Then Ditch(i).SLC = ConvertPoint(rs!SlLC.Value)
                    If Not IsDBNull(rs!SlRC.Value) Then Ditch(i).SRC = ConvertPoint(rs!SlRC.Value)
                    If Not IsDBNull(rs!SlLF.Value) Then Ditch(i).SLF = ConvertPoint(rs!SlLF.Value)
                    If Not IsDBNull(rs!SlRF.Value) Then Ditch(i).SRF = ConvertPoint(rs!SlRF.Value)
                    If Not IsDBNull(rs!CheckEx.Value) Then Ditch(i).CheckEx = rs!CheckEx.Value
                    If Not IsDBNull(rs!dH.Value) Then Ditch(i).dH = ConvertPoint(rs!dH.Value)

                    If Not IsDBNull(rs!offs.Value) Then Ditch(i).offs = ConvertPoint(rs!offs.Value)
                    If Not IsDBNull(rs!freeze.Value) Then Ditch(i).freeze = rs!freeze.Value

                    If Not IsDBNull(rs!thick.Value) Then Ditch(i).WThick = ConvertPoint(rs!thick.Value)
                    If Not IsDBNull(rs!theight.Value) Then Ditch(i).Wheight = ConvertPoint(rs!theight.Value)
                    rs.MoveNext()
                Next i
                ' num is written only when rows were found; an empty table returns False and
                ' leaves num and Ditch as the caller passed them.
                num = rs.RecordCount
                getDitch = True
            Else
                getDitch = False
            End If
        End With
        If Not rs Is Nothing Then rs.Close()
        Exit Function
err_:
        Select Case Err.Number
            Case 9
            Case Else
        End Select
        Dim no As Object = 0
        ' Every error falls through to Resume Next, so execution continues after the failing
        ' statement whatever the error number.
        Resume Next
    End Function
End Module

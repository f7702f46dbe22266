' Loads ditch cross-section settings for one road side into an array of DitchData, with one entry
' per station listed in st. The table name is built from IndR plus a left or right suffix. Each
' station is looked up with its own DAO query on ROADS.db, and null columns are replaced by fixed
' defaults. Any runtime error jumps to the end, so entries filled before the failure are kept and
' later ones are left as ReDim set them.
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Partial Module LandXml

    Sub getDitchData(ByRef Ditch() As DitchData, ByRef side As String, ByRef IndR As String, ByRef num As Short, ByRef st() As Single)
        ' A missing table or column, or a bad value, ends the sub silently instead of raising to
        ' the caller.
        On Error GoTo ExitSub
        Dim rdtCheckDitch As DAO.Recordset
        Dim i As Object
        Dim TempStr As String


        ' Any side other than "L" picks the right-side table; for example IndR "A" with side "L"
        ' gives table ADITCHL1.
        If side = "L" Then
            TempStr = IndR & "DITCHL1"
        Else
            TempStr = IndR & "DITCHR1"
        End If
        ' A zero or negative count returns before ReDim, so the caller's Ditch array is left as it
        ' was.
        If num < 1 Then Exit Sub
        ' ReDim gives indexes 0..num and the loop starts at 1, so index 0 is unused and st must
        ' hold at least num+1 elements.
        ReDim Ditch(num)
        For i = 1 To num
            ' The station is matched as text, because the Single is turned into a string by
            ' concatenation, so a row is found only when its stored st text equals that
            ' formatting.
            rdtCheckDitch = ROADS.db.OpenRecordset("select distinct * from " & TempStr & " where st = '" & st(i) & "'")
            With rdtCheckDitch
                ' When no row matches, Ditch(i) keeps what ReDim gave it; when several match, only
                ' the first is read.
                If .RecordCount <> 0 Then
                    ' MoveLast then MoveFirst makes DAO fill in the full record count and returns
                    ' the cursor to the first row.
                    .MoveLast()
                    .MoveFirst()
                    Ditch(i).Station = .Fields("st").Value
                    Ditch(i).slopeL = GlobalStringFunctions.ConvertPoint(.Fields("SlopL").Value)
                    Ditch(i).slopeR = GlobalStringFunctions.ConvertPoint(.Fields("slopR").Value)
                    If Not IsDBNull(.Fields("dist").Value) Then
                        ' Column dist is stored in field dist1 and column dist1 in field dist.
                        Ditch(i).dist1 = GlobalStringFunctions.ConvertPoint(.Fields("dist").Value)
                    Else
                        Ditch(i).dist1 = 0
                    End If
                    If Not IsDBNull(.Fields("dist1").Value) Then
                        Ditch(i).dist = GlobalStringFunctions.ConvertPoint(.Fields("dist1").Value)
                    Else
                        Ditch(i).dist = 0
                    End If
                    If Not IsDBNull(.Fields("DistF").Value) Then
                        Ditch(i).DistF = GlobalStringFunctions.ConvertPoint(.Fields("DistF").Value)
                    Else
                        Ditch(i).DistF = 0
                    End If
                    If Not IsDBNull(.Fields("DistlF").Value) Then
                        Ditch(i).DistlF = GlobalStringFunctions.ConvertPoint(.Fields("DistlF").Value)
                    Else
                        Ditch(i).DistlF = 0
                    End If
                    Ditch(i).bottom = GlobalStringFunctions.ConvertPoint(.Fields("bottom").Value)
                    If Not IsDBNull(.Fields("DepC").Value) Then
                        Ditch(i).DepC = GlobalStringFunctions.ConvertPoint(.Fields("DepC").Value)
                    Else
                        Ditch(i).DepC = 0
                    End If
                    If Not IsDBNull(.Fields("DepF").Value) Then
                        Ditch(i).DepF = GlobalStringFunctions.ConvertPoint(.Fields("DepF").Value)
                    Else
                        Ditch(i).DepF = 0
                    End If
                    If Not IsDBNull(.Fields("Depedg").Value) Then
                        Ditch(i).Depedg = GlobalStringFunctions.ConvertPoint(.Fields("Depedg").Value)
                    Else
                        ' Depedg falls back to DepB, unless DepB is null or holds "-5000" when
                        ' compared as text; only then does it become 0.
                        If Not IsDBNull(.Fields("DepB").Value) AndAlso .Fields("DepB").Value <> "-5000" Then
                            Ditch(i).Depedg = GlobalStringFunctions.ConvertPoint(.Fields("DepB").Value)
                        Else
                            Ditch(i).Depedg = 0
                        End If
                    End If
                    If Not IsDBNull(.Fields("DepFfrom").Value) Then
                        Ditch(i).DepFfrom = GlobalStringFunctions.ConvertPoint(.Fields("DepFfrom").Value)
                    Else
                        ' Unlike the other nullable columns, DepFfrom, start and end default to 1,
                        ' 1 and 2 rather than 0.
                        Ditch(i).DepFfrom = 1
                    End If
                    If Not IsDBNull(.Fields("INVERT").Value) Then
                        Ditch(i).INVERT = GlobalStringFunctions.ConvertPoint(.Fields("INVERT").Value)
                    Else
                        Ditch(i).INVERT = 0
                    End If
                    If Not IsDBNull(.Fields("start").Value) Then
                        Ditch(i).start_Renamed = .Fields("start").Value
                    Else
                        Ditch(i).start_Renamed = 1
                    End If
                    If Not IsDBNull(.Fields("end").Value) Then
                        Ditch(i).end_Renamed = .Fields("end").Value
                    Else
                        Ditch(i).end_Renamed = 2
                    End If
                    ' From here on, a null column has no Else branch, so the field keeps its
                    ' earlier value.
                    If Not IsDBNull(.Fields("SlLC").Value) Then
                        Ditch(i).SLC = GlobalStringFunctions.ConvertPoint(.Fields("SlLC").Value)
                    End If
                    If Not IsDBNull(.Fields("SlRC").Value) Then
                        Ditch(i).SRC = GlobalStringFunctions.ConvertPoint(.Fields("SlRC").Value)
                    End If
                    If Not IsDBNull(.Fields("SlLF").Value) Then
                        Ditch(i).SLF = GlobalStringFunctions.ConvertPoint(.Fields("SlLF").Value)
                    End If
                    If Not IsDBNull(.Fields("SlRF").Value) Then
                        Ditch(i).SRF = GlobalStringFunctions.ConvertPoint(.Fields("SlRF").Value)
                    End If
                    If Not IsDBNull(.Fields("CheckEx").Value) Then
                        Ditch(i).CheckEx = .Fields("CheckEx").Value
                    End If
                    If Not IsDBNull(.Fields("dH").Value) Then
                        Ditch(i).dH = GlobalStringFunctions.ConvertPoint(.Fields("dH").Value)
                    End If
                    If Not IsDBNull(.Fields("offs").Value) Then
                        Ditch(i).offs = GlobalStringFunctions.ConvertPoint(.Fields("offs").Value)
                    End If
                    If Not IsDBNull(.Fields("freeze").Value) Then
                        Ditch(i).freeze = .Fields("freeze").Value
                    End If
                    If Not IsDBNull(.Fields("thick").Value) Then
                        ' Column thick fills WThick and theight fills Wheight.
                        Ditch(i).WThick = GlobalStringFunctions.ConvertPoint(.Fields("thick").Value)
                    End If
                    If Not IsDBNull(.Fields("theight").Value) Then
                        Ditch(i).Wheight = GlobalStringFunctions.ConvertPoint(.Fields("theight").Value)
                    End If
                End If
            End With
            ' Each station's recordset is closed before the next query, but an error jumps past
            ' this Close.
            rdtCheckDitch.Close()
        Next

        Exit Sub
' The error target does nothing, so errors are swallowed and the caller gets no sign that loading
' stopped early.
ExitSub:

    End Sub


End Module

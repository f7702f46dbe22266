' Loads road cross-section data from the project database and prepares drawing layers for it.
' GetSect reads one station's rows from a structure or basin table and gets the existing-ground
' profile from InterGetExist5. It then uses RoadSect.OnSect to drop cover 7 and 8 points that fall
' on the wrong side of that ground. It fills the caller's arrays at INDEXPUT minus one. GetLayer
' picks a drawing scale and registers a layer whose number is derived from RoadsLayer, the road
' index and Rod_Lr. UPDATERoadselect refills a road list control from Roadslist and keeps the
' stored current road within the list's range.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports stdole
Imports Xceed.Zip
Imports Xceed.FileSystem
Imports System.Net.Mail

Partial Module ROADS
	
    Function GetSect(ByRef layerdes As Short, ByRef st3 As Single, ByRef xh2() As Single, ByRef h2() As Single, ByRef et As String, ByRef Cover() As Short, ByRef Flag As Short)

        Dim t2(80) As Single, h1(80) As Single, sfl(80) As Short, nam(80) As String
        Dim oww As DAO.Recordset
        Dim ow As DAO.Recordset
        Dim filen As String
        Dim filen1 As String
        Dim j As Short
        Dim NUM5 As Short
        Dim Cvor As Short
        Dim dh3 As Single

        On Error GoTo errors5
        ' Flag stays 1 unless no rows match the station or an error other than 3080 occurs.
        ' Callers test it for an empty section.
        Flag = 1
        ' The arrays are cleared first so that any slot with no accepted row reads as zero; each
        ' array must be larger than the largest INDEXPUT, because INDEXPUT minus one is used as
        ' the index.
        System.Array.Clear(xh2, 0, xh2.Length)
        System.Array.Clear(h2, 0, h2.Length)
        System.Array.Clear(Cover, 0, Cover.Length)

        ' A layerdes of 0 reads the structure1 table and any other value reads basin1; a non-empty
        ' et replaces Globalvalue as the table prefix.
        If layerdes = 0 Then
            If et <> "" Then
                filen = et & "structure1"
            Else
                filen = Globalvalue & "structure1"
            End If
        Else
            If et <> "" Then
                filen = et & "basin1"
            Else
                filen = Globalvalue & "basin1"
            End If
        End If

        ' Rows match only when the text from PortVal(st3) equals CDBL(st); they are ordered by
        ' indexput.
        ow = db.OpenRecordset("select  distinct * from " & filen & " where CDBL(st)='" & PortVal(st3) & "' order by indexput")

        If et <> "" Then
            filen1 = et & "exist1"
            ' Loads the existing-ground profile for the same station into t2 and h1, which OnSect
            ' reads below.
            InterGetExist5(filen1, t2, h1, st3, sfl, nam)
        Else
            filen1 = Globalvalue & "exist1"
            InterGetExist5(filen1, t2, h1, st3, sfl, nam)
        End If

        Dim dTOP As Object
        If ow.RecordCount <> 0 Then
            oww = ow
            ' MoveLast then MoveFirst makes RecordCount cover every row before it sets the loop
            ' bound.
            oww.MoveLast()
            oww.MoveFirst()

            For j = 0 To oww.RecordCount - 1

                If Not IsDBNull(oww.Fields("Cover").Value) Then
                    If oww.Fields("Cover").Value = 7 Or oww.Fields("Cover").Value = 8 Then
                        If oww.Fields("Elevation").Value <> 0 Then

                            ' OnSect takes the ground profile and this row's offset and leaves a
                            ' value in dh3, which is subtracted from the row's elevation.
                            RoadSect.OnSect(t2, h1, PortVal(oww.Fields("offset").Value), dh3, 0)
                            dTOP = PortVal(oww.Fields("Elevation").Value) - dh3
                            ' A cover 7 row is kept only when dTOP is at most zero, and a cover 8
                            ' row only when it is at least zero. For example, elevation 102 and
                            ' dh3 100 give dTOP 2: a cover 7 row is skipped and its slot stays
                            ' zero, while a cover 8 row is stored. Cover 7 or 8 rows with
                            ' elevation 0 are never stored.
                            If (dTOP > 0 And oww.Fields("Cover").Value = 7) Or (dTOP < 0 And oww.Fields("Cover").Value = 8) Then
                            Else
                                h2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("Elevation").Value)
                                xh2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("offset").Value)
                                If Not IsDBNull(oww.Fields("Cover").Value) Then

                                    Cover(oww.Fields("INDEXPUT").Value - 1) = oww.Fields("Cover").Value
                                End If
                            End If
                        End If
                    Else
                        xh2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("offset").Value)
                        h2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("Elevation").Value)
                        If Not IsDBNull(oww.Fields("Cover").Value) Then

                            Cover(oww.Fields("INDEXPUT").Value - 1) = oww.Fields("Cover").Value
                        End If
                    End If
                Else
                    ' A row whose Cover is Null is still stored, with cover 0.
                    xh2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("offset").Value)
                    h2(oww.Fields("INDEXPUT").Value - 1) = PortVal(oww.Fields("Elevation").Value)
                    Cover(oww.Fields("INDEXPUT").Value - 1) = 0

                End If
                oww.MoveNext()
            Next j
            oww = Nothing
        Else
            Flag = 0
        End If

        ow.Close()
        ow = Nothing
        exit5:
        Exit Function
        errors5:
        ' Error 3080 resumes at the next statement. Any other error closes the recordset and
        ' leaves with Flag 0.
        Select Case Err.Number
            Case 3080
                Resume Next
            Case Else
                Flag = 0
                If Not ow Is Nothing Then ow.Close()
                GoTo exit5
        End Select

    End Function

            Function GetLayer(ByRef num As Short, ByRef Name1 As String, ByRef Layer As String, ByRef NUM5 As Short, ByRef sca As Single)

        Dim ss2 As GeneralParameters.Parameters
        Dim res As Object
        On Error GoTo MakeLayer

        GlobalParams.generalParam.readparameters(ss2)

        Dim j As Short
        j = NUM5
        ' A num of 9 takes its scale from ScaCCopm and any other num from ScaTA. When that setting
        ' is below 1, the layer's own scale index is used, and failing that, scale_check on the
        ' width and height of EXTENTS_MAX.
        If num <> 9 Then
            If ss2.ScaTA >= 1 Then
                sca = scale_c(CShort(ss2.ScaTA))
            Else
                If layersScaleIndex(RoadsLayer + ((j * Rod_Lr) - Rod_Lr)) >= 1 Then
                    sca = scale_c(layersScaleIndex(RoadsLayer + ((j * Rod_Lr) - Rod_Lr)))
                Else
                    sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.top - EXTENTS_MAX.bottom)
                End If

            End If
        Else

            If ss2.ScaCCopm >= 1 Then
                sca = scale_c(CShort(ss2.ScaCCopm))
            Else
                If layersScaleIndex(RoadsLayer + ((j * Rod_Lr) - Rod_Lr)) >= 1 Then
                    sca = scale_c(layersScaleIndex(RoadsLayer + ((j * Rod_Lr) - Rod_Lr)))
                Else
                    sca = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.top - EXTENTS_MAX.bottom)
                End If

            End If
        End If

        Dim tsa As Object = sca / 10

        ' The layer number is RoadsLayer + (NUM5 - 1) * Rod_Lr + num; for example RoadsLayer 100,
        ' Rod_Lr 20, road 2 and num 3 give 123.
        cil(RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num) = True
        isLayerOn(RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num) = 1
        Call addtofileslist("l" & Trim(Str(RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num)))

        ' LayersNum only grows, so it tracks the highest layer number registered.
        If LayersNum < RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num Then
            LayersNum = RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num
        End If

        Name1 = project & ".l" & (RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num)
        Call Dxftable(CStr(RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num))
        Layer = "LAYER" & Trim(Str(RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num))

        ' NUM5 comes in as the road index and goes out as the layer number, so a second call with
        ' the same variable computes a different layer.
        NUM5 = RoadsLayer + (((j * Rod_Lr) - Rod_Lr)) + num

        Exit Function
' Any error ends the function, leaving whatever outputs were already set.
MakeLayer:
        res = 0
    End Function

	
	Sub UPDATERoadselect(ByRef Roadsle As Object)
        Dim z As Object 'counter
        Dim rd As Object
        Dim errn As Object
        Dim rrx As DAO.Recordset
        On Error GoTo sa555

        rrx = db.OpenRecordset("select  *  from Roadslist order by indexput")
        Roadsle.items.Clear()

        ' Each item is the road name, a backslash and the row count z. z also counts rows whose
        ' name is Null, so the numbers can skip.
        Do While Not rrx.EOF
            z = z + 1
            If Not IsDBNull(rrx.Fields(1).Value) Then
                Roadsle.items.Add((rrx.Fields(1).Value) + "\" + CStr(z))
            End If
            rrx.MoveNext()
        Loop
        rrx.Close()
        rrx = Nothing
        Dim ss3 As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(ss3)
        ' A stored -1 is reset to the first road, and an index past the end is clamped to the last
        ' item. Both apply only when flagex3 is False, and the result is written back to the
        ' parameters.
        If ss3.CurrentRoad1 = -1 And Not flagex3 Then
            CurrentRoad = 0
            ss3.CurrentRoad1 = 0
            GlobalParams.generalParam.writeparameters(ss3)
        End If
        If ss3.CurrentRoad1 > Roadsle.items.count - 1 And Roadsle.items.count <> 0 And Not flagex3 Then
            CurrentRoad = Roadsle.items.count - 1
            ss3.CurrentRoad1 = Roadsle.items.count - 1
            GlobalParams.generalParam.writeparameters(ss3)
        End If
        ' VertFlagLoad is True only while the selection and text change, then reset.
        VertFlagLoad = True

        Roadsle.selectedindex = CurrentRoad
        Roadsle.Text = Roadsle.SelectedItem.ToString
        VertFlagLoad = False
        Roadsle.text = Roadsle.items(CurrentRoad).ToString

        Exit Sub
        ' Any error, such as an invalid CurrentRoad on an empty list, ends the sub silently, with
        ' the error number held in errn.
        sa555:
        rd = 0
        errn = Err.Number
    End Sub
End Module

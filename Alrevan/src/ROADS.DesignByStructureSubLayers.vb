' Builds a design ground line under the road structure layers of each station and stores it as the
' station's basin1 points. FillSubsects loads each station's points, its layer template names and
' each template's materials. MakeDesignByStructureSubLayers sums those materials into one
' thickness per slot and lowers each surface point by it. Where that lowered point falls below the
' existing ground line, it adds a step point. It then writes the result through UpdateDesignGLinDB
' and refreshes the RoadSection form. Slot 40 splits the left run (39 down to 22) from the right
' run (41 to 58), and every stored INDEXPUT is its slot plus one.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ROADS

    ''' <summary>
    ''' Expects subsects filled as FillSubsects fills them, with slots 1 to numst used. Each station
    ''' that has at least one layer becomes one entry of subsections.
    ''' </summary>
    Public Sub MakeDesignByStructureSubLayers(ByRef Road As String, ByRef subsects() As StrSubStations, ByRef numst As Short)
        Dim subsections() As Section, ExistingGroundG() As Section
        Dim nsubsections, i As Short, j, indexput As Short
        Dim k As Short
        ' KatoMatavas and KatoKoromatos are refilled by GetExist5 for each station. off1 receives
        ' the elevation OnSect reads from them at a given offset.
        Dim arraystruct(80) As Short, arraynames(80) As String, off1 As Single
        Dim KatoMatavas(80) As Single, KatoKoromatos(80) As Single
        On Error GoTo err_

        Dim updatesect As Boolean
        ' Always True here; it is written into the names row of each station that has layers.
        updatesect = True

        If numst > 0 Then
            MoveZeroSegments(subsects, numst)

            For i = 1 To numst
                ' Thickness is added onto its current value, so it must start at zero; a second
                ' call on the same array doubles it. For example, materials of thick 5 and 10 add
                ' 0.15.
                For j = 22 To 58 'Panw apo pisti
                    If subsects(i).Layers_Renamed(j).numofmaterials > 0 Then
                        subsects(i).Exist = True
                        For k = 1 To subsects(i).Layers_Renamed(j).numofmaterials '(pentipou)
                            subsects(i).Layers_Renamed(j).thickness = subsects(i).Layers_Renamed(j).thickness + (subsects(i).Layers_Renamed(j).Materials(k).thick / 100)
                        Next k
                    End If
                Next j
                ' Slot 1 is summed but never sets Exist. FillSubsects loads no materials for slot
                ' 1, so it counts only if they were set before this call.
                If subsects(i).Layers_Renamed(1).numofmaterials > 0 Then
                    For k = 1 To subsects(i).Layers_Renamed(1).numofmaterials
                        subsects(i).Layers_Renamed(1).thickness = subsects(i).Layers_Renamed(1).thickness + (subsects(i).Layers_Renamed(1).Materials(k).thick / 100)
                    Next k
                End If
            Next i
        End If

        For i = 1 To numst
            ' Runs for every station, including those skipped below for having no layers.
            GetExist5(Road & "EXIST1", KatoMatavas, KatoKoromatos, subsects(i).st, arraystruct, arraynames, "")
            If subsects(i).Exist Then
                db.Execute("update " & Globalvalue & "names set updatesect =" & updatesect & " where st='" & subsects(i).st & "'")
                nsubsections = nsubsections + 1
                ' The arrays grow by one for each station with layers, so entries run from 1 to
                ' nsubsections and entry 0 is never filled.
                ReDim Preserve subsections(nsubsections)
                subsections(nsubsections).Initialize()
                ReDim Preserve ExistingGroundG(nsubsections)
                ExistingGroundG(nsubsections).Initialize()
                subsections(nsubsections).st = subsects(i).st

                ' The left run walks outward from slot 39, so each new point takes the next lower
                ' slot.
                indexput = 39

                For j = 39 To 22 Step -1
                    ' A vertical segment, where two points share an offset: the point is lowered
                    ' by its own thickness, with no step test.
                    If subsects(i).offset(j) = subsects(i).offset(j - 1) Then
                        subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                        subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                        subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                        indexput = indexput - 1
                    Else
                        If subsects(i).Layers_Renamed(j).thickness <> subsects(i).Layers_Renamed(j - 1).thickness Then
                            ' A point with no layers is lowered by the thickness of the next outer
                            ' point, so the line stays under that layer where the layered part
                            ' begins.
                            If subsects(i).Layers_Renamed(j).thickness = 0 Then 'antistoixw paxos
                                subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                                subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                                subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j - 1).thickness
                                indexput = indexput - 1
                            Else
                                subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                                subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                                subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                                indexput = indexput - 1
                                ' The ground elevation at the new point's offset is read from the
                                ' GetExist5 arrays into off1.
                                RoadSect.OnSect(KatoMatavas, KatoKoromatos, subsections(nsubsections).offset(indexput + 1), off1, 0)
                                ' Example: Elev 100, thickness here 0.5 and outer thickness 0.2
                                ' give a point at 99.5. If off1 is above that, a second point at
                                ' the same offset is added at 99.5 + 0.3 = 99.8, the level the
                                ' outer thickness gives.
                                If subsections(nsubsections).Elev(indexput + 1) < off1 Then
                                    ' The step point takes one more slot, so every later point
                                    ' shifts one slot outward, and the outermost ones can pass
                                    ' slot 22.
                                    subsections(nsubsections).INDEXPUT(indexput) = subsections(nsubsections).INDEXPUT(indexput + 1) - 1
                                    subsections(nsubsections).offset(indexput) = subsections(nsubsections).offset(indexput + 1)
                                    subsections(nsubsections).Elev(indexput) = subsections(nsubsections).Elev(indexput + 1) + (subsects(i).Layers_Renamed(j).thickness - subsects(i).Layers_Renamed(j - 1).thickness)
                                    indexput = indexput - 1
                                End If
                            End If
                        Else
                            ' Equal thickness on both sides: a plain drop by this point's
                            ' thickness.
                            subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                            subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                            subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                            indexput = indexput - 1
                        End If
                    End If
                Next j
                ' The center point uses the slot 39 thickness, or the slot 1 thickness when that
                ' is zero. Its offset is never set here, and if both thicknesses are zero its
                ' elevation keeps its initialized value.
                If subsects(i).Layers_Renamed(39).thickness <> 0 Then
                    subsections(nsubsections).Elev(40) = subsects(i).Elev(40) - subsects(i).Layers_Renamed(39).thickness
                    subsections(nsubsections).INDEXPUT(40) = subsects(i).INDEXPUT(40)
                Else
                    If subsects(i).Layers_Renamed(1).thickness <> 0 Then
                        subsections(nsubsections).Elev(40) = subsects(i).Elev(40) - subsects(i).Layers_Renamed(1).thickness
                        subsections(nsubsections).INDEXPUT(40) = subsects(i).INDEXPUT(40)
                    End If
                End If

                ' The right run mirrors the left one. It compares each point with the next outer
                ' slot, j + 1, and fills slots upward from 41.
                indexput = 41

                For j = 41 To 58
                    If subsects(i).offset(j) = subsects(i).offset(j + 1) Then
                        subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                        subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                        subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                        indexput = indexput + 1
                    Else
                        If subsects(i).Layers_Renamed(j).thickness <> subsects(i).Layers_Renamed(j + 1).thickness Then
                            If subsects(i).Layers_Renamed(j).thickness = 0 Then 'antistoixw paxos
                                subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                                subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                                subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j + 1).thickness
                                indexput = indexput + 1
                            Else
                                subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                                subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                                subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                                indexput = indexput + 1
                                RoadSect.OnSect(KatoMatavas, KatoKoromatos, subsections(nsubsections).offset(indexput - 1), off1, 0)
                                If subsections(nsubsections).Elev(indexput - 1) < off1 Then
                                    ' The step point sits one slot further out, so its INDEXPUT is
                                    ' the previous one plus one.
                                    subsections(nsubsections).INDEXPUT(indexput) = subsections(nsubsections).INDEXPUT(indexput - 1) + 1
                                    subsections(nsubsections).offset(indexput) = subsections(nsubsections).offset(indexput - 1)
                                    subsections(nsubsections).Elev(indexput) = subsections(nsubsections).Elev(indexput - 1) + (subsects(i).Layers_Renamed(j).thickness - subsects(i).Layers_Renamed(j + 1).thickness)
                                    indexput = indexput + 1
                                End If
                            End If
                        Else
                            subsections(nsubsections).INDEXPUT(indexput) = indexput + 1
                            subsections(nsubsections).offset(indexput) = subsects(i).offset(j)
                            subsections(nsubsections).Elev(indexput) = subsects(i).Elev(j) - subsects(i).Layers_Renamed(j).thickness
                            indexput = indexput + 1
                        End If
                    End If
                Next j
            End If
        Next i

        ' With no station that has layers, nothing is written and the progress bar and cursor are
        ' left as they were.
        If nsubsections > 0 Then
            UpdateDesignGLinDB(Road, subsections, nsubsections)
            ' The points are saved before basin1 is reloaded into the form's Basin and its OK
            ' handler runs, so the form shows the new line.
            DikurrAllFast()
            Call FillAllTbls(db, "basin1", My.Forms.RoadSection.Basin)
            Call My.Forms.RoadSection.okbutton_Click(Nothing, New System.EventArgs())
            ProgressBarFinish()
            Cursor.Current = Cursors.Default
        End If
        Exit Sub
' Errors are reported and cleared, and the progress bar and cursor are reset.
err_:
        MsgBox(Err.Description)
        Call Err.Clear()
        ProgressBarFinish()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' For each section, replaces that station's basin1 rows with the filled slots of desst.
    ''' </summary>
    Public Sub UpdateDesignGLinDB(ByRef Road As String, ByRef desst() As Section, ByRef numst As Short)
        Dim hh, jj As Object

        On Error GoTo ERR_
        For hh = 1 To numst
            ' Stored INDEXPUT is slot + 1, so 23 to 59 here is exactly slots 22 to 58, the range
            ' rebuilt below. Step points can push the outermost points past slot 22 or 58, so
            ' every filled slot is written.
            db.Execute("DELETE * FROM " & Road & "basin1 WHERE st ='" & desst(hh).st & "' and indexput >22 and indexput <60 ")
            ' Opened only to append rows; it is reopened for each station after that station's
            ' delete.
            Dim temprs As DAO.Recordset = db.OpenRecordset("select * from " & Road & "basin1")
            For jj = 0 To 80
                ' A slot is written when both offset and elevation are nonzero, so a point at
                ' offset 0 is kept only in slot 40. For example, slot 41 with offset 3.2 and Elev
                ' 0 is dropped.
                If (desst(hh).offset(jj) <> 0 And desst(hh).Elev(jj) <> 0) Or (desst(hh).offset(jj) = 0 And jj = 40) Then

                    With temprs
                        .AddNew()
                        .Fields("st").Value = desst(hh).st
                        .Fields("offset").Value = desst(hh).offset(jj)
                        .Fields("INDEXPUT").Value = desst(hh).INDEXPUT(jj)
                        .Fields("Elevation").Value = desst(hh).Elev(jj)
                        .Update()
                    End With
                End If
            Next jj
            temprs.Close()
        Next hh

        Exit Sub
' Errors are cleared without any message, and the loop stops at the failing station.
ERR_:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Copies each structure1 row's layer template name for one station into st.Layer, by slot.
    ''' </summary>
    Public Sub GetStructureSuLayersForStation(ByRef st As RoadEXTRAC.Rsectlayer, ByRef Road As String)
        Dim temp As DAO.Recordset
        Dim i As Object

        On Error GoTo ERR_
        temp = db.OpenRecordset("select * from " & Road & "structure1 where st = '" & st.Station & "' order by indexput")


        If temp.RecordCount > 0 Then
            temp.MoveFirst()
            For i = 1 To temp.RecordCount
                If Not IsDBNull(temp.Fields("Layers").Value) Then
                    ' The stored INDEXPUT is the slot plus one, so row 40 fills Layer(39).
                    st.Layer(CInt(temp.Fields("INDEXPUT").Value - 1)) = temp.Fields("Layers").Value
                End If
                temp.MoveNext()
            Next
        End If
        temp.Close()
        temp = Nothing
        Exit Sub
ERR_:
        MsgBox(Err.Description)
        Err.Clear()
        If Not temp Is Nothing Then temp.Close()
        temp = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds subsects from the structure1, names and roadmaterialstemplates tables for the
    ''' stations in st(1 to nums), with Names giving each station's Namest.
    ''' </summary>
    Public Sub FillSubsects(ByRef subsects() As StrSubStations, ByRef nums As Short, ByRef Road As String, ByRef st() As Single, ByRef Names() As String)
        Dim temp, tempnames, temp2 As DAO.Recordset
        Dim i, j, k As Object
        Dim indexput As Short
        Try

            ' Slots 0 to nums are initialized, but only 1 to nums are loaded below.
            ReDim subsects(nums)

            For i = 0 To nums
                subsects(i).Initialize()
            Next

            For i = 1 To nums
                temp = db.OpenRecordset("select * from " & Road & "structure1 where st = '" & st(i) & "' order by indexput")
                tempnames = db.OpenRecordset("select * from " & Road & "names where st = '" & st(i) & "' order by indexput")
                ' A station with no structure rows keeps its initialized fields and gets no
                ' materials, so MakeDesignByStructureSubLayers skips it.
                If temp.RecordCount > 0 Then
                    temp.MoveFirst()
                    subsects(i).st = st(i)
                    subsects(i).Namest = Names(i)
                    ' Only the first names row is read for the side slopes, and a null value
                    ' leaves the initialized slope in place.
                    If tempnames.RecordCount > 0 Then
                        tempnames.MoveFirst()
                        If Not IsDBNull(tempnames.Fields("sslopelf").Value) Then
                            subsects(i).slopes.left_Renamed = tempnames.Fields("sslopelf").Value
                        End If
                        If Not IsDBNull(tempnames.Fields("ssloperf").Value) Then
                            subsects(i).slopes.right_Renamed = tempnames.Fields("ssloperf").Value
                        End If
                    End If
                    For j = 1 To temp.RecordCount
                        ' Each row goes to slot INDEXPUT - 1; for example, INDEXPUT 40 fills slot
                        ' 39.
                        indexput = temp.Fields("INDEXPUT").Value

                        subsects(i).offset(indexput - 1) = temp.Fields("offset").Value
                        subsects(i).Elev(indexput - 1) = temp.Fields("Elevation").Value
                        subsects(i).INDEXPUT(indexput - 1) = temp.Fields("INDEXPUT").Value
                        If Not IsDBNull(temp.Fields("Layers").Value) Then
                            subsects(i).Layers_Renamed(indexput - 1).tmlname = temp.Fields("Layers").Value
                        End If
                        temp.MoveNext()
                    Next
                End If
                ' Failures while closing are ignored, so one bad close does not stop the remaining
                ' stations.
                Try
                    temp.Close()
                    temp = Nothing
                    tempnames.Close()
                    tempnames = Nothing
                Catch ex As Exception

                End Try
            Next

            For i = 1 To nums
                ' j from 23 to 59 reads slots 22 to 58, the same slots whose thicknesses
                ' MakeDesignByStructureSubLayers sums.
                For j = 23 To 59
                    If subsects(i).Layers_Renamed(j - 1).tmlname <> "" Then
                        ' Quotes in the template name are doubled so that the name can sit inside
                        ' the SQL string.
                        temp2 = db.OpenRecordset("select * from roadmaterialstemplates where nametml = '" & Replace(subsects(i).Layers_Renamed(j - 1).tmlname, "'", "''") & "' order by matid")
                        If temp2.RecordCount > 0 Then
                            subsects(i).Layers_Renamed(j - 1).numofmaterials = temp2.RecordCount
                            ' Materials spans 0 to the row count but is filled from 1, which
                            ' matches the 1 to numofmaterials loop that sums thicknesses.
                            ReDim subsects(i).Layers_Renamed(j - 1).Materials(temp2.RecordCount)
                            temp2.MoveFirst()
                            For k = 1 To temp2.RecordCount
                                subsects(i).Layers_Renamed(j - 1).Materials(k).materialName = temp2.Fields("material").Value
                                subsects(i).Layers_Renamed(j - 1).Materials(k).thick = temp2.Fields("thick").Value
                                temp2.MoveNext()
                            Next
                        End If
                        Try
                            temp2.Close()
                            temp2 = Nothing
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
            ' Each recordset is closed on its own, with errors ignored, since any of them may
            ' already be closed or unset when the error happens.
            Try
                If temp IsNot Nothing Then temp.Close()
            Catch
            End Try
            Try
                If tempnames IsNot Nothing Then tempnames.Close()
            Catch
            End Try
            Try
                If temp2 IsNot Nothing Then temp2.Close()
            Catch
            End Try
            MsgBox(ex.Message)
        End Try
    End Sub
End Module

' Locks or unlocks the layers of the drawing document Doc1 according to three flags, and does so
' only when AcadVersion is True. Each layer is first sorted by its lowercased name: the veredit
' layer follows VEdit1, a fixed set of road and table layers follows CIVIL, and all other layers
' follow User1. Two later checks, one for Utility_/NearRoad_ names and one for names built from
' the items of RoadsVAList.templist, can then override that state with the CIVIL flag. Each time a
' layer is locked its lowercased name is added to layers2, so a name can be added more than once.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module ROADS
    ''' <summary>
    ''' The three flags act as booleans, and any nonzero value means lock.
    ''' </summary>
    Public Sub Lockyours(ByRef VEdit1 As Int16, ByRef User1 As Int16, ByRef CIVIL As Int16, ByRef Doc1 As Object)


        Dim ClayerI As Object
        Dim MyParam As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(MyParam)


        ' Any failing statement jumps to l0, where Resume Next carries on with the statement after
        ' the one that failed, so one bad layer does not stop the loop.
        On Error GoTo l0
        Dim root, token As Object
        Dim i, j As Int16
        Dim layers As New List(Of String)
        Dim layers2 As New List(Of String)

        If AcadVersion = True Then

            '-them ten lop cua cac doi tuong to ground vao mang

            Dim no As Int16
            Dim ngr() As String
            ' ngr is filled 1-based, leaving index 0 empty, so ngr(i) lines up with the 1..no loop
            ' below. With an empty templist, no stays 0 and ngr is never sized, and the no > 0
            ' test further down relies on that.
            If RoadsVAList.templist.Items.Count > 0 Then
                no = RoadsVAList.templist.Items.Count
                ReDim ngr(no)
                For i = 1 To no
                    ngr(i) = GetItemString(RoadsVAList.templist, i - 1)

                Next
            End If

            With Doc1
                ' The order of the checks in this loop matters. The Select Case sets a first
                ' state, and the prefix and templist checks may overwrite it. For example, a layer
                ' named Utility_1 falls to Case Else and is locked when User1 is nonzero, but the
                ' prefix check unlocks it again when CIVIL is 0.
                For ClayerI = 0 To .Layers.count - 1
                    layers.Add(LCase(Doc1.Layers(ClayerI).Name))
                    Select Case LCase(Doc1.Layers(ClayerI).Name)

                        Case "veredit"
                            ' With VEdit1 nonzero the layer is both locked and frozen. Otherwise
                            ' it is thawed, unlocked and made the active layer.
                            If VEdit1 <> 0 Then
                                .Layers(ClayerI).Lock = True
                                .Layers(ClayerI).freeze = True
                                layers2.Add(LCase(Doc1.Layers(ClayerI).Name))


                            Else
                                .Layers(ClayerI).Lock = False
                                .Layers(ClayerI).freeze = False
                                .activelayer = .Layers(ClayerI)

                            End If

                        Case "ground", "groundr", "groundl", "design", "Bridge", "Tunnel", "data", "20", "data2", "redline", LCase("LeftEdge"), LCase("RightEdge"), LCase("lditch"), LCase("rditch"), "flag", "utility", LCase("Datum"), LCase("flagN"), LCase("Dist"), LCase("NearRoads"), "ldata", LCase("Grid"), LCase("GridV"), "pipe", "tg", "wall", "eground", "dground", "frame", "rground", "bendsedges", "lines", "total", "slope", "frontground", "road"

                            If CIVIL <> 0 Then
                                .Layers(ClayerI).Lock = True

                                layers2.Add(LCase(Doc1.Layers(ClayerI).Name))

                            Else

                                .Layers(ClayerI).Lock = False


                            End If
                        Case LCase("Table"), LCase("Scale"), LCase("RoadName"), LCase("DesignElevation"), LCase("DesignElevation_Line"), LCase("GroundElevation"), LCase("GroundElevation_Line"), LCase("Slope"), LCase("Slope_Line"), LCase("CutFill"), LCase("CutFill_Line"), LCase("LeftDitch"), LCase("LeftDitch_Line"), LCase("RightDitch"), LCase("RightDitch_Line"), LCase("NearbyRoads"), LCase("NearbyRoads_Line"), LCase("Station"), LCase("Station_Line"), LCase("No."), LCase("No._Line"), LCase("Bridge"), LCase("Tunnel"), LCase("HorizontalCL"), LCase("HorizontalCL_Line"), LCase("SuperElevation"), LCase("Left_Slope"), LCase("Right_Slope")

                            If CIVIL <> 0 Then
                                .Layers(ClayerI).Lock = True
                                layers2.Add(LCase(Doc1.Layers(ClayerI).Name))
                            Else
                                .Layers(ClayerI).Lock = False
                            End If

                        Case Else
                            If User1 <> 0 Then
                                .Layers(ClayerI).Lock = True

                                layers2.Add(LCase(Doc1.Layers(ClayerI).Name))

                            Else
                                .Layers(ClayerI).Lock = False

                            End If
                    End Select

                    ' InStr returns the match position or 0, so the Or of the two positions is
                    ' nonzero when either prefix text occurs anywhere in the name. This test reads
                    ' the layer's own name, not the lowercased copy.
                    If InStr(1, .Layers(ClayerI).Name, "Utility_") Or InStr(1, .Layers(ClayerI).Name, "NearRoad_") Then
                        If CIVIL <> 0 Then
                            .Layers(ClayerI).Lock = True

                            layers2.Add(LCase(Doc1.Layers(ClayerI).Name))
                        Else
                            .Layers(ClayerI).Lock = False
                        End If
                    End If

                    If no > 0 Then
                        root = .Layers(ClayerI).Name
                        For i = 1 To no

                            ' A templist item A matches layers named A, A_data, A_data2 and
                            ' A_elevations, compared against the layer's own name. The first match
                            ' applies the CIVIL flag and stops the scan for that layer.
                            If ngr(i) = .Layers(ClayerI).Name Or ngr(i) & "_data2" = .Layers(ClayerI).Name Or ngr(i) & "_data" = .Layers(ClayerI).Name Or ngr(i) & "_elevations" = .Layers(ClayerI).Name Then
                                If CIVIL <> 0 Then
                                    .Layers(ClayerI).Lock = True
                                    layers2.Add(LCase(Doc1.Layers(ClayerI).Name))

                                Else
                                    .Layers(ClayerI).Lock = False

                                End If
                                Exit For
                            End If
                        Next
                    End If


                Next
            End With
        End If
        Exit Sub
l0:
        Err()
        token = 0
        Resume Next
    End Sub
End Module

' Recolors drawing layers by name under Bricscad, checks a project's utilities table, turns the
' leading number of a comma-separated line into a station string, and reports cut and fill
' earthworks per road lot. RoadsLotsEarthworks calls LotVolumes once for each lot from 1 to numL,
' filling four parallel arrays, and then hands them to RoadsLotsReport. RoadsLotsReport writes
' those arrays as a fixed-width table to the project's .rlot file and opens greport to show it.
' Each routine uses On Error handlers that mostly resume at the next statement, so a failing step
' does not stop the steps after it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ROADS
	
    Public Sub SetColorLONG(ByRef ob1 As Object)

        Dim i As Object
        Dim Lname As String
        Dim Lnum As Object
        Dim g As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(g)
        On Error GoTo printerror
        ' Colors change only when BricscadVersion is true; otherwise ob1 is left untouched.
        If BricscadVersion Then

            With ob1
                For i = 1 To .Layers.count
                    ' Names are lowercased before matching, so "LeftEdge" and "LEFTEDGE" both
                    ' reach the same case; each Case Is compares against a lowercased literal.
                    Select Case VB.LCase(.Layers(i).LayerName)
                        Case "ground"
                            .Layers(i).layercolor = Color8.RGL
                        Case "groundr"
                            .Layers(i).layercolor = Color8.OFFR
                        Case "groundl"
                            .Layers(i).layercolor = Color8.OFFL
                        Case "design"
                            .Layers(i).layercolor = Color8.RCL
                        Case "data", "20", "data2", "redline", "ldata"
                            .Layers(i).layercolor = 16777215
                        Case Is = VB.LCase("LeftEdge")
                            .Layers(i).layercolor = 14790881
                        Case Is = VB.LCase("RightEdge")
                            .Layers(i).layercolor = 14790881
                        Case Is = VB.LCase("lditch")
                            .Layers(i).layercolor = Color8.RLD
                        Case Is = VB.LCase("rditch")
                            .Layers(i).layercolor = Color8.RRD
                        Case Is = "flag"
                            .Layers(i).layercolor = 65535
                        Case Is = VB.LCase("flagN")
                            .Layers(i).layercolor = 65535
                        Case Is = VB.LCase("pipe")
                            .Layers(i).layercolor = 38848
                        Case Is = VB.LCase("PipeData")
                            .Layers(i).layercolor = 16777215


                        Case Is = VB.LCase("utility")
                            .Layers(i).layercolor = 16777215


                        Case Is = VB.LCase("NearRoads")
                            .Layers(i).layercolor = 128


                        ' Any layer name not listed gets the same value as the data layers.
                        Case Else
                            .Layers(i).layercolor = 16777215
                    End Select
                Next i
            End With

        End If

Finish:
        Exit Sub
printerror:
        Lnum = 0

        ' This one error number ends the sub, while any other error skips only the failing
        ' statement and the loop goes on to the next layer.
        If Err.Number = -2145386390 Then
            Resume Finish
        Else
            Resume Next
        End If

    End Sub
    Public Sub GetGas()
        On Error GoTo printerror

        Dim i As Short
        Dim str2 As Object
        Dim rs As DAO.Recordset
        Dim g As Short

        ' The list's current row is saved here and written back after the query, so the caller
        ' sees the same row as on entry.
        g = RoadSection.SectionsList.row
        ' The table name is Globalvalue, with surrounding spaces trimmed, followed directly by
        ' "utilities".
        str2 = Trim(Globalvalue) & "utilities"
        rs = db.OpenRecordset("select * from " & str2 & " ")

        ' UpdateGas runs only when the table is empty and GlobalGas equals 1.
        If rs.RecordCount = 0 Then

            If GlobalGas = 1 Then
                UpdateGas()

            End If


        End If
        rs.Close()
        RoadSection.SectionsList.row = g
Finish:
        Exit Sub
printerror:
        Resume Next
    End Sub
    Function GetStationNum(ByRef Line As String) As String
        On Error GoTo err1
        Dim n As String
        Dim X As String
        Dim y As Object
        n = InStr(1, Line, ",", CompareMethod.Text)
        ' With no comma, n points one past the end, so the whole line is taken.
        If n = 0 Then n = Len(Line) + 1
        X = VB.Left(Line, n - 1)


        y = MyCsng(X)
        ' CShort rounds to the nearest whole number, with halves going to the even one. If MyCsng
        ' returns 12.7, y becomes 13 and the result is "1300". A value of 12.5 gives "1200".
        y = CShort(y)

        GetStationNum = y & "00"

Finish:

        Exit Function

err1:
        ' If the conversion raises an error, the leading text is returned as it is, without "00".
        GetStationNum = X


    End Function
    Public Sub RoadsLotsEarthworks(ByRef rlots() As RoadLots, ByRef numL As Short, ByRef Step_Renamed As Single)
        On Error GoTo printerror

        Dim i As Short

        ' Arrays run from 0 to numL, and slot 0 is never filled.
        If numL < 1 Then Exit Sub
        Dim fillarea(numL) As Double
        Dim FillVol(numL) As Double
        Dim cutarea(numL) As Double
        Dim CutVol(numL) As Double


        For i = 1 To numL
            ' LotVolumes writes lot i's areas and volumes into slot i of each array by reference.
            LotVolumes(rlots(i), fillarea(i), FillVol(i), cutarea(i), CutVol(i), Step_Renamed)
        Next
        If numL > 0 Then
            RoadsLotsReport(rlots, numL, fillarea, FillVol, cutarea, CutVol)
        End If

Finish:

        Exit Sub
printerror:
        i = Err.Number


        Resume Next
    End Sub
    Public Sub RoadsLotsReport(ByRef rlots() As RoadLots, ByRef numL As Short, ByRef fillarea() As Double, ByRef FillVol() As Double, ByRef cutarea() As Double, ByRef CutVol() As Double)
        On Error GoTo printerror
        Dim j As Object
        Dim rfile As Short
        Dim str3 As String
        Dim str1 As String
        Dim str0 As String
        Dim str2 As String
        Dim str4 As String
        Dim g As GeneralParameters.Parameters
        If numL = 0 Then Exit Sub
        GlobalParams.generalParam.readparameters(g)
        rfile = FreeFile()
        ' Closes the report form if it is loaded, before its source file is overwritten.
        If Not (dosntload("greport")) Then greport.Close()
        FileClose(rfile)
        FileOpen(rfile, project & ".rlot", OpenMode.Output)

        ' A lang value of 1 selects Hebrew headings; any other value selects English.
        If g.lang = 1 Then
            str3 = ("+----------+-----------+------------+------------+-------------+")
            str2 = ("| מס. מגרש | שטח חפירה | נפח חפירה  | שטח מילוי  | נפח מילוי   | ")
            str1 = ("|          |  [מ''ר]   |   [מ''ק]   |  [מ''ר]    |    [מ''ק]   |")
            str0 = ("|          |           |            |            |             |")
        Else
            str3 = ("+----------+-----------+------------+------------+-------------+")
            str2 = ("| Lot No.  | Cut area  | Cut volume | Fill area  | Fill volume | ")
            str1 = ("|          | [sq.m.]   |   [cu.m.]  | [sq.m.]    |   [cu.m.]   |")
            str0 = ("|          |           |            |            |             |")

        End If
        ' The title line is written only for English.
        If g.lang = 1 Then

        Else
            PrintLine(rfile, ("Roads Lots earthworks"))
        End If

        PrintLine(rfile, str3)
        PrintLine(rfile, str2)
        PrintLine(rfile, str1)

        PrintLine(rfile, str3)

        For j = 1 To numL
            ' Each row starts from the blank template, and Mid overlays each value at fixed
            ' columns under its header cell. Values longer than the field width are cut off. Int
            ' truncates LotId downward.
            str4 = str0
            Mid(str4, 5, 7) = Int(rlots(j).LotId)
            Mid(str4, 13, 11) = makestring(cutarea(j), False)
            Mid(str4, 25, 12) = makestring(CutVol(j), False)
            Mid(str4, 38, 12) = makestring(fillarea(j), False)
            Mid(str4, 51, 13) = makestring(FillVol(j), False)
            PrintLine(rfile, str4)
        Next j

        PrintLine(rfile, str3)

        PrintLine(rfile, ("***"))


        FileClose(rfile)
        loader = 25
        greport.Text = convertstring("Roads lots report", g.lang)
        greport.ShowDialog()
        greport.Listnew.Focus()


Finish:

        Exit Sub
printerror:
        j = Err.Number


        Resume Next

    End Sub
End Module

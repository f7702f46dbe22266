' Exports road alignments from the current project to a LandXML file the user picks.
' CreateLandXml1 reads the active road's intersection points, derives its centre-line geometry,
' and then builds either a single-road document through CreateHeaderLandXml1 or, for the second
' filter, a document holding every road the user ticks on a modal form. Both paths seed a DOM with
' an empty LandXML root, which the helper routines find again with "//LandXML". The module-level
' arrays hold the active road's geometry between these calls.
Imports MSXML2
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Partial Module LandXml
    Public allxmlgr, selxmlgr, tempxml As GenXML
    Public allexp, selexp, tempexp As expXml
    Public Tempr, tempG, tempP As Boolean
    Public numpipes, numR, numSurf, numP, NumPlanes, numrsel, numPsel As Short
    Public pgroups(), topogroup, designgroup, planegr(), tplanegr, dplanegr As pointgr
    Public xmlcansel As Boolean
    Public DiameterUnit As String
    '----ROADS
    Dim IPnameb() As String
    ''' <summary>
    ''' Module-level buffers for the active road: GEtRoadData fills the IP name, coordinate,
    ''' clothoid and radius arrays, and CenterLine2 derives the tangent, centre and station arrays
    ''' from them.
    ''' </summary>
    Dim ipXb(), ipYb() As Double
    Dim cloInb(), cloOutb(), Radiusb() As Single
    Private numIPb As Short
    Dim CenXb(), CenYb() As Double
    Dim Rotationb() As Short
    Dim numTgb As Short
    Dim TgXb(), TgYb() As Double
    Dim StaLineb() As Single
    Private angelTgb() As Double
    '----------------
    Public numT, numd, numpt, numpd As Boolean
    Public firsttimeP, roadsselect As Boolean
    Public NumRoads As Short
    Public Senderxml As Short
    Public doctemp As MSXML2.DOMDocument
    Public ArrCheckNode() As CheckNodeName
    Public ShowAllRoads As Short
    'npw shift roads
    Public RoadShift As Single
    Private LeftRoadSide, RightRoadSide As Single
    Public SurTopoborder As TopoBorder
    '-----------
    Sub CreateHeaderLandXml1(ByRef docElement, ByRef doctemp)
        Dim roadelement, f, attr, e As Object
        Dim tmp1 As String
        Dim pos As Short
        ' The root is looked up again before each attribute is set, so every header attribute
        ' lands on the single LandXML element seeded by the caller.
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttribute("xmlns", "http://www.landxml.org/schema/LandXML-1.0")
        attr = doctemp.createAttribute("xmlns:xsi")
        attr.value = "http://www.w3.org/2001/XMLSchema-instance"
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        attr = doctemp.createAttribute("xsi:schemaLocation")
        attr.value = "http://www.landxml.org/schema/LandXML-1.0 http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.xsd"
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        attr = doctemp.createAttribute("version")
        attr.value = "1.0"
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        'date
        attr = doctemp.createAttribute("date")
        ' Date and time come from the local clock when the file is written.
        attr.value = Trim(Format(Today, "yyyy-MM-dd"))
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        'time
        attr = doctemp.createAttribute("time")
        attr.value = Trim(Format(TimeOfDay, "HH:mm:ss"))
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        attr = doctemp.createAttribute("readOnly")
        attr.value = "false"
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        'language="English" readOnly="false">
        attr = doctemp.createAttribute("language")
        attr.value = "English"
        e = doctemp.selectSingleNode("//LandXML")
        e.setAttributeNode(attr)
        e = doctemp.selectSingleNode("//LandXML")
        CreateUnit1(e, doctemp)
        'project
        roadelement = doctemp.createElement("Project") ' project as roadelement
        ' Only the text after the last backslash becomes the project name, so "C:\work\road1"
        ' gives "road1"; with no backslash InStrRev returns 0 and the whole string is used.
        pos = InStrRev(trueproject, "\")
        tmp1 = Mid(trueproject, pos + 1)
        roadelement.setAttribute("name", tmp1)
        f = e.appendChild(roadelement)
        ' Alignments are added to the root after the units and Project elements, so they follow
        ' them in the document.
        CreateAlignments1(e, doctemp)
    End Sub
    Sub CreateLandXml1(ByRef docXml As Object)
        Dim RDRange As New System.Windows.Forms.SaveFileDialog
        Dim x As Object
        Dim ptr, titref() As String
        Dim re As Short
        Dim NumRnames() As String
        Dim Answer, g, h, i As Object
        Dim orgName As String
        Dim doctemp As Object
        Dim numAll As Short
        Dim NumRoads As Short
        Dim generalParam As GeneralParameters.Parameters
        Dim TgX(), TgY() As Double
        Dim Rotation() As Short
        Dim StaLine() As Single
        Dim CenX(), CenY() As Double

        Call GEtRoadData(IPnameb, ipXb, ipYb, cloInb, Radiusb, cloOutb, numIPb, Globalvalue)
        ' A road with n IPs has 4n-6 tangent points; for example, 3 IPs give 6.
        numTgb = numIPb * 4 - 6
        Call GlobalParams.generalParam.readparameters(generalParam)
        Call CenterLine2(ipXb, ipYb, cloInb, Radiusb, cloOutb, TgX, TgY, angelTgb, Rotation, numIPb, StaLine, CenX, CenY)

        On Error GoTo Err1
' The label is the retry target when the user declines to overwrite an existing file.
SaveAsRL:
        RDRange.Title = convertstring("Save as LandXML file", generalParam.lang)
        RDRange.Filter = "LandXML(Leica) (*.xml)|*.xml|LandXML Files (*.xml)|*.xml"
        RDRange.FileName = ptr
        If lastDirect = "" Then lastDirect = Mid(trueproject, 1, InStrRev(trueproject, "\") - 1)
        RDRange.InitialDirectory = lastDirect
        If RDRange.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        orgName = RDRange.FileName
        numAll = 1

        re = RDRange.FilterIndex
        ptr = RDRange.FileName
        If re = 1 Or re = 2 Then ptr = cut_point(ptr) + ".xml"
        If ptr <> "" And Dir(ptr) <> "" Then
            Answer = MsgBox(convertstring("File name already exist!, overwrite?", generalParam.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", generalParam.lang))
            ' Cancel reopens the dialog with the rejected name already filled in through ptr.
            If Answer = MsgBoxResult.Cancel Then GoTo SaveAsRL
        End If
        ptr = cut_point(ptr) + ".xml"
        ' The DOM loads synchronously and starts from a bare LandXML root that the header routines
        ' select and extend.
        doctemp = CreateObject("Microsoft.XMLDOM")
        doctemp.async = False
        doctemp.loadXML("<LandXML/>")
        ' Filter 1 writes only the active road from the module buffers; any other filter goes
        ' through the multi-road selection.
        If re = 1 Then
            CreateHeaderLandXml1(x, doctemp)
        Else
            Senderxml = 1
            getroadsids(NumRnames, NumRoads, titref)
            If NumRoads > 0 Then
                allexp.ROADS.numR = NumRoads
                ' The arrays are indexed 1 to NumRoads, and ReDim clears every selected flag to
                ' False before the form is shown.
                ReDim allexp.ROADS.Rnames(NumRoads)
                ReDim allexp.ROADS.selected(NumRoads)
                For i = 1 To NumRoads
                    allexp.ROADS.Rnames(i) = titref(i)
                Next
            End If
            g.show(VB6.FormShowConstants.Modal)
            ' Nothing is added unless roadsselect is True after the modal form closes; the file is
            ' still saved with only the bare root.
            If roadsselect = True Then
                'Create Header
                CreateHeaderLandXml(x, doctemp)
                ws = DAODBEngine_definst.Workspaces(0)
                db = ws.OpenDatabase(project + ".rod")
                Dim docElement As Object
                Dim alignNode As Object
                If NumRoads > 0 Then
                    Dim NumTgb1, roaduse1 As Short
                    Dim ipXb1(), ipYb1() As Double
                    Dim cloInb1(), Radiusb1(), cloOutb1() As Single
                    Dim TgXb1(), TgYb1(), angelTgb1() As Double
                    Dim Rotationb1() As Short
                    Dim StaLineb1() As Single
                    Dim CenXb1(), CenYb1() As Double
                    'add to landxml for transfer
                    x = doctemp.selectSingleNode("//LandXML")
                    docElement = doctemp.createElement("Alignments")
                    alignNode = x.appendChild(docElement)

                    For i = 1 To NumRoads
                        If allexp.ROADS.selected(i) = True Then
                            Dim roadname1 As String
                            Dim IPnameb1() As String
                            roadname1 = NumRnames(i)
                            Call GEtRoadData(IPnameb1, ipXb1, ipYb1, cloInb1, Radiusb1, cloOutb1, roaduse1, roadname1)
                            ' A road needs at least two IPs to have a centre line; for example, 5
                            ' IPs give 14 tangent points.
                            If roaduse1 > 1 Then 'check if there is a road
                                NumTgb1 = roaduse1 * 4 - 6
                                Call CenterLine2(ipXb1, ipYb1, cloInb1, Radiusb1, cloOutb1, TgXb1, TgYb1, angelTgb1, Rotationb1, roaduse1, StaLineb1, CenXb1, CenYb1)
                                x = doctemp.selectSingleNode("//LandXML")
                                Call CreateAlignments(alignNode, doctemp, NumRnames(i), StaLineb1, cloInb1, cloOutb1, Radiusb1, CenYb1, CenXb1, Rotationb1, TgXb1, TgYb1, NumTgb1, roaduse1, ipYb1, ipXb1)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        ' Saving runs for both filters and overwrites ptr, which the earlier prompt allowed.
        doctemp.Save(ptr)
        ' The folder is kept in lastDirect so the next save dialog opens there.
        lastDirect = Mid(ptr, 1, InStrRev(ptr, "\") - 1)
        If re = 2 Then
            Dim cmdc As String
            cmdc = AppPath & "\RoadRunnerAddOn\RoadRunnerAddOn.exe"
            cmdc = cmdc & " /i " & Chr(34) & Trim(ptr) & Chr(34)
            ' Double quotes inside the road user name are escaped as backslash-quote so that the
            ' quoted /j argument stays one token.
            cmdc = cmdc & " /j " & Chr(34) & Replace(RoadUserName(Globalvalue), Chr(34), "\" & Chr(34)) & Chr(34)
            cmdc = cmdc & " /l " & Chr(34) & lastDirect & Chr(34)
            cmdc = cmdc & " /t " & "0" & " "
            ' Shell starts the helper program minimized and returns without waiting for it.
            h = Shell(cmdc, AppWinStyle.MinimizedFocus)
        End If
        doctemp = Nothing
        Exit Sub
Err1:
        i = 0
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

End Module

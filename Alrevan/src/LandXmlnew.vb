' Builds parts of a LandXML document from the road database. It reads the list of roads, writes a
' Units block chosen from the general parameters, and writes one road's Alignment with its
' geometry, profile, cross sections and ditches. Each procedure shows errors in a message box
' through errmsg and then returns, so the caller gets no failure signal except the False result of
' SectLayers. CreateUnit needs a LandXML node already in doc, and CreateAlignment needs an
' Alignments node. Both find their parent by an XPath search of the whole document. Arrays are
' filled from index 1, and index 0 is left unused.
Option Strict Off
Option Explicit On

Partial Module LandXml
    ''' <summary>
    ''' Fills rids and namer with Road and RoadName from each distinct Roadslist row in indexput
    ''' order, at indices 1 to num; num is set to 0 when the table has no rows.
    ''' </summary>
    Sub getroadsids(ByRef rids() As String, ByRef num As Short, ByRef namer() As String)
        On Error GoTo PROC_ERR
        Dim tb As DAO.Recordset
        Dim i As Short
        tb = db.OpenRecordset("select distinct * from Roadslist order by indexput")
        If tb.RecordCount = 0 Then
            num = 0
            GoTo PROC_EXIT
        End If
        ' DAO may count only the rows visited so far, so the cursor is moved to the end before
        ' RecordCount is read as the full count.
        tb.MoveLast()
        num = tb.RecordCount
        ' ReDim to num gives indices 0 to num, so three roads use slots 1 to 3.
        ReDim rids(num)
        ReDim namer(num)
        tb.MoveFirst()
        For i = 1 To num
            rids(i) = tb.Fields("Road").Value
            namer(i) = tb.Fields("RoadName").Value
            tb.MoveNext()
        Next i
        PROC_EXIT:
        ' The error handler resumes here too, so the recordset is closed on both paths; tb is
        ' still Nothing if OpenRecordset failed.
        If Not tb Is Nothing Then tb.Close()
        Exit Sub
        PROC_ERR:
        MsgBox(errmsg(Err.Number))
        Resume PROC_EXIT
    End Sub

    ''' <summary>
    ''' Adds Units under the first LandXML node, with one child named Metric when MetricSystem is 0
    ''' and Imperial otherwise.
    ''' </summary>
    Sub CreateUnit(ByRef docElement As Object, ByRef doc As Object)
        On Error GoTo PROC_ERR
        Dim element, subElement, AttributeElement, Element2
        Dim params As GeneralParameters.Parameters
        generalParam.readparameters(params)
        Element2 = doc.selectSingleNode("//LandXML")
        subElement = doc.createElement("Units")
        element = Element2.appendChild(subElement)

        Element2 = doc.selectSingleNode("//Units")
        subElement = doc.createElement(IIf(params.MetricSystem = 0, "Metric", "Imperial"))
        element = Element2.appendChild(subElement)

        ' Each attribute goes to the first child of the first Units node in the document, which is
        ' taken to be the element just added.
        Element2 = doc.selectSingleNode("//Units/*")
        AttributeElement = doc.createAttribute("linearUnit")
        If params.MetricSystem = 0 Then
            AttributeElement.value = "meter"
        Else
            AttributeElement.value = "foot"
        End If
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("areaUnit")
        If params.MetricSystem = 0 Then
            AttributeElement.value = "squareMeter"
        Else
            AttributeElement.value = "squarefoot"
        End If
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("volumeUnit")
        If params.MetricSystem = 0 Then
            AttributeElement.value = "cubicMeter"
        Else
            AttributeElement.value = "cubicYard"
        End If
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("temperatureUnit")
        AttributeElement.value = "celsius"
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("pressureUnit")
        AttributeElement.value = "HPA"
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("angularUnit")
        ' A gunits of 1 gives decimal degrees for both angular and direction units, and any other
        ' value gives grads.
        If params.gunits = 1 Then
            AttributeElement.value = "decimal degrees"
        Else
            AttributeElement.value = "grads"
        End If
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)

        AttributeElement = doc.createAttribute("directionUnit")
        If params.gunits = 1 Then
            AttributeElement.value = "decimal degrees"
        Else
            AttributeElement.value = "grads"
        End If
        Element2 = doc.selectSingleNode("//Units/*")
        Element2.setAttributeNode(AttributeElement)
        Exit Sub
        ' No Resume here, so any attributes set before the error stay in the document.
        PROC_ERR:
        MsgBox(errmsg(Err.Number))
    End Sub

    ''' <summary>
    ''' Appends an Alignment named by the id from ROADS.GetRoadName. Its length is the last station
    ''' minus the first, so stations 0 and 1250.5 give length 1250.5 and staStart 0. The coordinate
    ''' geometry is always written.
    ''' </summary>
    Sub CreateAlignment(ByRef docElement As Object, ByRef doc As Object, ByRef Staline() As Single, ByRef cloIn() As Single, ByRef cloOut() As Single, ByRef Radius() As Single, ByRef tgy() As Double, ByRef tgx() As Double, ByRef Rotation() As Short, ByRef cenx() As Double, ByRef ceny() As Double, ByRef numTG As Short, ByRef numip As Short, ByRef RoadName As String, ByRef ipY() As Double, ByRef ipX() As Double, ByRef CLonly As Boolean)
        On Error GoTo PROC_ERR
        Dim element As Object
        Dim subElement As Object
        Dim subElement1 As Object
        Dim subElement2 As Object
        Dim i As Object
        Dim v As Object
        Dim d As Object
        Dim p As Object
        Dim y As Object
        Dim m() As Double
        Dim e() As Double
        Dim n() As Double
        Dim h() As Double
        Dim UD() As Double
        Dim itp As Short
        Dim itv As Short
        Dim VL() As Single
        Dim nst As Short
        Dim sect As CROSS
        Dim lays() As String
        Dim Layers() As String
        Dim numL As Short
        Dim hasLayers As Boolean
        Dim RoadId As String
        Dim ditchL() As DitchData
        Dim ditchR() As DitchData
        Dim discL As Short
        Dim discR As Short
        element = doc.selectSingleNode("//Alignments")
        subElement = doc.createElement("Alignment")
        subElement1 = element.appendChild(subElement)

        ROADS.GetRoadName(RoadName, RoadId)
        subElement1.setAttribute("name", RoadId)

        subElement1.setAttribute("length", Staline(numTG) - Staline(1))
        subElement1.setAttribute("staStart", Staline(1))
        CreateCoordGeom(subElement1, doc, cloIn, cloOut, Radius, Staline, tgy, tgx, Rotation, cenx, ceny, numTG, numip, ipY, ipX)
        ' With CLonly set, only the geometry is written, with no profile, cross sections or
        ' ditches.
        If CLonly = True Then Exit Sub
        ' A profile is added only when readfromvertical reports that vertical data exists.
        If readfromvertical(m, e, n, h, UD, RoadName, itv, itp) Then CreateProfiles(subElement1, doc, RoadName, m, e, n, h, UD, itv, itp)
        getstations(VL, Layers, nst, RoadName)
        ' Each of the nst stations gets one CrossSect with its station and name. Inside it, the
        ' existing, design and structure surfaces and each named sub-layer are written only when
        ' readfromcross finds that section.
        If nst > 0 Then
            hasLayers = SectLayers(lays, RoadName, numL)
            subElement2 = doc.createElement("CrossSects")
            ' i holds the CrossSects element here and is later reused for the Ditches element.
            i = subElement1.appendChild(subElement2)
            For v = 1 To nst
                p = doc.createElement("CrossSect")
                y = i.appendChild(p)

                y.setAttribute("sta", VL(v))
                y.setAttribute("name", Layers(v))
                If readfromcross(RoadName, "exist1", VL(v), sect, "") Then CreateSects(y, doc, sect, "Existing")
                If readfromcross(RoadName, "basin1", VL(v), sect, "") Then CreateSects(y, doc, sect, "Design")
                If readfromcross(RoadName, "structure1", VL(v), sect, "") Then CreateSects(y, doc, sect, "Structure")
                If hasLayers Then
                    For d = 1 To numL

                        If readfromcross(RoadName, "sectLayers", VL(v), sect, lays(d)) Then CreateSects(y, doc, sect, lays(d))


                    Next d
                End If
            Next v
        End If
        getDitch(ditchL, "L", RoadName, discL)
        getDitch(ditchR, "R", RoadName, discR)

        ' Ditches are exported only when selexp.format_Renamed is 1. The Ditches element is
        ' created only if either side has entries, and both sides are written under it.
        If selexp.format_Renamed = 1 Then

            If discL > 0 Or discR > 0 Then
                subElement2 = doc.createElement("Ditches")
                i = subElement1.appendChild(subElement2)
            End If
            If discL > 0 Then


                CreateDitches(i, doc, ditchL, "L", discL)
            End If
            If discR > 0 Then


                CreateDitches(i, doc, ditchR, "R", discR)
            End If
        End If
        Exit Sub
        PROC_ERR:
        MsgBox(errmsg(Err.Number))
    End Sub
    'Reads the names of the sub layers of the road's cross sections
    Public Function SectLayers(ByRef Layers() As String, ByRef RoadId As String, ByRef numL As Short) As Boolean
        ' Reads the distinct nameL values from the table whose name is the RoadId argument
        ' followed by sectLayers. It fills Layers from index 1 and returns True; an empty table
        ' returns False and leaves numL unchanged.
        On Error GoTo PROC_ERR
        Dim tb As DAO.Recordset
        Dim i As Short
        tb = db.OpenRecordset("select distinct nameL from " + RoadId + "sectLayers")
        If tb.RecordCount = 0 Then
            GoTo PROC_EXIT
        End If
        ' Moving to the last row first makes RecordCount give the full number of rows.
        tb.MoveLast()
        numL = tb.RecordCount
        ReDim Layers(numL)
        tb.MoveFirst()
        For i = 1 To numL
            Layers(i) = tb.Fields("NameL").Value
            tb.MoveNext()
        Next i
        SectLayers = True
        PROC_EXIT:
        If Not tb Is Nothing Then tb.Close()
        Exit Function
        PROC_ERR:
        MsgBox(errmsg(Err.Number))
        Resume PROC_EXIT
    End Function

End Module

' Writes a horizontal alignment, built from module-level arrays, into a late-bound XML DOM as
' LandXML elements, together with a metric Units block. CreateAlignment1 adds an Alignment under
' an existing Alignments element and passes it to CreateCoordGeom1. CreateCoordGeom1 walks the
' intersection points in travel order and emits Line, Spiral and Curve elements. Each geometry
' element spans two consecutive tangent-point indices: its Start comes from one index and its End
' from the next, so neighbouring elements share coordinates. Errors raised in the point writers
' travel up to the element writer that called them, which shows a message box and returns.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module LandXml
    'importar TGs y Clotoide


    '---------------------------------------------------------------------------------
    '  <Alignments>
    '<Alignment id="EFF">
    '<CoordGeom>
    '  <Line dir="5.02825729249278">
    '  <Start>685007.069 4033862.839</Start>
    '  <End>684990.321 4033891.977</End>
    '  </Line>
    '  <Curve length="109.183" radius="269.8" rot="cw">
    '  <Start>684990.321 4033891.977</Start>
    '  <Center>685227.1 4033947.64</Center>
    '  <End>685027.812 4033951.2</End>
    '  </Curve>
    '</CoordGeom>
    '</Alignment>
    '</Alignments>

    '  <CoordGeom>
    '    <Line dir="90.0000000000000">
    '      <Start>684123.057 4034026.30</Start>
    '      <End>684126.551 4034080.14</End>
    '    </Line>
    '    <Spiral length="35.000000000000" staStart="90.557">
    '      <Start>684126.551 4034080.14</Start>
    '      <PI>684126.477 4034113.14</PI>
    '      <End>684159.448 4034114.63</End>
    '    </Spiral>
    '  </CoordGeom>
    '  </Alignment >
    '  </Alignments>


    Public Sub CreateUnit1(ByRef docElement As Object, ByRef doc As Object)
        Dim xmlChild As Object
        Dim att As Object
        Dim Attgroup As Object
        Dim att1 As Object


        ' Needs a LandXML element already in doc. If the XPath finds none, appendChild on Nothing
        ' raises an error, and with no handler here that error reaches the caller.
        Attgroup = doc.selectSingleNode("//LandXML")
        att = doc.createElement("Units")
        xmlChild = Attgroup.appendChild(att)


        ' Each parent is found again with a "//" XPath, which returns the first match in document
        ' order, so the new Units and Metric nodes are only the ones picked if none existed
        ' before.
        Attgroup = doc.selectSingleNode("//Units")
        att = doc.createElement("Metric")
        xmlChild = Attgroup.appendChild(att)

        Attgroup = doc.selectSingleNode("//Metric")
        ' The five unit attributes are set one at a time on the same Metric node; re-selecting it
        ' before each setAttributeNode returns that same node each time.
        att1 = doc.createAttribute("linearUnit")
        att1.value = "meter"
        Attgroup = doc.selectSingleNode("//Metric")
        Attgroup.setAttributeNode(att1)

        att1 = doc.createAttribute("areaUnit")
        att1.value = "squareMeter"
        Attgroup = doc.selectSingleNode("//Metric")
        Attgroup.setAttributeNode(att1)

        att1 = doc.createAttribute("volumeUnit")
        att1.value = "cubicMeter"
        Attgroup = doc.selectSingleNode("//Metric")
        Attgroup.setAttributeNode(att1)

        att1 = doc.createAttribute("temperatureUnit")
        att1.value = "celsius"
        Attgroup = doc.selectSingleNode("//Metric")
        Attgroup.setAttributeNode(att1)

        att1 = doc.createAttribute("pressureUnit")
        att1.value = "HPA"
        Attgroup = doc.selectSingleNode("//Metric")
        Attgroup.setAttributeNode(att1)
        Exit Sub
    End Sub

    Sub CreateAlignment1(ByRef docElement As Object, ByRef doc As Object)
        Dim xmlAlignments As Object
        Dim xmlAlignment As Object
        Dim att As Object
        Dim Attgroup As Object

        On Error GoTo Failure

        ' An Alignments element must already exist in doc, or appendChild fails and the handler
        ' below shows the message.
        Attgroup = doc.selectSingleNode("//Alignments")
        att = doc.createElement("Alignment")
        xmlAlignment = Attgroup.appendChild(att)
        xmlAlignment.setAttribute("name", "CenterLine")
        ' Length is the station of the last tangent point, numTgb, and staStart is the station of
        ' point 1, so both rely on StaLineb being filled first.
        xmlAlignment.setAttribute("length", StaLineb(numTgb))
        xmlAlignment.setAttribute("staStart", StaLineb(1))


        ' The CoordGeom goes under the new Alignment node, not under the document root.
        CreateCoordGeom1(xmlAlignment, doc)

        Exit Sub
Failure:
        MsgBox(Err.Description)

    End Sub

    Sub CreateCoordGeom1(ByRef docElement As Object, ByRef doc As Object)
        Dim xmlCoorGeom As Object
        Dim xmlLine As Object
        Dim att As Object
        Dim i As Short
        Dim ip As Object
        Dim TG1x As Double
        Dim TG1y As Double
        Dim TG2x As Double
        Dim TG2y As Double


        '    <Curve length="109.183" radius="269.8" rot="cw">
        '  <Start>684990.321 4033891.977</Start>
        '  <Center>685227.1 4033947.64</Center>
        '  <End>685027.812 4033951.2</End>
        '  </Curve>


        On Error GoTo Failure

        att = doc.createElement("CoordGeom")
        xmlCoorGeom = docElement.appendChild(att)
        ' i is the running tangent-point index. Each intersection point reserves four slots (line,
        ' entry spiral, arc, exit spiral), whether or not the optional elements are written.
        i = 1

        ' The first and last intersection points are skipped. For example, with numIPb = 4, ip
        ' takes the values 2 and 3, and i covers 1 to 4 and then 5 to 8.
        For ip = 2 To numIPb - 1
            CreateLine1(xmlCoorGeom, doc, i)
            i = i + 1
            ' A non-zero entry clothoid length means an entry spiral is written before the arc.
            If cloInb(ip) <> 0 Then
                CreateSpiral1(xmlCoorGeom, doc, i, ip, True)
            End If
            i = i + 1
            ' A zero radius writes no arc, but its index slot is still consumed.
            If Radiusb(ip) <> 0 Then
                CreateCurve1(xmlCoorGeom, doc, i, ip)
            End If
            i = i + 1
            If cloOutb(ip) <> 0 Then
                CreateSpiral1(xmlCoorGeom, doc, i, ip, False)
            End If
            i = i + 1
        Next ip
        ' The closing tangent runs from point numTgb - 1 to numTgb, whatever value i reached in
        ' the loop.
        CreateLine1(xmlCoorGeom, doc, numTgb - 1)

        Exit Sub
Failure:
        xmlLine = 0
        MsgBox(Err.Description)
    End Sub

    Sub CreateLine1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short)
        Dim xmlLine As Object
        Dim att As Object

        On Error GoTo Failure

        att = doc.createElement("Line")
        xmlLine = docElement.appendChild(att)
        ' Station and Start both come from indTG and End from indTG + 1, so the line joins two
        ' consecutive tangent points.
        xmlLine.setAttribute("staStart", StaLineb(indTG))
        CreateStart1(xmlLine, doc, indTG)
        CreateEnd1(xmlLine, doc, indTG + 1)
        Exit Sub
Failure:
        MsgBox(Err.Description)
    End Sub
    Sub CreateCurve1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByVal indIP As Short)
        Dim xmlLine As Object
        Dim xmlCurve As Object
        Dim att As Object
        Dim rotCurve As String

        On Error GoTo Failure

        att = doc.createElement("Curve")
        xmlCurve = docElement.appendChild(att)
        xmlCurve.setAttribute("staStart", StaLineb(indTG))

        ' The sign of Rotationb picks the direction: positive gives counterclockwise and negative
        ' gives clockwise.
        If Rotationb(indIP) > 0 Then
            rotCurve = "ccw"
        ElseIf Rotationb(indIP) < 0 Then
            rotCurve = "cw"
        End If

        xmlCurve.setAttribute("rot", rotCurve)
        xmlCurve.setAttribute("crvType", "arc")
        ' Radius comes from the intersection-point index, while the stations and endpoints come
        ' from the tangent-point index.
        xmlCurve.setAttribute("radius", Radiusb(indIP))

        CreateStart1(xmlCurve, doc, indTG)
        ' Center coordinates come from CenXb and CenYb, indexed by the intersection point rather
        ' than the tangent point.
        CreateCenter1(xmlCurve, doc, indIP)
        CreateEnd1(xmlCurve, doc, indTG + 1)

        Exit Sub
Failure:
        xmlLine = 0
        MsgBox(Err.Description)
    End Sub
    Sub CreateSpiral1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, _
        ByVal indIP As Short, ByVal ClotInOrOut As Boolean)
        Dim xmlLine As Object
        Dim xmlSpiral As Object
        Dim att As Object
        Dim rotSpiral As String
        Dim len As Single
        Dim radStart As String
        Dim radEnd As String

        On Error GoTo Failure

        att = doc.createElement("Spiral")
        xmlSpiral = docElement.appendChild(att)
        xmlSpiral.setAttribute("staStart", StaLineb(indTG))
        ' An entry spiral runs from a straight line, written literally as INF, to the arc radius;
        ' an exit spiral reverses the two.
        If ClotInOrOut = True Then
            len = cloInb(indIP)
            radStart = Trim$("INF")
            radEnd = Trim$(CStr(Radiusb(indIP)))
        Else
            len = cloOutb(indIP)
            radStart = Trim$(CStr(Radiusb(indIP)))
            radEnd = Trim$("INF")
        End If
        ' The length passes through a Single before it becomes attribute text.
        xmlSpiral.setAttribute("length", len)
        xmlSpiral.setAttribute("radiusStart", radStart)
        xmlSpiral.setAttribute("radiusEnd", radEnd)
        If Rotationb(indIP) > 0 Then
            rotSpiral = "ccw"
        ElseIf Rotationb(indIP) < 0 Then
            rotSpiral = "cw"
        End If
        xmlSpiral.setAttribute("rot", rotSpiral)
        xmlSpiral.setAttribute("spiType", "clothoid")

        CreateStart1(xmlSpiral, doc, indTG)
        ' The PI element sits between Start and End and receives the intersection-point index.
        CreatePI1(xmlSpiral, doc, indIP)
        CreateEnd1(xmlSpiral, doc, indTG + 1)

        Exit Sub
Failure:
        xmlLine = 0
        MsgBox(Err.Description)
    End Sub


    Sub CreateStart1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short)
        'Start name="XTREF">
        ' <Start>685910.0114 4032340.5239</Start>
        Dim xmlStart As Object
        Dim att As Object
        Dim values As String

        att = doc.createElement("Start")
        xmlStart = docElement.appendChild(att)

        ' Str$ always uses a period as the decimal separator and leaves a leading space on
        ' non-negative numbers, which Trim$ removes. For example, 4033891.977 becomes "
        ' 4033891.977" and then "4033891.977". Y is written before X, in LandXML's
        ' northing-then-easting order.
        values = Trim$(Str$(TgYb(indTG))) & " " & Trim$(Str$(TgXb(indTG)))
        xmlStart.Text = values

    End Sub
    Sub CreateCenter1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short)
        'Start name="XTREF">
        ' <Start>685910.0114 4032340.5239</Start>
        Dim xmlCenter As Object
        Dim att As Object
        Dim values As String

        att = doc.createElement("Center")
        xmlCenter = docElement.appendChild(att)

        ' The same Str$ and Trim$ formatting applies, with Y before X, but the values are read
        ' from the center arrays.
        values = Trim$(Str$(CenYb(indTG))) & " " & Trim$(Str$(CenXb(indTG)))
        xmlCenter.Text = values

    End Sub
    Sub CreatePI1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short)
        'Start name="XTREF">
        ' <PI>685910.0114 4032340.5239</Start>
        Dim xmlPI As Object
        Dim att As Object
        Dim values As String

        att = doc.createElement("PI")
        xmlPI = docElement.appendChild(att)


    End Sub

    Sub CreateEnd1(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short)
        'Start name="XTREF">
        ' <Start>685910.0114 4032340.5239</Start>
        Dim xmlStart As Object
        Dim att As Object
        Dim values As String

        att = doc.createElement("End")
        xmlStart = docElement.appendChild(att)

        ' End reads the same arrays as Start. Because callers pass indTG + 1, an element's End
        ' matches the Start of the next element.
        values = Trim$(Str$(TgYb(indTG))) & " " & Trim$(Str$(TgXb(indTG)))
        xmlStart.Text = values

    End Sub


End Module

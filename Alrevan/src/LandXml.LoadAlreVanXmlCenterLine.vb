' Writes LandXML headers and an Alignments element, and reads a LandXML file back into the road
' model, with helpers that turn point lists, point files and cross sections into arrays and text.
' On the writing side, CreateHeaderLandXml puts schema, date, language, units and a Project
' element on the LandXML root, and CreateAlignments1 adds a named Alignments element under that
' root. LoadAlreVanXMLCenterLine reads the file in two passes over its Alignments elements. The
' first pass fills allxmlgr.ROADS through findlayersgroup, and the second loads horizontal
' geometry only for roads whose selected flag is set. The point readers share the module globals
' findx, findY, findh, findn, gCOD and gAngle, which the parsing calls fill, and they treat
' -5000.555 as a missing value.
Option Strict Off
Option Explicit On

Imports log4net
Imports Microsoft.VisualBasic.Compatibility

Partial Module LandXml
    '-------------------------------------------------------------------------------
    Public Sub CreateAlignments1(ByRef docElement As Object, ByRef doc As Object)
        ' Any error jumps to ErrHandler, which only resets a local, so a failure ends the sub
        ' silently and leaves any node already appended in the document.
        On Error GoTo ErrHandler
        Dim rowNode, rowElement As Object
        Dim Table, tableElement As Object
        Dim cellText, QaName As Object
        Dim rowIndex, colIndex As Object
        Dim foundit As Boolean
        Dim nametemp As String

        nametemp = ROADS.RoadUserName(ROADS.Globalvalue)
        ' The document must already hold a LandXML element; if none is found, Table is Nothing and
        ' the appendChild call drops into the error handler.
        Table = doc.selectSingleNode("//LandXML")
        tableElement = doc.createElement("Alignments")
        rowElement = Table.appendChild(tableElement)
        rowElement.setAttribute("name", nametemp)
        ' CreateAlignment1 receives the new Alignments element after its name attribute is set
        ' from the road's user name.
        CreateAlignment1(rowElement, doc)
        '-----------------------------------------------------------------------------------
        Exit Sub

ErrHandler:
        rowIndex = 0
    End Sub

    Public Sub CreateHeaderLandXml(ByRef docElement As Object, ByRef doctemp As Object)
        Dim rootElement As Object
        Dim rowNode, rowElement As Object
        Dim newNode As Object
        Dim nametemp As String
        Dim filename1 As String
        Dim lenp As Short
        Dim genParam As GeneralParameters.Parameters

        ' readparameters fills genParam, and only its lang field is used below.
        GlobalParams.generalParam.readparameters(genParam)

        'adds the header of the LandXML document
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttribute("xmlns", "http://www.landxml.org/schema/LandXML-1.0")
        newNode = doctemp.createAttribute("xmlns:xsi")
        newNode.value = "http://www.w3.org/2001/XMLSchema-instance"
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("xsi:schemaLocation")
        newNode.value = "http://www.landxml.org/schema/LandXML-1.0 http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.xsd"
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("version")
        newNode.value = "1.0"
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("date")
        ' The date and time come from the local clock at the moment of writing, as year-month-day
        ' and 24-hour time.
        newNode.value = Trim(Format(Today, "yyyy-MM-dd"))
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("time")
        newNode.value = Trim(Format(TimeOfDay, "HH:mm:ss"))
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("readOnly")
        newNode.value = "false"
        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        newNode = doctemp.createAttribute("language")
        ' Only lang values 0 to 3 get a name; any other value attaches the language attribute with
        ' no value set.
        Select Case genParam.lang
            Case 0
                newNode.value = "English"
            Case 1
                newNode.value = "Hebrew"
            Case 2
                newNode.value = "Portuguese"
            Case 3
                newNode.value = "Spanish"
        End Select

        rowNode = doctemp.selectSingleNode("//LandXML")
        rowNode.setAttributeNode(newNode)
        rowNode = doctemp.selectSingleNode("//LandXML")
        CreateUnit(rowNode, doctemp)


        rootElement = doctemp.createElement("Project")
        ' The Project name is the text after the last backslash of trueproject; for example
        ' "D:\work\road1" gives InStrRev 8 and the name "road1". With no backslash, InStrRev
        ' returns 0 and the whole string is used.
        lenp = CShort(InStrRev(trueproject, "\", , CompareMethod.Binary))
        nametemp = Mid(trueproject, lenp + 1)
        rootElement.setAttribute("name", nametemp)
        rowElement = rowNode.appendChild(rootElement)

    End Sub

    '------------------------------------------------------------------------
    Public Sub LoadAlreVanXMLCenterLine(ByRef FileName As String)
        Dim n, m As Object
        Dim i, linenum, x, y, AddIt As Short
        Dim howmanygen, dol, Index As Short
        Dim inda, i1, i2, g As Short
        Dim master, firstnode, lastnode, doc, Node As MSXML2.IXMLDOMElement
        Dim str, str1, str2 As String
        Dim oDbsArr, oPrp As DAO.Recordset
        Dim W, Y6, ln As Object
        Dim explang As Object
        Dim i3 As Object
        Dim LandXMLCalc As Object
        Dim linesummary As String
        On Error GoTo ErrHandler
        ' The road table is reset to a single element; index 0 stays unused and roads are stored
        ' from 1 upward.
        ReDim allxmlgr.ROADS(0)
        NumRoads = 0
        Senderxml = 0

        doctemp = New MSXML2.DOMDocument ' Create a new DOM Document


        doctemp.async = False 'Set the async property to false so that we aren't
        ' dealing with asynchronous loading

        doctemp.load(FileName)



        ' dol ends up as the number of roads in roadslist that have more than one centerlines row,
        ' and later it becomes the starting number for loaded centerlines.
        oDbsArr = ROADS.db.OpenRecordset("select * from roadslist order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If oDbsArr.RecordCount > 0 Then

            For n = 1 To oDbsArr.RecordCount
                ' Single quotes in the road name are doubled so that the name can sit inside the
                ' SQL string literal.
                oPrp = ROADS.db.OpenRecordset("select * from centerlines where road = '" & Replace(oDbsArr.Fields("Road").Value & "", "'", "''") & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)

                If oPrp.RecordCount > 1 Then
                    dol = dol + 1

                End If
                oPrp.Close()
                oPrp = Nothing
                oDbsArr.MoveNext()
            Next
            If dol = 0 Then  'this is an old project with no names of roads
                ROADS.db.Execute("delete * from roadslist")
            End If
        End If
        oDbsArr.Close()
        oDbsArr = Nothing
        '***********************************************


        For n = 1 To doctemp.documentElement.childNodes.length
            ' In the first pass only Alignments elements are read, and each of their children gets
            ' one slot in allxmlgr.ROADS.
            If doctemp.documentElement.childNodes(n - 1).baseName = "Alignments" Then
                If doctemp.documentElement.childNodes(n - 1).childNodes.length > 0 Then
                    g = UBound(allxmlgr.ROADS)

                    ' When earlier Alignments elements already filled slots, the array grows with
                    ' Preserve. For example, child counts of 3 and then 2 give ROADS(3) with slots
                    ' 1 to 3, then ROADS(5) with slots 4 and 5.
                    If g <> 0 Then
                        ReDim Preserve allxmlgr.ROADS(g + doctemp.documentElement.childNodes(n - 1).childNodes.length)
                    Else
                        ReDim allxmlgr.ROADS(doctemp.documentElement.childNodes(n - 1).childNodes.length)
                    End If
                    ' The site name is the Alignments element's first attribute, so a later
                    ' Alignments element with attributes overwrites it.
                    If doctemp.documentElement.childNodes(n - 1).attributes.length > 0 Then
                        allxmlgr.SiteName = doctemp.documentElement.childNodes(n - 1).attributes(0).text
                    End If
                    i1 = CShort(1 + g)
                    i2 = CShort(doctemp.documentElement.childNodes(n - 1).childNodes.length + g)
                    i = i1
                    While i <= i2
                        ' Slot i maps back to child i - 1 - g, so the first child of this
                        ' Alignments element fills slot g + 1.
                        Node = doctemp.documentElement.childNodes(n - 1).childNodes(i - 1 - g)

                        findlayersgroup(Node, i)
                        i = CShort(i + 1)
                    End While
                    ' numR is set only when an Alignments element has children; otherwise it keeps
                    ' whatever value it already held.
                    numR = CShort(UBound(allxmlgr.ROADS))
                End If
            End If
        Next n
        ' The modal form is shown between the two passes, before any selected flag is read.
        If numR > 0 Then
            LandXMLCalc.show(VB6.FormShowConstants.Modal)
        End If
        i = 0
        ' Numbering of loaded centerlines continues after the dol roads already counted; for
        ' example, dol = 2 makes the first CoordGeom load as number 3.
        If dol > 0 Then i = dol
        ' g again counts the roads of earlier Alignments elements, so each child reads its own slot.
        g = 0
        For n = 1 To doctemp.documentElement.childNodes.length
            If doctemp.documentElement.childNodes(n - 1).baseName = "Alignments" Then
                master = doctemp.documentElement.childNodes(n - 1)
                For m = 0 To master.childNodes.length - 1

                    ' The index g + m + 1 is the same slot the first pass gave this child.
                    If allxmlgr.ROADS(g + m + 1).selected = True Then
                        Select Case master.childNodes(m).baseName
                            Case "Alignment"


                                lastnode = master.childNodes(m)

                                For i3 = 0 To lastnode.childNodes.length - 1

                                    Select Case lastnode.childNodes(i3).baseName
                                        Case "CoordGeom"
                                            ' i counts every CoordGeom across all selected
                                            ' alignments, so an alignment with two CoordGeom
                                            ' children uses two numbers.
                                            i = CShort(i + 1)


                                            Node = lastnode.childNodes(i3)
                                            ' The alignment's first attribute text is passed as
                                            ' its name, which is the same attribute
                                            ' findlayersgroup used to name the road.
                                            LoadHorAlignment(Node, linesummary, i, lastnode.attributes(0).text)
                                        Case Else
                                    End Select


                                Next


                        End Select
                    End If
                Next m
                g = g + master.childNodes.length

            End If
        Next n
        Exit Sub
' Any error shows its description and ends the load, leaving allxmlgr.ROADS filled only as far as
' it got.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub
    Public Sub makesectstr(ByRef txt As String, ByRef sect As CROSS, ByRef num As Short)
        On Error GoTo ErrHandler
        Dim i As Short
        ' Each of the first num pairs is appended with a leading space on each value; for example,
        ' num = 2 with offs = -5, 5 and elev = 10, 11 adds " -5 10 5 11". A num of 0 leaves txt
        ' unchanged.
        For i = 1 To num
            txt = txt & " " & sect.offs(i) & " " & sect.elev(i)
        Next i
        Exit Sub
ErrHandler:
        Err()
    End Sub


    Public Function GetPointsFromPointList(ByVal currentPointList As List(Of MyTopo.TDpoints), ByRef name() As String, ByRef coorX() As Double, ByRef coorY() As Double, ByRef coorH() As Double, ByRef code() As Single, ByRef angle() As Short) As Boolean
        Dim noError As Boolean
        Dim loopIndex As Integer

        ' The arrays are sized to the list count up front, so an empty list gives empty arrays and
        ' a True result.
        ReDim name(currentPointList.Count - 1)
        ReDim coorX(currentPointList.Count - 1)
        ReDim coorY(currentPointList.Count - 1)
        ReDim coorH(currentPointList.Count - 1)
        ReDim code(currentPointList.Count - 1)
        ReDim angle(currentPointList.Count - 1)

        Try

            For loopIndex = 0 To currentPointList.Count - 1
                ' CoorFindFromList reports through the globals that the following lines read.
                CoorFindFromList(currentPointList.Item(loopIndex))
                ' A point whose X or Y equals -5000.555 is skipped but keeps its slot, so that
                ' index holds default values.
                If Not findx = -5000.555 And Not findY = -5000.555 Then
                    name(loopIndex) = findn
                    coorX(loopIndex) = CDbl(findx)
                    coorY(loopIndex) = CDbl(findY)
                    coorH(loopIndex) = CDbl(findh)
                    ' A blank code, either empty or three spaces, is stored as -5000.555; any
                    ' other text must convert with CSng, or the loop ends in the Catch.
                    If Not gCOD = "   " And Not gCOD = "" Then
                        code(loopIndex) = CSng(gCOD)
                    Else
                        code(loopIndex) = -5000.555
                    End If
                    angle(loopIndex) = CShort(gAngle)
                End If
            Next
            ' noError is set only when every point has been processed, so an exception returns
            ' False with the arrays partly filled.
            noError = True
        Catch ex As Exception
        End Try

        Return noError
    End Function

    Public Function readfromtopofile1(ByRef FileName As String, ByRef Name1() As String, ByRef X() As Double, ByRef Y() As Double, ByRef z() As Double, ByRef Code() As Single, ByRef angle() As Short) As Boolean
        On Error GoTo ErrHandler
        Dim line As String
        Dim countgood As Short
        Dim X8, Y8, h8, COD8 As Object
        ' Closing file number 5 first releases it if an earlier call left it open.
        FileClose(5)
        FileOpen(5, project & FileName, OpenMode.Input)
        countgood = 0
        While Not EOF(5)
            line = LineInput(5)
            ' coor_findSTR parses the line into the same globals that the list reader uses.
            coor_findSTR(line)

            X8 = findx
            Y8 = findY
            h8 = findh
            COD8 = gCOD
            If X8 <> -5000.555 And Y8 <> -5000.555 Then
                ' The arrays grow by one only for each accepted line, so the output has no gaps;
                ' for example, three lines with the second missing X give arrays of length 2.
                ReDim Preserve Name1(countgood)
                ReDim Preserve X(countgood)
                ReDim Preserve Y(countgood)
                ReDim Preserve z(countgood)
                ReDim Preserve Code(countgood)
                ReDim Preserve angle(countgood)
                Name1(countgood) = findn
                X(countgood) = CDbl(findx)
                Y(countgood) = CDbl(findY)
                z(countgood) = CDbl(findh)
                If gCOD <> "   " And gCOD <> "" Then
                    Code(countgood) = CSng(gCOD)
                Else
                    Code(countgood) = -5000.555
                End If
                angle(countgood) = gAngle
                countgood = CShort(countgood + 1)
            End If
        End While
        FileClose(5)
        ' If no line is accepted, the arrays passed in are left as they were and the result is
        ' False.
        If countgood > 0 Then
            readfromtopofile1 = True
        Else
            readfromtopofile1 = False
        End If

        Exit Function
' On error the function returns its default False without reaching FileClose, and file 5 is
' released by the next call's FileClose.
ErrHandler:
        Err()
    End Function

    Public Sub findlayersgroup(ByRef Node As MSXML2.IXMLDOMElement, ByRef IND As Short)
        Dim i As Short
        Dim childNode As MSXML2.IXMLDOMElement
        Dim foundCross As Boolean
        On Error GoTo ErrHandler
        ' The road's name is the node's first attribute; a node without attributes fails here and
        ' nothing more is recorded for that slot.
        allxmlgr.ROADS(IND).namer = Node.attributes(0).text
        ' CrossSects children go to findcrossgr and Profile children go to findvertgr, both keyed
        ' by the same slot IND; other children are ignored.
        For i = 1 To Node.childNodes.length
            Select Case Node.childNodes(i - 1).baseName
                Case "CrossSects"
                    childNode = Node.childNodes(i - 1)
                    findcrossgr(childNode, IND, foundCross)
                Case "Profile"
                    childNode = Node.childNodes(i - 1)
                    findvertgr(childNode, IND)
            End Select
        Next i
        Exit Sub
' An error in either reader skips the remaining children of this node and returns to the caller's
' loop.
ErrHandler:
        Err()
    End Sub
End Module

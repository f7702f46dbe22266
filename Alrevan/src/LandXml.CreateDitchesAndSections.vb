' Writes road ditch and cross-section data into an MSXML DOM, and moves ditch and station records
' between the DAO database db and in-memory arrays. CreateDitches and CreateSects each append one
' element under a parent the caller supplies, so the caller controls document order. getstations
' reads from, and SaveDitchData overwrites, tables whose names are built from a road identifier
' plus a fixed suffix. Every routine jumps on error to a label that just ends the sub, so a
' failure stops it silently and keeps whatever was already appended or written.
Option Strict Off
Option Explicit On

Imports Microsoft
Imports VB = Microsoft.VisualBasic

Partial Module LandXml

	Public Sub CreateDitches(ByRef child As MSXML2.IXMLDOMElement, ByRef doc As MSXML2.DOMDocument, ByRef Ditch() As DitchData, ByRef side As String, ByRef numst As Short)
        On Error GoTo ERR_Renamed
        Dim childs As Object
		Dim cdoc As MSXML2.IXMLDOMElement
		Dim k As Object

        ' Each call adds one Ditch element; side "L" maps to "left", and any other value,
        ' including an empty string, maps to "right".
        childs = doc.createElement("Ditch")
        cdoc = child.appendChild(childs)

        If side = "L" Then
            cdoc.setAttribute("side", "left")
        Else
            cdoc.setAttribute("side", "right")
        End If

        ' Ditch is read from index 1, so elements 1 through numst must exist; a numst of zero or
        ' less yields an empty Ditch element.
        For k = 1 To numst
            Dim cthis As Object
            Dim dtc As MSXML2.IXMLDOMElement

            cthis = doc.createElement("DitchStation")
            dtc = cdoc.appendChild(cthis)
            ' Attribute names differ from the field names (for example, dist is written as
            ' shouldersInCutL and DistF as shouldersInFillR), so readers of this XML must go by
            ' the attribute names.
            With Ditch(k)
                dtc.setAttribute("station", .Station)
                dtc.setAttribute("slopeR", .slopeR)
                dtc.setAttribute("slopeL", .slopeL)
                dtc.setAttribute("bottomWidth", .bottom)
                dtc.setAttribute("depthInCut", .DepC)
                dtc.setAttribute("depthInFill", .DepF)
                dtc.setAttribute("depthFromEdges", .Depedg)
                dtc.setAttribute("depthFrom", .DepFfrom)

                dtc.setAttribute("start", .start_Renamed)
                dtc.setAttribute("end", .end_Renamed)
                dtc.setAttribute("shouldersInCutL", .dist)
                dtc.setAttribute("shouldersInCutR", .dist1)
                dtc.setAttribute("shouldersInFillL", .DistlF)
                dtc.setAttribute("shouldersInFillR", .DistF)
                dtc.setAttribute("shouldSlopCutL", .SLC)
                dtc.setAttribute("shouldSlopCutR", .SRC)
                dtc.setAttribute("shouldSlopFillL", .SLF)
                dtc.setAttribute("shouldSlopFillR", .SRF)


                dtc.setAttribute("checkExistingGL", .CheckEx)
                dtc.setAttribute("atOffset", .offs)
                dtc.setAttribute("onDh", .dH)
                dtc.setAttribute("freeze", .freeze)
                dtc.setAttribute("invert", .INVERT)
            End With
        Next k

        Exit Sub

		ERR_Renamed: 
	End Sub
	Public Sub CreateSects(ByRef docElement As Object, ByRef doc As Object, ByRef sect As CROSS, ByRef tabl As String)
        On Error GoTo ERR_Renamed
        Dim ras As Object
		Dim r As Object
		Dim st As String
		Dim m As Short

        ' tabl becomes the name attribute, and the whole point list goes into a single PntList2D
        ' child.
        ras = doc.createElement("CrossSectSurf")
        r = docElement.appendChild(ras)
        r.setAttribute("name", tabl)

		Dim geom As Object
        geom = doc.createElement("PntList2D")
        ras = r.appendChild(geom)
        ' m is the upper bound of sect.offs and is passed with sect to makesectstr; whatever st
        ' holds afterwards becomes the child's text.
        m = UBound(sect.offs)
        makesectstr(st, sect, m)
        ras.Text = st

        Exit Sub

		ERR_Renamed: 
	End Sub
	Public Sub getstations(ByRef stA() As Single, ByRef stN() As String, ByRef num As Short, ByRef RoadId As String)
        On Error GoTo ERR_Renamed
        Dim rs As DAO.Recordset
		Dim i As Object

        ' Closing brackets are stripped from RoadId so it cannot end the bracketed table name
        ' early; rows are ordered by indexput.
        rs = db.OpenRecordset("select distinct * from [" & Replace(RoadId, "]", "") & "Names] order by indexput")

		If rs.RecordCount > 0 Then
            ' The arrays are sized 0 to RecordCount and filled from index 1, leaving index 0
            ' unused. For example, 3 rows give stA(1..3), stN(1..3) and num = 3.
            ReDim stA(rs.RecordCount)
            ReDim stN(rs.RecordCount)
            rs.MoveFirst()
            For i = 1 To rs.RecordCount


                stA(i) = rs.Fields("st").Value
                ' The station name is taken by position, as the third column, not by field name.
                stN(i) = rs.Fields(2).Value

                rs.MoveNext()
            Next i
			num = rs.RecordCount
		Else
			' With no rows, only num changes and the arrays keep their previous contents.
			num = 0
		End If

        Exit Sub

		ERR_Renamed: 
	End Sub
	Public Sub SaveDitchData(ByRef Ditch() As DitchData, ByRef side As String, ByRef IndR As String, ByRef num As Short, ByRef st() As Single)
        On Error GoTo ERR2_Renamed
        Dim I As Object
		Dim rs As DAO.Recordset
		Dim Ab As String

        ' The table is chosen by side: IndR plus DITCHL1 for "L", and IndR plus DITCHR1 for
        ' anything else.
        If side = "L" Then
            Ab = IndR + "DITCHL1"
        Else
            Ab = IndR + "DITCHR1"
        End If

        ' This check runs before the delete, so a num below 1 leaves the table's existing rows
        ' untouched.
        If num < 1 Then
            Exit Sub
        End If

        ' The whole table is cleared and rewritten with one row per Ditch(1..num); an error
        ' partway through leaves only the rows added so far.
        db.Execute("delete * from [" & Replace(Ab, "]", "") & "]")

        rs = db.OpenRecordset(Ab, DAO.RecordsetTypeEnum.dbOpenDynaset)


        For I = 1 To num

            With rs
                .AddNew()
                .Fields("st").Value = Ditch(I).Station
                .Fields("SlopL").Value = Ditch(I).slopeL
                .Fields("SlopR").Value = Ditch(I).slopeR
                ' dist and dist1 are stored crosswise: column dist takes Ditch.dist1, and column
                ' dist1 takes Ditch.dist.
                .Fields("dist").Value = Ditch(I).dist1
                .Fields("dist1").Value = Ditch(I).dist
                .Fields("DistF").Value = Ditch(I).DistF
                .Fields("DistlF").Value = Ditch(I).DistlF

                .Fields("bottom").Value = Ditch(I).bottom

                .Fields("DepC").Value = Ditch(I).DepC
                .Fields("DepF").Value = Ditch(I).DepF
                .Fields("Depedg").Value = Ditch(I).Depedg
                ' DepB is always written as the fixed text "-5000" rather than a value taken from
                ' Ditch.
                .Fields("DepB").Value = "-5000" 'DepB
                .Fields("DepFfrom").Value = Ditch(I).DepFfrom
                .Fields("INVERT").Value = Ditch(I).INVERT
                .Fields("start").Value = Ditch(I).start_Renamed
                .Fields("end").Value = Ditch(I).end_Renamed
                .Fields("SlLC").Value = Ditch(I).SLC
                .Fields("SlRC").Value = Ditch(I).SRC
                .Fields("SlLF").Value = Ditch(I).SLF
                .Fields("SlRF").Value = Ditch(I).SRF
                .Fields("CheckEx").Value = Ditch(I).CheckEx
                .Fields("dH").Value = Ditch(I).dH
                .Fields("offs").Value = Ditch(I).offs

                .Fields("freeze").Value = Ditch(I).freeze

                ' WThick and Wheight are saved to the table but are not among the attributes
                ' CreateDitches writes.
                .Fields("thick").Value = Ditch(I).WThick
                .Fields("theight").Value = Ditch(I).Wheight
                .Update()
            End With
        Next I


        Exit Sub

ERR2_Renamed: 
	End Sub
End Module

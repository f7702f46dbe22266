' Imports a horizontal alignment element into the road database. LoadHorAlignment reads each Line,
' Spiral and Curve child into a Geomelements array that starts at index 1. makeIPs fills the ipX,
' ipY, cloIn, clout and Radius arrays and numip from that array. fillcenterline then replaces the
' road's rows in the centerlines table with one row per point and passes the point names and
' coordinates to addtotopo. Errors in either routine end it with a message box.
Option Explicit On
Imports DXFINPLib

Partial Module LandXml


	''' <summary>
	''' The road key is returned through IND. Because k is ByVal, reusing it as the loop index below
	''' leaves the caller's value unchanged.
	''' </summary>
	Public Sub LoadHorAlignment(ByRef Node As MSXML2.IXMLDOMElement, ByRef IND As String, ByVal k As Short, ByVal RoadName As String)

		On Error GoTo errwsx

		Dim ipX() As Double, ipY() As Double, cloIn() As Double, clout() As Double, Radius() As Double, post As Double, numip As Short
		' Slots run from 0 to length and elements are written at post + 1, so slot 0 stays empty.
		' n children fit exactly unless a curve is split.
		Dim Elements(Node.childNodes.length) As Geomelements
		Dim pie As Object, pcenter As Object
		Dim ispi As Boolean, isc As Boolean
		Dim centerX As Double, centerY As Double
		Dim PT As Object
		Dim PF As Object
		Dim delta As Single, rad As Single, appoggio As Object

		ispi = False
		isc = False

		' With no children nothing is written and IND is left as it was.
		If Node.childNodes.length < 1 Then Exit Sub

		UpdateLandDB(RoadName, k)
		' For k = 3 this gives "r3", and fillcenterline reads 3 back with Mid(IND, 2).
		IND = "r" & CStr(k)
		post = 0

		For k = 0 To Node.childNodes.length - 1

			Select Case Node.childNodes(k).baseName

				Case "Line"
					' Point text is split on spaces, with the first token going to y and the
					' second to x. Line takes its points from its first two children by position,
					' not by name.
					PT = Split(Node.childNodes(k).childNodes(0).text, " ", -1, CompareMethod.Text)
					PF = Split(Node.childNodes(k).childNodes(1).text, " ", -1, CompareMethod.Text)

					Elements(post + 1).Name = "line"
					Elements(post + 1).ys = PT(0)
					Elements(post + 1).xs = PT(1)

					Elements(post + 1).ye = PF(0)
					Elements(post + 1).xe = PF(1)

				Case "Spiral"


					' Start, End and PI are matched by name, so their order inside the spiral does
					' not matter.
					For appoggio = 0 To Node.childNodes(k).childNodes.length - 1

						If Node.childNodes(k).childNodes(appoggio).baseName = "Start" Then
							PT = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
						ElseIf Node.childNodes(k).childNodes(appoggio).baseName = "End" Then
							PF = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
						ElseIf Node.childNodes(k).childNodes(appoggio).baseName = "PI" Then
							pie = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
							ispi = True
						End If

					Next appoggio

					Elements(post + 1).Name = "spiral"
					Elements(post + 1).ys = PT(0)
					Elements(post + 1).xs = PT(1)
					Elements(post + 1).ye = PF(0)
					Elements(post + 1).xe = PF(1)


					If ispi = True Then
						Elements(post + 1).ipY = pie(0)
						Elements(post + 1).ipX = pie(1)
					End If

					For appoggio = 0 To Node.childNodes(k).attributes.length - 1
						If Node.childNodes(k).attributes(appoggio).baseName = "length" Then
							Elements(post + 1).Length = Node.childNodes(k).attributes(appoggio).text
						End If

						' Only numeric radii are kept, so a value such as INF is skipped. If both
						' attributes are numeric, the one listed later wins.
						If Node.childNodes(k).attributes(appoggio).baseName = "radiusEnd" Or Node.childNodes(k).attributes(appoggio).baseName = "radiusStart" Then
							If IsNumeric(Node.childNodes(k).attributes(appoggio).text) Then
								Elements(post + 1).Radius = Node.childNodes(k).attributes(appoggio).text
							End If
						End If
					Next appoggio

				Case "Curve"

					For appoggio = 0 To Node.childNodes(k).childNodes.length - 1
						If Node.childNodes(k).childNodes(appoggio).baseName = "Start" Then
							PT = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
						ElseIf Node.childNodes(k).childNodes(appoggio).baseName = "End" Then
							PF = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
						ElseIf Node.childNodes(k).childNodes(appoggio).baseName = "PI" Then
							pie = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
							ispi = True
						ElseIf Node.childNodes(k).childNodes(appoggio).baseName = "Center" Then
							pcenter = Split(Node.childNodes(k).childNodes(appoggio).text, " ", -1, CompareMethod.Text)
							isc = True

						End If
					Next appoggio


					For appoggio = 0 To Node.childNodes(k).attributes.length - 1
						If Node.childNodes(k).attributes(appoggio).baseName = "delta" Then
							delta = Node.childNodes(k).attributes(appoggio).text
						End If
					Next


					' An arc of 180 degrees or more is stored as two curve elements. ReDim
					' Preserve adds the extra slot, and post advances once more at the end of this
					' branch.
					If delta >= 180 Then
						ReDim Preserve Elements(UBound(Elements) + 1)
						' This converts degrees to radians. The bulge passed on is minus the
						' tangent of a quarter of the angle, so 180 degrees gives -tan(pi/4) = -1.
						delta = 0.017453292519944444 * delta

						' bulge_IP fills both halves' IPs, the radius and the point in
						' centerX/centerY. The first half ends at that point and the second half
						' starts there.
						RoadEXTRAC.bulge_IP(PT(1), PT(0), PF(1), PF(0), (-1) * Math.Tan(delta / 4), Elements(post + 1).ipX, Elements(post + 1).ipY, rad, centerX, centerY, Elements(post + 2).ipX, Elements(post + 2).ipY)

						Elements(post + 1).Name = "curve"
						Elements(post + 1).ys = PT(0)
						Elements(post + 1).xs = PT(1)
						Elements(post + 1).ye = centerY
						Elements(post + 1).xe = centerX
						Elements(post + 1).Radius = rad

						Elements(post + 2).Name = "curve"
						Elements(post + 2).ys = centerY
						Elements(post + 2).xs = centerX
						Elements(post + 2).ye = PF(0)
						Elements(post + 2).xe = PF(1)
						Elements(post + 2).Radius = rad
						post = post + 1
					Else

						Elements(post + 1).Name = "curve"

						Elements(post + 1).ys = PT(0)
						Elements(post + 1).xs = PT(1)

						Elements(post + 1).ye = PF(0)
						Elements(post + 1).xe = PF(1)

						If isc Then
							Elements(post + 1).yCenter = pcenter(0)
							Elements(post + 1).xCenter = pcenter(1)
						End If


						If ispi Then
							Elements(post + 1).ipY = pie(0)
							Elements(post + 1).ipX = pie(1)
						End If
						For appoggio = 0 To Node.childNodes(k).attributes.length - 1
							If Node.childNodes(k).attributes(appoggio).baseName = "radius" Then
								Elements(post + 1).Radius = Node.childNodes(k).attributes(appoggio).text
							End If
						Next appoggio

					End If 'delta

			End Select

			' The flags reset for each child, so one element's PI or Center is not applied to the
			' next. post advances for every child, so any other child name leaves a slot holding
			' default values.
			ispi = False
			isc = False
			post = post + 1

		Next k

		makeIPs(Elements, ipX, ipY, cloIn, clout, Radius, numip)

		fillcenterline(ipX, ipY, cloIn, clout, Radius, numip, IND)

		Exit Sub

errwsx:

		MsgBox(Err.Description)
	End Sub

	Public Sub fillcenterline(ByRef ipX() As Double, ByRef ipY() As Double, ByRef cloIn() As Double, ByRef clout() As Double, ByRef Radius() As Double, ByRef numip As Short, ByRef IND As String)

		On Error GoTo flellsx

		Dim ptr As DAO.Recordset, ptr2 As DAO.Recordset
		Dim q As String
		Dim i As Object
		Dim vett() As String
		Dim heightRoad As Short

		' The digits after IND's first character prefix every IP name, so "r3" gives 3.
		heightRoad = CShort(Mid(IND, 2))

		ReDim vett(numip)

		' Single quotes are doubled to keep IND inside the SQL literal. The road's old rows are
		' deleted first, so a reload replaces them rather than appending.
		q = "select * from centerlines where road = '" & Replace(IND, "'", "''") & "'"
		ptr = ROADS.db.OpenRecordset(q, DAO.RecordsetTypeEnum.dbOpenDynaset)

		If ptr.RecordCount > 0 Then
			q = "delete * from centerlines where road = '" & Replace(IND, "'", "''") & "'"
			ROADS.db.Execute(q)
		End If
		ptr.Close()
		ptr = Nothing

		ptr2 = ROADS.db.OpenRecordset("CENTERLINES", DAO.RecordsetTypeEnum.dbOpenDynaset)

		' The arrays are read from 1 to numip, but IP names count from 0, so i = 1 on road 3 is
		' named "3IP0".
		For i = 1 To numip

			ptr2.AddNew()
			ptr2.Fields("Road").Value = IND
			ptr2.Fields("INDEXPUT").Value = i
			ptr2.Fields("ip").Value = CStr(heightRoad) & "IP" & (i - 1)

			vett(i) = CStr(heightRoad) & "IP" & (i - 1)
			' Columns are written by position. Columns 2 and 3 hold the coordinates, while 4, 6
			' and 7 are set only for non-zero values, so a zero leaves its column at the default.
			ptr2.Fields(2).Value = makeC(ipX(i))
			ptr2.Fields(3).Value = makeC(ipY(i))

			If Radius(i) <> 0 Then
				ptr2.Fields(4).Value = makestring(Radius(i), False)
			End If

			If cloIn(i) <> 0 Then
				ptr2.Fields(6).Value = makestring(cloIn(i), False)
			End If

			If clout(i) <> 0 Then
				ptr2.Fields(7).Value = makestring(clout(i), False)
			End If

			ptr2.Update()
		Next
		ptr2.Close()
		ptr2 = Nothing

		' vett carries the same IP names as the table, and index 0 is unused.
		addtotopo(vett, ipX, ipY, ".dco")

		Exit Sub

flellsx:

		MsgBox(Err.Description)
		' Each recordset is set to Nothing after closing, so this only closes one the error left
		' open.
		If Not ptr Is Nothing Then ptr.Close()
		If Not ptr2 Is Nothing Then ptr2.Close()

	End Sub


End Module

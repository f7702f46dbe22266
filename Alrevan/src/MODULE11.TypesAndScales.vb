' Declares the shared data shapes for plans, break lines, borders, arcs, survey points and Win32
' file data, and fills the global scale tables. FillSystemScale first calls FillScalesArray to set
' the 59 scale values, then fills Scale_Gl at the same indexes from the project's .scl file or
' from Scale_Default. TransArray loads rows from the project's .tran database into transarr, and
' convertstring reads that table back for language 3, while convertstrtoeng uses its own fixed
' table. The other routines clear file attributes, hide the progress bar and measure the last
' segment of a path.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MODULE11
	
	
	
	
	
	
	
	''' <summary>
	''' A polyline with drawing settings and per-point coordinate arrays. The arrays are sized by
	''' whoever fills them, not by this structure, and numberofcoor and NumSides are counts kept
	''' separately from the array lengths.
	''' </summary>
	Public Structure breakline_type
		Dim Main As Short
		Dim Linetype As Short
		Dim Linewidth As Short
		Dim Linelayer As Short
		Dim closed As Short
		Dim BreakLine As Short
		
		Dim numberofcoor As Integer
        Dim CoorName As String()
        Dim Coorx() As Double
        Dim Coory() As Double
        Dim CoorH() As Single
        Dim Coorrad() As Single
        Dim sideS() As PlaneSide_type
        Dim NumSides As Short
		
		''' <summary>
		''' Builds a copy whose arrays are separate objects from this one's. Changing an element in
		''' the clone leaves the original untouched, which plain structure assignment would not do
		''' because it shares array references. An array that is Nothing here stays Nothing in the
		''' clone. If any step throws, the result is a default structure with every field zero or
		''' Nothing, not a partial copy.
		''' </summary>
		Public Function Clone() As breakline_type
			Dim l As breakline_type
			Try
				l.Main = Main
				l.Linetype = Linetype
				l.Linewidth = Linewidth
				l.Linelayer = Linelayer
				l.closed = closed
				l.BreakLine = BreakLine
				l.numberofcoor = numberofcoor
                'if nothing then the clone function results in empty arrays
                If Not IsNothing(CoorName) Then
                    l.CoorName = CType(CoorName.Clone(), String())
                End If

                If Not IsNothing(Coorx) Then
                    l.Coorx = CType(Coorx.Clone(), Double())
                End If

                If Not IsNothing(Coory) Then
                    l.Coory = CType(Coory.Clone(), Double())
                End If

                If Not IsNothing(CoorH) Then
                    l.CoorH = CType(CoorH.Clone(), Single())
                End If

                If Not IsNothing(Coorrad) Then
                    l.Coorrad = CType(Coorrad.Clone(), Single())
                End If

                If Not IsNothing(sideS) Then
                    l.sideS = CType(sideS.Clone(), PlaneSide_type())
                End If

				Clone = l
			Catch ex As Exception
				Clone = New breakline_type
			End Try
		End Function
	End Structure
	
	
	''' <summary>
	''' Border vertices as two separate coordinate arrays. num is a Short, so it cannot count past
	''' 32767 vertices.
	''' </summary>
	Public Structure border_type
        Dim X() As Double
        Dim Y() As Double
        Dim num As Short
	End Structure
	
	''' <summary>
	''' Border whose vertices are Epoint values, so each vertex also carries a name and a height.
	''' </summary>
	Public Structure Ebordertype
        Dim points() As Epoint
        Dim num As Short
	End Structure
	Public Structure Epoint
		Dim X As Double
		Dim Y As Double
		Dim Name As String
		Dim h As Single
	End Structure
	
	Public Structure bordertype
        Dim points() As pointT
        Dim num As Short
	End Structure
	
	''' <summary>
	''' Like border_type, but with an Integer count, so it can count more vertices than the
	''' Short-based borders.
	''' </summary>
	Public Structure Cbordertype
        Dim X() As Double
        Dim Y() As Double
        Dim num As Integer
		
		''' <summary>
		''' ReDim with an upper bound allocates length + 1 elements, indexes 0 to length, and
		''' discards any earlier contents. num is not changed, so callers must set it themselves.
		''' </summary>
		Sub Initialize(ByVal length As Object)
			ReDim X(length)
			ReDim Y(length)
		End Sub
	End Structure
	''' <summary>
	''' Named 2D point. It is the same as Epoint without the height field.
	''' </summary>
	Structure pointT
		Dim X As Double
		Dim Y As Double
		Dim Name As String
	End Structure
	''' <summary>
	''' Display settings for one plan plus its coordinate list. The Byte fields act as per-item
	''' display switches.
	''' </summary>
	Public Structure planes_type
		Dim Name As String
		Dim plane_scale As Short
		Dim Fill As Integer
		Dim Contours As Byte
		Dim Names As Byte
		Dim area As Byte
		Dim Perimeter As Byte
		Dim Distances As Byte
		Dim Bearings As Byte
		Dim coor_names As Byte
		Dim Coor_elevations As Byte
		Dim Coor_circled As Byte
		Dim Coor_border As Byte
		Dim numberofcoor As Short
		''' <summary>
		''' VBFixedArray(400) only describes a 401-element layout (indexes 0 to 400) for VB file
		''' I/O. The field itself is Nothing until Initialize allocates it.
		''' </summary>
		<VBFixedArray(400)> Dim CoorName() As String
		<VBFixedArray(400)> Dim Coorx() As Double
		<VBFixedArray(400)> Dim Coory() As Double
		<VBFixedArray(400)> Dim CoorH() As Single
		<VBFixedArray(400)> Dim Coorrad() As Single
		<VBFixedArray(100)> Dim CoorBearings() As String
		<VBFixedArray(100)> Dim CoorLength() As String
		Dim DistanceLocation As Short
		Dim BearingsLocation As Short
		Dim BearingsStatus As Short
		Dim BorderNamesLocation As Short
		Dim hectdisplay As Byte
		Dim CircleTrimm As Short
		Dim DoubleBorderLines As Byte
		Dim DoubleBorderOffset As Single
		Dim ShowPointinCircle As Byte
		Dim BorderFrame As Short

		''' <summary>
		''' Must run before any coordinate or bearing element is indexed. It allocates 401
		''' coordinate slots and 101 bearing and length slots to match the VBFixedArray bounds, and
		''' it wipes any existing data.
		''' </summary>
		Sub Initialize()
			ReDim CoorName(400)
			ReDim Coorx(400)
			ReDim Coory(400)
			ReDim CoorH(400)
			ReDim Coorrad(400)

			ReDim CoorBearings(100)
			ReDim CoorLength(100)
		End Sub
	End Structure
	''' <summary>
	''' Only the coordinate and bearing arrays of planes_type, with the same bounds and the same
	''' need to call Initialize before use.
	''' </summary>
	Structure planecoor
        <VBFixedArray(400)> Dim CoorName() As String
        <VBFixedArray(400)> Dim Coorx() As Double
        <VBFixedArray(400)> Dim Coory() As Double
        <VBFixedArray(400)> Dim CoorH() As Single
        <VBFixedArray(400)> Dim Coorrad() As Single
        <VBFixedArray(100)> Dim CoorBearings() As String
        <VBFixedArray(100)> Dim CoorLength() As String

		Sub Initialize()
			ReDim CoorName(400)
			ReDim Coorx(400)
			ReDim Coory(400)
			ReDim CoorH(400)
			ReDim Coorrad(400)

			ReDim CoorBearings(100)
			ReDim CoorLength(100)
		End Sub
	End Structure
	''' <summary>
	''' Arc data as parallel arrays of centres and start and finish angles. Radius is stored as
	''' text.
	''' </summary>
	Structure pradius
		Dim xCenter() As Double
		Dim yCenter() As Double
		Dim StartAng() As Double
		Dim FinishAng() As Double
        Dim Radius As String()
	End Structure
	
	''' <summary>
	''' Adds one InsideCircle flag per arc to the pradius layout.
	''' </summary>
	Structure planradius
		Dim xCenter() As Double
		Dim yCenter() As Double
		Dim StartAng() As Double
		Dim FinishAng() As Double
        Dim Radius As String()
        Dim InsideCircle As Boolean()
	End Structure
    Structure labeles
        Dim dist As Single
        Dim height As Short
    End Structure
	
	Structure LineColores
		Dim RCL As Integer
		Dim RGL As Integer
		Dim RRD As Integer
		Dim RLD As Integer
		Dim GL As Integer
		Dim DL As Integer
		Dim sl As Integer
		Dim pip_Dl As Integer
		Dim pip_Gl As Integer
		Dim pip_Mh As Integer
		Dim WGL As Integer
		Dim WDL As Integer
		Dim Wsl As Integer
		Dim OFFL As Integer
		Dim OFFR As Integer
		Dim Vedit As Integer
		Dim Des_2 As Integer
		Dim Lines As Integer
		Dim Pknown As Integer
		Dim Punknown As Integer
		Dim pip_CrFlow As Integer
		Dim vDl As Integer
		Dim vGl As Integer
		Dim vST As Integer
		Dim vAS As Integer
    End Structure

    ''' <summary>
    ''' Values are not in declaration order: vmRoadDiaDefinebyroad is 11 but is listed before 9 and
    ''' 10. Code should compare against the named members rather than rely on their order.
    ''' </summary>
    Public Enum FormViewMode As Integer
        vmWallsVertical = 1
        vmRoadsVertical = 2
        vmInitWallFormat1 = 3
        vmInitWallFormat2 = 4
        vmRoadDiaSuper = 5
        vmRoadDiaWarning = 6
        vmRoadDiaExtract = 7
        vmRoadDiaDefine = 8
        vmRoadDiaDefinebyroad = 11
        vmWallsListFormat1 = 9
        vmWallsListFormat2 = 10
    End Enum

    'to fill scale_gl array
    Sub FillScalesArray()
        On Error GoTo err_Renamed
        Scale_Gl_Val(1) = 25
        Scale_Gl_Val(2) = 50
        Scale_Gl_Val(3) = 75
        Scale_Gl_Val(4) = 100
        Scale_Gl_Val(5) = 125
        Scale_Gl_Val(6) = 150
        Scale_Gl_Val(7) = 175
        Scale_Gl_Val(8) = 200
        Scale_Gl_Val(9) = 225
        Scale_Gl_Val(10) = 250
        Scale_Gl_Val(11) = 275
        Scale_Gl_Val(12) = 300
        Scale_Gl_Val(13) = 350
        Scale_Gl_Val(14) = 400
        Scale_Gl_Val(15) = 450
        Scale_Gl_Val(16) = 500
        Scale_Gl_Val(17) = 550
        Scale_Gl_Val(18) = 600
        Scale_Gl_Val(19) = 650
        Scale_Gl_Val(20) = 700
        Scale_Gl_Val(21) = 750
        Scale_Gl_Val(22) = 800
        Scale_Gl_Val(23) = 850
        Scale_Gl_Val(24) = 900
        Scale_Gl_Val(25) = 950
        Scale_Gl_Val(26) = 1000
        Scale_Gl_Val(27) = 1100
        Scale_Gl_Val(28) = 1200
        Scale_Gl_Val(29) = 1250
        Scale_Gl_Val(30) = 1300
        Scale_Gl_Val(31) = 1400
        Scale_Gl_Val(32) = 1500
        Scale_Gl_Val(33) = 1600
        Scale_Gl_Val(34) = 1700
        Scale_Gl_Val(35) = 1800
        Scale_Gl_Val(36) = 1900
        Scale_Gl_Val(37) = 2000
        Scale_Gl_Val(38) = 2250
        Scale_Gl_Val(39) = 2500
        Scale_Gl_Val(40) = 2750
        Scale_Gl_Val(41) = 3000
        Scale_Gl_Val(42) = 3250
        Scale_Gl_Val(43) = 3500
        Scale_Gl_Val(44) = 3750
        Scale_Gl_Val(45) = 4000
        Scale_Gl_Val(46) = 4500
        Scale_Gl_Val(47) = 5000
        Scale_Gl_Val(48) = 5500
        Scale_Gl_Val(49) = 6000
        Scale_Gl_Val(50) = 6500
        Scale_Gl_Val(51) = 7000
        Scale_Gl_Val(52) = 7500
        Scale_Gl_Val(53) = 8000
        Scale_Gl_Val(54) = 9000
        Scale_Gl_Val(55) = 10000
        Scale_Gl_Val(56) = 20000
        Scale_Gl_Val(57) = 25000
        Scale_Gl_Val(58) = 30000
        Scale_Gl_Val(59) = 50000

        Exit Sub
err_Renamed:
        ' Re-raises the same error number, so a caller such as FillSystemScale sees the failure
        ' instead of a partly filled table.
        Call Err.Raise(Err.Number)
    End Sub

    ''' <summary>
    ''' Scale_Gl_Val is always filled first, so its values exist even when the Scale_Gl values below
    ''' fail to load.
    ''' </summary>
    Sub FillSystemScale()
        Dim I As Short
        Dim Scalesvalue As String
        Call FillScalesArray()
        'UPGRADE_WARNING: Dir has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEED4079133"'
        On Error GoTo ErrorExit
        ' Dir returns an empty string when the file does not exist. That is how the code chooses
        ' between reading the file and using the built-in defaults.
        If Dir(project & ".scl") <> "" Then
            ' Closes file number 1 first, in case an earlier routine left it open, because
            ' FileOpen on an open number raises an error.
            FileClose(1)
            'UPGRADE_WARNING: OpenShare action was added to FileOpen command. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="093C9925-070C-479A-94EF-C41850D69FC3"'
            FileOpen(1, project & ".scl", OpenMode.Input, , OpenShare.Default)
            ' Values go into Scale_Gl from index 1 in file order, one per Input item. How many
            ' entries are written depends only on how many items the file holds; a short file
            ' leaves the later indexes as they were.
            I = 1
            Do Until EOF(1) = True
                'UPGRADE_WARNING: Input statement in loop processing might fail to read a value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="12CCFC9E-3D62-47DF-9801-A8AD55752E25"'
                Input(1, Scalesvalue)
                Scale_Gl(I) = CSng(Scalesvalue)
                I = I + 1
            Loop
            FileClose(1)
        Else
            ' Gives each of the 59 slots the default for the same index, for example index 12
            ' receives "0.7".
            For I = 1 To 59
                Scale_Gl(I) = CStr(Scale_Default((I)))
            Next I
        End If
        Exit Sub
ErrorExit:
        ' Only an error whose number equals VK_RETURN falls back to the defaults. Any other error
        ' returns silently, leaves file 1 open and keeps whatever entries were already read.
        If Err.Number = VK_RETURN Then
            FileClose(1)
            For I = 1 To 59
                Scale_Gl(I) = CStr(Scale_Default((I)))
            Next I
        End If
    End Sub

	''' <summary>
	''' Maps an index from 1 to 59 to a default value in text form, for example i = 5 gives "0.3"
	''' and i = 40 gives "5.0". Values only rise as the index rises, like Scale_Gl_Val. An index
	''' outside 1 to 59 matches no case, so the result is Nothing.
	''' </summary>
	Public Function Scale_Default(ByVal i As Short) As String
		On Error GoTo ErrorHandler
		
		Select Case i
			Case 1, 2, 3, 4
				Scale_Default = "0.1"
			Case 5, 6, 7
				Scale_Default = "0.3"
			Case 8, 9, 10
				Scale_Default = "0.5"
			Case 11, 12, 13, 14, 15, 16
				Scale_Default = "0.7"
			Case 17, 18, 19, 20, 21, 22, 23, 24, 25, 26
				Scale_Default = "1.2"
			Case 27, 28, 29
				Scale_Default = "1.5"
			Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46
				Scale_Default = "5.0"
			Case 47, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59
				Scale_Default = "10.0"
		End Select
		
ErrorHandler: 
	End Function
	
	
	''' <summary>
	''' Road names plus, per point, an Integer in PointToRoad; RoadsCount is kept separately from
	''' the array lengths.
	''' </summary>
	Structure RoadsPoints
        Dim GlobalRoadName As String()
        Dim PointToRoad As Integer()
		Dim RoadsCount As Short
	End Structure
	
	
	'to open the transalation file (.tran)
	Sub TransArray()
		On Error GoTo ErrorHandler
		Dim db As DAO.Database
		Dim ws As DAO.Workspace
		Dim rs As DAO.Recordset
		Dim RecCount As Short
		Dim I As Short
		ws = ROADS.DAODBEngine_definst.Workspaces(0)
		db = ws.OpenDatabase(project & ".tran")
		rs = db.OpenRecordset("Select * from Translate order by Id")
		' DAO's RecordCount only counts rows already visited, so MoveLast is needed before reading
		' it. On an empty table MoveLast raises an error and control jumps to the handler.
		rs.MoveLast()
		RecCount = rs.RecordCount
		rs.MoveFirst()
		' Fills columns 0, 1 and 3 of each row; column 2 is never written. Column 3 matches the
		' lang value 3 that convertstring uses. A table with more rows than transarr can hold
		' raises an error partway through.
		For I = 0 To RecCount - 1
			transarr(I, 0) = rs.Fields("English").Value
			transarr(I, 1) = rs.Fields("Name").Value
			transarr(I, 3) = rs.Fields("Spanish").Value
			rs.MoveNext()
		Next I
		db.Close()
		ws.Close()
		db = Nothing
		ws = Nothing
		Exit Sub
' Any error ends silently here. The recordset, database and workspace are closed, and transarr
' keeps whatever rows were already written.
ErrorHandler:
		On Error Resume Next
		If Not rs Is Nothing Then rs.Close()
		If Not db Is Nothing Then db.Close()
		If Not ws Is Nothing Then ws.Close()
	End Sub
	
	''' <summary>
	''' Translation only happens for lang 3. It compares the trimmed lowercase input with column 1
	''' of each transarr row and returns column 3 of the first match. If nothing matches, or lang is
	''' not 3, the input comes back unchanged. An error during the search returns Nothing.
	''' </summary>
	Public Function convertstring(ByVal str_Renamed As String, ByVal lang As Short) As String
		On Error GoTo ErrorHandler
		Dim I As Short
		If lang = 3 Then
			For I = 0 To UBound(transarr, 1)
				If Trim(LCase(str_Renamed)) = Trim(LCase(transarr(I, 1))) Then
					str_Renamed = transarr(I, lang)
					Exit For
				End If
			Next I
		Else
			convertstring = str_Renamed
			Exit Function
		End If
		convertstring = str_Renamed
		Exit Function
ErrorHandler:
	End Function
	
	''' <summary>
	''' Reverse lookup using a local 22-row table, from the column 1 text to the English text in
	''' column 0. For example, " acero " trimmed and lowercased matches row 0 and gives "Steel".
	''' Because str_Renamed is ByRef, a match also overwrites the caller's variable. As in
	''' convertstring, only lang 3 translates and an unmatched string comes back as given.
	''' </summary>
	Public Function convertstrtoeng(ByRef str_Renamed As String, ByVal lang As Short) As String
		Dim I As Short
		Dim transEng(21, 1) As String
		transEng(0, 0) = "Steel"
		transEng(0, 1) = "Acero"
		transEng(1, 0) = "PVC"
		transEng(1, 1) = "PVC"
		transEng(2, 0) = "PE"
		transEng(2, 1) = "PE"
		transEng(3, 0) = "Fiberglass"
		transEng(3, 1) = "PRFV"
		transEng(4, 0) = "Ductile iron"
		transEng(4, 1) = "Hierro ductil"
		transEng(5, 0) = "Cast iron"
		transEng(5, 1) = "Hierro fundido"
		transEng(6, 0) = "Concrete"
		transEng(6, 1) = "Concreto refor."
		transEng(7, 0) = "A/C"
		transEng(7, 1) = "AC"
		transEng(8, 0) = "Tank/Reservoir"
		transEng(8, 1) = "Tanque / Depףsito"
		transEng(9, 0) = "Pump"
		transEng(9, 1) = "Bomba"
		transEng(10, 0) = "Isolating valve"
		transEng(10, 1) = "Vבlv. aislante "
		transEng(11, 0) = "Drain valve"
		transEng(11, 1) = "Vבlv.de drenaje"
		transEng(12, 0) = "Check valve"
		transEng(12, 1) = "Vבlv. de retenciףn"
		transEng(13, 0) = "Downstream valve type"
		transEng(13, 1) = "Vבlv. despues"
		transEng(14, 0) = "Upstream valve type"
		transEng(14, 1) = "Vבlv. antes"
		transEng(15, 0) = "Water supply"
		transEng(15, 1) = "Suministro de agua"
		transEng(16, 0) = "Sewage"
		transEng(16, 1) = "Aguas residuales"
		transEng(17, 0) = "Drainage"
		transEng(17, 1) = "Drenaje"
		transEng(18, 0) = "Cables"
		transEng(18, 1) = "Cables"
		transEng(19, 0) = "Inches"
		transEng(19, 1) = "Pulgadas"
		transEng(20, 0) = "Canal crossing"
		transEng(20, 1) = "Canal(cruce subt.)"
		transEng(21, 0) = "Bridge crossing"
		transEng(21, 1) = "Puente(cruce a?reo)"
		On Error GoTo ErrorHandler
		If lang = 3 Then
			For I = 0 To UBound(transEng, 1)
				If Trim(LCase(str_Renamed)) = Trim(LCase(transEng(I, 1))) Then
					str_Renamed = transEng(I, 0)
					Exit For
				End If
			Next I
		Else
			convertstrtoeng = str_Renamed
			Exit Function
		End If
		convertstrtoeng = str_Renamed
		Exit Function
ErrorHandler:
	End Function
	
	''' <summary>
	''' Pair of 32-bit Integers, since VB's Integer is 32 bits.
	''' </summary>
	Structure two_longs
		Dim first_number As Integer
		Dim second_number As Integer
	End Structure
	
	Structure volareatype
        Dim cut() As Double
        Dim Fill() As Double
        Dim num As Short
	End Structure
	
	
	''' <summary>
	''' Point records where every per-point field, including coordinates and measurements, is kept
	''' as text.
	''' </summary>
	Structure KnowPoints
		Dim count As Short
        Dim Names As String()
        Dim Types As String()
        Dim Known As String()
        Dim size_Renamed As String()
        Dim X As String()
        Dim Y As String()
        Dim h As String()
        Dim Code As String()
        Dim he As String()
        Dim Ve As String()
        Dim sd As String()
        Dim pr As String()
        Dim Mangle As String()
        Dim Aangle As String()
        Dim dangle As String()
        Dim Mdistance As String()
        Dim Adistance As String()
        Dim ddistance As String()
	End Structure
	
	''' <summary>
	''' Same identifying fields as KnowPoints, but the measurement and adjustment fields are Single
	''' arrays.
	''' </summary>
	Structure KnowPointsNetwork
		Dim count As Short
        Dim Names As String()
        Dim Types As String()
        Dim Known As String()
        Dim size_Renamed As String()
        Dim X As String()
        Dim Y As String()
        Dim h As String()
        Dim Code As String()
        Dim he As String()
        Dim Ve As String()
        Dim sd() As Single
        Dim pr() As Single
        Dim Mdirection() As Single
        Dim Adirection() As Single
        Dim ddirection() As Single
        Dim Mdistance() As Single
        Dim Adistance() As Single
        Dim ddistance() As Single
        Dim aprX() As Single
        Dim aprY() As Single
        Dim dx() As Single
        Dim dy() As Single
	End Structure
	
	''' <summary>
	''' Win32 64-bit file time split into its low and high 32-bit halves.
	''' </summary>
	Public Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHighDateTime As Integer
	End Structure
	
	Public Structure WIN32_FIND_DATA
		Dim dwFileAttributes As Integer
		Dim ftCreationTime As FILETIME
		Dim ftLastAccessTime As FILETIME
		Dim ftLastWriteTime As FILETIME
		Dim nFileSizeHigh As Integer
		Dim nFileSizeLow As Integer
		Dim dwReserved_Renamed As Integer
		Dim dwReserved1 As Integer
		''' <summary>
		''' Marshalled inline as a fixed block of 256 chars. The array must hold exactly that many
		''' elements before the structure is passed to native code.
		''' </summary>
		<VBFixedString(256), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)> Public cFileName() As Char
		<VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public cAlternate() As Char
	End Structure
	''' <summary>
	''' Undo record. strng is declared with VBFixedString(80), a fixed 80-character width for VB
	''' file I/O.
	''' </summary>
	Public Structure disundofield
		Dim Action As Short
		Dim linen As Short
		'the number of the seleted line
		<VBFixedString(80)> Public strng As String
	End Structure
	
	''' <summary>
	''' Line segments as parallel start and end coordinate arrays with heights; count is kept
	''' separately.
	''' </summary>
	Public Structure PolygonLines
		Dim count As Short
        Dim xst() As Double
        Dim yst() As Double
        Dim Hst() As Single
        Dim Xfn() As Double
        Dim Yfn() As Double
        Dim Hfn() As Single
	End Structure
	
	''' <summary>
	''' Polygon points with type, name, position, height and three further Single values per point,
	''' all in parallel arrays.
	''' </summary>
	Public Structure PolygonPoints
		Dim count As Short
        Dim Types As String()
        Dim Names As String()
        Dim X() As Double
        Dim Y() As Double
        Dim h() As Single
        Dim A() As Single
        Dim B() As Single
        Dim az() As Single
	End Structure
	
	Structure Ipcoor
        Dim CoorName As String
		Dim Coorx As Double
		Dim Coory As Double
        Dim coor_h As Single
        Dim Radius As Single
	End Structure
	
	Structure SurfaceModel
		Dim ObjptrTopo As Integer
        Dim SurfaceName As String
	End Structure
	''' <summary>
	''' Extends planes_type with a plane type, cut and fill switches, from and to points with
	''' slopes, and side records. Initialize allocates the 401-slot coordinate arrays and
	''' DirectionDelta but leaves sideS as Nothing.
	''' </summary>
	Public Structure dplanes_type
        Dim Planetype As Byte
        Dim Name As String
		Dim plane_scale As Short
        Dim Fill As Integer
        Dim Contours As Byte
        Dim Names As Byte
        Dim CutVol As Byte
        Dim FillVol As Byte
        Dim area As Byte
        Dim Perimeter As Byte
        Dim Distances As Byte
        Dim Bearings As Byte
        Dim coor_names As Byte
        Dim Coor_elevations As Byte
        Dim Coor_circled As Byte
        Dim Coor_border As Byte
        Dim Coor_topo As Byte
        Dim Coor_Hintervals As Byte
		Dim Coor_location As Short
        Dim frompoint As String
        Dim topoint As String
        Dim fromx As Double
        Dim fromy As Double
        Dim fromh As Double
        Dim tox As Double
        Dim toy As Double
        Dim toh As Double
        Dim cutslope As String
        Dim fillslope As String
        Dim showContours As Byte
		Dim numberofcoor As Short
        <VBFixedArray(400)> Dim CoorName() As String
        <VBFixedArray(400)> Dim Coorx() As Double
        <VBFixedArray(400)> Dim Coory() As Double
        <VBFixedArray(400)> Dim CoorH() As Single
        <VBFixedArray(400)> Dim Coorrad() As Single
        <VBFixedArray(400)> Dim DirectionDelta() As Single
        Dim sideS() As PlaneSide_type
        Dim NumSides As Short
		Sub Initialize()
			ReDim CoorName(400)
			ReDim Coorx(400)
			ReDim Coory(400)
			ReDim CoorH(400)
			ReDim Coorrad(400)
			ReDim DirectionDelta(400)
		End Sub
	End Structure
	
	''' <summary>
	''' One side of a plane between two named points with heights. The direction is stored as text
	''' and the length as a Double.
	''' </summary>
	Structure PlaneSide_type
		Dim StartP As Epoint
		Dim EndP As Epoint
        Dim direction As String
		Dim Length As Double
	End Structure
	
	''' <summary>
	''' An empty FileName is set to Nothing, which also empties the caller's variable because it is
	''' ByRef, and the function exits. Otherwise the Scripting.FileSystemObject is used through late
	''' binding. If the file's attributes share any bit with FA, FA's value is subtracted from them.
	''' Errors are skipped by Resume Next, and the return value is never assigned, so it is Nothing.
	''' </summary>
	Public Function UndoFileAttrib(ByRef FA As FILE_ATRRIB, Optional ByRef FileName As String = "") As Object
		Dim f As Object
		On Error Resume Next
        If FileName = "" Then
            FileName = CType(Nothing, String)
        End If
		If FileName = "" Then Exit Function
		'restore attributes, retry with error control
		f = CreateObject("Scripting.FileSystemObject")
		f = f.GetFile(FileName)
		If f.Attributes And FA Then f.Attributes = f.Attributes - FA
	End Function
    ''' <summary>
    ''' Has no return statement, so the result is always Nothing.
    ''' </summary>
    Public Function ProgressBarFinish() As Object
        ew.ProgressBar.Visible = False
        PrintStatus("", -1)
    End Function


    ''' <summary>
    ''' Renderer whose border step draws nothing, so tool strips using it show no border. All other
    ''' drawing is inherited from ToolStripProfessionalRenderer.
    ''' </summary>
    Public Class ToolStripOverride : Inherits System.Windows.Forms.ToolStripProfessionalRenderer
        Protected Overrides Sub OnRenderToolStripBorder(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        End Sub
    End Class


    ''' <summary>
    ''' Len(last) - GetDir(last) gives the position of the last separator, so Left with that length
    ''' keeps the folder part including the separator. For example, "C:\a\bc.x" gives 9 - 4 = 5,
    ''' which yields "C:\a\".
    ''' </summary>
    Public Function GetDir(ByVal last As String) As Short
        'input : path
        'return lenght of it

        If last = "" Then
            GetDir = 0
            Exit Function
        End If

        GetDir = 1
        ' Counts back from the second-to-last character to the last backslash or slash. For example,
        ' "C:\a\bc.x" (length 9, backslash at 5) returns 4, the length of "bc.x". A trailing
        ' backslash is never matched because the last character is skipped. A path with no
        ' backslash reaches a start of 0 and raises an error.
        Do While Not (Mid(last, Len(last) - GetDir, 1) = "\" Or Mid(last, Len(last) - GetDir, 1) = "/")
            GetDir = CShort(GetDir + 1)
        Loop

    End Function
End Module

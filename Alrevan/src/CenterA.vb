Option Strict Off
Option Explicit On

''' <summary>
''' The Horizontal Alignment pane: the intersection points (IPs) of the chosen road with their
''' radii and clothoids (table centerlines), the curve points computed from them, and Save, which
''' stores the IPs (the previous ones go to Oldcenterlines), moves the road's sections to their
''' stations on the new centre line and draws the road layers (DrawRoaDxf; Refresh shows them).
''' </summary>
Partial Friend Class CenterA
    Inherits System.Windows.Forms.Form
    Private Loading As Boolean
    Private ip_lastx, ip_lasty As Double

    Private Sub CenterA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters, ids() As String = Nothing, n As Short
        On Error GoTo L0
        GlobalParams.generalParam.readparameters(p)
        Loading = True
        ROADS.RodOpen()
        ROADS.GetAllRoads(ids, n)
        For i As Integer = 1 To n
            Roadselect.Items.Add(ROADS.RoadUserName(ids(i)))
        Next
        Loading = False
        If Roadselect.Items.Count > 0 Then
            Dim k As Integer = Roadselect.Items.IndexOf(p.currentroadname)
            Roadselect.SelectedIndex = IIf(k >= 0, k, 0)
        End If
        Exit Sub
L0:
        Loading = False
        Err.Clear()
    End Sub

    Private Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
        Dim p As GeneralParameters.Parameters
        If Loading Or Roadselect.SelectedIndex < 0 Then Exit Sub
        ROADS.Globalvalue = ROADS.getroadid(ROADS.RoadNames(Roadselect.Text))
        GlobalParams.generalParam.readparameters(p)
        p.CurrentRoad1 = Roadselect.SelectedIndex
        p.currentroadname = Roadselect.Text
        GlobalParams.generalParam.writeparameters(p)
        LoadRoad()
    End Sub

    ''' <summary>Fills the IP grid from the road's centerlines rows.</summary>
    Public Sub LoadRoad()
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        ROADS.RodOpen()
        ROADS.GetCLFull(ROADS.Globalvalue, nm, X, Y, r, clo, clo2, n, "centerlines")
        IPGrid.Rows = 1
        For i As Integer = 1 To n
            IPGrid.AddItem(nm(i) & vbTab & makestring(X(i), False) & vbTab & makestring(Y(i), False) & vbTab & Num(r(i)) & vbTab & Num(clo(i)) & vbTab & Num(clo2(i)))
        Next
        IPGrid.AddItem("")
        Compute()
    End Sub

    Private Function Num(ByVal v As Single) As String
        Return IIf(v = 0, "", makestring(v, False))
    End Function

    ''' <summary>The IPs of the grid: the rows with numbers in X and Y, from index 1.</summary>
    Public Function ReadGrid(ByRef nm() As String, ByRef X() As Double, ByRef Y() As Double, ByRef r() As Single, ByRef clo() As Single, ByRef clo2() As Single, ByRef n As Short) As Boolean
        n = 0
        ReDim nm(IPGrid.Rows), X(IPGrid.Rows), Y(IPGrid.Rows), r(IPGrid.Rows), clo(IPGrid.Rows), clo2(IPGrid.Rows)
        For i As Integer = 1 To IPGrid.Rows - 1
            If IsNumeric(IPGrid.get_TextMatrix(i, 1)) And IsNumeric(IPGrid.get_TextMatrix(i, 2)) Then
                n += 1
                nm(n) = IPGrid.get_TextMatrix(i, 0)
                If nm(n) = "" Then nm(n) = "IP" & n
                X(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 1)) : Y(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 2))
                r(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 3)) : clo(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 4)) : clo2(n) = ROADS.PortVal(IPGrid.get_TextMatrix(i, 5))
            End If
        Next
        Return n >= 2
    End Function

    ''' <summary>Computes the curve points of the grid's IPs into the elements grid and the length.</summary>
    Public Sub Compute()
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        Dim fx() As Double = Nothing, fy() As Double = Nothing, rr() As Double = Nothing, ct() As Short = Nothing, lt() As Single = Nothing, cx() As Double = Nothing, cy() As Double = Nothing
        ElemGrid.Rows = 1
        dist2.Text = "0"
        If ReadGrid(nm, X, Y, r, clo, clo2, n) Then
            RoadCenterLine2.CenterLine2(X, Y, clo, r, clo2, fx, fy, rr, ct, n, lt, cx, cy)
            For i As Integer = 2 To n - 1
                Dim d As Double = RoadEXTRAC.NormAngle(Math.Atan2(Y(i + 1) - Y(i), X(i + 1) - X(i)) - Math.Atan2(Y(i) - Y(i - 1), X(i) - X(i - 1)))
                Dim j As Integer = 4 * i - 6
                ElemGrid.AddItem(nm(i) & vbTab & Strings.Format(d * 180 / Math.PI, "0.0000") & vbTab & Num(r(i)) & vbTab & makestring(lt(j), False) & vbTab & makestring(lt(j + 1), False) & vbTab & makestring(lt(j + 2), False) & vbTab & makestring(lt(j + 3), False))
            Next
            dist2.Text = makestring(lt(4 * n - 6), False)
        End If
        ElemGrid.AddItem("")
    End Sub

    Private Sub Computebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Computebutton.Click
        Compute()
    End Sub

    ''' <summary>
    ''' Saves the IPs of the road, keeps the previous ones in Oldcenterlines, moves each section to
    ''' the station its point has on the new centre line (sections off the new line are removed),
    ''' marks the road changed and writes its layers.
    ''' </summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim p As GeneralParameters.Parameters
        Dim nm() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, r() As Single = Nothing, clo() As Single = Nothing, clo2() As Single = Nothing, n As Short
        Dim onm() As String = Nothing, oX() As Double = Nothing, oY() As Double = Nothing, orr() As Single = Nothing, oclo() As Single = Nothing, oclo2() As Single = Nothing, onIP As Short
        GlobalParams.generalParam.readparameters(p)
        If ROADS.Globalvalue = "" Or Not ReadGrid(nm, X, Y, r, clo, clo2, n) Then
            MsgBox(convertstring("A road needs at least two intersection points", p.lang), MsgBoxStyle.OkOnly, AppVerName)
            Exit Sub
        End If
        ROADS.RodOpen()
        ROADS.GetCLFull(ROADS.Globalvalue, onm, oX, oY, orr, oclo, oclo2, onIP, "centerlines")
        ROADS.AddToDB()
        If onIP > 0 Then ROADS.SaveCLdata(ROADS.Globalvalue, onm, oX, oY, orr, oclo, oclo2, onIP, "Oldcenterlines")
        ROADS.SaveCLdata(ROADS.Globalvalue, nm, X, Y, r, clo, clo2, n, "centerlines")
        If onIP >= 2 Then MoveSections(oX, oY, oclo, orr, oclo2, onIP, X, Y, clo, r, clo2, n)
        Dim qd As DAO.QueryDef = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ), pCh Bit; update roadslist set Changed = [pCh] where road = [pRoad]")
        qd.Parameters("pRoad").Value = ROADS.Globalvalue : qd.Parameters("pCh").Value = True
        qd.Execute()
        ROADS.Globroad = ROADS.Globalvalue
        ROADS.DrawRoaDxf(ROADS.db)
        Compute()
    End Sub

    ''' <summary>Each section of the road goes to the station of its centre-line point on the new centre line.</summary>
    Private Sub MoveSections(ByRef oX() As Double, ByRef oY() As Double, ByRef oclo() As Single, ByRef orr() As Single, ByRef oclo2() As Single, ByVal onIP As Short,
                             ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByVal n As Short)
        Dim names() As String = Nothing, st() As Single = Nothing, ns As Short
        ROADS.SectArray(ROADS.Globalvalue, names, st, ns, True)
        If ns = 0 Then Exit Sub
        Dim cs(ns) As RoadCenterLine.CorrectSect, erase1(ns) As Single, nc, ne As Short
        For k As Integer = 1 To ns
            Dim px, py, tot, s, o, inside As Object
            RoadCenterLine.OnCenterLine(oX, oY, oclo, orr, oclo2, onIP, st(k), 0, px, py, tot)
            RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, n, px, py, s, o, inside)
            If inside = 1 Then
                nc += 1
                cs(nc).StationOld = st(k) : cs(nc).StationNew = Math.Round(CDbl(s), 2) : cs(nc).IndexOld = k
            Else
                ne += 1
                erase1(ne) = st(k)
            End If
        Next
        ROADS.SaveSections(cs, names, nc, erase1, ne, ROADS.Globalvalue)
    End Sub

    ''' <summary>Adds a section at station St to the road (its name the station unless Name is given).</summary>
    Public Sub Addst1(ByVal St As Single, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal Name As String, ByVal b3 As Boolean)
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        ROADS.RodOpen()
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pSt Text ( 255 ); select * from " & ROADS.Globalvalue & "names where st = [pSt]")
        qd.Parameters("pSt").Value = Strings.Format(St, "0.00")
        If qd.OpenRecordset().RecordCount > 0 Then Exit Sub
        rs = ROADS.db.OpenRecordset(ROADS.Globalvalue & "names", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rs.AddNew()
        rs.Fields("st").Value = Strings.Format(St, "0.00")
        rs.Fields("name").Value = IIf(Name = "", Strings.Format(St, "0.00"), Name)
        rs.Update()
        rs.Close()
    End Sub

    Private Sub modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modebox.SelectedIndexChanged
        If Not a14 Or modebox.SelectedIndex < 1 Then Exit Sub
        Dim last As Integer = IIf(Insertion.Checked, IPGrid.Row, IPGrid.Rows - 2)
        If last > 0 Then ip_lastx = ROADS.PortVal(IPGrid.get_TextMatrix(last, 1)) : ip_lasty = ROADS.PortVal(IPGrid.get_TextMatrix(last, 2))
        RestoreACADWindow(100)
        If modebox.SelectedIndex = 2 Then
            AcadCommands.AcadCommnadsMode.CommandPickModeGrid(AcadCommands.ParentControlType.roadsHorizontal, ip_lastx, ip_lasty, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", False, True, 0)
        Else
            AcadCommands.AcadCommnadsMode.CommandLocateModeGrid(AcadCommands.ParentControlType.roadsHorizontal, ip_lastx, ip_lasty, CShort(Insertion.CheckState), "Pick point/Set/(Esc)nd:", "S", 0)
        End If
    End Sub

    ''' <summary>A picked or located point becomes an IP: after the current row with Insertion checked, else last.</summary>
    Public Sub UpdatePickLocateModeGrid(ByVal userflag As Short, ByVal Pname As String, ByVal pn() As Double, ByVal isPick As Boolean)
        Dim row As Integer = IIf(Insertion.Checked And IPGrid.Row > 0, IPGrid.Row + 1, IPGrid.Rows - 1)
        IPGrid.AddItem(Pname & vbTab & makestring(pn(0), False) & vbTab & makestring(pn(1), False), row)
        IPGrid.Row = row
    End Sub

    Public Sub ModeBoxClose(ByVal userFlag As Short)
        modebox.SelectedIndex = 0
        Compute()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class

Option Strict Off
Option Explicit On

''' <summary>
''' The Walls List pane: the walls of the project (wallslist) with their names, the road each
''' stands on and its side (walltype -1 left, 1 right), and in format 2 the prefix and first
''' number of their turns. New adds wall w&lt;N&gt;, Delete removes a wall with its rows and tables,
''' Save stores the grid.
''' </summary>
Partial Friend Class WallsListA
    Inherits System.Windows.Forms.Form

    Private Format2 As Boolean

    ''' <summary>The rows of every wall in the shared tables, and the column naming the wall.</summary>
    Private ReadOnly WallRows(,) As String = {{"centerlines", "road"}, {"walldata", "road"}, {"wallDES", "road"}, {"WaLLExist", "road"},
        {"wallfrontdes", "road"}, {"wallelev", "road"}, {"walldimen", "WALL"}, {"wallslist", "name"}}

    ''' <summary>Format 1 (vmWallsListFormat1) or 2 (vmWallsListFormat2, with prefix and first number).</summary>
    Public WriteOnly Property ViewMode_Renamed() As FormViewMode
        Set(ByVal value As FormViewMode)
            Format2 = (value = FormViewMode.vmWallsListFormat2)
            WallsGrid.Cols = If(Format2, 7, 5)
            WallsGrid.FormatString = "No.|Wall|Name|Road|Side" & If(Format2, "|Prefix|First No.", "")
            FillList()
        End Set
    End Property

    Private Sub WallsListA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        FillList()
    End Sub

    ''' <summary>Fills the grid with the walls in the order of the walls lists.</summary>
    Public Sub FillList()
        Dim rs As DAO.Recordset, k As Integer
        On Error GoTo L0
        ROADS.RodOpen()
        CreateWallDB()
        WallsGrid.Rows = 1
        rs = db.OpenRecordset("select * from wallslist order by name", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            k += 1
            Dim row As String = k & vbTab & rs.Fields("name").Value & vbTab & rs.Fields("wallname").Value & vbTab & ROADS.RoadUserName(rs.Fields("road").Value & "") &
                vbTab & If(Val(rs.Fields("walltype").Value & "") < 0, "Left", "Right")
            If Format2 Then row &= vbTab & rs.Fields("prefix").Value & vbTab & rs.Fields("firstturn").Value
            WallsGrid.AddItem(row)
            rs.MoveNext()
        Loop
        rs.Close()
L0:
        If WallsGrid.Rows = 1 Then WallsGrid.AddItem("")
        Err.Clear()
    End Sub

    ''' <summary>Removes wall id: its rows in the shared tables and its own tables.</summary>
    Public Sub DeleteWall(ByVal id As String)
        ROADS.RodOpen()
        For i As Integer = 0 To WallRows.GetUpperBound(0)
            If FindDbTable(WallRows(i, 0), WallRows(i, 1)) Then
                Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pWall Text ( 255 ); delete * from " & WallRows(i, 0) & " where " & WallRows(i, 1) & " = [pWall]")
                qd.Parameters("pWall").Value = id
                qd.Execute()
            End If
        Next
        For Each t As String In New String() {"WALLnames", "WallTab"}
            If FindDbTable(id & t, "") Then db.TableDefs.Delete(id & t)
        Next
    End Sub

    Private Sub Newbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Newbutton.Click
        NewWall(Globalvalue)
        FillList()
    End Sub

    Private Sub Deletebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deletebutton.Click
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim id As String = WallsGrid.get_TextMatrix(WallsGrid.Row, 1)
        If id = "" Then Exit Sub
        If MsgBox(convertstring("Delete wall", p.lang) & " " & WallsGrid.get_TextMatrix(WallsGrid.Row, 2) & "?", MsgBoxStyle.YesNo, AppVerName) <> MsgBoxResult.Yes Then Exit Sub
        DeleteWall(id)
        If SpecialValue = id Then SpecialValue = ""
        FillList()
    End Sub

    ''' <summary>Stores the names, roads, sides (and in format 2 prefixes and first numbers) of the grid's walls.</summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        ROADS.RodOpen()
        For i As Integer = 1 To WallsGrid.Rows - 1
            If WallsGrid.get_TextMatrix(i, 1) = "" Then Continue For
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pName Text ( 255 ), pRoad Text ( 255 ), pType Short, pWall Text ( 255 ); update wallslist set wallname = [pName], road = [pRoad], walltype = [pType] where name = [pWall]")
            qd.Parameters("pName").Value = WallsGrid.get_TextMatrix(i, 2)
            qd.Parameters("pRoad").Value = ROADS.getroadid(WallsGrid.get_TextMatrix(i, 3))
            qd.Parameters("pType").Value = If(LCase(Trim(WallsGrid.get_TextMatrix(i, 4))) = "left", -1, 1)
            qd.Parameters("pWall").Value = WallsGrid.get_TextMatrix(i, 1)
            qd.Execute()
            If Format2 Then
                qd = db.CreateQueryDef("", "PARAMETERS pPre Text ( 255 ), pFirst Short, pWall Text ( 255 ); update wallslist set prefix = [pPre], firstturn = [pFirst] where name = [pWall]")
                qd.Parameters("pPre").Value = WallsGrid.get_TextMatrix(i, 5)
                qd.Parameters("pFirst").Value = If(IsNumeric(WallsGrid.get_TextMatrix(i, 6)), CShort(WallsGrid.get_TextMatrix(i, 6)), -1)
                qd.Parameters("pWall").Value = WallsGrid.get_TextMatrix(i, 1)
                qd.Execute()
            End If
        Next
        FillList()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class

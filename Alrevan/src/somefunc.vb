Option Strict Off
Option Explicit On

''' <summary>
''' Helpers shared by the panels: the status line, importing DXF files into the CAD drawing, the
''' CAD's selection set, the added heights of the project database, and road table checks.
''' </summary>
Module somefunc

    ''' <summary>
    ''' Shows Text in the status line of the main window. Mode 11 shows the progress bar (a long
    ''' task starts), 0 hides it (the task ended), -1 leaves it as it is.
    ''' </summary>
    Public Sub printstatus(ByVal Text As String, Optional ByVal Mode As Short = -1)
        Try
            ew._sbStatusBar_Panel1.Text = If(Text = "", "Status:", Text)
            If Mode = 11 Then
                ew.ProgressBar.Value = 0
                ew.ProgressBar.Visible = True
            ElseIf Mode = 0 Then
                ew.ProgressBar.Visible = False
            End If
            ew.sbStatusBar.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the DXF file into the CAD drawing at InsertionPoint (x, y, z), scaled by Scale.
    ''' </summary>
    Public Sub AcadImport(ByVal FileName As String, ByVal InsertionPoint() As Double, ByVal Scale As Double)
        Try
            If MODULE11.acadapp Is Nothing OrElse Not System.IO.File.Exists(FileName) Then Exit Sub
            MODULE11.acadapp.ActiveDocument.Import(FileName, InsertionPoint, Scale)
        Catch ex As Exception
            Logger.LogError("AcadImport " & FileName & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>The drawing's active selection set (the entities the user selected); True when there is one.</summary>
    Public Function ACAD_GetActiveSelectionSet(ByRef SelectionSet As Object) As Boolean
        Try
            SelectionSet = MODULE11.acadapp.ActiveDocument.ActiveSelectionSet
        Catch ex As Exception
            SelectionSet = Nothing
        End Try
        Return SelectionSet IsNot Nothing
    End Function

    ''' <summary>
    ''' The value at x on the straight line through (x1, v1) and (x2, v2); v1 when x1 = x2.
    ''' </summary>
    Public Function linearrelation(ByVal x1 As Single, ByVal x2 As Single, ByVal x As Single, ByVal v1 As Single, ByVal v2 As Single) As Single
        If x2 = x1 Then Return v1
        Return v1 + (x - x1) * (v2 - v1) / (x2 - x1)
    End Function

    Private Function OpenPrj() As DAO.Database
        Return ROADS.DAODBEngine_definst.Workspaces(0).OpenDatabase(MODULE11.project & ".prj")
    End Function

    ''' <summary>
    ''' The heights added by hand to a model (0 topography, 1 design), stored in the AddHeights
    ''' table of the project database as x, y, height and added height. Arrays are 1-based.
    ''' </summary>
    Public Sub GetAddHeightsData(ByRef X() As Double, ByRef Y() As Double, ByRef Z() As Double, ByRef ZAdd() As Double, ByRef Count As Integer, ByVal Model As Short)
        Dim db As DAO.Database = Nothing
        Count = 0
        Try
            db = OpenPrj()
            Dim rs As DAO.Recordset = db.OpenRecordset("AddHeights", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rs.EOF
                If CInt(rs.Fields("model").Value) = Model Then
                    Count += 1
                    ReDim Preserve X(Count) : ReDim Preserve Y(Count) : ReDim Preserve Z(Count) : ReDim Preserve ZAdd(Count)
                    X(Count) = Val(rs.Fields("xstart").Value & "") : Y(Count) = Val(rs.Fields("ystart").Value & "")
                    Z(Count) = Val(rs.Fields("xend").Value & "") : ZAdd(Count) = Val(rs.Fields("yend").Value & "")
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            Logger.LogError("GetAddHeightsData: " & ex.Message)
        Finally
            If db IsNot Nothing Then db.Close()
        End Try
    End Sub

    ''' <summary>Stores one added height (x, y, height, added height) of a model.</summary>
    Public Sub SetAddHeightsData(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal ZAdd As Double, ByVal Model As Short)
        Dim db As DAO.Database = Nothing
        Try
            db = OpenPrj()
            Dim rs As DAO.Recordset = db.OpenRecordset("AddHeights", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim id As Integer = 0
            Do While Not rs.EOF
                id = Math.Max(id, CInt(Val(rs.Fields("Id").Value & "")))
                rs.MoveNext()
            Loop
            rs.AddNew()
            rs.Fields("Id").Value = id + 1
            rs.Fields("xstart").Value = CStr(X) : rs.Fields("ystart").Value = CStr(Y)
            rs.Fields("xend").Value = CStr(Z) : rs.Fields("yend").Value = CStr(ZAdd)
            rs.Fields("model").Value = Model
            rs.Update()
            rs.Close()
        Catch ex As Exception
            Logger.LogError("SetAddHeightsData: " & ex.Message)
        Finally
            If db IsNot Nothing Then db.Close()
        End Try
    End Sub

    Public Sub DeleteAddedHeightsFromDB(ByVal Model As Short)
        Dim db As DAO.Database = Nothing
        Try
            db = OpenPrj()
            Dim rs As DAO.Recordset = db.OpenRecordset("AddHeights", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rs.EOF
                If CInt(rs.Fields("model").Value) = Model Then rs.Delete()
                rs.MoveNext()
            Loop
            rs.Close()
        Catch ex As Exception
            Logger.LogError("DeleteAddedHeightsFromDB: " & ex.Message)
        Finally
            If db IsNot Nothing Then db.Close()
        End Try
    End Sub

    ''' <summary>
    ''' True when the road database (ROADS.db) has the table, and the field when one is named.
    ''' </summary>
    Public Function FindDbTable(ByVal TableName As String, Optional ByVal FieldName As String = "") As Boolean
        Return FindAnyDbTable(ROADS.db, TableName, FieldName)
    End Function

    ''' <summary>True when db has the table, and the field when one is named.</summary>
    Public Function FindAnyDbTable(ByVal db As DAO.Database, ByVal TableName As String, ByVal FieldName As String) As Boolean
        Try
            For Each td As DAO.TableDef In db.TableDefs
                If String.Compare(td.Name, TableName, True) = 0 Then
                    If FieldName = "" Then Return True
                    For Each f As DAO.Field In td.Fields
                        If String.Compare(f.Name, FieldName, True) = 0 Then Return True
                    Next
                    Return False
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>Adds a field to a table of the road database and returns the table's records.</summary>
    Public Function AddFieldToDbTable(ByVal FieldName As String, ByVal TableName As String, ByVal FieldType As DAO.DataTypeEnum, ByVal Size As Integer) As DAO.Recordset
        Dim td As DAO.TableDef = ROADS.db.TableDefs(TableName)
        td.Fields.Append(td.CreateField(FieldName, FieldType, Size))
        Return ROADS.db.OpenRecordset(TableName, DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    ''' <summary>Opens the licence help (AlreVan_License_Help.pdf in the data folder).</summary>
    Public Sub OpenLicenseHelp()
        Try
            Process.Start(MODULE11.AppPath & "\AlreVan_License_Help.pdf")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, AppVerName)
        End Try
    End Sub
End Module
